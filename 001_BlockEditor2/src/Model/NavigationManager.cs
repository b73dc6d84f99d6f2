/*
 * Keeps back and forward history of block numbers as two stacks around currentNo. SetNo records a
 * new selection, and Prev and Next move through the stacks. isUpdate lets the SetNo that follows a
 * Prev or Next pass without being recorded. Initialize clears everything and is called for each
 * session by BlockEditorManager.
 */
using System;
using System.Collections.Generic;

namespace BlockEditor2.Model
{
    internal class NavigationManager
    {
        public static NavigationManager Instance { get; } = new NavigationManager();
        private Stack<int> prevStack = new Stack<int>();
        private Stack<int> nextStack = new Stack<int>();
        private int currentNo = 0;
        private bool isUpdate = false;

        public NavigationManager()
        {
        }
        public void Initialize()
        {

            currentNo = 0;
            isUpdate = false;
            prevStack.Clear();
            nextStack.Clear();
        }

        public void SetNo(int no)
        {
            // 更新中・初期状態・同じ番号の場合はスキップ
            if (!isUpdate && (prevStack.Count != 0 || no != 0) && currentNo != no)
            {
                prevStack.Push(currentNo);
                currentNo = no;
                nextStack.Clear();
            }
            isUpdate = false;
        }

        public int Prev()
        {
            try
            {
                isUpdate = true;
                // Pop on an empty stack throws InvalidOperationException, which is caught and
                // written to the console; currentNo is then returned unchanged. Next handles an
                // empty forward stack the same way.
                nextStack.Push(currentNo);
                currentNo = prevStack.Pop();
            }
            catch (Exception e)
            {
                Console.Write(e.Message);
            }
            return currentNo;
        }
        public int Next()
        {
            try
            {
                isUpdate = true;
                prevStack.Push(currentNo);
                currentNo = nextStack.Pop();
            }
            catch (Exception e)
            {
                Console.Write(e.Message);
            }
            return currentNo;
        }

        public bool IsEnabledPrev()
        {
            // Prev is possible only when the back stack has entries; IsEnabledNext does the same
            // check on the forward stack.
            if (prevStack.Count == 0)
            {
                return false;
            }

            return true;
        }
        public bool IsEnabledNext()
        {
            if (nextStack.Count == 0)
            {
                return false;
            }

            return true;
        }

    }
}

/*
 * Keeps undo and redo history for block and parameter edits as two stacks of Command objects built
 * from the shared Params. Do records an edit, clears the redo stack, sets AmpRAMSync to NotSync
 * and IsEdited to true, and refreshes the window's buttons. Undo and Redo mirror each other: each
 * builds a Command from Params as they stand, pushes it on the opposite stack, then pops and
 * reverts the top of its own stack and refreshes the view. SetVm must be called before any of
 * these, since each calls into vm.
 */
using BlockEditor2.ViewModel;
using System.Collections.Generic;

namespace BlockEditor2.Model
{
    class UndoManager
    {
        /// <summary>
        /// The single shared instance; all history state below lives in it.
        /// </summary>
        public static UndoManager Instance { get; } = new UndoManager();

        private Stack<Command> undoStack = new Stack<Command>();
        private Stack<Command> redoStack = new Stack<Command>();
        /// <summary>
        /// The command whose items label the next swap entry. Do, Undo and Redo each set it, and it
        /// is non-null whenever either stack has entries.
        /// </summary>
        private Command current;
        private BlockEditorWindowVm vm;

        /// <summary>
        /// 初期化の処理
        /// ファイルを新規で読み込んだときに呼び出すと使いやすい
        /// 初回起動時に一度呼び出してもいい
        /// </summary>
        public void Initialize()
        {
            // Returns early when both stacks are already empty. The current and vm fields are kept
            // either way.
            if (undoStack.Count == 0 && redoStack.Count == 0)
            {
                return;
            }

            undoStack.Clear();
            redoStack.Clear();
        }

        /// <summary>
        /// VMを登録
        /// アプリケーション起動時に一度登録
        /// </summary>
        /// <param name="windowVm"></param>
        public void SetVm(BlockEditorWindowVm windowVm)
        {
            vm = windowVm;
        }

        /// <summary>
        /// ブロックの変更を登録
        /// </summary>
        /// <param name="item"></param>
        public void Do(BlockItem item)
        {
            BlockEditorManager.Instance.AmpRAMSync = BlockEditorManager.SyncState.NotSync;
            BlockEditorManager.Instance.IsEdited = true;

            // A new edit made after some undos starts a new branch, so the undone states can no
            // longer be redone.
            redoStack.Clear();
            var command = new Command(BlockEditorManager.Instance.Params, item, null);
            current = command;
            undoStack.Push(command);
            vm.UpdateButtonEnabled();
        }

        /// <summary>
        /// パラメータの変更を登録
        /// </summary>
        /// <param name="item"></param>
        public void Do(ParameterItem item)
        {
            BlockEditorManager.Instance.AmpRAMSync = BlockEditorManager.SyncState.NotSync;
            BlockEditorManager.Instance.IsEdited = true;

            redoStack.Clear();
            var command = new Command(BlockEditorManager.Instance.Params, null, item);
            current = command;
            undoStack.Push(command);
            vm.UpdateButtonEnabled();
        }

        /// <summary>
        /// Undo動作を実行
        /// </summary>
        public void Undo()
        {
            if (undoStack.Count == 0)
            {
                return;
            }
            BlockEditorManager.Instance.AmpRAMSync = BlockEditorManager.SyncState.NotSync;
            BlockEditorManager.Instance.IsEdited = true;

            // Built before Revert, from Params as they are now, and carrying the items of the last
            // applied command; Redo will later pop it and call Revert with it.
            var swap = new Command(BlockEditorManager.Instance.Params, current.BlockItem, current.ParameterItem);
            redoStack.Push(swap);

            var tempCommand = undoStack.Pop();
            tempCommand.Revert(BlockEditorManager.Instance.Params);

            BlockItemsSelections.Instance.UpdateBlocks();
            vm.UpdateBlocks();
            vm.UpdateButtonEnabled();
            // Reselects the affected block so the view shows it. A parameter item instead raises
            // property-changed so its bindings reload.
            if (tempCommand.BlockItem != null)
            {
                vm.SelectedBlockItem = tempCommand.BlockItem;
            }
            if (tempCommand.ParameterItem != null)
            {
                tempCommand.ParameterItem.RaiseOnPropertyChanged();
            }
            // The reverted command becomes current, so the next Undo or Redo labels its swap entry
            // with this command's items.
            current = tempCommand;
        }

        /// <summary>
        /// Redo動作を実行
        /// </summary>
        public void Redo()
        {
            if (redoStack.Count == 0)
            {
                return;
            }
            BlockEditorManager.Instance.AmpRAMSync = BlockEditorManager.SyncState.NotSync;
            BlockEditorManager.Instance.IsEdited = true;

            var swap = new Command(BlockEditorManager.Instance.Params, current.BlockItem, current.ParameterItem);
            undoStack.Push(swap);

            var tempCommand = redoStack.Pop();
            tempCommand.Revert(BlockEditorManager.Instance.Params);

            BlockItemsSelections.Instance.UpdateBlocks();
            vm.UpdateBlocks();
            vm.UpdateParameters();
            vm.UpdateButtonEnabled();
            if (tempCommand.BlockItem != null)
            {
                vm.SelectedBlockItem = tempCommand.BlockItem;
            }
            if (tempCommand.ParameterItem != null)
            {
                tempCommand.ParameterItem.RaiseOnPropertyChanged();
            }
            current = tempCommand;
        }

        /// <summary>
        /// Undo動作の可否を返す
        /// </summary>
        /// <returns></returns>
        public bool IsEnabledUndo()
        {
            // True exactly when Undo would act, since Undo returns early on an empty stack.
            if (undoStack.Count == 0)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Redo動作の可否を返す
        /// </summary>
        /// <returns></returns>
        public bool IsEnabledRedo()
        {
            if (redoStack.Count == 0)
            {
                return false;
            }

            return true;
        }
    }
}

/*
 * Computes a TreeViewItem's nesting depth by walking up the visual tree. Each TreeViewItem
 * ancestor found before reaching the TreeView or the top of the visual tree adds one.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// TreeViewItemのマルチバインディングでのネストレベルを取得する
    /// </summary>
    public static class TreeViewItemExtensions
    {
        /// <summary>
        /// 自身のネストレベルを取得する。
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static int GetDepth(this TreeViewItem item)
        {
            TreeViewItem parent;
            // The loop body returns on its first pass, so it acts as an if: depth = parent depth +
            // 1, recursing once per ancestor. An item directly under the TreeView gives 0 and its
            // child gives 1.
            while ((parent = GetParent(item)) != null)
            {
                return GetDepth(parent) + 1;
            }
            return 0;
        }
        /// <summary>
        /// 親要素を取得する
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        private static TreeViewItem GetParent(TreeViewItem item)
        {
            DependencyObject parent = VisualTreeHelper.GetParent(item);
            while (parent != null && !(parent is TreeViewItem || parent is TreeView))
            {
                // TreeViewItemかTreeViewまで繰り返しループ
                parent = VisualTreeHelper.GetParent(parent);
            }
            return parent is TreeViewItem ? parent as TreeViewItem : null;
        }
    }
}

/*
 * Binding converter that turns a tree row, or an element inside one, into a Thickness that indents
 * the row by depth. Top-level rows get a one-pixel upward nudge, rows with children are indented 8
 * pixels per level, and leaf rows get one level less plus a 20-pixel offset.
 */
using SolveRex.Utilities.Helpers;
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// TreeViewItemのネストレベルによる表示幅調整用コンバーター
    /// </summary>
    public class TreeLevelMarginConverter : IValueConverter
    {
        #region private field
        private const double defaultHorizontalOffset = 20.0;
        // 左方向余白(ピクセル)
        private double marginLength = 8.0;
        #endregion

        #region public method
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            TreeViewItem targetItem = null;
            // 引数がTreeViewItem以外(TreeViewItemが持つDependencyObject)が来る時は、TreeViewItemを取得する
            if (value is TreeViewItem)
            {
                targetItem = value as TreeViewItem;
            }
            else
            {
                // The cast throws InvalidCastException when value is not a DependencyObject.
                targetItem = TreeHelper.FindVisualParent<TreeViewItem>((DependencyObject)value);
            }

            // TreeViewItemが見つからない時は、左方向のマージンは変更なし
            if (targetItem == null)
            {
                // An all-zero margin, so a row with no enclosing tree item gets no indent.
                return new Thickness(0);
            }

            //  TreeViewのネストレベルの最終レベル＝０から順に
            var level = targetItem.GetDepth();

            // Depth 2 gives a left margin of 16 with children and 8×1+20 = 28 without; a depth-1
            // leaf gets 20.
            if (level == 0)
            {
                // 最終層（一番左上）オフセットを-1にする"None"と被っているように見える。
                return new Thickness(0, -1, 0, 0);
            }
            else if (targetItem.HasItems)
            {
                // 子要素を持っているときは、左方向のマージンを、マージン値(marginLength)×階層数(level)
                return new Thickness(marginLength * level, 0, 0, 0);
            }
            else
            {
                // 子要素を持っていないときは、右方向にdefaultHorizontalOffset(20.0)ピクセルオフセットして、
                // そこに"None"文言と表示アイコン(■)が表示される。左端はマージン＝０に固定。
                return new Thickness(marginLength * (level - 1) + defaultHorizontalOffset, 0, 0, 0);

            }
        }
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // 使用しない。
            return null;
        }
        #endregion
    }
}

/*
 * Chooses a style for each context menu entry. MenuItem and Separator items get their matching
 * named resource; any other item, a null item, or a container that is not a FrameworkElement gets
 * null.
 */
using System.Windows;
using System.Windows.Controls;

namespace SolveRex
{
    /// <summary>
    /// コンテキストメニューのスタイルを選択するクラス
    /// </summary>
    public class ContextMenuItemStyleSelector : StyleSelector
    {
        public override Style SelectStyle(object item, DependencyObject container)
        {
            FrameworkElement element = container as FrameworkElement;

            if (element != null && item != null)
            {
                if (item is MenuItem)
                {
                    // FindResource searches the element, then its ancestors, then the application
                    // resources, and throws if the key is missing.
                    return element.FindResource("SolriroContextMenuItem") as Style;
                }
                else if (item is Separator)
                {
                    return element.FindResource("SolriroContextMenuSeparator") as Style;
                }                
            }
            return null;
        }
    }
}

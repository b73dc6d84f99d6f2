/*
 * ListBox subclass that lets outside code set the selection anchor, which ListBox exposes only to
 * subclasses, so a range selection can start from a chosen item.
 */
using System.Windows;
using System.Windows.Automation.Peers;
using System.Windows.Controls;
using BlockEditor2.Model;
using System.Windows.Threading;
using System.Linq.Expressions;
using System.Windows.Shell;
using System.Xml.Serialization;

namespace BlockEditor2.UserControll.CustomListBox {
    /// <summary>
    /// コマンドリスト選択用カスタム対応ListBoxコントロール
    /// </summary>
    public class CustomListBox : ListBox {
        static CustomListBox()
        {
            // Makes WPF look up a default style keyed by CustomListBox instead of reusing the
            // ListBox style.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(CustomListBox), new FrameworkPropertyMetadata(typeof(CustomListBox)));
        }

        /// <summary>
        /// アンカーアイテムを設定します
        /// </summary>
        public void SetAnchorItem(object item) {
            AnchorItem = item;
        }
    }
}

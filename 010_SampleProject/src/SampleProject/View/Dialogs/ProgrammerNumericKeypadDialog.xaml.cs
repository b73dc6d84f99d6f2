/*
 * Code-behind for a keypad page hosted in a dialog. When the page loads, it finds the enclosing
 * DialogWindow, stops the user from resizing it, and lets the window fit its content above a
 * minimum size.
 */
using System.Windows;
using System.Windows.Controls;

using SolveRex.Utilities.Helpers;

namespace SampleProject.View.Dialogs
{
    /// <summary>
    /// ProgrammerNumericKeypadDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ProgrammerNumericKeypadDialog : Page
    {
        /// <summary>Constructor</summary>
        public ProgrammerNumericKeypadDialog()
        {
            InitializeComponent();
        }

        /// <summary>ロード時のサイズ変更操作</summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // ダイアログを取得
            DialogWindow dialog = TreeHelper.FindVisualParent<DialogWindow>(this);
            // リサイズ禁止
            dialog.ResizeMode = ResizeMode.NoResize;
            // コンテンツサイズフィット
            dialog.SizeToContent = SizeToContent.WidthAndHeight;
            // 最小サイズ
            dialog.MinHeight = 150; 
            // The window fits its content but is never smaller than 500 wide by 150 high, and
            // resizing stays off.
            dialog.MinWidth = 500;
        }
    }
}

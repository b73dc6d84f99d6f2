/*
 * Code-behind for a dialog page. When the page loads, it finds the enclosing DialogWindow, stops
 * resizing, makes the window fit its content and sets a minimum size.
 */
using System.Windows;
using System.Windows.Controls;

using SolveRex.Utilities.Helpers;

namespace SampleProject.View.Dialogs
{
    /// <summary>
    /// ParameterPresetSettingDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterPresetSettingDialog : Page
    {
        public ParameterPresetSettingDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ロード時のサイズ変更操作
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // ダイアログを取得
            DialogWindow dialog = TreeHelper.FindVisualParent<DialogWindow>(this);
            // リサイズ禁止
            dialog.ResizeMode = ResizeMode.NoResize;
            // コンテンツサイズフィット
            dialog.SizeToContent = SizeToContent.WidthAndHeight;
            // 最小サイズ
            dialog.MinHeight = 580;
            // With content fitting on, the dialog takes its content's size but never less than 650
            // wide by 580 high.
            dialog.MinWidth = 650;
        }
    }
}

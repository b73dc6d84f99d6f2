/*
 * Code-behind for a page hosted in a dialog. When the page loads, it finds the enclosing
 * DialogWindow, a specific type rather than any Window, and turns off resizing, while leaving its
 * size untouched.
 */
using System.Windows;
using System.Windows.Controls;

using SolveRex.Utilities.Helpers;

namespace SampleProject.View.DeviceTreeSetting
{
    /// <summary>
    /// SettingNickNameDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class SettingNickNameDialog : Page
    {
        /// <summary>Constructor</summary>
        public SettingNickNameDialog()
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
        }
    }
}

/*
 * Code-behind for a page hosted in a dialog. When the page loads, it finds the nearest Window
 * above it in the visual tree and stops the user from resizing it, while the window's size is left
 * as it is.
 */
using System.Windows;
using System.Windows.Controls;

using SolveRex.Utilities.Helpers;

namespace SampleProject.View.DeviceTreeSetting
{
    /// <summary>
    /// SelectAxisNoTypeDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class SelectAxisNoTypeDialog : Page
    {
        /// <summary>Constructor</summary>
        public SelectAxisNoTypeDialog()
        {
            InitializeComponent();
        }

        /// <summary>ロード時のサイズ変更操作</summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // ダイアログを取得
            Window window = TreeHelper.FindVisualParent<Window>(this);
            // リサイズ禁止
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}

/*
 * Disables resizing of the DialogWindow hosting the preset registering page once the page loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// PresetRegisteringDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class PresetRegisteringDialog : Page
    {
        public PresetRegisteringDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ページのロード
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        /// <remarks>ダイアログを最大にさせないように、ウィンドウリサイズを無効にする</remarks>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // With NoResize, WPF also hides the maximize and minimize buttons, so the window only
            // ever shows the size it opened with.
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}

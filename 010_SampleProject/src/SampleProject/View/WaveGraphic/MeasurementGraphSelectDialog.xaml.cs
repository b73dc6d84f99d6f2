/*
 * Gives the window hosting the measurement and graph management page a starting size of 760 by 700
 * when the page loads. The user can still shrink it down to 400 by 500.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 測定／グラフ管理ダイアログ
    /// </summary>
    public partial class MeasurementGraphSelectDialog : Page
    {
        public MeasurementGraphSelectDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 画面のロードイベント。
        /// </summary>
        /// <param name="sender">イベント送信元</param>
        /// <param name="e">イベント情報</param>
        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // ダイアログとして必要なサイズをセットする
            Window window = TreeHelper.FindVisualParent<Window>(this);
            // Content sizing is turned off first so that the explicit Width and Height below
            // become the starting size.
            window.SizeToContent = System.Windows.SizeToContent.Manual;
            window.Width = 760;
            window.Height = 700;
            window.MinWidth = 400;
            window.MinHeight = 500;
        }
    }
}

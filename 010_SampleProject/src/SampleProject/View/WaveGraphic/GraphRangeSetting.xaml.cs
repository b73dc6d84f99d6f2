/*
 * Sizes the window that hosts the graph display range page once the page loads. The window stops
 * sizing itself to its content, gets a fixed starting size, and gets smaller minimum bounds that
 * the user cannot shrink below.
 */
using SolveRex.Utilities.Helpers;
using System.Windows.Controls;
using System.Windows;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 波形のグラフ表示範囲を設定する画面。
    /// </summary>
    public partial class GraphRangeSetting : Page
    {
        public GraphRangeSetting()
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
            // Manual sizing is set first so that the explicit Width and Height below are used,
            // rather than a size taken from the content; the user can then shrink the window from
            // 690 by 340 down to 500 by 250.
            window.SizeToContent = System.Windows.SizeToContent.Manual;
            window.Width = 690;
            window.Height = 340;
            window.MinWidth = 500;
            window.MinHeight = 250;
        }
    }
}

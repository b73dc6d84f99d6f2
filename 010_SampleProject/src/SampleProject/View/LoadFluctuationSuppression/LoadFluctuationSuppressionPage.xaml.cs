/*
 * Code-behind for a page whose StackPanel size changes set the left column width in the
 * LoadFluctuationSuppressionPageVm. The width is the panel's ActualWidth minus 2, halved and given
 * in pixels, so the column resizes whenever the panel does.
 */
using SampleProject.ViewModel.LoadFluctuationSuppression;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.LoadFluctuationSuppression
{
    /// <summary>
    /// LoadFluctuationSuppressionPage.xaml の相互作用ロジック
    /// </summary>
    public partial class LoadFluctuationSuppressionPage : Page
    {

        /// <summary>初期化処理</summary>
        public LoadFluctuationSuppressionPage()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Grid_SizeChanged
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する System.Windows.SizeChangedEventArgs オブジェクト</param>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Grid.ColumnDefinition.Widthを２分割
            if (sender is StackPanel senderGrid)
            {
                // The view model is read from DataContext each time the size changes.
                var ViewModel = this.DataContext as LoadFluctuationSuppressionPageVm;
                // The variable holds the full width less 2; halving happens on the next line.
                // Example: ActualWidth 802 gives 800 here, so the left column is set to 400
                // pixels.
                double halfWidth = senderGrid.ActualWidth - 2.0;

                // 半分サイズを指定（星サイズ使用時、ウィンドウ起動の２回目でグリッド線が見えない事象が発生したため対応。見た目上問題なかったが、SPEC-2022）
                ViewModel.GridColWidthLeft = new GridLength(halfWidth * 0.5, GridUnitType.Pixel);
            }
        }
    }
}

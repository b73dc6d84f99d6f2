/*
 * Code-behind for a diagnosis page. When a StackPanel reports a size change, the handler sets the
 * view model's left column width to half that panel's width.
 */
using System.Windows;
using System.Windows.Controls;

using SampleProject.ViewModel.DeteriorationDiagnosis;

namespace SampleProject.View.DeteriorationDiagnosis
{
    /// <summary>
    /// DiagnosisPage.xaml の相互作用ロジック
    /// </summary>
    public partial class DiagnosisPage : Page
    {
        ///<summary>コンストラクタ</summary>
        public DiagnosisPage()
        {
            InitializeComponent();
        }

        /// <summary>ページサイズ変更</summary>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Only a StackPanel sender is handled. DataContext must be a DiagnosisPageVm or the
            // cast throws. Example: ActualWidth 602 gives 600, so the left column is 300 pixels.
            if (sender is StackPanel)
            {
                // ページの幅取得
                double width = ((StackPanel)sender).ActualWidth - 2;

                // ViewModelのクラス型へキャスト
                DiagnosisPageVm vm = (DiagnosisPageVm)DataContext;
                // 左側のウィンドウ幅を変更
                vm.GridColWidthLeft = new GridLength(width * 0.5, GridUnitType.Pixel);
            }
        }
    }
}

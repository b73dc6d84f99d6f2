/*
 * Code-behind for a page that keeps its left column at a fixed share of the page width,
 * recomputing it whenever a Grid reports a size change.
 */
using System.Windows;
using System.Windows.Controls;

using SampleProject.ViewModel.CommunicationSetting;

namespace SampleProject.View.CommunicationSetting
{
    /// <summary>
    /// CommunicationSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class CommunicationSettingPage : Page
    {
        ///<summary>コンストラクタ</summary>
        public CommunicationSettingPage()
        {
            InitializeComponent();
        }

        /// <summary>ページサイズ変更</summary>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Only a Grid sender is handled. DataContext must be a CommunicationSettingPageVm or
            // the cast throws. Example: ActualWidth 1002 gives 1000, so the left column is 550
            // pixels, 55 percent rather than half.
            if (sender is Grid)
            {
                // ページの幅取得
                double width = ((Grid)sender).ActualWidth - 2;

                // ViewModelのクラス型へキャスト
                CommunicationSettingPageVm vm = (CommunicationSettingPageVm)DataContext;
                // 左側のウィンドウ幅を変更
                vm.GridColWidthLeft = new GridLength(width * 0.55, GridUnitType.Pixel);
            }
        }
    }
}

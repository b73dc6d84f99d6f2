/*
 * On each resize of the hosting StackPanel, sets the view model's right column, not its left, to
 * 40 percent of the panel width less two pixels.
 */
using System.Windows;
using System.Windows.Controls;
using Newtonsoft.Json.Linq;
using SampleProject.ViewModel.A7PostAutoTuning;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// Interaction logic for DampingFilterPage.xaml
    /// </summary>
    public partial class DampingFilterPage : Page
    {
        public DampingFilterPage()
        {
            InitializeComponent();
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel stackPanel)
            {
                // 0.4は暫定対応として設定。
                // 本来は調整ゲインと振動抑制では比率が異なるが、横スクロールバー対策として存在させておくため、
                // stackPanel.ActualWidth - 2を横幅とし調整する。
                // CategoryPageVmとの条件が異なるのは、このページは振動抑制Expanderが無く、やることが中途半端になることは避けるため。
                double actualWidth = stackPanel.ActualWidth - 2;
                // The cast throws if DataContext is not a DampingFilterPageVm.
                DampingFilterPageVm viewModel = (DampingFilterPageVm)this.DataContext;
                // For example, a 502-pixel panel gives 500, so the right column is 200 pixels.
                viewModel.GridColWidthRight = new GridLength(actualWidth * 0.4, GridUnitType.Pixel);
            }
        }
    }
}

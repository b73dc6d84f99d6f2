/*
 * Sizes the view model's right grid column to 40% of the StackPanel width on every size change.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.A7PostAutoTuning;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// NotchFilterPage.xaml の相互作用ロジック
    /// </summary>
    public partial class NotchFilterPage : Page
    {
        public NotchFilterPage()
        {
            InitializeComponent();
        }

        private void StackPanel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            StackPanel dock = sender as StackPanel;
            if (dock != null)
            {
                // Example: 402 wide gives (402-2)*0.4 = 160 pixels; a non-StackPanel sender is
                // ignored, and DataContext must be NotchFilterPageVm.
                double baseWidth = dock.ActualWidth - 2; // 境界線用 - 1
                ((NotchFilterPageVm)DataContext).GridColWidthRight = new GridLength(baseWidth * 0.4, GridUnitType.Pixel);
            }
        }
    }
}

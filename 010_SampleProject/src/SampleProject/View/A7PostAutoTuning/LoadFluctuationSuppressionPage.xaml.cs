/*
 * Keeps the view model's left grid column at half the width of the panel raising SizeChanged.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.A7PostAutoTuning;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// LoadFluctuationSuppressionPage.xaml の相互作用ロジック
    /// </summary>
    public partial class LoadFluctuationSuppressionPage : Page
    {
        public LoadFluctuationSuppressionPage()
        {
            InitializeComponent();
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Only a StackPanel sender is handled; other senders return without touching the view
            // model.
            if (!(sender is StackPanel dock))
            {
                return;
            }
            // Example: width 402 gives (402-2)*0.5 = 200 pixels; DataContext must be
            // LoadFluctuationSuppressionPageVm or the cast throws.
            double baseWidth = dock.ActualWidth - 2; // 境界線用 - 1
            ((LoadFluctuationSuppressionPageVm)DataContext).GridColWidthLeft = new GridLength(baseWidth * 0.5, GridUnitType.Pixel);
        }
    }
}

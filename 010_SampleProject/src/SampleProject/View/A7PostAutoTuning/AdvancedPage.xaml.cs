/*
 * Keeps the view model's left grid column at half of the hosting StackPanel's width each time the
 * panel is resized.
 */
using System.Windows;
using System.Windows.Controls;
using Newtonsoft.Json.Linq;
using SampleProject.ViewModel.A7PostAutoTuning;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// Interaction logic for AdvancedPage.xaml
    /// </summary>
    public partial class AdvancedPage : Page
    {
        public AdvancedPage()
        {
            InitializeComponent();
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel stackPanel)
            {
                // Two pixels come off first, so a 602-pixel panel gives 600 and a 300-pixel left
                // column.
                double actualWidth = stackPanel.ActualWidth - 2;
                // The cast throws if DataContext is not an AdvancedPageVm.
                AdvancedPageVm viewModel = (AdvancedPageVm)this.DataContext;
                viewModel.GridColWidthLeft = new GridLength(actualWidth * 0.5, GridUnitType.Pixel);
            }
        }
    }
}

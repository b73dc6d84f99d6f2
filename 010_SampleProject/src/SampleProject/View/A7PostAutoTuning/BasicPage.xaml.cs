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
    /// Interaction logic for BasicPage.xaml
    /// </summary>
    public partial class BasicPage : Page
    {
        public BasicPage()
        {
            InitializeComponent();
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel stackPanel)
            {
                // Two pixels come off first, so a 402-pixel panel gives 400 and a 200-pixel left
                // column.
                double actualWidth = stackPanel.ActualWidth - 2;
                // The cast throws if DataContext is not a BasicPageVm.
                BasicPageVm viewModel = (BasicPageVm) this.DataContext;
                viewModel.GridColWidthLeft = new GridLength(actualWidth * 0.5, GridUnitType.Pixel);
            }
        }
    }
}

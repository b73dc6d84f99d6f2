/*
 * Code-behind for the third step page. It shares the right block grid's rows 3 and 4 between two
 * expanders: each expand or collapse recomputes both row heights from the current state of both
 * expanders. A StackPanel resize sets the view model's left column to half the panel width less
 * two pixels.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.A7StandardTuning;

namespace SampleProject.View.A7StandardTuning
{
    /// <summary>
    /// Interaction logic for AutoAdjustmentA7Step3Page.xaml
    /// </summary>
    public partial class AutoAdjustmentA7Step3Page : Page
    {
        public AutoAdjustmentA7Step3Page()
        {
            InitializeComponent();
        }

        private void Expander_Expanded(object sender, RoutedEventArgs e)
        {
            // Both handlers call one recompute, which reads both IsExpanded flags rather than the
            // event source.
            UpdateGridRate();
        }

        private void Expander_Collapsed(object sender, RoutedEventArgs e)
        {
            UpdateGridRate();
        }

        private void UpdateGridRate()
        {
            // With both open, rows 3 and 4 each take 1*, so they split the spare height equally.
            if (ResultDetailExpander.IsExpanded && GraphExpander.IsExpanded)
            {
                RightBlockGrid.RowDefinitions[3].Height = new GridLength(1, GridUnitType.Star);
                RightBlockGrid.RowDefinitions[4].Height = new GridLength(1, GridUnitType.Star);
            }
            else if (ResultDetailExpander.IsExpanded)
            {
                // With only the result detail open, row 3 takes all spare height and row 4 shrinks
                // to its content.
                RightBlockGrid.RowDefinitions[3].Height = new GridLength(1, GridUnitType.Star);
                RightBlockGrid.RowDefinitions[4].Height = new GridLength(1, GridUnitType.Auto);
            }
            else
            {
                // Reached when only the graph is open and also when neither is, so row 4 keeps the
                // star height even with both closed.
                RightBlockGrid.RowDefinitions[3].Height = new GridLength(1, GridUnitType.Auto);
                RightBlockGrid.RowDefinitions[4].Height = new GridLength(1, GridUnitType.Star);
            }
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e) {
            if (sender is StackPanel stackPanel)
            {
                double actualWidth = stackPanel.ActualWidth - 2;
                // The cast throws if DataContext is not an AutoAdjustmentA7Step3PageVm.
                AutoAdjustmentA7Step3PageVm viewModel = (AutoAdjustmentA7Step3PageVm)this.DataContext;
                viewModel.GridColWidthLeft = new GridLength(actualWidth * 0.5, GridUnitType.Pixel);
            }
        }
    }
}

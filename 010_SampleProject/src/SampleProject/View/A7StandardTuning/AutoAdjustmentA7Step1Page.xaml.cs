/*
 * Code-behind for the first step page. It passes files dropped onto the page to the view model. It
 * also keeps the view model's left grid column at half of the hosting StackPanel's width.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel;
using SampleProject.ViewModel.A7StandardTuning;

namespace SampleProject.View.A7StandardTuning
{
    /// <summary>
    /// Interaction logic for AutoAdjustmentA7Step1Page.xaml
    /// </summary>
    public partial class AutoAdjustmentA7Step1Page : Page
    {
        public AutoAdjustmentA7Step1Page()
        {
            InitializeComponent();
        }

        private void PreviewDrop(object sender, DragEventArgs e)
        {
            // Drops carrying anything other than file paths are ignored.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                string[] files = (string[])(e.Data.GetData(DataFormats.FileDrop));
                // An empty path array is ignored; otherwise every dropped path goes to DropFile in
                // one call.
                if (files.Length == 0)
                {
                    return;
                }
                // This cast throws if DataContext is not an A7StepPageVmBase.
                A7StepPageVmBase pageViewModel = (A7StepPageVmBase) this.DataContext;
                pageViewModel.DropFile(files);
            }
        }

        private void StackPanel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel stackPanel)
            {
                // Two pixels come off first, so a 602-pixel panel gives a 300-pixel left column.
                double actualWidth = stackPanel.ActualWidth - 2;
                // The pattern match skips the update when DataContext is null or of another type.
                if (this.DataContext is AutoAdjustmentA7Step1PageVm pageViewModel)
                {
                    pageViewModel.GridColWidthLeft = new GridLength(actualWidth * 0.5, GridUnitType.Pixel);
                }
            }
        }
    }
}

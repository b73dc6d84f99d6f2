/*
 * Code-behind that writes the pressure goal into the page's view model when a slider drag ends or
 * a navigation key is released, and hides the slider when the value display is narrow.
 */
namespace BlockEditor2.View.Pages;

public partial class BlockSetting60h : System.Windows.Controls.Page
{
    public BlockSetting60h()
    {
        InitializeComponent();
    }

    private void PressureGoalSliderDragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e)
    {
        if (this.DataContext is ViewModel.Pages.BlockSetting60h vm)
        {
            // Casting drops the fraction, so a slider value of 12.7 sets 12; nothing happens
            // unless DataContext is the BlockSetting60h view model.
            vm.PressureGoal = (int)PressureGoalSlider.Value;
        }
    }

    private void PressureGoalSliderPreviewKeyUp(object sender, System.Windows.Input.KeyEventArgs e)
    {
        if (e.Key == System.Windows.Input.Key.Left ||
            e.Key == System.Windows.Input.Key.Right ||
            e.Key == System.Windows.Input.Key.Up ||
            e.Key == System.Windows.Input.Key.Down ||
            e.Key == System.Windows.Input.Key.PageDown ||
            e.Key == System.Windows.Input.Key.PageUp ||
            e.Key == System.Windows.Input.Key.Home ||
            e.Key == System.Windows.Input.Key.End)
        {
            if (this.DataContext is ViewModel.Pages.BlockSetting60h vm)
            {
                // Key changes copy the view model's PressureGoalInputValue instead of reading the
                // slider's Value.
                vm.PressureGoal = vm.PressureGoalInputValue;
            }
        }
    }

    private void Page_SizeChanged(object sender, System.Windows.SizeChangedEventArgs e)
    {
        // A display width of 12 or less collapses the slider; the check runs again only when the
        // page size changes.
        if (this.PressureGoalValue.ActualWidth <= 12)
        {
            PressureGoalSlider.Visibility = System.Windows.Visibility.Collapsed;
        }
        else
        {
            PressureGoalSlider.Visibility = System.Windows.Visibility.Visible;
        }
    }
}

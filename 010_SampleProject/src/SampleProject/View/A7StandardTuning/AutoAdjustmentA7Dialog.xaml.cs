/*
 * Sizes and centers the hosting dialog window when the page loads. The inner frame keeps no back
 * history, because it drops its back entry after each navigation.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using SolveRex.Utilities.Helpers;
using SampleProject.Utility;

namespace SampleProject.View.A7StandardTuning
{
    public partial class AutoAdjustmentA7Dialog : Page
    {
        public AutoAdjustmentA7Dialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            Window window = TreeHelper.FindVisualParent<Window>(this);
            // The DialogWindow ancestor's MaxHeight picks the heights. For example, 920 is below
            // 960, so Height is 780, but it is not below 900, so MinHeight is 900 and WPF raises
            // the height to 900.
            double maxHeight = TreeHelper.FindVisualParent<DialogWindow>(this).MaxHeight;
            // Manual sizing stops content sizing from overriding the explicit Width and Height set
            // below.
            window.SizeToContent = SizeToContent.Manual;
            window.Width = 1200;
            window.Height = maxHeight < 960 ? 780 : 960;
            window.MinWidth = 1200;
            window.MinHeight = maxHeight < 900 ? 780 : 900;
            WindowHelper.SetWindowPositionScreenCenter(window);
        }

        private void Frame_Navigated(object sender, NavigationEventArgs e)
        {
            Frame frame = sender as Frame;
            frame?.NavigationService.RemoveBackEntry();
        }
    }
}

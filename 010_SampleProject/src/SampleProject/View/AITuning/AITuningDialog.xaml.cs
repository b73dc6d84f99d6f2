/*
 * On load, sizes the hosting window to 1500 pixels wide with a 1300-pixel minimum. It picks the
 * heights from the DialogWindow's MaxHeight, copies that limit to the window and centers it. The
 * adjust frame drops its back entry after each navigation.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using SolveRex.Utilities.Helpers;
using SampleProject.Utility;

namespace SampleProject.View.AITuning
{
    /// <summary>
    /// AITuningDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class AITuningDialog : Page
    {
        public AITuningDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            Window window = TreeHelper.FindVisualParent<Window>(this);
            // For example, a MaxHeight of 900 is below 1000, so Height is 780, but it is not below
            // 850, so MinHeight is 850 and WPF raises the height to 850.
            double maxHeight = TreeHelper.FindVisualParent<DialogWindow>(this).MaxHeight;
            window.SizeToContent = SizeToContent.Manual;
            window.Width = 1500;
            window.Height = maxHeight < 1000 ? 780 : 1000;
            window.MinWidth = 1300;
            window.MinHeight = maxHeight < 850 ? 780 : 850;
            // Copying the DialogWindow's limit keeps the window from growing past it.
            window.MaxHeight = maxHeight;
            WindowHelper.SetWindowPositionScreenCenter(window);
        }

        private void AdjustFrame_Navigated(object sender, NavigationEventArgs e)
        {
            Frame frame = sender as Frame;
            // Removing the back entry keeps the adjust frame's journal from growing.
            frame?.NavigationService.RemoveBackEntry();
        }
    }
}

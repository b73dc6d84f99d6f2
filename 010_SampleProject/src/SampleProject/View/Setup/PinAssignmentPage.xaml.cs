/*
 * Code-behind whose Navigating handler cancels back, forward and refresh navigations, letting only
 * new navigations through.
 */
using System.Windows.Controls;
using System.Windows.Navigation;

namespace SampleProject.View.Setup
{
    /// <summary>
    /// PinAssignmentPage.xaml の相互作用ロジック
    /// </summary>
    public partial class PinAssignmentPage : Page
    {
        public PinAssignmentPage()
        {
            InitializeComponent();
        }
        private void CurrentFrame_Navigating(object sender, NavigatingCancelEventArgs e)
        {
            switch (e.NavigationMode)
            {
                case NavigationMode.Back:
                case NavigationMode.Forward:
                case NavigationMode.Refresh:
                    // Setting Cancel stops the navigation, so journal entries cannot be revisited
                    // and the current content is not reloaded.
                    e.Cancel = true;
                    break;
            }
        }
    }
}

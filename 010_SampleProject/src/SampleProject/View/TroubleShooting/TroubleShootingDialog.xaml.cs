using System.Windows;
using SolveRex.Utilities.Helpers;
using System.Windows.Navigation;
using System.Windows.Controls;

namespace SampleProject.View.TroubleShooting
{
    /// <summary>
    /// TroubleShootingDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class TroubleShootingDialog : Page
    {
        public TroubleShootingDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Forces a fixed starting size of 800 by 450 and makes that the minimum, so the host
        /// window stops sizing itself to the page content.
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            Window window = TreeHelper.FindVisualParent<Window>(this);
            window.SizeToContent = SizeToContent.Manual;
            window.Width = 800;
            window.Height = 450;
            window.MinWidth = 800;
            window.MinHeight = 450;
        }

        /// <summary>
        /// Handle Back, Back Skip and Forward Navigation buttons click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NonRotationCauseFrame_Navigating(object sender, NavigatingCancelEventArgs e)
        {
            // Only new navigations pass; Back, Forward and Refresh are cancelled so the embedded
            // frame keeps its current page.
            switch (e.NavigationMode)
            {
                case NavigationMode.Back:
                case NavigationMode.Forward:
                case NavigationMode.Refresh:
                    e.Cancel = true;
                    break;
            }
        }

        /// <summary>
        /// Handle Back, Back Skip and Forward Navigation buttons click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LifeAssessmentFrame_Navigating(object sender, NavigatingCancelEventArgs e)
        {
            // Same rule as the other frames: history and refresh navigation is cancelled, only new
            // navigations pass.
            switch (e.NavigationMode)
            {
                case NavigationMode.Back:
                case NavigationMode.Forward:
                case NavigationMode.Refresh:
                    e.Cancel = true;
                    break;
            }
        }

        /// <summary>
        /// Handle Back, Back Skip and Forward Navigation buttons click event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SafetyCheckErrorFrame_Navigating(object sender, NavigatingCancelEventArgs e)
        {
            // Same rule as the other frames: history and refresh navigation is cancelled, only new
            // navigations pass.
            switch (e.NavigationMode)
            {
                case NavigationMode.Back:
                case NavigationMode.Forward:
                case NavigationMode.Refresh:
                    e.Cancel = true;
                    break;
            }
        }
    }
}

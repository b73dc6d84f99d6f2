/*
 * On load, fixes the size of the enclosing DialogWindow: resizing off and maximum 512 by 450.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.A7PostAutoTuning
{
    public partial class GainLimitDialog : Page
    {
        public GainLimitDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // Runs on Loaded so the page is already inside its DialogWindow's visual tree; hosting
            // in a DialogWindow is required here.
            DialogWindow dialogWindow = TreeHelper.FindVisualParent<DialogWindow>(this);

            dialogWindow.ResizeMode = ResizeMode.NoResize;
            dialogWindow.MaxWidth = 512;
            dialogWindow.MaxHeight = 450;
        }
    }
}

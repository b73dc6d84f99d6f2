/*
 * On load, disables resizing of the DialogWindow that hosts this page.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.A7PostAutoTuning
{
    public partial class RTATA7CustomDialog : Page
    {
        public RTATA7CustomDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // Looked up as a visual ancestor, which exists only once the page is loaded into the
            // window.
            DialogWindow dialogWindow = TreeHelper.FindVisualParent<DialogWindow>(this);
            dialogWindow.ResizeMode = ResizeMode.NoResize;
        }
    }
}

/*
 * Code-behind for a copy page that, once loaded, stops its hosting DialogWindow from being
 * resized.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.ParameterSettings
{
    /// <summary>
    /// Interaction logic for ParameterCopyDialog.xaml
    /// </summary>
    public partial class ParameterCopyDialog : Page
    {
        public ParameterCopyDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // This is done on Loaded, since the page has a visual parent only once it is attached
            // to the window.
            var Parent = TreeHelper.FindVisualParent<DialogWindow>(this);
            Parent.ResizeMode = ResizeMode.NoResize;
        }
    }
}

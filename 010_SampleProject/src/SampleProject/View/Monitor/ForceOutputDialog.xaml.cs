/*
 * Code-behind for a page hosted inside a DialogWindow: once the page has loaded, it finds that
 * window up the visual tree and stops the user from resizing it.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.Monitor
{
    /// <summary>
    /// ForceOutputDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ForceOutputDialog : Page
    {
        public ForceOutputDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var dialog = TreeHelper.FindVisualParent<DialogWindow>(this);
            dialog.ResizeMode = ResizeMode.NoResize;
        }
    }
}

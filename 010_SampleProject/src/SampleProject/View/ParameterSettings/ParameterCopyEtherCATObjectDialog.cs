/*
 * Code-behind for an EtherCAT object copy page that fixes the size of the DialogWindow hosting it
 * once the page loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.ParameterSettings
{
    /// <summary>
    /// ParameterCopyEtherCATObjectDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterCopyEtherCATObjectDialog : Page
    {
        public ParameterCopyEtherCATObjectDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // Assumes a DialogWindow ancestor exists by the time the page is loaded.
            var Parent = TreeHelper.FindVisualParent<DialogWindow>(this);
            Parent.ResizeMode = ResizeMode.NoResize;
        }
    }
}

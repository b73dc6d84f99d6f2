/*
 * Code-behind for a read page that, on load, sets the DialogWindow hosting it to NoResize so the
 * user cannot drag its size.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.ParameterSettings
{
    /// <summary>
    /// ParameterReadDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterReadDialog : Page
    {
        public ParameterReadDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // The search walks up the visual tree, so the page must already be attached to its
            // window.
            var Parent = TreeHelper.FindVisualParent<DialogWindow>(this);
            Parent.ResizeMode = ResizeMode.NoResize;
        }
    }
}

/*
 * On load, finds the enclosing Window, switches off content-based sizing and fixes it at 800 by
 * 450, using the same values as the minimum so it cannot be made smaller than its opening size.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.SafetySettings
{
    /// <summary>
    /// UserSettingDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class UserSettingDialog
    {
        public UserSettingDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var parent = TreeHelper.FindVisualParent<Window>(this);
            parent.SizeToContent = SizeToContent.Manual;
            parent.Width = 800;
            parent.Height = 450;
            parent.MinWidth = 800;
            parent.MinHeight = 450;
        }
    }
}

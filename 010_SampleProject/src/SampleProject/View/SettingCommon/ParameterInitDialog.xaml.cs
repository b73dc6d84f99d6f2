/*
 * On load, the page looks up its hosting DialogWindow through TreeHelper and turns off resizing,
 * so the dialog keeps the size it opened with.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.SettingCommon {
    /// <summary>
    /// ParameterInitDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterInitDialog : Page {
        public ParameterInitDialog() {
            InitializeComponent();
        }
        private void Page_Loaded(object sender, RoutedEventArgs e) {
            var window = (TreeHelper.FindVisualParent<DialogWindow>(this));
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}

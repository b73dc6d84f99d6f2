/*
 * On load, the page switches its hosting window from content-based sizing to a fixed,
 * non-resizable 600 by 600 size.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.ParameterSettings {
    /// <summary>
    /// EditDeviceColumnDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class EditDeviceColumnDialog : Page {
        public EditDeviceColumnDialog() {
            InitializeComponent();
        }
        private void Page_Loaded(object sender, RoutedEventArgs e) {
            Window window = TreeHelper.FindVisualParent<Window>(this);
            // Without switching to Manual first, the window would keep sizing itself to its
            // content instead of using the fixed width and height below.
            window.SizeToContent = SizeToContent.Manual;
            window.Width = 600;
            window.Height = 600;
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}

/*
 * Code-behind for a WPF page hosted in a dialog window. After the page has loaded, it locates the
 * enclosing Window through the visual tree and sets that window to size its height to the page
 * content.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.AmpConnect
{
    /// <summary>
    /// SelectDeviceDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class SelectDeviceDialog : Page
    {
        public SelectDeviceDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Windows初期表示イベント用
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // 縦方向のサイズ調整可能
            Window parent = TreeHelper.FindVisualParent<Window>(this);
            // The width is not tied to the content and keeps the window's own setting.
            parent.SizeToContent = SizeToContent.Height;
        }
    }
}

/*
 * Code-behind for a WPF page shown inside a dialog window. Once the page has loaded, it finds the
 * enclosing Window in the visual tree and makes that window fit its height to the page content.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.AmpConnect
{
    /// <summary>
    /// AddAmpDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class AddAmpDialog : Page
    {
        public AddAmpDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 初期表示後処理
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void DialogWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // 縦方向のサイズ調整可能
            Window parent = TreeHelper.FindVisualParent<Window>(this);
            // Only the height follows the content, so the window's width is left as it was.
            parent.SizeToContent = SizeToContent.Height;
        }
    }
}

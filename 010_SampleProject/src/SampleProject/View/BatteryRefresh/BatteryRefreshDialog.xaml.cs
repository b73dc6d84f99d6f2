/*
 * Code-behind for a WPF page hosted in a dialog window. After loading, it finds the enclosing
 * Window in the visual tree and turns off resizing so the dialog keeps its initial size.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.BatteryRefresh
{
    /// <summary>
    /// BatteryRefreshDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class BatteryRefreshDialog : Page
    {
        public BatteryRefreshDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 初期表示後処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // サイズ調整禁止
            Window parent = TreeHelper.FindVisualParent<Window>(this);
            // The window is fixed only from the Loaded event onward.
            parent.ResizeMode = ResizeMode.NoResize;
        }
    }
}

/*
 * Code-behind for the AI tuning startup dialog page; once loaded it finds its hosting window and
 * fixes it at 550 by 650 pixels with resizing turned off.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.AITuning {
    /// <summary>
    /// AITuningStartupDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class AITuningStartupDialog : Page {

        public AITuningStartupDialog() {
            InitializeComponent();
        }

        /// <summary>
        /// Pageが描画された時のイベント制御
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void Page_Loaded(object sender, RoutedEventArgs e) {
            // テンプレート調整処理
            var window = TreeHelper.FindVisualParent<Window>(this);
            // Manual sizing lets the fixed Width and Height below set the window size instead of
            // the content.
            window.SizeToContent = SizeToContent.Manual;
            window.ResizeMode = ResizeMode.NoResize;
            window.Width = 550;
            window.Height = 650;
        }
    }
}

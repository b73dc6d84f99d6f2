/*
 * Code-behind for the analog sensor dialog page; when loaded it finds the enclosing DialogWindow
 * and stops the user from resizing it.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.AITuning {
    /// <summary>
    /// AnalogSensorDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class AnalogSensorDialog : Page {

        public AnalogSensorDialog() {
            InitializeComponent();
        }

        /// <summary>
        /// Pageが描画された時のイベント制御
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void Page_Loaded(object sender, RoutedEventArgs e) {
            // ウィンドウをサイズ変更不可に変更
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            // Only resizing is locked here; the window's size and SizeToContent setting are left
            // as the host set them.
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}

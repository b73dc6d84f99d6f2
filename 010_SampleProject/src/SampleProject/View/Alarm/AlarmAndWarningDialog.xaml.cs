/*
 * Code-behind for the alarm and warning dialog, which sizes its host window on load and keeps
 * mouse presses in the popup menu from travelling further.
 */
using System.Windows;
using System.Windows.Input;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.Alarm {
    /// <summary>
    /// AlarmAndWarningDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class AlarmAndWarningDialog {
        private void Page_Loaded(object sender, RoutedEventArgs e) {
            // テンプレート調整処理
            var window = TreeHelper.FindVisualParent<Window>(this);
            // Width follows the content while height stays free, and the minimums keep the window
            // at least 1155 by 750.
            window.SizeToContent = SizeToContent.Width;
            window.MinWidth = 1155;
            window.MinHeight = 750;
        }

        public AlarmAndWarningDialog() {
            InitializeComponent();
        }

        /// <summary>
        /// ポップアップメニューのMouseDownイベント制御
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void CustomPopup_MouseDown(object sender, MouseButtonEventArgs e) {
            // Marking the event handled stops it from routing further up to ancestor elements.
            e.Handled = true;
        }
    }
}

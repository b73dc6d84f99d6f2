using System;
using System.Windows.Controls;
using System.Windows;

namespace SampleProject.View.RTEXMonitor {
    /// <summary>
    /// RTEXMonitorPage.xaml の相互作用ロジック
    /// </summary>
    public partial class RTEXMonitorPage : Page {
        public RTEXMonitorPage() {
            InitializeComponent();
        }

        //HEXテキストボックスで0xを消させないようにする
        private void HexInputTextBox_TextChanged(object sender, TextChangedEventArgs e) {
            var self = (TextBox)sender;
            // Deleting into the prefix breaks the "0x" prefix. The box is reset to "0x"
            // with the caret after it.
            if (self.Text.Length < 2 || !self.Text.StartsWith("0x")) {
                self.Text = "0x";
                self.Select(2, 0);
            }
        }

        //HEXテキストボックスで0xを選択させないようにする
        private void HexInputTextBox_SelectionChanged(object sender, RoutedEventArgs e) {
            var self = (TextBox)sender;
            if (self.SelectionStart < 2) {
                // The selection is clamped to start after "0x" and keeps its end. For example,
                // start 0 and length 5 become start 2 and length 3.
                int length = self.SelectionLength > 0 ? Math.Max(0, self.SelectionLength - (2 - self.SelectionStart)) : 0;
                self.Select(2, length);
            }
        }
    }
}

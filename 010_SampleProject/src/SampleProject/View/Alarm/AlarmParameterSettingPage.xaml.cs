/*
 * Code-behind for the alarm parameter setting page, forwarding layout and edit events to the
 * AlarmParameterSettingPageVm taken from DataContext. A size handler halves a StackPanel's width
 * to set the left grid column width on the view model. Three numeric box handlers, for text
 * change, the Return key and focus loss, each ask the view model to recompute its error state.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SampleProject.ViewModel.Alarm;

namespace SampleProject.View.Alarm {
    /// <summary>
    /// AlarmParameterSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class AlarmParameterSettingPage {
        public AlarmParameterSettingPage() {
            InitializeComponent();
        }

        /// <summary>
        /// StackPanelサイズ変更に対するColumnWidth調整処理
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e) {
            // Only StackPanel senders are handled; any other sender leaves the column width
            // unchanged.
            if (sender is StackPanel) {
                StackPanel stack = sender as StackPanel;
                // Two pixels are taken off before halving, so a 602-pixel panel gives a 300-pixel
                // left column.
                double actualWidth = stack.ActualWidth - 2;

                var vm = (AlarmParameterSettingPageVm)DataContext;
                vm.GridColWidthLeft = new GridLength(actualWidth * 0.5 , GridUnitType.Pixel);
            }
        }

        /// <summary>
        /// NumericBoxValueChanged
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void NumericBox_TextChanged(object sender, TextChangedEventArgs e) {
            var viewModel = (AlarmParameterSettingPageVm)this.DataContext;
            // The null-conditional call skips the update while no DataContext is set.
            viewModel?.UpdateErrorProperty();
        }

        /// <summary>
        /// NumericBox_KeyDown
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void NumericBox_KeyDown(object sender, KeyEventArgs e) {
            // Only the Return key triggers recomputation; other keys wait for a text change or
            // focus loss.
            if (e.Key == Key.Return) {
                var viewModel = (AlarmParameterSettingPageVm)this.DataContext;
                viewModel?.UpdateErrorProperty();
            }
        }

        /// <summary>
        /// NumericBox_LostFocus
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void NumericBox_LostFocus(object sender, RoutedEventArgs e) {
            var viewModel = (AlarmParameterSettingPageVm)this.DataContext;
            viewModel?.UpdateErrorProperty();
        }
    }
}

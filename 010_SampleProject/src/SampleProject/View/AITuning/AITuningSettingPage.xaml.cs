/*
 * Code-behind for the AI tuning settings page, reacting to layout and input events through the
 * AITuningSettingPageVm taken from DataContext. A size handler caps the height of the third row of
 * the parameter detail grid so that it fits beside the other rows. Two input handlers show a
 * warning dialog the first time the user focuses a numeric box or presses on the parameter grid.
 * Each handler records that in a view model flag, and the warning is not shown again while that
 * flag stays set.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SolveRex;
using SampleProject.ViewModel.AITuning;

namespace SampleProject.View.AITuning {
    /// <summary>
    /// AITuningSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class AITuningSettingPage : Page {

        public AITuningSettingPage() {
            InitializeComponent();
        }

        /// <summary>
        /// Gridサイズ変更に対する表示調整処理
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void ParameterDetailGrid_SizeChanged(object sender, SizeChangedEventArgs e) {
            // Nothing is adjusted while the grid is collapsed, since its rows then have no
            // laid-out size to measure.
            if (this.parameterDetailGrid.Visibility == Visibility.Collapsed) {
                return;
            }

            var viewModel = this.DataContext as AITuningSettingPageVm;
            // The row cap applies only when the purpose selection is at index 1. With no view
            // model, or with any other selection, the row limits are left as they are.
            if (viewModel != null && viewModel.PurposeTypeSelectIndex == 1) {
                RowDefinitionCollection rows = this.parameterDetailGrid.RowDefinitions;
                // Leaves a 60-pixel margin: a grid 500 high with row 1 at 100 and row 3 at 80
                // gives row 2 a MaxHeight of 260.
                rows[2].MaxHeight = this.parameterDetailGrid.ActualHeight - rows[1].ActualHeight - rows[3].ActualHeight - 60;
            }
        }

        /// <summary>
        /// NumericBoxのGotFocusイベント制御
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void NumericBox_GotFocus(object sender, RoutedEventArgs e) {
            var viewModel = this.DataContext as AITuningSettingPageVm;
            // IsOperationCountClicked works as a shown-once flag: the first focus shows the
            // warning and sets it, and later focuses skip the dialog.
            if (viewModel != null && !viewModel.IsOperationCountClicked) {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.ERROR, Properties.Resources.MsgWarningAITOperationCountChange, Application.Current.MainWindow);
                // The flag is set only after the ShowDialog call returns.
                viewModel.IsOperationCountClicked = true;
            }
        }

        /// <summary>
        /// Parameter DataGridのPreviewMouseDownイベント制御
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベントパラメーター</param>
        private void ParameterDetailGrid_MouseDown(object sender, MouseButtonEventArgs e) {
            var viewModel = this.DataContext as AITuningSettingPageVm;
            // Same shown-once pattern as the numeric box handler, using IsDataGridClicked and the
            // parameter-change warning.
            if (viewModel != null && !viewModel.IsDataGridClicked) {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.ERROR, Properties.Resources.MsgWarningAITParamChange, Application.Current.MainWindow);
                viewModel.IsDataGridClicked = true;
            }
        }
    }
}

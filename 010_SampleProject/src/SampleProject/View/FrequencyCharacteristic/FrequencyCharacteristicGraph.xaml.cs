/*
 * Code-behind for a page with two CustomDataGrids and a file drop area. Each grid stores its
 * SelectedIndex on preview mouse down and compares it on mouse up, so clicking the row that is
 * already selected clears the selection. In the frequency grid, presses that land inside a
 * CheckBox skip this check; the CheckBox handler flips the box itself and marks the press handled.
 * Dropped file paths are handed as a string array to the FrequencyCharacteristicGraphVm held in
 * DataContext.
 */
using SolveRex.CustomControls;
using SampleProject.ViewModel.FrequencyCharacteristic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace SampleProject.View.FrequencyCharacteristic
{
    /// <summary>
    /// FrequencyCharacteristicGraph.xaml の相互作用ロジック
    /// </summary>
    public partial class FrequencyCharacteristicGraph : Page
    {
        /// <summary>ドロップ要素のプレビュー</summary>
        private int previewResonanceIndex;
        /// <summary>
        /// SelectedIndex of the frequency grid taken at mouse down, read again at mouse up.
        /// </summary>
        private int previewFrequencyDataIndex;
        public FrequencyCharacteristicGraph()
        {
            InitializeComponent();
        }
        /// <summary>
        /// The preview event runs before the grid reacts to the press, so this records the
        /// selection as it was before the click.
        /// </summary>
        private void ResonanceDataGrid_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            if(sender is CustomDataGrid customDataGrid)
            {
                this.previewResonanceIndex = customDataGrid.SelectedIndex;
            }
        }
        /// <summary>
        /// Example: row 2 is selected and row 2 is clicked again; down stores 2, up reads 2, so the
        /// selection is cleared. Clicking row 3 instead gives 2 then 3, and the new selection
        /// stays.
        /// </summary>
        private void ResonanceDataGrid_PreviewMouseUp(object sender, MouseButtonEventArgs e)
        {
            if (sender is CustomDataGrid customDataGrid)
            {
                //マウスダウン時とアップ時で、選択要素が変化しない場合
                if(this.previewResonanceIndex == customDataGrid.SelectedIndex)
                {
                    // 選択要素を解除
                    customDataGrid.UnselectAllCells();
                }
            }
        }
        private void FrequencyDataGrid_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // A press on a checkbox does not update the stored index, so ticking a box is not read
            // as a row click.
            if (this.IsCheckBox(e))
                return;

            if (sender is CustomDataGrid customDataGrid)
            {
                this.previewFrequencyDataIndex = customDataGrid.SelectedIndex;
            }
        }
        private void FrequencyDataGrid_PreviewMouseUp(object sender, MouseButtonEventArgs e)
        {
            // The same skip on release keeps a checkbox click from clearing the row selection.
            if (this.IsCheckBox(e))
                return;

            if (sender is CustomDataGrid customDataGrid)
            {
                //マウスダウン時とアップ時で、選択要素が変化しない場合
                if (this.previewFrequencyDataIndex == customDataGrid.SelectedIndex)
                {
                    // 選択要素を解除
                    customDataGrid.UnselectAllCells();
                }
            }
        }

        /// <summary>
        /// 要素ドロップ
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する System.Windows.DragEventArgs オブジェクト</param>
        private void PreviewDrop(object sender, DragEventArgs e)
        {
            FrequencyCharacteristicGraphVm ViewModel;

            // Anything other than files dropped from the shell, such as plain text, is ignored.
            if (e.Data.GetDataPresent(DataFormats.FileDrop) == false)
            {
                return;
            }

            // FileDrop data is an array of full paths, one for each dropped item.
            var data = (string[])e.Data.GetData(DataFormats.FileDrop);
            if (data.Length == 0)
            {
                return;
            }

            // If DataContext is not this view model, the drop does nothing.
            ViewModel = this.DataContext as FrequencyCharacteristicGraphVm;
            ViewModel?.DropMesasurementFile(data);
        }
        #region CheckBox DataGridの選択切り替え対策

        /// <summary>
        /// チェックボックスをクリックしたら、結果の状態を反転させる。
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する System.Windows.RoutedEventArgs オブジェクト</param>
        private void CheckBox_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // チェックボックスを手動操作で反転させるので、以降のイベントを無効化する。
            e.Handled = true;

            // If sender is not a CheckBox, only the handled flag takes effect.
            var checkBox = sender as CheckBox;
            if (checkBox != null)
            {
                // IsChecked is bool?, and negating null gives null, so a box in the indeterminate
                // state stays indeterminate.
                checkBox.IsChecked = !checkBox.IsChecked;
            }
        }

        /// <summary>
        /// チェックボックスをクリックしたかの判定処理。
        /// https://stackoverflow.com/questions/13895635/datagrid-checkboxes-datagridrow-become-selected-when-checkboxes-are-clicked
        /// </summary>
        /// <param name="e">コールバックで渡されたイベント情報</param>
        private bool IsCheckBox(MouseButtonEventArgs e)
        {
            // Returns false when the press target is not a DependencyObject.
            var dependencyObject = e.OriginalSource as DependencyObject;
            if (dependencyObject != null)
            {
                // Walks up from the element under the pointer through its visual parents, so a
                // click on a CheckBox's inner border or text still counts as a CheckBox click.
                for (DependencyObject reference = dependencyObject; reference != null; reference = VisualTreeHelper.GetParent(reference))
                {
                    if (reference is CheckBox)
                        return true;
                }
            }
            return false;
        }

        #endregion CheckBox DataGridの選択切り替え対策
    }
}

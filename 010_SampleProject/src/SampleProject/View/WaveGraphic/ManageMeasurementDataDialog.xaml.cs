/*
 * Code-behind for the measurement data management page. On load it gives the hosting DialogWindow
 * manual sizing with minimum bounds. It also repairs row selection in the grid, so that a row
 * chosen by the view model shows as selected even when that row's container is virtualized.
 * Checkbox clicks in the grid ask the view model in DataContext to re-evaluate whether deletion is
 * enabled.
 */
using SolveRex.CustomControls;
using SolveRex.Utilities.Helpers;
using SampleProject.ViewModel.WaveGraphic;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 測定データ管理ダイアログ
    /// </summary>
    public partial class ManageMeasurementDataDialog : Page
    {
        //---------------
        // constructor
        //---------------
        /// <summary>
        /// デフォルトコンストラクタ
        /// </summary>
        public ManageMeasurementDataDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ページのLoadedイベント
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // Only minimums are set, so the window keeps its own starting size but cannot be
            // shrunk below 600 wide by 480 high.
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            window.SizeToContent = System.Windows.SizeToContent.Manual;
            window.MinHeight = 480;
            window.MinWidth = 600;
        }

        //--------------------
        // event handler
        //--------------------
        /// <summary>
        /// データグリッドの選択行が変わったときのイベント
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        /// <remarks>
        /// DataGridの古いスタイルを使っているためにこのような処理が必要になっている。
        /// ViewModel内で選択行の検索、選択状態のセットを行っているが、
        /// 仮想化が有効になっているとスティック選択になり選択出来ない。
        /// このイベントを使ってViewModel内で選択した行を再度選択状態にセットしている。
        /// </remarks>
        private void CustomDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Only a CustomDataGrid sender is handled; any other sender is ignored.
            if (!(sender is CustomDataGrid dataGrid))
            {
                return;
            }

            // 選択行
            var selectedRowIndex = dataGrid.SelectedIndex;
            // Runs only when the event added no items but the grid still reports a selected index
            // inside its item range. Example: 10 items, SelectedIndex 3, AddedItems empty, so the
            // branch runs. If AddedItems is null, the lifted comparison is false and nothing
            // happens.
            if (e.AddedItems?.Count <= 0 && selectedRowIndex >= 0 && (dataGrid.Items.Count > selectedRowIndex))
            {
                // ViewModel内で指定された選択行
                var addItem = dataGrid.Items[dataGrid.SelectedIndex];
                // ContainerFromIndex gives null when no row container has been generated, which is
                // the case for off-screen rows while virtualization is on.
                var rowContainer = dataGrid.ItemContainerGenerator.ContainerFromIndex(selectedRowIndex) as DataGridRow;
                if (rowContainer == null)
                {
                    // 選択行を表示するようにスクロールし、行部品を取得(仮想化されている場合にはスクロールしないと取得出来ない)
                    dataGrid.ScrollIntoView(addItem);
                    // The container is looked up again after scrolling. If it is still null, the
                    // row is left unmarked, but the event is marked handled anyway.
                    rowContainer = dataGrid.ItemContainerGenerator.ContainerFromIndex(selectedRowIndex) as DataGridRow;
                    if (rowContainer != null)
                    {
                        rowContainer.IsSelected = true;
                    }

                    e.Handled = true;
                    return;
                }

                // 選択状態をセット
                rowContainer.IsSelected = true;
                e.Handled = true;
            }
        }

        /// <summary>
        /// データグリッドのチェックボックスのクリックイベント
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        /// <remarks>ViewModelに直でバインディングしていると更新が行われないので、ここでボタンの判断をさせている</remarks>
        private void CheckBox_Click(object sender, RoutedEventArgs e)
        {
            ((ManageMeasurementDataDialogVm)DataContext)?.UpdateEnableDelete();
        }
    }
}

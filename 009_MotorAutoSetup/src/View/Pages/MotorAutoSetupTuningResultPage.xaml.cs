/*
 * Builds the columns of masDataGrid at run time, adding one column per entry in
 * MotorAutoSetupManager.Instance.ColumnDataSourceList after a fixed first column. When the
 * DataContext becomes a MotorAutoSetupTuningResultPageVm, the page gives the view model two
 * callbacks, one to rebuild the columns and one to reapply their visibility, and runs both once.
 * Each generated column binds its cells to MASDataGridItems[i] of the row item, and its checkbox
 * header binds to the view model's ColumnDataSourceList[i].IsSelected. A left-button press on the
 * grid is hit-tested, and the row and display column under the pointer are written to the view
 * model's CellInfoValue, or -1 for both if no cell was hit.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using SolveRex;
using System.Diagnostics.CodeAnalysis;
using MotorAutoSetup.Model;
using MotorAutoSetup.ViewModel.Pages;
using System.Windows.Input;
using System.Windows.Interactivity;
using System.Windows.Data;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// MotorAutoSetupTuningResultPage.xaml の相互作用ロジック
    /// </summary>
    public partial class MotorAutoSetupTuningResultPage : Page
    {
        public MotorAutoSetupTuningResultPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// DataContext変更時
        /// </summary>
        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // A DataContext of another type makes this cast throw; null, for example when the page
            // is detached, leaves everything unwired.
            var vm = ( MotorAutoSetupTuningResultPageVm ) DataContext;
            if (vm == null)
            {
                return;
            }

            // The callbacks are stored as delegates so the view model can rebuild columns or
            // reapply visibility later without a reference to the page.
            vm.InitDataGridColumnsAction = InitMultiDataGrid;
            vm.ChangeDataGridColumnsVisibilityAction = ChangeDataGridColumnsVisibility;

            // Columns must exist before visibility is applied, because
            // ChangeDataGridColumnsVisibility indexes into the columns that InitMultiDataGrid
            // creates.
            InitMultiDataGrid();
            ChangeDataGridColumnsVisibility();
        }

        /// <summary>
        /// MASDataGridを初期化
        /// </summary>
        private void InitMultiDataGrid()
        {

            if (( MotorAutoSetupTuningResultPageVm ) DataContext == null)
            {
                return;
            }
            // Passing 1 keeps the grid's first column and replaces every column after it.
            MakeDataGridColumns(MotorAutoSetupManager.Instance.ColumnDataSourceList, masDataGrid, 1);

        }

        /// <summary>
        /// データグリッド表示変更
        /// </summary>
        private void ChangeDataGridColumnsVisibility()
        {
            if (( MotorAutoSetupTuningResultPageVm ) DataContext == null)
            {
                return;
            }

            // Starts at 1 to skip the fixed first column, so source entry i maps to grid column i
            // + 1; with three entries, grid columns 1 to 3 are set. The list must not be longer
            // than when the columns were last built.
            var gridColumnNum = 1;
            foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
            {
                if (columnData.Visibility)
                {
                    masDataGrid.Columns[gridColumnNum].Visibility = Visibility.Visible;

                }
                else
                {

                    masDataGrid.Columns[gridColumnNum].Visibility = Visibility.Hidden;

                }

                gridColumnNum++;
            }

        }


        /// <summary>
        /// MASデータグリッドコラム作成
        /// </summary>
        /// <param name="columnDataSourceList">列データリスト</param>
        /// <param name="dataGrid">対象DataGrid</param>
        /// <param name="fixColumnNum">固定する列数</param>
        private void MakeDataGridColumns(List<TuningResultColumnData> columnDataSourceList,
            DataGrid dataGrid, int fixColumnNum)
        {

            var vm = ( MotorAutoSetupTuningResultPageVm ) DataContext;
            if (vm == null)
            {
                return;

            }

            // Removing from the end until only fixColumnNum columns remain makes repeated calls
            // rebuild the columns instead of appending more; with 5 columns and fixColumnNum 1,
            // four are removed.
            while (dataGrid.Columns.Count > fixColumnNum)
            {
                dataGrid.Columns.RemoveAt(dataGrid.Columns.Count - 1);
            }

            // index ties each new column to the same position in the view model's
            // ColumnDataSourceList and in each row's MASDataGridItems.
            var index = 0;
            foreach (var column in columnDataSourceList)
            {
                //背景色Style
                var style = new Style(typeof(DataGridCell));

                //Checkbox ヘッダー
                var cb1 = new CheckBox
                {
                    Content = column.MASFileData.FileName
                };
                // Source is set to vm because the header does not sit in a row's data context;
                // PropertyChanged pushes each tick to IsSelected at once.
                cb1.SetBinding(ToggleButton.IsCheckedProperty, new Binding($"ColumnDataSourceList[{index}].IsSelected")
                {
                    Mode = BindingMode.TwoWay,
                    UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged,
                    Source = vm
                });

                //選択中Cell文字色
                Trigger selected = new Trigger();
                selected.Property = DataGridCell.IsSelectedProperty;
                selected.Value = true;
                // Keeps selected cells' text black instead of the default selection foreground.
                selected.Setters.Add(new Setter(TextBlock.ForegroundProperty, new SolidColorBrush(Color.FromRgb(0,0,0))));
                
                //未選択要素のCell背景色
                DataTrigger disabled = new DataTrigger();
                // Gives cells a grey background when the item's Enables value matches False.
                disabled.Binding = new Binding($"MASDataGridItems[{index}].Enables") { Mode = BindingMode.TwoWay };
                disabled.Value = "False";
                disabled.Setters.Add(new Setter(Control.BackgroundProperty, new SolidColorBrush(Color.FromRgb(128,128,128))));

                //差異要素Cell
                DataTrigger diff = new DataTrigger();
                // Gives cells an orange background when the item's Diff value matches true.
                diff.Binding = new Binding($"MASDataGridItems[{index}].Diff") { Mode = BindingMode.TwoWay };
                diff.Value = "true";
                diff.Setters.Add(new Setter(Control.BackgroundProperty, new SolidColorBrush(Color.FromRgb(252, 175, 23))));

                //DataGridCell選択時のコマンド
                var triggers = Interaction.GetTriggers(masDataGrid);

                // Triggers are read from masDataGrid, not from the dataGrid parameter; the count
                // check attaches the SelectLineColorCommand trigger only once, however many
                // columns or rebuilds there are.
                if (triggers.Count < 1)
                {

                    // dynamic looks up SelectLineColorCommand on the DataContext at run time, so a
                    // missing property fails when this runs, not when it compiles.
                    dynamic vmVisiblilityTrriger = DataContext;

                    var eventVisibilityTrigger = new System.Windows.Interactivity.EventTrigger { EventName = "PreviewMouseLeftButtonDown" };

                    var actionVisibilityTrigger = new InvokeCommandAction
                    {
                        Command = vmVisiblilityTrriger.SelectLineColorCommand
                    };
                    eventVisibilityTrigger.Actions.Add(actionVisibilityTrigger);
                    triggers.Add(eventVisibilityTrigger);

                }

               
                    // The per-item ColorBrush is the base background, and style triggers override
                    // it whenever their conditions hold.
                    style.Setters.Add(new Setter(Control.BackgroundProperty,
                        new Binding($"MASDataGridItems[{index}].ColorBrush")));


                // Order matters: diff is added after disabled, so a cell that is both disabled and
                // different shows orange.
                style.Triggers.Add(selected);
                style.Triggers.Add(disabled);
                style.Triggers.Add(diff);


                //列生成
                var dataGridColumn = new DataGridTextColumn
                {
                    Header = cb1,
                    CellStyle = style
                };

                dataGridColumn.Width = DataGridLength.Auto;

                // Cells show DisplayValue of the item at this column's index in the row's
                // MASDataGridItems.
                dataGridColumn.Binding =
                    new Binding($"MASDataGridItems[{index}].DisplayValue");

                dataGrid.Columns.Add(dataGridColumn);
                index++;
            }

        }

        /// <summary>
        /// DataGridの指定されたポインタにある
        /// オブジェクトを取得
        /// </summary>
        /// <typeparam name="T">取得するオブジェクトの型</typeparam>
        /// <param name="dataGrid">対象となるDataGrid</param>
        /// <param name="point">ポインター座標</param>
        T GetDataGridObject<T>(DataGrid dataGrid, Point point)
        {
            // For the DataGridRow and DataGridCell types used here, default(T) is null, and
            // callers read null as nothing found.
            var returnObject = default(T);

            // HitTest returns the topmost visual at the point, often a TextBlock or border inside
            // a cell rather than the cell itself.
            var hit = VisualTreeHelper.HitTest(dataGrid, point);

            if (hit == null)
                return returnObject;

            var dp = hit.VisualHit;

            // Walks up the visual tree from the hit element until it finds a T or reaches the
            // root.
            while (dp != null)
            {
                if (dp is T)
                {

                    returnObject = (T) (object) dp;
                    break;
                }

                dp = VisualTreeHelper.GetParent(dp);
            }

            return returnObject;
        }


        [SuppressMessage("ReSharper", "Mvvm.ViewModelNotAssigned")]
        [SuppressMessage("ReSharper", "UseNameofExpression")]
        [SuppressMessage("ReSharper", "Mvvm.ViewModelNotSupplied")]

        private void MasDataGrid_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            
            // CellInfoValue is written through vm in every branch below, so this handler relies on
            // DataContext being the view model.
            var vm = ( MotorAutoSetupTuningResultPageVm ) DataContext;

            if (sender is DataGrid dataGrid)
            {
                var clickPosition = e.GetPosition(dataGrid);

                var gridRow = GetDataGridObject<DataGridRow>(dataGrid, clickPosition);
                if (gridRow == null)
                {
                    // Setting both fields to -1 marks that nothing was hit, so the view model does
                    // not keep the previous position.
                    vm.CellInfoValue.Row = -1;
                    vm.CellInfoValue.Columun = -1;
                    return;
                }

                // GetIndex gives the row's position in the grid's items.
                var row = gridRow.GetIndex();

                var gridCell = GetDataGridObject<DataGridCell>(dataGrid, clickPosition);

                if (gridCell == null)
                {
                    vm.CellInfoValue.Row = -1;
                    vm.CellInfoValue.Columun = -1;
                    return;
                }

                // DisplayIndex is the column's current on-screen position and counts the fixed
                // first column, so clicking the first generated column gives 1.
                var column = gridCell.Column.DisplayIndex;

                vm.CellInfoValue.Row = row;
                vm.CellInfoValue.Columun = column;
            }
        }
    }
}

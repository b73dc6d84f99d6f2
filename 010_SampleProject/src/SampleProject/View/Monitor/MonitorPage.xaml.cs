/*
 * Builds the per-amp columns of the monitor page's seven multi-axis data grids at runtime, and
 * hides or shows them per amp when the view model asks. When the DataContext changes, the page
 * hands two of its methods to the view model as callbacks and builds the columns at once, and the
 * view model can call them again later. Each rebuild keeps the first fixed column of a grid, drops
 * the rest, and adds one column per amp (two for the analog input grid), each bound to
 * MonitorItems at the amp's index. The visibility method relies on that layout, so column
 * positions must follow the amp order in TargetAmps.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Media;
using SampleProject.Model.Device;
using SampleProject.ViewModel.Monitor;

namespace SampleProject.View.Monitor
{
    /// <summary>
    /// MonitorPage.xaml の相互作用ロジック
    /// </summary>
    public partial class MonitorPage : Page
    {
        public MonitorPage()
        {
            InitializeComponent();
        }

        #region Event_Handler
        /// <summary>
        /// Forwards the start of a thumb drag to the view model; nothing happens when DataContext
        /// is not a MonitorPageVm.
        /// </summary>
        private void Drag_Started(object sender, DragStartedEventArgs e)
        {
            var viewModel = DataContext as MonitorPageVm;
            viewModel?.DragStartedCommand();
        }

        /// <summary>
        /// Counterpart of Drag_Started, telling the view model that the drag has ended.
        /// </summary>
        private void Drag_Completed(object sender, DragCompletedEventArgs e)
        {
            var viewModel = DataContext as MonitorPageVm;
            viewModel?.DragCompletedCommand();
        }

        /// <summary>
        /// Runs whenever the page gets a new DataContext; a null context is ignored, so callbacks
        /// are set only for a real view model.
        /// </summary>
        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            var viewModel = (MonitorPageVm)DataContext;
            if (viewModel == null) return;

            // The view model holds these delegates, so it can rebuild the columns or toggle one
            // amp's columns without any reference to the grids.
            viewModel.InitDataGridColumnsAction = InitMultiDataGrid;
            viewModel.ChangeDataGridColumnsVisibilityAction = ChangeDataGridColumnsVisibility;

            // Builds the columns straight away for the current TargetAmps.
            InitMultiDataGrid();
        }
        #endregion Event_Handler

        /// <summary>
        /// Rebuilds all seven grids from TargetAmps, each keeping one fixed leading column. The
        /// analog input grid uses its own builder, and only the physical, logical input and logical
        /// output grids get on/off cell colouring.
        /// </summary>
        private void InitMultiDataGrid()
        {
            var viewModel = (MonitorPageVm)DataContext;
            if (viewModel == null) return;

            // 複数台内部信号
            MakeDataGridColumns(viewModel.TargetAmps, multiInternalGrid, 1, false);

            // 複数台パルス信号
            MakeDataGridColumns(viewModel.TargetAmps, multiPulseGrid, 1, false);

            // 複数台エンコーダ信号
            MakeDataGridColumns(viewModel.TargetAmps, multiEncoderGrid, 1, false);

            // 複数台アナログ入力信号
            MakeAnalogInputDataGridColumns(viewModel.TargetAmps, multiAnalogInputGrid, 1);

            // 複数台物理信号
            MakeDataGridColumns(viewModel.TargetAmps, multiPhysicalGrid, 1, true, true);

            // 複数台論理入力信号
            MakeDataGridColumns(viewModel.TargetAmps, multiLogicalInGrid, 1, true);

            // 複数台論理出力信号
            MakeDataGridColumns(viewModel.TargetAmps, multiLogicalOutGrid, 1, true);
        }

        /// <summary>
        /// Shows or hides the columns that belong to one amp in every grid; an amp that is not in
        /// TargetAmps is ignored.
        /// </summary>
        private void ChangeDataGridColumnsVisibility(ServoAmp amp, Visibility visibility)
        {
            var viewModel = (MonitorPageVm)DataContext;
            if (viewModel == null) return;

            if (viewModel.TargetAmps.IndexOf(amp) < 0) return;

            var index = viewModel.TargetAmps.IndexOf(amp);

            // Column 0 is the fixed column, so the amp at index i sits at column i + 1; for
            // example, index 2 maps to column 3.
            multiInternalGrid.Columns[index + 1].Visibility = visibility;
            multiPulseGrid.Columns[index + 1].Visibility = visibility;
            multiEncoderGrid.Columns[index + 1].Visibility = visibility;
            // Amp index 2 maps to columns 5 and 6, right after the fixed column and the column
            // pairs of amps 0 and 1.
            multiAnalogInputGrid.Columns[(index * 2) + 1].Visibility = visibility; // 「2列」を1軸とするため
            multiAnalogInputGrid.Columns[(index * 2) + 2].Visibility = visibility;
            multiPhysicalGrid.Columns[index + 1].Visibility = visibility;
            multiLogicalInGrid.Columns[index + 1].Visibility = visibility;
            multiLogicalOutGrid.Columns[index + 1].Visibility = visibility;
        }

        /// <summary>
        /// complete multiFunctionTab only
        /// </summary>
        private void MakeDataGridColumns(List<ServoAmp> amps, DataGrid dataGrid, int fixColumnNum, bool isSignal, bool isPhysical = false)
        {
            // Removes every column after the first fixColumnNum, so repeated calls replace earlier
            // amp columns instead of adding to them; with fixColumnNum 1, a grid of 4 columns is
            // cut back to 1.
            while (dataGrid.Columns.Count > fixColumnNum)
            {
                dataGrid.Columns.RemoveAt(dataGrid.Columns.Count - 1);
            }

            var ampIndex = 0;
            // ampIndex must stay in step with the amp order, because each column binds to MonitorItems
            // at the same index.
            foreach (var info in amps)
            {
                // The header is the amp's display name, and the width follows the content unless
                // the physical case below sets it.
                var nameColumn = new DataGridTextColumn { Header = info.DisplayName };
                nameColumn.Width = DataGridLength.Auto;

                // Signal grids colour each cell by the bound item's DisplayValue: "-" gives a
                // light grey background, "0" white and "1" blue.
                if (isSignal)
                {
                    var displayValueRed = new DataTrigger
                    {
                        Binding = new Binding($"MonitorItems[{ampIndex}].DisplayValue"),
                        Value = "-"
                    };
                    displayValueRed.Setters.Add(new Setter(BackgroundProperty,
                        new SolidColorBrush(Color.FromRgb(211, 211, 211))));

                    // ConetDataGridCell.Triggersにデフォの設定が入っているので、
                    // 新たに option off か on で背景色を変える設定を加える
                    var displayValueWhite = new DataTrigger
                    {
                        Binding = new Binding($"MonitorItems[{ampIndex}].DisplayValue"),
                        Value = "0"
                    };
                    displayValueWhite.Setters.Add(new Setter(BackgroundProperty,
                        new SolidColorBrush(Color.FromRgb(255, 255, 255))));

                    var displayValueBlue = new DataTrigger
                    {
                        Binding = new Binding($"MonitorItems[{ampIndex}].DisplayValue"),
                        Value = "1"
                    };
                    displayValueBlue.Setters.Add(new Setter(BackgroundProperty,
                        new SolidColorBrush(Color.FromRgb(0, 0, 255))));

                    var offOnStyle = new Style(typeof(DataGridCell));
                    // If the ConetDataGridCell resource key holds something other than a Style,
                    // this cast throws.
                    offOnStyle.BasedOn = (Style)Application.Current.Resources["ConetDataGridCell"];
                    offOnStyle.Triggers.Add(displayValueWhite);
                    offOnStyle.Triggers.Add(displayValueBlue);
                    offOnStyle.Triggers.Add(displayValueRed);
                    nameColumn.CellStyle = offOnStyle;

                    // In the physical grid, cells show the item's DisplayName, and the triggers
                    // also set the text colour: white on the blue "1" background and grey on the
                    // others.
                    if (isPhysical)
                    {
                        // "PIN"+"AXIS"、物理入力信号はそれぞれ幅を広げて、名前も出す
                        nameColumn.Width = 218;
                        nameColumn.Binding = new Binding($"MonitorItems[{ampIndex}].DisplayName");
                        displayValueBlue.Setters.Add(new Setter(ForegroundProperty,
                                                    new SolidColorBrush(Color.FromRgb(255, 255, 255))));
                        displayValueWhite.Setters.Add(new Setter(ForegroundProperty,
                                                    new SolidColorBrush(Color.FromRgb(189, 189, 189))));
                        displayValueRed.Setters.Add(new Setter(ForegroundProperty,
                                                    new SolidColorBrush(Color.FromRgb(189, 189, 189))));
                    }
                }
                else
                {
                    // ON/OFFでないものは普通のやつ(色なし)
                    nameColumn.Binding = new Binding($"MonitorItems[{ampIndex}].DisplayValue");
                    // Value grids show DisplayValue as text, and only the "-" trigger applies,
                    // which greys the cell.
                    var displayValueRed = new DataTrigger
                    {
                        Binding = new Binding($"MonitorItems[{ampIndex}].DisplayValue"),
                        Value = "-"
                    };
                    displayValueRed.Setters.Add(new Setter(BackgroundProperty,
                        new SolidColorBrush(Color.FromRgb(211, 211, 211))));
                    var noOnOffStyle = new Style(typeof(DataGridCell));
                    noOnOffStyle.BasedOn = (Style)Application.Current.Resources["ConetDataGridCell"];
                    noOnOffStyle.Triggers.Add(displayValueRed);
                    nameColumn.CellStyle = noOnOffStyle;
                }

                dataGrid.Columns.Add(nameColumn);
                ++ampIndex;
            }
        }

        /// <summary>
        /// Builds two columns per amp in the analog input grid: first a 130-wide column bound to
        /// PinAndDisplayName under the amp's display name, then a value column bound to
        /// DisplayValue, headed by the name without its nickname plus the AxisValue resource text.
        /// ChangeDataGridColumnsVisibility depends on this pair order.
        /// </summary>
        private void MakeAnalogInputDataGridColumns(List<ServoAmp> amps, DataGrid dataGrid, int fixColumnNum)
        {
            // Same trimming as in MakeDataGridColumns, leaving only the first fixColumnNum
            // columns.
            while (dataGrid.Columns.Count > fixColumnNum)
            {
                dataGrid.Columns.RemoveAt(dataGrid.Columns.Count - 1);
            }

            var ampIndex = 0;
            foreach (var info in amps)
            {
                var nameColumn = new DataGridTextColumn { Header = info.DisplayName };
                nameColumn.Width = 130;
                nameColumn.Binding = new Binding($"MonitorItems[{ampIndex}].PinAndDisplayName");
                dataGrid.Columns.Add(nameColumn);

                var valueColumn = new DataGridTextColumn { Header = info.DisplayNameWithoutNickName + Properties.Resources.AxisValue };
                valueColumn.Width = new DataGridLength(50, DataGridLengthUnitType.Auto);
                valueColumn.Binding = new Binding($"MonitorItems[{ampIndex}].DisplayValue");
                dataGrid.Columns.Add(valueColumn);
                ++ampIndex;
            }
        }
    }
}

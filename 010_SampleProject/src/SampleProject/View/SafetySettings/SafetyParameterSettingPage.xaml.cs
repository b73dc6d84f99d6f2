/*
 * Builds and manages the parameter columns of a WPF DataGrid on a safety parameter page. There is
 * one column per entry of the manager's SafetyParameterDatas, placed after the fixed leading
 * columns. When the DataContext becomes the page's view model, the page gives it three delegates
 * (rebuild the columns, rename a header, resize the grid) and then asks it to load its rows, so
 * column changes are driven from the view model. Each column gets cell templates, built in code,
 * that bind to Parameters[n] of the row item, plus styles for selection and a differing-value
 * highlight. Focus handlers record the active combo box cell so the mouse wheel can step its
 * selection, and layout handlers size the grid against the surrounding scroll viewer.
 */
using SolveRex.CustomControls;
using SampleProject.Model;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Utility;
using SampleProject.View.ParameterSettings;
using SampleProject.ViewModel;
using SampleProject.ViewModel.ParameterSettings;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;

namespace SampleProject.View.SafetySettings
{
    /// <summary>
    /// Interaction logic for SafetyParameterSettingPage.xaml
    /// </summary>
    public partial class SafetyParameterSettingPage : Page
    {
        #region フィールド

        /// <summary>
        /// Last view model that received this page's delegates, kept so they can be cleared once
        /// the DataContext becomes null.
        /// </summary>
        private ViewModel.SafetySettings.SafetyParameterSettingPageVm prevViewModel;

        /// <summary>
        /// 最後にフォーカスされたコンボボックスのセルの番号。フォーカスされていないときは-1
        /// </summary>
        private int lastColumnNo = -1;

        /// <summary>
        /// 最後にフォーカスされたコンボボックスのパラメータの行。フォーカスされていないときはnull。
        /// </summary>
        private ParameterDataGridRowItem lastRow;

        /// <summary>
        /// 固定されたDataGridのカラム数。
        /// この数字に1を足した値が実際の列番号を表す。
        /// </summary>
        private readonly int numDataGridFrozenColumn = 5;

        /// <summary>
        /// Maps each parameter list to the DataGrid column index showing it. List does not override
        /// equality, so lookups match by reference. It is filled by InitParameterDataGrid and read
        /// by ChangeDataGridColumnsHeader.
        /// </summary>
        private Dictionary<List<Parameter>, int> parameterDataGridColumnDictionary = new Dictionary<List<Parameter>, int>();

        #endregion

        public SafetyParameterSettingPage()
        {
            InitializeComponent();
        }

        #region イベントハンドラ

        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            var viewModel = (SampleProject.ViewModel.SafetySettings.SafetyParameterSettingPageVm)this.DataContext;
            if (viewModel == null)
            {
                // A null DataContext means the page is detached, so the previous view model's
                // delegates are set to null and it keeps no references to this page's methods.
                if (this.prevViewModel != null)
                {
                    this.prevViewModel.InitDataGridColumnsAction = null;
                    this.prevViewModel.ChangeDataGridColumnsHeader = null;
                    this.prevViewModel.UpdateDataGridVisibleWidth = null;
                }

                return;
            }

            viewModel.InitDataGridColumnsAction = InitParameterDataGrid;
            viewModel.ChangeDataGridColumnsHeader = ChangeDataGridColumnsHeader;
            viewModel.UpdateDataGridVisibleWidth = UpdateDataGridVisibleWidth;

            // The delegates are assigned first, so they are already in place when the view model's
            // InitParameterDataGridItems runs.
            this.prevViewModel = viewModel;

            viewModel.InitParameterDataGridItems();
        }

        private void ChangeDataGridColumnsHeader(List<Parameter> columnParameterData, string headerName)
        {
            // The lookup matches the same list instance that was registered when the columns were
            // built. An unknown list leaves every header unchanged.
            if (this.parameterDataGridColumnDictionary.TryGetValue(columnParameterData, out var columnIndex))
            {
                // Dispatcher.Invoke runs the assignment synchronously on the UI thread, so callers
                // on other threads can use this. The header becomes a plain string in place of the
                // trimming TextBlock built in InitParameterDataGrid.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    this.paramDataGrid.Columns[columnIndex].Header = headerName;
                    return headerName;
                });
            }
        }

        /// <summary>
        /// パラメータ表示時のDataGridの列情報を初期化します。
        /// </summary>
        private void InitParameterDataGrid()
        {
            var viewModel = (SampleProject.ViewModel.SafetySettings.SafetyParameterSettingPageVm)this.DataContext;
            if (viewModel == null)
            {
                return;
            }

            // The old visibility states are copied before the clear, so a parameter list that
            // already had a column keeps its visible or collapsed state. Because matching is by
            // list reference, a new list instance counts as a new column.
            var visibility = new Dictionary<List<Parameter>, Visibility>();
            foreach (var item in viewModel.ParameterVisibility)
            {
                visibility.Add(item.Key, item.Value);
            }

            viewModel.ParameterVisibility.Clear();
            this.parameterDataGridColumnDictionary.Clear();

            while (this.paramDataGrid.Columns.Count > numDataGridFrozenColumn) this.paramDataGrid.Columns.RemoveAt(this.paramDataGrid.Columns.Count - 1);

            // Only the leading fixed columns survive the removal loop, so their count is the
            // offset of the first parameter column. With five fixed columns, parameter number 2
            // lands at column index 7.
            var frozenColumnCount = this.paramDataGrid.Columns.Count;
            var count = 0;
            // Starts from the number of previously visible columns, so new columns add to that
            // total. New columns stay visible only while the total is below 32. For example, with
            // 30 already visible and four new lists, two new columns are shown and two are
            // collapsed.
            var visibleCount = visibility.Count(x => x.Value == Visibility.Visible);
            var parameterDatas = PanatermManager.Instance.SafetyParameterDatas;

            foreach (var colKey in parameterDatas)
            {
                // Parameters that also exist in ParameterFileDatas get editors that are always
                // disabled, whatever their CanEdit value.
                bool isFileData = PanatermManager.Instance.ParameterFileDatas.ContainsKey(colKey.Key);
                var template = new ParameterDataGridCellEditTemplateSelector(numDataGridFrozenColumn)
                {
                    NumericTemplate = CreateNumericEditTemplate(count, isFileData),
                    EnumTemplate = CreateEnumEditTemplate(count, isFileData)
                };
                var dataTrigger = new DataTrigger();
                // The trigger watches the row's IsDifferFlags at the same position n as the
                // parameter, and colours the cell background while that flag reads "True".
                dataTrigger.Binding = new Binding($"IsDifferFlags[{count}]");
                dataTrigger.Value = "True";
                dataTrigger.Setters.Add(new Setter(DataGridCell.BackgroundProperty, new SolidColorBrush(Color.FromRgb(255, 224, 178))));

                const bool isSelected = true;
                var triggerSelection = new Trigger
                {
                    Property = DataGridCell.IsSelectedProperty,
                    Value = isSelected
                };
                triggerSelection.Setters.Add(new Setter(DataGridCell.BackgroundProperty, new SolidColorBrush(Color.FromRgb(215, 225, 255))));
                triggerSelection.Setters.Add(new Setter(DataGridCell.BorderBrushProperty, new SolidColorBrush(Color.FromRgb(215, 225, 255))));
                var cellStyle = new Style(typeof(DataGridCell));
                cellStyle.Setters.Add(new Setter(DataGridCell.BorderBrushProperty, new SolidColorBrush(Color.FromRgb(189, 189, 189))));
                cellStyle.Triggers.Add(triggerSelection);
                // The data trigger is added after the selection trigger, so on a cell that is both
                // selected and differing, its background wins, while the selection border still
                // applies.
                cellStyle.Triggers.Add(dataTrigger);

                var column = new DataGridTemplateColumn()
                {
                    Header = new TextBlock() { Text = colKey.Key, TextTrimming = TextTrimming.CharacterEllipsis },
                    Width = 270,
                    CellTemplateSelector = template,
                    CellStyle = cellStyle
                };

                // Lists seen in the previous build restore their stored visibility. Only unseen
                // lists are subject to the 32-column cap below.
                if (visibility.ContainsKey(colKey.Value))
                {
                    column.Visibility = visibility[colKey.Value];
                }
                else
                {
                    if (visibleCount < 32)
                    {
                        ++visibleCount;
                    }
                    else
                    {
                        column.Visibility = Visibility.Collapsed;
                    }
                }

                this.paramDataGrid.Columns.Add(column);
                // The column's final visibility is stored back in the view model, so the next
                // rebuild can restore it.
                viewModel.ParameterVisibility.Add(colKey.Value, column.Visibility);
                this.parameterDataGridColumnDictionary.Add(colKey.Value, count + frozenColumnCount);

                ++count;
            }
        }

        /// <summary>
        /// 数値編集用のテンプレートを作って返します。
        /// </summary>
        /// <param name="columnNo"></param>
        private DataTemplate CreateNumericEditTemplate(int columnNo, bool isFileData)
        {
            // The binding path targets the row's Parameters entry at this column's position, such
            // as "Parameters[0]" for the first parameter column.
            var path = "Parameters[" + columnNo + "]";

            var numericBoxFactory = new FrameworkElementFactory(typeof(NumericBox));
            numericBoxFactory.SetValue(MarginProperty, new Thickness(4));
            numericBoxFactory.SetValue(NumericBox.DecimalPlacesProperty, new Binding(path + ".DecimalPlaces"));
            numericBoxFactory.SetValue(NumericBox.LongValueProperty, new Binding(path + ".NumericValue")
            {
                Mode = BindingMode.TwoWay,
                UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
            });
            numericBoxFactory.SetValue(NumericBox.MaximumProperty, new Binding(path + ".MaxValue"));
            numericBoxFactory.SetValue(NumericBox.MinimumProperty, new Binding(path + ".MinValue"));
            numericBoxFactory.SetValue(StyleProperty, (Style)this.FindResource("ConetTextBox"));
            // LongValue and Value are both bound two-way to the same NumericValue with IsLongValue
            // set, and they push edits back on every property change rather than on lost focus.
            numericBoxFactory.SetValue(NumericBox.IsLongValueProperty, true);
            numericBoxFactory.SetValue(NumericBox.ValueProperty, new Binding(path + ".NumericValue")
            {
                Mode = BindingMode.TwoWay,
                UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
            });



            if (isFileData)
            {
                numericBoxFactory.SetValue(IsEnabledProperty, false);
            }
            else
            {
                numericBoxFactory.SetValue(IsEnabledProperty, new Binding(path + ".CanEdit"));
            }

            numericBoxFactory.AddHandler(GotFocusEvent, new RoutedEventHandler(this.NumericBox_GotFocus));
            // Tag is bound to the Parameter object itself. SetNumericBoxSelectedParameter returns
            // early unless Tag holds a Parameter.
            numericBoxFactory.SetValue(TagProperty, new Binding(path));

            var template = new DataTemplate
            {
                VisualTree = numericBoxFactory,
            };

            return template;
        }

        private void NumericBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // GotFocus is a routed event, so OriginalSource may be an inner element. The selection
            // is only updated when the NumericBox itself received focus.
            var textBox = e.OriginalSource as NumericBox;
            if (textBox == null)
            {
                return;
            }

            SetNumericBoxSelectedParameter(textBox);
        }

        /// <summary>
        /// 数値編集用のボックスにて、編集中のパラメータを指す
        /// Tagプロパティを設定する。
        /// </summary>
        /// <param name="textBox"></param>
        private void SetNumericBoxSelectedParameter(TextBox textBox)
        {
            // The cell content inherits the row's item as DataContext, so this finds the row being
            // edited.
            var item = (textBox.DataContext as ParameterDataGridRowItem);
            if (item == null)
            {
                return;
            }

            //TextBoxのTagプロパティにはターゲットのパラメータが指定されている
            if (textBox.Tag is Parameter == false)
            {
                //予期しないメッセージなので今のところやることないな。
                return;
            }

            var viewModel = this.DataContext as SampleProject.ViewModel.SafetySettings.SafetyParameterSettingPageVm;
            if (viewModel == null)
            {
                return;
            }

            // SelectedParameterIndex becomes the row's position in ParameterDataGridRows, matched
            // by reference, or -1 if the row is not there. For example, focusing a box in the
            // third row sets 2.
            viewModel.SelectedParameterIndex = this.DataContext is SampleProject.ViewModel.SafetySettings.SafetyParameterSettingPageVm
                ? viewModel.ParameterDataGridRows.Select((rowItem, index) => new { rowItem, index })
                                                 .FirstOrDefault(x => x.rowItem == item)?.index ?? -1
                : -1;
        }

        /// <summary>
        /// 列挙型パラメータ編集用コントロールをDataTemplateで作って返します。
        /// </summary>
        /// <param name="columnNo">コントロールを編集するパラメータが属するセルの番号</param>
        /// <returns>列挙型編集用コントロールを持つDataTemplate</returns>
        private DataTemplate CreateEnumEditTemplate(int columnNo, bool isFileData)
        {
            var path = "Parameters[" + columnNo + "]";

            var comboBoxFactory = new FrameworkElementFactory(typeof(ComboBox));
            // A NaN width means no fixed width, so with Stretch alignment the combo box fills the
            // cell.
            comboBoxFactory.SetValue(WidthProperty, double.NaN);
            comboBoxFactory.SetValue(MarginProperty, new Thickness(4));
            comboBoxFactory.SetValue(HorizontalAlignmentProperty, HorizontalAlignment.Stretch);
            // The name carries the column number. The focus and wheel handlers read it back with
            // Split('_')[1], so "Parameters_3" yields 3; changing this format breaks them.
            comboBoxFactory.SetValue(NameProperty, "Parameters_" + columnNo);

            if (isFileData)
            {
                comboBoxFactory.SetValue(IsEnabledProperty, false);
            }
            else
            {
                comboBoxFactory.SetBinding(IsEnabledProperty, new Binding(path + ".CanEdit"));
            }

            comboBoxFactory.SetBinding(ItemsControl.ItemsSourceProperty, new Binding(path + ".SelectItems"));
            comboBoxFactory.SetBinding(Selector.SelectedIndexProperty, new Binding(path + ".SelectedIndex")
            {
                UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
            });
            comboBoxFactory.AddHandler(GotFocusEvent, new RoutedEventHandler(this.ComboBox_GotFocus));
            comboBoxFactory.AddHandler(LostFocusEvent, new RoutedEventHandler(this.ComboBox_LostFocus));
            // The wheel handler steps the selection only for the combo box recorded by
            // ComboBox_GotFocus.
            comboBoxFactory.AddHandler(MouseWheelEvent, new MouseWheelEventHandler(this.ComboBox_MouseWheel));

            var template = new DataTemplate
            {
                VisualTree = comboBoxFactory,
            };

            return template;
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            UpdateDataGridVisibleWidth();
        }

        private void ParamDataGrid_LayoutUpdated(object sender, EventArgs e)
        {
            UpdateDataGridVisibleWidth();
        }

        private void UpdateDataGridVisibleWidth()
        {
            // Returning here when no parameter column exists also keeps Max below from running on
            // an empty sequence, which would throw.
            if (!this.paramDataGrid.Columns.Skip(numDataGridFrozenColumn).Any())
            {
                return;
            }

            var frozenWidth = this.paramDataGrid.Columns.Take(numDataGridFrozenColumn).Sum(x => x.ActualWidth);
            // The width needed is all fixed columns plus the widest parameter column. For example,
            // fixed columns totalling 600 and 270-wide parameter columns give 870.
            var dataGridVisibleWidth = frozenWidth + this.paramDataGrid.Columns.Skip(numDataGridFrozenColumn).Max(x => x.ActualWidth);

            // If the viewer is at least that wide, the grid auto-sizes with no horizontal scroll
            // bar. Otherwise the grid is set to exactly that width and the viewer scrolls it.
            if (this.scrollViewer.ActualWidth >= dataGridVisibleWidth)
            {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                this.paramDataGrid.Width = double.NaN;
            }
            else
            {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto;
                this.paramDataGrid.Width = dataGridVisibleWidth;
            }
        }

        private void CustomPopup_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Marking the event handled stops the mouse-down from routing further up to the
            // popup's ancestors.
            e.Handled = true;
        }

        private void ComboBox_GotFocus(object sender, RoutedEventArgs e)
        {
            var comboBox = e.OriginalSource as ComboBox;
            // Only combo boxes that have items are recorded, so an empty one never becomes the
            // wheel target.
            if (comboBox != null && comboBox.Items != null && comboBox.Items.Count > 0)
            {
                if (comboBox.DataContext is ParameterDataGridRowItem dataContext)
                {
                    this.lastColumnNo = int.Parse(comboBox.Name.Split('_')[1]);
                    this.lastRow = dataContext;
                }
            }
        }

        private void ComboBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // The reset happens only when the event came from the combo box itself (Source), and
            // only if that combo box belongs to the remembered row.
            if (e.OriginalSource == e.Source)
            {
                var comboBox = e.OriginalSource as ComboBox;
                // Only the row is compared here, not the column number, so leaving any combo box
                // in the remembered row clears the record.
                if (comboBox != null && comboBox.DataContext == this.lastRow)
                {
                    this.lastColumnNo = -1;
                    this.lastRow = null;
                }
            }
        }

        private void ComboBox_MouseWheel(object sender, System.Windows.Input.MouseWheelEventArgs e)
        {
            var comboBox = sender as ComboBox;
            if (comboBox != null)
            {
                if (comboBox.IsDropDownOpen)
                {
                    // While the drop-down is open, the event is marked handled so it does not
                    // bubble on to ancestors such as the scroll viewer.
                    e.Handled = true;
                }
                else
                {
                    var columnNo = int.Parse(comboBox.Name.Split('_')[1]);
                    // The wheel changes the selection only on the combo box under the mouse that
                    // last took focus, matched by row and column. Any other combo box leaves the
                    // event unhandled, so the page scrolls normally.
                    if (comboBox.IsMouseOver && comboBox.DataContext == this.lastRow && columnNo == this.lastColumnNo)
                    {
                        e.Handled = true;
                        // Wheel up (positive delta) moves to the previous entry, stopping at index
                        // 0. Wheel down moves to the next entry.
                        if (e.Delta > 0)
                        {
                            if (comboBox.SelectedIndex > 0)
                            {
                                comboBox.SelectedIndex--;
                            }
                        }
                        else if (e.Delta < 0)
                        {
                            comboBox.SelectedIndex++;
                        }
                    }
                }
            }
        }

        #endregion
    }
}

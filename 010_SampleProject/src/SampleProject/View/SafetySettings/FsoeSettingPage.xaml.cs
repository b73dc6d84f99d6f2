/*
 * Builds the WPF page that edits FSoE setting parameters in a data grid. The first columns are
 * fixed in XAML, and the remaining columns are generated in code, one per entry of
 * WelvarexManager.Instance.FsoeSettingDatas. When the DataContext becomes a FsoeSettingPageVm, the
 * page hands it three delegates (rebuild columns, change a header, update the width) and then
 * calls InitParameterDataGridItems, so the view model decides when those page routines run. Each
 * generated column picks a numeric, combo-box or text cell template bound to Parameters[n] of the
 * row item. The page keeps a map from each parameter list to its absolute column index. The
 * combo-box focus handlers record the focused row and column, so the mouse wheel steps only the
 * choice of the combo box that last took focus.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Markup;
using System.Windows.Threading;
using System.Windows.Input;
using SolveRex.CustomControls;
using System.Data;
using SampleProject.Utility;
using SampleProject.Model.ParameterSettings;
using SampleProject.ViewModel.ParameterSettings;
using SampleProject.ViewModel.SafetySettings;
using SampleProject.Model.Managers;
using SampleProject.View.ParameterSettings;

namespace SampleProject.View.SafetySettings
{
    public partial class FsoeSettingPage : Page
    {
        // numDataGridFrozenColumn 列数分データグリッドの表示列数に加算しているため、列数が違うとスクロールバーが正しく動かなくなります.
        private readonly int numDataGridFrozenColumn = 5; // 表示する固定列数

        public FsoeSettingPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Holds the view model that last received this page's delegates, so they can be detached
        /// when the DataContext is cleared; it is not reset to null after detaching.
        /// </summary>
        private FsoeSettingPageVm prevViewModel;

        /// <summary>
        /// データコンテキストの変更通知
        /// </summary>
        /// <param name="sender">事象発生元オブジェクト</param>
        /// <param name="e">事象発生引数オブジェクト</param>
        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // This is a direct cast, so a null DataContext passes through as null, while an object
            // of any other type would throw InvalidCastException here.
            var viewModel = (FsoeSettingPageVm)this.DataContext;
            if (viewModel == null)
            {
                // Detaching the delegates stops a view model that is no longer shown from calling
                // back into this page's grid.
                if (prevViewModel != null)
                {
                    prevViewModel.InitDataGridColumnsAction = null;
                    prevViewModel.ChangeDataGridColumnsHeader = null;
                    prevViewModel.UpdateDataGridVisibleWidth = null;
                }
                return;
            }

            // The delegates are wired before InitParameterDataGridItems runs, so any of them the
            // view model invokes during that call already points at this page.
            viewModel.InitDataGridColumnsAction = InitParameterDataGrid;
            viewModel.ChangeDataGridColumnsHeader = ChangeDataGridColumnsHeader;
            viewModel.UpdateDataGridVisibleWidth = UpdateDataGridVisibleWidth;

            prevViewModel = viewModel;

            viewModel.InitParameterDataGridItems();
        }

        /// <summary>
        /// Dictionaryに登録してある各DataGridColumnのHeader文字列を変更する.
        /// </summary>
        /// <param name="columnParameterData">各DataGridColumn毎の参照元パラメータのリスト</param>
        /// <param name="headerName">変更後のHeader文字列</param>
        private void ChangeDataGridColumnsHeader(List<Parameter> columnParameterData, string headerName)
        {
            int columnNo;
            // List<T> keeps reference equality, so only the same list instance that was registered
            // in InitParameterDataGrid finds a column; any other list, even with equal contents,
            // leaves every header unchanged.
            if (parameterDataGridColumnDictionary.TryGetValue(columnParameterData, out columnNo))
            {
                // The header is set through the application dispatcher, so a caller on another
                // thread is marshalled to the UI thread, and Invoke blocks that caller until the
                // header is set; the returned name is discarded.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    string name;
                    // columnNo already includes the frozen-column offset, so it indexes Columns
                    // directly; the plain string replaces the trimming TextBlock header set when
                    // the column was built.
                    DataGridColumn column = this.paramDataGrid.Columns[columnNo];
                    column.Header = name = headerName;
                    return name;
                });
            }
        }

        /// <summary>
        /// 表示するDataGridColumnを制御するためのパラメーターリストと, DataGridColumnのディクショナリ.
        /// Key: 表示するパラメーターリストの参照
        /// Value: 対応するDataGirdColumns
        /// </summary>
        private Dictionary<List<Parameter>, int> parameterDataGridColumnDictionary = new Dictionary<List<Parameter>, int>();

        /// <summary>
        /// パラメータ設定用のデータグリッドを初期化する
        /// </summary>
        private void InitParameterDataGrid()
        {
            var viewModel = (FsoeSettingPageVm)this.DataContext;
            if (viewModel == null)
            {
                return;
            }

            // 表示するDataGrid Columnを保持するためのディクショナリを生成する.
            var visibleParameters = new Dictionary<List<Parameter>, Visibility>();
            foreach (var kvp in viewModel.ParameterVisibility)
            {
                visibleParameters.Add(kvp.Key, kvp.Value);
            }
            // The map is refilled below with one entry per generated column, in FsoeSettingDatas
            // order.
            viewModel.ParameterVisibility.Clear();

            // parameterDataGridColumnを初期化する.
            this.parameterDataGridColumnDictionary.Clear();

            // フリーズ列分除いて、データグリッドの列数を削除する
            while (this.paramDataGrid.Columns.Count > this.numDataGridFrozenColumn)
            {
                // Columns are removed from the end until only numDataGridFrozenColumn remain, so
                // the XAML-defined frozen columns stay; if there are already that many or fewer,
                // nothing is removed.
                this.paramDataGrid.Columns.RemoveAt(this.paramDataGrid.Columns.Count - 1);
            }

            // This is the real remaining count, not the constant, and it becomes the index offset
            // stored for each generated column.
            int frozenColumnsCount = paramDataGrid.Columns.Count;

            int columnNo = 0;
            // Counts the columns that were visible before the rebuild; this is the starting budget
            // that limits how many new columns are shown.
            int numColumnsVisible = visibleParameters.Count(x => x.Value == Visibility.Visible);

            // Each key is the header text and the lookup key into ParameterFileDatas, and each
            // value is the parameter list used as the dictionary key.
            foreach (var keyValue in WelvarexManager.Instance.FsoeSettingDatas)
            {
                // When the key is also found in ParameterFileDatas, all three templates build
                // disabled editors for this column.
                bool isFileData = WelvarexManager.Instance.ParameterFileDatas.ContainsKey(keyValue.Key);

                // Bind用オブジェクトより、データグリッド.
                var columnNoForBinding = columnNo;
                // Every template binds Parameters[columnNo] of the row item, so the n-th generated
                // column edits the n-th parameter of each row.
                var parameterDataGridCellEditTemplateSelector = new ParameterDataGridCellEditTemplateSelector(numDataGridFrozenColumn)
                {
                    NumericTemplate = this.CreateNumericEditTemplate(columnNoForBinding, isFileData),
                    EnumTemplate = CreateEnumEditTemplate(columnNoForBinding, isFileData),
                    TextTemplate = CreateTextValueEditTemplate(columnNoForBinding, isFileData),
                };

                // IsDifferに従って、背景色を変更するトリガー.
                DataTrigger isDifferDataTrigger = new DataTrigger();
                // The binding reads IsDifferFlags at the same generated-column position as the
                // templates.
                isDifferDataTrigger.Binding = new Binding(String.Format("IsDifferFlags[{0}]", columnNo));
                isDifferDataTrigger.Value = "True";
                isDifferDataTrigger.Setters.Add(new Setter(Control.BackgroundProperty, new SolidColorBrush(Color.FromRgb(255, 224, 178))));    // Orange 200 #FFFFE0B2

                // Cellの選択状態を示す設定を行う.
                bool isSelectedValue = true;
                Trigger isSelectedTrigger = new Trigger();
                isSelectedTrigger.Property = DataGridCell.IsSelectedProperty;
                isSelectedTrigger.Value = isSelectedValue;
                isSelectedTrigger.Setters.Add(new Setter(Control.BackgroundProperty, new SolidColorBrush(Color.FromRgb(215, 225, 255))));
                isSelectedTrigger.Setters.Add(new Setter(Control.BorderBrushProperty, new SolidColorBrush(Color.FromRgb(215, 225, 255))));

                // Later triggers take precedence in WPF, so a differing cell keeps the orange
                // background even while selected; the selection border colour still applies.
                var cellStyle = new Style(typeof(DataGridCell));
                cellStyle.Setters.Add(new Setter(Control.BorderBrushProperty, new SolidColorBrush(Color.FromRgb(189, 189, 189)))); //GreyNo.400 #FFBDBDBD
                cellStyle.Triggers.Add(isSelectedTrigger);
                cellStyle.Triggers.Add(isDifferDataTrigger);

                //ヘッダー表示等を含めたデータグリッドの列を生成する
                DataGridTemplateColumn dataGridColumn = new DataGridTemplateColumn
                {
                    Header = new TextBlock { Text = keyValue.Key, TextTrimming = TextTrimming.CharacterEllipsis },
                    Width = 270,
                    CellTemplateSelector = parameterDataGridCellEditTemplateSelector,
                    CellStyle = cellStyle,
                };

                // 表示しているDataGridColumnのVisibiltyの状態を維持する.
                if (visibleParameters.ContainsKey(keyValue.Value))
                {
                    dataGridColumn.Visibility = visibleParameters[keyValue.Value];
                }
                else
                {
                    // New lists are shown until 32 columns are visible. For example, with 30
                    // visible columns and 4 new lists, the first two new columns are shown and the
                    // last two are collapsed.
                    if (numColumnsVisible < 32)
                    {
                        numColumnsVisible++;
                    }
                    else
                    {
                        dataGridColumn.Visibility = Visibility.Collapsed;
                    }
                }

                //データグリッドにデータ列を追加する
                paramDataGrid.Columns.Add(dataGridColumn);
                // The final visibility is recorded so that the next rebuild can restore it.
                viewModel.ParameterVisibility.Add(keyValue.Value, dataGridColumn.Visibility);

                // 各サーボ毎のパラメーターリストと、
                //表示列に対してのDataGridColumnsのディクショナリを生成する.
                this.parameterDataGridColumnDictionary.Add(keyValue.Value, columnNo + frozenColumnsCount);

                columnNo++;
            }
        }

        /// <summary>
        /// 数値編集用のブロック要素を生成
        /// </summary>
        /// <param name="columnNo">コラムNO</param>
        /// <returns>数値編集用のブロック要素</returns>
        private DataTemplate CreateNumericEditTemplate(int columnNo, bool isFileData)
        {
            var itemsSource = "Parameters[" + columnNo.ToString() + "]";

            FrameworkElementFactory element = new FrameworkElementFactory(typeof(NumericBox));
            element.SetValue(NumericBox.MarginProperty, new Thickness(4));
            // LongValue and Value are both bound two-way to NumericValue, and each pushes changes
            // back on every property change rather than on focus loss.
            element.SetValue(NumericBox.DecimalPlacesProperty, new Binding(itemsSource + ".DecimalPlaces"));
            element.SetValue(NumericBox.LongValueProperty, new Binding(itemsSource + ".NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            element.SetValue(NumericBox.MaximumProperty, new Binding(itemsSource + ".MaxValue"));
            element.SetValue(NumericBox.MinimumProperty, new Binding(itemsSource + ".MinValue"));
            // FindResource throws if ConetTextBox cannot be found from this page.
            element.SetValue(NumericBox.StyleProperty, (Style)FindResource("ConetTextBox"));
            element.SetValue(NumericBox.IsLongValueProperty, true);
            element.SetValue(NumericBox.ValueProperty, new Binding(itemsSource + ".NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            // A file-data column is always disabled; otherwise the enabled state follows the
            // parameter's CanEdit.
            if (isFileData)
            {
                element.SetValue(NumericBox.IsEnabledProperty, false);
            }
            else
            {
                element.SetValue(NumericBox.IsEnabledProperty, new Binding(itemsSource + ".CanEdit"));
            }
            // Because the handler is set on the factory, every NumericBox created from this
            // template gets it.
            element.AddHandler(TextBox.GotFocusEvent, new RoutedEventHandler(NumericBox_GotFocus));
            // The Tag holds the bound Parameter object, which SetNumericBoxSelectedParameter
            // checks before recording the row.
            element.SetValue(NumericBox.TagProperty, new Binding(itemsSource));

            return new DataTemplate { VisualTree = element };
        }

        private void NumericBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // GotFocus bubbles, so a focus event whose original source is not the NumericBox
            // itself is ignored.
            var numBox = e.OriginalSource as NumericBox;
            if (numBox == null)
            {
                return;
            }
            this.SetNumericBoxSelectedParameter(numBox);
        }

        /// <summary>
        /// DataGridで選択されたパラメータの行インデックスを設定する
        /// </summary>
        /// <param name="textBox">TextBox</param>
        private void SetNumericBoxSelectedParameter(TextBox textBox)
        {
            // The cell's DataContext is the row item, because the templates bind through
            // Parameters[n] of the row.
            var rowData = textBox.DataContext as ParameterDataGridRowItem;

            if (rowData == null)
            {
                return;
            }

            var viewModel = this.DataContext as FsoeSettingPageVm;
            if (viewModel == null)
            {
                return;
            }

            // If the Tag binding has not produced a Parameter, no index is recorded.
            if (!(textBox.Tag is Parameter))
            {
                return;
            }

            // Records the row's position in ParameterDataGridRows, or -1 when the row is not
            // found; only the row is stored, not the column.
            viewModel.SelectedParameterIndex = viewModel.ParameterDataGridRows
                .Select((rowItem, index) => new { rowItem, index })
                .FirstOrDefault(x => x.rowItem == rowData)?.index ?? -1;
        }

        /// <summary>
        /// Set by ComboBox_GotFocus, cleared by ComboBox_LostFocus and read by ComboBox_MouseWheel;
        /// together they identify the one combo box the wheel may step.
        /// </summary>
        private int lastColumnNo = -1;
        private ParameterDataGridRowItem lastRow;

        /// <summary>
        /// ComboBoxの切り替え DataTemplate
        /// </summary>
        /// <param name="columnNo">コラムNO</param>
        /// <returns>ComboBoxの切り替え DataTemplate</returns>
        private DataTemplate CreateEnumEditTemplate(int columnNo, bool isFileData)
        {
            var itemsSourceName = $"Parameters[{columnNo}]";

            FrameworkElementFactory element = new FrameworkElementFactory(typeof(ComboBox));
            element.SetValue(ComboBox.WidthProperty, double.NaN);
            element.SetValue(ComboBox.MarginProperty, new Thickness(4));
            element.SetValue(ComboBox.HorizontalAlignmentProperty, HorizontalAlignment.Stretch);
            // The column number after the underscore is parsed back with Split('_')[1] in
            // ComboBox_GotFocus and ComboBox_MouseWheel; for example, "Parameters_3" gives 3.
            element.SetValue(ComboBox.NameProperty, $"Parameters_{columnNo}");
            if (isFileData)
            {
                element.SetValue(ComboBox.IsEnabledProperty, false);
            }
            else
            {
                element.SetBinding(ComboBox.IsEnabledProperty, new Binding(itemsSourceName + ".CanEdit"));
            }
            element.SetBinding(ComboBox.ItemsSourceProperty, new Binding(itemsSourceName + ".SelectItems"));
            // The selected index is pushed to the parameter on each change.
            element.SetBinding(ComboBox.SelectedIndexProperty, new Binding(itemsSourceName + ".SelectedIndex") { UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });

            element.AddHandler(ComboBox.GotFocusEvent, new RoutedEventHandler(ComboBox_GotFocus));
            element.AddHandler(ComboBox.LostFocusEvent, new RoutedEventHandler(ComboBox_LostFocus));
            // All three handlers are added by the factory, so every generated ComboBox gets them.
            element.AddHandler(ComboBox.MouseWheelEvent, new MouseWheelEventHandler(ComboBox_MouseWheel));

            return new DataTemplate { VisualTree = element };
        }

        /// <summary>
        /// Text表示用のブロック要素
        /// </summary>
        /// <param name="columnNo">コラムNO</param>
        /// <returns>Text表示用のブロック要素</returns>
        private DataTemplate CreateTextValueEditTemplate(int columnNo, bool isFileData)
        {
            var itemsSource = "Parameters[" + columnNo.ToString() + "]";

            string isEnabled = string.Empty;
            if (isFileData == true)
            {
                isEnabled = "IsEnabled='False'";
            }

            // For file data, the TextBox gets the ConetTextBox style and IsEnabled='False'.
            // Otherwise it gets a style based on ConetTextBox whose DataTriggers set IsReadOnly
            // from IsObjectReadOnly of Parameters[n].
            StringBuilder sb = new StringBuilder();
            sb.Append("<DataTemplate ");
            sb.Append("xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            sb.Append("xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            sb.Append("xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");
            sb.Append("<TextBox Margin='4' Text='{Binding " + itemsSource + ".TextValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged}' ");
            if (isFileData == true)
            {
                sb.Append(" Style='{StaticResource ResourceKey=ConetTextBox}' ");
            }
            sb.Append(isEnabled + ">");
            if (!isFileData)
            {
                sb.Append("<TextBox.Style>");
                sb.Append("    <Style BasedOn='{StaticResource ConetTextBox}' TargetType='{x:Type TextBox}'>");
                sb.Append("        <Style.Triggers>");
                sb.Append("            <DataTrigger Binding='{Binding " + itemsSource + ".IsObjectReadOnly}' Value = 'True'>");
                sb.Append("                <Setter Property = 'IsReadOnly' Value = 'True' />");
                sb.Append("            </DataTrigger>");
                sb.Append("            <DataTrigger Binding='{Binding " + itemsSource + ".IsObjectReadOnly}' Value = 'False'>");
                sb.Append("                <Setter Property = 'IsReadOnly' Value = 'False' />");
                sb.Append("            </DataTrigger>");
                sb.Append("        </Style.Triggers>");
                sb.Append("    </Style>");
                sb.Append("</TextBox.Style>");
            }
            sb.Append("</TextBox> ");
            sb.Append("</DataTemplate> ");

            // The markup is parsed when each column is built, so malformed XAML would throw during
            // InitParameterDataGrid.
            var xmlReader = XmlReader.Create(new System.IO.StringReader(sb.ToString()));
            return (DataTemplate)XamlReader.Load(xmlReader);
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Runs on every size change of the grid.
            UpdateDataGridVisibleWidth();
        }

        private void ParamDataGrid_LayoutUpdated(object sender, EventArgs e)
        {
            // Runs after every layout pass of the grid.
            UpdateDataGridVisibleWidth();
        }

        /// <summary>
        /// 可視幅の更新
        /// </summary>
        private void UpdateDataGridVisibleWidth()
        {
            // This guard also keeps Max below from running on an empty sequence, which would
            // throw.
            if (!this.paramDataGrid.Columns.Skip(this.numDataGridFrozenColumn).Any())
            {
                return;
            }

            // 可視幅の更新
            var actualWidth = this.paramDataGrid.Columns.Take(this.numDataGridFrozenColumn).Sum(x => x.ActualWidth) + this.paramDataGrid.Columns.Skip(this.numDataGridFrozenColumn).Max(x => x.ActualWidth);
            // For example, frozen widths 100+80+60+50+40=330 plus the widest generated column of
            // 270 give 600. A viewer 600 or wider disables scrolling and lets the grid size itself
            // (NaN), while a narrower one fixes the grid at 600 and shows the scroll bar as
            // needed.
            if (this.scrollViewer.ActualWidth >= actualWidth)
            {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                this.paramDataGrid.Width = double.NaN;
            }
            else
            {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto;
                this.paramDataGrid.Width = actualWidth;
            }
        }

        private void CustomPopup_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Marking the mouse-down handled keeps it from bubbling on to elements outside the
            // popup.
            e.Handled = true;
        }

        /// <summary>
        /// コンボボックスにフォーカスした時の動作を指定
        /// </summary>
        /// <param name="sender">イベント発行オブジェクト（ComboBox）</param>
        /// <param name="e">Control.GotFocus</param>
        private void ComboBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focus that lands on an inner part of the combo box, with a different original
            // source, is not tracked.
            var box = e.OriginalSource as ComboBox;
            if (box == null)
            {
                return;
            }
            // An empty combo box is never recorded, so the wheel never steps it.
            if (box.Items is null || box.Items.Count <= 0)
            {
                return;
            }
            var row = box.DataContext as ParameterDataGridRowItem;
            if (row == null)
            {
                return;
            }

            // Only the row and the column parsed from the name are kept, and the wheel handler
            // later matches both.
            this.lastColumnNo = int.Parse(box.Name.Split('_')[1]);
            this.lastRow = row;
        }

        /// <summary>
        /// コンボボックスからフォーカスが外れた時の動作を指定
        /// </summary>
        /// <param name="sender">イベント発行オブジェクト（ComboBox）</param>
        /// <param name="e">Control.LostFocus</param>
        private void ComboBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // When OriginalSource differs from Source, the focus left an inner element rather than
            // the combo box itself, and nothing is cleared in that case.
            if (e.OriginalSource != e.Source)
            { return; }

            if (e.OriginalSource is ComboBox comboBox)
            {
                // The focus record is cleared only when the box leaving focus belongs to the
                // recorded row; the column is not compared.
                if (comboBox.DataContext == this.lastRow)
                {
                    this.lastColumnNo = -1;
                    this.lastRow = null;

                }
            }
        }

        /// <summary>
        /// コンボボックスのマウスホイール時の動作を指定
        /// </summary>
        /// <param name="sender">イベント発行オブジェクト（ComboBox）</param>
        /// <param name="e">Control.MouseWheel</param>
        private void ComboBox_MouseWheel(object sender, MouseWheelEventArgs e)
        {
            var comboBox = sender as ComboBox;
            if (comboBox == null)
            {
                return;
            }

            // IsDropDownOpenは([ドロップダウン開], [ドロップダウン閉じ], [RowData変更時])
            if (comboBox.IsDropDownOpen)
            {
                // While the list is open, the event is marked handled so it does not bubble on to
                // the grid or the scroll viewer.
                e.Handled = true;
                return;
            }

            int columnNo = int.Parse(comboBox.Name.Split('_')[1]);
            // All three conditions must hold. Over any other combo box, for example one in another
            // row while a different box has focus, the event stays unhandled and bubbles on to the
            // parent elements.
            if (comboBox.IsMouseOver && (comboBox.DataContext == this.lastRow) && (columnNo == this.lastColumnNo))
            {
                e.Handled = true;
                if (e.Delta > 0)
                {
                    // A positive delta (wheel up) moves to the previous choice, and a negative
                    // delta moves to the next. The choice stays put at the first item, and
                    // stepping past the last is left to the ComboBox SelectedIndex handling.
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

/*
 * Builds and maintains the per-parameter columns of a WPF DataGrid for a
 * UserParameterSettingPageVm, and sends cell focus and edits back to that view model. When the
 * DataContext changes, the page gives the view model four delegates: rebuild the columns, change a
 * column's visibility, rename a header and recompute the width. It then runs the view model's
 * initialization with IsInitializing set. A rebuild keeps the grid's first seven columns and
 * appends one template column per entry of WelvarexManager.Instance.ParameterDatas. It records
 * each entry's List<Parameter> against its absolute column index so later visibility and header
 * calls can find that column. The ComboBox focus and mouse-wheel handlers share the
 * lastRow/lastColumnNo pair, so the wheel changes only the combo box that currently has focus.
 */
namespace SampleProject.View.ParameterSettings
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Media;
    using System.Windows.Input;
    using System.Windows.Markup;
    using System.Xml;
    using SolveRex.CustomControls;
    using SampleProject.ViewModel.ParameterSettings;
    using SampleProject.Model.ParameterSettings;
    using SampleProject.Model.Managers;

    /// <summary>
    /// パラメータ設定のユーザパラメータ設定ページのビルハインドクラスです。
    /// </summary>
    public partial class UserParameterSettingPage : Page
    {
        /// <summary>
        /// 前回のビューモデルを取得または設定するためのフィールド
        /// </summary>
        private UserParameterSettingPageVm prevViewModel;

        /// <summary>
        /// 最後の行アイテムを取得または設定するためのフィールド
        /// </summary>
        private ParameterDataGridRowItem? lastRow = null;

        /// <summary>
        /// 最後の列番号
        /// </summary>
        private int lastColumnNo = -1;

        /// <summary>
        /// パラメータデータグリッド情報辞書
        /// </summary>
        private readonly Dictionary<List<Parameter>, int> parameterDataGridColumnDictionary = new Dictionary<List<Parameter>, int>();

        /// <summary>
        /// ユーザパラメータ設定ページクラスのコンストラクタです。
        /// </summary>
        public UserParameterSettingPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// データコンテキストが変更されたときのイベントハンドラです。
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">イベント引数</param>
        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // A direct cast: a null DataContext gives null here and takes the detach branch below.
            var viewModel = (UserParameterSettingPageVm)DataContext;
            if (viewModel is null)
            {
                // Clearing the delegates on the last attached view model stops it from calling
                // into this page after the page has been detached from it.
                if (prevViewModel is not null)
                {
                    prevViewModel.InitDataGridColumnsAction = null;
                    prevViewModel.ChangeDataGridColumnsVisibility = null;
                    prevViewModel.ChangeDataGridColiumnsHeader = null;
                    prevViewModel.UpdateDataGridVisibleWidth = null;
                }
                return;
            }

            viewModel.IsInitializing = true;

            // The delegates are assigned before the initialization calls below, so any of those
            // calls that go through them already reach this page's grid.
            viewModel.InitDataGridColumnsAction = InitParameterDataGrid;
            viewModel.ChangeDataGridColumnsVisibility = ChangeDataGridColumnsVisibility;
            viewModel.ChangeDataGridColiumnsHeader = ChangeDataGridColiumnsHeader;
            viewModel.UpdateDataGridVisibleWidth = UpdateDataGridVisibleWidth;

            // Remembered so that these delegates can be cleared when the DataContext later becomes
            // null.
            this.prevViewModel = viewModel;
            viewModel.InitParameterDataGridItems();
            viewModel.ChangeDataGridColumnVisibility();
            viewModel.UpdatePageDataContextChanged();

            viewModel.IsInitializing = false;
        }

        /// <summary>
        /// データグリッド列の表示状態を変更します
        /// </summary>
        /// <param name="columnParameterData">パラメータデータのキー</param>
        /// <param name="visibility">列の表示状態</param>
        private void ChangeDataGridColumnsVisibility(List<Parameter> columnParameterData, System.Windows.Visibility visibility)
        {
            // Keys are the List<Parameter> instances registered by InitParameterDataGrid and are
            // matched by reference, since List does not override equality. A list that was not
            // registered is ignored. The stored value is the absolute column index, fixed columns
            // included.
            if (this.parameterDataGridColumnDictionary.TryGetValue(columnParameterData, out int columnNo))
            {
                paramDataGrid.Columns[columnNo].Visibility = visibility;
            }
        }

        /// <summary>
        /// データグリッド列のヘッダー名を変更します
        /// </summary>
        /// <param name="columnParameterData">パラメータデータのキー</param>
        /// <param name="headerName">ヘッダー名</param>
        private void ChangeDataGridColiumnsHeader(List<Parameter> columnParameterData, string headerName)
        {
            // Uses the same lookup as ChangeDataGridColumnsVisibility. The header becomes a plain
            // string, which replaces the trimming TextBlock set when the column was created.
            if (this.parameterDataGridColumnDictionary.TryGetValue(columnParameterData, out int columnNo))
            {
                // Dispatcher.Invoke runs the assignment synchronously on the UI thread, so this
                // method can be called from another thread.
                Application.Current.Dispatcher.Invoke(() => paramDataGrid.Columns[columnNo].Header = headerName);
            }
        }

        /// <summary>
        /// パラメータデータグリッドを初期化します。
        /// </summary>
        private void InitParameterDataGrid()
        {
            // The whole rebuild runs synchronously on the UI thread. It does nothing when the
            // DataContext is not a UserParameterSettingPageVm.
            Application.Current.Dispatcher.Invoke(() =>
            {
                var viewModel = this.DataContext as UserParameterSettingPageVm;
                if (viewModel is null)
                {
                    return;
                }
                // 初期化前に非表示列を退避
                Dictionary<List<Parameter>, Visibility> visiblities = new Dictionary<List<Parameter>, Visibility>();

                // The copy is needed because ParameterVisibiliy is cleared and refilled below. A
                // list instance that survives the rebuild gets back its previous visibility from
                // this copy.
                foreach (KeyValuePair<List<Parameter>, Visibility> kvp in viewModel.ParameterVisibiliy)
                {
                    visiblities.Add(kvp.Key, kvp.Value);
                }

                viewModel.ParameterVisibiliy.Clear();
                // Both maps are rebuilt from scratch, so their keys always match the current set
                // of dynamic columns.
                parameterDataGridColumnDictionary.Clear();

                // Only the first seven columns are kept. Every dynamic column from an earlier
                // rebuild is removed, last column first.
                while (paramDataGrid.Columns.Count > 7)
                {
                    paramDataGrid.Columns.RemoveAt(paramDataGrid.Columns.Count - 1);
                }

                // This is the offset from a dynamic column's position to its absolute index in
                // paramDataGrid.Columns.
                var dataGridColumnsCount = paramDataGrid.Columns.Count;
                var columnNo = 0;

                // 表示カラムの数を取得
                var visibleCount = visiblities.Count(x => x.Value == Visibility.Visible);

                // columnNo is the position within ParameterDatas and is also the index into each
                // row's Parameters and IsDifferFlags used by the templates. Rows must therefore
                // list their parameters in this same order.
                foreach (KeyValuePair<string, List<Parameter>> kvp in WelvarexManager.Instance.ParameterDatas)
                {
                    // Entries also present in ParameterFileDatas get editors with IsEnabled fixed
                    // to false, instead of editors bound to CanEdit.
                    bool isFileData = WelvarexManager.Instance.ParameterFileDatas.ContainsKey(kvp.Key);

                    // In this default selector the numeric template uses MaxValue/MinValue and the
                    // double template uses the out-of-range bounds.
                    var numericTemplateSelector = new ParameterDataGridCellEditTemplateSelector(7)
                    {
                        NumericTemplate = CreateNumericEditTemplate(columnNo, isFileData, viewModel.IsHexInputMode),
                        EnumTemplate = CreateEnumEditTemplate(columnNo, isFileData),
                        BoolTemplate = CreateBoolEditTemplate(columnNo, isFileData),
                        DoubleTemplate = CreateOutOfRangeDoubleEditTemplate(columnNo, isFileData, viewModel.IsHexInputMode),
                        NullTemplate = CreateNullTemplate(),
                    };

                    // With EnableOutOfRange the selector is replaced. Numeric and enum cells both
                    // get the editor with fixed int-range bounds, and UseDoubleTemplate is set on
                    // the selector.
                    if (viewModel.EnableOutOfRange)
                    {
                        numericTemplateSelector = new ParameterDataGridCellEditTemplateSelector(7)
                        {
                            UseDoubleTemplate = true,
                            NumericTemplate = CreateOutOfRangeNumericEditTemplate(columnNo, isFileData, viewModel.IsHexInputMode),
                            DoubleTemplate = CreateOutOfRangeDoubleEditTemplate(columnNo, isFileData, viewModel.IsHexInputMode),
                            EnumTemplate = CreateOutOfRangeNumericEditTemplate(columnNo, isFileData, viewModel.IsHexInputMode),
                            BoolTemplate = CreateBoolEditTemplate(columnNo, isFileData),
                            NullTemplate = CreateNullTemplate(),
                        };
                    }

                    var parameterDifferBrush = new SolidColorBrush(Color.FromRgb(255, 224, 178));

                    // Highlights a cell whose IsDifferFlags entry for this column is true.
                    var trigger = new DataTrigger
                    {
                        Binding = new Binding($"IsDifferFlags[{columnNo}]"),
                        Value = "True",
                        Setters =
                        {
                            new Setter(DataGridCell.BackgroundProperty, parameterDifferBrush),
                        },
                    };
                    bool trueValue = true;
                    // A selected cell gets its own background and border brushes.
                    var selectedTrigger = new Trigger
                    {
                        Property = DataGridCell.IsSelectedProperty,
                        Value = trueValue,
                        Setters =
                        {
                            new Setter(DataGridCell.BackgroundProperty, new SolidColorBrush(Color.FromRgb(215, 225, 255))),
                            new Setter(DataGridCell.BorderBrushProperty, new SolidColorBrush(Color.FromRgb(215, 225, 255))),
                        },
                    };

                    var style = new Style(typeof(DataGridCell));
                    style.Setters.Add(new Setter(DataGridCell.BorderBrushProperty, new SolidColorBrush(Color.FromRgb(189, 189, 189))));
                    // Order matters. When a cell is both selected and differing, the later trigger
                    // (the difference highlight) wins the Background setter, while the selection
                    // border brush still applies.
                    style.Triggers.Add(selectedTrigger);
                    style.Triggers.Add(trigger);

                    // Width is fixed at 270. The header TextBlock trims long parameter names with
                    // an ellipsis.
                    var templateColumn = new DataGridTemplateColumn
                    {
                        Header = new TextBlock() { Text = kvp.Key, TextTrimming = TextTrimming.CharacterEllipsis },
                        Width = 270,
                        CellTemplateSelector = numericTemplateSelector,
                        CellStyle = style,
                    };
                    // A list instance present before the rebuild keeps its saved visibility. A new
                    // list is shown only while fewer than 32 columns are counted visible. Example:
                    // with 30 saved visible columns, three new lists end up visible, visible
                    // (count now 32), then collapsed.
                    if (visiblities.ContainsKey(kvp.Value))
                    {
                        templateColumn.Visibility = visiblities[kvp.Value];
                    }
                    else
                    {
                        // 表示列数が32未満の場合は表示する
                        if (visibleCount < 32)
                        {
                            ++visibleCount;
                        }
                        else
                        {
                            templateColumn.Visibility = Visibility.Collapsed;
                        }
                    }

                    paramDataGrid.Columns.Add(templateColumn);

                    // Both maps use the same list instance as key, so the same instance appearing
                    // under two ParameterDatas keys would make Add throw.
                    viewModel.ParameterVisibiliy.Add(kvp.Value, templateColumn.Visibility);
                    // Example: with seven fixed columns, the third dynamic column (columnNo 2) is
                    // stored as index 9.
                    parameterDataGridColumnDictionary.Add(kvp.Value, columnNo + dataGridColumnsCount);

                    ++columnNo;
                }
            });
        }

        /// <summary>
        /// データグリッドの数値入力欄テンプレートを作成します。
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">SFDごとか</param>
        /// <param name="isHexInputMode">16進数入力モードか</param>
        /// <returns>数値入力欄テンプレート</returns>
        private DataTemplate CreateNumericEditTemplate(int columnNo, bool isFileData, bool isHexInputMode)
        {
            // Binding paths are relative to the row item. Example: columnNo 3 gives
            // "Parameters[3].NumericValue".
            string datagridRowPath = $"Parameters[{columnNo}]";
            // Hex mode uses NumericBoxHex bound through I64Value. Its bounds come from
            // MaxValue/MinValue, unlike the out-of-range templates.
            if (isHexInputMode)
            {
                var outOfRangefactoryHex = new FrameworkElementFactory(typeof(NumericBoxHex));
                outOfRangefactoryHex.SetValue(FrameworkElement.MarginProperty, new Thickness(4));
                outOfRangefactoryHex.SetValue(NumericBoxHex.I64ValueProperty, new Binding(datagridRowPath + ".NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
                outOfRangefactoryHex.SetValue(NumericBoxHex.MaximumProperty, new Binding(datagridRowPath + ".MaxValue"));
                outOfRangefactoryHex.SetValue(NumericBoxHex.MinimumProperty, new Binding(datagridRowPath + ".MinValue"));
                // FindResource throws if ConetTextBox cannot be found from this page.
                outOfRangefactoryHex.SetValue(FrameworkElement.StyleProperty, this.FindResource("ConetTextBox"));
                outOfRangefactoryHex.SetValue(NumericBoxHex.IsI64ValueProperty, true);

                if (isFileData)
                {
                    outOfRangefactoryHex.SetValue(IsEnabledProperty, false);
                }
                else
                {
                    outOfRangefactoryHex.SetValue(IsEnabledProperty, new Binding(datagridRowPath + ".CanEdit"));
                }
                // The GotFocus handler and the Tag bound to the Parameter itself let
                // SetNumericBoxSelectedParameter identify the edited parameter.
                outOfRangefactoryHex.AddHandler(GotFocusEvent, new RoutedEventHandler(NumericBoxHex_GotFocus));
                outOfRangefactoryHex.SetValue(TagProperty, new Binding(datagridRowPath));

                var outOfRangetemplateHex = new DataTemplate()
                {
                    VisualTree = outOfRangefactoryHex
                };

                return outOfRangetemplateHex;
            }

            // In decimal mode, LongValue and Value are both bound two-way to the same
            // NumericValue, with IsLongValue set.
            var factory = new FrameworkElementFactory(typeof(NumericBox));
            factory.SetValue(FrameworkElement.MarginProperty, new Thickness(4));
            factory.SetValue(NumericBox.DecimalPlacesProperty, new Binding(datagridRowPath + ".DecimalPlaces"));
            factory.SetValue(NumericBox.LongValueProperty, new Binding(datagridRowPath + ".NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            factory.SetValue(NumericBox.MaximumProperty, new Binding(datagridRowPath + ".MaxValue"));
            factory.SetValue(NumericBox.MinimumProperty, new Binding(datagridRowPath + ".MinValue"));
            factory.SetValue(FrameworkElement.StyleProperty, this.FindResource("ConetTextBox"));
            factory.SetValue(NumericBox.IsLongValueProperty, true);
            factory.SetValue(NumericBox.ValueProperty, new Binding(datagridRowPath + ".NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            if (isFileData)
            {
                factory.SetValue(IsEnabledProperty, false);
            }
            else
            {
                factory.SetValue(IsEnabledProperty, new Binding(datagridRowPath + ".CanEdit"));
            }
            factory.AddHandler(GotFocusEvent, new RoutedEventHandler(NumericBox_GotFocus));
            factory.SetValue(TagProperty, new Binding(datagridRowPath));

            var template = new DataTemplate()
            {
                VisualTree = factory
            };
            return template;
        }

        /// <summary>
        /// NumericBoxのGotFocusイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">イベント引数</param>
        private void NumericBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // Only focus whose original source is a NumericBox is handled; focus reported from any
            // other element is ignored.
            if (e.OriginalSource is not NumericBox target)
            {
                return;
            }

            SetNumericBoxSelectedParameter(target);
        }

        /// <summary>
        /// NumericBoxHexのGotFocusイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">イベント引数</param>
        private void NumericBoxHex_GotFocus(object sender, RoutedEventArgs e)
        {
            if (e.OriginalSource is not NumericBoxHex target)
            {
                return;
            }

            SetNumericBoxSelectedParameter(target);
        }

        /// <summary>
        /// フォーカスを得た数値入力欄のパラメータを選択状態に設定します。
        /// </summary>
        /// <param name="textBox">イベントの発生元</param>
        private void SetNumericBoxSelectedParameter(TextBox textBox)
        {
            // All three checks must pass: the row item as DataContext, this page's view model, and
            // the Parameter placed in Tag by the template binding.
            if (textBox.DataContext is not ParameterDataGridRowItem rowItem)
            {
                return;
            }

            var viewModel = this.DataContext as UserParameterSettingPageVm;
            if (viewModel is null)
            {
                return;
            }

            if (textBox.Tag is not Parameter parameter)
            {
                return;
            }

            // Takes the index of the first row that equals this row item, or -1 when no row does.
            // Example: focus in the third row gives 2.
            viewModel.SelectedParameterIndex = viewModel.ParameterDataGridRows.Select((rowItem, index) => new { rowItem, index }).FirstOrDefault(x => x.rowItem == rowItem)?.index ?? -1;

            // Set after SelectedParameterIndex, so the row index is already updated when the
            // parameter changes.
            viewModel.NumericBoxSelectedParameter = parameter;
        }

        /// <summary>
        /// データグリッドの範囲外の数値入力欄テンプレートを作成します。
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">SFDごとか</param>
        /// <param name="isHexInputMode">16進数入力モードか</param>
        /// <returns>数値入力欄テンプレート</returns>
        private DataTemplate CreateOutOfRangeDoubleEditTemplate(int columnNo, bool isFileData, bool isHexInputMode)
        {
            var datagridRowPath = $"Parameters[{columnNo}]";

            // Example: columnNo 3 and not file data gives IsEnabled='{Binding
            // Parameters[3].CanEdit}'. The doubled braces in the interpolated string become single
            // braces.
            var isEnabledItemControl = $"IsEnabled='{{Binding {datagridRowPath}.CanEdit}}'";
            if (isFileData)
            {
                isEnabledItemControl = $"IsEnabled='False'";
            }

            // Loose XAML parsed by XamlReader.Load cannot wire code-behind event handlers. Unlike
            // the factory-built numeric template, this editor has no GotFocus handler and no Tag.
            StringBuilder sb = new StringBuilder();

            sb.Append(@"<DataTemplate ");
            sb.Append(@"xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            sb.Append(@"xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            // The custom prefix maps to SolveRex.CustomControls in the SolveRex assembly, which
            // must be loadable when the string is parsed.
            sb.Append(@"xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");

            // 範囲外指定になるようにモデルから設定されたMax/Minが設定される
            if (isHexInputMode)
            {
                // The bounds are bound to the parameter's MaxValueOutOfRange/MinValueOutOfRange
                // rather than MaxValue/MinValue.
                sb.Append($"<custom:NumericBoxHex Margin='4' I64Value='{{Binding {datagridRowPath}.NumericValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged }}'  Maximum='{{Binding {datagridRowPath}.MaxValueOutOfRange}}' Minimum='{{Binding {datagridRowPath}.MinValueOutOfRange}}' Style='{{StaticResource ResourceKey=ConetTextBox}}' IsI64Value='True' {isEnabledItemControl} />");
            }
            else
            {
                sb.Append($"<custom:NumericBox Margin='4' DecimalPlaces='{{Binding {datagridRowPath}.DecimalPlaces}}'  LongValue='{{Binding {datagridRowPath}.NumericValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged }}'  Maximum='{{Binding {datagridRowPath}.MaxValueOutOfRange}}' Minimum='{{Binding {datagridRowPath}.MinValueOutOfRange}}' Style='{{StaticResource ResourceKey=ConetTextBox}}'  IsLongValue='True' Value='{{Binding {datagridRowPath}.NumericValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged}}' {isEnabledItemControl} />");
            }

            sb.Append(@"</DataTemplate> ");

            // Any error in the built string surfaces here as a parse exception while the column is
            // being created.
            return (DataTemplate)XamlReader.Load(XmlReader.Create(new System.IO.StringReader(sb.ToString())));
        }

        /// <summary>
        /// データグリッドの範囲外の数値入力欄テンプレートを作成します。
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">SFDごとか</param>
        /// <param name="isHexInputMode">16進数入力モードか</param>
        /// <returns>数値入力欄テンプレート</returns>
        private DataTemplate CreateOutOfRangeNumericEditTemplate(int columnNo, bool isFileData, bool isHexInputMode)
        {
            string datagridRowPath = $"Parameters[{columnNo}]";

            var isEnabledItemControl = $"IsEnabled='{{Binding {datagridRowPath}.CanEdit}}'";
            if (isFileData)
            {
                isEnabledItemControl = $"IsEnabled='False'";
            }

            // These bounds are not bound to the parameter. They are written into the markup as
            // literal text, e.g. Maximum='2147483647'.
            var max = int.MaxValue;
            var min = int.MinValue;

            StringBuilder sb = new StringBuilder();
            sb.Append(@"<DataTemplate ");
            sb.Append(@"xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            sb.Append(@"xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            sb.Append(@"xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");

            // 範囲外指定になるようにint型の最大/最小値が設定される
            if (isHexInputMode)
            {
                sb.Append($"<custom:NumericBoxHex Margin='4' I64Value='{{Binding {datagridRowPath}.NumericValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged }}'  Maximum='{max.ToString()}' Minimum='{min.ToString()}' Style='{{StaticResource ResourceKey=ConetTextBox}}' IsI64Value='True' {isEnabledItemControl} />");
            }
            else
            {
                sb.Append($"<custom:NumericBox Margin='4' DecimalPlaces='{{Binding {datagridRowPath}.DecimalPlaces}}'  LongValue='{{Binding {datagridRowPath}.NumericValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged }}'  Maximum='{max.ToString()}' Minimum='{min.ToString()}' Style='{{StaticResource ResourceKey=ConetTextBox}}'  IsLongValue='True' Value='{{Binding {datagridRowPath}.NumericValue, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged}}' {isEnabledItemControl} />");
            }

            sb.Append(@"</DataTemplate> ");

            return (DataTemplate)XamlReader.Load(XmlReader.Create(new System.IO.StringReader(sb.ToString())));
        }

        /// <summary>
        /// データグリッドの選択式リストボックステンプレートを作成します。
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">SFDごとか</param>
        /// <returns>選択式リストボックステンプレート</returns>
        private DataTemplate CreateEnumEditTemplate(int columnNo, bool isFileData)
        {
            string datagridRowPath = $"Parameters[{columnNo}]";

            var factory = new FrameworkElementFactory(typeof(ComboBox));
            // A NaN width means automatic width, and the combo box stretches across the cell.
            factory.SetValue(ComboBox.WidthProperty, double.NaN);
            factory.SetValue(FrameworkElement.MarginProperty, new Thickness(4));
            factory.SetValue(FrameworkElement.HorizontalAlignmentProperty, HorizontalAlignment.Stretch);
            // The name carries the column number, e.g. Parameters_5. The ComboBox handlers split
            // it on '_' and parse element 1 to get 5 back.
            factory.SetValue(FrameworkElement.NameProperty, "Parameters_" + columnNo.ToString());
            if (isFileData)
            {
                factory.SetValue(IsEnabledProperty, false);
            }
            else
            {
                factory.SetBinding(IsEnabledProperty, new Binding(datagridRowPath + ".CanEdit"));
            }
            // Items come from SelectItems. The selection is bound by index to SelectedIndex and is
            // pushed to the source as soon as it changes.
            factory.SetBinding(ComboBox.ItemsSourceProperty, new Binding(datagridRowPath + ".SelectItems"));
            factory.SetBinding(ComboBox.SelectedIndexProperty, new Binding(datagridRowPath + ".SelectedIndex") { UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            // These three handlers together make the mouse wheel change the selection of the
            // focused combo box only.
            factory.AddHandler(GotFocusEvent, new RoutedEventHandler(ComboBox_GotFocus));
            factory.AddHandler(LostFocusEvent, new RoutedEventHandler(ComboBox_LostFocus));
            factory.AddHandler(MouseWheelEvent, new MouseWheelEventHandler(ComboBox_MouseWheel));

            var template = new DataTemplate()
            {
                VisualTree = factory
            };
            return template;
        }

        /// <summary>
        /// データグリッドの二択ラジオボタンテンプレートを作成します。
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">SFDごとか</param>
        /// <returns>二択ラジオボタンテンプレート</returns>
        private DataTemplate CreateBoolEditTemplate(int columnNo, bool isFileData)
        {
            string datagridRowPath = $"Parameters[{columnNo}]";

            // This setting is applied to the WrapPanel, so it enables or disables both radio
            // buttons together.
            var isEnabledItemControl = $"IsEnabled='{{Binding {datagridRowPath}.CanEdit}}'";
            if (isFileData)
            {
                isEnabledItemControl = $"IsEnabled='False'";
            }

            StringBuilder sb = new StringBuilder();
            sb.Append(@"<DataTemplate ");
            sb.Append(@"xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            sb.Append(@"xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            sb.Append(@"xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");
            sb.Append($"<WrapPanel {isEnabledItemControl}> ");
            // The first button is bound to IsCheckedItem0, which IsChecked binds two-way by
            // default. Its label is SelectItems[0].
            sb.Append($"<RadioButton Margin='0,-2' Style='{{StaticResource ResourceKey=ConetRadioButton}}' IsChecked='{{Binding {datagridRowPath}.IsCheckedItem0,  UpdateSourceTrigger=PropertyChanged}}'  Content='{{Binding {datagridRowPath}.SelectItems[0]}}' />");
            // The second button has no IsChecked binding; a style trigger checks it whenever
            // IsCheckedItem0 is false. Both buttons share the WrapPanel as parent, so they form
            // one group. Clicking the second unchecks the first, which writes false back to
            // IsCheckedItem0.
            sb.Append($"<RadioButton Margin='4,-2' Content='{{Binding {datagridRowPath}.SelectItems[1]}}'>");
            sb.Append($"<RadioButton.Style>");
            sb.Append($"<Style TargetType='{{x:Type RadioButton}}' BasedOn='{{StaticResource ResourceKey=ConetRadioButton}}'>");
            sb.Append($"<Style.Triggers>");
            sb.Append($"<DataTrigger Binding='{{Binding {datagridRowPath}.IsCheckedItem0}}' Value='false'>");
            sb.Append($"<Setter Property='IsChecked' Value='True' />");
            sb.Append($"</DataTrigger>");
            sb.Append($"</Style.Triggers>");
            sb.Append($"</Style>");
            sb.Append($"</RadioButton.Style>");
            sb.Append($"</RadioButton>");
            sb.Append($"</WrapPanel> ");
            sb.Append(@"</DataTemplate> ");

            return (DataTemplate)XamlReader.Load(XmlReader.Create(new System.IO.StringReader(sb.ToString())));
        }

        /// <summary>
        /// A cell template with no bindings, just a plain background; the selector uses it as
        /// NullTemplate.
        /// </summary>
        private DataTemplate CreateNullTemplate()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(@"<DataTemplate ");
            sb.Append(@"xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            sb.Append(@"xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            sb.Append(@"xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");
            sb.Append($"<Border Background='LightGray' /> ");
            sb.Append(@"</DataTemplate> ");

            return (DataTemplate)XamlReader.Load(XmlReader.Create(new System.IO.StringReader(sb.ToString())));
        }
        /// <summary>
        /// サイズを変更する
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">イベント引数</param>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Recomputes the width and scrollbar state on each size change.
            UpdateDataGridVisibleWidth();
        }

        /// <summary>
        /// データグリッドの表示状態を更新する
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">イベント引数</param>
        private void ParamDataGrid_LayoutUpdated(object sender, EventArgs e)
        {
            // LayoutUpdated also catches column width changes that do not resize the page.
            UpdateDataGridVisibleWidth();
        }

        /// <summary>
        /// データグリッドの表示横幅を更新する
        /// </summary>
        private void UpdateDataGridVisibleWidth()
        {
            // 右スクロールできるかどうかは固定で表示しているデータグリッド列全てに依存する
            var dataGridWidth = this.paramDataGrid.Columns.Take(7).Sum(x => x.ActualWidth);
            // Only the widest dynamic column is added (0 when there are none), not the sum of
            // them. Example: fixed columns totalling 700 plus dynamic columns of 270 give 970.
            dataGridWidth += this.paramDataGrid.Columns.Skip(7).Select(x => x.ActualWidth).DefaultIfEmpty(0).Max();

            // Continuing the example: a viewer 1000 wide disables horizontal scrolling and lets
            // the grid size itself (NaN). A viewer 900 wide turns scrolling on and fixes the grid
            // width at 970.
            if (scrollViewer.ActualWidth >= dataGridWidth)
            {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                this.paramDataGrid.Width = double.NaN;
            }
            else
            {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto;
                this.paramDataGrid.Width = dataGridWidth;
            }
        }

        /// <summary>
        /// ポップアップのMouseDownイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">マウスイベントの引数</param>
        private void CustomPopup_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Marking the event handled stops it from bubbling to the popup's parents.
            e.Handled = true;
        }

        /// <summary>
        /// ComboBoxのGotFocusイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">RoutedEventArgs</param>
        private void ComboBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // Remembers which combo box has focus, as a row plus a column number parsed from its
            // name. Combo boxes with no items are not recorded.
            if (e.OriginalSource is ComboBox comboBox && comboBox.Items is not null && comboBox.Items.Count > 0)
            {
                if (comboBox.DataContext is ParameterDataGridRowItem row)
                {
                    // Example: Name Parameters_5 gives lastColumnNo 5.
                    lastColumnNo = int.Parse(comboBox.Name.Split('_')[1]);
                    lastRow = row;
                }
            }
        }

        /// <summary>
        /// ComboBoxのLostFocusイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">RoutedEventArgs</param>
        private void ComboBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // Reset only when focus was lost by the combo box itself, and only if the row is the
            // remembered one, so losing focus in another row keeps the current pair.
            if (e.OriginalSource == e.Source)
            {
                if (e.OriginalSource is ComboBox comboBox)
                {
                    // A combo box in another row losing focus leaves the remembered pair
                    // untouched.
                    if (comboBox.DataContext == lastRow)
                    {
                        lastColumnNo = -1;
                        lastRow = null;
                    }
                }
            }
        }


        /// <summary>
        /// ComboBoxのMouseWheelイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生元</param>
        /// <param name="e">マウスホイールの引数</param>
        private void ComboBox_MouseWheel(object sender, MouseWheelEventArgs e)
        {
            if (sender is ComboBox comboBox)
            {
                if (comboBox.IsDropDownOpen)
                {
                    // ドロップダウン時は無視
                    e.Handled = true;
                }
                else
                {
                    // The wheel changes the value only for the combo box under the mouse that
                    // matches the remembered row and column. Otherwise the event stays unhandled
                    // and keeps routing, for example to scroll the grid.
                    var currentColumn = int.Parse(comboBox.Name.Split('_')[1]);
                    if (comboBox.IsMouseOver && comboBox.DataContext == lastRow && currentColumn == lastColumnNo)
                    {
                        // 通常時は行が一致していれば番号をスクロールで変更する
                        e.Handled = true;
                        // Wheel up moves one item back and stops at index 0, while wheel down
                        // moves one item forward. Example: SelectedIndex 2 with wheel up gives 1.
                        if (e.Delta > 0 && comboBox.SelectedIndex > 0)
                        {
                            --comboBox.SelectedIndex;
                        }
                        else if (e.Delta < 0)
                        {
                            ++comboBox.SelectedIndex;
                        }
                    }
                }
            }
        }

    }
}

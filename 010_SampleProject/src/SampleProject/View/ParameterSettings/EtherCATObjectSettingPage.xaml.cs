/*
 * Builds and maintains the per-device object columns of the EtherCAT object parameter grid at
 * runtime, and keeps the grid's width fitted to its scroll viewer. When an
 * EtherCATObjectSettingPageVm becomes the DataContext, the page hands it three callbacks (rebuild
 * columns, change visibility, change header) and then drives its setup calls, so the view model
 * steers the grid through those callbacks. parameterDataGridColumnDictionary maps each added
 * column's key to its absolute index in paramDataGrid.Columns. Each added column after the first
 * FIXCOLUMNCOUNT gets a cell template selector whose templates, built with FrameworkElementFactory
 * or parsed from XAML strings, bind to Parameters[n] of the row item, n being the column's
 * position among the added columns. Focusing a numeric cell reports the row index and its
 * Parameter back to the view model.
 */
using SolveRex.CustomControls;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.ViewModel.ParameterSettings;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Markup;
using System.Windows.Media;
using System.Xml;

namespace SampleProject.View.ParameterSettings {
    /// <summary>
    /// EtherCATObjectSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class EtherCATObjectSettingPage : Page {

        #region  定数／フィールド／プロパティ

        /// <summary>
        /// パラメータ一覧表の固定列数
        /// </summary>
        private const int FIXCOLUMNCOUNT = 9;

        /// <summary>
        /// 前回起動時のパラメータ設定画面ViewModel
        /// </summary>
        /// <remarks>画面の値を保持するためにViewModelの変更時に Action を解除するのに使用</remarks>
        private EtherCATObjectSettingPageVm prevViewModel;

        /// <summary>
        /// Object表示タイプ/Numericパラメータ値表示用Dependency Propertyのディクショナリ
        /// </summary>
        private readonly ReadOnlyDictionary<string, (DependencyProperty, DependencyProperty)> numericBoxHexPropertyDictionary
            = new ReadOnlyDictionary<string, (DependencyProperty, DependencyProperty)>(new Dictionary<string, (DependencyProperty, DependencyProperty)>() {
                { "I8", (NumericBoxHex.IsI8ValueProperty, NumericBoxHex.I8ValueProperty) },
                { "I16", (NumericBoxHex.IsI16ValueProperty, NumericBoxHex.I16ValueProperty) },
                { "I32", (NumericBoxHex.IsI32ValueProperty, NumericBoxHex.I32ValueProperty) },
                { "I64", (NumericBoxHex.IsI64ValueProperty, NumericBoxHex.I64ValueProperty) },
                { "U8", (NumericBoxHex.IsU8ValueProperty, NumericBoxHex.U8ValueProperty) },
                { "U16", (NumericBoxHex.IsU16ValueProperty, NumericBoxHex.U16ValueProperty) },
                { "U32", (NumericBoxHex.IsU32ValueProperty, NumericBoxHex.U32ValueProperty) },
                { "U64", (NumericBoxHex.IsU64ValueProperty, NumericBoxHex.U64ValueProperty) }
            });

        /// <summary>
        /// パラメータ一覧表の列名とindexのディクショナリ
        /// </summary>
        private Dictionary<string, int> parameterDataGridColumnDictionary = new Dictionary<string, int>();
        #endregion

        #region  コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public EtherCATObjectSettingPage() {
            // paramDataGrid and scrollViewer used below come from the markup loaded here;
            // InitParameterDataGrid treats the first FIXCOLUMNCOUNT columns of paramDataGrid as
            // fixed and appends its own columns after them.
            this.InitializeComponent();
        }
        #endregion

        #region 内部メソッド
        /// <summary>
        /// DataContextの変更時に実行されます
        /// </summary>
        /// <remarks>ここで前回の内容を消す必要あり</remarks>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">イベントパラメータ</param>
        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e) {
            // A null DataContext casts to null here; any other non-null value must be an
            // EtherCATObjectSettingPageVm for the cast to succeed.
            var viewModel = (EtherCATObjectSettingPageVm)this.DataContext;
            if (viewModel is null) {
                // When the DataContext is cleared, the callbacks are unhooked from the last view
                // model so it can no longer rebuild or relabel this page's grid; prevViewModel
                // itself is left in place.
                if (prevViewModel != null) {
                    prevViewModel.InitDataGridColumnsAction = null;
                    prevViewModel.ChangeDataGridColumnsVisibility = null;
                    prevViewModel.ChangeDataGridColumnsHeader = null;
                }
                return;
            }
            // IsInitializing brackets the whole setup sequence below and is reset only after the
            // last setup call.
            viewModel.IsInitializing = true;
            // The callbacks are assigned before any view-model call, so anything those calls route
            // through them already reaches this page's grid.
            viewModel.InitDataGridColumnsAction = this.InitParameterDataGrid;
            viewModel.ChangeDataGridColumnsVisibility = this.ChangeDataGridColumnsVisibility;
            viewModel.ChangeDataGridColumnsHeader = this.ChangeDataGridColumnsHeader;
            // Kept only so that a later null DataContext can unhook these callbacks.
            this.prevViewModel = viewModel;

            viewModel.InitParameterDataGridItems();

            // Visibility and header pushes run after item initialization; the callbacks silently
            // skip any key not yet registered in parameterDataGridColumnDictionary.
            viewModel.ChangeDataGridColumnVisibility();
            viewModel.ChangeDataGridColumnHeader();
            viewModel.UpdatePageDataContextChanged();
            viewModel.IsInitializing = false;
        }

        /// <summary>
        /// パラメータ設定画面の軸表示・非表示の変更
        /// </summary>
        /// <param name="name">バインドしたパネルの名前</param>
        /// <param name="visibility">Visible/Hidden/Collapse</param>
        private void ChangeDataGridColumnsVisibility(string name, Visibility visibility) {
            // Null names and names with no registered column are ignored. The stored index is
            // absolute and counts the fixed columns, so with 9 fixed columns the first added
            // column is at index 9.
            if (name is null) {
                return;
            }

            if (this.parameterDataGridColumnDictionary.TryGetValue(name, out var index)) {
                // Unlike the header callback, this writes the column directly without going
                // through the dispatcher.
                this.paramDataGrid.Columns[index].Visibility = visibility;
            }
        }

        /// <summary>
        ///  パラメータ設定画面にのリストヘッダーの表示を変更する
        /// </summary>
        /// <param name="name">バインドしたパネルの名前</param>
        /// <param name="header">ヘッダーに設定するテキスト</param>
        private void ChangeDataGridColumnsHeader(string name, string header) {
            // Same lookup rules as the visibility callback: a null or unknown name changes
            // nothing.
            if (name is null) {
                return;
            }

            if (this.parameterDataGridColumnDictionary.TryGetValue(name, out var index)) {
                // The write goes through the application dispatcher with a synchronous Invoke, so
                // it runs on the UI thread even if the callback is raised from another thread; on
                // the UI thread the delegate runs directly. The lambda's returned value is
                // discarded.
                System.Windows.Application.Current.Dispatcher.Invoke(() => {
                    return this.paramDataGrid.Columns[index].Header = header;
                });
            }
        }

        /// <summary>
        /// パラメータ表示初期化
        /// </summary>
        /// <param name="columnDevices">表示を行う軸装置のリスト</param>
        private void InitParameterDataGrid(List<ServoAmp> columnDevices) {

            // Invoked through InitDataGridColumnsAction with the devices to show; with no view
            // model attached nothing is changed.
            var viewModel = (EtherCATObjectSettingPageVm)this.DataContext;
            if (viewModel is null) {
                return;
            }

            // Snapshot of column visibility keyed by each object's Parameters list, copied before
            // the view model's map is cleared so that chosen visibility survives the rebuild.
            // List<Parameter> keys compare by reference, so only the same list instances are
            // matched.
            var beforeObjectParameterVisibility = new Dictionary<List<Parameter>, Visibility>();
            foreach (var keyValuePair in viewModel.ParameterVisibiliy) {
                beforeObjectParameterVisibility.Add(keyValuePair.Key, keyValuePair.Value);
            }

            // 先にコレクションをクリアして表示を壊しておく
            viewModel.ParameterVisibiliy.Clear();
            // Both maps are rebuilt from scratch. Only columns beyond the first FIXCOLUMNCOUNT are
            // removed, last first, so the fixed columns keep their indexes.
            this.parameterDataGridColumnDictionary.Clear();
            while (paramDataGrid.Columns.Count > FIXCOLUMNCOUNT) {
                paramDataGrid.Columns.RemoveAt(paramDataGrid.Columns.Count - 1);
            }

            // Equals FIXCOLUMNCOUNT after trimming unless the grid had fewer columns; it is the
            // base for the absolute indexes stored below.
            var beforeColumnCount = this.paramDataGrid.Columns.Count;
            // Counts only columns actually added, not skipped entries, so it is the n used in
            // Parameters[n] and IsDifferFlags[n]; the row items' per-column data has to follow the
            // same order and filtering for the bindings to line up.
            var deviceCount = 0;
            // Starts the visible-column budget at the number of columns that were visible before
            // the rebuild.
            var setSequenceCount = beforeObjectParameterVisibility.Count(x => x.Value == Visibility.Visible);


            // Each ObjectDatas entry yields at most one column, in enumeration order.
            foreach (var columnParameterData in PanatermManager.Instance.ObjectDatas) {

                var isFileData = false;
                // An entry is matched to a device by DisplayName. With no device it still gets a
                // column if ObjectFileDatas has the same key, and then isFileData makes its cells
                // disabled; an entry that matches a device keeps isFileData false even if it is
                // also in ObjectFileDatas.
                var device = columnDevices.FirstOrDefault(x => x.DisplayName == columnParameterData.Key);
                if (device is null) {
                    // オブジェクトファイルから読んだものも追加
                    isFileData = PanatermManager.Instance.ObjectFileDatas.ContainsKey(columnParameterData.Key);
                    if (!isFileData) {
                        continue;
                    }
                }

                // 変更されたパラメータのデータトリガー
                var isDifferFlagsTrigger = new DataTrigger {
                    Binding = new Binding($"IsDifferFlags[{deviceCount}]"),
                    Value = "True"
                };
                // Highlights a cell whose row reports IsDifferFlags[n] as true; the string "True"
                // is converted to the bound value's type when the trigger compares.
                isDifferFlagsTrigger.Setters.Add(
                    new Setter(Control.BackgroundProperty,
                    new SolidColorBrush(Color.FromRgb(0xFF, 0xE0, 0xB2))
                ));

                // 選択状態のトリガー
                var selectTrigger = new Trigger {
                    Property = DataGridCell.IsSelectedProperty,
                    Value = true
                };
                // Selection sets background and border to the same brush, so the grey cell border
                // disappears on selected cells.
                selectTrigger.Setters.Add(
                    new Setter(Control.BackgroundProperty,
                    new SolidColorBrush(Color.FromRgb(0xD7, 0xE1, 0xFF))
                ));
                selectTrigger.Setters.Add(
                    new Setter(Control.BorderBrushProperty,
                    new SolidColorBrush(Color.FromRgb(0xD7, 0xE1, 0xFF))
                ));

                // Base style: every cell of this column gets a grey border.
                var cellStyle = new Style(typeof(DataGridCell));
                cellStyle.Setters.Add(
                    new Setter(Control.BorderBrushProperty,
                    new SolidColorBrush(Color.FromRgb(0xBD, 0xBD, 0xBD))
                ));
                // Later triggers in a WPF style take precedence, so a changed cell keeps its
                // change background even while selected, while the selection border still applies.
                cellStyle.Triggers.Add(selectTrigger);
                cellStyle.Triggers.Add(isDifferFlagsTrigger);

                // Every template is created per column because its bindings embed this column's
                // index n.
                var cellEditTemplateSelector = new ParameterDataGridCellEditTemplateSelector(FIXCOLUMNCOUNT) {
                    IsObjectParameters = true,
                    NumericTemplate = this.CreateNumericEditTemplate(deviceCount, isFileData),
                    EnumTemplate = this.CreateEnumEditTemplate(deviceCount, isFileData),
                    BoolTemplate = this.CreateBoolEditTemplate(deviceCount, isFileData),
                    TextTemplate = this.CreateTextEditTemplate(deviceCount, isFileData),
                    NullTemplate = this.CreateNullTemplate()
                };
                // In hex input mode the selector is replaced by one with a hex template per
                // integer type code, alongside the decimal NumericTemplate; all eight codes passed
                // here are keys of numericBoxHexPropertyDictionary, so none of these templates is
                // null.
                if (viewModel.IsHexInputMode) {
                    cellEditTemplateSelector = new ParameterDataGridCellEditTemplateSelector(FIXCOLUMNCOUNT) {
                        IsObjectParameters = true,
                        IsHexObjectDisp = true,
                        NumericTemplate = this.CreateNumericEditTemplate(deviceCount, isFileData),
                        I8Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "I8"),
                        I16Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "I16"),
                        I32Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "I32"),
                        I64Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "I64"),
                        U8Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "U8"),
                        U16Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "U16"),
                        U32Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "U32"),
                        U64Template = this.CreateNumericHexEditTemplate(deviceCount, isFileData, "U64"),
                        EnumTemplate = this.CreateEnumEditTemplate(deviceCount, isFileData),
                        BoolTemplate = this.CreateBoolEditTemplate(deviceCount, isFileData),
                        TextTemplate = this.CreateTextEditTemplate(deviceCount, isFileData),
                        NullTemplate = this.CreateNullTemplate()
                    };
                }
                // File-only columns show the entry key; device columns show the Axis resource text
                // with the device's SequenceNo, e.g. SequenceNo 3 gives the axis text and "3",
                // then "ESM: --- " and "PDS: --- " on their own lines. ChangeDataGridColumnsHeader
                // can later replace this header with plain text.
                var cellHeader = device is null ?
                    $"{columnParameterData.Key}" :
                    $"{Properties.Resources.Axis}{device.SequenceNo}\nESM: --- \nPDS: --- ";

                // The header is a TextBlock trimmed with an ellipsis; every added column is 270
                // wide.
                var column = new DataGridTemplateColumn() {
                    Header = new TextBlock() { Text = cellHeader, TextTrimming = TextTrimming.CharacterEllipsis },
                    CellTemplateSelector = cellEditTemplateSelector,
                    CellStyle = cellStyle,
                    Width = 270d
                };

                // 前回の表示状態を引き継ぎ、新しい列は既定数を超えたら非表示
                if (beforeObjectParameterVisibility.ContainsKey(columnParameterData.Value.Parameters)) {
                    // A column whose Parameters list existed before keeps its previous visibility
                    // and does not count against the budget.
                    column.Visibility = beforeObjectParameterVisibility[columnParameterData.Value.Parameters];
                } else {
                    // A new column stays visible while the budget is below 32, otherwise it is
                    // collapsed. E.g. 30 previously visible plus 4 new: the first two new ones
                    // stay visible (count 31, then 32), the next two are collapsed.
                    if (setSequenceCount < 32) {
                        setSequenceCount++;
                    } else {
                        column.Visibility = Visibility.Collapsed;
                    }
                }

                // Columns are appended in order, so the index stored below matches the column's
                // position: with 9 fixed columns the third added column (deviceCount 2) is at
                // index 11.
                this.paramDataGrid.Columns.Add(column);
                // Written back so the next rebuild can restore this column's visibility.
                viewModel.ParameterVisibiliy.Add(columnParameterData.Value.Parameters, column.Visibility);

                this.parameterDataGridColumnDictionary.Add(columnParameterData.Key, deviceCount + beforeColumnCount);
                deviceCount++;
            }

        }

        /// <summary>
        /// 数値用の編集画面用のデータテンプレートの作成
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">オブジェクトファイルから読み取ったデータかどうか</param>
        /// <returns>DataTemplate</returns>
        private DataTemplate CreateNumericEditTemplate(int columnNo, bool isFileData) {
            // The path is relative to the row item, so each cell edits the Parameter at index
            // columnNo of its own row's Parameters.
            var itemName = $"Parameters[{columnNo}]";
            // Built with FrameworkElementFactory; each NumericBox created from the template
            // receives the values and bindings set on the factory.
            var numericBoxFactory = new FrameworkElementFactory(typeof(NumericBox));
            numericBoxFactory.SetValue(MarginProperty, new Thickness(4));
            numericBoxFactory.SetValue(NumericBox.DecimalPlacesProperty, new Binding($"{itemName}.DecimalPlaces"));
            // Two-way with PropertyChanged, so each edit is written to NumericValue immediately
            // rather than when focus leaves.
            numericBoxFactory.SetValue(NumericBox.LongValueProperty, new Binding($"{itemName}.NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            numericBoxFactory.SetValue(NumericBox.MaximumProperty, new Binding($"{itemName}.MaxValue"));
            numericBoxFactory.SetValue(NumericBox.MinimumProperty, new Binding($"{itemName}.MinValue"));
            numericBoxFactory.SetValue(NumericBox.IsLongValueProperty, true);
            // File-only data: the box is disabled and gets the plain ConetTextBox style without
            // the read-only triggers.
            if (isFileData) {
                numericBoxFactory.SetValue(UIElement.IsEnabledProperty, false);
                numericBoxFactory.SetValue(StyleProperty, this.FindResource("ConetTextBox"));
            } else {
                // Device data: a style derived from ConetTextBox switches IsReadOnly from the
                // parameter's IsObjectReadOnly, leaving the box enabled.
                var numericBoxStyle = new Style(typeof(NumericBox));
                numericBoxStyle.BasedOn = (Style)this.FindResource("ConetTextBox");

                var isObjectReadonlyOn = new DataTrigger {
                    Binding = new Binding($"{itemName}.IsObjectReadOnly"),
                    Value = "True"
                };
                isObjectReadonlyOn.Setters.Add(new Setter(TextBoxBase.IsReadOnlyProperty, true));

                var isObjectReadonlyOff = new DataTrigger {
                    Binding = new Binding($"{itemName}.IsObjectReadOnly"),
                    Value = "False"
                };
                isObjectReadonlyOff.Setters.Add(new Setter(TextBoxBase.IsReadOnlyProperty, false));

                numericBoxStyle.Triggers.Add(isObjectReadonlyOn);
                numericBoxStyle.Triggers.Add(isObjectReadonlyOff);
                numericBoxFactory.SetValue(StyleProperty, numericBoxStyle);
            }
            // The focus handler is attached to every created box, and Tag is bound to the
            // Parameter object itself so the handler can report which parameter was focused.
            numericBoxFactory.AddHandler(UIElement.GotFocusEvent, new RoutedEventHandler(this.NumericBox_GotFocus));
            numericBoxFactory.SetValue(TagProperty, new Binding($"Parameters[{columnNo}]"));
            return new DataTemplate() { VisualTree = numericBoxFactory };
        }

        /// <summary>
        /// 16進数数値用の編集画面用のデータテンプレートを作成する
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">オブジェクトファイルから読み取ったデータかどうか</param>
        /// <param name="objectDataType">表示するオブジェクトタイプ</param>
        /// <returns>DataTemplate</returns>
        private DataTemplate CreateNumericHexEditTemplate(int columnNo, bool isFileData, string objectDataType) {
            // Same shape as CreateNumericEditTemplate, but the value is bound to the typed
            // property chosen by objectDataType and no DecimalPlaces is bound.
            var itemName = $"Parameters[{columnNo}]";
            // An unknown type code returns null instead of a template.
            if (!numericBoxHexPropertyDictionary.TryGetValue(objectDataType, out var takenProperties)) {
                return null;
            }

            var numericBoxFactory = new FrameworkElementFactory(typeof(NumericBoxHex));
            numericBoxFactory.SetValue(MarginProperty, new Thickness(4));
            // Item1 is the flag property that selects the box's integer type and is set to true;
            // Item2 is the matching value property, bound two-way to NumericValue below.
            numericBoxFactory.SetValue(takenProperties.Item1, true);
            numericBoxFactory.SetValue(takenProperties.Item2, new Binding($"{itemName}.NumericValue") { Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            numericBoxFactory.SetValue(NumericBoxHex.MaximumProperty, new Binding($"{itemName}.MaxValue"));
            numericBoxFactory.SetValue(NumericBoxHex.MinimumProperty, new Binding($"{itemName}.MinValue"));
            // Same split as the decimal template: file-only data is disabled, device data toggles
            // IsReadOnly from IsObjectReadOnly.
            if (isFileData) {
                numericBoxFactory.SetValue(UIElement.IsEnabledProperty, false);
                numericBoxFactory.SetValue(StyleProperty, this.FindResource("ConetTextBox"));
            } else {
                var numericBoxStyle = new Style(typeof(NumericBoxHex));
                numericBoxStyle.BasedOn = (Style)this.FindResource("ConetTextBox");

                var isObjectReadonlyOn = new DataTrigger {
                    Binding = new Binding($"{itemName}.IsObjectReadOnly"),
                    Value = "True"
                };
                isObjectReadonlyOn.Setters.Add(new Setter(TextBoxBase.IsReadOnlyProperty, true));

                var isObjectReadonlyOff = new DataTrigger {
                    Binding = new Binding($"{itemName}.IsObjectReadOnly"),
                    Value = "False"
                };
                isObjectReadonlyOff.Setters.Add(new Setter(TextBoxBase.IsReadOnlyProperty, false));

                numericBoxStyle.Triggers.Add(isObjectReadonlyOn);
                numericBoxStyle.Triggers.Add(isObjectReadonlyOff);
                numericBoxFactory.SetValue(StyleProperty, numericBoxStyle);
            }
            // Uses a separate focus handler because the type check on the event source differs.
            numericBoxFactory.AddHandler(UIElement.GotFocusEvent, new RoutedEventHandler(this.NumericBoxHex_GotFocus));
            numericBoxFactory.SetValue(TagProperty, new Binding($"Parameters[{columnNo}]"));
            return new DataTemplate() { VisualTree = numericBoxFactory };
        }

        /// <summary>
        /// <para>NumericBoxにフォーカスされた</para>
        /// <para>NumericBoxのGotFocus時に参照するパラメータを表示する</para>
        /// </summary>
        /// <param name="sender">ソースデータ</param>
        /// <param name="e">ルーティングイベントに関する情報</param>
        private void NumericBox_GotFocus(object sender, RoutedEventArgs e) {
            // Reacts only when the event's original source is the NumericBox itself; focus events
            // bubbling up from other elements are ignored.
            if (!(e.OriginalSource is NumericBox numericBox)) {
                return;
            }

            this.SetNumericBoxSelectedParameter(numericBox);
        }

        /// <summary>
        /// <para>NumericBoxHexにフォーカスされた</para>
        /// <para>NumericBoxHexのGotFocus時に参照するパラメータを表示する</para>
        /// </summary>
        /// <param name="sender">ソースデータ</param>
        /// <param name="e">ルーティングイベントに関する情報</param>
        private void NumericBoxHex_GotFocus(object sender, RoutedEventArgs e) {
            // Same filter for NumericBoxHex; both box types reach the shared method as TextBox.
            if (!(e.OriginalSource is NumericBoxHex numericBox)) {
                return;
            }

            this.SetNumericBoxSelectedParameter(numericBox);
        }

        /// <summary>
        /// NumericBoxHexのGotFocus時に参照するパラメータを表示する
        /// </summary>
        /// <param name="textBox">対象TextBox</param>
        private void SetNumericBoxSelectedParameter(System.Windows.Controls.TextBox textBox) {
            // The box inherits the row item as DataContext from its cell; a box in any other kind
            // of row is ignored.
            var selectedRow = textBox.DataContext as EtherCATObjectDataGridRowItem;
            if (selectedRow is null) {
                return;
            }

            var viewModel = this.DataContext as EtherCATObjectSettingPageVm;
            if (viewModel is null) {
                return;
            }

            // Tag carries the Parameter bound in the template. The view model is updated only when
            // all three checks pass.
            if (!(textBox.Tag is Parameter parameter)) {
                return;
            }

            // Finds the row's position in ObjectDataGridRows by == comparison: the third row gives
            // 2, a row not in the collection gives -1. The index is set before
            // NumericBoxSelectedParameter.
            viewModel.SelectedParameterIndex = viewModel.ObjectDataGridRows.Select((rowItem, index) => new { rowItem, index }).FirstOrDefault(x => x.rowItem == selectedRow)?.index ?? -1;
            viewModel.NumericBoxSelectedParameter = parameter;
        }

        /// <summary>
        /// 選択リスト編集用のデータテンプレートの作成
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">オブジェクトファイルから読み取ったデータかどうか</param>
        /// <returns>DataTemplate</returns>
        private DataTemplate CreateEnumEditTemplate(int columnNo, bool isFileData) {
            // The ComboBox template is written as a XAML string so the column's binding path can
            // be embedded. Doubled braces in the interpolated strings produce literal braces, e.g.
            // column 2 yields ItemsSource='{Binding Parameters[2].SelectItems}'.
            var itemName = $"Parameters[{columnNo}]";
            var isEnableSetting = string.Empty;
            // File-only columns get IsEnabled='False' on the ComboBox.
            if (isFileData) {
                isEnableSetting = "IsEnabled='False'";
            }
            var xaml = new StringBuilder();
            xaml.Append("<DataTemplate ");
            xaml.Append("xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            xaml.Append("xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            xaml.Append("xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");

            xaml.Append("<ComboBox Width='Auto' Margin='4' HorizontalAlignment='Stretch' ");
            xaml.Append($"ItemsSource='{{Binding {itemName}.SelectItems}}'  ");
            // SelectedIndex binds two-way by default, so a choice is written back to SelectedIndex
            // as soon as it changes.
            xaml.Append($"SelectedIndex='{{Binding {itemName}.SelectedIndex, UpdateSourceTrigger=PropertyChanged}}' ");
            // File-only columns set the style as an attribute, other columns as a ComboBox.Style
            // element below; XAML rejects setting the same property both ways on one element.
            if (isFileData) {
                xaml.Append(" Style='{StaticResource ResourceKey=ConetComboBox_ForUseDisplayMemberPath}' ");
            }
            xaml.Append(isEnableSetting + ">");

            // Read-only objects disable the ComboBox through IsEnabled rather than making it
            // read-only.
            if (!isFileData) {
                xaml.Append("<ComboBox.Style>");
                xaml.Append("    <Style BasedOn='{StaticResource ConetComboBox_ForUseDisplayMemberPath}' TargetType='{x:Type ComboBox}'>");
                xaml.Append("        <Style.Triggers>");
                xaml.Append($"            <DataTrigger Binding='{{Binding {itemName}.IsObjectReadOnly}}' Value = 'True'>");
                xaml.Append("                <Setter Property = 'IsEnabled' Value = 'False' />");
                xaml.Append("            </DataTrigger>");
                xaml.Append($"            <DataTrigger Binding='{{Binding {itemName}.IsObjectReadOnly}}' Value = 'False'>");
                xaml.Append("                <Setter Property = 'IsEnabled' Value = 'True' />");
                xaml.Append("            </DataTrigger>");
                xaml.Append("        </Style.Triggers>");
                xaml.Append("    </Style>");
                xaml.Append("</ComboBox.Style>");
            }

            xaml.Append("</ComboBox> ");
            xaml.Append("</DataTemplate> ");

            // The string is parsed into a DataTemplate with XamlReader; malformed XAML here throws
            // while the columns are being rebuilt.
            return XamlReader.Load(XmlReader.Create(new StringReader(xaml.ToString()))) as DataTemplate;
        }

        /// <summary>
        /// 真偽編集用のデータテンプレートの作成
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">オブジェクトファイルから読み取ったデータかどうか</param>
        /// <returns>DataTemplate</returns>
        private DataTemplate CreateBoolEditTemplate(int columnNo, bool isFileData) {
            // Two radio buttons share the WrapPanel as parent with no GroupName, so WPF groups
            // them and checking one unchecks the other.
            var itemName = $"Parameters[{columnNo}]";
            var isEnableSetting = string.Empty;
            if (isFileData) {
                isEnableSetting = "IsEnabled='False'";
            }
            var xaml = new StringBuilder();
            xaml.Append("<DataTemplate ");
            xaml.Append("xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            xaml.Append("xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            xaml.Append("xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");
            // File-only data disables the whole panel through this attribute; the style element
            // further down is added only otherwise.
            xaml.Append($"<WrapPanel {isEnableSetting}> ");
            xaml.Append("<RadioButton Margin='0,-2' Style='{StaticResource ResourceKey=ConetRadioButton}' ");
            // Only the first button is bound: IsChecked binds two-way by default to
            // IsCheckedItem0, so checking the second button unchecks the first and writes false
            // there.
            xaml.Append($"IsChecked='{{Binding {itemName}.IsCheckedItem0,  UpdateSourceTrigger=PropertyChanged}}' ");
            // Button labels come from SelectItems[0] and SelectItems[1].
            xaml.Append($" Content='{{Binding {itemName}.SelectItems[0]}}' />");
            xaml.Append("<RadioButton Margin='4,-2' ");
            xaml.Append($"Content='{{Binding {itemName}.SelectItems[1]}}'>");
            xaml.Append("<RadioButton.Style>");
            xaml.Append("<Style TargetType='{x:Type RadioButton}' BasedOn='{StaticResource ResourceKey=ConetRadioButton}'>");
            xaml.Append("<Style.Triggers>");
            // The second button has no binding of its own; this trigger shows it checked whenever
            // IsCheckedItem0 is false, e.g. a parameter loaded with false displays the second
            // option selected.
            xaml.Append($"<DataTrigger Binding='{{Binding {itemName}.IsCheckedItem0}}' Value='false'>");
            xaml.Append("<Setter Property='IsChecked' Value='True' />");
            xaml.Append("</DataTrigger>");
            xaml.Append("</Style.Triggers>");
            xaml.Append("</Style>");
            xaml.Append("</RadioButton.Style>");
            xaml.Append("</RadioButton>");
            // Read-only objects disable the panel, which disables both buttons together.
            if (!isFileData) {
                xaml.Append("<WrapPanel.Style>");
                xaml.Append("    <Style TargetType='{x:Type WrapPanel}'>");
                xaml.Append("        <Style.Triggers>");
                xaml.Append($"            <DataTrigger Binding='{{Binding {itemName}.IsObjectReadOnly}}' Value = 'True'>");
                xaml.Append("                <Setter Property = 'IsEnabled' Value = 'False' />");
                xaml.Append("            </DataTrigger>");
                xaml.Append($"            <DataTrigger Binding='{{Binding {itemName}.IsObjectReadOnly}}' Value = 'False'>");
                xaml.Append("                <Setter Property = 'IsEnabled' Value = 'True' />");
                xaml.Append("            </DataTrigger>");
                xaml.Append("        </Style.Triggers>");
                xaml.Append("    </Style>");
                xaml.Append("</WrapPanel.Style>");
            }

            xaml.Append("</WrapPanel> ");
            xaml.Append("</DataTemplate> ");
            return XamlReader.Load(XmlReader.Create(new StringReader(xaml.ToString()))) as DataTemplate;
        }

        /// <summary>
        /// 文字列編集用のデータテンプレートの作成
        /// </summary>
        /// <param name="columnNo">列番号</param>
        /// <param name="isFileData">オブジェクトファイルから読み取ったデータかどうか</param>
        /// <returns>DataTemplate</returns>
        private DataTemplate CreateTextEditTemplate(int columnNo, bool isFileData) {
            // Binds DisplayASCIIString two-way, written on every keystroke.
            var itemName = $"Parameters[{columnNo}]";
            var isEnableSetting = string.Empty;
            if (isFileData) {
                isEnableSetting = "IsEnabled='False'";
            }
            var xaml = new StringBuilder();
            xaml.Append("<DataTemplate ");
            xaml.Append("xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            xaml.Append("xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            xaml.Append("xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");
            xaml.Append($"<TextBox Margin='4' Text='{{Binding {itemName}.DisplayASCIIString, Mode=TwoWay, UpdateSourceTrigger=PropertyChanged}}' ");
            // Same attribute-versus-element style split as the ComboBox template.
            if (isFileData) {
                xaml.Append(" Style='{StaticResource ResourceKey=ConetTextBox}' ");
            }
            xaml.Append(isEnableSetting + ">");
            // Read-only here sets IsReadOnly, so the text stays selectable, whereas the ComboBox
            // and radio templates disable their controls.
            if (!isFileData) {
                xaml.Append("<TextBox.Style>");
                xaml.Append("    <Style BasedOn='{StaticResource ConetTextBox}' TargetType='{x:Type TextBox}'>");
                xaml.Append("        <Style.Triggers>");
                xaml.Append($"            <DataTrigger Binding='{{Binding {itemName}.IsObjectReadOnly}}' Value = 'True'>");
                xaml.Append("                <Setter Property = 'IsReadOnly' Value = 'True' />");
                xaml.Append("            </DataTrigger>");
                xaml.Append($"            <DataTrigger Binding='{{Binding {itemName}.IsObjectReadOnly}}' Value = 'False'>");
                xaml.Append("                <Setter Property = 'IsReadOnly' Value = 'False' />");
                xaml.Append("            </DataTrigger>");
                xaml.Append("        </Style.Triggers>");
                xaml.Append("    </Style>");
                xaml.Append("</TextBox.Style>");
            }

            xaml.Append("</TextBox> ");
            xaml.Append("</DataTemplate> ");

            return XamlReader.Load(XmlReader.Create(new StringReader(xaml.ToString()))) as DataTemplate;
        }

        /// <summary>
        /// 空白描画用のデータテンプレートの作成
        /// </summary>
        /// <returns>DataTemplate</returns>
        private DataTemplate CreateNullTemplate() {
            // Template for cells without a parameter: a plain light grey Border with no bindings
            // and no column index, so it is identical for every column.
            var xaml = new StringBuilder();
            xaml.Append("<DataTemplate ");
            xaml.Append("xmlns='http://schemas.microsoft.com/winfx/2006/xaml/presentation' ");
            xaml.Append("xmlns:x='http://schemas.microsoft.com/winfx/2006/xaml' ");
            xaml.Append("xmlns:custom='clr-namespace:SolveRex.CustomControls;assembly=SolveRex'>");
            xaml.Append("<Border Background='LightGray' /> ");
            xaml.Append("</DataTemplate> ");
            return XamlReader.Load(XmlReader.Create(new StringReader(xaml.ToString()))) as DataTemplate;
        }

        /// <summary>
        /// パラメータ設定表のウインドウサイズが変更された際に処理を行う
        /// </summary>
        /// <param name="sender">ソースデータ</param>
        /// <param name="e">SizeChangedEventArgs本体</param>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e) {
            // Recomputes when the container is resized.
            this.UpdateDataGridVisibleWidth();
        }

        /// <summary>
        /// パラメータ設定表のレイアウト更新時に処理する
        /// </summary>
        /// <param name="sender">ソースデータ</param>
        /// <param name="e">イベントデータ</param>
        private void ParamDataGrid_LayoutUpdated(object sender, EventArgs e) {
            // Also recomputes after each layout pass, so changes in columns' ActualWidth after
            // adding, collapsing or resizing are picked up.
            this.UpdateDataGridVisibleWidth();
        }

        /// <summary>
        /// パラメータ設定表の横幅を更新する
        /// </summary>
        private void UpdateDataGridVisibleWidth() {
            // Required width is the sum of the fixed columns plus the single widest added column,
            // or 0 when none exist; e.g. fixed columns totalling 900 with 270-wide object columns
            // give 1170.
            var fixWidth = this.paramDataGrid.Columns.Take(FIXCOLUMNCOUNT).Sum(x => x.ActualWidth);
            fixWidth += this.paramDataGrid.Columns.Skip(FIXCOLUMNCOUNT).Select(x => x.ActualWidth).DefaultIfEmpty(0d).Max();
            // If the scroll viewer is at least that wide (e.g. 1200 against 1170), horizontal
            // scrolling is disabled and a NaN Width lets the grid size itself to the available
            // space.
            if (this.scrollViewer.ActualWidth >= fixWidth) {
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled;
                this.paramDataGrid.Width = double.NaN;
            } else {
                // Otherwise the grid is pinned to the required width and the scroll viewer scrolls
                // horizontally, e.g. at 1000 the grid stays 1170 wide.
                this.scrollViewer.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto;
                this.paramDataGrid.Width = fixWidth;
            }
        }

        /// <summary>
        /// PopUp内のドラッグを阻止する
        /// </summary>
        /// <param name="sender">Source Object</param>
        /// <param name="e">Event Argument</param>
        private void CustomPopup_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            // Marking the mouse-down as handled stops ancestors that listen only for unhandled
            // events from seeing the press, which keeps a press inside the popup from starting a
            // drag.
            e.Handled = true;
        }
        #endregion
    }
}

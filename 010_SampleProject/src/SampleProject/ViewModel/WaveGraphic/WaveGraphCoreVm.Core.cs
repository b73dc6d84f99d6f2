/*
 * Drives the wave graph page. It keeps a list of graph tabs, with amplifier tabs first and file
 * tabs after them, and a parallel fixed array of per-tab line lists that must stay index-aligned
 * with the tabs. Tabs are added by InitAmpTabs or by dropping wave files, and removed through
 * OnGraphClosed. DrawLineToGraphFromSelectedSubject redraws a tab: it draws each analog or digital
 * line, places trigger lines on a shared time base, and then fits the axes through
 * UpdateAxisRange. The class also opens and closes a modeless settling-time dialog and closes a
 * parameter-compare dialog, keeping one reference to each.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SolveRex;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 波形グラフのVM(タブ・表示対象・描画・ファイル読込)
    /// </summary>
    public partial class WaveGraphCoreVm : PageVmBase
    {
        #region Const
        /// <summary>1タブに表示できるアナログ・デジタルそれぞれの最大ライン数</summary>
        private const int MaxMeasuredData = 32;

        /// <summary>タブ(表示対象リスト)の最大数</summary>
        private const int MaximumWaveGraphDataLength = 32;
        #endregion

        #region Field
        /// <summary>
        /// Guards the swap of parameterCompareDialog to null in CloseParameterCompareDialog, so two
        /// concurrent close calls cannot both close the same dialog.
        /// </summary>
        private readonly object paramCompareWindowLock = new object();

        /// <summary>ラインの自動割当て色</summary>
        private readonly List<SolidColorBrush> colorList = new List<SolidColorBrush>
        {
            new SolidColorBrush(Color.FromRgb(255, 0, 0)),
            new SolidColorBrush(Color.FromRgb(0, 0, 255)),
            new SolidColorBrush(Color.FromRgb(0, 160, 0)),
            new SolidColorBrush(Color.FromRgb(255, 140, 0)),
            new SolidColorBrush(Color.FromRgb(255, 0, 255)),
            new SolidColorBrush(Color.FromRgb(0, 206, 209)),
            new SolidColorBrush(Color.FromRgb(128, 0, 128)),
            new SolidColorBrush(Color.FromRgb(128, 128, 0)),
        };

        /// <summary>
        /// Fixed at construction. General shows a tab for every edited amplifier and reacts to
        /// added devices, while Standard and Online keep a single amplifier tab.
        /// </summary>
        private readonly WaveGraphMode waveGraphMode;
        private int graphTabIndex;
        private bool isMeasuring;
        private bool isDisplayed;
        private bool isExpandGraphDisplaySetting;
        private ServoAmp selectedSettingAmp;
        private ParameterCompareDialogVm parameterCompareDialog;
        /// <summary>
        /// Non-null while the settling-time dialog is open; both close paths set it back to null so
        /// the dialog can be opened again.
        /// </summary>
        private SettingStabilizationTimeDialogVm stabilizationTimeDialogVm;
        #endregion

        #region Constructor
        /// <summary>
        /// インスタンス生成
        /// </summary>
        /// <param name="mode">表示モード</param>
        public WaveGraphCoreVm(WaveGraphMode mode)
        {
            this.waveGraphMode = mode;
            // All 32 slots get an empty list up front, so code indexing GraphTargetMeasureDataList
            // never finds null, even beyond the current tab count.
            for (int i = 0; i < this.GraphTargetMeasureDataList.Length; i++)
            {
                this.GraphTargetMeasureDataList[i] = new ObservableCollection<GraphTargetMeasureData>();
            }
        }
        #endregion

        #region Enum
        /// <summary>
        /// 波形グラフの表示モード
        /// </summary>
        public enum WaveGraphMode
        {
            /// <summary>波形グラフ画面(全アンプ)</summary>
            General,

            /// <summary>標準調整(設定中のアンプ)</summary>
            Standard,

            /// <summary>オンライン調整(設定中のアンプ)</summary>
            Online,
        }
        #endregion

        #region Property
        /// <summary>
        /// Gets グラフのタブ
        /// </summary>
        public ObservableCollection<WaveGraphicMeasurementGraphItem> WaveGraphList { get; } = new ObservableCollection<WaveGraphicMeasurementGraphItem>();

        /// <summary>
        /// Gets タブごとの表示対象(WaveGraphListと同じ並び)
        /// </summary>
        public ObservableCollection<GraphTargetMeasureData>[] GraphTargetMeasureDataList { get; } = new ObservableCollection<GraphTargetMeasureData>[MaximumWaveGraphDataLength];

        /// <summary>
        /// Gets or sets 選択中のタブ
        /// </summary>
        public int GraphTabIndex
        {
            get
            {
                return this.graphTabIndex;
            }

            set
            {
                // Negative values such as -1 are clamped to 0; an index past the last tab is kept
                // and makes WaveGraph null.
                this.graphTabIndex = Math.Max(0, value);
                this.OnPropertyChanged(() => this.GraphTabIndex);
                // Every property derived from the selected tab is announced again, since each one
                // reads WaveGraph or the index.
                this.OnPropertyChanged(() => this.WaveGraph);
                this.OnPropertyChanged(() => this.ActivaTabGraphTargetMeasureData);
                this.OnPropertyChanged(() => this.IsSelectedTriggerTime);
                this.OnPropertyChanged(() => this.TriggerTimeVisibility);
                this.OnPropertyChanged(() => this.IsCheckedLineCursol);
                this.OnPropertyChanged(() => this.CursolValues);
                this.OnPropertyChanged(() => this.IsEnableCursor);
                this.OnPropertyChanged(() => this.CursorMax);
            }
        }

        /// <summary>
        /// Gets 選択中のタブ
        /// </summary>
        public WaveGraphicMeasurementGraphItem WaveGraph => this.GraphTabIndex < this.WaveGraphList.Count ? this.WaveGraphList[this.GraphTabIndex] : null;

        /// <summary>
        /// Gets 選択中のタブの表示対象
        /// </summary>
        public ObservableCollection<GraphTargetMeasureData> ActivaTabGraphTargetMeasureData => this.GraphTargetMeasureDataList[Math.Min(this.GraphTabIndex, MaximumWaveGraphDataLength - 1)];

        /// <summary>
        /// Gets X軸がトリガ時刻か
        /// </summary>
        public bool IsSelectedTriggerTime => this.WaveGraph?.XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime;

        /// <summary>
        /// Gets トリガ時刻の表示
        /// </summary>
        public Visibility TriggerTimeVisibility => this.IsSelectedTriggerTime ? Visibility.Visible : Visibility.Collapsed;

        /// <summary>
        /// Gets or sets ラインカーソルを表示するか
        /// </summary>
        public bool IsCheckedLineCursol
        {
            get
            {
                // True when either the analog or the digital plot has its cursor on; false when no
                // tab is selected.
                return this.WaveGraph != null && (this.WaveGraph.PlotData.IsCheckedLineCursol || this.WaveGraph.DigitalPlotData.IsCheckedLineCursol);
            }

            set
            {
                if (this.WaveGraph != null)
                {
                    // Both plots are set together so their cursors stay in step; with no tab the
                    // value is dropped, but the notifications still fire.
                    this.WaveGraph.PlotData.IsCheckedLineCursol = value;
                    this.WaveGraph.DigitalPlotData.IsCheckedLineCursol = value;
                }

                this.OnPropertyChanged(() => this.IsCheckedLineCursol);
                this.OnPropertyChanged(() => this.CursolValues);
            }
        }

        /// <summary>
        /// Gets カーソル位置の値
        /// </summary>
        public ObservableCollection<CursolValue> CursolValues => this.WaveGraph?.CursolValues;

        /// <summary>
        /// Gets カーソルを使えるか(選択中のタブにラインがあるか)
        /// </summary>
        public bool IsEnableCursor => this.WaveGraph != null && (this.WaveGraph.PlotData.WaveCount > 0 || this.WaveGraph.DigitalPlotData.WaveCount > 0);

        /// <summary>
        /// Gets カーソルの最大位置(選択中のタブの時間の最大)
        /// </summary>
        public double CursorMax => this.WaveGraph == null ? 0 : this.GetXMax(this.WaveGraph);

        /// <summary>
        /// Gets or sets 測定中か
        /// </summary>
        public bool IsMeasuring
        {
            get
            {
                return this.isMeasuring;
            }

            set
            {
                this.isMeasuring = value;
                this.OnPropertyChanged(() => this.IsMeasuring);
            }
        }

        /// <summary>
        /// Gets or sets 画面に表示されているか
        /// </summary>
        public bool IsDisplayed
        {
            get
            {
                return this.isDisplayed;
            }

            set
            {
                this.isDisplayed = value;
                this.OnPropertyChanged(() => this.IsDisplayed);
            }
        }

        /// <summary>
        /// Gets or sets グラフ表示設定を展開するか
        /// </summary>
        public bool IsExpandGraphDisplaySetting
        {
            get
            {
                return this.isExpandGraphDisplaySetting;
            }

            set
            {
                this.isExpandGraphDisplaySetting = value;
                this.OnPropertyChanged(() => this.IsExpandGraphDisplaySetting);
            }
        }

        /// <summary>
        /// Gets or sets 調整中のアンプ(General以外のモードで、そのアンプのタブだけを出す。未設定なら選択中のアンプ)
        /// </summary>
        public ServoAmp SelectedSettingAmp
        {
            get
            {
                return this.selectedSettingAmp;
            }

            set
            {
                this.selectedSettingAmp = value;
                this.OnPropertyChanged(() => this.SelectedSettingAmp);
                if (this.waveGraphMode != WaveGraphMode.General)
                {
                    // The amplifiers are collected with ToList first because RemoveAmpTab changes
                    // WaveGraphList. Tabs of other amplifiers are dropped, and with a null value
                    // every amp tab is dropped.
                    foreach (ServoAmp amp in this.WaveGraphList.Where(x => x.IsAmpTab && x.Amp != value).Select(x => x.Amp).ToList())
                    {
                        this.RemoveAmpTab(amp);
                    }

                    // Then adds a tab for the chosen amplifier, or for the fallback amplifier that
                    // InitAmpTabs picks when the value is null.
                    this.InitAmpTabs();
                }
            }
        }
        #endregion

        #region Public Method
        /// <summary>
        /// 表示
        /// </summary>
        public override void Shown()
        {
            // Amp tabs are ensured before the lines are cleared and each tab is redrawn from its
            // target list.
            this.InitAmpTabs();
            this.ClearGraphLine();
            for (int i = 0; i < this.WaveGraphList.Count; i++)
            {
                this.DrawLineToGraphFromSelectedSubject(i);
            }

            // Keeps the selection on an existing tab: with 3 tabs and index 5 it becomes 2, and
            // with no tabs it becomes 0.
            this.GraphTabIndex = Math.Min(this.GraphTabIndex, Math.Max(0, this.WaveGraphList.Count - 1));
        }

        /// <summary>
        /// 終了
        /// </summary>
        /// <param name="closeReason">終了契機</param>
        /// <returns>キャンセルする場合はtrue</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Both modeless dialogs are closed along with the page; returning false means the
            // close is not cancelled.
            this.CloseSettingStabilizationTimeDialog();
            this.CloseParameterCompareDialog();
            return false;
        }

        /// <summary>
        /// デバイス追加時の更新処理
        /// </summary>
        /// <param name="dmDevList">追加されたデバイス</param>
        public void UpdateOnAddDevice(List<ServoAmp> dmDevList)
        {
            // Only General mode adds tabs for new devices; the other modes stay on their single
            // amplifier.
            if (dmDevList == null || this.waveGraphMode != WaveGraphMode.General)
            {
                return;
            }

            this.InitAmpTabs();
        }

        /// <summary>
        /// デバイス削除時の更新処理
        /// </summary>
        /// <param name="deleteDevice">削除されるデバイス</param>
        /// <param name="isNeedRenumberAxis">残りのアンプのタブを付番し直すか</param>
        public void UpdateOnDeleteDevice(ServoAmp deleteDevice, bool isNeedRenumberAxis)
        {
            // A device without an amp tab leaves WaveGraphList unchanged.
            this.RemoveAmpTab(deleteDevice);

            if (isNeedRenumberAxis)
            {
                // Renumbers the amp tabs 1, 2, 3 in list order. For example, after the tab
                // numbered 2 of 3 is deleted, the former 3 becomes 2. File tabs keep their
                // numbers.
                int sequenceNo = 1;
                foreach (WaveGraphicMeasurementGraphItem tab in this.WaveGraphList.Where(x => x.IsAmpTab))
                {
                    tab.SequenceNo = sequenceNo++;
                }
            }
        }

        /// <summary>
        /// デバイスの接続状態が変わった
        /// </summary>
        /// <param name="devs">対象デバイス</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Only announces properties again so bindings re-read state that depends on the
            // connection; no tab is added or removed.
            this.OnPropertyChanged(() => this.WaveGraphList);
            this.OnPropertyChanged(() => this.IsEnableCursor);
        }

        /// <summary>
        /// 波形ファイルを読み込み、ファイルごとにタブを追加して表示する
        /// </summary>
        /// <param name="filePaths">ファイル</param>
        public void DropMesasurementFile(string[] filePaths)
        {
            foreach (string filePath in filePaths)
            {
                FileLoadResult result;
                WaveGraphicData data;
                try
                {
                    // Only the data set is kept from the loader; its other outputs are discarded.
                    result = WgdFileIO.LoadWgd7File(filePath, out data, out _, out _, out _, out _, out _, out _);
                }
                catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
                {
                    // Read failures from I/O or access rights show a message and move on to the
                    // next file; other exceptions propagate.
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgErrorCannotRead, Application.Current.MainWindow);
                    continue;
                }

                // A result other than Success, or missing data, counts as a wrong file format.
                if (result != FileLoadResult.Success || data == null)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgErrorWrongFileFormat, Application.Current.MainWindow);
                    continue;
                }

                // When all 32 tab slots are in use, the loop ends here, so this file and every
                // later one in the array get no tab and no message.
                if (this.WaveGraphList.Count >= MaximumWaveGraphDataLength)
                {
                    return;
                }

                // The data is registered with the manager before its tab exists.
                PanatermManager.Instance.WaveGraphicDatas.Add(data);

                // A null amplifier makes a file tab, which AddGraphTab places after all other
                // tabs.
                int index = this.AddGraphTab(null);
                int analogCount = 0;
                int digitalCount = 0;
                var yAxes = new List<Tuple<int, string>>();
                // Fills the new tab's target list from the data; the counters and the Y-axis list
                // start empty for each file.
                this.AddGraphTargetMeasureData(index, data, ref analogCount, ref digitalCount, ref yAxes);
                this.UpdateAutoColorAllocation(index);
                this.DrawLineToGraphFromSelectedSubject(index);
                this.WaveGraphList[index].UpdatedYAxis();
                // Selecting the new tab last announces all tab-dependent properties for it.
                this.GraphTabIndex = index;
            }
        }

        /// <summary>
        /// 整定時間ダイアログを閉じる
        /// </summary>
        public void CloseSettingStabilizationTimeDialog()
        {
            if (this.stabilizationTimeDialogVm == null)
            {
                return;
            }

            SettingStabilizationTimeDialogVm dialog = this.stabilizationTimeDialogVm;
            // The handler is detached and the field cleared before the window closes. If closing
            // raises ClosedEvent, the owner's handler finds null and does nothing more.
            dialog.VisibleCursol -= this.ExecuteVisibleCursol;
            this.stabilizationTimeDialogVm = null;
            dialog.CloseDialogWindow?.Invoke(dialog);
        }

        /// <summary>
        /// パラメータ比較ダイアログを閉じる
        /// </summary>
        public void CloseParameterCompareDialog()
        {
            lock (this.paramCompareWindowLock)
            {
                // Reading the reference and clearing the field under the lock means only one
                // caller gets a non-null dialog to close; a second call invokes nothing.
                ParameterCompareDialogVm dialog = this.parameterCompareDialog;
                this.parameterCompareDialog = null;
                dialog?.CloseDialogWindow?.Invoke(dialog);
            }
        }
        #endregion

        #region Private Method
        /// <summary>
        /// メイン画面のVM
        /// </summary>
        private MainWindowVm GetMainWindowVm()
        {
            // Null when there is no application or main window, or when its DataContext is of
            // another type; callers use ?. on the result.
            return Application.Current?.MainWindow?.DataContext as MainWindowVm;
        }

        /// <summary>
        /// アンプごとのタブを用意する(General以外は調整中のアンプだけ)
        /// </summary>
        private void InitAmpTabs()
        {
            // General takes every edited device. The other modes take one amplifier, preferring
            // SelectedSettingAmp, then the selected edited device, then the first one, and take
            // none if all of these are null.
            IEnumerable<ServoAmp> amps = this.waveGraphMode == WaveGraphMode.General ?
                PanatermManager.Instance.EditDevices.ToList() :
                new List<ServoAmp> { this.SelectedSettingAmp ?? PanatermManager.Instance.EditDevices.FirstOrDefault(x => x.IsSelected) ?? PanatermManager.Instance.EditDevices.FirstOrDefault() }.Where(x => x != null);

            foreach (ServoAmp amp in amps)
            {
                // An amplifier that already has a tab is skipped, and no tab is added once 32 tabs
                // exist.
                if (this.WaveGraphList.Any(x => x.Amp == amp) || this.WaveGraphList.Count >= MaximumWaveGraphDataLength)
                {
                    continue;
                }

                this.AddGraphTab(amp);
            }
        }

        /// <summary>
        /// タブを追加する。アンプのタブは他のタブより前に並ぶ。
        /// </summary>
        /// <param name="amp">アンプ(nullならファイルのタブ)</param>
        /// <returns>追加したタブの位置</returns>
        private int AddGraphTab(ServoAmp amp)
        {
            // Numbers count only tabs of the same kind. For example, with 2 amp tabs and 1 file
            // tab, a new amp tab gets 3 and a new file tab gets 2.
            int sequenceNo = this.WaveGraphList.Count(x => x.IsAmpTab == (amp != null)) + 1;
            var tab = new WaveGraphicMeasurementGraphItem(sequenceNo, amp);
            tab.TabCloseEvent += new WaveGraphicMeasurementGraphItem.TabCloseHandler(this.OnGraphClosed);
            tab.UpdateCursorPositionEvent += new WaveGraphicMeasurementGraphItem.UpdateCursorPositionHandler(this.UpdateCursol);
            tab.XAxisTypeChanged = this.XAxisTypeChanged;

            // An amp tab goes right after the existing amp tabs; a file tab goes at the end.
            int index = amp != null ? this.WaveGraphList.Count(x => x.IsAmpTab) : this.WaveGraphList.Count;

            // The per-tab lists after the insert point move up one slot with their tabs.
            for (int i = MaximumWaveGraphDataLength - 1; i > index; i--)
            {
                // The collection objects stay in their slots and only their items move, so
                // anything bound to a slot keeps the same collection.
                List<GraphTargetMeasureData> moved = this.GraphTargetMeasureDataList[i - 1].ToList();
                this.GraphTargetMeasureDataList[i].Clear();
                moved.ForEach(x => this.GraphTargetMeasureDataList[i].Add(x));
            }

            // The new tab's slot is emptied and the tab is inserted last, so each list index
            // matches its tab index again.
            this.GraphTargetMeasureDataList[index].Clear();
            this.WaveGraphList.Insert(index, tab);
            return index;
        }

        /// <summary>
        /// アンプのタブを外す
        /// </summary>
        /// <param name="amp">アンプ</param>
        private void RemoveAmpTab(ServoAmp amp)
        {
            WaveGraphicMeasurementGraphItem tab = this.WaveGraphList.FirstOrDefault(x => x.IsAmpTab && x.Amp == amp);
            if (tab != null)
            {
                // Goes through the same OnGraphClosed handler that the tab's close event uses.
                this.OnGraphClosed(tab);
            }
        }

        /// <summary>
        /// タブの表示対象のうち表示するものを描き直す
        /// </summary>
        /// <param name="index">タブの位置</param>
        private void DrawLineToGraphFromSelectedSubject(int index)
        {
            // Out-of-range indexes are ignored.
            if (index < 0 || index >= this.WaveGraphList.Count)
            {
                return;
            }

            WaveGraphicMeasurementGraphItem tab = this.WaveGraphList[index];
            // Trigger lines are cleared first because they are added again below, and only for
            // trigger-time axes.
            tab.PlotData.RemoveAllTriggerLine();
            tab.DigitalPlotData.RemoveAllTriggerLine();

            List<GraphTargetMeasureData> visibleItems = this.GraphTargetMeasureDataList[index].Where(x => x.IsVisible).ToList();

            // Trigger time puts every data set on one time base that starts at the earliest one.
            ulong timeStep = 0;
            if (tab.XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime && visibleItems.Count > 0)
            {
                // For example, visible data measured at 1000 and 1250 give a timeStep of 1000;
                // with the other X axis type the value stays 0 and no offset is applied.
                timeStep = visibleItems.Min(x => x.WaveGraphicData.AmpMeasurementTime);
            }

            // Loops over every item, not just the visible ones, so hidden lines are removed from
            // the plots.
            foreach (GraphTargetMeasureData item in this.GraphTargetMeasureDataList[index])
            {
                if (item.IsDigital)
                {
                    if (item.IsVisible)
                    {
                        this.DrawLineToDigitalGraph(index, item);
                    }
                    else
                    {
                        tab.DigitalPlotData.DeleteLine(item.WaveGraphicData.GetDigitalDataLineTag(item.Code));
                    }
                }
                else
                {
                    // The WPF color is converted to an OxyColor channel by channel; this call also
                    // deletes the line when the item is hidden.
                    this.DrawLineToAnalogGraph(index, item.Code, item.ItemName, item.WaveGraphicData,
                        OxyColor.FromArgb(item.LineColor.A, item.LineColor.R, item.LineColor.G, item.LineColor.B),
                        item.IsBold, item.IsVisible, timeStep, item.IsDigital);
                }
            }

            if (tab.XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
            {
                foreach (WaveGraphicData data in visibleItems.Select(x => x.WaveGraphicData).Distinct())
                {
                    // Each data set's trigger line sits at its offset on the shared base plus its
                    // own trigger offset: with a timeStep of 1000, a set at 1250 with trigger
                    // offset 10 gives 260.
                    double triggerX = (double)(data.AmpMeasurementTime - timeStep) + data.TriggerOffset;
                    tab.PlotData.AddTriggerLine(triggerX);
                    tab.DigitalPlotData.AddTriggerLine(triggerX);
                }
            }

            // Axes are fitted only after all lines exist, because the ranges come from the drawn
            // points; InvalidatePlot(true) then makes OxyPlot re-read the series data.
            this.UpdateAxisRange(index);
            tab.UpdateGraphLayout();
            tab.PlotData.UpdateCursolValues();
            tab.PlotData.PlotModel.InvalidatePlot(true);
            tab.DigitalPlotData.PlotModel.InvalidatePlot(true);
            this.OnPropertyChanged(() => this.IsEnableCursor);
            this.OnPropertyChanged(() => this.CursorMax);
        }

        /// <summary>
        /// アナログのラインを描く(非表示ならラインを消す)
        /// </summary>
        private void DrawLineToAnalogGraph(int graphNo, ushort code, string itemName, WaveGraphicData data, OxyColor color, bool isBold, bool isVisible, ulong timeStep, bool isDigital)
        {
            DrawLineToAnalogGraph(this.WaveGraphList[graphNo], code, itemName, data, color, isBold, isVisible, timeStep, isDigital);
        }

        /// <summary>
        /// アナログのラインを描く(非表示ならラインを消す)。firstMaxTime が 0 でなければ最初の測定時刻からの時間にする
        /// (ドライブレコーダーのグラフもこれで描く)
        /// </summary>
        internal static void DrawLineToAnalogGraph(WaveGraphicMeasurementGraphItem graph, ushort code, string itemName, WaveGraphicData data, OxyColor color, bool isBold, bool isVisible, ulong firstMaxTime, bool isDigital)
        {
            WaveGraphicPlot plot = graph.PlotData;
            string axisTag = WaveGraphItem.GetYAxisTag(code, itemName);
            if (!isVisible || isDigital)
            {
                // Hidden items and digital items are removed from the analog plot by axis tag and
                // line tag.
                plot.DeleteLine(axisTag, data.LineTag);
                return;
            }

            // A null from AddAxisY or from AddLine means no axis or line is available, and nothing
            // is drawn.
            if (plot.AddAxisY(axisTag, color) == null)
            {
                return;
            }

            LineSeries line = plot.AddLine(axisTag, data.LineTag, color, isBold);
            if (line == null)
            {
                return;
            }

            // Points are rebuilt from scratch on every call, so a redraw never appends to old
            // points; a code missing from DataList leaves the line empty.
            line.Points.Clear();
            if (!data.DataList.ContainsKey(code))
            {
                return;
            }

            // The ulong difference assumes the data is not earlier than firstMaxTime. The tab
            // redraw passes the earliest visible time, so the difference is never negative there.
            // For example, 1250 minus 1000 shifts this line by 250.
            double offset = firstMaxTime == 0 ? 0 : (double)(data.AmpMeasurementTime - firstMaxTime);
            List<WaveGraphicMeasurementGraphItem.MeasurementData> points = data.DataList[code];

            // Smoothing is a moving average over that many samples; 1 or less draws the raw data.
            int smoothing = Math.Max(1, graph.Smoothing);
            for (int i = 0; i < points.Count; i++)
            {
                // With a smoothing of 3, point 0 uses point 0 alone, point 1 uses points 0 and 1,
                // and point 4 uses points 2 to 4, so the first points average over fewer samples.
                int first = Math.Max(0, i - smoothing + 1);
                double value = smoothing == 1 ? points[i].Value : points.Skip(first).Take(i - first + 1).Average(p => p.Value);
                line.Points.Add(new DataPoint(points[i].Time + offset, value));
            }
        }

        /// <summary>
        /// デジタルのラインを描く
        /// </summary>
        private void DrawLineToDigitalGraph(int graphNo, GraphTargetMeasureData item)
        {
            StairPlot plot = this.WaveGraphList[graphNo].DigitalPlotData;
            string lineTag = item.WaveGraphicData.GetDigitalDataLineTag(item.Code);
            OxyColor color = OxyColor.FromArgb(item.LineColor.A, item.LineColor.R, item.LineColor.G, item.LineColor.B);
            // An existing line with this tag is reused; otherwise a new one is added, with the
            // current series count as its last argument.
            LineSeries line = plot.GetLine(lineTag) ?? plot.AddLine(lineTag, item.ItemName, color, item.IsBold, plot.PlotModel.Series.Count);
            if (line == null)
            {
                return;
            }

            line.Points.Clear();
            if (!item.WaveGraphicData.DataList.ContainsKey(item.Code))
            {
                return;
            }

            double offset = 0;
            if (this.WaveGraphList[graphNo].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
            {
                // Uses the same earliest visible time as the analog lines; if nothing is visible,
                // the item's own time is the default, giving an offset of 0.
                ulong timeStep = this.GraphTargetMeasureDataList[graphNo].Where(x => x.IsVisible).Select(x => x.WaveGraphicData.AmpMeasurementTime).DefaultIfEmpty(item.WaveGraphicData.AmpMeasurementTime).Min();
                offset = (double)(item.WaveGraphicData.AmpMeasurementTime - timeStep);
            }

            foreach (WaveGraphicMeasurementGraphItem.MeasurementData point in item.WaveGraphicData.DataList[item.Code])
            {
                // Any nonzero value is plotted as 1 and zero as 0, so the digital trace has only
                // two levels.
                plot.AddDigitalPoint(line, point.Time + offset, point.Value != 0 ? 1 : 0);
            }
        }

        /// <summary>
        /// 時間軸と値軸の範囲をデータに合わせる(範囲固定中は変えない)
        /// </summary>
        /// <param name="index">タブの位置</param>
        private void UpdateAxisRange(int index)
        {
            if (index < 0 || index >= this.WaveGraphList.Count)
            {
                return;
            }

            WaveGraphicMeasurementGraphItem tab = this.WaveGraphList[index];
            // A tab with a fixed view range keeps its axes untouched.
            if (tab.IsFixViewRange)
            {
                return;
            }

            double xMax = this.GetXMax(tab);
            foreach (Axis axisX in new[] { tab.PlotData.GetAxisX(), tab.DigitalPlotData.GetAxisX() }.Where(x => x != null))
            {
                axisX.Minimum = this.GetXMin(tab);
                // When there is no time span, for example no points so that both minimum and
                // maximum are 0, the maximum becomes the minimum plus 1 so the axis stays valid;
                // Reset then applies the new bounds.
                axisX.Maximum = xMax > axisX.Minimum ? xMax : axisX.Minimum + 1;
                axisX.Reset();
            }

            // Only analog Y axes with a string tag are changed; ToList takes a copy of the axis
            // list before the loop.
            foreach (Axis axisY in tab.PlotData.PlotModel.Axes.Where(x => x.Position != AxisPosition.Bottom && x.Tag is string).ToList())
            {
                // Axes with no line that holds points keep their current range.
                if (!tab.PlotData.PlotModel.Series.OfType<LineSeries>().Any(x => x.YAxisKey == axisY.Key && x.Points.Count > 0))
                {
                    continue;
                }

                (double minRange, double maxRange) = tab.GetYAxisDefaultRange((string)axisY.Tag);
                axisY.Minimum = minRange;
                axisY.Maximum = maxRange;
                axisY.Reset();
            }
        }

        /// <summary>
        /// タブの全ラインの時間の最大
        /// </summary>
        private double GetXMax(WaveGraphicMeasurementGraphItem tab)
        {
            // Points from both plots count; with no points the result is 0.
            return tab.PlotData.PlotModel.Series.OfType<LineSeries>().Concat(tab.DigitalPlotData.PlotModel.Series.OfType<LineSeries>())
                .SelectMany(x => x.Points).Select(p => p.X).DefaultIfEmpty(0).Max();
        }

        /// <summary>
        /// タブの全ラインの時間の最小(0より大きくはしない)
        /// </summary>
        private double GetXMin(WaveGraphicMeasurementGraphItem tab)
        {
            // Clamped to at most 0 so the time axis always includes 0: points from 5 to 80 give 0,
            // and points from -20 upward give -20.
            return Math.Min(0, tab.PlotData.PlotModel.Series.OfType<LineSeries>().Concat(tab.DigitalPlotData.PlotModel.Series.OfType<LineSeries>())
                .SelectMany(x => x.Points).Select(p => p.X).DefaultIfEmpty(0).Min());
        }

        /// <summary>
        /// 表示範囲の変化を画面に知らせる
        /// </summary>
        private void UpdateGraphRanges()
        {
            this.OnPropertyChanged(() => this.WaveGraph);
            this.OnPropertyChanged(() => this.CursorMax);
        }

        /// <summary>
        /// タブのパン・ズームを戻す
        /// </summary>
        /// <param name="parameter">タブの位置</param>
        private void ExecuteResetGraphPanZoomCommand(string parameter)
        {
            // The parameter is the tab index as text; values that do not parse, or are out of
            // range, do nothing.
            if (!int.TryParse(parameter, out int index) || index < 0 || index >= this.WaveGraphList.Count)
            {
                return;
            }

            WaveGraphicMeasurementGraphItem tab = this.WaveGraphList[index];
            // ResetAllAxes drops the user's pan and zoom, and UpdateAxisRange then fits the axes
            // to the data again unless the range is fixed. InvalidatePlot(false) redraws without
            // re-reading the series data.
            tab.PlotData.PlotModel.ResetAllAxes();
            tab.DigitalPlotData.PlotModel.ResetAllAxes();
            this.UpdateAxisRange(index);
            tab.PlotData.PlotModel.InvalidatePlot(false);
            tab.DigitalPlotData.PlotModel.InvalidatePlot(false);
        }

        /// <summary>
        /// タブのカーソル位置が変わった
        /// </summary>
        private void UpdateCursol()
        {
            this.OnPropertyChanged(() => this.CursolValues);
        }

        /// <summary>
        /// 整定時間ダイアログからのカーソル表示切替え
        /// </summary>
        /// <param name="isVisible">表示するか</param>
        private void ExecuteVisibleCursol(bool isVisible)
        {
            // Goes through the property so both plots change and bindings are notified.
            this.IsCheckedLineCursol = isVisible;
        }

        /// <summary>
        /// 整定時間ダイアログが開いているか
        /// </summary>
        private bool IsOpenedStabilizationTimeDialog()
        {
            return this.stabilizationTimeDialogVm != null;
        }

        /// <summary>
        /// 整定時間ダイアログを開く(開いていれば対象データを更新する)
        /// </summary>
        private void ExecuteSettingStabilizationTimeCommand()
        {
            // Each data set appears once, even when several of its items are in the active tab.
            List<WaveGraphicData> datas = this.ActivaTabGraphTargetMeasureData.Select(x => x.WaveGraphicData).Distinct().ToList();
            // An open dialog only receives the new list, so a second dialog is never created.
            if (this.stabilizationTimeDialogVm != null)
            {
                this.stabilizationTimeDialogVm.UpdateDatas(datas);
                return;
            }

            this.stabilizationTimeDialogVm = new SettingStabilizationTimeDialogVm(datas) { IsModeless = true };
            this.stabilizationTimeDialogVm.VisibleCursol += this.ExecuteVisibleCursol;
            // When the dialog closes by itself, this handler unhooks and clears the field so the
            // next command opens a fresh dialog. The null check covers the case where
            // CloseSettingStabilizationTimeDialog has already cleared it.
            this.stabilizationTimeDialogVm.ClosedEvent += () =>
            {
                if (this.stabilizationTimeDialogVm != null)
                {
                    this.stabilizationTimeDialogVm.VisibleCursol -= this.ExecuteVisibleCursol;
                    this.stabilizationTimeDialogVm = null;
                }
            };
            // The dialog is shown only when the main window's view model is found.
            this.GetMainWindowVm()?.ShowDialogWindow(this.stabilizationTimeDialogVm);
        }
        #endregion
    }
}

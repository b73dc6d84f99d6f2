/*
 * Holds the view-model state of one graph tab, pairing an analog plot (PlotData) with a digital
 * stair plot (DigitalPlotData) and keeping the two in step. Handlers wired in the constructor copy
 * cursor positions and X-axis zoom from whichever plot the user moved to the other one, and align
 * their left margins so both X axes line up. Cursor moves rebuild CursolValues, one row for time
 * and one row per analog series, from the plot's per-series cursor statistics. Commands edit, fix
 * or reset the visible ranges. While the range is fixed, snapshots of axis ranges kept in
 * axisRangeInfos and keyed by axis Tag are handed back to callers.
 */
using SolveRex;
using SolveRex.ViewModel;
using Microsoft.Win32;
using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Utility;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Xml.Serialization;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// グラフアイテム１個分
    /// </summary>
    public class WaveGraphicMeasurementGraphItem : ViewModelBase
    {
        public delegate void UpdateCursorPositionHandler();

        public delegate void TabCloseHandler(WaveGraphicMeasurementGraphItem item);

        /// <summary>X軸の種類</summary>
        public enum XAxisTypeEnum : int
        {
            /// <summary>
            /// CycleTime and Time below share this value, so Enum.TryParse of any of the three
            /// names yields ElapsedTime.
            /// </summary>
            ElapsedTime = 0,
            TriggerTime = 1,
            // 経過時間(波形グラフVMでの名前)
            CycleTime = ElapsedTime,
            Time = ElapsedTime,
        }

        /// <summary>Y軸表示マージン率</summary>
        public const double YAxisMarginRate = 1.35f;

        /// <summary>列番号</summary>
        private int sequenceNo = default;

        /// <summary>カーブの滑らかさ</summary>
        private int smoothing = default;

        /// <summary>X軸タイプ</summary>
        private XAxisTypeEnum xAxisType = XAxisTypeEnum.ElapsedTime;

        /// <summary>ユーザー操作を行っているプロット</summary>
        private CommonP7Plot userOperatePlot;

        /// <summary>
        /// 軸情報(Tag名を識別子)
        /// </summary>
        private Dictionary<string, AxisRangeInfo> axisRangeInfos = new Dictionary<string, AxisRangeInfo>();

        /// <summary>
        /// アナログのプロットデータ
        /// </summary>
        public WaveGraphicPlot PlotData
        {
            get;
            set;
        } = new WaveGraphicPlot(8, true, true);

        /// <summary>デジタルのプロットデータ</summary>
        public StairPlot DigitalPlotData { get;  set; } = new StairPlot(4, 32);       

        /// <summary>
        /// Rows for the cursor readout, rebuilt from scratch on each analog cursor update. Row 0 is
        /// always the time row, followed by one row per analog series whose data could be resolved.
        /// </summary>
        public ObservableCollection<CursolValue> CursolValues { get; private set; } = new ObservableCollection<CursolValue>();

        /// <summary>
        /// XVAlueセッティング画面に表示するレンジ情報(IItem)
        /// </summary>
        public Dictionary<string, AxisRangeInfo> XValueBackUp
        {
            get;
            set;
        } = new Dictionary<string, AxisRangeInfo>();

        /// <summary>
        /// 横軸の表示設定リスト
        /// </summary>
        public ObservableCollection<GraphRangeItem> GraphRangeAxisXItemList { get; } = new ObservableCollection<GraphRangeItem>();

        /// <summary>
        /// 縦軸の表示設定リスト
        /// </summary>
        public ObservableCollection<GraphRangeItem> GraphRangeAxisYItemList { get; } = new ObservableCollection<GraphRangeItem>();

        /// <summary>
        /// コンストラクター
        /// </summary>
        /// <param name="sequenceNo">連番</param>
        /// <param name="amp">対応するアンプ</param>
        public WaveGraphicMeasurementGraphItem(int sequenceNo, ServoAmp amp)
        {
            // Edit and fix share one can-execute check, so both stay disabled until the analog
            // plot has a Y axis besides X. UpdatedYAxis re-raises CanExecuteChanged so the buttons
            // re-query it.
            EditViewRangeCommand = new DelegateCommand(ExecuteEditViewRangeCommand, CanEditViewRangeCommand);
            FixViewRangeCommand = new DelegateCommand(ExecuteFixViewRangeCommand, CanEditViewRangeCommand);
            ResetViewRangeCommand = new DelegateCommand(ExecuteResetViewRangeCommand);
            ResetVerticalPositionCommand = new DelegateCommand(ExecuteResetVerticalPositionCommand);
            SaveExcelCommand = new DelegateCommand(ExecuteSaveExcelCommand);
            TabCloseCommand = new DelegateCommand(TabCloseCommandExecute);
            ChangeXAxisTypeCommand = new DelegateCommand(ChangeXAxisTypeCommandExecute);

            SequenceNo = sequenceNo;
            // A null amp marks a free graph tab. That choice fixes the title prefix and whether
            // the close button is shown.
            IsAmpTab = amp != null;

            // Both plots are initialised before the event handlers below are attached to them.
            PlotData.Init();
            DigitalPlotData.Init();
            Amp = amp;

            // Removing each handler before adding it keeps it subscribed only once. The plots are
            // new objects here, so the removal has no effect.
            PlotData.UpdateCursorPositionEvent -= AnalogGraphUpdateCursorPosition;
            PlotData.UpdateCursorPositionEvent += AnalogGraphUpdateCursorPosition;
            DigitalPlotData.UpdateCursorPositionEvent -= DegitalGraphUpdateCursorPosition;
            DigitalPlotData.UpdateCursorPositionEvent += DegitalGraphUpdateCursorPosition;

            // Both plots report X-axis changes to the same handler, which copies the changed
            // plot's range onto the other plot.
            PlotData.UpdateAxisXChangeEventHandler -= GraphAxisXChange;
            PlotData.UpdateAxisXChangeEventHandler += GraphAxisXChange;
            DigitalPlotData.UpdateAxisXChangeEventHandler -= GraphAxisXChange;
            DigitalPlotData.UpdateAxisXChangeEventHandler += GraphAxisXChange;

            PlotData.UpdateAxisYChangeEventHandler -= AnalogAxisYChange;
            PlotData.UpdateAxisYChangeEventHandler += AnalogAxisYChange;
        }

        /// <summary>カーソル位置を更新した時に発生するイベント</summary>
        public UpdateCursorPositionHandler UpdateCursorPositionEvent { get; set; }

        /// <summary>
        /// タブが閉じる時に発生するイベント
        /// </summary>
        public TabCloseHandler TabCloseEvent { get; set; }

        /// <summary>表示レンジ編集コマンド</summary>
        public DelegateCommand EditViewRangeCommand { get; set; }

        /// <summary>表示レンジをロックされているか否か</summary>
        public bool IsFixViewRange { get; set; }

        /// <summary>表示レンジ固定コマンド</summary>
        public DelegateCommand FixViewRangeCommand { get; set; }

        /// <summary>表示範囲リセット</summary>
        public DelegateCommand ResetViewRangeCommand { get; set; }

        /// <summary>縦位置リセット</summary>
        public DelegateCommand ResetVerticalPositionCommand { get; set; }

        /// <summary>Excelコマンド</summary>
        public DelegateCommand SaveExcelCommand { get; set; }

        /// <summary>タブを閉じるコマンド</summary>
        public DelegateCommand TabCloseCommand { get; }

        /// <summary>X軸の種類を変更する</summary>
        public DelegateCommand ChangeXAxisTypeCommand { get; } 
        

        /// <summary>連番</summary>
        public int SequenceNo
        {
            // The setter also raises GraphTabTitle, because the title embeds the number.
            get => sequenceNo;
            set
            {
                sequenceNo = value;
                OnPropertyChanged(() => SequenceNo);
                OnPropertyChanged(() => GraphTabTitle);
            }
        }

        /// <summary>アンプのタブかどうか</summary>
        public bool IsAmpTab { get; }

        /// <summary>タブの閉じるボタンの見え方</summary>
        public Visibility CloseButtonVisibility => IsAmpTab ? Visibility.Collapsed : Visibility.Visible;

        /// <summary>グラフタブのタイトル</summary>
        /// <remarks>アンプか否かでタイトルが変わる</remarks>
        public string GraphTabTitle => IsAmpTab ? $"{Properties.Resources.Axis}{SequenceNo}" : $"{Properties.Resources.Graph}{SequenceNo}";


        /// <summary>アナログの表示状況（表示している場合はVisible）</summary>
        public Visibility AnalogVisibility => PlotData.PlotModel.Series.Count > 0 ? Visibility.Visible : Visibility.Collapsed;

        /// <summary>デジタルの表示状況（表示している場合はVisible）</summary>
        public Visibility DigitalVisibility => DigitalPlotData.PlotModel.Series.Count > 0 ? Visibility.Visible : Visibility.Collapsed;

        /// <summary>グラフが対応しているアンプ</summary>
        public ServoAmp Amp { get; private set; }

        /// <summary>グラフ1列の高さ</summary>
        public int GraphHeight => DigitalPlotData.PlotModel.Series.Count <= 4 ? 180 : 180 + (DigitalPlotData.PlotModel.Series.Count - 4) * 40;

        /// <summary>プロットの滑らかさ</summary>
        public int Smoothing
        {
            get => smoothing;
            set
            {
                smoothing = value;
                OnPropertyChanged(() => Smoothing);
            }
        }

        /// <summary>X軸の種類</summary>
        public XAxisTypeEnum XAxisType
        {
            get => xAxisType;
            set
            {
                xAxisType = value;
                OnPropertyChanged(() => XAxisType);
            }
        }

        /// <summary>X軸の種類を変更した時に発生するイベント</summary>
        public Func<XAxisTypeEnum, bool> XAxisTypeChanged { get; set; }

        /// <summary> 
        /// Y軸表示レンジを計算する
        /// </summary>
        /// <returns>最大、最小値</returns>
        public static (double MaxyRange, double MinRange) CalcAdjustmentRange(double maximum, double minimum)
        {
            // Both ends are widened by the margin rate, their absolute values are summed, and the
            // sum is floored at 10 and rounded to a multiple of 10. The result is split evenly
            // around zero. Example: max 20, min -5 gives 27 and -6.75, a size of 33.75, rounded to
            // 30, so (15, -15). Math.Round uses banker's rounding, so a size of 25 rounds to 20,
            // not 30. The tuple is ordered (max, min), the reverse of GetYAxisDefaultRange.
            var maxTemp = maximum * YAxisMarginRate;
            var minTemp = minimum * YAxisMarginRate;
            var rangeSize = Math.Abs(maxTemp) + Math.Abs(minTemp);
            rangeSize = (rangeSize < 10) ? 10 : rangeSize;
            var adjustRangeSize = Math.Round(rangeSize / 10) * 10;
            var maxRange = adjustRangeSize / 2;
            var minRange = -(adjustRangeSize / 2);

            return (maxRange, minRange);
        }

        /// <summary>
        /// Plain holder pairing a time with a value.
        /// </summary>
        public class MeasurementData
        {
            public double Time { get; set; }
            public double Value { get; set; }
        }

        /// <summary>
        /// レイアウトの更新
        /// </summary>
        public void UpdateGraphLayout()
        {
            // Call this after series are added to or removed from either plot, since these three
            // properties are computed from the series counts.
            OnPropertyChanged(() => GraphHeight);
            OnPropertyChanged(() => AnalogVisibility);
            OnPropertyChanged(() => DigitalVisibility);
        }

        /// <summary>
        /// Y軸の情報が更新された
        /// </summary>
        public void UpdatedYAxis()
        {
            EditViewRangeCommand.RaiseCanExecuteChanged();
            FixViewRangeCommand.RaiseCanExecuteChanged();

            // A Y-axis change can change the width of the Y-axis area, so the shared left margin
            // is recomputed as well.
            UpdateAxisYWidth();
        }

        /// <summary>
        /// X軸の最大値を取得
        /// </summary>
        /// <returns></returns>
        public double GetXAxisMax()
        {
            double xMax = 0;
            // Every series in both plots is cast to LineSeries and must hold at least one point,
            // because Enumerable.Max throws on an empty sequence. The result never drops below 0,
            // since xMax starts there.
            foreach (var item in PlotData.PlotModel.Series.Select(x => (LineSeries)x))
            {
                double maxX = item.Points.Max(x => x.X);
                if(maxX > xMax)
                {
                    xMax = maxX;
                }
            }
            foreach (var item in DigitalPlotData.PlotModel.Series.Select(x => (LineSeries)x))
            {
                double maxX = item.Points.Max(x => x.X);
                if (maxX > xMax)
                {
                    xMax = maxX;
                }
            }

            return xMax;
        }
      
        

        /// <summary>
        /// y軸のデフォルトの範囲を取得
        /// </summary>
        /// <returns></returns>
        /// <remarks>
        /// 各軸の全ての波形データから最大値、最小値を抽出して範囲を決定する
        /// </remarks>
        public (double MinRange, double MaxRange) GetYAxisDefaultRange(string yAxisTag)
        {
            // Only analog series bound to the axis with this Tag are scanned. Digital series play
            // no part.
            var yAxis = PlotData.GetAxisY(yAxisTag);
            var lineSeriesList = PlotData.PlotModel.Series
                .Where(x => (x is LineSeries) && ((XYAxisSeries)((LineSeries)x)).YAxisKey == yAxis.Key)
                .ToList();
            var maxYValue = double.MinValue;
            var minYValue = double.MaxValue;

            foreach (var serise in lineSeriesList)
            {
                for (int i = 0; i < ((LineSeries)serise).Points.Count; i++)
                {
                    var recordYValue = ((LineSeries)serise).Points[i].Y;
                    maxYValue = Math.Max(maxYValue, recordYValue);
                    minYValue = Math.Min(minYValue, recordYValue);
                }
            }

            // This is still true when no point was found, because max starts at double.MinValue
            // and min at double.MaxValue. Both then collapse to 0 and reach the ±100 fallback
            // below.
            if (maxYValue < minYValue)
            {
                maxYValue = 0;
                minYValue = 0;
            }

            // 最大値と最小値の絶対値を比較して広い方に合わせる
            if (Math.Abs(maxYValue) == Math.Abs(minYValue))
            {
                maxYValue = Math.Abs(maxYValue);
                minYValue = -maxYValue;
            }
            else if (Math.Abs(maxYValue) > Math.Abs(minYValue))
            {
                minYValue = -maxYValue;
            }
            else
            {
                maxYValue = -minYValue;
            }

            // 全て0の場合に適切に処理が動いてくれなかったので対応しました
            if (maxYValue == minYValue)
            {
                maxYValue += 100;
                minYValue -= 100;
            }

            return (minYValue, maxYValue);
        }


        /// <summary>
        /// X軸のレンジ情報を取得
        /// </summary>
        /// <returns></returns>
        public AxisRangeInfo GetXAxisRangeInfo()
        {
            // 固定でなければメモリを残さない
            if (!IsFixViewRange)
            {
                // While unfixed, callers get null even if a snapshot from an earlier fix is still
                // stored.
                return null;
            }

            // Found only if some axis carried the Tag "XAxis" when the range was fixed.
            if (axisRangeInfos.ContainsKey("XAxis"))
            {
                return axisRangeInfos["XAxis"];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Y軸のレンジ情報を取得
        /// </summary>
        /// <returns></returns>
        public AxisRangeInfo GetYAxisRangeInfo(string yAxisTag)
        {
            // 固定でなければメモリを残さない
            if (!IsFixViewRange)
            {
                return null;
            }

            if (axisRangeInfos.ContainsKey(yAxisTag))
            {
                return axisRangeInfos[yAxisTag];
            }
            else
            {
                return null;
            }
        }

       

        /// <summary>
        /// カーソル表示アイテムの描画色更新
        /// </summary>
        /// <param name="dataName"></param>
        /// <param name="itemName"></param>
        /// <param name="color"></param>
        public void UpdateCursorItemColor(string dataName, string itemName, Brush color)
        {
            // Only the first row matching both names is recoloured. Nothing happens when no row
            // matches.
            var curosolItem = (from x in CursolValues where x.DataName == dataName && x.ItemName == itemName select x).FirstOrDefault();
            if (curosolItem != null)
            {
                curosolItem.Color = color;
            }
        }

       
        public virtual WaveGraphicData GetData(string lineTag)
        {
            // Linear search returning the first manager entry whose LineTag matches, or null. It
            // is virtual, so a derived class can resolve line tags from another source.
            foreach (var wgData in WelvarexManager.Instance.WaveGraphicDatas)
            {
                if (wgData.LineTag == lineTag)
                {
                    return wgData;
                }
            }
            return null;
        }

        public virtual string GetCursolDataName(WaveGraphicData data)
        {
            // Text shown in the data-name column of a cursor row. It is virtual, and data must not
            // be null here.
            return data.DisplayName;
        }

        /// <summary>
        /// 表示状態を情報に設定する
        /// </summary>
        public void SetAxisRangeInfo(Axis yaxis,bool isAutoRange,double max, double min)
        {
            AxisRangeInfo axisRangeInfo;
            // The key is the axis Tag as a string, the same key used by the fix snapshot, so an
            // existing entry is updated in place rather than added twice. A null Tag throws.
            if (axisRangeInfos.ContainsKey(yaxis.Tag.ToString()))
            {
                axisRangeInfo = axisRangeInfos[yaxis.Tag.ToString()];
                axisRangeInfo.IsAutoRange = isAutoRange;
                axisRangeInfo.Minimum = min;
                axisRangeInfo.Maximum = max;
            }
            else
            {
                axisRangeInfo = new AxisRangeInfo(isAutoRange, min, max);
                axisRangeInfos.Add(yaxis.Tag.ToString(), axisRangeInfo);
            }                                 
        }      

        /// <summary>
        /// 横軸、縦軸表示範囲設定画面からの設定項目からグラフの設定を更新する
        /// </summary>
        /// <param name="axisXItem"></param>
        /// <param name="axisYItems"></param>
        public void UpdateRange(GraphRangeItem axisXItem, List<GraphRangeItem> axisYItems)
        {
            // 横軸の設定を適用する
            if (axisXItem != null)
            {
                // グラフをどの幅に収めるかの計算
                double div = (axisXItem.Maximum - axisXItem.Minimum) / 4;

                // The same range and steps are written to the analog and digital X axes so the two
                // plots stay aligned.
                var xAxisAnalog = PlotData.GetAxisX();
                xAxisAnalog.Minimum = axisXItem.Minimum;
                xAxisAnalog.Maximum = axisXItem.Maximum;
                xAxisAnalog.MajorStep = xAxisAnalog.MinorStep = div;

                var xAxisDegital = DigitalPlotData.GetAxisX();
                xAxisDegital.Minimum = axisXItem.Minimum;
                xAxisDegital.Maximum = axisXItem.Maximum;
                xAxisDegital.MajorStep = xAxisDegital.MinorStep = div;

                // Cursors are repositioned only when the analog line cursor is switched on. A
                // cursor that leaves the new range jumps to a quarter (cursor 1) or three quarters
                // (cursor 2) of the width. Example: a range of 0 to 200 puts them at 50 and 150.
                // Each cursor is checked independently.
                if (PlotData.IsCheckedLineCursol)
                {
                    // カーソル位置調整に使う幅サイズなので、差分を入れる
                    double width = axisXItem.Maximum - axisXItem.Minimum;
                    bool isOutOfRange = (PlotData.Cursol1X < axisXItem.Minimum || PlotData.Cursol1X > axisXItem.Maximum);
                    if (isOutOfRange)
                    {
                        // 軸の幅を広げて、カーソルが見えなくてはいけないので、
                        // カーソルを定位置に移す
                        PlotData.Cursol1X = (width * 0.25) + axisXItem.Minimum;
                        // Digital cursors are copied from analog so both plots show the same
                        // position.
                        DigitalPlotData.Cursol1X = PlotData.Cursol1X;
                    }

                    isOutOfRange = (PlotData.Cursol2X < axisXItem.Minimum || PlotData.Cursol2X > axisXItem.Maximum);
                    if (isOutOfRange)
                    {
                        // 軸の幅を広げて、カーソルが見えなくてはいけないので、
                        // カーソルを定位置に移す
                        PlotData.Cursol2X = (width * 0.75) + axisXItem.Minimum;
                        DigitalPlotData.Cursol2X = PlotData.Cursol2X;
                    }
                }
            }

            // 縦軸の設定を適用する
            foreach (var yAxis in PlotData.PlotModel.Axes.Skip(1))
            {
                var item = axisYItems.FirstOrDefault(x => x.AxisTag == (string)yAxis.Tag);
                if (item != null)
                {
                    yAxis.Minimum = item.Minimum;
                    yAxis.Maximum = item.Maximum;
                }
            }

            // グラフもリセットする
            PlotData.PlotModel.ResetAllAxes();
            PlotData.PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// 範囲固定を切る
        /// </summary>
        public void UnlockFixViewRange()
        {
            // Stored snapshots in axisRangeInfos are kept. They stop being returned only because
            // IsFixViewRange is now false.
            IsFixViewRange = false;
            OnPropertyChanged("IsFixViewRange");
        }

        /// <summary>
        /// カーソルの更新イベント
        /// </summary>
        private void AnalogGraphUpdateCursorPosition()
        {
            try
            {
                // The whole list is rebuilt, so rows for removed series disappear. The first row
                // shows the two cursor X positions and their difference to two decimals, with
                // "---" in the columns that have no meaning for time.
                CursolValues.Clear();
                //アナログ波形
                SolidColorBrush brush1 = Brushes.Black;
                CursolValue cursolTime = new CursolValue(brush1, string.Empty,
                    Properties.Resources.Time_ms,
                    PlotData.Cursol1X.ToString("F2"),
                    PlotData.Cursol2X.ToString("F2"),
                    "---",
                    PlotData.Cursol12Diff.ToString("F2"),
                    "---", "---", "---");
                CursolValues.Add(cursolTime);
                foreach (var series in PlotData.PlotModel.Series)
                {
                    string cursolKey = PlotData.GetCursolKey((LineSeries)series);
                    string lineTag = PlotData.GetLineTagFromCursolKey(cursolKey);
                    // The cursor key carries both the line tag and the Y-axis tag. The Y-axis id
                    // is parsed below with int.Parse, so a non-numeric id throws and lands in the
                    // catch.
                    string id = WaveGraphItem.GetYAxisId(PlotData.GetYAxisTagFromCursolKey(cursolKey));

                    var data = GetData(lineTag);
                    // A series is left out of the readout when its data is not found in the
                    // manager or its tag or id is empty.
                    if (data != null && !string.IsNullOrEmpty(lineTag) && !string.IsNullOrEmpty(id))
                    {
                        string dataName = GetCursolDataName(data);
                        string itemName = WelvarexManager.Instance.GetWaveGraphicMeasurementItemName(data.AmpProductId, int.Parse(id), data.Parameters, data.WaveGraphicParameter.MotorType);
                        // Cursor values missing for this key show "----". The statistics lines
                        // below index their dictionaries directly, so a missing key throws
                        // KeyNotFoundException. The catch then logs it and the list stays partly
                        // filled.
                        string value1 = PlotData.LineCursol1Values.ContainsKey(cursolKey) ? PlotData.LineCursol1Values[cursolKey] : "----";
                        string value2 = PlotData.LineCursol2Values.ContainsKey(cursolKey) ? PlotData.LineCursol2Values[cursolKey] : "----";
                        string average = PlotData.CursolAverages[cursolKey];
                        string diff = PlotData.CursolDiffs[cursolKey];
                        string max = PlotData.CursolMaxs[cursolKey];
                        string min = PlotData.CursolMins[cursolKey];
                        string stdDev = PlotData.CursolStdDevs[cursolKey];
                        // Falls back to black when the plot has no colour for the line.
                        var color = PlotData.GetLineColorFromCursolKey(cursolKey) ?? brush1;

                        var curosolItem = new CursolValue(color, dataName, itemName, value1, value2, average, diff, max, min, stdDev);
                        // A zero TimeStamp leaves the measure and trigger time columns unset.
                        // Otherwise both are converted from the amp's time stamp format and shown
                        // in US format.
                        if (data.TimeStamp != 0)
                        {
                            curosolItem.MeasureTime = DateTimeHelper.GetDateTimeFormat(DateTimeHelper.ConvertTimeStampA7FormatToDateTime(data.AmpMeasurementTime), TimeUnitFormats.US);
                            curosolItem.TriggerTime = DateTimeHelper.GetDateTimeFormat(DateTimeHelper.ConvertTimeStampA7FormatToDateTime(data.TimeStamp), TimeUnitFormats.US);
                        }

                        CursolValues.Add(curosolItem);
                    }

                }

                //デジタル波形
                DigitalPlotData.Cursol1X = PlotData.Cursol1X;
                DigitalPlotData.Cursol2X = PlotData.Cursol2X;

                UpdateCursorPositionEvent?.Invoke();
            }
            catch(Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, ex.Message);
            }
        }

        private void DegitalGraphUpdateCursorPosition()
        {
            // Mirror of the analog handler for the opposite direction. It copies positions only
            // and does not rebuild CursolValues itself.
            PlotData.Cursol1X = DigitalPlotData.Cursol1X;
            PlotData.Cursol2X = DigitalPlotData.Cursol2X;
            UpdateCursorPositionEvent?.Invoke();
        }

        /// <summary>
        /// 表示範囲リセットの処理
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteResetViewRangeCommand(object obj)
        {
            // Zoom and pan are reset on both plots. Then each analog Y axis of type
            // MultiLinearAxis, other than the X axis, fires its own reset event.
            PlotData.ZoomAndPanReset();
            DigitalPlotData.ZoomAndPanReset();
            PlotData.PlotModel.Axes
                .Where(axisY => axisY != PlotData.GetAxisX() && axisY is MultiLinearAxis)
                .ToList()
                .ForEach(multiLinearAxis => ((MultiLinearAxis)multiLinearAxis).ZoomPanResetEventFire());
        }

        /// <summary>
        /// 縦位置リセット
        /// </summary>
        private void ExecuteResetVerticalPositionCommand()
        {
            // Unlike the full reset, only pan is reset and only on the analog Y axes, so the zoom
            // level and X range stay as they are.
            PlotData.PlotModel.Axes
                .Where(x => x != PlotData.GetAxisX())
                .OfType<MultiLinearAxis>()
                .ToList()
                .ForEach(multiLinearAxis =>
                {
                    multiLinearAxis.PanReset();
                });

            PlotData.PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// Excel書出し
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteSaveExcelCommand(object obj)
        {
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Message, Properties.Resources.MsgUnimplemented, Application.Current.MainWindow);
        }

        /// <summary>
        /// 表示範囲編集の処理
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteEditViewRangeCommand(object obj)
        {
            // The command parameter must be a page view model. Any other parameter, including
            // null, makes the command do nothing.
            if (!(obj is PageVmBase))
            {
                return;
            }

            var vm = new GraphRangeSettingVm(this);

            // ここは IItem ではなく、View へ依存していたら VM の意味がなくなるので、
            // カプセル化で解消する。
            var mainWindowVm = Application.Current.MainWindow.DataContext as MainWindowVm;
            if (mainWindowVm != null)
            {
                mainWindowVm.ShowDialogWindow(vm);
            }
            if (!vm.DialogResult)
            {
                return;
            }

            // The dialog's items are copied rather than shared. X items are rebound to this plot's
            // X axis, and each Y item to the analog Y axis with the same tag.
            GraphRangeAxisXItemList.Clear();
            GraphRangeAxisYItemList.Clear();

            foreach (var item in vm.GraphRangeAxisXItemList)
            {
                // 横軸
                GraphRangeAxisXItemList.Add(new GraphRangeItem((LinearAxis)PlotData.GetAxisX(), item.MinimumForInputMinimum, item.MaximumForInputMaximum, item.Minimum, item.Maximum));
            }
          
            foreach (var item in vm.GraphRangeAxisYItemList)
            {
                // 縦軸
                GraphRangeAxisYItemList.Add(new GraphRangeItem(PlotData.GetAxisY(item.AxisTag), item.MinimumForInputMinimum, item.MaximumForInputMaximum, item.Minimum, item.Maximum));
            }

            OnPropertyChanged(() => GraphRangeAxisXItemList);
            OnPropertyChanged(() => GraphRangeAxisYItemList);
            // Uses the first X item, so the dialog must return at least one.
            UpdateRange(vm.GraphRangeAxisXItemList[0], vm.GraphRangeAxisYItemList.ToList());

        }

        /// <summary>
        /// 表示範囲固定の処理
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteFixViewRangeCommand(object obj)
        {
            if (!(obj is PageVmBase))
            {
                return;
            }

            // Each call toggles the lock. Turning it off returns at once, leaving the earlier
            // snapshots stored.
            var beforeValue = IsFixViewRange;
            IsFixViewRange = !IsFixViewRange;
            OnPropertyChanged("IsFixViewRange");
            if (beforeValue)
            {
                return;
            }

            // Turning it on snapshots the currently visible range (ActualMinimum/ActualMaximum) of
            // every analog axis, including X, as a non-auto range. Indexer assignment overwrites
            // any entry left from an earlier fix. Each axis Tag must be a string, or the cast
            // throws.
            for (int i = 0; i < PlotData.PlotModel.Axes.Count; i++)
            {
                var axis = PlotData.PlotModel.Axes[i];
                var info = new AxisRangeInfo(false, axis.ActualMinimum, axis.ActualMaximum);

                axisRangeInfos[(string)axis.Tag] = info;
            }
        }

        /// <summary>
        /// 表示範囲編集を実行できるかを判定する
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        private bool CanEditViewRangeCommand(object obj)
        {
            // More than one axis means at least one Y axis exists besides the X axis.
            return (PlotData.PlotModel.Axes.Count > 1);
        }

        /// <summary>
        /// タブを閉じるコマンドの実行
        /// </summary>
        /// <param name="obj"></param>
        private void TabCloseCommandExecute(object obj)
        {
            TabCloseEvent?.Invoke(this);
        }

        private void ChangeXAxisTypeCommandExecute(object obj)
        {
            XAxisTypeEnum xaxisType;
            // The parameter's text is parsed as an enum name or number, and a null parameter
            // throws on ToString. The type itself is not changed here: the callback is asked to
            // change it. PropertyChanged is raised even when nothing changed, so bindings re-read
            // the current value.
            if (Enum.TryParse(obj.ToString(), out xaxisType))
            {
                if (xAxisType != xaxisType)
                {
                    XAxisTypeChanged?.Invoke(xaxisType);
                }

                OnPropertyChanged(() => XAxisType);
            }
        }

        /// <summary>
        /// アナログ波形とデジタル波形のX軸を合わせる。
        /// アナログ波形とデジタル波形はそれぞれ個別で設定を戻すイベントが発生し、アナログ波形だけを戻した場合に同期が外れるため、同期させる。
        /// </summary>
        /// <param name="commonP7Plot"></param>
        private void GraphAxisXChange(CommonP7Plot commonP7Plot)
        {
            // Re-entrancy guard. If zooming the other plot raises its own X-axis change event, the
            // nested call finds the field set and returns, instead of bouncing back to the plot
            // that started the change.
            if(userOperatePlot != null)
            {
                return;
            }
            userOperatePlot = commonP7Plot;

            // The plot that raised the event is the source. Its visible X range is applied to the
            // other plot, which is then redrawn without refreshing its data.
            if (commonP7Plot is WaveGraphicPlot)
            {
                Axis axis = PlotData.GetAxisX();
                DigitalPlotData.GetAxisX().Zoom(axis.ActualMinimum, axis.ActualMaximum);
                DigitalPlotData.PlotModel.InvalidatePlot(false);
            }
            else
            {

                Axis axis = DigitalPlotData.GetAxisX();
                PlotData.GetAxisX().Zoom(axis.ActualMinimum, axis.ActualMaximum);
                PlotData.PlotModel.InvalidatePlot(false);
            }

            // Cleared so the next user action on either plot is synchronised again.
            userOperatePlot = null;
        }

        /// <summary>
        /// Y軸の領域幅を調整する。
        /// デジタル波形のデータがある場合は、アナログとデジタルを比較するが、それ以外はマージンを解除する。
        /// </summary>
        private void AnalogAxisYChange()
        {
            UpdateAxisYWidth();
        }

        /// <summary>
        /// Y軸の領域幅を調整する。
        /// デジタル波形のデータがある場合は、アナログとデジタルを比較するが、それ以外はマージンを解除する。
        /// </summary>
        private void UpdateAxisYWidth()
        {
            if (DigitalPlotData.PlotModel.Series.Any())
            {
                // With digital series present, both plots get the wider of their two Y-axis areas
                // as their left margin so their X axes start at the same pixel. The 0.1 tolerance
                // avoids a redraw for sub-pixel differences. NaN means automatic margins, which
                // always forces the first assignment.
                double yAreaWidth = Math.Max(PlotData.GetAxisYAreaWidth(), DigitalPlotData.GetAxisYAreaWidth());
                if (double.IsNaN(PlotData.PlotModel.PlotMargins.Left) || Math.Abs(PlotData.PlotModel.PlotMargins.Left - yAreaWidth) > 0.1)
                {
                    PlotData.PlotModel.PlotMargins = new OxyThickness(yAreaWidth, 0, 0, 45);
                    PlotData.PlotModel.InvalidatePlot(true);

                    DigitalPlotData.PlotModel.PlotMargins = new OxyThickness(yAreaWidth, 0, 0, 45);
                    DigitalPlotData.PlotModel.InvalidatePlot(true);
                }
            }
            else
            {
                if (!double.IsNaN(PlotData.PlotModel.PlotMargins.Left))
                {
                    // With no digital series, the analog plot returns to automatic margins. The
                    // digital plot's margin is left unchanged.
                    PlotData.PlotModel.PlotMargins = new OxyThickness(double.NaN);
                    PlotData.PlotModel.InvalidatePlot(true);
                }
            }
        }

        /// <summary>
        /// 軸情報
        /// </summary>
        public class AxisRangeInfo
        {
            /// <summary>
            /// コンストラクター
            /// </summary>
            /// <param name="isAutoRange"></param>
            /// <param name="min"></param>
            /// <param name="max"></param>
            public AxisRangeInfo(bool isAutoRange, double min, double max)
            {
                // Holds a range either as an auto-range flag or as a fixed minimum and maximum.
                // The instance is mutable, so SetAxisRangeInfo updates it in place.
                IsAutoRange = isAutoRange;
                Minimum = min;
                Maximum = max;
            }
       
            /// <summary>Auto設定されているか否か</summary>
            public bool IsAutoRange { get; set; }

            /// <summary>Min値</summary>
            public double Minimum { get; set; }

            /// <summary>Max値</summary>
            public double Maximum { get; set; }
        }
    }
}

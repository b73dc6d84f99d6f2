/*
 * Holds the drive recorder page's graph tabs and redraws them from the saved history entries. The
 * constructor creates MaximumWaveGraphDataLength tabs, which is one. Each tab gets a target list
 * and a graph item at the same index, so one index addresses both GraphTargetMeasureDataList and
 * WaveGraphList. Shown rebuilds tab 0 from every enabled history entry that has wave data.
 * DrawLineToGraphFromSelectedSubject is the common redraw path. WaveGraphCoreVm draws the analog
 * lines, and this class draws the digital lines. In trigger-time mode, every line is shifted
 * relative to the earliest measurement time among the visible targets.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Device;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.ViewModel.WaveGraphic;

namespace SampleProject.ViewModel.DriveRecorder
{
    /// <summary>
    /// ドライブレコーダ画面のVM(グラフのタブ、表示対象、描画)
    /// </summary>
    public partial class DriveRecorderPageVm
    {
        /// <summary>グラフのタブの数</summary>
        private const int MaximumWaveGraphDataLength = 1;

        private TabType selectedTabType;
        /// <summary>
        /// -1 means that no history entry is selected.
        /// </summary>
        private int historyIndex = -1;

        public DriveRecorderPageVm()
        {
            for (int i = 0; i < MaximumWaveGraphDataLength; i++)
            {
                GraphTargetMeasureDataList[i] = new ObservableCollection<DriveRecorderGraphTargetMeasureData>();
                // The item receives the one-based number i + 1, while both arrays use the
                // zero-based i.
                var tab = new DriveRecorderGraphItem(i + 1, null);
                tab.XAxisTypeChanged = XAxisTypeChanged;
                // Of this tab's property changes, only Smoothing triggers UpdateSmoothing.
                tab.PropertyChanged += (sender, e) =>
                {
                    if (e.PropertyName == nameof(WaveGraphicMeasurementGraphItem.Smoothing))
                    {
                        UpdateSmoothing();
                    }
                };
                WaveGraphList.Add(tab);
            }

            // The active target list starts as tab 0's list.
            ActivaTabGraphTargetMeasureData = GraphTargetMeasureDataList[0];
        }

        /// <summary>画面のタブ</summary>
        public enum TabType
        {
            /// <summary>グラフ</summary>
            Graph,

            /// <summary>保存履歴</summary>
            History,
        }

        /// <summary>選択中の画面のタブ</summary>
        public TabType SelectedTabType
        {
            get => selectedTabType;
            set => SetProperty(ref selectedTabType, value);
        }

        /// <summary>選択中の履歴の位置(-1は未選択)</summary>
        public int HistoryIndex
        {
            get => historyIndex;
            set => SetProperty(ref historyIndex, value);
        }

        /// <summary>グラフのタブ</summary>
        public ObservableCollection<WaveGraphicMeasurementGraphItem> WaveGraphList { get; } = new ObservableCollection<WaveGraphicMeasurementGraphItem>();

        /// <summary>タブごとの表示対象(WaveGraphListと同じ並び)</summary>
        public ObservableCollection<DriveRecorderGraphTargetMeasureData>[] GraphTargetMeasureDataList { get; } = new ObservableCollection<DriveRecorderGraphTargetMeasureData>[MaximumWaveGraphDataLength];

        /// <summary>
        /// 表示: 有効な履歴を表示対象にして描き直す
        /// </summary>
        public override void Shown()
        {
            // Clearing first makes each Shown rebuild the targets from scratch, so repeated visits
            // do not duplicate entries.
            GraphTargetMeasureDataList[0].Clear();
            // The counts and Y axes are passed by ref to AddGraphTargetMeasureData, so each added
            // entry can update them for the next one.
            GetGraphTargetInfo(0, out int analogCount, out int digitalCount, out List<Tuple<int, string>> yAxes);
            // Disabled entries and entries without wave data are skipped.
            foreach (DriveRecorderHistoryInfo info in PanatermManager.Instance.DriveRecorderHistoryInfos.Where(x => x.IsEnable && x.DriveRecorderWaveGraphicData != null))
            {
                AddGraphTargetMeasureData(0, info.DriveRecorderWaveGraphicData, ref analogCount, ref digitalCount, ref yAxes);
            }

            // Colors are assigned before drawing so that the lines pick them up, and the Y axes
            // are updated after the lines exist.
            UpdateAutoColorAllocation(0);
            DrawLineToGraphFromSelectedSubject(0);
            WaveGraphList[0].UpdatedYAxis();
        }

        /// <summary>
        /// デバイスの接続状態が変わった
        /// </summary>
        /// <param name="devs">対象デバイス</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // This only raises a change notice for WaveGraphList and does not redraw.
            OnPropertyChanged(() => WaveGraphList);
        }

        /// <summary>
        /// 表示対象の表示/非表示が変わった: そのタブを描き直す
        /// </summary>
        private void ReceiveLineVisibleEvent(object sender, ParameterArgs args)
        {
            // Events from senders of any other type are ignored.
            if (sender is not DriveRecorderGraphTargetMeasureData data)
            {
                return;
            }

            // Only the first tab that contains the target is redrawn, and then the method returns.
            for (int i = 0; i < GraphTargetMeasureDataList.Length; i++)
            {
                if (GraphTargetMeasureDataList[i].Contains(data))
                {
                    DrawLineToGraphFromSelectedSubject(i);
                    WaveGraphList[i].UpdatedYAxis();
                    return;
                }
            }
        }

        /// <summary>
        /// タブの表示対象のうち表示するものを描き直す(線のなくなったY軸は消す)
        /// </summary>
        /// <param name="index">タブの位置</param>
        private void DrawLineToGraphFromSelectedSubject(int index)
        {
            // An index outside the tab range does nothing.
            if (index < 0 || index >= WaveGraphList.Count)
            {
                return;
            }

            WaveGraphicMeasurementGraphItem tab = WaveGraphList[index];
            // All trigger lines are removed first and are added back below only in trigger-time
            // mode, so switching modes leaves no stale lines.
            tab.PlotData.RemoveAllTriggerLine();
            tab.DigitalPlotData.RemoveAllTriggerLine();

            List<DriveRecorderGraphTargetMeasureData> visibleItems = GraphTargetMeasureDataList[index].Where(x => x.IsVisible).ToList();
            // firstMaxTime stays 0, which means no shift, unless the tab is in trigger-time mode
            // with visible targets. In that case it is the smallest AmpMeasurementTime among the
            // visible targets. For example, visible times 5000 and 5200 give 5000.
            ulong firstMaxTime = 0;
            if (tab.XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime && visibleItems.Count > 0)
            {
                firstMaxTime = visibleItems.Min(x => x.WaveGraphicData.AmpMeasurementTime);
            }

            // Every target is walked, not only the visible ones, so hidden lines can be removed.
            foreach (DriveRecorderGraphTargetMeasureData item in GraphTargetMeasureDataList[index])
            {
                // Analog targets, visible or hidden, go to the shared drawer, which also handles
                // the hidden case.
                if (!item.IsDigital)
                {
                    DrawLineToAnalogGraph(index, item.Code, item.ItemName, item.WaveGraphicData,
                        OxyColor.FromArgb(item.LineColor.A, item.LineColor.R, item.LineColor.G, item.LineColor.B),
                        item.IsBold, item.IsVisible, firstMaxTime, item.IsDigital);
                    continue;
                }

                string lineTag = item.WaveGraphicData.GetDigitalDataLineTag(item.Code);
                // A hidden digital target has its line deleted instead of drawn.
                if (!item.IsVisible)
                {
                    tab.DigitalPlotData.DeleteLine(lineTag);
                    continue;
                }

                OxyColor color = OxyColor.FromArgb(item.LineColor.A, item.LineColor.R, item.LineColor.G, item.LineColor.B);
                // An existing line with this tag is reused. Otherwise a new line is added at the
                // end of the series, using the current series count.
                LineSeries line = tab.DigitalPlotData.GetLine(lineTag) ?? tab.DigitalPlotData.AddLine(lineTag, item.ItemName, color, item.IsBold, tab.DigitalPlotData.PlotModel.Series.Count);
                // The target is skipped when no line is available or the data hold no values for
                // this code.
                if (line == null || !item.WaveGraphicData.DataList.ContainsKey(item.Code))
                {
                    continue;
                }

                // The points are rebuilt on every redraw, so lines never accumulate old points.
                line.Points.Clear();
                // For example, with an earliest time of 5000 and a data time of 5200, every point
                // of this line moves right by 200. The item here is visible, so its time is at
                // least the minimum.
                double offset = firstMaxTime == 0 ? 0 : (double)(item.WaveGraphicData.AmpMeasurementTime - firstMaxTime);
                foreach (WaveGraphicMeasurementGraphItem.MeasurementData point in item.WaveGraphicData.DataList[item.Code])
                {
                    // Any nonzero value is plotted as 1 and zero as 0, giving a two-level trace.
                    tab.DigitalPlotData.AddDigitalPoint(line, point.Time + offset, point.Value != 0 ? 1 : 0);
                }
            }

            // Y軸は線が残っている間だけ置く
            foreach (Axis axisY in tab.PlotData.PlotModel.Axes.Where(x => x.Position != AxisPosition.Bottom && x.Tag is string).ToList())
            {
                // An axis is removed when no LineSeries uses its key. The bottom axis and axes
                // without a string tag are never removed, and ToList lets the loop delete axes
                // safely.
                if (!tab.PlotData.PlotModel.Series.OfType<LineSeries>().Any(x => x.YAxisKey == axisY.Key))
                {
                    tab.PlotData.DeleteYAxis((string)axisY.Tag);
                }
            }

            // Trigger lines are drawn only when a shift was computed, that is, in trigger-time
            // mode with visible targets.
            if (firstMaxTime != 0)
            {
                // Distinct gives one trigger line per data set, even when several targets share
                // that data set.
                foreach (DriveRecorderWaveGraphicData data in visibleItems.Select(x => x.WaveGraphicData).Distinct())
                {
                    // For example, a data time of 5200, an earliest time of 5000 and a
                    // TriggerOffset of 30 place the trigger line at x = 230.
                    double triggerX = (double)(data.AmpMeasurementTime - firstMaxTime) + data.TriggerOffset;
                    tab.PlotData.AddTriggerLine(triggerX);
                    tab.DigitalPlotData.AddTriggerLine(triggerX);
                }
            }

            // Layout and cursor values are refreshed after all lines change, and then both plots
            // are invalidated with their data updated.
            tab.UpdateGraphLayout();
            tab.PlotData.UpdateCursolValues();
            tab.PlotData.PlotModel.InvalidatePlot(true);
            tab.DigitalPlotData.PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// アナログのラインを描く(非表示ならラインを消す)。トリガ時刻では最初の測定時刻からの時間にする
        /// </summary>
        private void DrawLineToAnalogGraph(int graphNo, ushort code, string itemName, WaveGraphicData data, OxyColor color, bool isBold, bool isVisible, ulong firstMaxTime, bool isDigital)
        {
            // The drawing is delegated to WaveGraphCoreVm, using the tab at graphNo.
            WaveGraphCoreVm.DrawLineToAnalogGraph(WaveGraphList[graphNo], code, itemName, data, color, isBold, isVisible, firstMaxTime, isDigital);
        }
    }
}

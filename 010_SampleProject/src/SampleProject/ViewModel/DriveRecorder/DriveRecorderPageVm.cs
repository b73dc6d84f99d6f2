/*
 * Builds and styles the measured-item lists behind a drive-recorder graph page, with one list and
 * one graph per tab. AddGraphTargetMeasureData turns a recorded data set into items, carrying the
 * analog/digital counters and the Y-axis list through ref parameters so that colors and visibility
 * limits continue across several records. GetGraphTargetInfo recomputes those counters from a
 * tab's visible items. UpdateAutoColorAllocation recolors by channel code. Switching to trigger
 * time must pass CanTriggerTimeMode first. Items raise bold events that are routed back here to
 * restyle their line, and GraphTargetMeasureDataList and WaveGraphList share the same tab index
 * throughout.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Media;
using SolveRex;
using OxyPlot;
using OxyPlot.Series;
using SampleProject.Model;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.ViewModel.WaveGraphic;
using GraphTargetMeasureData = SampleProject.ViewModel.WaveGraphic.GraphTargetMeasureData;
using SampleProject.Model.Device;
using static SampleProject.Model.Device.Motor;
using SampleProject.ViewModel.Pages;
using SampleProject.Properties;

namespace SampleProject.ViewModel.DriveRecorder
{
    public partial class DriveRecorderPageVm : SampleProject.ViewModel.Pages.PageVmBase, IDeviceConnectionChanged
    {
        /// <summary>
        /// Limit on the running analog or digital counter. An item is switched visible
        /// automatically only while the counter, already incremented for it, is at most 32, so the
        /// 33rd item created stays at its default visibility.
        /// </summary>
        private const int MaxMeasuredData = 32;
        
        /// <summary>
        /// XAxisTypeChanged indexes WaveGraphList with this field directly, while other code goes
        /// through GraphTabIndex. Both read the same value.
        /// </summary>
        private int graphTabIndex;

        /// <summary>
        /// Palette picked by colorList[count % colorList.Count]. With 25 entries, the 26th item
        /// (count 25) wraps back to the first color.
        /// </summary>
        private readonly List<SolidColorBrush> colorList =
        [
            new SolidColorBrush(Color.FromRgb(255, 130, 180)),
            new SolidColorBrush(Color.FromRgb(50, 205, 50)), // Lime green
            new SolidColorBrush(Color.FromRgb(255, 105, 180)), // Hot pink
            new SolidColorBrush(Color.FromRgb(0, 206, 209)), // Dark turquoise
            new SolidColorBrush(Color.FromRgb(135, 206, 250)), // Light sky blue
            new SolidColorBrush(Color.FromRgb(70, 132, 180)),  // Steel blue
            new SolidColorBrush(Color.FromRgb(255, 140, 0)),  // Bright orange
            new SolidColorBrush(Color.FromRgb(204, 153, 255)),  // Vivid purple
            new SolidColorBrush(Color.FromRgb(255, 0, 0)),   // Red
            new SolidColorBrush(Color.FromRgb(0, 255, 0)),   // Green
            new SolidColorBrush(Color.FromRgb(0, 0, 255)),   // Blue
            new SolidColorBrush(Color.FromRgb(255, 255, 0)),  // Yellow
            new SolidColorBrush(Color.FromRgb(255, 0, 255)), // Magenta
            new SolidColorBrush(Color.FromRgb(128, 128, 128)),  // Gray
            new SolidColorBrush(Color.FromRgb(255, 165, 0)),   // Orange
            new SolidColorBrush(Color.FromRgb(165, 42, 42)),   // Brown
            new SolidColorBrush(Color.FromRgb(165, 42, 42)),   // Brown
            new SolidColorBrush(Color.FromRgb(0, 128, 128)),  // Teal
            new SolidColorBrush(Color.FromRgb(0, 0, 128)),    // Navy
            new SolidColorBrush(Color.FromRgb(130, 0, 128)),  // Purple
            new SolidColorBrush(Color.FromRgb(128, 0, 0)),    // Maroon
            new SolidColorBrush(Color.FromRgb(128, 128, 0)),  // Olive
            new SolidColorBrush(Color.FromRgb(0, 255, 255)),  // Aqua
            new SolidColorBrush(Color.FromRgb(255, 0, 255)),  // Fuchsia
            new SolidColorBrush(Color.FromRgb(192, 192, 192))  // Silver
        ];

        /// <summary>
        /// Get TagControl Item Source
        /// </summary>
        public ObservableCollection<DriveRecorderGraphTargetMeasureData> ActivaTabGraphTargetMeasureData { get; }

        /// <summary>
        /// Gets or sets the graph tab index.
        /// </summary>
        public int GraphTabIndex
        {
            get => graphTabIndex;

            set
            {
                // Only GraphTabIndex is notified here. IsSelectedTriggerTime and
                // TriggerTimeVisibility are raised only in XAxisTypeChanged, although both read
                // this index.
                SetProperty(ref graphTabIndex, value);
            }
        }

        /// <summary>
        /// Gets whether the trigger time is selected in the X-axis type.
        /// </summary>
        public bool IsSelectedTriggerTime => WaveGraphList[GraphTabIndex].XAxisType
            == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime;

        /// <summary>
        /// Gets or sets the sampling cycle.
        /// </summary>
        public double SamplingCycle { get; set; }

        /// <summary>
        /// Gets the visibility of the trigger time.
        /// </summary>
        public Visibility TriggerTimeVisibility => IsSelectedTriggerTime ? Visibility.Visible : Visibility.Collapsed;

        /// <summary>
        /// Redraws every visible analog item of the current tab with its current color, bold and
        /// visibility state. It then updates the layout once, refreshes cursor values and
        /// invalidates both the analog and digital plots. Digital items are not redrawn here.
        /// </summary>
        private void UpdateSmoothing()
        {
            // Lazy query that is enumerated up to three times below (Count, Min and foreach), and
            // the filter is re-run each time.
            IEnumerable<DriveRecorderGraphTargetMeasureData> selectedData = GraphTargetMeasureDataList[GraphTabIndex]
                .Where(x => x.IsVisible);

            // An empty selection returns early, which also keeps Min() from throwing on an empty
            // sequence in trigger-time mode.
            if (selectedData.Count() == 0)
            {
                return;
            }

            // Reference time passed to each line. In elapsed-time mode it is 0. Otherwise it is
            // the earliest AmpMeasurementTime among the visible items, so records starting at 1000
            // and 1500 both use 1000.
            ulong firstMaxTime = ((int)WaveGraphList[GraphTabIndex].XAxisType)
                == (int)WaveGraphicMeasurementGraphItem.XAxisTypeEnum.ElapsedTime
                    ? ulong.MinValue
                    : selectedData.Select(x => x.WaveGraphicData.AmpMeasurementTime).Min();
            foreach (DriveRecorderGraphTargetMeasureData data in selectedData)
            {
                if (!data.IsDigital)
                {
                    // The shared reference time lets all lines of the tab be drawn against the
                    // same origin.
                    DrawLineToAnalogGraph(
                        GraphTabIndex,
                        data.Code,
                        data.ItemName,
                        data.WaveGraphicData,
                        OxyColor.FromArgb(
                            data.LineColor.A,
                            data.LineColor.R,
                            data.LineColor.G,
                            data.LineColor.B),
                        data.IsBold,
                        data.IsVisible,
                        firstMaxTime,
                        data.IsDigital);
                }
            }

            // Layout and cursor values are refreshed after all lines are drawn, so they see the
            // final set of series.
            WaveGraphList[GraphTabIndex].UpdateGraphLayout();

            // Update cursol values
            WaveGraphList[GraphTabIndex].PlotData.UpdateCursolValues();

            // Update Plot
            WaveGraphList[GraphTabIndex].PlotData.PlotModel.InvalidatePlot(true);
            WaveGraphList[GraphTabIndex].DigitalPlotData.PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// X-Axis Type Change
        /// </summary>
        private bool XAxisTypeChanged(WaveGraphicMeasurementGraphItem.XAxisTypeEnum xAxisType)
        {
            // Only trigger time needs validation. Elapsed time is always accepted.
            if (xAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
            {
                // Takes the visible items from ActivaTabGraphTargetMeasureData and copies their
                // data into a list, so the checks below run over a fixed snapshot.
                List<DriveRecorderWaveGraphicData> waveGraphicDatas = ActivaTabGraphTargetMeasureData
                    .Where(x => x.IsVisible)
                    .Select(x => x.WaveGraphicData)
                    .ToList();

                // On failure the X-axis type is left unchanged. The dialog has already been shown
                // by CanTriggerTimeMode.
                if (!this.CanTriggerTimeMode(waveGraphicDatas))
                {
                    return false;
                }
            }

            // The type is stored before the redraw and before the notifications, because
            // IsSelectedTriggerTime reads it from WaveGraphList.
            WaveGraphList[graphTabIndex].XAxisType = xAxisType;
            this.DrawLineToGraphFromSelectedSubject(GraphTabIndex);
            OnPropertyChanged(() => IsSelectedTriggerTime);
            OnPropertyChanged(() => TriggerTimeVisibility);

            // Resetting scroll when switching between Elapsed time and trigger time.
            WaveGraphList[graphTabIndex].PlotData.GetAxisX().Reset();
            // Both the analog and the digital X axes are reset so the two plots stay aligned after
            // the mode switch.
            WaveGraphList[graphTabIndex].DigitalPlotData.GetAxisX().Reset();

            return true;
        }

        /// <summary>
        /// Accepts trigger-time mode only if three checks pass, and each failure shows a Forbidden
        /// dialog and returns false. There must be at least one record. No record may have a
        /// TimeStamp of 0. Every record's end, measured from the earliest start, must lie within
        /// the fixed span limit.
        /// </summary>
        private bool CanTriggerTimeMode(List<DriveRecorderWaveGraphicData> waveGraphicDatas)
        {
            // is not ampdata record 
            if (waveGraphicDatas.Count == 0)
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Forbidden,
                    Resources.MsgErrNotTimeStamp,
                    Application.Current.MainWindow);
                return false;
            }

            // Collects distinct display names of records without a timestamp. Only whether the
            // list is empty is used.
            List<string> notTimeStampRecords = [];
            foreach (DriveRecorderWaveGraphicData data in waveGraphicDatas)
            {
                if (data.TimeStamp == 0 && !notTimeStampRecords.Contains(data.DisplayName))
                {
                    notTimeStampRecords.Add(data.DisplayName);
                }
            }

            // is not ampdata record 
            if (notTimeStampRecords.Count > 0)
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Forbidden,
                    Resources.MsgErrNotTimeStamp,
                    Application.Current.MainWindow);
                return false;
            }

            // Safe to take Min here because the first check guarantees the list is not empty.
            ulong minTimeStamp = waveGraphicDatas.Select(x => x.AmpMeasurementTime).Min();
            foreach (DriveRecorderWaveGraphicData data in waveGraphicDatas)
            {
                // Length of the record from its first sample to its last, based on the sample
                // count of the first DataList entry. For example, a cycle of 125 with 1001 samples
                // gives 125000. DataList must contain at least one entry.
                long diffTime = data.WaveGraphicParameter.BootParameter.SamplingCycle
                    * (data.DataList.First().Value.Count - 1);
                // End of the record relative to the earliest start. A start of 3000, a length of
                // 125000 and a minimum of 1000 give 126000, which is compared with the limit. The
                // subtraction cannot go below zero because every start is at least the minimum.
                if (data.AmpMeasurementTime + (ulong)diffTime - minTimeStamp
                    > 16384000000000ul)
                {
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Forbidden,
                        Resources.MsgErrOverTimeStampRange,
                        Application.Current.MainWindow);
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Recounts a tab's visible items into the same shape that AddGraphTargetMeasureData takes
        /// by ref. Analog items whose database entry matches both code and display name are
        /// counted, digital items are counted, and distinct (code, name) pairs are collected as Y
        /// axes. Items without a database entry are counted nowhere.
        /// </summary>
        private void GetGraphTargetInfo(
            int index,
            out int analogCount,
            out int digitalCount,
            out List<Tuple<int, string>> yAxes)
        {
            analogCount = 0;
            digitalCount = 0;
            yAxes = [];
            foreach (DriveRecorderGraphTargetMeasureData item in GraphTargetMeasureDataList[index].Where(x => x.IsVisible))
            {
                // Looks up the item definition by product id for MotorType.Basic and matches Id
                // against Code. Null-conditional calls make a missing record or database give
                // null.
                WaveGraphItem getItem = PanatermManager.Instance.GetWaveGraphItemDB(
                    item.WaveGraphicData?.AmpProductId,
                    MotorType.Basic)?.Where(x => x.Id == item.Code).FirstOrDefault();

                if (getItem == null)
                {
                    continue;
                }

                if (!getItem.IsDigital)
                {
                    // skip when displayname mismatch
                    if (getItem.DisplayName != item.ItemName)
                    {
                        continue;
                    }

                    analogCount++;
                    // Tuple equality compares values, so Contains removes repeated code/name pairs
                    // across records.
                    Tuple<int, string> yAxis = new((int)item.Code, item.ItemName);
                    if (!yAxes.Contains(yAxis))
                    {
                        yAxes.Add(yAxis);
                    }
                }
                else
                {
                    // Digital items are counted without the display-name check used for analog
                    // items.
                    digitalCount++;
                }
            }
        }

        /// <summary>
        /// Adds a record's items to a tab in two passes: first the used analog channels from
        /// MeasurementParameter, then the digital signals from DigitalSignalPackageParameter, but
        /// only if a used channel is digital. The counters continue from the caller's values. When
        /// isVisibleUpdate is false, IsVisible is never assigned.
        /// </summary>
        private void AddGraphTargetMeasureData(
            int index,
            DriveRecorderWaveGraphicData waveGraphicData,
            ref int analogCount,
            ref int digitalCount,
            ref List<Tuple<int, string>> yAxes,
            bool isVisibleUpdate = true,
            bool isLatestAmpData = false)
        {
            WaveGraphicMeasurementParameter para = waveGraphicData.WaveGraphicParameter.MeasurementParameter;
            int chNum = para.ChNum;
            bool containDigitalCh = false;
            for (int i = 0; i < chNum; i++)
            {
                // Unused channels do not advance analogCount, so colors stay consecutive.
                if (!para.IsUsed(i))
                {
                    continue;
                }

                // Digital channels are only flagged here. Their individual signals are enumerated
                // in the second pass.
                if (para.IsDigitalCh(i))
                {
                    containDigitalCh = true;
                    continue;
                }

                ushort code = para.Channels[i];
                string itemName = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(
                    waveGraphicData.AmpProductId,
                    code,
                    waveGraphicData.Parameters,
                    MotorType.Basic);
                // Post-increment: the first analog item takes colorList[0] and leaves the count at
                // 1. The later checks compare this incremented value, so the 32nd item can still
                // be shown.
                Color color = colorList[analogCount++ % colorList.Count].Color;
                bool isDigital = PanatermManager.Instance.GetWaveGraphicMeasurementItemIsDegital(
                    waveGraphicData.AmpProductId,
                    code);
                DriveRecorderGraphTargetMeasureData data = new(waveGraphicData, code, itemName, color, isDigital);
                // Bold changes come back through ReceiveLineBoldEvent, which finds the item's tab.
                data.ReceiveLineBoldEventHander += ReceiveLineBoldEvent;
                data.ReceiveLineVisibleEventHander += ReceiveLineVisibleEvent;
                if (isVisibleUpdate)
                {
                    Tuple<int, string> yAxis = new(code, itemName);
                    // An axis already in the list is reused, so the item does not consume one of
                    // the eight axis slots.
                    if (yAxes.Contains(yAxis))
                    {
                        if (analogCount <= MaxMeasuredData)
                        {
                            data.IsVisible = true;
                        }
                    }
                    else if (yAxes.Count >= 8)
                    {
                        // A ninth distinct code/name pair gets no axis and is hidden explicitly.
                        data.IsVisible = false;
                    }
                    else
                    {
                        // The new axis is registered even when the item is past the 32-item limit
                        // and stays at its default visibility.
                        yAxes.Add(yAxis);

                        if (analogCount <= MaxMeasuredData)
                        {
                            data.IsVisible = true;
                        }
                    }
                }

                data.IsLatestAmpData = isLatestAmpData;
                GraphTargetMeasureDataList[index].Add(data);
            }

            if (containDigitalCh)
            {
                byte[] digitalDataType = waveGraphicData.WaveGraphicParameter.DigitalSignalPackageParameter.DataType;
                for (int i = 0; i < digitalDataType.Length; i++)
                {
                    byte dataType = digitalDataType[i];

                    // 0xFF is NoneUse(No Signal channel)
                    if (dataType == 0xFF)
                    {
                        continue;
                    }

                    // The signal's data-type byte serves as the item code for name and type
                    // lookups.
                    string itemName = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(
                        waveGraphicData.AmpProductId,
                        dataType,
                        waveGraphicData.Parameters,
                        MotorType.Basic);
                    // Digital items use their own counter, so their colors start from the
                    // beginning of the palette independently of analog items.
                    Color color = colorList[digitalCount++ % colorList.Count].Color;
                    bool isDigital = PanatermManager.Instance.GetWaveGraphicMeasurementItemIsDegital(
                        waveGraphicData.AmpProductId,
                        dataType);
                    DriveRecorderGraphTargetMeasureData data = new(
                        waveGraphicData,
                        dataType,
                        itemName,
                        color,
                        isDigital);
                    data.ReceiveLineBoldEventHander += ReceiveLineBoldEvent;
                    data.ReceiveLineVisibleEventHander += ReceiveLineVisibleEvent;
                    data.IsLatestAmpData = isLatestAmpData;
                    if (isVisibleUpdate)
                    {
                        // Digital signals are shown automatically only for the latest record or
                        // for file data. Otherwise they keep their default visibility.
                        if (waveGraphicData.IsLastest
                            || waveGraphicData.Type == WaveGraphicData.DataType.File)
                        {
                            if (digitalCount <= MaxMeasuredData)
                            {
                                data.IsVisible = true;
                            }
                        }
                    }

                    GraphTargetMeasureDataList[index].Add(data);
                }
            }
        }

        /// <summary>
        /// Gives all items that share a Code the same color. The palette index advances once per
        /// group, not once per item. With codes 5, 5 and 7 in that order, both 5s get colorList[0]
        /// and the 7 gets colorList[1]. GroupBy keeps first-appearance order.
        /// </summary>
        private void UpdateAutoColorAllocation(int tabIndex)
        {
            int analogCount = 0;

            // The wave form of ch is displayed in the same color. So, default line color of same ch is same.
            foreach (IGrouping<ushort, DriveRecorderGraphTargetMeasureData> item in
                GraphTargetMeasureDataList[tabIndex].GroupBy(i => i.Code))
            {
                // Set color to graph target list
                foreach (var data in item)
                {
                    data.LineColor = colorList[analogCount % colorList.Count].Color;
                    string yAxisTag = WaveGraphItem.GetYAxisTag((int)data.Code, data.ItemName);
                    // If a Y axis is found, the item is treated as analog. If not, it falls
                    // through to the digital plot.
                    MultiLinearAxis yAxis = WaveGraphList[tabIndex].PlotData.GetAxisY(yAxisTag);

                    if (yAxis != null)
                    {
                        // Update Y-Axis color
                        WaveGraphList[tabIndex].PlotData.UpdateAxisY(
                            yAxisTag,
                            OxyColor.FromRgb(
                                data.LineColor.R,
                                data.LineColor.G,
                                data.LineColor.B));

                        // Set color to graph plot data
                        LineSeries line = WaveGraphList[tabIndex].PlotData.GetLine(
                            (string)yAxis.Tag,
                            data.WaveGraphicData.LineTag);
                        // When no line matches, only the axis color changes.
                        if (line != null)
                        {
                            line.Color = OxyColor.FromRgb(
                                data.LineColor.R,
                                data.LineColor.G,
                                data.LineColor.B);
                        }
                    }
                    else
                    {
                        // For digital.
                        LineSeries line = WaveGraphList[tabIndex].DigitalPlotData.GetLine(
                            data.WaveGraphicData.GetDigitalDataLineTag(data.Code));
                        if (line != null)
                        {
                            line.Color = OxyColor.FromRgb(
                                data.LineColor.R,
                                data.LineColor.G,
                                data.LineColor.B);
                        }
                    }
                }

                analogCount++;
            }
        }
        
        /// <summary>
        /// Applies an item's bold state to its plotted line: thickness 3 when bold, 1 otherwise.
        /// The tab is found by searching every tab list, and the first match wins. Digital lines
        /// are looked up by their digital tag, analog lines by Y-axis tag plus the record's
        /// LineTag. Only the affected plot is invalidated.
        /// </summary>
        private void ReceiveLineBoldEvent(object sender, ParameterArgs args)
        {
            // Senders that are not GraphTargetMeasureData are ignored.
            if (sender is not GraphTargetMeasureData data)
            {
                return;
            }

            int chIndex = -1;
            for (int i = 0; i < GraphTargetMeasureDataList.Length; i++)
            {
                if (GraphTargetMeasureDataList[i].Contains<GraphTargetMeasureData>(data))
                {
                    chIndex = i;
                    break;
                }
            }

            // An item that is in no tab list is ignored.
            if (chIndex == -1)
            {
                return;
            }

            if (data.IsDigital)
            {
                WaveGraphList[chIndex].DigitalPlotData.SetLineStrokeThickness(
                    data.IsBold ? 3 : 1,
                    WaveGraphList[chIndex].DigitalPlotData.GetLine(data.WaveGraphicData.GetDigitalDataLineTag(data.Code)));
                WaveGraphList[chIndex].DigitalPlotData.PlotModel.InvalidatePlot(true);
                return;
            }

            string yAxisTag = WaveGraphItem.GetYAxisTag((int)data.Code, data.ItemName);
            WaveGraphList[chIndex].PlotData.SetLineStrokeThickness(
                data.IsBold ? 3 : 1,
                WaveGraphList[chIndex].PlotData.GetLine(yAxisTag, data.WaveGraphicData.LineTag));
            WaveGraphList[chIndex].PlotData.PlotModel.InvalidatePlot(true);
        }
    }
}

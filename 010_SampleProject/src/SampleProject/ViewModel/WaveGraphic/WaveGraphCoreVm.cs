/*
 * Keeps each graph tab's list of measurement items in GraphTargetMeasureDataList in step with the
 * OxyPlot analog and digital plots of the matching WaveGraphList entry; both collections are
 * indexed by the same tab number, and GraphTabIndex selects the active tab. New items are built
 * per channel with rotating colors and visibility limits, lines and Y axes are redrawn or pruned
 * when amp data arrives or data sets are dropped, and per-item events change line thickness.
 * Closing a tab shifts the later item lists down one slot so they stay aligned with WaveGraphList.
 * Switching to trigger-time X axis mode first checks the visible data's timestamps and refuses the
 * change, with a dialog, when they are zero or span too far.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Windows;
using System.Windows.Media;

using SampleProject.View;
using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.ViewModel.Pages;
using System.Windows.Controls;
using System.Windows.Input;

using SolveRex;

using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;

namespace SampleProject.ViewModel.WaveGraphic
{
    public partial class WaveGraphCoreVm : PageVmBase
    {
        /// <summary>
        /// Rebuilds every tab after amp data changes: clears all analog and digital lines, redraws
        /// from the selected items, drops Y axes left without lines, and then adjusts zoom and
        /// cursors for amp tabs holding the latest amp data.
        /// </summary>
        private void UpdateGraph(ServoAmp amp)
        {
            for (int i = WaveGraphList.Count() - 1; i >= 0; i--)
            {
                // Both plots are emptied before the redraw so lines from replaced data do not stay
                // alongside the new ones.
                WaveGraphList[i].PlotData.DeleteAllLine();
                WaveGraphList[i].DigitalPlotData.DeleteAllLine();
                DrawLineToGraphFromSelectedSubject(i);
                // Runs after the redraw, so only axes that still have no line after redrawing are
                // removed.
                DeleteNoLineAnalogAxis(i);
                WaveGraphList[i].UpdatedYAxis();
                if (WaveGraphList[i].IsAmpTab)
                {
                    WaveGraphList[i].ResetViewRangeCommand.Execute(null);
                }
                foreach (GraphTargetMeasureData data in GraphTargetMeasureDataList[i])
                {
                    bool isVisible = data.IsVisible;
                    data.IsVisible = isVisible;
                }
                // Only amp tabs that contain at least one item flagged as the latest amp data get
                // their pan/zoom and cursors adjusted.
                if (WaveGraphList[i].IsAmpTab && GraphTargetMeasureDataList[i].Any(x => x.IsLatestAmpData))
                {
                    // In online mode the pan/zoom reset waits until the amp holds more than one
                    // data set; in any other mode it happens on every update.
                    if (waveGraphMode == WaveGraphMode.Online)
                    {
                        if (amp.WaveGraphicDataList.Count > 1)
                        {
                            ExecuteResetGraphPanZoomCommand(i.ToString());
                        }
                    }
                    else
                    {
                        ExecuteResetGraphPanZoomCommand(i.ToString());
                    }

                    // The capture period is SamplingCycle times SamplingDataNum, compared between
                    // the newest and the previous data set; for example 125 × 1000 = 125000
                    // against 250 × 1000 = 250000 is a shorter period, so cursors are moved or
                    // their backup reset.
                    if (amp.WaveGraphicDataList.Count > 1)
                    {
                        long newPeriod = amp.WaveGraphicDataList.Last().WaveGraphicParameter.BootParameter.SamplingCycle * amp.WaveGraphicDataList.Last().WaveGraphicParameter.SamplingDataNum;
                        long oldPeriod = amp.WaveGraphicDataList[amp.WaveGraphicDataList.Count - 2].WaveGraphicParameter.BootParameter.SamplingCycle * amp.WaveGraphicDataList[amp.WaveGraphicDataList.Count - 2].WaveGraphicParameter.SamplingDataNum;
                        if (newPeriod < oldPeriod)
                        {
                            // With the line cursor on, both cursors are placed at a quarter and
                            // three quarters of the X axis maximum, taken from the analog plot
                            // when it has series and from the digital plot otherwise; a maximum of
                            // 200 puts them at 50 and 150 on both plots.
                            if (WaveGraphList[i].PlotData.IsCheckedLineCursol || WaveGraphList[i].DigitalPlotData.IsCheckedLineCursol)
                            {
                                double length;
                                if (WaveGraphList[i].PlotData.PlotModel.Series.Count > 0)
                                {
                                    length = WaveGraphList[i].PlotData.GetAxisX().Maximum;
                                }
                                else
                                {
                                    length = WaveGraphList[i].DigitalPlotData.GetAxisX().Maximum;
                                }
                                WaveGraphList[i].PlotData.Cursol1X = length * 0.25;
                                WaveGraphList[i].PlotData.Cursol2X = length * 0.75;
                                WaveGraphList[i].DigitalPlotData.Cursol1X = length * 0.25;
                                WaveGraphList[i].DigitalPlotData.Cursol2X = length * 0.75;
                            }
                            else
                            {
                                // With the cursor off, only the stored cursor backup is reset, so
                                // the next cursor display does not reuse positions from the longer
                                // period.
                                WaveGraphList[i].PlotData.ResetCursorBackup();
                                WaveGraphList[i].DigitalPlotData.ResetCursorBackup();
                            }
                        }
                    }
                }
                // A hidden analog panel turns its cursor off and empties the shown cursor values;
                // a hidden digital panel only turns its cursor off.
                if (WaveGraphList[i].AnalogVisibility != System.Windows.Visibility.Visible)
                {
                    WaveGraphList[i].PlotData.IsCheckedLineCursol = false;
                    WaveGraphList[i].CursolValues.Clear();
                }
                if (WaveGraphList[i].DigitalVisibility != System.Windows.Visibility.Visible)
                {
                    WaveGraphList[i].DigitalPlotData.IsCheckedLineCursol = false;
                }
            }
            // Notifications are raised once after every tab is processed, so bound controls read
            // the final cursor state.
            OnPropertyChanged(() => IsCheckedLineCursol);
            OnPropertyChanged(() => CursolValues);
            OnPropertyChanged(() => IsEnableCursor);
        }

        /// <summary>
        /// グラフにラインの無い表示Nameを持つアナログデータのAxisを一時表示して
        /// Plotting前にラインを削除する場合，ラインを持たないAxisが残ってしまう
        /// 該当するAxisが存在したらAxisを削除する
        /// </summary>
        private void DeleteNoLineAnalogAxis(int graphNo)
        {
            WaveGraphicPlot targetGraph = WaveGraphList[graphNo].PlotData;

            // Every axis not at the bottom position is treated as a Y axis; the bottom axis is the
            // X axis and is never removed here.
            List<Axis> yaList = targetGraph.PlotModel.Axes.Where(x => x.Position != AxisPosition.Bottom).ToList();

            // The loop walks a copied list, so removing axes from the plot model does not disturb
            // the iteration.
            for (int i = yaList.Count - 1; i >= 0; i--)
            {
                // An axis is kept while at least one LineSeries uses its Key as YAxisKey; removal
                // itself is done through the axis Tag.
                if (targetGraph.PlotModel.Series.Where(
                    x => x is LineSeries && ((LineSeries)x).YAxisKey == yaList[i].Key).Count() == 0)
                {
                    targetGraph.DeleteYAxis((string)yaList[i].Tag);
                }
            }
        }

        /// <summary>
        /// Digital lines are found by the data's digital line tag for the code alone, and itemName
        /// is not used for them; analog lines need the Y axis tag built from code and item name
        /// plus the data's LineTag.
        /// </summary>
        private void DeleteLine(int graphNo, ushort code, string itemName, bool deg, WaveGraphicData data)
        {
            if (deg)
            {
                this.WaveGraphList[graphNo].DigitalPlotData.DeleteLine(data.GetDigitalDataLineTag(code));
                return;
            }

            string axisTag = WaveGraphItem.GetYAxisTag(code, itemName);
            this.WaveGraphList[graphNo].PlotData.DeleteLine(axisTag, data.LineTag);
        }

        /// <summary>
        /// Redraws the visible analog lines of the active tab only, then refreshes layout, cursor
        /// values and both plots.
        /// </summary>
        private void UpdateSmoothing()
        {
            IEnumerable<GraphTargetMeasureData> selectedItems = GraphTargetMeasureDataList[GraphTabIndex].Where(x => x.IsVisible);

            // With no visible item nothing is redrawn and the layout and plots are left as they
            // are.
            if (selectedItems.Count() == 0) return;

            ulong timeStep;
            // In Time mode the offset passed to the drawing is 0; in the other modes it is the
            // earliest AmpMeasurementTime among the visible items, so with start times 5000 and
            // 3000 every line is drawn relative to 3000.
            if (WaveGraphList[GraphTabIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.Time)
            {
                timeStep = 0;
            }
            else
            {
                timeStep = selectedItems.Select(x => x.WaveGraphicData.AmpMeasurementTime).Min();
            }

            foreach (GraphTargetMeasureData selectedItem in selectedItems)
            {
                // Digital items are skipped, so the digital plot is only invalidated, not redrawn.
                if (!selectedItem.IsDigital)
                {
                    DrawLineToAnalogGraph(GraphTabIndex,
                          selectedItem.Code,
                          selectedItem.ItemName,
                          selectedItem.WaveGraphicData,
                          OxyColor.FromArgb(selectedItem.LineColor.A, selectedItem.LineColor.R, selectedItem.LineColor.G, selectedItem.LineColor.B),
                          selectedItem.IsBold,
                          selectedItem.IsVisible,
                          timeStep,
                          selectedItem.IsDigital);
                }
            }

            WaveGraphList[GraphTabIndex].UpdateGraphLayout();
            WaveGraphList[GraphTabIndex].PlotData.UpdateCursolValues();
            WaveGraphList[GraphTabIndex].PlotData.PlotModel.InvalidatePlot(true);
            WaveGraphList[GraphTabIndex].DigitalPlotData.PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// Handles a tab's close event: detaches this view model's handlers, removes the tab and
        /// moves the item lists of later tabs one slot down.
        /// </summary>
        private void OnGraphClosed(object sender)
        {
            WaveGraphicMeasurementGraphItem closedTab = sender as WaveGraphicMeasurementGraphItem;
            if (closedTab == null)
            {
                return;
            }
            closedTab.TabCloseEvent -= new WaveGraphicMeasurementGraphItem.TabCloseHandler(OnGraphClosed);
            closedTab.UpdateCursorPositionEvent -= new WaveGraphicMeasurementGraphItem.UpdateCursorPositionHandler(UpdateCursol);

            int index = WaveGraphList.IndexOf(closedTab);
            // Closing the active tab makes the first tab active.
            if (index == GraphTabIndex)
            {
                GraphTabIndex = 0;
            }

            GraphTargetMeasureDataList[index].Clear();

            WaveGraphList.RemoveAt(index);

            // Each list from the closed slot onward is cleared and refilled from the next slot;
            // with four lists and tab 1 closed, lists 1 and 2 take the contents of lists 2 and 3,
            // and list 3 ends empty.
            for (int i = index; i < GraphTargetMeasureDataList.Length; i++)
            {
                GraphTargetMeasureDataList[i].Clear();
                if (i + 1 < GraphTargetMeasureDataList.Length)
                {
                    foreach (GraphTargetMeasureData data in GraphTargetMeasureDataList[i + 1])
                    {
                        GraphTargetMeasureDataList[i].Add(data);
                    }
                }
            }
        }

        /// <summary>
        /// Update the x-axis mode.
        /// </summary>
        /// <returns>case check ok return true,case check ng return false.</returns>
        private bool XAxisTypeChanged(WaveGraphicMeasurementGraphItem.XAxisTypeEnum xAxisType)
        {
            // Only trigger-time mode is checked, and only against the items currently visible on
            // the active tab.
            if (xAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
            {
                List<WaveGraphicData> waveGraphicDatas =
                    ActivaTabGraphTargetMeasureData.Where(x => x.IsVisible).Select(x => x.WaveGraphicData).ToList();
                if (!CanTriggerTimeMode(waveGraphicDatas))
                {
                    // On a failed check the X axis type is left unchanged; the dialog has already
                    // been shown by CanTriggerTimeMode.
                    return false;
                }
            }

            WaveGraphList[graphTabIndex].XAxisType = xAxisType;

            // Lines are redrawn for the new X axis type before both X axes are reset, so the reset
            // and the range update use the new lines.
            DrawLineToGraphFromSelectedSubject(GraphTabIndex);
            OnPropertyChanged(() => IsSelectedTriggerTime);
            OnPropertyChanged(() => TriggerTimeVisibility);

            WaveGraphList[graphTabIndex].PlotData.GetAxisX().Reset();
            WaveGraphList[graphTabIndex].DigitalPlotData.GetAxisX().Reset();

            UpdateGraphRanges();
            return true;
        }

        /// <summary>
        /// Determines whether time stamps mode are available.
        /// </summary>
        /// <param name="waveGraphicDatas">The wave graphic datas.</param>
        /// <returns>jugement result</returns>
        private bool CanTriggerTimeMode(List<WaveGraphicData> waveGraphicDatas)
        {
            // An empty list fails the check with the same missing-timestamp message as a zero
            // timestamp.
            if (waveGraphicDatas.Count == 0)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgErrNotTimeStamp, Application.Current.MainWindow);
                return false;
            }

            List<string> parameterNameList = new List<string>();

            // Check timestamp is 0.
            foreach (WaveGraphicData waveGraphicData in waveGraphicDatas)
            {
                // Any data set with a zero TimeStamp makes the check fail; display names are
                // collected without duplicates, but only whether the list is non-empty decides the
                // result.
                if (waveGraphicData.TimeStamp == 0)
                {
                    if (!parameterNameList.Contains(waveGraphicData.DisplayName))
                    {
                        parameterNameList.Add(waveGraphicData.DisplayName);
                    }
                }
            }

            if (parameterNameList.Count > 0)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgErrNotTimeStamp, Application.Current.MainWindow);
                return false;
            }

            // The earliest amp measurement time is the common start against which every data set's
            // end is measured.
            ulong minTimestamp = waveGraphicDatas.Select(x => x.AmpMeasurementTime).Min();

            foreach (WaveGraphicData waveGraphicData in waveGraphicDatas)
            {
                // A data set ends SamplingCycle × (samples in its first channel − 1) after its own
                // start; with start 2000, earliest start 1000, cycle 100 and 11 samples, the end
                // lies 1000 + 1000 = 2000 after the earliest start.
                long lastTime =
                    waveGraphicData.WaveGraphicParameter.BootParameter.SamplingCycle *
                        (waveGraphicData.DataList.First().Value.Count - 1);
                // The span is computed in signed long and then compared as ulong against
                // 16384000000000; a larger span for any data set fails with the out-of-range
                // message.
                if (((ulong)((long)waveGraphicData.AmpMeasurementTime + lastTime - (long)minTimestamp))
                    > 16384000000000UL)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgErrOverTimeStampRange, Application.Current.MainWindow);
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Counts the visible items of one tab and collects the distinct (code, item name) pairs
        /// that have their own analog Y axis.
        /// </summary>
        private void GetGraphTargetInfo(int index, out int analogCount, out int digitalCount, out List<Tuple<int, string>> yAxes)
        {
            analogCount = 0;
            digitalCount = 0;
            yAxes = new List<Tuple<int, string>>();
            foreach (GraphTargetMeasureData item in GraphTargetMeasureDataList[index].Where(x => x.IsVisible))
            {
                WaveGraphItem welvarexManagerItem = WelvarexManager.Instance.GetWaveGraphItemDB(
                    item.WaveGraphicData.AmpProductId,
                    item.WaveGraphicData.WaveGraphicParameter.MotorType)
                    .Where(x => x.Id == item.Code)
                    .FirstOrDefault();

                if (!welvarexManagerItem.IsDigital)
                {
                    // An analog item is counted only when its name equals the display name the
                    // item database gives for its code; digital items are counted without this
                    // name check.
                    if (welvarexManagerItem.DisplayName == item.ItemName)
                    {
                        analogCount++;

                        var scaling = new Tuple<int, string>(item.Code, item.ItemName);

                        // Tuple equality compares the code and name values, so each pair is added
                        // once however many data sets share it.
                        if (!yAxes.Contains(scaling))
                        {
                            yAxes.Add(scaling);
                        }
                    }
                }
                else
                {
                    digitalCount++;
                }
            }
        }

        /// <summary>
        /// Adds one item per used channel of a data set; analogCount, digitalCount and yAxes are
        /// running totals passed by ref, so colors and the Y axis limit continue across repeated
        /// calls for the same tab.
        /// </summary>
        private void AddGraphTargetMeasureData(int index, WaveGraphicData waveGraphicData,
            ref int analogCount, ref int digitalCount, ref List<Tuple<int, string>> yAxes, bool isVisibleUpdate = true, bool isLatestAmpData = false)
        {
            WaveGraphicMeasurementParameter measureParameter = waveGraphicData.WaveGraphicParameter.MeasurementParameter;
            int channelNum = measureParameter.ChNum;
            bool checkDigitalCh = false;
            for (int j = 0; j < channelNum; j++)
            {
                // If "measureItem" is invalid, it is not the target of graph plot.
                if (!measureParameter.IsUsed(j)) continue;

                // Digital channels are only noted here; their items are built in the second loop
                // from the digital package's data types.
                if (measureParameter.IsDigitalCh(j))
                {
                    checkDigitalCh = true;
                    continue;
                }

                ushort measureItem = measureParameter.Channels[j];
                string itemName = WelvarexManager.Instance.GetWaveGraphicMeasurementItemName(waveGraphicData.AmpProductId,
                    measureItem,
                    waveGraphicData.Parameters,
                    waveGraphicData.WaveGraphicParameter.MotorType);
                // The color index is the running count modulo the color list size before
                // incrementing; with 8 colors and analogCount 9 the item gets color 1 and the
                // count becomes 10.
                Color lineColor = colorList[analogCount++ % colorList.Count].Color;
                bool isDigital = WelvarexManager.Instance.GetWaveGraphicMeasurementItemIsDegital(waveGraphicData.AmpProductId, measureItem);
                GraphTargetMeasureData newItem =
                    new GraphTargetMeasureData(waveGraphicData, measureItem, itemName, lineColor, isDigital);
                newItem.ReceiveLineBoldEventHander += ReceiveLineBoldEvent;
                newItem.ReceiveLineVisibleEventHander += ReceiveLineVisibleEvent;

                if (isVisibleUpdate)
                {
                    // For the latest data, an item whose (code, name) pair already has an axis is
                    // shown while the count stays within MaxMeasuredData; a new pair is hidden
                    // once 8 axes are in use, and otherwise takes an axis and is shown within the
                    // same limit.
                    if (waveGraphicData.IsLastest)
                    {
                        var scaling = new Tuple<int, string>(measureItem, itemName);
                        if (yAxes.Contains(scaling))
                        {
                            if (analogCount <= MaxMeasuredData)
                            {
                                newItem.IsVisible = true;
                            }
                        }
                        else if (yAxes.Count >= 8)
                        {
                            newItem.IsVisible = false;
                        }
                        else
                        {
                            yAxes.Add(scaling);
                            if (analogCount <= MaxMeasuredData)
                            {
                                newItem.IsVisible = true;
                            }
                        }
                    }
                    // File data is always shown when visibility is updated, overriding any hiding
                    // done above for the latest data.
                    if (waveGraphicData.Type == WaveGraphicData.DataType.File)
                    {
                        newItem.IsVisible = true;
                    }
                }
                // Items are added even when left hidden, so they still appear in the tab's item
                // list.
                newItem.IsLatestAmpData = isLatestAmpData;
                GraphTargetMeasureDataList[index].Add(newItem);
            }

            // If no digital is used, return to the caller here.
            if (!checkDigitalCh)
            {
                return;
            }

            // If any digital is used, process it.
            byte[] measureItems = waveGraphicData.WaveGraphicParameter.DigitalSignalPackageParameter.DataType;
            for (int j = 0; j < measureItems.Length; j++)
            {
                byte measureItem = measureItems[j];

                // Entries equal to 0xFF are skipped and get no item.
                if (measureItem == 0xFF)
                {

                    continue;
                }

                string itemName = WelvarexManager.Instance.GetWaveGraphicMeasurementItemName(waveGraphicData.AmpProductId,
                    measureItem,
                    waveGraphicData.Parameters,
                    waveGraphicData.WaveGraphicParameter.MotorType);
                // Digital colors use their own running count, so analog and digital items each
                // start their color sequence independently.
                Color lineColor = colorList[digitalCount++ % colorList.Count].Color;
                bool isDigital = WelvarexManager.Instance.GetWaveGraphicMeasurementItemIsDegital(waveGraphicData.AmpProductId, measureItem);
                GraphTargetMeasureData newItem = new GraphTargetMeasureData(waveGraphicData, measureItem, itemName, lineColor, isDigital);
                newItem.ReceiveLineBoldEventHander += ReceiveLineBoldEvent;
                newItem.ReceiveLineVisibleEventHander += ReceiveLineVisibleEvent;
                newItem.IsLatestAmpData = isLatestAmpData;
                if (isVisibleUpdate)
                {
                    // Digital items have no Y axis limit; latest or file data is shown while
                    // digitalCount stays within MaxMeasuredData.
                    if (waveGraphicData.IsLastest || waveGraphicData.Type == WaveGraphicData.DataType.File )
                    {
                        if (digitalCount <= MaxMeasuredData)
                        {
                            newItem.IsVisible = true;
                        }
                    }
                }
                GraphTargetMeasureDataList[index].Add(newItem);
            }
        }

        /// <summary>
        /// Removes items, and their lines, whose data set is no longer held by WelvarexManager,
        /// then refreshes every open tab's axes, ranges, layout and cursors.
        /// </summary>
        private void ClearGraphLine()
        {
            List<WaveGraphicData> currentWaveGraphicDatas = new List<WaveGraphicData>();
            foreach (WaveGraphicData waveData in Enumerable.Reverse(WelvarexManager.Instance.WaveGraphicDatas))
            {
                currentWaveGraphicDatas.Add(waveData);
            }

            List<WaveGraphicData>[] preTabWaveGraphicDatas = new List<WaveGraphicData>[MaximumWaveGraphDataLength];
            // Every slot gets the same de-duplicated list of current data sets; it is indexed by
            // tab number below, so it needs at least as many slots as GraphTargetMeasureDataList.
            for (int j = 0; j < MaximumWaveGraphDataLength; j++)
            {
                preTabWaveGraphicDatas[j] = new List<WaveGraphicData>();
                foreach (WaveGraphicData data in currentWaveGraphicDatas)
                {
                    if (!preTabWaveGraphicDatas[j].Contains(data))
                    {
                        preTabWaveGraphicDatas[j].Add(data);
                    }
                }
            }
            // Check outdated data and remove it
            for (int i = 0; i < GraphTargetMeasureDataList.Length; i++)
            {
                bool anyRemoved = false;
                // Walks backwards so RemoveAt does not shift the entries still to be checked.
                for (int j = GraphTargetMeasureDataList[i].Count - 1; j >= 0; j--)
                {
                    if (!preTabWaveGraphicDatas[i].Contains(GraphTargetMeasureDataList[i][j].WaveGraphicData))
                    {
                        DeleteLine(i,
                            GraphTargetMeasureDataList[i][j].Code,
                            GraphTargetMeasureDataList[i][j].ItemName,
                            GraphTargetMeasureDataList[i][j].IsDigital,
                            GraphTargetMeasureDataList[i][j].WaveGraphicData);
                        GraphTargetMeasureDataList[i].RemoveAt(j);
                        anyRemoved = true;
                    }
                }
                // Slots past the open tabs only lose their outdated items; plot refreshes run only
                // for tabs that exist in WaveGraphList.
                if (i < WaveGraphList.Count)
                {
                    // Axis cleanup runs after the lines are deleted so axes left without lines are
                    // removed before the ranges are recalculated.
                    DeleteNoLineAnalogAxis(i);
                    UpdateAxisRange(i);
                    WaveGraphList[i].PlotData.PlotModel.InvalidatePlot(true);
                    WaveGraphList[i].DigitalPlotData.PlotModel.InvalidatePlot(true);
                    WaveGraphList[i].UpdateGraphLayout();
                    WaveGraphList[i].PlotData.UpdateCursolValues();
                    WaveGraphList[i].UpdatedYAxis();
                    if (anyRemoved)
                    {
                        // ラインが削除されたら現状表示中のグラフのラインカラーを再割当てする
                        UpdateAutoColorAllocation(i);
                    }
                }
            }
        }

        /// <summary>
        /// Reassigns line colors on one tab so every item sharing a code gets the same color, taken
        /// in order of each code's first appearance and wrapping around the color list; codes A, B,
        /// A give both A items color 0 and B color 1.
        /// </summary>
        private void UpdateAutoColorAllocation(int tabIndex)
        {
            int colorListIndex = 0;
            foreach (IGrouping<ushort, GraphTargetMeasureData> grouping in
                GraphTargetMeasureDataList[tabIndex].GroupBy(i => i.Code))
            {
                foreach (GraphTargetMeasureData data in grouping)
                {
                    data.LineColor = colorList[colorListIndex % colorList.Count].Color;

                    string axisTag = WaveGraphItem.GetYAxisTag(data.Code, data.ItemName);
                    MultiLinearAxis targetAxis = WaveGraphList[tabIndex].PlotData.GetAxisY(axisTag);
                    // A Y axis found for the tag marks an analog item, whose axis and line are
                    // both recolored; without one the item is looked up on the digital plot by its
                    // digital line tag.
                    if (targetAxis != null)
                    {
                        WaveGraphList[tabIndex].PlotData.UpdateAxisY(axisTag, OxyColor.FromRgb(data.LineColor.R, data.LineColor.G, data.LineColor.B));
                        LineSeries line = WaveGraphList[tabIndex].PlotData.GetLine((string)targetAxis.Tag, data.WaveGraphicData.LineTag);
                        if (line != null)
                        {
                            // The line color is built from RGB only, so the item color's alpha is
                            // not applied to the plot.
                            line.Color = OxyColor.FromRgb(data.LineColor.R, data.LineColor.G, data.LineColor.B);
                        }
                    }
                    else
                    {
                        // must be a digital item
                        LineSeries line = WaveGraphList[tabIndex].DigitalPlotData.GetLine(data.WaveGraphicData.GetDigitalDataLineTag(data.Code));
                        if (line != null)
                        {
                            line.Color = OxyColor.FromRgb(data.LineColor.R, data.LineColor.G, data.LineColor.B);
                        }
                    }
                }
                colorListIndex++;
            }
        }

        /// <summary>
        /// Applies an item's bold setting to its plotted line: the first tab whose list holds the
        /// sender is used, and senders found in no tab are ignored.
        /// </summary>
        private void ReceiveLineBoldEvent(object sender, ParameterArgs args)
        {
            GraphTargetMeasureData sendItem = sender as GraphTargetMeasureData;
            if (sendItem == null) return;
            int tabIndex = -1;
            for (int i = 0; i < GraphTargetMeasureDataList.Length; i++)
            {
                if (GraphTargetMeasureDataList[i].Contains(sendItem))
                {
                    tabIndex = i;
                    break;
                }
            }
            if (tabIndex == -1) return;

            if (sendItem.IsDigital)
            {
                WaveGraphList[tabIndex].DigitalPlotData.SetLineStrokeThickness(sendItem.IsBold ? 3 : 1,
                    WaveGraphList[tabIndex].DigitalPlotData.GetLine(sendItem.WaveGraphicData.GetDigitalDataLineTag(sendItem.Code)));
                WaveGraphList[tabIndex].DigitalPlotData.PlotModel.InvalidatePlot(true);
                return;
            }

            // Analog lines are located through their Y axis tag and the data's LineTag, and only
            // the analog plot is redrawn.
            string axisTag = WaveGraphItem.GetYAxisTag(sendItem.Code, sendItem.ItemName);
            WaveGraphList[tabIndex].PlotData.SetLineStrokeThickness(sendItem.IsBold ? 3 : 1,
                WaveGraphList[tabIndex].PlotData.GetLine(axisTag, sendItem.WaveGraphicData.LineTag));
            WaveGraphList[tabIndex].PlotData.PlotModel.InvalidatePlot(true);

        }
    }
}

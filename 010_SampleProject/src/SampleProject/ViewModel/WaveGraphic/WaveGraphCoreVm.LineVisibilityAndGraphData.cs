/*
 * Part of the wave graph view model that manages which measurement lines each graph tab shows and
 * keeps the plots in step. Each tab has a list in GraphTargetMeasureDataList and a graph item in
 * WaveGraphList at the same index, and most methods here take a tab index and change both
 * together. A line can be shown or hidden by a visibility event. The set of lines can be rebuilt
 * from a data selection or from the edit dialog, and the methods here can also remove data or
 * recolor a line. Every change enforces the same limits on visible digital lines, visible analog
 * lines and distinct analog axes. After a change the code prunes empty axes, redraws, and
 * refreshes axis ranges and cursor state.
 */
using ConetCommon;
using SolveRex;
using OxyPlot;
using OxyPlot.Axes;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using ColorDialog = System.Windows.Forms.ColorDialog;
using DialogResult = System.Windows.Forms.DialogResult;

namespace SampleProject.ViewModel.WaveGraphic
{
    public partial class WaveGraphCoreVm : PageVmBase
    {
        /// <summary>
        /// Runs after a target's IsVisible flag has already been flipped. It validates the new
        /// state and reverts the flag on failure. If the state is valid, it adds or removes the
        /// plot line and then refreshes the axes, trigger lines and cursors of the tab that owns
        /// the target.
        /// </summary>
        private void ReceiveLineVisibleEvent(object sender, ParameterArgs args)
        {
            if (!(sender is GraphTargetMeasureData graphTargetMeasureData))
            {
                return;
            }
            // Finds which tab's list holds this target instance. searchIndex always equals i, so
            // the first matching tab wins. If no tab holds it, the method returns without touching
            // any plot.
            int graphIndex = -1;
            int searchIndex = 0;
            for (int i = 0; i < GraphTargetMeasureDataList.Length; i++)
            {
                if (GraphTargetMeasureDataList[searchIndex].Contains(graphTargetMeasureData))
                {
                    graphIndex = searchIndex;
                    break;
                }
                searchIndex++;
            }
            if (graphIndex == -1)
            {
                return;
            }
            if (graphTargetMeasureData.IsVisible)
            {
                // The target is already marked visible here, so the visible set below includes it.
                // If trigger-time mode cannot handle that set, the flag is set back to false and
                // nothing is drawn.
                if (WaveGraphList[GraphTabIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
                {
                    List<WaveGraphicData> visibleDataList = GraphTargetMeasureDataList[graphIndex].Where((GraphTargetMeasureData x) => x.IsVisible).Select((GraphTargetMeasureData x) => x.WaveGraphicData).ToList();
                    if (!CanTriggerTimeMode(visibleDataList))
                    {
                        graphTargetMeasureData.IsVisible = false;
                        return;
                    }
                }
                if (graphTargetMeasureData.IsDigital)
                {
                    // The count includes the target just enabled, so a count above MaxMeasuredData
                    // means this target is the one that broke the limit. It is hidden again after
                    // the error message.
                    if ((from x in GraphTargetMeasureDataList[graphIndex]
                        where x.IsVisible && x.IsDigital
                        select x).Count() > MaxMeasuredData)
                    {
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgMsgExceedsDigitalData, Application.Current.MainWindow);
                        graphTargetMeasureData.IsVisible = false;
                        return;
                    }
                    // In cycle-time mode the line is drawn directly. In trigger-time mode nothing
                    // is drawn here; the line appears later through
                    // DrawLineToGraphFromSelectedSubject near the end of the method.
                    if (WaveGraphList[GraphTabIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.CycleTime)
                    {
                        DrawLineToDigitalGraph(graphIndex, graphTargetMeasureData);
                    }
                }
                else
                {
                    if ((from x in GraphTargetMeasureDataList[graphIndex]
                        where x.IsVisible && !x.IsDigital
                        select x).Count() > MaxMeasuredData)
                    {
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgAddErrorAnalogMaxForItem, Application.Current.MainWindow);
                        graphTargetMeasureData.IsVisible = false;
                        return;
                    }
                    // Builds the distinct analog axis keys from every visible analog target,
                    // including the new one. Tuple compares by value, so two targets with the same
                    // Code and ItemName share one key. For example, visible targets (1,"A"),
                    // (1,"A"), (2,"B") give 2 keys.
                    List<Tuple<int, string>> axisKeys = new List<Tuple<int, string>>();
                    foreach (GraphTargetMeasureData target in GraphTargetMeasureDataList[graphIndex])
                    {
                        if (!target.IsDigital && target.IsVisible)
                        {
                            Tuple<int, string> axisKey = new Tuple<int, string>(target.Code, target.ItemName);
                            if (!axisKeys.Contains(axisKey))
                            {
                                axisKeys.Add(axisKey);
                            }
                        }
                    }
                    // More than 8 distinct analog (Code, ItemName) axes are refused, and the new
                    // target is hidden again.
                    if (axisKeys.Count() > 8)
                    {
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgAddErrorAnalogMaxForAxis, Application.Current.MainWindow);
                        graphTargetMeasureData.IsVisible = false;
                        return;
                    }
                    if (WaveGraphList[GraphTabIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.CycleTime)
                    {
                        // The WPF Color is converted to an OxyColor with its alpha kept. The line
                        // is drawn with the target's bold and visible settings.
                        DrawLineToAnalogGraph(graphIndex, graphTargetMeasureData.Code, graphTargetMeasureData.ItemName, graphTargetMeasureData.WaveGraphicData, OxyColor.FromArgb(graphTargetMeasureData.LineColor.A, graphTargetMeasureData.LineColor.R, graphTargetMeasureData.LineColor.G, graphTargetMeasureData.LineColor.B), graphTargetMeasureData.IsBold, graphTargetMeasureData.IsVisible, 0uL, graphTargetMeasureData.IsDigital);
                    }
                }
            }
            else
            {
                // Hiding is checked the same way. The set of lines still visible must remain valid
                // for trigger-time mode, or else the flag is restored to true and the line stays
                // drawn.
                if (WaveGraphList[GraphTabIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
                {
                    List<WaveGraphicData> remainingDataList = GraphTargetMeasureDataList[graphIndex].Where((GraphTargetMeasureData x) => x.IsVisible).Select((GraphTargetMeasureData x) => x.WaveGraphicData).ToList();
                    if (!CanTriggerTimeMode(remainingDataList))
                    {
                        graphTargetMeasureData.IsVisible = true;
                        return;
                    }
                }
                if (graphTargetMeasureData.IsDigital)
                {
                    // Before the digital line is deleted, the digital X axis's current actual
                    // range is stored in XValueBackUp under the data's LineTag. The entry is
                    // created with the AxisRangeInfo(false, 0, 1) constructor values if it is
                    // missing, and then overwritten.
                    if (!WaveGraphList[graphIndex].XValueBackUp.ContainsKey(graphTargetMeasureData.WaveGraphicData.LineTag))
                    {
                        WaveGraphList[graphIndex].XValueBackUp.Add(graphTargetMeasureData.WaveGraphicData.LineTag, new WaveGraphicMeasurementGraphItem.AxisRangeInfo(false, 0d, 1d));
                    }
                    Axis axisX = WaveGraphList[graphIndex].DigitalPlotData.GetAxisX();
                    WaveGraphList[graphIndex].XValueBackUp[graphTargetMeasureData.WaveGraphicData.LineTag].Minimum = axisX.ActualMinimum;
                    WaveGraphList[graphIndex].XValueBackUp[graphTargetMeasureData.WaveGraphicData.LineTag].Maximum = axisX.ActualMaximum;
                    WaveGraphList[graphIndex].DigitalPlotData.DeleteLine(graphTargetMeasureData.WaveGraphicData.GetDigitalDataLineTag(graphTargetMeasureData.Code));
                }
                else
                {
                    // For an analog line, the Y axis is looked up by the tag built from Code and
                    // ItemName. Its current actual range is copied into the target's own
                    // YValueBackUp, but only when that axis exists.
                    string yAxisTag = WaveGraphItem.GetYAxisTag(graphTargetMeasureData.Code, graphTargetMeasureData.ItemName);
                    MultiLinearAxis multiLinearAxis = WaveGraphList[graphIndex].PlotData.GetAxisY(yAxisTag);
                    if (multiLinearAxis != null)
                    {
                        if (graphTargetMeasureData.YValueBackUp == null)
                        {
                            graphTargetMeasureData.YValueBackUp = new WaveGraphicMeasurementGraphItem.AxisRangeInfo(false, 0d, 1d);
                        }
                        graphTargetMeasureData.YValueBackUp.Minimum = ((Axis)multiLinearAxis).ActualMinimum;
                        graphTargetMeasureData.YValueBackUp.Maximum = ((Axis)multiLinearAxis).ActualMaximum;
                    }
                    // The analog X range goes into the same LineTag-keyed XValueBackUp dictionary
                    // as the digital case. Here the X axis is null-checked before it is read.
                    if (!WaveGraphList[graphIndex].XValueBackUp.ContainsKey(graphTargetMeasureData.WaveGraphicData.LineTag))
                    {
                        WaveGraphList[graphIndex].XValueBackUp.Add(graphTargetMeasureData.WaveGraphicData.LineTag, new WaveGraphicMeasurementGraphItem.AxisRangeInfo(false, 0d, 1d));
                    }
                    Axis axisX2 = WaveGraphList[graphIndex].PlotData.GetAxisX();
                    if (axisX2 != null)
                    {
                        WaveGraphList[graphIndex].XValueBackUp[graphTargetMeasureData.WaveGraphicData.LineTag].Minimum = axisX2.ActualMinimum;
                        WaveGraphList[graphIndex].XValueBackUp[graphTargetMeasureData.WaveGraphicData.LineTag].Maximum = axisX2.ActualMaximum;
                    }
                    // The line is removed from its Y axis group. Empty axes are cleaned up
                    // afterwards by DeleteNoLineAnalogAxis.
                    WaveGraphList[graphIndex].PlotData.DeleteLine(yAxisTag, graphTargetMeasureData.WaveGraphicData.LineTag);
                }
            }
            // Runs for both show and hide. Axes left without lines are removed. The Y axis for
            // this Code and ItemName is then recolored to the first still-visible target in that
            // group, using opaque RGB. If none is left visible, the axis color is not touched.
            DeleteNoLineAnalogAxis(graphIndex);
            GraphTargetMeasureData graphTargetMeasureData2 = GraphTargetMeasureDataList[graphIndex].Where((GraphTargetMeasureData i) => i.Code == graphTargetMeasureData.Code && i.ItemName == graphTargetMeasureData.ItemName && i.IsVisible).FirstOrDefault();
            if (graphTargetMeasureData2 != null)
            {
                string yAxisTag2 = WaveGraphItem.GetYAxisTag(graphTargetMeasureData.Code, graphTargetMeasureData.ItemName);
                OxyColor color = OxyColor.FromRgb(graphTargetMeasureData2.LineColor.R, graphTargetMeasureData2.LineColor.G, graphTargetMeasureData2.LineColor.B);
                WaveGraphList[graphIndex].PlotData.UpdateAxisY(yAxisTag2, color);
            }
            // Trigger lines on both plots are always cleared. In trigger-time mode the lines are
            // then redrawn from the current selection, which is also how a newly shown
            // trigger-time line gets drawn.
            WaveGraphList[graphIndex].PlotData.RemoveAllTriggerLine();
            WaveGraphList[graphIndex].DigitalPlotData.RemoveAllTriggerLine();
            if (WaveGraphList[graphIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime)
            {
                DrawLineToGraphFromSelectedSubject(graphIndex);
            }
            // Ranges are updated before the plots are invalidated. The X axes are then reset, and
            // the layout, cursor values and bound properties are refreshed in that order.
            UpdateAxisRange(graphIndex);
            WaveGraphList[graphIndex].PlotData.PlotModel.InvalidatePlot(updateData: true);
            WaveGraphList[graphIndex].DigitalPlotData.PlotModel.InvalidatePlot(updateData: true);
            WaveGraphList[graphIndex].PlotData.GetAxisX().Reset();
            WaveGraphList[graphIndex].DigitalPlotData.GetAxisX().Reset();
            WaveGraphList[graphIndex].UpdateGraphLayout();
            WaveGraphList[graphIndex].PlotData.UpdateCursolValues();
            OnPropertyChanged(() => CursorMax);
            OnPropertyChanged(() => IsEnableCursor);
            WaveGraphList[graphIndex].UpdatedYAxis();
            UpdateGraphRanges();
        }

        /// <summary>
        /// Removes every target in tab index whose WaveGraphicData is in the given list, together
        /// with its plot line. Each data item may match several targets, for example one per Code.
        /// Afterwards empty axes are pruned and the tab is redrawn.
        /// </summary>
        private void DeleteWaveGraphData(int index, List<WaveGraphicData> waveGraphicDataList)
        {
            foreach (WaveGraphicData wg in waveGraphicDataList)
            {
                // The matches are copied with ToList, so removing targets inside the loop does not
                // change the sequence being enumerated.
                foreach (GraphTargetMeasureData target in Enumerable.ToList(from don in GraphTargetMeasureDataList[index]
                    where object.Equals(don.WaveGraphicData, wg)
                    select don))
                {
                    int position = GraphTargetMeasureDataList[index].IndexOf(target);
                    if (position >= 0)
                    {
                        // The line is deleted using the target's Code, ItemName, IsDigital and
                        // data before the target leaves the list. DeleteLine needs those values to
                        // find the line.
                        DeleteLine(index, GraphTargetMeasureDataList[index][position].Code, GraphTargetMeasureDataList[index][position].ItemName, GraphTargetMeasureDataList[index][position].IsDigital, GraphTargetMeasureDataList[index][position].WaveGraphicData);
                        GraphTargetMeasureDataList[index].Remove(target);
                    }
                }
            }
            DeleteNoLineAnalogAxis(index);
            DrawLineToGraphFromSelectedSubject(index);
            WaveGraphList[index].UpdatedYAxis();
        }

        /// <summary>
        /// Rebuilds the current tab's targets so they match graphVisibleDataList. Targets whose
        /// data is no longer listed are removed along with their lines. Targets that survive keep
        /// their settings, and only data that is new to the tab gets a fresh target. Visibility
        /// limits are then reapplied and the graph is redrawn.
        /// </summary>
        private void UpdateGraphData(List<WaveGraphicData> graphVisibleDataList, WaveGraphicData tempData)
        {
            // Records whether both plots were empty before the rebuild. This decides later whether
            // the cursor state must be reset for the first lines.
            bool wasEmpty = WaveGraphList[GraphTabIndex].PlotData.WaveCount == 0 && WaveGraphList[GraphTabIndex].DigitalPlotData.WaveCount == 0;
            // Iterating backwards lets RemoveAt drop an entry without shifting the indices that
            // are still to be visited.
            for (int index = GraphTargetMeasureDataList[GraphTabIndex].Count - 1; index >= 0; index--)
            {
                if (!graphVisibleDataList.Contains(GraphTargetMeasureDataList[GraphTabIndex][index].WaveGraphicData))
                {
                    DeleteLine(GraphTabIndex, GraphTargetMeasureDataList[GraphTabIndex][index].Code, GraphTargetMeasureDataList[GraphTabIndex][index].ItemName, GraphTargetMeasureDataList[GraphTabIndex][index].IsDigital, GraphTargetMeasureDataList[GraphTabIndex][index].WaveGraphicData);
                    GraphTargetMeasureDataList[GraphTabIndex].RemoveAt(index);
                }
            }
            // The visible counts and line color are taken after the removals, so they describe
            // only the surviving targets. They are passed by ref to AddGraphTargetMeasureData,
            // which can advance them as new targets are added.
            GetGraphTargetInfo(GraphTabIndex, out var before_visible_count, out var before_visible_digital_count, out var beforeLineColor);
            // The list is snapshotted and then cleared so it can be refilled in the order of
            // graphVisibleDataList. Existing target objects are reused from the snapshot.
            List<GraphTargetMeasureData> previousList = GraphTargetMeasureDataList[GraphTabIndex].ToList();
            GraphTargetMeasureDataList[GraphTabIndex].Clear();
            // When the list is empty, or its first element is tempData, nothing is added back and
            // the tab ends up with no targets.
            if (graphVisibleDataList.Count > 0 && graphVisibleDataList[0] != tempData)
            {
                foreach (WaveGraphicData item in graphVisibleDataList)
                {
                    IEnumerable<GraphTargetMeasureData> existingTargets = previousList.Where((GraphTargetMeasureData x) => x.WaveGraphicData == item);
                    if (existingTargets.Any())
                    {
                        foreach (GraphTargetMeasureData existing in existingTargets)
                        {
                            GraphTargetMeasureDataList[GraphTabIndex].Add(existing);
                        }
                    }
                    else
                    {
                        AddGraphTargetMeasureData(GraphTabIndex, item, ref before_visible_count, ref before_visible_digital_count, ref beforeLineColor, isVisibleUpdate: false, item.IsLastest);
                    }
                }
            }
            UpdateAutoColorAllocation(GraphTabIndex);
            int analogCount = 0;
            int digitalCount = 0;
            List<int> analogCodes = new List<int>();
            // Visibility is reassigned in list order. Targets with Code 255 are left unchanged.
            // Digital targets are shown until MaxMeasuredData of them are visible. Analog targets
            // are shown until MaxMeasuredData are visible, and at most 8 distinct Codes are
            // allowed. For example, when the count cap is not reached, analog Codes 1,1,2,…,9 show
            // both 1s and Codes 2 through 8, and hide Code 9.
            foreach (GraphTargetMeasureData target in GraphTargetMeasureDataList[GraphTabIndex])
            {
                if (target.Code == 255)
                {
                    continue;
                }
                if (target.IsDigital)
                {
                    if (digitalCount < MaxMeasuredData)
                    {
                        target.IsVisible = true;
                        digitalCount++;
                    }
                    else
                    {
                        target.IsVisible = false;
                    }
                    continue;
                }
                if (analogCount >= MaxMeasuredData)
                {
                    target.IsVisible = false;
                    continue;
                }
                // A Code that already has an axis slot may add more lines without using up another
                // slot.
                if (analogCodes.Contains(target.Code))
                {
                    target.IsVisible = true;
                    analogCount++;
                    continue;
                }
                if (analogCodes.Count >= 8)
                {
                    target.IsVisible = false;
                    continue;
                }
                analogCodes.Add(target.Code);
                target.IsVisible = true;
                analogCount++;
            }
            DeleteNoLineAnalogAxis(GraphTabIndex);
            DrawLineToGraphFromSelectedSubject(GraphTabIndex);
            WaveGraphList[GraphTabIndex].ResetViewRangeCommand.Execute(null);
            // Runs only when the rebuild moved the graph from no waves to some. The cursor backups
            // of both plots are then reset, IsCheckedLineCursol is reassigned to itself, and the
            // cursor values are recomputed.
            if (wasEmpty && (WaveGraphList[GraphTabIndex].PlotData.WaveCount > 0 || WaveGraphList[GraphTabIndex].DigitalPlotData.WaveCount > 0))
            {
                WaveGraphList[GraphTabIndex].PlotData.ResetCursorBackup();
                WaveGraphList[GraphTabIndex].DigitalPlotData.ResetCursorBackup();
                WaveGraphList[GraphTabIndex].PlotData.IsCheckedLineCursol = WaveGraphList[GraphTabIndex].PlotData.IsCheckedLineCursol;
                WaveGraphList[GraphTabIndex].DigitalPlotData.IsCheckedLineCursol = WaveGraphList[GraphTabIndex].DigitalPlotData.IsCheckedLineCursol;
                WaveGraph.PlotData.UpdateCursolValues();
            }
            WaveGraphList[GraphTabIndex].UpdatedYAxis();
            OnPropertyChanged(() => IsEnableCursor);
        }

        /// <summary>
        /// Opens the measurement selection dialog for the current tab. When the dialog is
        /// confirmed, the tab is rebuilt from the chosen data in the same way as UpdateGraphData,
        /// and any open stabilization-time dialog and the line cursor are updated.
        /// </summary>
        private void ExecuteEditGraphDataCommand()
        {
            WaveGraphicData waveGraphicData = null;
            string lineNameForDigital = string.Empty;
            List<WaveGraphicData> allDataList = new List<WaveGraphicData>();
            // All data is offered in reverse of the manager's order. The current selection lists
            // each WaveGraphicData once, in the order its first target appears in the tab.
            foreach (WaveGraphicData data in Enumerable.Reverse(PanatermManager.Instance.WaveGraphicDatas))
            {
                allDataList.Add(data);
            }
            List<WaveGraphicData> selectedDataList = new List<WaveGraphicData>();
            foreach (GraphTargetMeasureData target in GraphTargetMeasureDataList[GraphTabIndex])
            {
                if (!selectedDataList.Contains(target.WaveGraphicData))
                {
                    selectedDataList.Add(target.WaveGraphicData);
                }
            }
            if (lineNameForDigital.Equals(string.Empty) && waveGraphicData != null)
            {
                selectedDataList.Add(waveGraphicData);
                lineNameForDigital = waveGraphicData.LineTag;
            }
            // selectedDataList is read again after the dialog closes and drives the whole rebuild
            // below.
            MeasurementGraphSelectDialogVm measurementGraphSelectDialogVm = new MeasurementGraphSelectDialogVm(allDataList, selectedDataList, lineNameForDigital);
            GetMainWindowVm()?.ShowDialogWindow(measurementGraphSelectDialogVm);
            if (!measurementGraphSelectDialogVm.DialogResult)
            {
                return;
            }
            // A selection that trigger-time mode cannot show is dropped silently, and the tab
            // stays unchanged.
            if (WaveGraphList[GraphTabIndex].XAxisType == WaveGraphicMeasurementGraphItem.XAxisTypeEnum.TriggerTime && !CanTriggerTimeMode(selectedDataList))
            {
                return;
            }
            bool wasEmpty = WaveGraphList[GraphTabIndex].PlotData.WaveCount == 0 && WaveGraphList[GraphTabIndex].DigitalPlotData.WaveCount == 0;
            for (int index = GraphTargetMeasureDataList[GraphTabIndex].Count - 1; index >= 0; index--)
            {
                if (!selectedDataList.Contains(GraphTargetMeasureDataList[GraphTabIndex][index].WaveGraphicData))
                {
                    DeleteLine(GraphTabIndex, GraphTargetMeasureDataList[GraphTabIndex][index].Code, GraphTargetMeasureDataList[GraphTabIndex][index].ItemName, GraphTargetMeasureDataList[GraphTabIndex][index].IsDigital, GraphTargetMeasureDataList[GraphTabIndex][index].WaveGraphicData);
                    GraphTargetMeasureDataList[GraphTabIndex].RemoveAt(index);
                }
            }
            GetGraphTargetInfo(GraphTabIndex, out var before_visible_count, out var before_visible_digital_count, out var beforeLineColor);
            List<GraphTargetMeasureData> previousList = GraphTargetMeasureDataList[GraphTabIndex].ToList();
            GraphTargetMeasureDataList[GraphTabIndex].Clear();
            if (selectedDataList.Count > 0 && selectedDataList[0] != waveGraphicData)
            {
                foreach (WaveGraphicData data in selectedDataList)
                {
                    IEnumerable<GraphTargetMeasureData> existingTargets = previousList.Where((GraphTargetMeasureData x) => x.WaveGraphicData == data);
                    if (existingTargets.Any())
                    {
                        foreach (GraphTargetMeasureData existing in existingTargets)
                        {
                            GraphTargetMeasureDataList[GraphTabIndex].Add(existing);
                        }
                    }
                    else
                    {
                        AddGraphTargetMeasureData(GraphTabIndex, data, ref before_visible_count, ref before_visible_digital_count, ref beforeLineColor, isVisibleUpdate: false, data.IsLastest);
                    }
                }
            }
            UpdateAutoColorAllocation(GraphTabIndex);
            int analogCount = 0;
            int digitalCount = 0;
            List<int> analogCodes = new List<int>();
            foreach (GraphTargetMeasureData target in GraphTargetMeasureDataList[GraphTabIndex])
            {
                if (target.Code == 255)
                {
                    continue;
                }
                if (target.IsDigital)
                {
                    if (digitalCount < MaxMeasuredData)
                    {
                        target.IsVisible = true;
                        digitalCount++;
                    }
                    else
                    {
                        target.IsVisible = false;
                    }
                    continue;
                }
                if (analogCount >= MaxMeasuredData)
                {
                    target.IsVisible = false;
                    continue;
                }
                if (analogCodes.Contains(target.Code))
                {
                    target.IsVisible = true;
                    analogCount++;
                    continue;
                }
                if (analogCodes.Count >= 8)
                {
                    target.IsVisible = false;
                    continue;
                }
                analogCodes.Add(target.Code);
                target.IsVisible = true;
                analogCount++;
            }
            DeleteNoLineAnalogAxis(GraphTabIndex);
            DrawLineToGraphFromSelectedSubject(GraphTabIndex);
            if (wasEmpty && (WaveGraphList[GraphTabIndex].PlotData.WaveCount > 0 || WaveGraphList[GraphTabIndex].DigitalPlotData.WaveCount > 0))
            {
                WaveGraphList[GraphTabIndex].PlotData.ResetCursorBackup();
                WaveGraphList[GraphTabIndex].DigitalPlotData.ResetCursorBackup();
                WaveGraphList[GraphTabIndex].PlotData.IsCheckedLineCursol = WaveGraphList[GraphTabIndex].PlotData.IsCheckedLineCursol;
                WaveGraphList[GraphTabIndex].DigitalPlotData.IsCheckedLineCursol = WaveGraphList[GraphTabIndex].DigitalPlotData.IsCheckedLineCursol;
                WaveGraphList[GraphTabIndex].PlotData.UpdateCursolValues();
            }
            WaveGraphList[GraphTabIndex].UpdatedYAxis();
            OnPropertyChanged(() => IsEnableCursor);
            // If the stabilization-time dialog is open, its settings are rerun while the active
            // tab still has targets. Otherwise the cursor handler is unsubscribed before the
            // dialog is closed.
            if (IsOpenedStabilizationTimeDialog())
            {
                if (ActivaTabGraphTargetMeasureData.Count > 0)
                {
                    ExecuteSettingStabilizationTimeCommand();
                }
                else
                {
                    stabilizationTimeDialogVm.VisibleCursol -= ExecuteVisibleCursol;
                    stabilizationTimeDialogVm.CloseDialogWindow(stabilizationTimeDialogVm);
                }
            }
            // The line cursor is forced off when the tab has no targets. If it stays on, a cursor
            // position update is raised; if it is off, the cursor values shown are cleared.
            IsCheckedLineCursol = GraphTargetMeasureDataList[GraphTabIndex].Count != 0 && IsCheckedLineCursol;
            if (IsCheckedLineCursol)
            {
                WaveGraphList[GraphTabIndex].PlotData.UpdateCursorPositionEvent?.Invoke();
            }
            else
            {
                WaveGraphList[GraphTabIndex].CursolValues.Clear();
            }
            UpdateGraphRanges();
        }

        /// <summary>
        /// Replaces any open parameter compare dialog with a new modeless one. The lock means that
        /// concurrent calls close and create the dialog one at a time.
        /// </summary>
        private void ExecuteConfirmParameterCommand()
        {
            lock (paramCompareWindowLock)
            {
                CloseParameterCompareDialog();
                (string, string, string, string) backupComboItems = ((GetMainWindowVm() == null) ? (null, null, null, null) : GetMainWindowVm().BackupComboItems);
                // The third argument is true when waveGraphMode is not the enum's default value.
                parameterCompareDialog = new ParameterCompareDialogVm(PanatermManager.Instance.WaveGraphicDatas, backupComboItems, waveGraphMode != default(WaveGraphMode))
                {
                    IsModeless = true
                };
                MainWindowVm mainWindowVm = GetMainWindowVm();
                if (mainWindowVm != null)
                {
                    mainWindowVm.ShowDialogWindow(parameterCompareDialog);
                }
            }
        }

        /// <summary>
        /// Lets the user pick a new color for one target's line. The color is applied to the cursor
        /// item, to the plot line and, for analog lines, possibly to the Y axis.
        /// </summary>
        private void ExecuteSelectLineColorCommand(object param)
        {
            if (!(param is GraphTargetMeasureData graphTargetMeasureData))
            {
                return;
            }
            // The owning tab is found the same way as in ReceiveLineVisibleEvent, and the method
            // stops if no tab holds the target.
            int graphIndex = -1;
            int searchIndex = 0;
            for (int i = 0; i < GraphTargetMeasureDataList.Length; i++)
            {
                if (GraphTargetMeasureDataList[searchIndex].Contains(graphTargetMeasureData))
                {
                    graphIndex = searchIndex;
                    break;
                }
                searchIndex++;
            }
            if (graphIndex == -1)
            {
                return;
            }
            ColorDialog initialDialog = new ColorDialog
            {
                Color = System.Drawing.Color.FromArgb(graphTargetMeasureData.LineColor.A, graphTargetMeasureData.LineColor.R, graphTargetMeasureData.LineColor.G, graphTargetMeasureData.LineColor.B)
            };
            // The plot's palette is loaded into the dialog's custom colors. WinForms expects each
            // entry as an int laid out 0x00BBGGRR. For example, pure red (R=255) becomes 255, and
            // pure blue (B=255) becomes 255<<16 = 16711680.
            int[] customColors = new int[WaveGraphList[graphIndex].PlotData.ColorList.Count];
            int colorIndex = 0;
            for (int j = 0; j < WaveGraphList[graphIndex].PlotData.ColorList.Count; j++)
            {
                Color color = WaveGraphList[graphIndex].PlotData.ColorList[j].Color;
                customColors[colorIndex] = (color.B << 16) + (color.G << 8) + color.R;
                colorIndex++;
            }
            initialDialog.CustomColors = customColors;
            ColorDialog colorDialog = initialDialog;
            // Cancelling the dialog leaves everything unchanged.
            if (colorDialog.ShowDialog() != DialogResult.OK)
            {
                return;
            }
            // The chosen color is stored fully opaque, whatever alpha the dialog returns.
            graphTargetMeasureData.LineColor = Color.FromArgb(byte.MaxValue, colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B);
            WaveGraphList[graphIndex].UpdateCursorItemColor(graphTargetMeasureData.DataName, graphTargetMeasureData.ItemName, new SolidColorBrush(graphTargetMeasureData.LineColor));
            if (graphTargetMeasureData.IsDigital)
            {
                // Digital lines are found by the data's digital line tag for this Code, and only
                // the digital plot is redrawn.
                WaveGraphList[graphIndex].DigitalPlotData.SetLineColor(graphTargetMeasureData.LineColor, WaveGraphList[graphIndex].DigitalPlotData.GetLine(graphTargetMeasureData.WaveGraphicData.GetDigitalDataLineTag(graphTargetMeasureData.Code)));
                WaveGraphList[graphIndex].DigitalPlotData.PlotModel.InvalidatePlot(updateData: true);
            }
            else
            {
                string yAxisTag = WaveGraphItem.GetYAxisTag(graphTargetMeasureData.Code, graphTargetMeasureData.ItemName);
                WaveGraphList[graphIndex].PlotData.SetLineColor(graphTargetMeasureData.LineColor, WaveGraphList[graphIndex].PlotData.GetLine(yAxisTag, graphTargetMeasureData.WaveGraphicData.LineTag));
                // The Y axis takes its color from the first visible target with the same Code and
                // ItemName. The axis is recolored only when this target holds that first place. A
                // hidden target has IndexOf -1, so it never recolors the axis.
                List<GraphTargetMeasureData> sameAxisTargets = GraphTargetMeasureDataList[GraphTabIndex].Where((GraphTargetMeasureData x) => x.Code == graphTargetMeasureData.Code && x.ItemName == graphTargetMeasureData.ItemName && x.IsVisible).ToList();
                if (sameAxisTargets.IndexOf(graphTargetMeasureData) == 0)
                {
                    WaveGraphList[graphIndex].PlotData.UpdateAxisY(yAxisTag, OxyColor.FromRgb(graphTargetMeasureData.LineColor.R, graphTargetMeasureData.LineColor.G, graphTargetMeasureData.LineColor.B));
                }
                WaveGraphList[graphIndex].PlotData.PlotModel.InvalidatePlot(updateData: true);
            }
        }
    }
}

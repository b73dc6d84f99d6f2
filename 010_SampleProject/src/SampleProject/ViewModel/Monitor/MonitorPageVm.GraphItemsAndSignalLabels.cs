/*
 * Shades a plot with alarm or offline intervals, turns a user's axis drag into a slider value
 * (online monitoring) or a file sample position (replay), and sets which signal-label kind every
 * monitor item shows. It also keeps the digital timing-chart selections in step between the page
 * and the selected amp, and rebuilds the table-style monitor grid from the enabled monitor pins of
 * the current amp list. AxisDragged unhooks itself from the status chart and every digital timing
 * chart while it changes state, then hooks itself back on. Init sets up each edit device, then
 * picks either the selected amp or file-player mode, and only then builds the grid. The grid build
 * ends by raising notifications and invoking a view-supplied action that rebuilds the columns.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows;
using OxyPlot;
using OxyPlot.Annotations;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Device;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.View.Monitor;
using SampleProject.ViewModel.Common;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// Monitor画面のデータコンテキスト
    /// </summary>
    public partial class MonitorPageVm : PageVmBase, IDisposable
    {
        #region Function

        /// <summary>
        /// 波形にサーボアンプの状態を反映する
        /// </summary>
        /// <param name="plotModel">波形描画情報</param>
        /// <param name="isAlarm">表示状態リストがアラーム状態であるか</param>
        private void UpdateGraphAmpState(PlotModel plotModel, bool isAlarm)
        {
            // With no selected amp there is no measured data to shade, so no annotations are
            // added.
            if (SelectedAmp == null) { return; }

            // isAlarm picks the alarm term list; otherwise the offline term list is used. Each
            // term gives an X span through StartValue and EndValue.
            var ampStateList = isAlarm ? SelectedAmp.MonitorMeasuredData.AlarmTermList : SelectedAmp.MonitorMeasuredData.OfflineTermList;

            if(ampStateList.Count == 0) { return; }

            // The tag string marks which of the two kinds each band is among the plot's
            // annotations.
            var layerName = isAlarm ? "AlarmState" : "OnlineState";

            // Keeps only terms that overlap the visible X range, meaning they end at or after its
            // minimum and start at or before its maximum. Example: with a visible range of
            // 100..200, a term of 50..120 is kept and a term of 210..300 is dropped. The bounds
            // are cast to uint, so fractions are truncated (150.9 becomes 150).
            foreach (var term in ampStateList.Where(x => (uint)plotModel.Axes[0].ActualMinimum <= x.EndValue && x.StartValue <= (uint)plotModel.Axes[0].ActualMaximum))
            {
                // The rectangle spans the whole vertical range, with Y clipping off, no border and
                // transparent text. It sits below the series, so only the term's X span shows, as
                // a band behind the curves.
                var rct = new RectangleAnnotation()
                {
                    StrokeThickness = 0,
                    Layer = AnnotationLayer.BelowSeries,
                    ClipByYAxis = false,
                    MinimumY = double.MinValue,
                    MaximumY = double.MaxValue,
                    TextColor = OxyColor.FromArgb(0, 0, 0, 0),
                    MinimumX = term.StartValue,
                    Tag = layerName,
                    MaximumX = term.EndValue,
                };

                if (isAlarm)
                {
                    // Alarm band: red at alpha 0x50, so the waveform behind it stays readable.
                    rct.Fill = OxyColor.FromArgb(0x50, 0xd5, 0x00, 0x00);   
                }
                else
                {
                    // Offline band: opaque light grey. Because it sits below the series, the
                    // curves are still drawn on top of it.
                    rct.Fill = OxyColor.FromArgb(0xFF, 0xE0, 0xE0, 0xE0);
                }

                // Bands are only appended here; nothing in this method removes existing
                // annotations.
                plotModel.Annotations.Add(rct);
            }
        }

        /// <summary>
        /// 計測波形の表示状態注釈の更新
        /// </summary>
        private void UpdateGraphAnnotation()
        {
        }

        /// <summary>
        /// グラフ軸の表示範囲が変更された際に発生する
        /// </summary>
        private void AxisDragged(object sender, AxisChangedEventArgs e)
        {
            // Only Axis senders are handled; any other sender is ignored.
            if (!(sender is Axis axis)) { return; }

            // Online monitoring ignores axis changes during a slider drag or while measuring.
            if (SelectedMonitorType == MonitorTypes.OnlineMonitor)
            {
                if (isSliderDrag || IsMeasuring) { return; }
            }
            else
            {
                if (FilePlayStatus == FilePlayStatus.Play || FilePlayStatus == FilePlayStatus.Rewind || FilePlayStatus == FilePlayStatus.FastFoward) { return; }  // 再生中は操作不可、ラジオボタンクリックでスライダに値が入る
                // In file-player mode, changes that come from a slider drag are ignored as well.
                if (isSliderDrag) { return; }
            }

            // ViewMaximum is a non-public OxyPlot Axis property, read through reflection. It is
            // the right edge of the view after the drag. If the lookup fails, the event is
            // dropped.
            var propMaximum = axis.GetType().GetProperty("ViewMaximum", BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.GetProperty);
            if (propMaximum == null) { return; }

            var value = (double)propMaximum.GetValue(axis);
            // NaN means the axis has no view range set, so there is nothing to sync.
            if (double.IsNaN(value)) { return; }

            // The handler is detached from the status chart and from every digital timing chart
            // before the reset, slider or position updates below. This keeps axis changes they
            // cause from re-entering this handler. It is attached again at the end.
            StatusModel.Axes[0].AxisChanged -= AxisDragged;
            foreach (var item in SelectedDigitalGraphItems)
            {
                item.TimingChartModel.Axes[0].AxisChanged -= AxisDragged;
            }

            // When the view cannot be scrolled, the drag is undone by resetting the axis.
            if (SelectedMonitorType == MonitorTypes.OnlineMonitor && !IsEnabledSliderDrag)
            {
                // スクロールバーがないときは表示範囲の修正ができないため値をリセットしてなかったことにする
                axis.Reset();
            }
            else if (SelectedMonitorType == MonitorTypes.FilePlayer && !CanFileSeek)
            {
                // A file that cannot be seeked is handled the same way: the drag is undone.
                axis.Reset();
            }
            else
            {
                if (SelectedMonitorType == MonitorTypes.OnlineMonitor)
                {
                    // The dragged edge is clamped to the slider range. Example: with SliderMaximum
                    // 1000 and a drag to 1200, value becomes 1000 and the sliderValue field
                    // becomes 999 before SliderValue is assigned 1000.
                    if (value > SliderMaximum)
                    {
                        // 表示軸が新しい値よりも先にいかないように調整
                        value = SliderMaximum;
                        sliderValue = value - 1;    // 時間軸の順番を正しくするために変更する
                    }
                    else if (value < SliderMinimum)
                    {
                        // 表示軸が新しい値よりも前にいかないように調整
                        value = SliderMinimum;
                        sliderValue = value + 1;    // 時間軸の順番を正しくするために変更する
                    }
                    // isSliderDrag is set to true only around the SliderValue assignment, then
                    // restored to its previous value. Any code that checks the flag during that
                    // assignment sees a slider drag.
                    var tempFlag = isSliderDrag;
                    isSliderDrag = true;
                    SliderValue = value;
                    isSliderDrag = tempFlag;
                }
                else if (ReplayDummyDeviceList.Count > 0)
                {
                    // リプレイモード                    
                    var pos = value / ReplayDummyDeviceList[0].MonitorMeasuredData.SamplingCycle;

                    var max = (int)pos;

                    // When truncation lands on the current position, the position moves by one
                    // only if pos is more than half a sample away. Example: with FileCurrentPos
                    // 123, pos 123.6 moves it to 124, while pos 123.4 makes no assignment.
                    if (FileCurrentPos == max)
                    {
                        if (Math.Abs(pos - FileCurrentPos) > 0.5)
                        {
                            if (pos > FileCurrentPos)
                            {
                                max++;
                            }
                            else
                            {
                                max--;
                            }
                            // The stepped index is kept within 0..FileSampleMax.
                            if (max < 0)
                            {
                                max = 0;
                            }
                            else if (max > FileSampleMax)
                            {
                                max = FileSampleMax;
                            }
                            FileCurrentPos = max;
                        }
                    }
                    else
                    {
                        // A different sample is taken directly from the truncated index, clamped
                        // to 0..FileSampleMax. Example: with FileCurrentPos 100 and pos 123.4, the
                        // position becomes 123.
                        if (max < 0)
                        {
                            max = 0;
                        }
                        else if (max > FileSampleMax)
                        {
                            max = FileSampleMax;
                        }
                        FileCurrentPos = max;
                    }
                }
            }

            // The handler is attached again to the same axes it was detached from above.
            StatusModel.Axes[0].AxisChanged += AxisDragged;
            foreach (var item in SelectedDigitalGraphItems)
            {
                item.TimingChartModel.Axes[0].AxisChanged += AxisDragged;
            }
        }

        /// <summary>
        /// Gridのヘッダー行の「表示する入力名・GPIO名の種類」を設定する
        /// </summary>
        private void InitSignalLabelTypeList()
        {
            // List order matters: index 0 (Name) is the default selection below.
            SignalLabelTypeList.Add(new SignalLabelTypeItem { Type = SignalLabelType.Name, Label = Resources.MonitorSignalLabelName });     // 名称
            SignalLabelTypeList.Add(new SignalLabelTypeItem { Type = SignalLabelType.Symbol, Label = Resources.MonitorSignalLabelSymbol }); // 記号
            SelectedSignalLabelType = SignalLabelTypeList[0];   // 名称にしておく
        }

        /// <summary>
        /// 各アンプの物理信号状態情報、論理入力信号状態情報、論理出力信号状態情報の信号名表示を設定する
        /// </summary>
        /// <param name="type">信号名、スイッチ名の種類</param>
        private void UpdateGridSignalLabelType(SignalLabelType type)
        {
            // 波形モニタ設定用アンプ物理入出力状態の表示切り替え
            foreach (var amp in WelvarexManager.Instance.EditDevices)
            {
                // Each call sets UseSignalNickName on every item of one list. The same three lists
                // are also updated for the replay devices further down.
                UpdateGridSignalLabelItem(type, amp.MonitorItemPhysicStatus);   // 物理信号状態
                UpdateGridSignalLabelItem(type, amp.MonitorItemLogicInStatus);  // 論理入力状態
                UpdateGridSignalLabelItem(type, amp.MonitorItemLogicOutStatus); // 論理出力状態
            }

            // コントロールモニタ設定用アンプ物理入出力状態の表示切り替え
            foreach (var row in MonitorDataGridRowItemsPhysical)
            {
                // Physical rows update their own item list, which also holds the dummy cells, and
                // then switch their label mode.
                UpdateGridSignalLabelItem(type, row.MonitorItems);   // 物理信号状態
                row.ChangeSingalLabelMode(type);
            }

            foreach(var row in MonitorDataGridRowItemsLogicalIn)
            {
                // Logical rows only switch mode. Their non-dummy cells are the amps' own logic
                // items, which are updated in the amp loops.
                row.ChangeSingalLabelMode(type);    // 論理入力状態
            }

            foreach (var row in MonitorDataGridRowItemsLogicalOut)
            {
                row.ChangeSingalLabelMode(type);    // 論理出力状態
            }

            // リプレイモニタ用アンプ物理入出力状態の表示切り替え
            foreach (var amp in ReplayDummyDeviceList)
            {
                UpdateGridSignalLabelItem(type, amp.MonitorItemPhysicStatus);   // 物理信号状態
                UpdateGridSignalLabelItem(type, amp.MonitorItemLogicInStatus);  // 論理入力状態
                UpdateGridSignalLabelItem(type, amp.MonitorItemLogicOutStatus); // 論理出力状態
            }
        }

        /// <summary>
        /// MonitorPageVmを生成、初期化
        /// </summary>
        private void Init()
        {
            foreach (var amp in WelvarexManager.Instance.EditDevices)
            {
                // Every edit device gets its monitor arrays and temp file set up before any amp is
                // selected.
                InitAmpMonitorArray(amp);
                MonFileIO.InitTempFile(amp);
            }

            // If at least one device is not offline, the first IsSelected device becomes
            // SelectedAmp (null if none is selected). If every device is offline, the page
            // switches to the file player. With no devices, neither is set.
            if (WelvarexManager.Instance.EditDevices.Count > 0)
            {
                // オフラインのみの場合はリプレイファイル出力モード
                if (WelvarexManager.Instance.EditDevices.FirstOrDefault(d => !d.IsOfflineMode) != null)
                {
                    SelectedAmp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
                }
                else
                {
                    SelectedMonitorType = MonitorTypes.FilePlayer;
                }
            }

            // グリッドの更新
            InitMultiGridView();
        }


        /// <summary>
        /// 各アンプの物理信号状態情報、論理入力信号状態情報、論理出力信号状態情報の信号名を設定する
        /// </summary>
        /// <param name="type">信号名、スイッチ名の種類</param>
        /// <param name="itemList">信号名称を変更したい表示モニタリスト</param>
        private void UpdateGridSignalLabelItem(SignalLabelType type, ObservableCollection<MonitorItem> itemList)
        {
            // Every item in the list gets the same label kind; an empty list changes nothing.
            foreach (var item in itemList)
            {
                item.UseSignalNickName = type;
            }
        }

        /// <summary>
        /// リプレイモードで使用するグラフの条件を作成する
        /// </summary>
        /// <param name="amp">サーボアンプ</param>
        private void CreateDigitalGraphItems(ServoAmp amp)
        {
            // A null amp means nothing is selected. Every current chart item loses its handlers
            // and the list is emptied.
            if (amp == null)
            {
                foreach (var item in SelectedDigitalGraphItems)
                {
                    item.ItemChanged -= UpdateIoGraph;
                    if (item.TimingChartModel.Axes.Count > 0)
                    {
                        item.TimingChartModel.Axes[0].AxisChanged -= AxisDragged;
                    }
                }
                SelectedDigitalGraphItems.Clear();
                return;
            }

            // Candidates start with a dummy "unselected" entry at index 0, which is later used as
            // the default selection.
            var SignalItems = new ObservableCollection<MonitorItem> { new MonitorItem() };
            SignalItems.Last().Name = Resources.MonitorSignalUnselectedLabel;
            SignalItems.Last().IsDummy = true;
            // Only X4 physical input or output items whose Position-mode signal has a nonzero
            // ValueA or ValueB become candidates.
            foreach (var item in amp.MonitorItemPhysicStatus.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4))
            {
                var signalInfo = item.GetSignal(ControlModeTypes.Position);
                if (signalInfo != null)
                {
                    if (signalInfo.ValueA != 0 || signalInfo.ValueB != 0)
                    {
                        SignalItems.Add(item);
                    }
                }
            }

            // Old items are unhooked before clearing, so their events no longer reach
            // UpdateIoGraph or AxisDragged.
            foreach (var item in SelectedDigitalGraphItems)
            {
                item.ItemChanged -= UpdateIoGraph;
                if (item.TimingChartModel.Axes.Count > 0)
                {
                    item.TimingChartModel.Axes[0].AxisChanged -= AxisDragged;
                }
            }
            SelectedDigitalGraphItems.Clear();

            // One chart item is built per selection saved on the amp, in the same order.
            // SetDigitalGraphItems writes back in that order too.
            foreach (var item in amp.SelectedDigitalGraphItems)
            {
                SelectedDigitalGraphItems.Add(new DigitalGraphItem(SignalItems, item, MaxPlotValueForMode));
                // A null saved entry, or one with PinNo 0, selects the dummy "unselected" entry.
                if (item == null || item.PinNo == 0)
                {
                    // どちらかが「-」なら
                    SelectedDigitalGraphItems.Last().SelectedMonitorItem = SelectedDigitalGraphItems.Last().DigitalGraphItems[0];
                }
                SelectedDigitalGraphItems.Last().ItemChanged += UpdateIoGraph;                
                // Each new chart's first axis is routed through AxisDragged, like the status
                // chart.
                SelectedDigitalGraphItems.Last().TimingChartModel.Axes[0].AxisChanged += AxisDragged;
            }
        }

        /// <summary>
        /// リプレイで表示するチャンネルを更新する
        /// </summary>
        /// <param name="amp">サーボアンプ</param>
        private void SetDigitalGraphItems(ServoAmp amp)
        {
            // This is the inverse of CreateDigitalGraphItems. The amp's saved list is replaced by
            // each chart item's current selection, in order, and may include the dummy entry.
            if (amp == null) { return; }
            amp.SelectedDigitalGraphItems.Clear();

            foreach (var item in SelectedDigitalGraphItems)
            {
                amp.SelectedDigitalGraphItems.Add(item.SelectedMonitorItem);
            }                        
        }

        /// <summary>
        /// 表形式のモニタのセルを作成する
        /// </summary>
        private void InitMultiGridView()
        {
            // アンプリスト
            var ampList = (SelectedMonitorType == MonitorTypes.OnlineMonitor) ? WelvarexManager.Instance.EditDevices : ReplayDummyDeviceList.ToList();

            // 横列のセル初期化
            MonitorDataGridRowItemsInternal.Clear();
            MonitorDataGridRowItemsPulseTotal.Clear();
            MonitorDataGridRowItemsEncoderInfo.Clear();
            MonitorDataGridRowItemsAnalogInputInfo.Clear();
            MonitorDataGridRowItemsPhysical.Clear();
            MonitorDataGridRowItemsLogicalIn.Clear();
            MonitorDataGridRowItemsLogicalOut.Clear();

            // With no amps, the cleared row collections stay empty. The method returns before the
            // notifications and the column rebuild at the end.
            if (ampList.Count == 0) { return; }

            // Gathers copies of the enabled pin infos from every amp in the list.
            var monitorList = new List<MonitorPinInfo>();

            foreach (var amp in ampList)
            {
                foreach (var mon in amp.GetInitMonitorPinInfoList().Where(x => x.IsEnable))
                {
                    if (monitorList.Any(x => x.Id == mon.Id))
                    {
                        monitorList.Where(x => x.Id == mon.Id).FirstOrDefault().IsEnable = true;
                    }

                    monitorList.Add(new MonitorPinInfo(mon));   // PinInfoはリファレンス型のため、MonitorPinInfoのIsEnableを変更した場合、PinInfoのIsEnableも変更してしまう
                }
            }

            // Rows are ordered by Id whatever the amp order. OrderBy is stable, so equal Ids keep
            // the order in which they were gathered.
            var header = monitorList.OrderBy(item => item.Id).ToList();

            foreach (var row in header.Where(x => x.IsEnable))
            {
                // Each listed type goes to its own row collection. Physical types are placed by
                // the loop after this one.
                if (row.Type == MonitorItemType.Internal) 
                {
                    CreateGridHeader(MonitorDataGridRowItemsInternal, row);
                }

                if (row.Type == MonitorItemType.PulseSum)
                {
                    CreateGridHeader(MonitorDataGridRowItemsPulseTotal, row);
                }

                if (row.Type == MonitorItemType.EncoderScale)
                {
                    CreateGridHeader(MonitorDataGridRowItemsEncoderInfo, row);
                }

                if (row.Type == MonitorItemType.AnalogInput)
                {
                    CreateGridHeader(MonitorDataGridRowItemsAnalogInputInfo, row);
                }

                if (row.Type == MonitorItemType.LogicalInputSignal)
                {
                    // A logical input row is created only if some amp has an enabled logic-input
                    // item with the same Id and Name.
                    if (ampList.FirstOrDefault(d => d.MonitorItemLogicInStatus.FirstOrDefault(x => x.Id == row.Id && x.Name == row.Name && x.IsEnable) != null) != null)
                    {
                        CreateGridHeader(MonitorDataGridRowItemsLogicalIn, row);
                    }
                }

                if (row.Type == MonitorItemType.LogicalOutputSignal)
                {
                    // The same rule applies to logical output rows, checked against each amp's
                    // logic-output items.
                    if (ampList.FirstOrDefault(d => d.MonitorItemLogicOutStatus.FirstOrDefault(x => x.Id == row.Id && x.Name == row.Name && x.IsEnable) != null) != null)
                    {
                        CreateGridHeader(MonitorDataGridRowItemsLogicalOut, row);
                    }
                }
            }

            // アンプリストにおける有効な行をそれぞれの行にセットしていく
            foreach (var type in new List<MonitorItemType> { MonitorItemType.PhysicalInputSignalX1, MonitorItemType.PhysicalInputSignalX4, MonitorItemType.PhysicalOutputSignalX2, MonitorItemType.PhysicalOutputSignalX4 })
            {
                // Physical rows are grouped by type in a fixed order (X1 inputs, X4 inputs, X2
                // outputs, X4 outputs) and by Id within each type.
                foreach (var row in header.Where(x => x.IsEnable && x.Type == type))
                {
                    CreateGridHeader(MonitorDataGridRowItemsPhysical, row);
                }
            }

            // 内部情報の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsInternal)
            {
                // Each row gets one cell per amp, in amp-list order. An amp without a matching
                // enabled item (same Id, Name and Unit) gets a dummy cell, so cells line up with
                // amps. Example: if only the second of two amps has the item, the row holds
                // [dummy, item].
                foreach (var amp in ampList)
                {
                    var monitorInfo = amp.MonitorItemInternal.Where(x => x.Id == rowItem.RowTypeData.Id &&
                                                                         x.Name == rowItem.RowTypeData.Name &&
                                                                         x.Unit == rowItem.RowTypeData.Unit && 
                                                                         x.IsEnable).FirstOrDefault();
                    if (monitorInfo != null)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem() { IsDummy = true });
                    }
                }
            }

            // パルス情報の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsPulseTotal)
            {
                foreach (var amp in ampList)
                {
                    // Pulse rows are filled with the same Id, Name, Unit and enabled match and
                    // dummy rule as internal rows.
                    var monitorInfo = amp.MonitorItemPulse.Where(x => x.Id == rowItem.RowTypeData.Id &&
                                                                      x.Name == rowItem.RowTypeData.Name &&
                                                                      x.Unit == rowItem.RowTypeData.Unit &&
                                                                      x.IsEnable).FirstOrDefault();
                    if (monitorInfo != null)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem() { IsDummy = true });
                    }
                }
            }

            // エンコーダ情報の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsEncoderInfo)
            {
                foreach (var amp in ampList)
                {
                    // Encoder rows follow the same matching and dummy rule.
                    var monitorInfo = amp.MonitorItemEncorderInfo.Where(x => x.Id == rowItem.RowTypeData.Id &&
                                                                             x.Name == rowItem.RowTypeData.Name &&
                                                                             x.Unit == rowItem.RowTypeData.Unit &&
                                                                             x.IsEnable).FirstOrDefault();
                    if (monitorInfo != null)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem() { IsDummy = true });
                    }
                }
            }

            // アナログ情報の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsAnalogInputInfo)
            {
                foreach (var amp in ampList)
                {
                    // Analog matching ignores IsEnable in the lookup and checks it afterwards. The
                    // dummy cell is typed AnalogInput.
                    var monitorInfo = amp.MonitorItemAnalogInput.Where(x => x.Id == rowItem.RowTypeData.Id &&
                                                                            x.Name == rowItem.RowTypeData.Name &&
                                                                            x.Unit == rowItem.RowTypeData.Unit).FirstOrDefault();

                    // Grid項目を作成中、Amp切り替えのタイミング上同じRowにもかかわらずまだ有効になっていない、ということが起きてしまうので、それをIsEnableで判断
                    // 片方のアンプでは有効でも、もう一方のアンプでは無効というパターンも想定されるため、if条件にしている
                    if (monitorInfo != null && monitorInfo.IsEnable)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem() { IsDummy = true, Type = MonitorItemType.AnalogInput });
                    }
                }
            }

            // 物理入出力の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsPhysical)
            {
                foreach (var amp in ampList)
                {
                    // Physical cells match on Id, Name and Unit. A disabled or missing item gives
                    // a dummy that keeps the found item's type, or PhysicalInputSignalX4 when
                    // nothing matched.
                    var monitorInfo = amp.MonitorItemPhysicStatus.Where(x => x.Id == rowItem.RowTypeData.Id &&
                                                                             x.Name == rowItem.RowTypeData.Name &&
                                                                             x.Unit == rowItem.RowTypeData.Unit).FirstOrDefault();
                    if (monitorInfo != null && monitorInfo.IsEnable)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem() { IsDummy = true, Type = monitorInfo?.Type ?? MonitorItemType.PhysicalInputSignalX4 });
                    }
                }
            }

            // 論理入力の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsLogicalIn)
            {
                foreach (var amp in ampList)
                {
                    // Logical input cells match on Id and on DisplayName against the row's
                    // ItemDisplayName, not on Name and Unit.
                    var monitorInfo = amp.MonitorItemLogicInStatus.Where(x => x.Id == rowItem.RowTypeData.Id && x.DisplayName == rowItem.ItemDisplayName && x.IsEnable).FirstOrDefault();
                    if (monitorInfo != null)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem() { IsDummy = true });
                    }
                }
            }

            // 論理出力の表示情報更新
            foreach (var rowItem in MonitorDataGridRowItemsLogicalOut)
            {
                foreach (var amp in ampList)
                {
                    // Logical output cells use the same Id and display-name match. A missing item
                    // gets a plain new MonitorItem.
                    var monitorInfo = amp.MonitorItemLogicOutStatus.Where(x => x.Id == rowItem.RowTypeData.Id && x.DisplayName == rowItem.ItemDisplayName && x.IsEnable).FirstOrDefault();
                    if (monitorInfo != null)
                    {
                        rowItem.MonitorItems.Add(monitorInfo);
                    }
                    else
                    {
                        rowItem.MonitorItems.Add(new MonitorItem());
                    }
                }
            }

            // The analog existence properties are refreshed after the rebuild. The view's column
            // action then runs only if one has been set, since it is invoked null-conditionally.
            OnPropertyChanged(() => ExistsMonitorItemAnalogInput);
            OnPropertyChanged(() => ExistsMultiMonitorItemAnalogInput);

            // Gridの組み替えのためViewの関数に投げるVmの関数を呼び出す
            InitDataGridColumnsAction?.Invoke();
        }
        #endregion
    } 
} // namespace

/*
 * Keeps the monitor page's sampling-cycle choice, per-amp monitor item lists and graph item
 * choices in step with the selected amp, and runs the timer-driven measurement loop.
 * UpdateMonitorTimer lazily creates a System.Timers.Timer wired to MonitorPolling, stops it and
 * sets its interval. Each tick, under lockMonitorTimer, computes one sample time and, for every
 * measuring device, either reads live data through GetMonitorData or repeats the last values
 * through AddResultForOffline. It also tracks offline and alarm periods, drops the oldest sample
 * once OnMemoryDataMax is exceeded, and advances the slider. InitAmpMonitorArray must build an
 * amp's item lists before polling appends points to them.
 */
using System;
using System.Collections.Generic;
using System.Timers;
using System.Windows;
using System.Linq;
using SolveRex;
using CyleVik;
using CyleVik.Models;
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Types;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using LogModel = SampleProject.Model.Logs;

namespace SampleProject.ViewModel.Monitor
{
    public partial class MonitorPageVm : PageVmBase, IDisposable
    {
        /// <summary>
        /// 開閉インターロック中のCommand2FVarNo
        /// </summary>
        private const int InterlockOpenCommand2FVarNo = 22;

        /// <summary>
        /// Start and end are logged whether or not the user confirms. ClearMultiTurn runs only
        /// after a Yes answer, and the error dialog appears only when it returns false.
        /// </summary>
        private void ExecuteMultiTurnClearCommand()
        {
            LogModel.P7Log.Print(LogModel.P7LogTypes.Normal, "多回転クリア 開始");
            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Properties.Resources.MsgPromptBeforeMultiTurn) == MessageBoxResult.Yes)
                if (!SelectedAmp.ClearMultiTurn())
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Ok, Properties.Resources.MsgErrorMultiError);
            LogModel.P7Log.Print(LogModel.P7LogTypes.Normal, "多回転クリア 終了");
        }

        /// <summary>
        /// Rebuilds the sampling-cycle combo items from the global SamplingCycles list, using each
        /// entry's Name as the label and Cycle as the value. productNo is used only as a null
        /// check, so any non-null product gets the same list. With null, the list is left empty.
        /// </summary>
        private void InitSamplingCycle(string productNo)
        {
            // 選択ドライバが存在しない場合は処理しない。
            if (productNo == null)
            {
                SamplingCycleList.Clear();
                return;
            }

            // 現在のコンボボックスを一旦クリア。
            SamplingCycleList.Clear();

            // サンプリング周期一覧設定。
            foreach (var item in PanatermManager.Instance.SamplingCycles)
                SamplingCycleList.Add(new CommonComboxItem
                { Label = item.Name, Value = item.Cycle });
        }

        /// <summary>
        /// 選択ドライバの判定機種が変更された時にサンプリング周期の選択項目・値を再設定する。
        /// </summary>
        private void UpdateSamplingCycleForDeviceChanged()
        {
            // ファイルプレイヤー機能使用時は実施しない
            if (SelectedMonitorType == MonitorTypes.FilePlayer)
                return;

            // 選択ドライバが存在しない場合
            if (SelectedAmp == null)
            {
                // Clearing both the list and the selection leaves the combo blank when no amp is
                // selected.
                InitSamplingCycle(null);
                SelectedSamplingCycle = null;
                return;
            }

            // 選択中のサンプリング周期を退避して選択項目を更新
            var currentSamplingCycle = SelectedSamplingCycle;
            // Refilling the list replaces its entries, so the saved selection is looked up again
            // by Value rather than by reference.
            InitSamplingCycle(SelectedAmp.ProductNo);

            // 選択項目更新前にサンプリング周期が選択されていた場合はその値を選択状態にする
            if (currentSamplingCycle != null)
                SelectedSamplingCycle = SamplingCycleList.Where(x => x.Value == currentSamplingCycle.Value).FirstOrDefault();

            // まだ選択状態になっていない場合はデフォルト値を設定
            if (currentSamplingCycle == null || SelectedSamplingCycle == null)
            {
                // Fallback order: first the entry whose Value is 1000, then the first entry. For
                // example, if the previous value 500 is no longer offered, 1000 is tried next. If
                // the list is empty, the selection stays null.
                SelectedSamplingCycle = SamplingCycleList.Where(x => x.Value == 1000).FirstOrDefault();

                // 値が存在しなかった場合は先頭の要素を設定
                if (SelectedSamplingCycle == null && SamplingCycleList.Count > 0)
                    SelectedSamplingCycle = SamplingCycleList[0];
            }
        }

        /// <summary>
        /// Builds the graph-subject list from the selected amp's pin infos, taking InternalPosition
        /// items first and then LogicalOutputSignal items. It skips Command2FVarNo 0, the warning
        /// number and the interlock number. Afterwards it tries to keep the previously chosen
        /// subject.
        /// </summary>
        private void CreateGraphDisplayItems()
        {
            // PIN情報取得。
            if (SelectedAmp == null)
            {
                GraphDisplayItems.Clear();
                return;
            }

            // Pin infos come fresh from the amp each call, so the list follows the amp's current
            // configuration.
            var monitorPinInfos = SelectedAmp.GetInitMonitorPinInfoList();

            var selectableItemTypes = new List<MonitorItemType>() {
                MonitorItemType.InternalPosition,
                MonitorItemType.LogicalOutputSignal,
            };

            // The selection is saved before Clear so it can be matched against the rebuilt list.
            var currentSubject = SelectedGraphDisplayItem;
            GraphDisplayItems.Clear();
            foreach (var itemType in selectableItemTypes)
            {
                // Types are compared as byte values, so an item matches when its underlying number
                // equals the wanted type's number.
                foreach (var item in monitorPinInfos.Where(info => (byte)info.Type == (byte)itemType))
                {
                    // 警告(二要素NO=21)は除く
                    if ((item.Command2FVarNo != 0) && (item.Command2FVarNo != WarningCommand2FVarNo) && (item.Command2FVarNo != InterlockOpenCommand2FVarNo))
                    {
                        GraphDisplayItems.Add(item);
                    }
                }
            }

            // With nothing previously selected, the first item is selected. An empty list leaves
            // the selection unchanged.
            if(currentSubject == null)
            {
                if (GraphDisplayItems.Count > 0)
                    SelectedGraphDisplayItem = GraphDisplayItems[0];
            }
            else
            {
                // Matching is by content: Command2FVarNo, its sub number, Type and MonitorPin must
                // all agree. If none matches, for example after switching to an amp without that
                // signal, the first item is used.
                SelectedGraphDisplayItem = GraphDisplayItems.Where(info =>
                    (info.Command2FVarNo == currentSubject.Command2FVarNo) &&
                    (info.Command2FVarNoSubNo == currentSubject.Command2FVarNoSubNo) &&
                    (info.Type == currentSubject.Type) &&
                    (info.MonitorPin == currentSubject.MonitorPin)
                    ).FirstOrDefault();
                if (SelectedGraphDisplayItem == null && GraphDisplayItems.Count > 0)
                    SelectedGraphDisplayItem = GraphDisplayItems[0];
            }
        }

        /// <summary>
        /// Rebuilds all of an amp's category lists from its enabled pin infos and clears previously
        /// measured data. Every item takes the current signal label type and the LinearAmpType of
        /// Childs[0], so the amp needs at least one child. The sampling cycle is reset and the
        /// three digital-graph slots are created once.
        /// </summary>
        private void InitAmpMonitorArray(ServoAmp amp)
        {
            if (amp == null)
                return;

            // 測定変数リスト、モニタ表示初期化
            var monitorPinInfos = amp.GetInitMonitorPinInfoList();

            // Measured data is cleared before the lists are refilled, so old points are not kept
            // alongside the new items.
            amp.ClearMonitorMeasuredData();

            // 内部信号
            amp.MonitorItemInternal.Clear();
            // Byte comparison as in CreateGraphDisplayItems; only IsEnable infos become items.
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => (byte)x.Type == (byte)MonitorItemType.InternalPosition && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MotorType = amp.Childs[0].LinearAmpType,
                };
                amp.MonitorItemInternal.Add(item);
            }

            // パルス情報
            amp.MonitorItemPulse.Clear();
            // Pulse items carry no Parameters, unlike the encoder and physical-signal items below.
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.PulseSum && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemPulse.Add(item);
            }

            // エンコーダ情報
            amp.MonitorItemEncorderInfo.Clear();
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.EncoderScale && x.IsEnable))
            {
                // Encoder items also receive the first child's SettingParameters.
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    Parameters = amp.Childs[0].SettingParameters,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemEncorderInfo.Add(item);
            }

            // アナログ入力信号
            amp.MonitorItemAnalogInput.Clear();
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.AnalogInput && x.IsEnable))
            {
                // The analog check sits inside the loop, so a non-analog amp ends with an empty
                // analog list even when analog pin infos exist.
                if (SeriesInfo.Instance.IsAnalogTypeServoAmp(amp.ProductNo))
                {
                    var item = new MonitorItem(monitorPinInfo)
                    {
                        UseSignalNickName = SelectedSignalLabelType.Type,
                        ProductNo = amp.ProductNo,
                        MotorType = amp.Childs[0].LinearAmpType
                    };
                    amp.MonitorItemAnalogInput.Add(item);
                }
            }

            // デジタル入出力情報
            amp.MonitorItemPhysicStatus.Clear();
            // MonitorItemPhysicStatus was cleared once above. These four loops append in order: X4
            // input, X4 output, X3 input, X3 output.
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX4 && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MonitorDisplayType = SelectedMonitorDisplayType,
                    Parameters = amp.Childs[0].SettingParameters,
                    ProductNo = amp.ProductNo,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemPhysicStatus.Add(item);
            }

            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX4 && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MonitorDisplayType = SelectedMonitorDisplayType,
                    Parameters = amp.Childs[0].SettingParameters,
                    ProductNo = amp.ProductNo,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemPhysicStatus.Add(item);
            }

            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX3 && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MonitorDisplayType = SelectedMonitorDisplayType,
                    Parameters = amp.Childs[0].SettingParameters,
                    ProductNo = amp.ProductNo,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemPhysicStatus.Add(item);
            }

            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX3 && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MonitorDisplayType = SelectedMonitorDisplayType,
                    Parameters = amp.Childs[0].SettingParameters,
                    ProductNo = amp.ProductNo,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemPhysicStatus.Add(item);
            }

            // 信号論理状態
            amp.MonitorItemLogicInStatus.Clear();
            // Logical input and output signals go to separate lists, each cleared just before it
            // is refilled.
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.LogicalInputSignal && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemLogicInStatus.Add(item);
            }

            amp.MonitorItemLogicOutStatus.Clear();
            foreach (var monitorPinInfo in monitorPinInfos.Where(x => x.Type == MonitorItemType.LogicalOutputSignal && x.IsEnable))
            {
                var item = new MonitorItem(monitorPinInfo)
                {
                    UseSignalNickName = SelectedSignalLabelType.Type,
                    MotorType = amp.Childs[0].LinearAmpType
                };
                amp.MonitorItemLogicOutStatus.Add(item);
            }

            // Set to 1000 regardless of the currently selected sampling cycle.
            amp.MonitorMeasuredData.SamplingCycle = 1000;

            // デジタル波形のチェックボックスを生成
            if (amp.SelectedDigitalGraphItems.Count == 0)
            {
                // Three placeholders are added only when none exist, so selections survive a
                // re-init. GetMonitorData and AddResultForOffline read PinCounts[i] for each of
                // these slots.
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
            }
        }

        /// <summary>
        /// The timer is created on first use. Removing the handler before adding it keeps
        /// MonitorPolling subscribed exactly once. The timer is always left stopped, so the caller
        /// must start it again after changing the interval.
        /// </summary>
        private void UpdateMonitorTimer(int interval)
        {
            LogModel.P7Log.Print(LogModel.P7LogTypes.Normal, "リアルタイム測定のサンプリング周期変更 開始");
            if (monitorTimer == null)
            {
                monitorTimer = new Timer();
                monitorTimer.Elapsed -= MonitorPolling;
                monitorTimer.Elapsed += MonitorPolling;
            }

            // Stopping before the interval change means no tick fires with a half-applied setting.
            monitorTimer.Stop();

            monitorTimer.Interval = interval;
            LogModel.P7Log.Print(LogModel.P7LogTypes.Normal, "リアルタイム測定のサンプリング周期変更 終了");
        }

        /// <summary>
        /// Handles one timer tick. The lock keeps ticks from overlapping with each other and with
        /// any other code that takes lockMonitorTimer.
        /// </summary>
        private void MonitorPolling(object sender, ElapsedEventArgs e)
        {
            lock (lockMonitorTimer)
            {
                // Checked inside the lock, so a stop that lands between ticks ends sampling at the
                // next tick.
                if (!IsMeasuring)
                    return;

                // Sample time is the slider position plus one cycle. For example, slider 3000 with
                // cycle 1000 gives 4000; the slider then advances to 4000, so the next tick gives
                // 5000.
                var time = (int)SliderValue + SelectedSamplingCycle.Value;

                foreach (var dev in PanatermManager.Instance.EditDevices)
                {
                    if (!dev.IsMeasuringTarget)
                        continue;

                    // The open offline period, if any, is the first one not yet marked ended.
                    var term = dev.MonitorMeasuredData.OfflineTermList.Where(x => x.IsTermEnd == false).FirstOrDefault();

                    // A device that is online again closes its open offline period at this sample
                    // time.
                    if (dev.IsOnline)
                    {
                        GetMonitorData(dev, time);
                        if (term != null)
                        {
                            term.EndValue = time;
                            term.IsTermEnd = true;
                        }
                    }
                    else
                    {
                        // While offline, the first tick opens a period starting and ending at this
                        // time. Later ticks only move its end.
                        if (term == null)
                        {
                            var t = new MonitorMeasuredData.AmpStateTerm()
                            {
                                StartValue = time,
                                EndValue = time
                            };
                            dev.MonitorMeasuredData.OfflineTermList.Add(t);
                        }
                        else
                        {
                            term.EndValue = time;
                        }

                        // Offline ticks still append a point to every list, repeating earlier
                        // values, so all devices keep one entry per tick.
                        AddResultForOffline(dev, time);
                    }

                    // Alarm periods follow the same open, extend and close pattern. A device
                    // counts as alarmed when the first alarm's AlarmNoMain or CurrentWarning is
                    // above zero.
                    var alarmterm = dev.MonitorMeasuredData.AlarmTermList.Where(x => x.IsTermEnd == false).FirstOrDefault();

                    //アラーム表示
                    if (dev.AlarmAndWarnings != null &&
                        (dev.AlarmAndWarnings.AlarmList[0].AlarmNoMain > 0 || dev.AlarmAndWarnings.CurrentWarning > 0))
                    {
                        if (alarmterm == null)
                        {
                            var t = new MonitorMeasuredData.AmpStateTerm()
                            {
                                StartValue = time,
                                EndValue = time
                            };
                            dev.MonitorMeasuredData.AlarmTermList.Add(t);
                        }
                        else
                        {
                            alarmterm.EndValue = time;
                        }
                    }
                    else
                    {
                        //アラーム解除
                        if (alarmterm != null)
                        {
                            // Clearing the alarm closes the period at the current time, so the
                            // next alarm opens a new one.
                            alarmterm.EndValue = time;
                            alarmterm.IsTermEnd = true;
                        }
                    }

                    // 波形トレース表示データ出力機能で追加(ID:359)
                    MonFileIO.OutputTempFile(dev, time);

                    // Once the state list exceeds OnMemoryDataMax, one oldest entry is dropped per
                    // tick. For example, with a maximum of 100, the 101st state just added brings
                    // the count back to 100. StateStartIndex counts how many states have been
                    // dropped from the front.
                    if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > OnMemoryDataMax)
                    {
                        dev.MonitorMeasuredData.MonitorAmpStateList.RemoveAt(0);
                        dev.MonitorMeasuredData.StateStartIndex++;

                        // Each item drops its first command and display point as well, so item
                        // points stay aligned by position with the state list.
                        foreach (var item in dev.MonitorItemInternal)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }
                        foreach (var item in dev.MonitorItemPulse)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }
                        foreach (var item in dev.MonitorItemEncorderInfo)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }
                        foreach (var item in dev.MonitorItemAnalogInput)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }
                        foreach (var item in dev.MonitorItemPhysicStatus)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }
                        foreach (var item in dev.MonitorItemLogicInStatus)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }

                        foreach (var item in dev.MonitorItemLogicOutStatus)
                        {
                            item.CommandValues.RemoveAt(0);
                            item.DisplayValues.RemoveAt(0);
                        }
                    }
                }

                // Without a selected cycle, the slider is not advanced.
                if (SelectedSamplingCycle == null)
                    return;

                // Position and maximum move together by one cycle, so the slider stays at the
                // newest sample.
                SliderValue += SelectedSamplingCycle.Value;
                SliderMaximum += SelectedSamplingCycle.Value;

                // Dividing the maximum by the cycle gives the number of samples taken. For
                // example, maximum 60000 with cycle 1000 gives 60, and measurement stops when this
                // reaches samplingMaxCount.
                if (sliderMaximum / SelectedSamplingCycle.Value >= samplingMaxCount)
                {
                    ExecuteStopMonitorCommand();
                    // Dispatcher.Invoke runs the dialog on the UI thread and blocks this tick,
                    // still inside the lock, until the user closes it.
                    Application.Current.Dispatcher.Invoke(
                        () =>
                        {
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Ok,
                                string.Format(Properties.Resources.MsgMonitorCycleOver, samplingMaxCount));
                        });
                }
            }
        }

        /// <summary>
        /// Reads one live sample from an online device and appends it. When the state read returns
        /// null, each item repeats its previous value instead. The same split applies to the
        /// logical signals when GetLogicalSignals returns null. Finally it records pin counts and
        /// adds one MonitorAmpState for this time.
        /// </summary>
        private void GetMonitorData(ServoAmp dev, int time)
        {
            // The read is limited to the counters listed in HighLowCountTarget. A null result is
            // treated as a failed read below.
            var state = dev.GetReadArrays(0, dev.MonitorMeasuredData.HighLowCountTarget.ToArray());

            // 拡張入出力信号定義を取得。
            ExtendLogicalSignals extendedSignals = dev.GetLogicalSignals(0);

            SetPulseOffset(dev, time, state);

            var ampState = new MonitorAmpState()
            {
                Time = time
            };

            // On a good read, every numeric category and the X3 physical signals take their values
            // from this state.
            if (state != null)
            {
                SetResultFromAmpState(time, dev.MonitorItemInternal, state);
                SetResultFromAmpState(time, dev.MonitorItemEncorderInfo, state);
                SetResultFromAmpState(time, dev.MonitorItemAnalogInput, state);
                SetResultFromAmpState(time, dev.MonitorItemPulse, state);
                OnPropertyChanged("MonitorItemAnalogInput");

                foreach (var item in dev.MonitorItemPhysicStatus)
                {
                    if (item.Type == MonitorItemType.PhysicalInputSignalX3 ||
                        item.Type == MonitorItemType.PhysicalOutputSignalX3)
                    {
                        // The X3 bit is mapped to 0 or 1 for the plotted command value. The
                        // display value is the item's display string for that number, parsed back
                        // to a double.
                        var val_x3 = state.X3PhysicalSignals[item.Command2FX3PhysicalSignalBit] ? 1 : 0;
                        item.CommandValues.Add(new OxyPlot.DataPoint(time, val_x3));
                        item.DisplayValues.Add(new OxyPlot.DataPoint(time, double.Parse(item.GetDisplayValue(val_x3))));
                    }
                }

                ampState.State = state;
            }
            else
            {
                // The stored entry is built from the last stored State, or from a new AmpState
                // when nothing has been stored yet.
                if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
                    ampState.State = new AmpState(dev.MonitorMeasuredData.MonitorAmpStateList.Last().State);
                else
                    ampState.State = new AmpState();

                SetResultForOffline(time, dev.MonitorItemInternal);
                SetResultForOffline(time, dev.MonitorItemEncorderInfo);
                SetResultForOffline(time, dev.MonitorItemAnalogInput);
                SetResultForOffline(time, dev.MonitorItemPulse);

                // X3 physical signals come from the state too, so they repeat their last value.
                SetResultForOffline(time, dev.MonitorItemPhysicStatus.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX3 || x.Type == MonitorItemType.PhysicalOutputSignalX3));
            }

            // When extended signals were read, the control mode passed on is taken from the state.
            // Failing that, it comes from the internal item with Command2FVarNo 0. Position is the
            // default when neither is available.
            if (extendedSignals != null)
            {
                var currentControlMode = ControlModeTypes.Position;
                if (state != null)
                {
                    currentControlMode = (ControlModeTypes)state.ControlMode;
                }
                else
                {
                    MonitorItem modeItem = dev.MonitorItemInternal.Where(x => ((byte)x.Type == (byte)MonitorItemType.InternalPosition) && (x.Command2FVarNo == 0)).FirstOrDefault();
                    if (modeItem != null)
                    {
                        currentControlMode = modeItem.CurrentControlMode;
                    }
                }
                SetResultFromExtendedSignalState(time, dev.MonitorItemPhysicStatus, extendedSignals, currentControlMode);
                SetResultFromExtendedSignalState(time, dev.MonitorItemLogicInStatus, extendedSignals, currentControlMode);
                SetResultFromExtendedSignalState(time, dev.MonitorItemLogicOutStatus, extendedSignals, currentControlMode);

                OnPropertyChanged(() => MonitorItemLogicInStatus);
                OnPropertyChanged(() => MonitorItemLogicOutStatus);

                ampState.SignalState = extendedSignals;
            }
            else
            {
                // Without extended signals, the logical lists repeat their last values. So do the
                // physical items other than X3, which were already handled from the state above.
                if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
                    ampState.SignalState = new ExtendLogicalSignals(dev.MonitorMeasuredData.MonitorAmpStateList.Last().SignalState);
                else
                    ampState.SignalState = new ExtendLogicalSignals();

                SetResultForOffline(time, dev.MonitorItemLogicInStatus);
                SetResultForOffline(time, dev.MonitorItemLogicOutStatus);

                OnPropertyChanged(() => MonitorItemLogicInStatus);
                OnPropertyChanged(() => MonitorItemLogicOutStatus);

                foreach (var item in dev.MonitorItemPhysicStatus)
                {
                    if (item.Type != MonitorItemType.PhysicalInputSignalX3 &&
                        item.Type != MonitorItemType.PhysicalOutputSignalX3)
                    {
                        // The last Y value is carried forward, for example 1 stays 1. An item with
                        // no earlier point starts at 0.
                        var previousY = item.CommandValues.Count > 0 ? (int)item.CommandValues.Last().Y : 0;
                        item.CommandValues.Add(new OxyPlot.DataPoint(time, previousY));
                        item.DisplayValues.Add(new OxyPlot.DataPoint(time, double.Parse(item.GetDisplayValue(previousY))));
                    }
                }
            }

            // Each digital-graph slot i takes PinCounts[i] as its current count and appends it to
            // its history. PinCounts therefore needs at least as many entries as there are slots.
            for (int i = 0; i < dev.SelectedDigitalGraphItems.Count; i++)
            {
                dev.SelectedDigitalGraphItems[i].OnOffCount = ampState.State.PinCounts[i];
                dev.SelectedDigitalGraphItems[i].OnOffCounts.Add(ampState.State.PinCounts[i]);
            }

            // The state is appended after all item points, keeping one state per tick for the
            // trimming in MonitorPolling.
            dev.MonitorMeasuredData.MonitorAmpStateList.Add(ampState);
            dev.MonitorMeasuredData.RealAmpStateDataCount++;
        }

        /// <summary>
        /// Records a tick for an offline device by repeating the last values of all seven item
        /// lists. The pulse offset is set from the last stored state, or from a new AmpState when
        /// the list is empty.
        /// </summary>
        private void AddResultForOffline(ServoAmp dev, int time)
        {
            if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
                SetPulseOffset(dev, time, dev.MonitorMeasuredData.MonitorAmpStateList.Last().State);
            else
                SetPulseOffset(dev, time, new AmpState());

            // Unlike GetMonitorData, every list, including all physical signals, repeats its
            // previous point here.
            SetResultForOffline(time, dev.MonitorItemInternal);
            SetResultForOffline(time, dev.MonitorItemPulse);
            SetResultForOffline(time, dev.MonitorItemEncorderInfo);
            SetResultForOffline(time, dev.MonitorItemAnalogInput);
            SetResultForOffline(time, dev.MonitorItemPhysicStatus);
            SetResultForOffline(time, dev.MonitorItemLogicInStatus);
            SetResultForOffline(time, dev.MonitorItemLogicOutStatus);

            OnPropertyChanged(() => MonitorItemLogicInStatus);
            OnPropertyChanged(() => MonitorItemLogicOutStatus);

            var ampState = new MonitorAmpState()
            {
                Time = time
            };

            // State and signal state are built from the last entry so the stored history keeps
            // showing the pre-offline values.
            if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
            {
                ampState.State = new AmpState(dev.MonitorMeasuredData.MonitorAmpStateList.Last().State);
                ampState.SignalState = new ExtendLogicalSignals(dev.MonitorMeasuredData.MonitorAmpStateList.Last().SignalState);
            }
            else
            {
                ampState.State = new AmpState();
                ampState.SignalState = new ExtendLogicalSignals();
            }

            // Pin counts repeat from that last state, so each slot's count history gains one entry
            // per tick even while the device is offline.
            for (int i = 0; i < dev.SelectedDigitalGraphItems.Count; i++)
            {
                dev.SelectedDigitalGraphItems[i].OnOffCount = ampState.State.PinCounts[i];
                dev.SelectedDigitalGraphItems[i].OnOffCounts.Add(ampState.State.PinCounts[i]);
            }

            dev.MonitorMeasuredData.MonitorAmpStateList.Add(ampState);
            dev.MonitorMeasuredData.RealAmpStateDataCount++;
        }
    }
}

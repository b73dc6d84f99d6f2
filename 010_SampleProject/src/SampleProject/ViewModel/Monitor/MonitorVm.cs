/*
 * Builds the live monitor view for servo drives, filling per-device lists of monitor items with
 * graph points and current values. Shown rebuilds each edit device's item lists and starts a
 * once-per-second polling subscription, and Closing removes it. On each tick the selected, online
 * device is read once, and every item gets one new point. A state snapshot is also appended to a
 * buffer capped at 100 entries, and item histories are trimmed in step with it. The newest
 * snapshot then sets each item's current value. When a read fails, the previous value is repeated,
 * or zero if the item has no history yet.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using System.Windows;
using OxyPlot;
using CyleVik.Models;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;


namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// MonitorPage のViewModel
    /// </summary>
    public class MonitorVm : PageVmBase
    {
        #region member
        /// <summary>
        /// Used both as the time (X) value of every recorded DataPoint and as each device's
        /// SamplingCycle; UpdateGridOnSeekPositionValue does nothing while SamplingCycle is 0.
        /// </summary>
        const int SamplingValue = 1000;

        /// <summary>
        /// GetValueFromState maps variable 21 to AlarmNo; Internal items with this number or 0 plot
        /// CommandValue directly instead of parsing DisplayValue.
        /// </summary>
        const int WarningCommand2FVarNo = 21;

        /// <summary>
        /// MonitorPolling drops the oldest snapshot once the buffer holds more than this many, so
        /// after trimming it holds exactly 100.
        /// </summary>
        const int StateDataBufMaxCount = 100;

        ServoAmp selectedAmp = null;
        MonitorPageVm.SignalLabelTypeItem selectedSignalLabelType = null;

        bool isPulseOffsetMode = false;

        MonitorDisplayTypes selectedMonitorDisplayType = MonitorDisplayTypes.GraphDisplay;

        /// <summary>
        /// Guards isPollingStop so that a tick handler already running finishes before StopPolling
        /// returns, and so that later ticks return without sampling.
        /// </summary>
        object lockPollingObject = new object();
        bool isPollingStop = true;
        #endregion


        #region public property
        /// <summary>
        /// 制御方法リスト
        /// </summary>
        public List<MonitorPageVm.SignalLabelTypeItem> SignalLabelTypeList { get; } = new List<MonitorPageVm.SignalLabelTypeItem>();
        #endregion


        #region property
        /// <summary>
        /// 選択中のドライブ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get => selectedAmp;
            set
            {
                selectedAmp = value;
                // Every list property below reads from the selected amp, so all of them are
                // re-announced to let bindings pick up the new device's collections.
                OnPropertyChanged(() => SelectedAmp);

                OnPropertyChanged(() => IsOnline);

                OnPropertyChanged(() => MonitorItemInternal);
                OnPropertyChanged(() => MonitorItemEncorderInfo);
                OnPropertyChanged(() => MonitorItemAnalogInput);
                OnPropertyChanged(() => MonitorItemPulse);
                OnPropertyChanged(() => MonitorItemPhysicStatus);
                OnPropertyChanged(() => MonitorItemLogicInStatus);
                OnPropertyChanged(() => MonitorItemLogicOutStatus);

                OnPropertyChanged(() => ExistsMonitorItemAnalogInput);
            }
        }

        /// <summary>
        /// オンライン状態か
        /// </summary>
        public bool IsOnline
        {
            get
            {
                var id = SelectedAmp?.IsOnline ?? false;
                var usb = SelectedAmp?.IsUsbBP ?? false;

                // True only when the selected amp reports online and its IsUsbBP flag is false;
                // with no amp selected both read false, so this is false.
                return id && !usb;
            }
        }

        /// <summary>
        /// PULSE値をオフセットするか
        /// </summary>
        public bool IsPulseOffsetMode
        {
            get => isPulseOffsetMode;
            set
            {
                isPulseOffsetMode = value;
                // The setter then calls PulseReset, so switching the mode immediately captures or
                // clears the pulse offsets on every edit device.
                OnPropertyChanged(() => IsPulseOffsetMode);

                // PULSE値のカウンタをリセット
                PulseReset();
            }
        }

        /// <summary>
        /// ディスプレイ表示の選択
        /// </summary>
        public MonitorDisplayTypes SelectedMonitorDisplayType
        {
            get => selectedMonitorDisplayType;
            set
            {
                selectedMonitorDisplayType = value;
                OnPropertyChanged(() => SelectedMonitorDisplayType);

                // モニタ表示の変数なので、画面起動後に編集しても安全（リストを破棄しない）
                foreach (var targetDevice in PanatermManager.Instance.EditDevices)
                {
                    // Applies the choice to the physical, logical-input and logical-output items
                    // of every edit device; items created later by InitAmpMonitorArray take it
                    // only for the physical list.
                    UpdateMinitorTypeList(targetDevice, selectedMonitorDisplayType);
                }
            }
        }

        /// <summary>
        /// 表示している制御方法リストで選択している制御方法
        /// </summary>
        public MonitorPageVm.SignalLabelTypeItem SelectedSignalLabelType
        {
            get => selectedSignalLabelType;
            set
            {
                selectedSignalLabelType = value;
                OnPropertyChanged(() => SelectedSignalLabelType);

                // A null selection is stored but leaves item labels unchanged; InitAmpMonitorArray
                // dereferences this property, so it must be non-null when item lists are rebuilt.
                if (value != null)
                {
                    UpdateGridSignalLabelType(value.Type);
                }
            }
        }

        /// <summary>
        /// Analog入力が 0番以外のアイテムが存在するかどうか
        /// </summary>
        public bool ExistsMonitorItemAnalogInput
        {
            get
            {
                // Counts the filtered list, so items whose SignalNickName is "NONE" do not count;
                // an amp with only such items yields false.
                if (MonitorItemAnalogInput.Count > 0)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// 内部情報表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemInternal
        {
            get
            {
                if (SelectedAmp != null)
                {
                    return SelectedAmp.MonitorItemInternal;
                }

                // With no amp selected, a fresh empty collection is returned on each read, so
                // nothing added to it is kept.
                return new ObservableCollection<MonitorItem>();
            }
        }

        /// <summary>
        /// PULSE値表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemPulse
        {
            get
            {
                if (SelectedAmp != null)
                {
                    return SelectedAmp.MonitorItemPulse;
                }

                return new ObservableCollection<MonitorItem>();
            }
        }

        /// <summary>
        /// エンコーダ情報表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemEncorderInfo
        {
            get
            {
                if (SelectedAmp != null)
                {
                    return SelectedAmp.MonitorItemEncorderInfo;
                }

                return new ObservableCollection<MonitorItem>();
            }
        }

        /// <summary>
        /// アナログ入力表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemAnalogInput
        {
            get
            {
                var amp = selectedAmp;

                if (amp == null)
                {
                    return new ObservableCollection<MonitorItem>();
                }

                var mode = GetCurrentControlMode(amp);

                // Returns a new filtered copy on each read; bindings get a new instance after
                // every change notification, and edits to it do not reach the amp's own list.
                return new ObservableCollection<MonitorItem>(amp.MonitorItemAnalogInput.Where(item => item.SignalNickName != "NONE"));
            }
        }

        /// <summary>
        /// 物理入出力表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemPhysicStatus
        {
            get
            {
                if (SelectedAmp != null)
                {
                    return SelectedAmp.MonitorItemPhysicStatus;
                }

                return new ObservableCollection<MonitorItem>();
            }
        }

        /// <summary>
        /// 論理入力表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemLogicInStatus
        {
            get
            {
                var amp = selectedAmp;

                if (amp == null)
                {
                    return new ObservableCollection<MonitorItem>();
                }

                var mode = GetCurrentControlMode(amp);

                // Only items valid for the current control mode are shown; the mode comes from the
                // Internal variable-0 item's CommandValue, so the list can change as that value
                // changes.
                return new ObservableCollection<MonitorItem>(amp.MonitorItemLogicInStatus.Where(item => item.IsValid(mode)));
            }
        }

        /// <summary>
        /// 論理出力表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemLogicOutStatus
        {
            get
            {
                var amp = selectedAmp;

                if (amp == null)
                {
                    return new ObservableCollection<MonitorItem>();
                }

                var mode = GetCurrentControlMode(amp);

                return new ObservableCollection<MonitorItem>(amp.MonitorItemLogicOutStatus.Where(item => item.IsValid(mode)));
            }
        }
        #endregion property


        #region public functions
        /// <summary>
        /// モニタページ 初期化処理
        /// </summary>
        public MonitorVm()
        {
            // Selecting the first label type here runs the SelectedSignalLabelType setter, which
            // also guarantees InitAmpMonitorArray a non-null selection afterwards.
            InitSignalLabelTypeList();
        }

        /// <summary>
        /// シャドーウシンドウ　初期化
        /// </summary>
        public override void Shown()
        {
            // このページに表示されているドライブに、表示させて良いモニタ表示リストを反映する
            foreach (var targetDevice in PanatermManager.Instance.EditDevices)
            {
                // Rebuilds every device's item lists and clears its measured data before polling
                // starts, so points from an earlier session are not mixed in.
                InitAmpMonitorArray(targetDevice);
            }

            // StartPolling clears measured data again, rebuilds the pin-count targets from the
            // digital graph items and subscribes the tick handler.
            StartPolling();

            // Set after the lists are rebuilt so the change notifications expose the new items;
            // null when no edit device is selected, which empties every list.
            SelectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();

            var windowList = System.Windows.Application.Current.Windows.OfType<Window>();

            var tempVmList = new List<DialogVmBase>();
            windowList.ToList().ForEach(window =>
            {
                var windowVm = window?.DataContext as DialogWindowVm;
                if (windowVm != null)
                {
                    if (windowVm.DialogPageVm is DialogVmBase dialogVmBase)
                    {
                        tempVmList.Add(dialogVmBase);
                    }
                }
            });
        }

        /// <summary>
        /// シャドーウィンドウ　クローズ判定
        /// </summary>
        /// <param name="closeReason"></param>
        /// <returns></returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Returns false in every case; its only effect is to unsubscribe the tick handler and
            // raise the stop flag.
            StopPolling();

            return false;
        }

        /// <summary>
        /// ポーリング情報の初期化
        /// </summary>
        /// <param name="dmDevList"></param>
        public void UpdateOnAddDevice(List<ServoAmp> dmDevList)
        {
            foreach (var newAmp in dmDevList)
            {
                // Builds item lists for newly added devices only; it neither clears other devices
                // nor subscribes to polling.
                InitAmpMonitorArray(newAmp);
            }
        }

        /// <summary>
        /// 選択アンプに対するモニタ情報をデータグリッドに更新する
        /// </summary>
        public void UpdateMonitorDataGrid()
        {
            // After the amp refreshes its items, all seven lists are re-announced; the analog and
            // logical lists are rebuilt as filtered copies on the next read.
            SelectedAmp?.UpdateMonitorItems();

            OnPropertyChanged(() => MonitorItemInternal);
            OnPropertyChanged(() => MonitorItemPulse);
            OnPropertyChanged(() => MonitorItemEncorderInfo);
            OnPropertyChanged(() => MonitorItemAnalogInput);
            OnPropertyChanged(() => MonitorItemPhysicStatus);
            OnPropertyChanged(() => MonitorItemLogicInStatus);
            OnPropertyChanged(() => MonitorItemLogicOutStatus);
        }

        /// <summary>
        /// 選択ドライブのモニタリング
        /// ※ポーリング処理から呼ばれる
        /// </summary>
        public bool MonitorPolling(ServoAmp targetDevice)
        {
            // Any exception, including a FormatException from double.Parse on a non-numeric
            // DisplayValue, is logged and turns into a false result, leaving whatever points were
            // added before the failure.
            try
            {
                var ret = false;

                if (targetDevice.IsOnline)
                {
                    // The result is false when either read returned null, even though a sample
                    // with carried-over values is still recorded.
                    ret = GetMonitorData(targetDevice, SamplingValue);
                }
                else // オフラインの場合
                {
                    // An offline device always yields false here, but AddResultForOffline still
                    // appends one repeated point per item so the timelines stay the same length.
                    AddResultForOffline(targetDevice, SamplingValue);
                }

                // モニタ情報が100個を超える場合は、古いものから捨てる
                if (targetDevice.MonitorMeasuredData.MonitorAmpStateList.Count > StateDataBufMaxCount)
                {
                    // Each poll appends exactly one snapshot, so dropping one when the count
                    // reaches 101 holds the buffer at 100; StateStartIndex counts the dropped
                    // entries so absolute indexes still resolve.
                    targetDevice.MonitorMeasuredData.MonitorAmpStateList.RemoveAt(0);
                    targetDevice.MonitorMeasuredData.StateStartIndex++;

                    // 内部情報
                    foreach (var item in targetDevice.MonitorItemInternal)
                    {
                        // Each poll also appends one point to every item, so removing the first
                        // point of both series shortens each item's history by the same amount as
                        // the state list.
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }

                    foreach (var item in targetDevice.MonitorItemPulse)
                    {
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }

                    foreach (var item in targetDevice.MonitorItemEncorderInfo)
                    {
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }

                    foreach (var item in targetDevice.MonitorItemAnalogInput)
                    {
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }

                    foreach (var item in targetDevice.MonitorItemPhysicStatus)
                    {
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }

                    foreach (var item in targetDevice.MonitorItemLogicInStatus)
                    {
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }

                    foreach (var item in targetDevice.MonitorItemLogicOutStatus)
                    {
                        item.CommandValues.RemoveAt(0);
                        item.DisplayValues.RemoveAt(0);
                    }
                }

                // RealAmpStateDataCount counts every sample ever added, so count minus one is the
                // absolute index of the snapshot just stored; the current values shown are taken
                // from it.
                UpdateGridOnSeekPositionValue(targetDevice, targetDevice.MonitorMeasuredData.RealAmpStateDataCount - 1);

                return ret;
            }
            catch (Exception e)
            {
                P7Log.Print(P7LogTypes.Exception, $"モニタデータの取得処理エラー StackTrace:{e.StackTrace}\nMessage:{e.Message}");
                return false;
            }
        }
        #endregion


        #region private functions
        /// <summary>
        /// モニタ情報収集
        /// </summary>
        private void StartPolling()
        {
            // Every edit device is reset here, including ones that are not selected and so are
            // never sampled by PollingMethod.
            foreach (var amp in PanatermManager.Instance.EditDevices)
            {
                amp.ClearMonitorMeasuredData();

                // Only devices online at the moment polling starts are marked as measuring
                // targets; the flag is not updated when a device connects later.
                amp.IsMeasuringTarget = amp.IsOnline;

                amp.MonitorMeasuredData.SamplingCycle = SamplingValue;

                foreach (var itemPhy in amp.SelectedDigitalGraphItems)
                {
                    // PinNo is cast to byte, keeping only its low 8 bits; the order of these
                    // targets matches the order of SelectedDigitalGraphItems, which GetMonitorData
                    // relies on when it reads PinCounts by index.
                    amp.MonitorMeasuredData.HighLowCountTarget.Add((byte)itemPhy.PinNo);
                }

                foreach (var itemPhy in amp.MonitorItemPhysicStatus)
                {
                    // Clears the physical items' ON/OFF counters so each session counts from zero.
                    itemPhy.OnOffCount = 0;
                    itemPhy.OnOffCounts.Clear();
                }

                foreach (var itemPulse in amp.MonitorItemPulse)
                {
                    // Offsets are reset to zero whatever IsPulseOffsetMode is set to; they are
                    // captured again only when that property is set.
                    itemPulse.OffsetValue = 0;
                }
            }

            lock (lockPollingObject)
            {
                // The flag is cleared before the handler is subscribed, so the first tick after
                // subscribing is not rejected.
                isPollingStop = false;
            }

            // Removing a handler that is not attached does nothing, so removing first and then
            // adding leaves exactly one subscription however often StartPolling runs.
            PollingManager.Instance.Event_Every1sec -= PollingMethod;
            PollingManager.Instance.Event_Every1sec += PollingMethod;
        }

        /// <summary>
        /// モニタ情報収集停止
        /// </summary>
        private void StopPolling()
        {
            lock (lockPollingObject)
            {
                isPollingStop = true;
            }

            // The flag is set under the lock first, so a tick already inside the lock completes,
            // and any tick that gets the lock afterwards returns at once.
            PollingManager.Instance.Event_Every1sec -= PollingMethod;
        }

        private void PollingMethod(object sender, PollingEventArgs e)
        {
            try
            {
                // The device is looked up by SequenceNo in the current edit list before taking the
                // lock; if SelectedAmp is null the resulting exception is caught and logged below.
                var amp = PanatermManager.Instance.EditDevices.FirstOrDefault(d => d.SequenceNo == SelectedAmp.SequenceNo);
                lock (lockPollingObject)
                {
                    // Checked inside the lock so that a tick raised while StopPolling runs does
                    // not sample after stopping.
                    if (isPollingStop)
                    {
                        return;
                    }

                    // 接続されているドライブが選択されているドライブ
                    if (amp != null && amp.IsOnline)
                    {
                        // Only the selected device is sampled, and only while online, so
                        // MonitorPolling's offline branch is not reached from this handler.
                        MonitorPolling(amp);
                    }
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, $"ポーリング処理エラー StackTrace:{ex.StackTrace}\nMessage:{ex.Message}");
            }
        }

        /// <summary>
        /// ドライブのステートを取得する
        /// </summary>
        /// <returns></returns>
        private bool GetMonitorData(ServoAmp dev, int time)
        {
            var ret = true;

            // HighLowCountTarget lists the pins whose toggle counts the drive should report;
            // state.PinCounts[i] is later read for the i-th digital graph item.
            var state = dev.GetReadArrays(0, dev.MonitorMeasuredData.HighLowCountTarget.ToArray());
            var signalState = dev.GetLogicalSignals();

            // エラー(NULLが帰ってきていたら)
            if (state == null || signalState == null)
            {
                // A failed read still produces a full sample below: values are carried forward, so
                // graphs keep one point per poll.
                ret = false;
            }

            // The snapshot stored for this poll; UpdateGridOnSeekPositionValue later re-reads
            // current values from it by index.
            var monitorAmpState = new MonitorAmpState();

            // 得られたデータを反映させる
            monitorAmpState.Time = time;

            // モニタ状態がオンラインで state が取得に成功している場合
            if (state != null)
            {
                // These four lists take their values from AmpState by variable number; items with
                // an unmapped number repeat their last point or start at 0.
                SetResultFromAmpState(time, dev.MonitorItemInternal, state);
                SetResultFromAmpState(time, dev.MonitorItemEncorderInfo, state);
                SetResultFromAmpState(time, dev.MonitorItemAnalogInput, state);
                SetResultFromAmpState(time, dev.MonitorItemPulse, state);

                // The analog list is a filtered copy, so it has to be re-announced for the view to
                // see the new values.
                OnPropertyChanged("MonitorItemAnalogInput");

                // モニタ状態がオンラインで state が取得に成功している場合は物理入力モニタからX3フォーマットを探す
                foreach (var item in dev.MonitorItemPhysicStatus)
                {
                    if (item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                    {
                        // X3 physical signals come from AmpState, not from the logical-signal
                        // read, so they are filled here; SetResultFromExtendedSignalState skips
                        // them.
                        item.CommandValue = state.X3PhysicalSignals[item.Command2FX3PhysicalSignalBit] ? 1 : 0;

                        item.CommandValues.Add(new DataPoint(time, item.CommandValue));
                        item.DisplayValues.Add(new DataPoint(time, double.Parse(item.DisplayValue)));
                    }
                }

                monitorAmpState.State = state;
            }
            else
            {
                // オフラインの場合
                if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
                {
                    // 直前の値をそのまま入れる
                    monitorAmpState.State = new AmpState(dev.MonitorMeasuredData.MonitorAmpStateList.Last().State);
                }
                else
                {
                    // With no earlier snapshot, a default AmpState is stored; its PinCounts must
                    // still have an entry for each digital graph item, since the loop below
                    // indexes them.
                    monitorAmpState.State = new AmpState();
                }

                // When the state read fails, these lists repeat their last value, and the X3
                // physical items are handled on the next line by the same filter.
                SetResultForOffline(time, dev.MonitorItemInternal);
                SetResultForOffline(time, dev.MonitorItemEncorderInfo);
                SetResultForOffline(time, dev.MonitorItemAnalogInput);
                SetResultForOffline(time, dev.MonitorItemPulse);

                // 物理入力モニタのX3フォーマットは直前の値をそのまま入れる
                SetResultForOffline(time, dev.MonitorItemPhysicStatus.Where(item => item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3));
            }

            if (signalState != null)
            {
                var mode = ControlModeTypes.Position;

                if (state != null)
                {
                    // The mode is cast through byte, so only the low 8 bits of ControlMode are
                    // used; for example, 258 gives the same mode as 2.
                    mode = (ControlModeTypes)(byte)state.ControlMode;
                }
                else
                {
                    // Without a fresh state, the mode last recorded on the Internal variable-0
                    // item is used, and Position is kept when that item does not exist.
                    var modeItem = dev.MonitorItemInternal.Where(x => x.Type == MonitorItemType.Internal && x.Command2FVarNo == 0).FirstOrDefault();
                    if (modeItem != null)
                    {
                        mode = modeItem.CurrentControlMode;
                    }
                }

                // The physical list is passed too; its X3 items are skipped inside, so each
                // physical item gets exactly one point per poll across both reads.
                SetResultFromExtendedSignalState(time, dev.MonitorItemPhysicStatus, signalState, mode);

                SetResultFromExtendedSignalState(time, dev.MonitorItemLogicInStatus, signalState, mode);
                SetResultFromExtendedSignalState(time, dev.MonitorItemLogicOutStatus, signalState, mode);

                OnPropertyChanged(() => MonitorItemLogicInStatus);
                OnPropertyChanged(() => MonitorItemLogicOutStatus);

                monitorAmpState.SignalState = signalState;
            }
            else
            {
                // オフラインの場合
                if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
                {
                    // 直前の値をそのまま入れる
                    monitorAmpState.SignalState = new ExtendLogicalSignals(dev.MonitorMeasuredData.MonitorAmpStateList.Last().SignalState);
                }
                else
                {
                    monitorAmpState.SignalState = new ExtendLogicalSignals();
                }

                SetResultForOffline(time, dev.MonitorItemLogicInStatus);
                SetResultForOffline(time, dev.MonitorItemLogicOutStatus);

                // モニタ状態がオフラインで state が取得に失敗している場合は物理入力モニタからX3フォーマット以外を探す
                foreach (var item in dev.MonitorItemPhysicStatus)
                {
                    if (item.Type != MonitorItemType.PhysicalInputSignalX3 && item.Type != MonitorItemType.PhysicalOutputSignalX3)
                    {
                        if (item.CommandValues.Count > 0)
                        {
                            // Only the non-X3 physical items are repeated here, because the X3
                            // ones were already updated from the state read or its carry-over
                            // above.
                            item.CommandValue = (int)(item.CommandValues.Last().Y);
                            item.CommandValues.Add(new DataPoint(time, item.CommandValues.Last().Y));
                        }
                        else
                        {
                            item.CommandValue = 0;
                            item.CommandValues.Add(new DataPoint(time, 0));
                        }

                        item.DisplayValues.Add(new DataPoint(time, double.Parse(item.DisplayValue)));
                    }
                }
            }

            // デジタルグラフ項目に ON/OFF 回数を反映する
            for (int i = 0; i < dev.SelectedDigitalGraphItems.Count; i++)
            {
                // When the state read failed, the copied previous snapshot is used, so the ON/OFF
                // counts stay flat instead of growing.
                dev.SelectedDigitalGraphItems[i].OnOffCount = monitorAmpState.State.PinCounts[i];
                dev.SelectedDigitalGraphItems[i].OnOffCounts.Add(monitorAmpState.State.PinCounts[i]);
            }

            // drive state の情報を蓄積する
            dev.MonitorMeasuredData.MonitorAmpStateList.Add(monitorAmpState);

            // Incremented once per sample and never reduced by trimming, unlike the buffer's
            // Count, which stays at 100.
            dev.MonitorMeasuredData.RealAmpStateDataCount++;

            return ret;
        }


        /// <summary>
        /// オフライン時のモニタリング
        /// </summary>
        private void AddResultForOffline(ServoAmp dev, int time)
        {
            // All seven lists get one repeated point, matching the one-point-per-item rule that
            // MonitorPolling's trimming depends on.
            SetResultForOffline(time, dev.MonitorItemInternal);
            SetResultForOffline(time, dev.MonitorItemPulse);
            SetResultForOffline(time, dev.MonitorItemEncorderInfo);
            SetResultForOffline(time, dev.MonitorItemAnalogInput);
            SetResultForOffline(time, dev.MonitorItemPhysicStatus);
            SetResultForOffline(time, dev.MonitorItemLogicInStatus);
            SetResultForOffline(time, dev.MonitorItemLogicOutStatus);

            var monitorAmpState = new MonitorAmpState();
            monitorAmpState.Time = time;
            // The snapshot copies the last stored state and signals so that the current values
            // reapplied from it stay unchanged while offline.
            if (dev.MonitorMeasuredData.MonitorAmpStateList.Count > 0)
            {
                // 直前の値をそのまま入れる
                monitorAmpState.State = new AmpState(dev.MonitorMeasuredData.MonitorAmpStateList.Last().State);
                monitorAmpState.SignalState = new ExtendLogicalSignals(dev.MonitorMeasuredData.MonitorAmpStateList.Last().SignalState);
            }
            else
            {
                // The first offline sample stores default state and signal objects, so every value
                // read back from them is whatever those types hold by default.
                monitorAmpState.State = new AmpState();
                monitorAmpState.SignalState = new ExtendLogicalSignals();
            }

            for (int i = 0; i < dev.SelectedDigitalGraphItems.Count; i++)
            {
                // With a copied state these counts equal the previous sample's; with a default
                // state the values come from a new AmpState.
                dev.SelectedDigitalGraphItems[i].OnOffCount = monitorAmpState.State.PinCounts[i];
                dev.SelectedDigitalGraphItems[i].OnOffCounts.Add(monitorAmpState.State.PinCounts[i]);
            }


            // drive state の情報を蓄積する
            dev.MonitorMeasuredData.MonitorAmpStateList.Add(monitorAmpState);

            // Keeps the absolute sample count in step with the buffer so MonitorPolling's index of
            // the newest snapshot stays correct.
            dev.MonitorMeasuredData.RealAmpStateDataCount++;

            return;
        }

        /// <summary>
        /// オフラインリストに結果をセット
        /// </summary>
        /// <param name="time"></param>
        /// <param name="itemList"></param>
        private void SetResultForOffline(int time, IEnumerable<MonitorItem> itemList)
        {
            foreach (MonitorItem item in itemList)
            {
                // The value is the previous Y truncated to int, or 0 for an item with no history;
                // for example, a last Y of 3.0 gives CommandValue 3 and adds a point (time, 3).
                // Internal items with variable 0 or 21 plot that CommandValue, and the others plot
                // a parse of DisplayValue.
                if (item.CommandValues.Count > 0)
                {
                    item.CommandValue = (int)(item.CommandValues.Last().Y);
                    item.CommandValues.Add(new DataPoint(time, item.CommandValues.Last().Y));
                }
                else
                {
                    item.CommandValue = 0;
                    item.CommandValues.Add(new DataPoint(time, 0));
                }

                // グラフ表示を実際の一覧の数値と相違がない様に調整 (ベース以外)
                if ((item.Type == MonitorItemType.Internal && item.Command2FVarNo == 0) 
                    || (item.Type == MonitorItemType.Internal && item.Command2FVarNo == WarningCommand2FVarNo))
                {
                    item.DisplayValues.Add(new DataPoint(time, item.CommandValue));
                }
                else
                {
                    item.DisplayValues.Add(new DataPoint(time, double.Parse(item.DisplayValue)));
                }
            }
        }

        /// <summary>
        /// リストに結果をセット
        /// </summary>
        /// <param name="time"> データ取得時間 </param>
        /// <param name="itemList"> ModitorItemのリスト </param>
        /// <param name="state"> AmpStateの値 </param>
        private void SetResultFromAmpState(int time, ObservableCollection<MonitorItem> itemList, AmpState state, bool isInsertFront = false)
        {
            foreach (MonitorItem item in itemList)
            {
                // 信号N.Oと値の紐付け→内部状態モニタ,エンコーダ情報の状態モニタ、アナログ入力モニタ
                var value = GetValueFromState(state, item.Command2FVarNo, out bool isEnableValue);
                // There are three cases in order: a value mapped from the state, otherwise the
                // last recorded Y, otherwise 0. Callers in this class never pass isInsertFront, so
                // points are always appended.
                if (isEnableValue)
                {
                    item.CommandValue = value;

                    if (isInsertFront)
                    {
                        // With isInsertFront the new point goes to the start of the series, while
                        // the carried-over value still comes from the last element.
                        item.CommandValues.Insert(0, new DataPoint(time, value));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, value));
                    }    
                }
                else if(item.CommandValues.Count > 0)
                {
                    item.CommandValue = (int)(item.CommandValues.Last().Y);
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, item.CommandValues.Last().Y));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, item.CommandValues.Last().Y));
                    }
                }
                else
                {
                    // An item with an unmapped variable number and no history starts its series at
                    // 0.
                    item.CommandValue = 0;
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, 0));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, 0));
                    }

                }

                // グラフ表示を実際の一覧の数値と相違がない様に調整 (ベース以外)
                if ((item.Type == MonitorItemType.Internal && item.Command2FVarNo == 0) 
                    || (item.Type == MonitorItemType.Internal && item.Command2FVarNo == WarningCommand2FVarNo))
                {
                    // The control-mode (0) and alarm (21) items plot the raw number so the graph
                    // matches the list; the other items plot their formatted DisplayValue as a
                    // double.
                    if (isInsertFront)
                    {
                        item.DisplayValues.Insert(0, new DataPoint(time, item.CommandValue));
                    }
                    else
                    {
                        item.DisplayValues.Add(new DataPoint(time, item.CommandValue));
                    }
                }
                else
                {
                    // double.Parse follows the current culture and throws on text that is not a
                    // number; MonitorPolling's catch turns that into a logged failure.
                    var temp = double.Parse(item.DisplayValue);

                    if (isInsertFront)
                    {
                        item.DisplayValues.Insert(0, new DataPoint(time, temp));
                    }
                    else
                    {
                        item.DisplayValues.Add(new DataPoint(time, temp));
                    }
                }
            }
        }

        /// <summary>
        /// AmpState から入力値取得
        /// </summary>
        private int GetValueFromState(AmpState state, int command2FVarNo, out bool isEnableValue)
        {
            int ret = 0;
            isEnableValue = true;
            // Variable numbers 0 to 22 and 42 to 45 map to AmpState fields; for example, 5 returns
            // Temperature and 30 returns 0 with isEnableValue false, so callers repeat the
            // previous point.
            switch (command2FVarNo)
            {
                // 制御入力 信号N.O（0番）
                case 0: { ret = state.ControlMode; break; }
                // 制御入力 信号N.O（1番）
                case 1: { ret = state.Pin14Voltage; break; }
                // 制御入力 信号N.O（2番）
                case 2: { ret = state.Pin16Voltage; break; }
                // 制御入力 信号N.O（3番）
                case 3: { ret = state.Pin18Voltage; break; }
                // 制御入力 信号N.O（4番）
                case 4: { ret = state.PowerSupplyVoltage; break; }
                // 制御入力 信号N.O（5番）
                case 5: { ret = state.Temperature; break; }
                // 制御入力 信号N.O（6番）
                case 6: { ret = state.CommandPulseSum; break; }
                // 制御入力 信号N.O（7番）
                case 7: { ret = state.EncoderFeedbackPulseSum; break; }
                // 制御入力 信号N.O（8番）
                case 8: { ret = state.EncoderDeviation; break; }
                // 制御入力 信号N.O（9番）
                case 9: { ret = state.EncoderSingleTurn; break; }
                // 制御入力 信号N.O（10番）
                case 10: { ret = state.EncoderMultiTurn; break; }
                // 制御入力 信号N.O（11番）
                case 11: { ret = state.EncoderStatus; break; }
                // 制御入力 信号N.O（12番）
                case 12: { ret = state.ExternalScaleFeedbackPulseSum; break; }
                // 制御入力 信号N.O（13番）
                case 13: { ret = state.ExternalScaleDeviation; break; }
                // 制御入力 信号N.O（14番）
                case 14: { ret = state.ExternalScaleAbsolutePosition; break; }
                // 制御入力 信号N.O（15番）
                case 15: { ret = state.ExternalScaleStatus; break; }
                // 制御入力 信号N.O（16番）
                case 16: { ret = state.PositionDeviation; break; }
                // 制御入力 信号N.O（17番）
                case 17: { ret = state.RealSpeed; break; }
                // 制御入力 信号N.O（18番）
                case 18: { ret = state.Torque; break; }
                // 制御入力 信号N.O（19番）
                case 19: { ret = state.LoadRate; break; }
                // 制御入力 信号N.O（20番）
                case 20: { ret = state.RegenerationLoadRate; break; }
                // 制御入力 信号N.O（21番）
                case 21: { ret = state.AlarmNo; break; }
                // 制御入力 信号N.O（22番）
                case 22: { ret = state.ErrorStatusNo; break; }
                // 制御入力 信号N.O（42アンプ負荷率）
                case 42: { ret = state.AmpDeratingMonitor; break; }
                // 制御入力 信号N.O（43加圧方向）
                case 43: { ret = state.PressureDirection; break; }
                // 制御入力 信号N.O（44加圧量）
                case 44: { ret = state.PressureActual; break; }
                // 制御入力 信号N.O（45加圧偏差）
                case 45: { ret = state.PressureDeviation; break; }

                // An unmapped number leaves ret at 0; UpdateGridOnSeekPositionValue discards the
                // flag, so such items show 0 there.
                default:
                    isEnableValue = false;
                    break;
            }

            return ret;
        }

        /// <summary>
        /// リストに結果をセット
        /// </summary>
        /// <param name="time"> データ取得時間 </param>
        /// <param name="itemList"> ModitorItemのリスト </param>
        /// <param name="state"> LogicalSignalsの値 </param>
        /// <param name="controlMode"> 制御モード </param>
        private void SetResultFromExtendedSignalState(int time, ObservableCollection<MonitorItem> itemList, ExtendLogicalSignals state, ControlModeTypes controlMode, bool isInsertFront = false)
        {
            foreach (MonitorItem item in itemList)
            {
                // X3 physical items get their values from AmpState, so they are skipped here to
                // avoid a second point per poll.
                if (item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    continue;
                }

                // 信号N.Oと値の紐付け
                var value = GetValueFromExtendedSignalState(item, state, out bool isEnableValue);
                if (isEnableValue)
                {
                    item.CommandValue = value;
                    // The control mode is written on every non-X3 item whether or not a fresh
                    // value was read, so IsValid filtering uses the mode of this poll.
                    item.CurrentControlMode = controlMode;
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, value));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, value));
                    }
                    
                }
                else if (item.CommandValues.Count > 0)
                {
                    item.CommandValue = (int)(item.CommandValues.Last().Y);
                    item.CurrentControlMode = controlMode;
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, item.CommandValues.Last().Y));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, item.CommandValues.Last().Y));
                    }
                }
                else
                {
                    item.CommandValue = 0;
                    item.CurrentControlMode = controlMode;
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, 0));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, 0));
                    }
                }

                // DisplayValue is parsed after CommandValue has been set, so it is read once the
                // new value is in place.
                if (isInsertFront)
                {
                    item.DisplayValues.Insert(0, new DataPoint(time, double.Parse(item.DisplayValue)));
                }
                else
                {
                    item.DisplayValues.Add(new DataPoint(time, double.Parse(item.DisplayValue)));
                }
                
            }
        }

        /// <summary>
        /// LogicalSignals から入力値取得
        /// </summary>
        private int GetValueFromExtendedSignalState(MonitorItem item, ExtendLogicalSignals state, out bool isEnableValue)
        {
            int ret = 0;
            isEnableValue = true;
            switch (item.Type)
            {
                // Bits 32 and above wrap into the same array at bit minus 32; for example, bit 35
                // reads PhysicalInputSignal[3], the same slot as bit 3.
                case MonitorItemType.PhysicalInputSignalX4:
                    // LSBから
                    if (item.Command33PhysicalSignalBit < 32)
                    {
                        ret = state.PhysicalInputSignal[item.Command33PhysicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        ret = state.PhysicalInputSignal[item.Command33PhysicalSignalBit - 32] ? 1 : 0;
                    }
                    break;
                case MonitorItemType.PhysicalOutputSignalX4:
                    // LSBから
                    if (item.Command33PhysicalSignalBit < 32)
                    {
                        ret = state.PhysicalOutputSignal[item.Command33PhysicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        ret = state.PhysicalOutputSignal[item.Command33PhysicalSignalBit - 32] ? 1 : 0;
                    }
                    break;

                case MonitorItemType.LogicalInputSignal:
                    // A 2F bit of -1 or below marks an item with no 2F position, which is then
                    // read from the extended array by its 33 bit.
                    if (item.Command2FLogicalSignalBit > -1)
                    {
                        ret = state.LogicalInputSignal[item.Command2FLogicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        ret = state.ExtendedLogicalInputSignal[item.Command33LogicalSignalBit] ? 1 : 0;
                    }
                    break;
                case MonitorItemType.LogicalOutputSignal:
                    if (item.Command2FLogicalSignalBit > -1)
                    {
                        // Output-list items flagged IsInput read the input array at the raw bit;
                        // true outputs subtract 32, so bit 40 reads LogicalOutputSignal[8], and
                        // the 2F bits of true outputs are expected to be 32 or higher.
                        if (item.IsInput)
                        {
                            ret = state.LogicalInputSignal[item.Command2FLogicalSignalBit] ? 1 : 0;
                        }
                        else
                        {
                            ret = state.LogicalOutputSignal[item.Command2FLogicalSignalBit - 32] ? 1 : 0;
                        }
                    }
                    else
                    {
                        ret = state.ExtendedLogicalOutputSignal[item.Command33LogicalSignalBit] ? 1 : 0;
                    }
                    break;
                // Types outside the four signal kinds return 0 and flag the value as unavailable.
                default:
                    isEnableValue = false;
                    break;
            }

            return ret;
        }

        /// <summary>
        /// 履歴をさかのぼって採取している場合のデータグリッドの更新 insert
        /// </summary>
        /// <param name="amp"> ドライブの情報 </param>
        /// <param name="index"> ドライブがもつモニタ状態データのコレクションの位置 </param>
        private void UpdateGridOnSeekPositionValue(ServoAmp amp, int index)
        {
            // サンプリング周期が 0 なら実行しない
            // 最新より未来の指定について実行しない
            // 古すぎる指定はモニタ失敗と判定できるように insert での描画によって示す
            if (amp.MonitorMeasuredData.SamplingCycle == 0 || index < 0)
            {
                return;
            }

            // StateStartIndex is the absolute index of the buffer's first entry, so list position
            // = index minus firstIndex.
            var firstIndex = amp.MonitorMeasuredData.StateStartIndex;
            var lastIndex = firstIndex + amp.MonitorMeasuredData.MonitorAmpStateList.Count;

            // For example, with 101 samples taken and one trimmed, firstIndex is 1 and index is
            // 100, which passes this check and maps to list position 99, the newest entry.
            if(firstIndex > index || lastIndex < index)
            {
                return;
            }

            // A null entry in the buffer is skipped, leaving the current values unchanged.
            var monitorAmpState = amp.MonitorMeasuredData.MonitorAmpStateList[index - firstIndex];

            if (monitorAmpState == null)
            {
                return;
            }

            foreach (var item in amp.MonitorItemInternal)
            {
                // These values only set CommandValue; no graph points are added, so this never
                // changes series lengths.
                var value = GetValueFromState(monitorAmpState.State, item.Command2FVarNo, out _);
                item.CommandValue = value;
            }
            foreach (var item in amp.MonitorItemPulse)
            {
                var value = GetValueFromState(monitorAmpState.State, item.Command2FVarNo, out _);
                item.CommandValue = value;
            }
            foreach (var item in amp.MonitorItemEncorderInfo)
            {
                var value = GetValueFromState(monitorAmpState.State, item.Command2FVarNo, out _);
                item.CommandValue = value;
            }
            foreach (var item in amp.MonitorItemAnalogInput)
            {
                // Analog items take the snapshot's control mode before their value is set, with
                // the same byte cast used in GetMonitorData.
                item.CurrentControlMode = (ControlModeTypes)(byte)monitorAmpState.State.ControlMode;
                var value = GetValueFromState(monitorAmpState.State, item.Command2FVarNo, out _);
                item.CommandValue = value;
            }

            // 物理入出力モニタはX3探索も合わせて行う
            foreach (var item in amp.MonitorItemPhysicStatus)
            {
                if (item.Type == MonitorItemType.PhysicalInputSignalX3
                    || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    // X3 items read their bit from the stored AmpState, and the other physical
                    // items read the stored logical-signal snapshot.
                    item.CommandValue = monitorAmpState.State.X3PhysicalSignals[item.Command2FX3PhysicalSignalBit] ? 1 : 0;
                }
                else
                {
                    item.CurrentControlMode = (ControlModeTypes)(byte)monitorAmpState.State.ControlMode;
                    var value = GetValueFromExtendedSignalState(item, monitorAmpState.SignalState, out _);
                    item.CommandValue = value;
                }
            }

            // Logical items keep the CurrentControlMode set during sampling, since only their
            // value is reapplied here.
            foreach (var item in amp.MonitorItemLogicInStatus)
            {
                var value = GetValueFromExtendedSignalState(item, monitorAmpState.SignalState, out _);
                item.CommandValue = value;
            }
            foreach (var item in amp.MonitorItemLogicOutStatus)
            {
                var value = GetValueFromExtendedSignalState(item, monitorAmpState.SignalState, out _);
                item.CommandValue = value;
            }
        }

        /// <summary>
        /// PULSEモニタリリセット
        /// </summary>
        private void PulseReset()
        {
            // モニタ表示の変数なので、画面起動後に編集しても安全（リストを破棄しない）
            foreach (var targetDevice in PanatermManager.Instance.EditDevices)
            {
                foreach (var item in targetDevice.MonitorItemPulse)
                {
                    // Each pulse item copies the page-wide mode; when it is enabled the current
                    // CommandValue becomes the offset baseline, and when it is disabled the offset
                    // is cleared to 0.
                    item.IsPulseOffsetMode = IsPulseOffsetMode;

                    // カウンタのクリア 
                    if (item.IsPulseOffsetMode)
                    {
                        item.OffsetValue = item.CommandValue;
                    }
                    else
                    {
                        item.OffsetValue = 0;
                    }
                }
            }
        }

        /// <summary>
        /// モニタ情報の初期化
        /// </summary>
        /// <param name="amp"></param>
        private void InitAmpMonitorArray(ServoAmp amp)
        {
            // A null device is ignored so callers can pass list entries without checking them
            // first.
            if (amp == null)
            {
                return;
            }

            // Ampに読み込んでいるMonitor参照順序データを popup menu にしたがって並び替える
            var pinInfoArray = amp.GetInitMonitorPinInfoList();

            // Measured data is cleared before the lists are rebuilt, so old snapshots never
            // outlive the items they describe.
            amp.ClearMonitorMeasuredData();

            // 内部情報モニタ
            amp.MonitorItemInternal.Clear();
            // Each list is cleared in place and refilled from enabled pin infos of its type, in
            // the order returned by GetInitMonitorPinInfoList, so bound collection instances stay
            // the same.
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.Internal && x.IsEnable))
            {
                // Every new item takes the current label type and the motor type of the amp's
                // first child, so Childs must hold at least one entry.
                amp.MonitorItemInternal.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MotorType = amp.Childs[0].LinearAmpType});
            }

            // PULSE値情報モニタ
            amp.MonitorItemPulse.Clear();
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.PulseSum && x.IsEnable))
            {
                amp.MonitorItemPulse.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MotorType = amp.Childs[0].LinearAmpType});
            }

            // エンコーダ情報モニタ
            amp.MonitorItemEncorderInfo.Clear();
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.EncoderScale && x.IsEnable))
            {
                amp.MonitorItemEncorderInfo.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, Parameters = amp.Childs[0].SettingParameters, MotorType = amp.Childs[0].LinearAmpType }); ;
            }

            // アナログ入力情報モニタ
            amp.MonitorItemAnalogInput.Clear();
            // Analog items are added only when the product is an analog-type drive; otherwise the
            // list stays empty and ExistsMonitorItemAnalogInput reads false.
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.AnalogInput && x.IsEnable))
            {
                // アナログ型ドライバの場合のみ追加する
                if (SeriesInfo.Instance.IsAnalogTypeServoAmp(amp.ProductNo))
                {
                    amp.MonitorItemAnalogInput.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType });
                }
            }

            // 物理入出力情報モニタ
            amp.MonitorItemPhysicStatus.Clear();
            // The physical list is filled in four passes, X4 inputs, X4 outputs, X3 inputs, X3
            // outputs, so its order is grouped by kind and not by pin order.
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX4 && x.IsEnable))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MonitorDisplayType = this.SelectedMonitorDisplayType, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType});
            }
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX4 && x.IsEnable))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MonitorDisplayType = this.SelectedMonitorDisplayType, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType});
            }
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX3 && x.IsEnable))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MonitorDisplayType = this.SelectedMonitorDisplayType, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType});
            }
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX3 && x.IsEnable))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MonitorDisplayType = this.SelectedMonitorDisplayType, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType});
            }

            // 論理入力情報モニタ
            amp.MonitorItemLogicInStatus.Clear();
            // Logical items receive no MonitorDisplayType here; they get one only when
            // SelectedMonitorDisplayType is set.
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.LogicalInputSignal && x.IsEnable))
            {
                amp.MonitorItemLogicInStatus.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MotorType = amp.Childs[0].LinearAmpType });
            }

            // 論理出力情報モニタ
            amp.MonitorItemLogicOutStatus.Clear();
            foreach (var pinInfo in pinInfoArray.Where(x => x.Type == MonitorItemType.LogicalOutputSignal && x.IsEnable))
            {
                amp.MonitorItemLogicOutStatus.Add(new MonitorItem(pinInfo) { UseSignalNickName = SelectedSignalLabelType.Type, MotorType = amp.Childs[0].LinearAmpType });
            }

            // １秒間あたりに取得するモニタ状態(1:0.001秒)
            // それ以外は実装していないので,1000固定
            amp.MonitorMeasuredData.SamplingCycle = SamplingValue;

            // Three blank items are added only when the list is empty, so the user's digital graph
            // selection survives a rebuild and GetMonitorData finds three PinCounts slots.
            if (amp.SelectedDigitalGraphItems.Count == 0)
            {
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
            }
        }

        /// <summary>
        /// モニタ表示の更新
        /// </summary>
        /// <param name="dev"></param>
        private void UpdateMinitorTypeList(ServoAmp dev, MonitorDisplayTypes type)
        {
            // Only the physical and logical lists carry a display type, matching what the
            // SelectedMonitorDisplayType setter updates.
            UpdateMinitorType(dev.MonitorItemPhysicStatus, type);
            UpdateMinitorType(dev.MonitorItemLogicInStatus, type);
            UpdateMinitorType(dev.MonitorItemLogicOutStatus, type);
        }

        /// <summary>
        /// モニタ表示の種類
        /// </summary>
        private void UpdateMinitorType(ObservableCollection<MonitorItem> itemList, MonitorDisplayTypes type)
        {
            foreach (var item in itemList)
            {
                // Items are changed in place, so the collections keep their contents and bindings
                // stay attached.
                item.MonitorDisplayType = type;
            }
        }

        #region SignalLabelType
        /// <summary>
        /// 制御方法リストの初期化
        /// </summary>
        private void InitSignalLabelTypeList()
        {
            // Name is added first, so index 0, selected below, makes name labels the default.
            this.SignalLabelTypeList.Add(new MonitorPageVm.SignalLabelTypeItem()
            {
                Type = SignalLabelType.Name,
                Label = Resources.MonitorSignalLabelName,
            });
            this.SignalLabelTypeList.Add(new MonitorPageVm.SignalLabelTypeItem()
            {
                Type = SignalLabelType.Symbol,
                Label = Resources.MonitorSignalLabelSymbol,
            });

            // Assigning through the property runs UpdateGridSignalLabelType over the current edit
            // devices before any lists have been built.
            SelectedSignalLabelType = SignalLabelTypeList[0];
        }

        /// <summary>
        /// DGモニタ一覧の選択した制御方法による設定
        /// </summary>
        /// <param name="type"></param>
        private void UpdateGridSignalLabelType(SignalLabelType type)
        {
            foreach (ServoAmp targetDevice in PanatermManager.Instance.EditDevices)
            {
                // Only physical and logical items are relabelled; Internal, pulse, encoder and
                // analog items keep the label type they were created with.
                UpdateGridSignalLabelItem(type, targetDevice.MonitorItemPhysicStatus);
                UpdateGridSignalLabelItem(type, targetDevice.MonitorItemLogicInStatus);
                UpdateGridSignalLabelItem(type, targetDevice.MonitorItemLogicOutStatus);
            }
        }

        /// <summary>
        /// SignalLabelをセットしたDGモニタ一覧の更新
        /// </summary>
        /// <param name="type"></param>
        /// <param name="itemList"></param>
        private void UpdateGridSignalLabelItem(SignalLabelType type, ObservableCollection<MonitorItem> itemList)
        {
            foreach (var item in itemList)
            {
                // Overwrites each item's label mode in place without rebuilding the collection.
                item.UseSignalNickName = type;
            }
        }

        /// <summary>
        /// 現在の制御モードを取得する
        /// </summary>
        /// <param name="amp"></param>
        /// <returns></returns>
        private ControlModeTypes GetCurrentControlMode(ServoAmp amp)
        {
            // The first Internal item with variable 0 holds the control mode as its CommandValue;
            // if it is absent, Position is used.
            var mode = amp.MonitorItemInternal.FirstOrDefault(i => i.Command2FVarNo == 0)?.CommandValue;

            if (!mode.HasValue)
            {
                return ControlModeTypes.Position;
            }

            // The value is cast through byte, so only the low 8 bits choose the mode; for example,
            // 257 is treated the same as 1.
            return (ControlModeTypes)(byte)mode.Value;
        }

        #endregion
        #endregion
    }
}

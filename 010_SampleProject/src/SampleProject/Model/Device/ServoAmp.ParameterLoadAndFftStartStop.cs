/*
 * Reads a servo amplifier's parameters over its communication link and merges them into the first
 * child's display and setting parameter lists. It also applies motor-type overrides from the
 * parameter database to parameters, alarms and monitor pins, and loads factory default values. It
 * resets monitor data, and starts and stops FFT measurement. Most methods act on Childs[0], so a
 * child must exist before they are called. The FFT methods share fftPollinglock and FFTStatus:
 * StartFFTServoON hooks FFTPollingMain onto the 100 ms polling event and StopFFT unhooks it.
 * StopPolling clears IsPolling only while it holds pollingLock.
 */
using System;
using System.Linq;
using System.Windows;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;

using SampleProject.Drivers;
using SampleProject.Model;
using SampleProject.Model.Linear;
using SampleProject.Model.Alarm;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Drivers.PANATERM7;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Logs;
using SampleProject.Types;
using SampleProject.Types.Enums;
using SampleProject.UserControls;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Utility;
using SampleProject.ViewModel;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.ParameterSettings;

namespace SampleProject.Model.Device
{
    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        /// <summary>
        /// 固有パラメータ(仮)追加
        /// </summary>
        /// <returns></returns>
        public bool AddInherentParameters(bool isCopySettingToDisplay=true, bool isCallReadParamCompleted = true)
        {
            // With a mock link, values come from MockCom and ROMParameters is rebuilt from the
            // setting list, returning true without any device reads or merging.
            if(Comm is MockCom)
            {
                MockCom.SetMockDebugParameterValue(this, this.Childs[0].SettingParameters);
                MockCom.SetMockDebugParameterValue(this, this.Childs[0].DisplayParameters);
                this.Childs[0].ROMParameters = new List<Parameter>();
                foreach (var param in this.Childs[0].SettingParameters)
                {
                    // Each ROM entry is a new Parameter object built from a setting parameter, so
                    // ROMParameters does not hold the same instances as SettingParameters.
                    this.Childs[0].ROMParameters.Add(new Parameter(param, false, true));
                }
                IsAlreadyReadInherentParameters = true;
                return true;
            }

            P7Log.Print(P7LogTypes.Normal, "AddInherentParameters start " + this.productNo + ":" + this.DisplayName);

            var ampParameters = new List<Parameter>();

            // Assortments 0 through 0x3E are scanned, 63 in all, and each is first asked for its
            // highest parameter number.
            for (int assortment = 0; assortment < 0x3F; assortment++)
            {
                int maxNo;
                CommandResultTypes commandResult;

                // A timeout or CommandNotPossible aborts the whole read with false; any other
                // failure just skips that assortment. Unlike the batch-read failure below,
                // IsOnline is left unchanged here.
                if (!this.GetParameterMaxNo(assortment, out maxNo, out commandResult))
                {
                    if (commandResult.HasFlag(CommandResultTypes.Timeout) || commandResult.HasFlag(CommandResultTypes.CommandNotPossible))
                    {
                        // 最大ID番号取得要求に失敗した。PANATERM切断扱いにする。
                        IsAlreadyReadInherentParameters = false;
                        return false;
                    }

                    continue;
                }

                // IDs are assortment*256 + number for numbers 0..maxNo, grouped by ID/32 into
                // reads of at most 32. Example: assortment 1 with maxNo 40 gives IDs 256..296;
                // groups 8 (256..287, 32 IDs) and 9 (288..296, 9 IDs) make two reads. Because 256
                // is a multiple of 32, a group never spans two assortments.
                foreach (var ids in Enumerable.Range(0, maxNo + 1)
                    .Select((i) => assortment * 256 + i)
                    .GroupBy((i) => i / 32)
                    .Select((v) => v.ToArray()))
                {
                    Parameter[] multiParameters;
                    CommandResultTypes result;

                    // A batch that fails for a reason other than timeout or CommandNotPossible is
                    // skipped, so its IDs are simply missing from ampParameters.
                    if (this.ReadMultiParameters(ids, out multiParameters, out result))
                    {
                        ampParameters.AddRange(multiParameters);
                    }
                    else
                    {
                        if (result.HasFlag(CommandResultTypes.Timeout) || result.HasFlag(CommandResultTypes.CommandNotPossible))
                        {
                            // パラメータの一括取得要求に失敗した。PANATERM切断扱いにする。
                            this.IsAlreadyReadInherentParameters = false;
                            this.IsOnline = false;
                            return false;
                        }
                    }
                }
            }

            // Set once every assortment is read, before the merge steps, so later failures below
            // cannot clear it.
            this.IsAlreadyReadInherentParameters = true;

            // Merge step: a device value reaches the lists only when the ID exists in both display
            // and setting lists. The setting value is always overwritten; the display value only
            // when isCopySettingToDisplay is true.
            foreach (var ampParam in ampParameters)
            {
                var dispParam = this.Childs[0].DisplayParameters.Where((p) => p.Id == ampParam.Id).FirstOrDefault();
                var settingParam = this.Childs[0].SettingParameters.Where((p) => p.Id == ampParam.Id).FirstOrDefault();

                if (dispParam != null && settingParam != null)
                {
                    settingParam.Value = ampParam.Value;

                    if (isCopySettingToDisplay)
                    {
                        dispParam.Value = ampParam.Value;
                    }

                    // Range and attribute are compared against the display entry but written to
                    // both entries, which keeps the two lists matching.
                    if ((dispParam.Max != ampParam.Max) || (dispParam.Min != ampParam.Min))
                    {
                        dispParam.UpdateMaxAndMin(ampParam.Max, ampParam.Min);
                        settingParam.UpdateMaxAndMin(ampParam.Max, ampParam.Min);
                    }

                    if (dispParam.Attribute != ampParam.Attribute)
                    {
                        dispParam.UpdateAttribute(ampParam.Attribute);
                        settingParam.UpdateAttribute(ampParam.Attribute);
                    }
                }
            }

            // DB未定義の固有パラメータを求める
            var undefParams = new List<Parameter>();

            // Any device ID with no setting parameter is treated as undefined in the database and
            // collected for adding.
            foreach (var ampParam in ampParameters)
            {
                var dsp = this.Childs[0].SettingParameters.Where((p) => p.Id == ampParam.Id).FirstOrDefault();

                if (dsp == null)
                {
                    undefParams.Add(ampParam);
                }
            }

            if (undefParams.Count > 0)
            {
                P7Log.Print(P7LogTypes.Normal, string.Format("対象デバイス:{0} DB未定義パラメータ数:{1}", this.DisplayName, undefParams.Count));

                // Undefined parameters are appended, then the list is re-sorted by Sorter, and
                // every motor child receives the same set.
                this.Parameters.AddRange(undefParams);

                // 此処でパラメータ一覧の再ソートを行わないとページ再読み込みするまでリストが降順にならない。
                this.Parameters.Sort((p1, p2) => p1.Sorter.CompareTo(p2.Sorter));

                foreach (var motor in this.Childs)
                {
                    motor.AddInherentParameters(undefParams);
                }
            }

            // Parameters flagged AddUndefParam are removed from Parameters and from every child.
            var removeParameters = this.Parameters.Where(p => p.AddUndefParam).ToList();

            if (removeParameters.Count > 0)
            {
                foreach (var param in removeParameters)
                {
                    this.Parameters.Remove(param);
                }

                foreach (var motor in this.Childs)
                {
                    motor.DeleteParameters(removeParameters);
                }
                  
            }

            // With a null Childs the null-conditional yields null, the comparison is false, and
            // this step is skipped. Otherwise, when the child refuses config updates, config-only
            // parameters lose their config attribute here and in each child.
            if (Childs?[0].CanUpdateParameterByConfig() == false)
            {
                foreach (var param in this.Parameters.Where(p => p.SetRegistOnlyConfigParam))
                {
                    param.RemoveConfigAttribute();
                }

                foreach (var motor in this.Childs)
                {
                    motor.RemoveConfigAttributeParameters();
                }
            }

            // Copying to display and marking the read complete happen only on the copy path;
            // callers passing false keep their current display values.
            if (isCopySettingToDisplay)
            {
                Childs?[0].CopySettingToDisplay();
                Childs?[0].SetReadParamCompleted();
            }

            // ROMParameters is rebuilt after all merging, so it mirrors the final setting values
            // read from the device.
            Childs[0].ROMParameters = new List<Parameter>();
            foreach (var param in this.Childs[0].SettingParameters)
            {
                Childs[0].ROMParameters.Add(new Parameter(param, false, true));
            }

            P7Log.Print(P7LogTypes.Normal, "AddInherentParameters end " + this.productNo + ":" + this.DisplayName);

            return true;
        }

        /// <summary>
        /// リニアモータパラメータリストの更新
        /// driverの通信完了後に実行すること。
        /// </summary>
        public void UpdateLinearParameters()
        {
            // Needs both the product's parameter DB and its list of motor-type-dependent IDs; it
            // returns early if either is null.
            var parameterList = PanatermManager.Instance.GetParameterDB(this.ProductNo);

            if (parameterList == null) { return; }

            var type = this.Childs[0].LinearAmpType;
            var newParamList = PanatermManager.Instance.GetMotorTypeParameterDB(this.ProductNo, (byte)type);
            var updateIdList = PanatermManager.Instance.GetMotorTypeParameterUpdateIdList(this.ProductNo);

            if (updateIdList == null) return;

            var updateParams = new List<Parameter>();
            foreach (var updateId in updateIdList)
            {
                // Each listed DB parameter is rewritten in place with the name, message, choices
                // and unit of the motor-type entry. When no motor-type entry exists, or
                // newParamList is null, it is collected unchanged.
                var param = parameterList.Find(x => x.Id == updateId);

                var newParam = newParamList?.Find(x => x.Id == updateId);

                if (newParam != null)
                {
                    param.ConvertParameter(newParam.Name, newParam.ParameterMessage, newParam.SelectItems, newParam.Unit);
                }

                updateParams.Add(param);
            }

            foreach (var update in updateParams)
            {
                // The converted text is copied to display and setting entries with the same ID,
                // only when both exist.
                var display = this.Childs[0].DisplayParameters.Find(p => p.Id == update.Id);
                var setting = this.Childs[0].SettingParameters.Find(p => p.Id == update.Id);

                if (display != null && setting != null)
                {
                    display.ConvertParameter(update.Name, update.ParameterMessage, update.SelectItems, update.Unit);
                    setting.ConvertParameter(update.Name, update.ParameterMessage, update.SelectItems, update.Unit);

                }
            }

            // Raises change notification for the display list so bound views pick up the new names
            // and units.
            this.OnPropertyChanged(() => this.Childs[0].DisplayParameters);
        }

        public void ConvertAlarmItem(AlarmAndWarningItem selectedAlarm)
        {
            // The linear amp type is narrowed to byte then widened to long for the conversion
            // helpers.
            long type = (byte)this.Childs[0].LinearAmpType;

            // Alarm or warning text is chosen by IsTypeAlarm; solutions and incidental items are
            // converted in both cases.
            if (selectedAlarm.IsTypeAlarm)
            {
                ConvertAlarms(selectedAlarm, type);
            }
            else
            {
                ConvertWarnings(selectedAlarm, type);
            }

            ConvertSolutions(selectedAlarm, type);

            ConvertErrorAdditionalInfomation(selectedAlarm.IncidentalItemList, type);

        }

        /// <summary>
        /// モニタ入力 - モニタ入力一覧
        /// </summary>
        public List<MonitorPinInfo> GetInitMonitorPinInfoList()
        {
            // The DB pin list is returned unchanged for Unknown or Unspecified types or when no
            // motor-type monitor data exists.
            var monitorPinInfoList = PanatermManager.Instance.GetMonitorPinInfoDB(this.ProductNo);

            var amptype = this.Childs[0].LinearAmpType;
            if (amptype == Motor.MotorType.Unknown || amptype == Motor.MotorType.Unspecified)
            {
                return monitorPinInfoList;
            }

            var linearMonitor = PanatermManager.Instance.GetMotorTypeMonitorDB(this.ProductNo, (byte)amptype);

            if (linearMonitor == null)
            {
                return monitorPinInfoList;
            }

            foreach (var linear in linearMonitor)
            {
                // Pins are matched by MonitorId; motor-type entries with no matching pin are
                // ignored.
                var pin = monitorPinInfoList.Find(m => m.Id == linear.MonitorId);

                if (pin != null)
                {
                    // In effect the pin takes the motor-type name and unit, because the equal case
                    // keeps an identical value.
                    pin.Name = pin.Name != linear.Name ? linear.Name : pin.Name;
                    pin.Unit = pin.Unit != linear.Unit ? linear.Unit : pin.Unit;
                }
            }

            return monitorPinInfoList;
        }

        public void ClearMonitorMeasuredData()
        {
            // All seven monitor item groups get the same reset: CommandValue zeroed and both value
            // histories emptied. The shared measured data is cleared last.
            foreach (var obj in this.MonitorItemInternal)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            foreach (var obj in this.MonitorItemPulse)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            foreach (var obj in this.MonitorItemEncorderInfo)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            foreach (var obj in this.MonitorItemAnalogInput)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            foreach (var obj in this.MonitorItemPhysicStatus)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            foreach (var obj in this.MonitorItemLogicInStatus)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            foreach (var obj in this.MonitorItemLogicOutStatus)
            {
                obj.CommandValue = 0;
                obj.CommandValues.Clear();
                obj.DisplayValues.Clear();
            }

            MonitorMeasuredData.ClearData();
        }

        public void LoadFactoryDefaultUserParameters()
        {
            // Once successful, later calls do nothing. The flag is also set on an abnormal EEPROM
            // state, so that case is not retried either.
            if (this.IsSuccessLoadedFactoryDefaultUserParameters)
            {
                return;
            }

            // The EEPROM state is only worked out while still Uncheck. Alarm 37-1 on the first
            // alarm, or bit 0x10 of SoftErr on the first simultaneous alarm, marks it Abnormal
            // without querying the region.
            if (EepromInitRegionState == EepromInitRegionState.Uncheck)
            {
                if (this.GetAlarms())
                {
                    if(AlarmAndWarnings.AlarmList[0].AlarmNoMain == 37 && AlarmAndWarnings.AlarmList[0].AlarmNoSub == 1)
                    {
                        EepromInitRegionState = EepromInitRegionState.Abnormal;
                        this.IsSuccessLoadedFactoryDefaultUserParameters = true;
                        return;
                    }
                    else if ((AlarmAndWarnings.SimultaneousAlarmList[0].SoftErr & 0x10) > 0)
                    {
                        EepromInitRegionState = EepromInitRegionState.Abnormal;
                        this.IsSuccessLoadedFactoryDefaultUserParameters = true;
                        return;
                    }
                }

                // EEPROM初期化領域の確認
                EepromInitRegionState state;
                // If the region query fails, the state stays Uncheck and the next call checks
                // again.
                if (this.LoadEepromInitRegionState(out state))
                {
                    EepromInitRegionState = state;
                }
            }

            // In the abnormal state no defaults are read from the device, and the success flag
            // stops further attempts.
            if (EepromInitRegionState == EepromInitRegionState.Abnormal)
            {
                this.IsSuccessLoadedFactoryDefaultUserParameters = true;
                return;
            }

            // ユーザパラメータのみを取得する
            var userParameters = this.Childs[0].SettingParameters.Where((p) => p.ParameterType == ParameterType.USER && p.ParentId == -1 && p.IsEnableSave).Select((p) => p.Id).ToList();

            // Batch count is the ceiling of IDs/8. Example: 19 user IDs give 19/8 = 2 plus 1 for
            // remainder 3, so 3 batches of 8, 8 and 3.
            var count = userParameters.Count / 8;

            if (userParameters.Count % 8 > 0)
            {
                count++;
            }
            bool isError = false;
            var defValues = new List<Tuple<int, long>>();

            for (int i = 0; i < count; i++)
            {
                var ids = new List<int>();

                for (int j = 0; j < 8; j++)
                {
                    // The bounds check leaves the last batch short instead of padding it.
                    int idIndex = (i * 8) + j;

                    if (userParameters.Count > idIndex)
                    {
                        ids.Add(userParameters[idIndex]);
                    }
                }

                Parameter[] defs;
                byte commandResult;

                // The first failing batch logs its IDs and result code and ends the loop; defaults
                // from earlier batches are dropped.
                if (this.ReadInitParameters(ids.ToArray(), out defs, out commandResult))
                {
                    foreach (var param in defs)
                    {
                        defValues.Add(Tuple.Create(param.Id, param.Value));
                    }
                }
                else
                {
                    isError = true;
                    P7Log.Print(P7LogTypes.Abnormal, String.Format("初期値読み込みエラー:{0} ID:{1} エラーコード:{2}", this.DisplayName, string.Join(",", ids), commandResult));
                    break;
                }
            }

            // On error every USER setting parameter takes its DB value as default. The success
            // flag stays false, so a later call retries the device read.
            if (isError)
            {
                var paramList = PanatermManager.Instance.GetParameterDB(this.ProductNo);
                foreach (var targetParam in this.Childs[0].SettingParameters.Where((p) => p.ParameterType == ParameterType.USER))
                {
                    var item = paramList?.Where(x => x.Id == targetParam.Id).FirstOrDefault();
                    if (item != null)
                    {
                        targetParam.FactoryDefaultValue = item.Value;
                    }
                }
            }
            else
            {
                // USER parameters outside the read set, such as child or non-savable ones, find no
                // tuple and keep their previous default.
                foreach (var targetParam in this.Childs[0].SettingParameters.Where((p) => p.ParameterType == ParameterType.USER))
                {
                    var item = defValues.Where(x => x.Item1 == targetParam.Id).FirstOrDefault();

                    if(item != null)
                    {
                        targetParam.FactoryDefaultValue = item.Item2;
                    }
                }
                this.IsSuccessLoadedFactoryDefaultUserParameters = true;
            }
        }

        /// <summary>
        /// 生産時設定値読み出し要求に失敗した時用にサーボデバイスのデフォルト値設定
        /// </summary>
        public void LoadDataBeseDefaultParameters()
        {
            // Only non-USER parameters are updated here; with a null DB list nothing changes.
            var paramList = PanatermManager.Instance.GetParameterDB(this.ProductNo);

            foreach (var targetParam in this.Childs[0].SettingParameters.Where((p) => p.ParameterType != ParameterType.USER))
            {
                var item = paramList?.Where(x => x.Id == targetParam.Id).FirstOrDefault();
                if (item != null)
                {
                    targetParam.FactoryDefaultValue = item.Value;
                }
            }
        }

        /// <summary>
        /// Does nothing in this class; derived types can override it to use the count.
        /// </summary>
        public virtual void SetAlarmOccurTimestamp(int cnt)
        {
        }

        /// <summary>
        /// EEPROM初期化領域の確認
        /// </summary>
        /// <param name="state"></param>
        /// <returns></returns>
        public bool LoadEepromInitRegionState(out EepromInitRegionState state)
        {
            // Preset so the out value is defined on every failure return.
            state = SampleProject.Types.Enums.EepromInitRegionState.Uncheck;

            if (this.Comm == null)
            {
                return false;
            }

            var com = new ComGeneralPurpose(Expansion1Classification.EEPROM_INIT_REGION_STATE)
            {
                FuncNo = 0x04,
                Expansion1 = 0x01,
                Expansion2 = 0x00,
                Expansion3 = 0x00,
                Expansion4 = 0x00
            };

            // The result is false when Comm is null or the command send fails, and state then
            // stays Uncheck.
            var result = this.Comm?.SendCommand(com) ?? false;

            if (result == false)
            {
                return result;
            }

            // ResultValue is read as a signed byte before becoming the enum value.
            state = (EepromInitRegionState)(sbyte)com.ResultValue;

            return true;
        }

        /// <summary>
        /// 入力パルスカウントを読み出す
        /// </summary>
        /// <param name="controlPulseCount">入力パルスカウント</param>
        /// <returns>処理結果</returns>
        public bool ReadControlPulseCount(out long controlPulseCount)
        {
            ComReadPulseCount com = new ComReadPulseCount();

            // When Comm is null nothing is sent and false is returned, yet the count is still
            // taken from the unsent command object.
            bool ret = (Comm != null && Comm.SendCommand(com));

            controlPulseCount = com.PulseCount;

            return ret;
        }

        /// <summary>
        /// 現在のデバイスが絶対位置モードになっているかを判定する
        /// </summary>
        /// <returns>true:絶対位置 , false:絶対位置以外(基本無し)</returns>
        public bool IsAbsPositionMode()
        {
            // When assortment 0 No 1 is not 6, USERPARAMFINALNUMBER equal to 1 means not absolute.
            // When it is 6, assortment 3 No 23 of 2 or more means absolute.
            bool ret = true;

            //基本アシュラ以外現在位置関連はNoの15  アシュラは23に変更になっている
            if (this.Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 1).FirstOrDefault().Value != 6)  // ＭＢＩ：ＣＬの場合6で確認する
            {
                if (this.Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == USERPARAMFINALNUMBER).FirstOrDefault().Value == 1)
                {
                    ret = false;
                }
                else
                {
                    ret = true;
                }
            }
            else
            {
                if (this.Childs[0].SettingParameters.Where(p => p.Assrotment == 3 && p.No == 23).FirstOrDefault().Value >= 2)
                {
                    ret = true;
                }
                else
                {
                    ret = false;
                }
            }
            return ret;
        }
        /// <summary>
        /// デバイス定周期更新を閉塞する
        /// </summary>
        public void StopPolling()
        {
            // Loops until IsPolling is false. Each pass makes up to three non-blocking attempts on
            // pollingLock, and IsPolling is cleared only while the lock is held.
            while (this.IsPolling != false)
            {
                for (int j = 0; j < 3; j++)
                {
                    bool isSuccessTryEnter = false;
                    try
                    {
                        // A zero timeout returns at once. The ref flag is true only when the lock
                        // was taken, so the finally block exits only a lock it owns.
                        System.Threading.Monitor.TryEnter(this.pollingLock, 0, ref isSuccessTryEnter);

                        if (isSuccessTryEnter)
                        {
                            this.IsPolling = false;

                            break;
                        }
                    }
                    catch
                    {
                    }
                    finally
                    {
                        if (isSuccessTryEnter)
                        {
                            System.Threading.Monitor.Exit(this.pollingLock);
                        }
                    }
                }
                // This sleep also runs once after a successful attempt, because break leaves only
                // the inner loop.
                Thread.Sleep(50);
            }
        }

        /// <summary>
        /// FFT計測開始処理
        /// </summary>
        public void StartFFTMeasurement()
        {
            // Only resets the status; it does not hook the polling handler.
            lock (this.fftPollinglock)
            {
                FFTStatus = FFTStatus.Init;
            }
        }

        /// <summary>
        /// 定周期更新中にサーボオンしたものとして処理開始
        /// </summary>
        public void StartFFTServoON()
        {
            lock (this.fftPollinglock)
            {
                FFTStatus = FFTStatus.Waiting;
                // Removing before adding keeps FFTPollingMain subscribed at most once per
                // instance, even across repeated calls.
                PollingManager.Instance.Event_Every100ms -= this.FFTPollingMain;
                PollingManager.Instance.Event_Every100ms += this.FFTPollingMain;
            }
        }

        /// <summary>
        /// FFT計測停止処理
        /// </summary>
        public async Task StopFFT()
        {
            // The handler is unhooked first, then a one-second wait passes before the servo check
            // and status reset under the lock.
            PollingManager.Instance.Event_Every100ms -= this.FFTPollingMain;

            await Task.Delay(1000);

            lock (this.fftPollinglock)
            {
                if (IsFFTServoOn == true)   // サーボONのままなら
                {
                    ChangeFFTServoOnOff(false); // サーボOFF(保守で昇降軸などにした時にオフにしていない可能性があるので念のため)
                }

                FFTStatus = FFTStatus.Init;
            }
        }

        /// <summary>
        /// 手動サーボONで計測終了した時専用
        /// </summary>
        public void StopFFTForManualServo()
        {
            lock (this.fftPollinglock)
            {
                // Only the status changes here; the 100 ms handler stays subscribed if
                // StartFFTServoON hooked it.
                FFTStatus = FFTStatus.ServoOffWaiting;
            }
        }

        /// <summary>
        /// 計測停止のキャンセル時専用
        /// </summary>
        public virtual void CanceledFFT()
        {
            // Sets the same ServoOffWaiting status as manual stop, and derived classes can
            // override it.
            lock (this.fftPollinglock)
            {
                FFTStatus = FFTStatus.ServoOffWaiting;
            }
        }
    }
}

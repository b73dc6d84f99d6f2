/*
 * Runs an FFT measurement as a state machine that advances one step per polling tick, and writes
 * servo parameters to RAM and ROM. FFTPollingMain holds fftPollinglock, checks the preconditions,
 * moves FFTStatus at most one state forward, and reports the status, progress and error factor to
 * ReceiveFFTEventHandler. The auto-servo-on helpers read one parameter, flip a single bit and
 * write it back through the single RAM+ROM path. The batch writers group parameters by
 * ParameterType and write each one to RAM, collecting flags for the types that succeeded. Those
 * flags then decide which ROM writes run, and the results are folded into one
 * ParameterWriteResult.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Alarm;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Utility;
using SampleProject.ViewModel;

using CyleVik.Models;

using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Monitor;
using SampleProject.Model.FrequencyCharacteristic;

namespace SampleProject.Model.Device
{
    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        #region FFT

        /// <summary>
        /// Called once per polling tick. Each early-error branch notifies the handler itself and
        /// returns without logging the END line. The normal path falls through to the single
        /// notification after the lock.
        /// </summary>
        public void FFTPollingMain(object sender, PollingEventArgs arg)
        {
            // Starts as Normal and is overwritten by the out parameters of the step helpers, so
            // the factor reported at the end comes from the last helper called on this tick.
            SampleProject.Types.Enums.FftErrorFactor fftErrorFactor = SampleProject.Types.Enums.FftErrorFactor.Normal;
            P7Log.Print(P7LogTypes.Normal, string.Format("[START]{0}", this.FFTStatus), 1);
            // ChangeFFTStatusToServoOffWaiting takes the same lock, so an outside status change
            // can never land halfway through a step.
            lock (this.fftPollinglock)
            {
                // For units where IsA6 is false, the amp state is read on every tick. A null read
                // is reported as a connection failure and an STO state as a servo-on error. These
                // checks run before the Canceld/Error test, so they report again even when the
                // status is already Error.
                if (!this.IsA6)
                {
                    AmpState readArrays = this.GetReadArrays(0, null);
                    if (readArrays == null)
                    {
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        fftErrorFactor = SampleProject.Types.Enums.FftErrorFactor.ConnectionFaildError;
                        // The delegate is copied to a local first so the same invocation list is
                        // null-checked and then invoked.
                        ServoAmp.ReceiveFFTEvent receiveFftEventHandler = this.ReceiveFFTEventHandler;
                        if (receiveFftEventHandler == null)
                            return;
                        receiveFftEventHandler(null, this.FFTStatus, this.FFTProgress, fftErrorFactor);
                        return;
                    }
                    bool isStoState = readArrays.IsStoState;
                    if (isStoState)
                    {
                        fftErrorFactor = SampleProject.Types.Enums.FftErrorFactor.ServoOnError;
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        ServoAmp.ReceiveFFTEvent receiveFftEventHandler = this.ReceiveFFTEventHandler;
                        if (receiveFftEventHandler == null)
                            return;
                        receiveFftEventHandler(null, this.FFTStatus, this.FFTProgress, fftErrorFactor);
                        return;
                    }
                }
                // Once the status is Canceld or Error, a tick stops here and the handler is not
                // called, so the last report stands.
                if (this.FFTStatus == SampleProject.Types.Enums.FFTStatus.Canceld || this.FFTStatus == SampleProject.Types.Enums.FFTStatus.Error)
                    return;
                // A measurement already running conflicts with FFT and is reported as
                // ConditionSettingError.
                if (this.IsMeasuring)
                {
                    this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                    fftErrorFactor = SampleProject.Types.Enums.FftErrorFactor.ConditionSettingError;
                    ServoAmp.ReceiveFFTEvent receiveFftEventHandler = this.ReceiveFFTEventHandler;
                    if (receiveFftEventHandler == null)
                        return;
                    receiveFftEventHandler(null, this.FFTStatus, this.FFTProgress, fftErrorFactor);
                    return;
                }
                // CanFFTServoOn is consulted only when the servo is not on yet and auto servo-on
                // is enabled. Any factor other than Normal is passed through unchanged as the
                // error reason.
                if (!this.IsFFTServoOn && this.IsFFTAutoServoOn)
                {
                    SampleProject.Types.Enums.FftErrorFactor errorFactor = this.CanFFTServoOn();
                    if (errorFactor != SampleProject.Types.Enums.FftErrorFactor.Normal)
                    {
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        fftErrorFactor = errorFactor;
                        ServoAmp.ReceiveFFTEvent receiveFftEventHandler = this.ReceiveFFTEventHandler;
                        if (receiveFftEventHandler == null)
                            return;
                        receiveFftEventHandler(null, this.FFTStatus, this.FFTProgress, fftErrorFactor);
                        return;
                    }
                }
                // Each case makes at most one transition. The next transition waits for the next
                // tick, which gives the device time between steps.
                switch (this.FFTStatus)
                {
                    // IsA6 units skip signal creation. Other units create the signal on the device
                    // and, on success, reset progress to 0 for the generating phase.
                    case SampleProject.Types.Enums.FFTStatus.Init:
                        if (this.IsA6)
                        {
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.SignalGenerating;
                            break;
                        }
                        if (this.FftCreateSignal(out fftErrorFactor))
                        {
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.SignalGenerating;
                            this.FFTProgress = 0;
                            break;
                        }
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        break;
                    case SampleProject.Types.Enums.FFTStatus.SignalGenerating:
                    case SampleProject.Types.Enums.FFTStatus.Waiting:
                        // Reads only the first alarm entry. A nonzero main alarm number aborts the
                        // run with ServoOnError in both the generating and waiting states.
                        if (this.AlarmAndWarnings.AlarmList[0].AlarmNoMain != 0)
                        {
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                            fftErrorFactor = SampleProject.Types.Enums.FftErrorFactor.ServoOnError;
                            break;
                        }
                        // IsA6 units have no device progress to poll. SignalGenerating moves
                        // straight to SignalGenerated, and Waiting is left unchanged.
                        if (this.IsA6)
                        {
                            if (this.FFTStatus != SampleProject.Types.Enums.FFTStatus.SignalGenerating)
                                break;
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.SignalGenerated;
                            break;
                        }
                        SampleProject.Types.Enums.FFTStatus status;
                        byte progress;
                        // While Waiting, the device is still queried so that a failed query turns
                        // into Error, but the status is not changed. Otherwise a None status maps
                        // to SignalGenerating. For example, None with progress 40 gives
                        // SignalGenerating and 40%, while SignalGenerated pins progress to 100.
                        if (this.GetFftProgressState(out status, out progress, out fftErrorFactor))
                        {
                            if (this.FFTStatus == SampleProject.Types.Enums.FFTStatus.Waiting)
                                break;
                            this.FFTStatus = status == SampleProject.Types.Enums.FFTStatus.None ? SampleProject.Types.Enums.FFTStatus.SignalGenerating : status;
                            if (status == SampleProject.Types.Enums.FFTStatus.SignalGenerated)
                            {
                                this.FFTProgress = 100;
                                break;
                            }
                            this.FFTProgress = (int)progress;
                            break;
                        }
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        break;
                    // Progress is pinned to 100 before the signal is applied, so the report shows
                    // a full bar even if ApplySignal fails.
                    case SampleProject.Types.Enums.FFTStatus.SignalGenerated:
                        this.FFTProgress = 100;
                        if (this.ApplySignal(out fftErrorFactor))
                        {
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.SignalImpression;
                            break;
                        }
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        break;
                    // When isFin comes back true the status stays SignalImpression for this tick.
                    // When it is false the status moves to DataSampling.
                    case SampleProject.Types.Enums.FFTStatus.SignalImpression:
                        bool isFin;
                        if (this.CheckFFTSamplingFinished(out isFin, out fftErrorFactor))
                        {
                            if (isFin)
                                break;
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.DataSampling;
                            break;
                        }
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        break;
                    case SampleProject.Types.Enums.FFTStatus.DataSampling:
                        if (this.IsA6)
                        {
                            // IsA6 path: a single record with four 4096-element arrays is filled
                            // by one GetTotalFftData call.
                            FrequencyData newFrequencyData = new FrequencyData(WaveGraphicData.DataType.FREQUENCY_CHARACTERISTICS_AXIS, 0, this.DisplayName, DateTime.Now, this.ProductNo, this.Childs[0].ProductNo, new double[4096], new double[4096], new double[4096], new double[4096], this.SerialNo, this.Childs[0].SerialNo, this.SequenceNo);
                            if (this.GetTotalFftData(newFrequencyData, out fftErrorFactor))
                            {
                                // The record gets a new FrequencyParameter built from the current
                                // one, plus the backup parameters.
                                newFrequencyData.FrequencyParameter = new FrequencyParameter(this.FrequencyParameter);
                                newFrequencyData.Parameters = this.GetBackupParameters();
                                // Unsubscribes CheckFFTState from the 20 ms event before the
                                // record is stored.
                                PollingManager.Instance.Event_Every20ms -= new EventHandler<PollingEventArgs>(this.CheckFFTState);
                                // Walks the stored list from newest to oldest and increments each
                                // Index while it is below its 1-based position from the end,
                                // stopping at the first one that is not. For example, tail indices
                                // 0,1,5 (newest first) become 1,2 and then stop at 5.
                                int shiftedIndex = 1;
                                foreach (FrequencyData storedFrequencyData in Enumerable.Reverse<FrequencyData>(this.FrequencyDataList))
                                {
                                    if (storedFrequencyData.Index >= shiftedIndex++)
                                        break;
                                    ++storedFrequencyData.Index;
                                }
                                this.FrequencyDataList.Add(newFrequencyData);
                                this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Finish;
                                break;
                            }
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                            break;
                        }
                        // One record is built per output signal, with DataNo set to the loop
                        // index. Every read is attempted even after a failure. If
                        // OutputSignalCount is 0, the list stays empty and the status still
                        // reaches Finish.
                        int outputSignalCount = this.FrequencyParameter.OutputSignalCount;
                        bool isAnyReadFailed = false;
                        List<FrequencyData> newFrequencyDataList = new List<FrequencyData>();
                        for (int y = 0; y < outputSignalCount; ++y)
                        {
                            FrequencyData newFrequencyData = new FrequencyData(WaveGraphicData.DataType.FREQUENCY_CHARACTERISTICS_AXIS, 0, this.DisplayName, DateTime.Now, this.ProductNo, this.Childs[0].ProductNo, this.SerialNo, this.Childs[0].SerialNo, this.SequenceNo);
                            newFrequencyData.FrequencyParameter = new FrequencyParameter(this.FrequencyParameter);
                            newFrequencyData.FrequencyParameter.DataNo = y;
                            if (!this.GetTotalFftData(newFrequencyData, out fftErrorFactor))
                                isAnyReadFailed = true;
                            newFrequencyDataList.Add(newFrequencyData);
                        }
                        // A single failed read discards the whole batch, so the stored list never
                        // holds a partial set.
                        if (isAnyReadFailed)
                        {
                            this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                            break;
                        }
                        // Removing before adding prevents a double subscription. Together with the
                        // removal below, CheckFFTState is attached to the 20 ms event only while
                        // GetBackupParameters runs.
                        PollingManager.Instance.Event_Every20ms -= new EventHandler<PollingEventArgs>(this.CheckFFTState);
                        PollingManager.Instance.Event_Every20ms += new EventHandler<PollingEventArgs>(this.CheckFFTState);
                        List<WaveGraphicData.LightParameter> backupParameters = this.GetBackupParameters();
                        // Every new record is given the same backupParameters list instance.
                        foreach (FrequencyData frequencyData in newFrequencyDataList)
                            frequencyData.Parameters = backupParameters;
                        PollingManager.Instance.Event_Every20ms -= new EventHandler<PollingEventArgs>(this.CheckFFTState);
                        // Records are appended in DataNo order, each one shifting the stored
                        // indices first, as in the IsA6 path.
                        foreach (FrequencyData newFrequencyData in newFrequencyDataList)
                        {
                            int shiftedIndex = 1;
                            foreach (FrequencyData storedFrequencyData in Enumerable.Reverse<FrequencyData>(this.FrequencyDataList))
                            {
                                if (storedFrequencyData.Index >= shiftedIndex++)
                                    break;
                                ++storedFrequencyData.Index;
                            }
                            this.FrequencyDataList.Add(newFrequencyData);
                        }
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Finish;
                        break;
                    // ServoOffWaiting only watches for a failed progress query. IsA6 units do
                    // nothing here, and the status otherwise stays as it is until changed
                    // elsewhere.
                    case SampleProject.Types.Enums.FFTStatus.ServoOffWaiting:
                        if (this.IsA6 || this.GetFftProgressState(out SampleProject.Types.Enums.FFTStatus _, out byte _, out fftErrorFactor))
                            break;
                        this.FFTStatus = SampleProject.Types.Enums.FFTStatus.Error;
                        break;
                }
            }
            // The END log and notification run outside the lock and report the status reached on
            // this tick.
            P7Log.Print(P7LogTypes.Normal, string.Format("[END]{0}", this.FFTStatus), 1);
            ServoAmp.ReceiveFFTEvent endOfStepHandler = this.ReceiveFFTEventHandler;
            if (endOfStepHandler == null)
                return;
            endOfStepHandler(null, this.FFTStatus, this.FFTProgress, fftErrorFactor);
        }

        /// <summary>
        /// Takes the polling lock so the switch in FFTPollingMain sees the new status only at the
        /// start of a later tick.
        /// </summary>
        public void ChangeFFTStatusToServoOffWaiting()
        {
            lock (this.fftPollinglock)
                this.FFTStatus = SampleProject.Types.Enums.FFTStatus.ServoOffWaiting;
        }

        /// <summary>
        /// async void lets the caller trigger StopFFT without awaiting it, so the caller cannot
        /// observe when it completes.
        /// </summary>
        public async void CallStopFFT()
        {
            await this.StopFFT();
        }
        #endregion

        #region FFT自動サーボON

        /// <summary>
        /// 自動サーボONパラメータの変更
        /// </summary>
        /// <param name="servoOn">変更後のサーボON値（true=ONにする、false=OFF）</param>
        /// <returns>変更が成功したかどうか</returns>
        public bool ChangeAutoFFTServoParameter(bool servoOn)
        {
            // Auto servo-on is on when bit 6 of parameter 18/31 is clear. For example, 72 with
            // servoOn true gives 72 & ~64 = 8, and 8 with servoOn false gives 72. A failed read
            // returns false with no write.
            long value;
            if (ReadParameter(18, 31, out value) == false)
                return false;
            var bit6 = (long)Math.Pow(2, 6);
            if (servoOn == true)
                value = value & ~bit6;      // サーボONにしたい場合は減算しない
            else
                value = value | bit6;   // サーボOFFにしたい場合は加算する
            // True only when both RAM and ROM report Ok. The assortment/no overload returns Ok
            // when the parameter is not in SettingParameters, so that case also yields true.
            return WriteParameterToRAMAndROMSingle(18, 31, value) == SampleProject.Types.Enums.ParameterWriteResult.Ok;
        }

        /// <summary>
        /// 外部信号自動サーボON使用有無パラメータの変更
        /// </summary>
        /// <param name="isAuto">変更後の外部信号自動サーボONかどうか（true=ONにする、false=OFF）</param>
        /// <returns>変更が成功したかどうか</returns>
        public bool ChangeEnableFFTServoParameter(bool isAuto)
        {
            // The enable flag is bit 10 of parameter 18/5, and its polarity is the reverse of
            // 18/31. isAuto true sets the bit, so 1 becomes 1025, and false clears it.
            long value;
            if (this.ReadParameter(18, 5, out value) == false)
                return false;
            var bit10 = (long)Math.Pow(2, 10);
            if (isAuto == true)
                value = value | bit10; // サーボONにしたい場合は加算する
            else
                value = value & ~bit10;   // サーボOFFにしたい場合は減算する
            return WriteParameterToRAMAndROMSingle(18, 5, value) == SampleProject.Types.Enums.ParameterWriteResult.Ok;
        }

        /// <summary>
        /// FFT時の自動サーボONを取得する
        /// </summary>
        public bool GetFFTAutoServoOn()
        {
            // Defaults to true when the read fails or the parameter is not found.
            var result = true;

            // IsA6 analog-type amps keep the setting in bit 10 of 18/5, where set means on. All
            // others use bit 6 of 18/31, where clear means on. For example, 18/31 = 64 gives
            // false.
            if (this.IsA6 && SeriesInfo.Instance.IsAnalogTypeServoAmp(this.ProductNo))
            {
                // パラメータを指定し、指定したパラメータのみを読み込む
                Func<Parameter, bool> parameterFlter = p => p.Assrotment == 18 && p.No == 5;
                // The filter limits the device read to this one parameter. The value is then taken
                // from the first child's SettingParameters.
                var readResult = this.ReadParameters(true, parameterFlter);
                if (readResult == true)
                {

                    var param = this.Childs[0].SettingParameters.Where(x => x.Assrotment == 18 && x.No == 5).FirstOrDefault();
                    if (param != null)
                        result = ((long)Math.Pow(2, 10) & param.Value) != 0;
                }
            }
            else
            {
                // パラメータを指定し、指定したパラメータのみを読み込む
                Func<Parameter, bool> parameterFlter = p => p.Assrotment == 18 && p.No == 31;
                var readResult = this.ReadParameters(true, parameterFlter);
                if (readResult == true)
                {

                    var param = this.Childs[0].SettingParameters.Where(x => x.Assrotment == 18 && x.No == 31).FirstOrDefault();
                    if (param != null)
                        result = ((long)Math.Pow(2, 6) & param.Value) == 0;
                }
            }
            // The cached IsFFTAutoServoOn is what FFTPollingMain tests before calling
            // CanFFTServoOn.
            this.IsFFTAutoServoOn = result;
            return result;
        }

        /// <summary>
        /// 自動サーボ状態を変更する
        /// </summary>
        /// <param name="isAuto">変更後の外部信号自動サーボONかどうか（true=ONにする、false=OFF）</param>
        /// <returns>変更が成功したかどうか</returns>
        public bool SetFFTAutoServoOn(bool isAuto)
        {
            // Uses the same branch choice as GetFFTAutoServoOn. The cached flag is updated only
            // when the write succeeds, so a failure leaves the old value in place.
            if (this.IsA6 && SeriesInfo.Instance.IsAnalogTypeServoAmp(this.ProductNo))
            {
                if (this.ChangeEnableFFTServoParameter(isAuto))
                {
                    this.IsFFTAutoServoOn = isAuto;
                    return true;
                }
            }
            else
            {
                if (this.ChangeAutoFFTServoParameter(isAuto))
                {
                    this.IsFFTAutoServoOn = isAuto;
                    return true;
                }
            }
            return false;
        }
        #endregion

        /// <summary>
        /// ユーザーモニタの更新を行う
        /// </summary>
        public void UpdateMonitorItems()
        {
            // Snapshots each collection with ToList so ForEach can run on it, then refreshes the
            // display name of every item in all seven groups.
            this.MonitorItemInternal.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
            this.MonitorItemPulse.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
            this.MonitorItemEncorderInfo.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
            this.MonitorItemAnalogInput.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
            this.MonitorItemPhysicStatus.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
            this.MonitorItemLogicInStatus.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
            this.MonitorItemLogicOutStatus.ToList().ForEach((Action<MonitorItem>)(v => v.UpdateDisplayName()));
        }

        /// <summary>
        /// 変更のあったパラメータのみをRAMに書き込む
        /// </summary>
        /// <param name="rebootAttribute">再起動有無</param>
        /// <returns>書き込みに成功したのか</returns>
        public SampleProject.Types.Enums.ParameterWriteResult WriteParamtersDiffToRAM(out RebootAttribute rebootAttribute)
        {
            // rebootAttribute ORs in the RebootAttribute of every changed parameter before
            // writing, so it reflects the changes even if some writes fail.
            rebootAttribute = RebootAttribute.None;
            List<Parameter> writeParameters = new List<Parameter>();
            foreach (Parameter param in this.Childs[0].SettingParameters.Where(p => p.IsEnable && p.CanEdit))
            {
                // SYSTEM parameters are left out unless maker mode is on, and child parameters
                // with ParentId > 0 are skipped.
                if (!PanatermManager.Instance.IsMakerMode && param.ParameterType == ParameterType.SYSTEM)
                    continue;
                if (param.ParentId > 0)
                    continue;
                Parameter item = this.Childs[0].DisplayParameters.Where(x => x.Id == param.Id).FirstOrDefault();
                // Compares the display copy with the setting copy by Id. The display copy is the
                // one written, so the edited value reaches the device. With no differences, an
                // empty list is written and the result is Ok.
                if(item.Value != param.Value)
                {
                    writeParameters.Add(item);
                    rebootAttribute |= item.RebootAttribute;
                }
            }
            ParameterType paramAttr;
            return this.WriteParametersToRAM(writeParameters, out paramAttr);
        }

        /// <summary>
        /// RAM is written first. RamOnly, or a total RAM failure, returns the RAM result straight
        /// away. Otherwise ROM writes are chosen from the flags of types that had at least one
        /// successful RAM write.
        /// </summary>
        public SampleProject.Types.Enums.ParameterWriteResult WriteParameters(List<Parameter> parameters, WriteMode writeMode)
        {
            SampleProject.Types.Enums.ParameterWriteResult writeParamToRamResult = this.WriteParametersToRAM(parameters, out ParameterType paramAttr);
            if (writeMode == WriteMode.RamOnly || writeParamToRamResult == SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM_All)
                return writeParamToRamResult;
            bool isSystemWrite = false;
            bool isGenericWrite = false;
            bool isUserWrite = false;
            var isSystemParamWriteOk = false;
            var isGenericParamWriteOk = false;
            var isUserParamWriteOk = false;
            // SYSTEM ROM is written only in maker mode.
            if (PanatermManager.Instance.IsMakerMode && paramAttr.HasFlag(SampleProject.Model.ParameterSettings.ParameterType.SYSTEM))
            {
                P7Log.Print(P7LogTypes.Normal, "ROM書き込み(System)", 1);
                isSystemParamWriteOk = this.WriteParameterSystemToROMAll();
                isSystemWrite = true;
            }
            // OBJECT/GENERIC ROM is skipped for RTEX-type amps.
            if (!SeriesInfo.Instance.IsRTEXTypeServoAmp(this.ProductNo))
            {
                if (paramAttr.HasFlag(SampleProject.Model.ParameterSettings.ParameterType.OBJECT) || paramAttr.HasFlag(SampleProject.Model.ParameterSettings.ParameterType.GENERIC))
                {
                    P7Log.Print(P7LogTypes.Normal, "ROM書き込み(Generic)", 1);
                    isGenericParamWriteOk = this.WriteGenericParamsToRom();
                    isGenericWrite = true;
                }
            }
            if (paramAttr.HasFlag(SampleProject.Model.ParameterSettings.ParameterType.USER))
            {
                P7Log.Print(P7LogTypes.Normal, "ROM書き込み(User)", 1);
                isUserParamWriteOk = this.WriteParameterUserToROMAll();
                isUserWrite = true;
            }
            // A partial RAM failure wins over every ROM outcome.
            if (writeParamToRamResult == SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM)
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM_And_EEPROM;
            // Each ok flag can be true only if its write was attempted, so this test means every
            // attempted ROM write succeeded. If nothing was attempted, it also returns Ok.
            if (isSystemParamWriteOk == isSystemWrite && isGenericParamWriteOk == isGenericWrite && isUserParamWriteOk == isUserWrite)
                return SampleProject.Types.Enums.ParameterWriteResult.Ok;
            // Reached only when some attempted ROM write failed. If none succeeded, the result is
            // ErrWriteEEPROM_All; a mix of successes and failures gives ErrWriteEEPROM.
            if (isSystemParamWriteOk == false && isGenericParamWriteOk == false && isUserParamWriteOk == false)
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteEEPROM_All;
            return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteEEPROM;
        }

        /// <summary>
        /// パラメータをRAMに書き込む
        /// </summary>
        /// <param name="parameters">書き込み対象パラメータ</param>
        public SampleProject.Types.Enums.ParameterWriteResult WriteParametersToRAM(List<Parameter> parameters, out ParameterType writeParameterFlagas)
        {
            // Writes run in SYSTEM, OBJECT, GENERIC, USER order whatever the list order is.
            // Display values are not updated. A type's flag is set once at least one of its
            // parameters succeeds.
            writeParameterFlagas = ParameterType.INVALID;
            int count = 0;
            List<Parameter> paramUserList = parameters.Where(p => p.ParameterType == ParameterType.USER).ToList();
            List<Parameter> paramObjectList = parameters.Where(p => p.ParameterType == ParameterType.OBJECT).ToList();
            List<Parameter> paramGenericList = parameters.Where(p => p.ParameterType == ParameterType.GENERIC).ToList();

            var paramSystemList = parameters.Where(p => p.ParameterType == ParameterType.SYSTEM).ToList();
            foreach (var param in paramSystemList)
            {
                if (this.WriteParameterToRAM(param, param.Value, false) == false)
                {
                    ++count;
                    continue;
                }
                writeParameterFlagas |= ParameterType.SYSTEM;
            }
            foreach (var param in paramObjectList)
            {
                if (this.WriteParameterToRAM(param, param.Value, false) == false)
                {
                    ++count;
                    continue;
                }
                writeParameterFlagas |= ParameterType.OBJECT;
            }
            foreach (var param in paramGenericList)
            {
                if (this.WriteParameterToRAM(param, param.Value, false) == false)
                {
                    ++count;
                    continue;
                }
                    writeParameterFlagas |= ParameterType.GENERIC;
            }
            foreach (var param in paramUserList)
            {
                if (this.WriteParameterToRAM(param, param.Value, false) == false)
                {
                    ++count;
                    continue;
                }
                writeParameterFlagas |= ParameterType.USER;
            }
            // Failures are counted against the full list size, including parameters of any other
            // type, which are never written. For example, 2 failures out of 5 give ErrWriteRAM and
            // 5 out of 5 give ErrWriteRAM_All.
            if (count == 0)
                return SampleProject.Types.Enums.ParameterWriteResult.Ok;
            if (count < parameters.Count)
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM;
            return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM_All;
        }

        /// <summary>
        /// パラメータをRAMに書き込む
        /// </summary>
        /// <param name="assortment">アソートメント</param>
        /// <param name="no">メモリNo</param>
        /// <param name="value">書き込み値</param>
        public bool WriteParameterToRAM(int assortment, int no, long value, bool isNeedUpdateDysplayParam = false)
        {
            // Takes the first SettingParameters entry matching assortment and number. When none
            // matches, it returns false without writing.
            Parameter param = this.Childs[0].SettingParameters.Where(p => p.Assrotment == assortment && p.No == no).FirstOrDefault();
            if (param == null)
                return false;
            return this.WriteParameterToRAM(param, value, isNeedUpdateDysplayParam);
        }

        /// <summary>
        /// パラメータをRAM-ROMに書き込む
        /// </summary>
        /// <param name="parameters">書き込み対象パラメータ</param>
        public SampleProject.Types.Enums.ParameterWriteResult WriteParametersToRAMAndROM(List<Parameter> parameters)
        {
            // Passes the list straight to WriteParametersToROM.
            return WriteParametersToROM(parameters);
        }

        /// <summary>
        /// パラメータを1つだけROM書き込み
        /// </summary>
        /// <param name="assortment">アソートメント</param>
        /// <param name="no">メモリNo</param>
        /// <param name="value">書き込み値</param>
        public SampleProject.Types.Enums.ParameterWriteResult WriteParameterToRAMAndROMSingle(int assortment, int no, long value)
        {
            // A missing parameter is logged as abnormal but reported as Ok, and nothing is
            // written.
            Parameter param = this.Childs[0].SettingParameters.Where(p => p.Assrotment == assortment && p.No == no).FirstOrDefault();
            if (param == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "パラメータがNULL", 1);
                return SampleProject.Types.Enums.ParameterWriteResult.Ok;
            }
            return this.WriteParameterToRAMAndROMSingle(param, value);
        }

        /// <summary>
        /// パラメータを1つだけROM書き込み
        /// </summary>
        /// <param name="param">対象パラメータ</param>
        /// <param name="value">書き込み値</param>
        public SampleProject.Types.Enums.ParameterWriteResult WriteParameterToRAMAndROMSingle(Parameter param, long value)
        {
            // RAM is written first with a display update. A RAM failure skips ROM and returns
            // ErrWriteRAM_All. A ROM failure returns ErrWriteEEPROM_All with the RAM change
            // already applied.
            if (param == null)
            {
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM_All;
            }
            if (!WriteParameterToRAM(param, value, true))
            {
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM_All;
            }
            if (!WriteParameterToROMSingle(param))
            {
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteEEPROM_All;
            }
            return SampleProject.Types.Enums.ParameterWriteResult.Ok;
        }

        /// <summary>
        /// パラメータを1つだけROMに書き込む
        /// </summary>
        /// <param name="assortment">アソートメント</param>
        /// <param name="no">メモリNo</param>
        public bool WriteParameterToROMSingle(int assortment, int no)
        {
            // Takes the first match by assortment and number; when none matches, it returns false.
            Parameter param = this.Childs[0].SettingParameters.Where(p => p.Assrotment == assortment && p.No == no).FirstOrDefault();
            if (param == null)
                return false;
            return this.WriteParameterToROMSingle(param);
        }

        /// <summary>
        /// パラメータを1つだけROMに書き込む
        /// </summary>
        /// <param name="param">対象パラメータ</param>
        public bool WriteParameterToROMSingle(Parameter param)
        {
            // OBJECT and GENERIC both trigger WriteGenericParamsToRom, which takes no parameter.
            // Any other type leaves rom_write_ok false, so no reload or event follows.
            bool rom_write_ok = false;

            //パラメータに応じてROM書き込み
            switch (param.ParameterType)
            {
                case ParameterType.SYSTEM:
                    rom_write_ok = this.WriteParameterSystemToROMSingle(param);
                    break;
                case ParameterType.OBJECT:
                case ParameterType.GENERIC:
                    rom_write_ok = this.WriteGenericParamsToRom();
                    break;
                case ParameterType.USER:
                    rom_write_ok = this.WriteParameterUserToROMSingle(param);
                    break;
                default:
                    break;
            }

            // After a successful ROM write the value is read back from the device. If the read
            // fails, the current Value is kept. CopyDisplayToSetting still runs for this Id, and
            // WriteParamCompleted is raised with a one-element list.
            if (rom_write_ok)
            {
                // パラメータ再読込
                long tempValue;
                bool readOk = this.ReadParameter(param, out tempValue);
                if (readOk)
                    param.Value = tempValue;

                CopyDisplayToSetting(this.Childs[0], param.Id);

                if (this.WriteParamCompleted != null)
                    this.WriteParamCompleted(this, new ParameterArgs { Parameters = new List<Parameter>() { param } });
            }
            return rom_write_ok;
        }
    }
}

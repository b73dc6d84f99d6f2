/*
 * Reads and writes the waveform-graph boot settings and digital signal package through Comm. When
 * Comm is a MockCom, the values come from the first preset record for ProductNo rather than from
 * the reply. The file also checks whether the FFT servo-on command may be issued and marks
 * FFTStatus as Error when a progress poll fails. The Convert methods overwrite alarm, warning,
 * solution, incidental-info and RTEX-code text with entries for a given motor type, falling back
 * to the per-product entries. GetProjectFileMotorType supplies that motor type from the stored
 * Parameters, or 0 when none is stored.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.Alarm;
using SampleProject.Model.CommunicationSetting;
using SampleProject.Model.Linear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.ViewModel;
using SampleProject.ViewModel.Alarm;
using SampleProject.UserControls.Pt7DeviceTree;

namespace SampleProject.Model.Device
{


    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        #region 定数

        /// <summary>
        /// Retry limit of 3. Being protected static, it is one value shared by every ServoAmp and
        /// any derived class.
        /// </summary>
        protected static readonly int RetryMax = 3;

        private static readonly string AmpStateMainIndex = "6041h";
        #endregion 定数
        /// <summary>
        /// Handler signature that passes the affected amplifier separately from sender, so a
        /// subscriber can tell which amplifier's connection changed.
        /// </summary>
        public delegate void ConnectionChangedEvent(Object sender, ServoAmp amp);

        public delegate void ServoChengedEvent(Object sender, ServoAmp amp);

        public delegate void UpdateLinearMotorAmpTypeEvent(Object sender);

        public delegate void UpdatePinAssignEventHandler(Object sender);

        /// <summary>
        /// Parameter event signature; the details travel in ParameterArgs instead of extra
        /// arguments.
        /// </summary>
        public delegate void ParamEventHandler(Object sender, ParameterArgs e);

        /// <summary>
        /// ドライブレコーダー取得イベントハンドラ
        /// </summary>
        public delegate void ReceiveDriveRecorderEvent(Object sender, ParameterArgs e);

        /// <summary>
        /// FFTトレース取得イベントハンドラ
        /// </summary>
        public delegate void ReceiveFFTEvent(Object sender, FFTStatus status, int progress, FftErrorFactor errorFactor);

        /// <summary>
        /// 波形グラフトレース取得イベントハンドラ
        /// </summary>
        public delegate void ReceiveWaveGraphicEvent(Object sender, ParameterArgs e);

        #region メソッド

        /// <summary>
        /// 波形グラフ起動パラメータを取得する
        /// </summary>
        /// <param name="waveGraphicParameter">更新対象の波形グラフパラメータ</param>
        private bool GetBootWaveGraphic(WaveGraphicParameter waveGraphicParameter)
        {
            // Builds a read request using the minimum sampling cycle, truncated to int by the
            // cast, and the caller's current trigger-averaging flag.
            var cmd = new ComWaveGraphicBoot((int)waveGraphicParameter.SamplingCycleMin, waveGraphicParameter.TriggerAveraging);
            cmd.SendParameter.Mode = WaveGraphicMode.Read;
            // With no communication object, the method returns false before anything is sent and
            // leaves the passed parameter untouched.
            if (Comm == null)
            {
                return false;
            }
            var result = Comm != null && Comm.SendCommand(cmd);

            // The passed parameter is changed only when the send succeeded; on failure the caller
            // keeps its previous values and receives false.
            if (result)
            {
                if (!(Comm is MockCom))
                {
                    // Snapshot of the caller's boot settings, taken before they are replaced by
                    // the received ones, so that trigger slots the device reports as unused can be
                    // restored from it.
                    var beforeBootParameter = new WaveGraphicBootParameter(waveGraphicParameter.BootParameter);
                    waveGraphicParameter.BootParameter = new WaveGraphicBootParameter(cmd.RecvParameter);
                    // Slot 0 is the A trigger and slot 1 the B trigger. For example, a reply of
                    // A_TRIGGER keeps the device's slot 0 and puts back the caller's slot 1. A
                    // reply of NONE puts back both slots and the trigger position.
                    switch (waveGraphicParameter.BootParameter.TrgCombination)
                    {
                        case TriggerCombination.A_TRIGGER_AND_B_TRIGGER:
                        case TriggerCombination.A_TRIGGER_OR_B_TRIGGER:
                            //何もしない
                            break;
                        case TriggerCombination.A_TRIGGER:
                            //Bトリガはユーザーからの設定値を採用
                            waveGraphicParameter.BootParameter.TriggerParameters[1] = beforeBootParameter.TriggerParameters[1];
                            break;
                        case TriggerCombination.B_TRIGGER:
                            //Aトリガはユーザーからの設定値を採用
                            waveGraphicParameter.BootParameter.TriggerParameters[0] = beforeBootParameter.TriggerParameters[0];
                            break;
                        case TriggerCombination.NONE:
                            //Aトリガはユーザーからの設定値を採用
                            waveGraphicParameter.BootParameter.TriggerParameters[0] = beforeBootParameter.TriggerParameters[0];
                            //Bトリガはユーザーからの設定値を採用
                            waveGraphicParameter.BootParameter.TriggerParameters[1] = beforeBootParameter.TriggerParameters[1];
                            //トリガーポジションはユーザーからの設定値を採用
                            waveGraphicParameter.BootParameter.TrgPosition =
                                beforeBootParameter.TrgPosition;
                            break;
                        // An unknown combination is only logged; the received settings stay as
                        // they are, with no slot restored.
                        default:
                            P7Log.Print(P7LogTypes.Normal, $"想定外のトリガ組み合わせ {waveGraphicParameter.BootParameter.TrgCombination}");
                            break;
                    }
                }
                else
                {
                    // Mock path: the received parameter is not used. Fields are copied one by one
                    // from the first preset record for this product. If there is no preset,
                    // BootParameter keeps its earlier values and the method still returns true.
                    var dbPresetDataInfo = PanatermManager.Instance.GetPresetDataInfoDB(ProductNo);
                    if (dbPresetDataInfo != null)
                    {
                        waveGraphicParameter.BootParameter.SamplingCycle = dbPresetDataInfo[0].SamplingCycle;
                        waveGraphicParameter.BootParameter.TrgPosition = dbPresetDataInfo[0].TrgPosition;
                        waveGraphicParameter.BootParameter.TrgCombination = dbPresetDataInfo[0].TrgCombination;
                        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgTarget =
                            dbPresetDataInfo[0].TriggerParameterTrgTarget0;
                        waveGraphicParameter.BootParameter.TriggerParameters[0].Filter =
                            dbPresetDataInfo[0].TriggerParameterFilter0;
                        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgLevels =
                            dbPresetDataInfo[0].TriggerParameterTrgLevels0;
                        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgSlope =
                            dbPresetDataInfo[0].TriggerParameterTrgTrgSlope0;
                        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgTarget =
                            dbPresetDataInfo[0].TriggerParameterTrgTarget1;
                        waveGraphicParameter.BootParameter.TriggerParameters[1].Filter =
                            dbPresetDataInfo[0].TriggerParameterFilter1;
                        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgLevels =
                            dbPresetDataInfo[0].TriggerParameterTrgLevels1;
                        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgSlope =
                            dbPresetDataInfo[0].TriggerParameterTrgTrgSlope1;
                    }
                }
                // The averaging flag is taken from the command after the exchange on both the
                // device path and the mock path.
                waveGraphicParameter.TriggerAveraging = cmd.IsTriggerAveraging;


            }
            // Returns true only when Comm exists and SendCommand reported success.
            return result;
        }

        /// <summary>
        /// 入力信号の割り付け情報を取得
        /// </summary>
        /// <param name="waveGraphicParameter">取得した入力信号の割り付け情報</param>
        private bool GetDigitalSignalPackage(WaveGraphicParameter waveGraphicParameter)
        {
            // The request is built from the caller's current digital signal package, with its mode
            // switched to Read below.
            var cmd = new ComWaveGraphicDigitalSignalPackage()
            {
                SendParameter = waveGraphicParameter.DigitalSignalPackageParameter
            };
            cmd.SendParameter.Mode = WaveGraphicMode.Read;
            var result = Comm != null && Comm.SendCommand(cmd);
            if (result == true)
            {
                if (!(Comm is MockCom))
                {
                    // Device path: the package is replaced by a new object built from the received
                    // parameter, and the method returns at once.
                    waveGraphicParameter.DigitalSignalPackageParameter = new WaveGraphicDigitalSignalPackageParameter(cmd.RecvParameter);
                    return result;
                }
                // Mock path: DataType entries 0 to 14 and the USERPARAMFINALNUMBER entry are
                // copied from the first preset record. Any other entries keep their values. With
                // no preset, nothing changes and true is still returned.
                var dbPresetDataInfo = PanatermManager.Instance.GetPresetDataInfoDB(ProductNo);
                if (dbPresetDataInfo != null)
                {
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[0] = dbPresetDataInfo[0].DataType[0];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[1] = dbPresetDataInfo[0].DataType[1];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[2] = dbPresetDataInfo[0].DataType[2];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[3] = dbPresetDataInfo[0].DataType[3];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[4] = dbPresetDataInfo[0].DataType[4];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[5] = dbPresetDataInfo[0].DataType[5];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[6] = dbPresetDataInfo[0].DataType[6];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[7] = dbPresetDataInfo[0].DataType[7];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[8] = dbPresetDataInfo[0].DataType[8];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[9] = dbPresetDataInfo[0].DataType[9];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[10] = dbPresetDataInfo[0].DataType[10];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[11] = dbPresetDataInfo[0].DataType[11];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[12] = dbPresetDataInfo[0].DataType[12];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[13] = dbPresetDataInfo[0].DataType[13];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[14] = dbPresetDataInfo[0].DataType[14];
                    waveGraphicParameter.DigitalSignalPackageParameter.DataType[USERPARAMFINALNUMBER] = dbPresetDataInfo[0].DataType[USERPARAMFINALNUMBER];
                    return result;
                }
            }
            else
            {
                // Only a failed send is logged; the method then returns false and leaves the
                // package unchanged.
                P7Log.Print(P7LogTypes.Normal, "デジタル信号パッケージの取得に失敗");
            }
            return result;
        }

        /// <summary>
        /// 波形グラフ起動パラメータを送信する
        /// </summary>
        private bool SetBootWaveGraphic()
        {
            // Unlike GetBootWaveGraphic, this sends the instance's own WaveGraphicParameter rather
            // than an argument, so that property must already hold the boot settings to write.
            var cmd = new ComWaveGraphicBoot((int)WaveGraphicParameter.SamplingCycleMin, WaveGraphicParameter.TriggerAveraging)
            {
                SendParameter = WaveGraphicParameter.BootParameter
            };
            cmd.SendParameter.Mode = WaveGraphicMode.Write;
            // Returns false without sending when Comm is null; otherwise returns the device's
            // acceptance of the write.
            return Comm != null && Comm.SendCommand(cmd);
        }

        /// <summary>
        /// デジタル信号パッケージを送信する
        /// </summary>
        private bool SetDigitalSignalPackage()
        {
            // Writes the instance's stored digital signal package in Write mode; it is the
            // counterpart of GetDigitalSignalPackage.
            var cmd = new ComWaveGraphicDigitalSignalPackage()
            {
                SendParameter = WaveGraphicParameter.DigitalSignalPackageParameter
            };
            cmd.SendParameter.Mode = WaveGraphicMode.Write;
            return Comm != null && Comm.SendCommand(cmd);
        }

        /// <summary>
        /// FFTサーボONコマンドの呼び出せるかを判断する
        /// </summary>
        /// <returns></returns>
        private FftErrorFactor CanFFTServoOn()
        {
            //ネットワークタイプのサーボアンプ以外はステップエラーのチェック不要
            if (!SeriesInfo.Instance.IsNetworkTypeServoAmp(this.ProductNo))
            {
                // Amplifiers that are not of the network type skip both reads below and always get
                // Normal.
                return FftErrorFactor.Normal;
            }

            long alarmState;
            // A failed read of parameter 7/99 is reported as a connection failure, not as a busy
            // state.
            if (!ReadParameter(7, 99, out alarmState))
            {
                return FftErrorFactor.ConnectionFaildError;
            }

            // RTEXのエラーチェック
            if ((alarmState & 1) != 0)
            {
                // The step error is read only when bit 0 of alarmState is set. If bit 0 of the
                // step error state is also set, the result is OtherUsing. For example, alarmState
                // 3 with step error 0 gives Normal, and alarmState 1 with step error 1 gives
                // OtherUsing.
                byte stepErrorState;
                if (!GetStepError(out stepErrorState))
                {
                    return FftErrorFactor.ConnectionFaildError;
                }
                //ウォーニング中はサーボON不可
                if ((stepErrorState & 1) != 0)
                {
                    return FftErrorFactor.OtherUsing;
                }
            }

            return FftErrorFactor.Normal;
        }

        /// <summary>
        /// FFT状態チェック
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="arg"></param>
        private void CheckFFTState(object sender, PollingEventArgs arg)
        {
            // Polling callback. The status, progress and error factor it reads are discarded; only
            // a failed read has an effect, by setting FFTStatus to Error. A successful read leaves
            // FFTStatus as it is.
            FFTStatus fFTStatus;
            byte progress;
            FftErrorFactor errorFactor;

            if (!GetFftProgressState(out fFTStatus, out progress, out errorFactor))
            {
                this.FFTStatus = FFTStatus.Error;
            }
        }

        private void CopyDisplayToSetting(Motor motor, int id)
        {
            // Copies the entry with the given id from the motor's displayed parameters into its
            // setting parameters, in that direction only.
            CopyParameterValue(motor.DisplayParameters, motor.SettingParameters, id);
        }

        /// <summary>
        /// イベント起動
        /// </summary>
        /// <param name="sender"></param>
        private void UpdatePinAssignPageEvent(Object sender)
        {
            // Raises UpdatePinAssignEvent with this amplifier as sender, whatever sender was
            // passed in; nothing happens when there are no subscribers.
            this.UpdatePinAssignEvent?.Invoke(this);
        }
        private void SetEncoderInfo(int resolutionNum)
        {
            // Passes the resolution number on to EncoderInfo, which applies it.
            this.EncoderInfo.SetResolutionNum(resolutionNum);
        }

        /// <summary>
        /// アラーム情報を線形アクチュエータ対応のものに変換する
        /// </summary>
        /// <param name="selectedAlarm">遷移元アラーム</param>
        /// <param name="motorType">モータタイプ</param>
        private void ConvertAlarms(AlarmAndWarningItem selectedAlarm, long motorType)
        {
            // The per-product alarm with the same Id must exist. If it doesn't, or the product has
            // no alarm list, selectedAlarm keeps its current Name and Detail.
            var alarmId = selectedAlarm.AlarmId;
            //一致するアラームを取得
            var dbAlarms = PanatermManager.Instance.GetAlarmsFromDbByProductNo(ProductNo);
            var dbAlarm = dbAlarms?.Find(x => x.Id == alarmId);
            if (dbAlarm == null)
            {
                //取得できなかったら処理終了
                return;
            }

            // A motor-type alarm with a matching AlarmId supplies both Name and Detail; otherwise
            // both come from the per-product alarm. A null motor-type list counts as having no
            // match.
            var motorDbAlarms = PanatermManager.Instance.GetMotorTypeAlarmsDB(ProductNo, motorType);
            //モータタイプの時の遷移先情報があれば取得
            var motorDbAlarm = motorDbAlarms?.Find(x => x.AlarmId == alarmId);
            var lAlarm = motorDbAlarm;
            selectedAlarm.Name = lAlarm != null ? lAlarm.Name : dbAlarm.Name;
            selectedAlarm.Detail = lAlarm != null ? lAlarm.Detail : dbAlarm.Detail;
        }
        /// <summary>
        /// 解決策情報を線形アクチュエータ対応のものに変換する
        /// </summary>
        /// <param name="selectedAlarm">遷移元アラーム</param>
        /// <param name="motorType">モータタイプ</param>
        private void ConvertSolutions(AlarmAndWarningItem selectedAlarm, long motorType)
        {
            // Alarms are matched on the AlarmId of each record's first solution. Warnings are
            // matched by parsing the stored WarningNo as hexadecimal, so "1A" matches a WarningNo
            // of 26.
            DeviceNotificationItem solutionInfo;
            if (selectedAlarm.IsTypeAlarm)
            {
                //一致するアラームを取得
                var dbAlarms = PanatermManager.Instance.GetAlarmsFromDbByProductNo(ProductNo);
                var alarmId = selectedAlarm.AlarmId;
                solutionInfo = dbAlarms?.Find(x => x.Solutions[0].AlarmId == alarmId);
            }
            else
            {
                //一致するワーニングを取得
                var dbWarnings = PanatermManager.Instance.GetWarningsFromDbByProductNo(ProductNo);
                var warningNo = selectedAlarm.WarningNo;
                solutionInfo = dbWarnings?.Find(x => Convert.ToByte(x.WarningNo, 16) == warningNo);
            }
            // With no matching per-product record, the selected item's solution text is left
            // unchanged.
            if (solutionInfo == null)
            {
                //取得できなかったら処理終了
                return;
            }
            // Only the first solution entry is considered, both for lookup and for the text
            // written back to selectedAlarm.Solutions[0].
            var solutionId = solutionInfo.Solutions[0].SolutionId;
            //モータタイプの時の遷移先情報があれば取得
            var motorSolutions = PanatermManager.Instance.GetMotorTypeSolutionsDB(ProductNo, motorType);
            var motorSolution = motorSolutions?.Find(x => x.SoulutionId == solutionId);
            var lSolution = motorSolution;
            // The motor-type detail is used when an entry with the same solution id exists;
            // otherwise the text from the per-product record is used.
            selectedAlarm.Solutions[0].Solution = lSolution != null ? lSolution.SoulutionDetail : solutionInfo.Solutions[0].Solution;

        }
        /// <summary>
        /// 異常付帯情報を線形アクチュエータ対応のものに変換する
        /// </summary>
        /// <param name="errorAdditionalInfomationList">遷移元異常付帯情報リスト</param>
        /// <param name="motorType">モータタイプ</param>
        private void ConvertErrorAdditionalInfomation(ObservableCollection<IncidentalItem> errorAdditionalInfomationList, long motorType)
        {
            // 異常付帯情報を取得
            var dbErrorAdditionalInfomation = PanatermManager.Instance.GetErrorAdditionalInformationDB(ProductNo);
            // Without per-product incidental info there is nothing to map, so the list passed in
            // is left unchanged.
            if (dbErrorAdditionalInfomation == null)
            {
                return;
            }

            // This list may be null, in which case every updated record keeps its per-product name
            // and unit.
            var dbModelTypeErrorAdditional = PanatermManager.Instance.GetMotorTypeErrorAdditionalInfomationDB(ProductNo, motorType);
            var dbErrorAdditionalInfomationUpdateId = PanatermManager.Instance.GetMotorTypeErrorAdditionalInfomationUpdateIdList(ProductNo);
            // Only ids in this per-product update list are remapped; without the list the method
            // returns and changes nothing.
            if (dbErrorAdditionalInfomationUpdateId == null)
            {
                return;
            }

            var updateList = new List<ErrorAdditionalInformationItem>();
            foreach (var updateId in dbErrorAdditionalInfomationUpdateId)
            {
                // For each id, Name and Unit are assigned on the per-product record found by Find,
                // taken from the motor-type entry when one exists, and the record is collected for
                // the pass below.
                var baseInfo = dbErrorAdditionalInfomation.Find(x => x.Id == updateId);
                var monitorInfo = dbModelTypeErrorAdditional?.Find(x => x.ErrorAdditionalInfomationId == updateId);
                baseInfo.Name = monitorInfo != null ? monitorInfo.Name : baseInfo.Name;
                baseInfo.Unit = monitorInfo != null ? monitorInfo.Unit : baseInfo.Unit;
                updateList.Add(baseInfo);
            }

            foreach (var update in updateList)
            {
                // Each collected record is matched to the displayed list by Id; only the first
                // match is updated. Items with no matching record keep their text.
                var additionalInfomation =
                    errorAdditionalInfomationList.Where(x => x.Id == update.Id).FirstOrDefault();
                if (additionalInfomation != null)
                {
                    additionalInfomation.Name = update.Name;
                    additionalInfomation.Unit = update.Unit;
                }
            }
        }

        /// <summary>
        /// ワーニング情報を線形アクチュエータ対応のものに変換する
        /// </summary>
        /// <param name="selectedAlarm">遷移元アラーム</param>
        /// <param name="motorType">モータタイプ</param>
        private void ConvertWarnings(AlarmAndWarningItem selectedAlarm, long motorType)
        {
            //一致するワーニングを取得
            var dbWarnings = PanatermManager.Instance.GetWarningsFromDbByProductNo(ProductNo);
            // Both the per-product and the motor-type WarningNo strings are parsed as hex before
            // being compared with the byte WarningNo. For example, "0F" matches 15.
            var warningNo = selectedAlarm.WarningNo;
            var dbWarning = dbWarnings?.Find(x => Convert.ToByte(x.WarningNo, 16) == warningNo);

            // If the product has no matching warning, Name and Detail are left as they are, even
            // when a motor-type entry exists.
            if (dbWarning == null)
            {
                //取得できなかったら処理終了
                return;
            }

            //モータタイプの時の遷移先情報があれば取得
            var motorWarnings = PanatermManager.Instance.GetMotorTypeWarningsDB(ProductNo, motorType);
            var motorWarning = motorWarnings?.Find(x => Convert.ToByte(x.WarningNo, 16) == warningNo);

            // Name and Detail each come from the motor-type warning when one matched, otherwise
            // from the per-product warning.
            var lWarning = motorWarning;
            selectedAlarm.Name = lWarning != null ? lWarning.Name : dbWarning.Name;
            selectedAlarm.Detail = lWarning != null ? lWarning.Detail : dbWarning.Detail;
        }

        /// <summary>
        /// RTEXコードリストを線形アクチュエータ対応のものに変換する
        /// </summary>
        /// <param name="rtexCodeList">遷移元のRTEXコードリスト</param>
        /// <param name="linearRtexCodeList">線形アクチュエータ対応のRTEXコードリスト</param>
        private void ConvertRtexCodeList(List<RtexCode> rtexCodeList, List<MotorTypeRtexCodes> linearRtexCodeList)
        {
            // Driven by the motor-type list. Each entry looks up the code whose Code equals its
            // RtexCodesId; codes with no motor-type entry keep their text.
            foreach (var linear in linearRtexCodeList)
            {
                var code = rtexCodeList.Find(x => x.Code == linear.RtexCodesId);
                if (code != null)
                {
                    // Both branches of each conditional end up with the motor-type value, so a
                    // matched code always takes the motor-type Name and Unit.
                    code.Name = code.Name != linear.Name ? linear.Name : code.Name;
                    code.Unit = code.Unit != linear.Unit ? linear.Unit : code.Unit;
                }
            }
        }

        /// <summary>
        /// プロジェクトファイルに保存された値からモータタイプを取得する
        /// </summary>
        /// <returns></returns>
        private long GetProjectFileMotorType()
        {
            // The motor type is the value of the stored parameter with Assrotment 9 and No 0; the
            // first such entry in Parameters is used.
            var motorTypeParam =
                Parameters.Find(p => p.Assrotment == 9 && p.No == 0);
            if (motorTypeParam == null)
            {
                // 0 is returned when no such parameter is stored, and callers receive it as the
                // motor type.
                return 0;
            }
            return motorTypeParam.Value;
        }

        #endregion メソッド
    }
}

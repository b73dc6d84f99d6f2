/*
 * Reads and writes the first motor's servo parameters, routing each call by parameter type to the
 * user, system, object or generic access path, and commits the user, system and generic areas to
 * EEPROM according to a write mode. It also gates and enables servo-on for network-type amps
 * through bit 0 of parameter 7:99. It captures one four-channel measurement into
 * WaveGraphicDataList and computes the gear ratio used to reproduce waveform graphs. The FFT and
 * tuning members here are virtual base versions that either succeed without doing anything or
 * report ConnectionFaildError. Almost every method works on Childs[0], its SettingParameters and
 * DisplayParameters lists, and the shared Comm link.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.Logs;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;
using static SampleProject.Model.WaveGraphic.WaveGraphicData;
using static System.ValueTuple;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.ViewModel;
using System.Security.Cryptography;
using SampleProject.ViewModel.WaveGraphic;
using SampleProject.Model.FrequencyCharacteristic;
using static SampleProject.Model.A7StandardTuning.A7TuningResult;
using SampleProject.Drivers.PANATERM7;
using System.ComponentModel;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// サーボアンプクラス
    /// </summary>
    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        #region メソッド

        #region パラメータ操作
        /// <summary>
        /// EEPROM上のパラメータをRAMにコピーする
        /// </summary>
        /// <param name="writeMode">書き込みモード</param>
        /// <returns>true:成功 / false:失敗</returns>
        public bool WriteParameterToROMAll(WriteMode writeMode)
        {
            // result starts true and each later step is written as result && step(), so once a
            // step fails, the remaining steps in that case are never sent.
            bool result = true;

            switch (writeMode)
            {
                /// EEPROMユーザ設定領域のみ書込む
                case WriteMode.RomOnly:
                case WriteMode.Maker_RomOnlyUser:
                case WriteMode.Maker_RomOnlyGeneral:
                    // The generic area is committed first, and only for amps that are not RTEX
                    // type while the EtherCAT state is OP; all other amps go straight to the user
                    // area.
                    if (!SeriesInfo.Instance.IsRTEXTypeServoAmp(ProductNo) &&
                        EtherCatState == EtherCatState.OP)
                    {
                        result = result && WriteGenericParamsToRom();
                    }
                    result = result && WriteParameterUserToROMAll();
                    break;
                /// EEPROMユーザ設定と製造者設定領域を書込む
                case WriteMode.Maker_RomOnlyUserAndSystem:
                    // The system area is written only in maker mode, so outside maker mode this
                    // case does the same steps as RomOnly.
                    if (PanatermManager.Instance.IsMakerMode)
                    {
                        result = result && WriteParameterSystemToROMAll();
                    }
                    if (!SeriesInfo.Instance.IsRTEXTypeServoAmp(ProductNo) &&
                        EtherCatState == EtherCatState.OP)
                    {
                        result = result && WriteGenericParamsToRom();
                    }
                    result = result && WriteParameterUserToROMAll();
                    break;
                /// EEPROMの製造者設定領域のみ書込む
                case WriteMode.Maker_RomOnlySystem:
                    // This mode assigns the result directly and does not check maker mode here.
                    result = WriteParameterSystemToROMAll();
                    break;
                default:
                    // An unlisted mode is logged and fails before any command is sent.
                    P7Log.Print(P7LogTypes.Abnormal, string.Format("不正な書き込みモードが指定された {0}", writeMode));
                    return false;
            }

            return result;
        }

        /// <summary>
        /// RAM上にパラメータを書込む
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <param name="value">値</param>
        /// <param name="isNeedUpdateDysplayParam">trueならDysplayParameterのParameterPerformanceMaxとParameterIsChangedを更新</param>
        /// <returns>true:成功 / false:失敗</returns>
        public bool WriteParameterToRAM(Parameter param, long value, bool isNeedUpdateDysplayParam = false)
        {
            // An unlisted parameter type leaves ret false, so nothing is read back, but the change
            // log below is still written.
            bool ret = false;
            switch (param.ParameterType)
            {
                case ParameterType.USER:
                    ret = WriteParameterUserToRAM(param, value);
                    break;
                case ParameterType.SYSTEM:
                    ret = WriteParameterSystemToRAM(param, value);
                    break;
                case ParameterType.OBJECT:
                    ret = WriteParameterObjectToRAM(param, value);
                    break;
                case ParameterType.GENERIC:
                    ret = WriteParameterGenericToRAM(param, value);
                    break;
                default:
                    break;
            }
            // The change is logged with the requested value whether or not the write succeeded.
            P7Log.ParamChangeWriteLog(param, value);

            //ParameterViewModelのSetProperty～のおかげで書き込んだあとにReadParameterをしないと正しい値が入らない。
            //書き込み後READが必要か→必要

            if (ret)
            {
                long readvalue;
                // The value is read back from the amp and replaces the requested one, so the
                // stored copies hold what the amp reports; if the read fails the requested value
                // is kept.
                if (ReadParameter(param, out readvalue))
                {
                    value = readvalue;
                }

                // With the flag, the first motor's display and setting copies with the same Id
                // both get the value; without it only param is updated and CopyDisplayToSetting is
                // called for that Id.
                if (isNeedUpdateDysplayParam)
                {
                    Parameter displayParameter = Childs[0].DisplayParameters.Where(p => p.Id == param.Id).FirstOrDefault();
                    Parameter settingParameter = Childs[0].SettingParameters.Where(p => p.Id == param.Id).FirstOrDefault();

                    //RAM書込みできたので、読み込んだ値を書き込み
                    displayParameter.Value = value;
                    settingParameter.Value = value;
                    // Both branches raise WriteParamCompleted with a list holding only the param
                    // that was passed in.
                    WriteParamCompleted?.Invoke(this, new ParameterArgs { Parameters = new List<Parameter> { param } });
                }
                else
                {
                    param.Value = value;
                    //設定値をDisplayに上書き。次に更新がくると読み取りしてしまうため。
                    CopyDisplayToSetting(Childs[0], param.Id);
                    WriteParamCompleted?.Invoke(this, new ParameterArgs { Parameters = new List<Parameter> { param } });
                }
            }
            return ret;
        }
        /// <summary>
        /// 設定値を一括読込（次回読込むかどうかはisOverWriteで変わるので注意）
        /// </summary>
        /// <param name="isOverWrite">true:上書きして読込 / false:上書きしないで読込(追加のみ)</param>
        /// <param name="filter">Add時のフィルタ条件を記述する。ある特定のパラメータ分類のみ追加したい時とか。</param>
        /// <returns>最後に実行したReadParameterのリザルト</returns>
        /// <remarks>基本的にはisOverWriteはTrueで呼出してください。各空間のコマンドで後ろの引数にTrueを入れている理由は初回のみDisplayParametersに上書で良いから</remarks>
        public bool ReadParameters(bool isOverWrite, Func<Parameter, bool> filter = null)
        {
            // Uses the first motor's setting list as the target of the bulk read.
            return ReadParameters(Childs[0].SettingParameters, isOverWrite, filter);
        }
        /// <summary>
        /// 設定値をハードより読込
        /// </summary>
        /// <param name="assortment">分類</param>
        /// <param name="no">番号</param>
        /// <param name="value">値</param>
        /// <returns>true:読明成功 / false:読込失敗</returns>
        public bool ReadParameter(int assortment, int no, out long value)
        {
            // The parameter is found by assortment and number in the first motor's setting list,
            // and the first match wins; with no match the result is false, value stays 0 and the
            // amp is not accessed.
            value = 0;
            var param = Childs[0].SettingParameters.Where(p => p.Assrotment == assortment && p.No == no).FirstOrDefault();
            if (param == null)
            {
                return false;
            }
            return ReadParameter(param, out value);
        }

        /// <summary>
        /// 設定値をハードより読込
        /// </summary>
        /// <param name="param">対象パラメータ</param>
        /// <param name="value">値</param>
        /// <returns>true:読込成功 / false:読込失敗</returns>
        public bool ReadParameter(Parameter param, out long value)
        {
            // value stays 0 whenever the type is unlisted or the typed read leaves it at its
            // default.
            value = 0;

            bool ret = false;
            switch (param.ParameterType)
            {
                case ParameterType.USER:
                    ret = ReadParameterUser(param, out value);
                    break;
                case ParameterType.SYSTEM:
                    ret = ReadParameterSystem(param, out value);
                    break;
                case ParameterType.OBJECT:
                    ret = ReadParameterObject(param, out value);
                    break;
                case ParameterType.GENERIC:
                    ret = ReadParameterGeneric(param, out value);
                    break;
                default:
                    P7Log.Print(P7LogTypes.Abnormal, "ここはあり得ない");
                    break;
            }
            // The read is logged whether it succeeded or not.
            P7Log.ParamChangeReadLog(param);
            return ret;
        }
        #endregion

        #region Fft

        #region サーボONOFF
        /// <summary>
        /// Fft実行中のサーボON/OFF
        /// </summary>
        /// <param name="servoOn">サーボON/OFFステータス</param>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool ChangeFFTServoOnOff(bool servoOn)
        {
            // The base version does nothing and reports success.
            return true;
        }
        
        /// <summary>
        /// Fftサーボオン処理前のネットワーク型チェック
        /// </summary>
        /// <returns>FftServoOnOffErrorType</returns>
        public FftServoOnOffErrorType CheckCanExecuteNetworkServoOn()
        {
            // Amps that are not network type always pass this check.
            if (!SeriesInfo.Instance.IsNetworkTypeServoAmp(ProductNo))
            {
                // ネットワーク型でないならチェックしない
                return FftServoOnOffErrorType.Success;
            }

            long cmd10Bit1;
            // Bit 0 (mask 0x01) of 7:99 must be set; for example 0x0B passes and 0x0A gives
            // NetworkTypeCheckError, while a failed read gives AnotherError so callers can tell
            // the two apart.
            if (!ReadParameter(7, 99, out cmd10Bit1))
            {
                return FftServoOnOffErrorType.AnotherError;
            }
            if ((cmd10Bit1 & 0x01) == 0)
            {
                return FftServoOnOffErrorType.NetworkTypeCheckError;
            }
            return FftServoOnOffErrorType.Success;
        }

        /// <summary>
        /// ネットワーク型、Fft実行での制御を廃止。ST156の仕様変更への対応。
        /// STEP実行なしでサーボONが行える拡張cmd10の7_99.10ビットに制御を移行する。
        /// </summary>
        /// <returns></returns>
        public bool ChangeServoOnEnable()
        {
            long cmd10Bit1;
            // A failed read returns false before anything is written.
            if (!ReadParameter(7, 99, out cmd10Bit1))
            {
                return false;
            }

            // OR-ing with 0x01 sets bit 0 and keeps every other bit; for example 0x0A becomes
            // 0x0B, and a value already ending in 1 is written back unchanged.
            return WriteParameterToRAM(7, 99, (cmd10Bit1 | 0x01), true);
        }
        #endregion

        /// <summary>
        /// CommandComステップ実行
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public bool GetStepError(out byte errCode)
        {
            // A GET_ERROR_CODE step for the first motor's axis; every motion field is zero because
            // this step only queries the error code.
            ComStep step = new ComStep(Childs[0].AxisNo)
            {
                Mode = ComStepMode.GET_ERROR_CODE,
                MoveValue = 0,
                JogSpeed = 0,
                SpeedTime = 0,
            };
            // When Comm is null the step is never sent and errCode is whatever the new ComStep
            // holds.
            bool sendResult = Comm != null && Comm.SendCommandForGetMotorError(step);
            errCode = step.ErrorResultCode;
            // A non-OK response with error code 0 counts as failure; a non-OK response with a
            // nonzero code keeps the send result so the caller reads the code from errCode.
            if (step.Result != CommandResultTypes.OkResponse && step.ErrorResultCode == 0)
            {
                sendResult = false;
            }

            return sendResult;
        }
        #region FftCreateSignal/ApplySignal製造者信号
        /// <summary>
        /// FftCreateSignal製造者信号
        /// </summary>
        public virtual bool FftCreateSignal(out FftErrorFactor fftErrorFactor)
        {
            // The base version reports ConnectionFaildError and fails without contacting the amp.
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return false;
        }
        /// <summary>
        /// ApplySignal製造者信号
        /// </summary>
        public virtual bool ApplySignal(out FftErrorFactor fftErrorFactor)
        {
            // Same base behaviour as FftCreateSignal: ConnectionFaildError and false.
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return false;
        }
        #endregion

        /// <summary>
        /// GetFftProgressState
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool GetFftProgressState(out FFTStatus status,out byte rate, out FftErrorFactor fftErrorFactor)
        {
            // The base version returns Init status, rate 0 and ConnectionFaildError with false.
            status = FFTStatus.Init;
            rate = 0;
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return false;
        }
        /// <summary>
        /// GetTotalFftData
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool GetTotalFftData(FrequencyData frequencyData, out FftErrorFactor fftErrorFactor)
        {
            // The base version leaves frequencyData untouched and fails with ConnectionFaildError.
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return false;
        }
        /// <summary>
        /// A7TuningGetTotalFftData
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool A7TuningGetTotalFftData(FrequencyData frequencyData, out FftErrorFactor fftErrorFactor)
        {
            // The base version leaves frequencyData untouched and fails with ConnectionFaildError.
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return false;
        }
        /// <summary>
        /// ReadFftData
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool ReadFftData(FftDataType type, out List<int> resultData, out List<double> resultDoubleData, out List<short> resultShortData, out FftErrorFactor fftErrorFactor)
        {
            // All three result lists are null in the base version, so callers must check the
            // return value before using them.
            resultData = null;
            resultDoubleData = null;
            resultShortData = null;
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return false;
        }

        /// <summary>
        /// Fft処理中パラメータ取得
        /// 高速化のためにサーボの内部状態を退避する
        /// </summary>
        public virtual List<WaveGraphicData.LightParameter> GetBackupParameters()
        {
            // Each setting parameter is copied in order; parameter 9:0 is the only one whose
            // display copy is taken instead, and only when its display and setting values differ.
            // Any exception is logged and null is returned rather than a partial list.
            List<WaveGraphicData.LightParameter> ret = new List<WaveGraphicData.LightParameter>();
            try
            {

                //モータ制御入力指令パルス数クリアモード(0x215 0)　のみ退避する
                Motor motor = Childs[0];

                foreach (Parameter setParam in motor.SettingParameters)
                {
                    // For example, if 9:0 has setting value 0 and display value 1, the backup
                    // holds 1; if both are 0, the setting copy is used.
                    if (setParam.Assrotment == 9 && setParam.No == 0)
                    {
                        Parameter dispParam = motor.DisplayParameters.Find(p => (p.Assrotment == 9 && p.No == 0));
                        if (setParam.Value != dispParam.Value)
                        {
                            ret.Add(new WaveGraphicData.LightParameter(dispParam));
                            continue;
                        }
                    }
                    ret.Add(new WaveGraphicData.LightParameter(setParam));
                }
                return ret;
            }
            catch (Exception e)
            {
                P7Log.Print(P7LogTypes.Abnormal, e.Message);
                return null;
            }
        }

        #region FFT表示
        /// <summary>
        /// 周波数特性表示画面の測定実行(STEP実行)
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool StartA7Tuning(short startCommand, ref byte statusMonitor, ref byte tuningError, ref short alert, ref TuningResultMonitors tuningResult)
        {
            // The base version touches none of the ref arguments and reports success.
            return true;
        }
        /// <summary>
        /// FFT開始前チェック
        /// </summary>
        /// <returns>true:成功 / false:失敗</returns>
        public virtual bool CheckFftStart(out string errorMessage)
        {
            // The base version always allows the start, with an empty message.
            errorMessage = string.Empty;
            return true;
        }
        #endregion

        /// <summary>
        /// RAMと同期した設定値が入ったパラメータに対して変更の有無を確認し、
        /// 表示値をハードに対して変更があれば変更後の表示値とIDをペアにしてリストで返す。
        /// 表示値と設定値とEtherCAT状態が初期化以外の時、ObjectParameterは格納されない。
        /// 表示値が読取込み専用の場合は格納されない。
        /// MakerModeでない場合、システム設定領域のパラメータは格納されない。
        /// ObjParam、SysParamが変更された時、それが書込み時に再起動を要求されるか否かをisNeedReboot使用時にセット
        /// </summary>
        /// <param name="isNeedReboot">isNeedReboot属性が必要な場合は引数を用いなければならない。falseで初期化される。表示値と設定値に相違があればtrue。</param>
        /// <returns>表示値とハードの間で変更があったパラメータを表示値で更新したリスト </returns>
        public List<(int no, long value)> GetModifiedParameters(ref bool isNeedReboot)
        {
            // Stays false for amps that are not EtherCAT type, so their object parameters are
            // never collected.
            bool isEtherCATInitState = false;
            if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(ProductNo))
            {
                // Refreshes EtherCatState from the amp before it is tested.
                GetEtherCatState();
                // This flag is true only in the EtherCAT Init state. Object
                // parameters are collected only then, and never for non-EtherCAT amps.
                isEtherCATInitState = EtherCatState == EtherCatState.Init ? true : false;
            }
            // modifiedList is a shared field: it is cleared and refilled on each call and the same
            // instance is returned, so a later call changes a list a caller still holds.
            modifiedList.Clear();
            foreach (Parameter setting in Childs[0].SettingParameters)
            {
                // Object parameters count only in the EtherCAT Init state; read-only, system
                // parameters outside maker mode, and child parameters (ParentId > 0) are also
                // skipped.
                if (isEtherCATInitState == false && setting.ParameterType == ParameterType.OBJECT)
                {
                    continue;
                }
                if (setting.IsReadOnly)
                {
                    continue;
                }
                if (!PanatermManager.Instance.IsMakerMode && setting.ParameterType == ParameterType.SYSTEM)
                {
                    continue;
                }
                if (setting.ParentId > 0)
                {
                    continue;
                }
                if (setting.IsReadOnly)
                {
                    continue;
                }
                Parameter dip = Childs[0].DisplayParameters.Where(x => x.Id == setting.Id).FirstOrDefault();
                // The display copy with the same Id is compared with the setting copy; a
                // difference records the display Id and value, which is the value waiting to be
                // written.
                if (dip.Value != setting.Value)
                {
                    modifiedList.Add((dip.Id, dip.Value));
                    if (dip.RebootAttribute != RebootAttribute.None)
                    {
                        // isNeedReboot is only ever set to true here, never reset, so its starting
                        // value survives when no included parameter with a reboot attribute
                        // differs.
                        isNeedReboot = true;
                    }
                }
            }
            return modifiedList;
        }

        /// <summary>
        /// 現在の波形グラフをモニタする
        /// FFT用
        /// </summary>
        public virtual bool ReadCurrentMeasurementData()
        {
            //４ｃｈ分で１回
            int[,] ch = new int[4, 1024];
            // Each channel read overwrites unit, so the value of the last channel read is the one
            // stored in the graph data.
            ulong unit = 0;

            //需要があれば後で作成
            WaveGraphicParameter parameter = new WaveGraphicParameter(ProductNo);

            //サーボアンプのパラメータを読み込んで
            if (!GetWaveGraphicParameter(parameter))
            {
                // A failed parameter read leaves WaveGraphicDataList unchanged.
                return false;
            }

            // Any failed channel read or nonzero result byte aborts the whole capture, adding
            // nothing; a channel returning fewer than 1024 samples leaves the rest of its row at
            // 0.
            for (byte cnt = 0; cnt < ch.GetLength(0); cnt++)
            {
                //４回に分けて取る必要あり　1024 分取る必要あり
                int[] low;
                byte result;
                if (!SplitReadingWaveGraphic(cnt, out unit, out low, out result) || result != 0)
                {
                    return false;
                }

                for (int i = 0; i < low.Length; i++)
                {
                    ch[cnt, i] = low[i];
                }
            }
            //波形グラフデータを作成する
            var data = new WaveGraphicData(DataType.Measurement, 0, DisplayName, DateTime.Now, unit, ProductNo, SequenceNo);

            //→グラフに適用するデータを作成する
            for (byte cnt2 = 0; cnt2 < ch.GetLength(0); cnt2++)
            {
                // The item list is fetched per channel; when it is null the channel gets no entry
                // in DataList.
                var itemList = PanatermManager.Instance.GetWaveGraphItemDB(ProductNo, Childs[0].LinearAmpType);
                if (itemList == null)
                {
                    continue;
                }

                ushort wave = parameter.MeasurementParameter.Channels[cnt2];
                // Channels set to 0xFF get no entry in DataList.
                if (wave == 0xFF)
                {
                    continue;
                }
                //出力系モニタの場合は22.25する意味ないのでは→意味ない
                //簡易的にGetScaleValueを呼出で対応
                data.DataList.Add(wave, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());

                double scaling;
                // Wave id 60 uses a scale of 1 without an item lookup; for other ids the entry is
                // added before the lookup, so an id missing from the item list leaves an empty
                // series.
                if (wave == 60)
                {
                    scaling = 1;
                }
                else
                {
                    var item = itemList.Where(x => x.Id == wave).FirstOrDefault();
                    if (item == null)
                    {
                        continue;
                    }
                    scaling = item.Scaling;
                }

                // SamplingCycle is divided by one million; for example 250 gives a step of 0.00025
                // between samples.
                var samplingCycle = parameter.BootParameter.SamplingCycle / 1000.0 / 1000;
                var time = 0.0;

                // 16 blocks of 64 cover the 1024 samples in order through index i*64+j; for
                // example raw 200 with scaling 0.5 becomes 100, with time rising from 0 by one
                // step per sample.
                for (int i = 0; i < 16; i++)
                {
                    for (int j = 0; j < 64; j++)
                    {
                        var walveData = new WaveGraphicMeasurementGraphItem.MeasurementData() { Time = time, Value = ch[cnt2, i * 64 + j] * scaling };
                        data.DataList[wave].Add(walveData);
                        time += samplingCycle;
                    }
                }
            }
            // ここで生成されたモータタイプ情報はFFT特性の再現に使用する必要があるため、再取得する
            // ReadCurrentMeasurementDataを通常のFFTで呼び出さないようにした方が良いのだが、影響がわからいため、一旦再取得で対応
            parameter.MotorType = Childs[0].LinearAmpType;
            // The motor type is reread from the first motor before the parameter set is attached,
            // so the stored data carries that type.
            data.WaveGraphicParameter = parameter;

            // Walks from the newest entry back, raising each Index while it is below a counter of
            // 1, 2, 3 and stopping at the first that already reaches it; for example indexes 3,1,0
            // (oldest to newest) become 3,2,1.
            int index = 1;
            foreach (var d in WaveGraphicDataList.Reverse<WaveGraphicData>())
            {
                if (d.Index >= index++)
                {
                    break;
                }

                d.Index++;
            }

            // The new capture is appended after the renumbering.
            WaveGraphicDataList.Add(data);

            return true;
        }

        /// <summary>
        /// アンプのモータタイプの取得
        /// FFT用
        /// </summary>
        /// <returns></returns>
        public virtual long GetAmpMotorType()
        {
            // The base version always returns 0.
            long motorType = 0;
            return motorType;
        }
        /// <summary>
        /// Fails when Comm is null or the send fails; a sent command with a nonzero ErrorResultCode
        /// also fails, and CopyToRomUserParam runs only after a clean result.
        /// </summary>
        public bool WriteParameterUserToROMAll()
        {
            ComWriteUserParameterToEeprom command = new ComWriteUserParameterToEeprom();
            bool sendResult = Comm != null && Comm.SendCommand(command);
            if (sendResult)
            {
                if (command.ErrorResultCode != 0)
                {
                    return false;
                }
                CopyToRomUserParam();
            }
            return sendResult;
        }

        /// <summary>
        /// Same rules as the user area: a null Comm, a failed send or a nonzero ErrorResultCode
        /// fails, and CopyToRomSystemParam runs only on a clean result.
        /// </summary>
        public bool WriteParameterSystemToROMAll()
        {
            ComWriteSystemParameterToEeprom command = new ComWriteSystemParameterToEeprom();
            bool sendResult = Comm != null && Comm.SendCommand(command);
            if (sendResult)
            {
                if (command.ErrorResultCode != 0)
                {
                    return false;
                }
                CopyToRomSystemParam();
            }
            return sendResult;
        }

        #region WaveGraphic

        #region 波形グラフ再現
        /// <summary>
        /// 波形グラフ再現におけるエンコーダ分解能分の比を計算する処理
        /// </summary>
        /// <param name="getFactoryValue">true:工場出荷値で計算 / false:設定値で計算</param>
        /// <returns></returns>
        public double GetElectronicGearRatioValue(bool getFactoryValue)
        {
            // Starts at 1; any NaN or infinite result from a zero divisor is turned back into 1 at
            // the end.
            double number = 1;
            // EtherCAT amps use (34:55 / 34:56) × (34:61 / 34:62) / (34:64 / 34:65); for example
            // 1048576/10000 with all other pairs 1/1 gives 104.8576.
            if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(ProductNo))
            {
                if (getFactoryValue)
                {
                    double molecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 55)
                        .FirstOrDefault().FactoryDefaultValue;
                    // Only the factory path swaps a zero 34:55 for the encoder resolution and a
                    // zero 34:56 for 1; the setting-value path uses the values as they are.
                    if (molecule == 0)
                    {
                        molecule = EncoderInfo.ResolutionNum;
                    }
                    double denominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 56)
                        .FirstOrDefault().FactoryDefaultValue;
                    if (denominator == 0)
                    {
                        denominator = 1;
                    }
                    double encTotalMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 61)
                        .FirstOrDefault().FactoryDefaultValue;
                    double encTotalDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 62)
                        .FirstOrDefault().FactoryDefaultValue;
                    double extScaleMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 64)
                        .FirstOrDefault().FactoryDefaultValue;
                    double extScaleDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 65)
                        .FirstOrDefault().FactoryDefaultValue;

                    number = (molecule / denominator) * (encTotalMolecule / encTotalDenominator) / (extScaleMolecule / extScaleDenominator);
                }
                else
                {
                    double molecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 55)
                        .FirstOrDefault().Value;
                    double denominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 56)
                        .FirstOrDefault().Value;
                    double encTotalMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 61)
                        .FirstOrDefault().Value;
                    double encTotalDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 62)
                        .FirstOrDefault().Value;
                    double extScaleMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 64)
                        .FirstOrDefault().Value;
                    double extScaleDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 34 && p.No == 65)
                        .FirstOrDefault().Value;
                    number = (molecule / denominator) * (encTotalMolecule / encTotalDenominator) / (extScaleMolecule / extScaleDenominator);
                }
            }
            //SERVOPACK,LINEARAMPならば
            else if (Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 1)
                .FirstOrDefault().Value == 0x06 || SeriesInfo.Instance.IsLinearAmp(ProductNo))
            {
                // Taken when 0:01 equals 0x06 or the amp is linear; the ratio is 0:09 / 0:0A, and
                // a zero 0:09 gives 1.
                long sampleMolecule;
                long sampleDenominator;
                if (getFactoryValue)
                {
                    sampleMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 9)
                        .FirstOrDefault().FactoryDefaultValue;
                    sampleDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 10)
                        .FirstOrDefault().FactoryDefaultValue;
                }
                else
                {
                    sampleMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 9)
                        .FirstOrDefault().Value;
                    sampleDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 10)
                        .FirstOrDefault().Value;

                }
                //分子が0
                if (sampleMolecule == 0)
                {
                    number = 1;
                }
                else
                {
                    number = (double)sampleMolecule / (double)sampleDenominator;
                }
            }
            else
            {
                // 0:08 is always read from the setting value, even when getFactoryValue is true.
                long unitPerRev = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 8)
                    .FirstOrDefault().Value;
                // (0:08 = 0)のとき、値は1とする
                if (unitPerRev == 0)
                {
                    long molecule;
                    long denominator;
                    if (getFactoryValue)
                    {
                        molecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 9)
                        .FirstOrDefault().FactoryDefaultValue;
                        denominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 10)
                        .FirstOrDefault().FactoryDefaultValue;
                    }
                    else
                    {
                        molecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 9)
                        .FirstOrDefault().Value;
                        denominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 10)
                        .FirstOrDefault().Value;
                    }

                    //(0:09 = 0)のとき、値はエンコーダ分解能から求めた値(2^bit)とする
                    //(エンコーダ分解能):(0:0A)
                    if (molecule == 0)
                    {
                        // A zero 0:09 is replaced by the encoder resolution; for example
                        // resolution 1048576 with 0:0A = 10000 gives 104.8576.
                        number = (double)EncoderInfo.ResolutionNum / (double)denominator;
                    }
                    //(0:09):(0:0A)
                    else
                    {
                        number = (double)molecule / (double)denominator;
                    }
                }
                //(エンコーダ分解能):(0:08)
                else
                {
                    // A nonzero 0:08 divides the encoder resolution; for example 1048576 / 10000
                    // gives 104.8576.
                    number = (double)EncoderInfo.ResolutionNum / (double)unitPerRev;
                }
            }

            // A zero divisor yields NaN or infinity in any branch, and that is reported as a ratio
            // of 1.
            if (double.IsNaN(number) || double.IsInfinity(number))
            {
                number = 1;
            }
            return number;
        }
        #endregion
        #endregion
        #endregion

        #endregion
    }
}

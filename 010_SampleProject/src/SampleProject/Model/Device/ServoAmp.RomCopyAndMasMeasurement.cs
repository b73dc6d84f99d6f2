/*
 * Adds servo amplifier operations to the partial ServoAmp class. They compute a move's operation
 * time from a pulse count, copy setting values into the ROM parameter list by category, and check
 * edited settings against displayed values. They also exchange command objects with the amplifier
 * through Comm for FFT, waveform, auto-setup and motor/encoder queries. Nearly every method reads
 * or writes the first child motor, Childs[0], and its parameter lists. The device methods return
 * false on a failed exchange and report status through NowStatus and ErrorCode on the FFTParameter
 * or WaveGraphics object passed in, so callers can poll block by block.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.ViewModel;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Managers;
using SampleProject.Drivers;
using CyleVik.Models;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.WaveGraphic;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.DeviceInformation;
using SampleProject.Types.Enums;
using Newtonsoft.Json.Linq;
using Microsoft.Win32;
using MotorAutoSetup.Model;
using static MotorAutoSetup.Model.FFTParameter;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// サーボアンプ
    /// </summary>
    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        /// <summary>
        /// サーボゲイン画面の動作時間算出ロジック
        /// </summary>
        /// <param name="movement_pulse">移動量（パルス）</param>
        /// <param name="maxSpeed">最大速度（[r/min]）</param>
        /// <param name="accelerationAndDecelerationTime">加減速度時間（ms）</param>
        /// <param name="operationTime">動作時間[s]</param>
        /// <param name="isTriangularWave">三角波判定　true;三角波</param>
        /// <returns>動作時間算出成功判定</returns>
        public bool CalculateOperationTime(int movement_pulse, short maxSpeed, short accelerationAndDecelerationTime, out double operationTime, 
            out bool isTriangularWave, out double tempMaxSpeed_rpm)
        {
            // Every step sits inside this try, so a missing parameter ends in the catch with the
            // same defaults as the zero-input case. FirstOrDefault() yields null there and .Value
            // then throws.
            try
            {
                // Exactly one of the four branches below sets this value. It is in the same unit
                // as maxSpeed_rm times seconds, so dividing it by speed later gives seconds.
                double movementDistance;
                // 最大速度（単位変換）
                double maxSpeed_rm = Convert.ToDouble(maxSpeed) / 60;
                // 加減速度時間（単位変換）
                double accelerationAndDecelerationTime_s = Convert.ToDouble(accelerationAndDecelerationTime) / 1000;

                // The zero check runs before any parameter lookup. Zero speed would otherwise
                // become a divisor in the constant-speed time, and zero time a divisor in
                // returnTime.
                if (maxSpeed == 0 || accelerationAndDecelerationTime == 0)
                {
                    // 運転を行わない場合
                    operationTime = 0;
                    isTriangularWave = false;
                    // The catch block sets the same 50 as this fallback, so a caller gets
                    // identical outputs from both failure paths.
                    tempMaxSpeed_rpm = 50;
                    // Returning false here does not mean an error occurred; it also covers the
                    // case where no move is run.
                    return false;
                }

                // 移動量（パルスから移動量[mm]へ換算）
                if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(ProductNo))
                {
                    // This branch is for EtherCAT-type amplifiers. It reads six class 0x22
                    // parameters (numbers 0x37, 0x38, 0x3D, 0x3E, 0x40, 0x41) from the first
                    // motor.
                    double scaleNumerator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x22 && p.No == 0x37)
                                                      .FirstOrDefault().Value;
                    double scaleDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x22 && p.No == 0x38)
                                                      .FirstOrDefault().Value;
                    double electroGearMolecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x22 && p.No == 0x3D)
                                                      .FirstOrDefault().Value;
                    double electroGearDenominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x22 && p.No == 0x3E)
                                                      .FirstOrDefault().Value;
                    double PowerOfTen = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x22 && p.No == 0x40)
                                                      .FirstOrDefault().Value;
                    double PowerOfTenExp = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x22 && p.No == 0x41)
                                                      .FirstOrDefault().Value;
                    // The ratio is (0x37/0x38) × (0x3D/0x3E) ÷ (0x40/0x41), all in double. A zero
                    // divisor therefore yields Infinity or NaN rather than an exception. With
                    // every value equal to 1, the ratio is 1.
                    var movementRatio = scaleNumerator / scaleDenominator * (electroGearMolecule / electroGearDenominator) / (PowerOfTen / PowerOfTenExp);
                    // The distance is pulses × ratio ÷ encoder resolution. For example, 1,048,576
                    // pulses with ratio 1 and ResolutionNum 1,048,576 gives 1.0.
                    movementDistance = movement_pulse * (movementRatio / EncoderInfo.ResolutionNum);
                }
                else if (Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 1).FirstOrDefault().Value == 6)
                {
                    // 制御モードが6の場合
                    // 移動量（パルスから移動量[mm]へ換算）
                    long denominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 0x09).FirstOrDefault().Value;
                    // Class 0 numbers 9 and 10 are used as the divisor pair in this branch and in
                    // the next one. They keep the variable names denominator and molecule as
                    // stated.
                    long molecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 0x0A).FirstOrDefault().Value;
                    // The ratio is 1 when number 9 is 0; otherwise it is number 9 ÷ number 10. For
                    // example, 10000 ÷ 5000 gives 2.
                    double movementRatio;
                    if (denominator == 0)
                    {
                        // 負荷側1回転位置情報[pulse]が0の場合回転数比=1
                        movementRatio = 1;
                    }
                    else
                    {
                        // 回転比率　移動量[pulse] ÷ 負荷側1回転位置情報[pulse]
                        movementRatio = Convert.ToDouble(denominator) / Convert.ToDouble(molecule);
                    }
                    // This is the same pulse-to-distance formula as the EtherCAT branch, but with
                    // the class 0 ratio.
                    movementDistance = movement_pulse * (movementRatio / EncoderInfo.ResolutionNum);
                }
                else if (Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 8).FirstOrDefault().Value == 0)
                {
                    // 1回転あたりのパルス数が0の場合は電子ギアで求めます。
                    long denominator = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 0x09).FirstOrDefault().Value;
                    // This branch is reached only when class 0 number 8 is 0 and the control mode
                    // is not 6.
                    long molecule = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 0x0A).FirstOrDefault().Value;
                    // When number 9 is 0, encoder resolution is skipped. For example, 5000 pulses
                    // ÷ number 10 = 2500 gives 2.
                    if (denominator == 0)
                    {
                        // 負荷側1回転位置情報[pulse]が0の場合
                        movementDistance = Convert.ToDouble(movement_pulse) / Convert.ToDouble(molecule);
                    }
                    else
                    {
                        // 回転比率　移動量[pulse] ÷ 負荷側1回転位置情報[pulse]
                        double movementRatio = Convert.ToDouble(denominator) / Convert.ToDouble(molecule);
                        // With number 9 nonzero, the result matches the control-mode-6
                        // computation.
                        movementDistance = movement_pulse * (movementRatio / EncoderInfo.ResolutionNum);
                    }
                }
                else
                {
                    // パルス数÷1回転あたりのパルス数で求めます。
                    long pulsePerRevolution = Childs[0].SettingParameters.Where(p => p.Assrotment == 0x00 && p.No == 8).FirstOrDefault().Value;
                    // Number 8 is nonzero here, so 20000 pulses ÷ 10000 gives 2.
                    movementDistance = Convert.ToDouble(movement_pulse) / Convert.ToDouble(pulsePerRevolution);
                }

                // 折り返し時間[秒]
                double returnTime = maxSpeed_rm / accelerationAndDecelerationTime_s;

                // 折り返し移動量から最大速度を算出
                double a = Math.Sqrt(movementDistance / returnTime) * returnTime;
                // 最大速度[r/min]
                tempMaxSpeed_rpm = a * 60;
                // returnTime is speed ÷ ramp time, so a = √(D × returnTime), the peak speed a
                // triangular profile would reach. Take 3000 r/min (50 r/s) and 100 ms (0.1 s),
                // giving returnTime = 500. For D = 10, a = 70.7, which exceeds 50, so the profile
                // is a trapezoid and tempMaxSpeed_rpm = 4243.
                if (a > maxSpeed_rm)
                {
                    // 等速比率
                    isTriangularWave = false;
                    // 等速時間[秒]
                    double d = (movementDistance - maxSpeed_rm * accelerationAndDecelerationTime_s) / maxSpeed_rm;
                    // The two ramps together cover speed × ramp time. That gives d = (10 − 50 ×
                    // 0.1) ÷ 50 = 0.1 s and operationTime = (0.2 + 0.1) × 1000 = 300.
                    operationTime = (2 * accelerationAndDecelerationTime_s + d) * 1000;
                }
                else
                {
                    // 三角波
                    isTriangularWave = true;
                    // For D = 2, a = 31.6, which stays under 50. The result is then always 2 × 0.1
                    // × 1000 = 200, whatever the distance.
                    operationTime = 2 * accelerationAndDecelerationTime_s * 1000;
                }

                // True is reached only after one branch has set all three out values.
                return true;
            }
            catch
            {
                // Outputs here match the zero-input path: 0 time, not triangular, 50.
                operationTime = 0;
                isTriangularWave = false;
                tempMaxSpeed_rpm = 50;
                return false;
            }

        }

        /// <summary>
        /// RAM→ROM 対象のカテゴリの値を複写します。
        /// </summary>
        /// <param name="type">複写対象カテゴリ</param>
        public void CopyToRomParam(ParameterType type)
        {
            // This stays null for any ParameterType other than the five handled cases, and the
            // method then returns without copying.
            List<Parameter> sendParams = null;

            switch (type)
            {
                case ParameterType.USER:
                    // Every category filters on FromBit == −1, so entries with any other FromBit
                    // are never copied.
                    sendParams = Childs[0].SettingParameters.Where(x => x.FromBit == -1 &&
                                                       x.ParameterType == ParameterType.USER).ToList();
                    break;

                case ParameterType.SYSTEM:
                    sendParams = Childs[0].SettingParameters.Where(x => x.FromBit == -1 &&
                                                       x.ParameterType == ParameterType.SYSTEM).ToList();
                    break;

                case ParameterType.OBJECT:
                    sendParams = Childs[0].SettingParameters.Where(x => x.FromBit == -1 &&
                                                       x.ParameterType == ParameterType.OBJECT).ToList();
                    break;

                case ParameterType.GENERIC:
                    sendParams = Childs[0].SettingParameters.Where(x => x.FromBit == -1 &&
                                                       x.ParameterType == ParameterType.GENERIC).ToList();
                    break;

                case ParameterType.ALL:
                    // ALL copies every FromBit −1 entry regardless of its ParameterType.
                    sendParams = Childs[0].SettingParameters.Where(x => x.FromBit == -1).ToList();
                    break;
            }

            if (sendParams == null)
            {
                return;
            }

            foreach (var param in sendParams)
            {
                // The ROM entry is matched by Id, taking the first match. A setting with no ROM
                // counterpart is skipped without error.
                var destParam = Childs[0].ROMParameters.Where(x => x.Id == param.Id).FirstOrDefault();
                if (destParam != null)
                {
                    // Only Value is assigned, in memory. Nothing is sent through Comm by this
                    // method.
                    destParam.Value = param.Value;
                }
            }
        }

        /// <summary>
        /// RAM→ROM 対象のカテゴリの値を複写します。
        /// </summary>
        public void CopyToRomUserParam()
        {
            CopyToRomParam(ParameterType.USER);
        }

        /// <summary>
        /// RAM→ROM 対象のカテゴリの値を複写します。
        /// </summary>
        public void CopyToRomSystemParam()
        {
            CopyToRomParam(ParameterType.SYSTEM);

            // A SYSTEM copy also copies the GENERIC category. Calling CopyToRomGenericParam
            // separately afterwards just repeats that copy.
            CopyToRomGenericParam();
        }

        /// <summary>
        /// RAM→ROM 対象のカテゴリの値を複写します。
        /// </summary>
        public void CopyToRomObjectParam()
        {
            CopyToRomParam(ParameterType.OBJECT);
        }

        /// <summary>
        /// RAM→ROM 対象のカテゴリの値を複写します。
        /// </summary>
        public void CopyToRomGenericParam()
        {
            CopyToRomParam(ParameterType.GENERIC);
        }

        /// <summary>
        /// 推奨値と異なる箇所があるかを判定します。
        /// </summary>
        /// <returns>推奨値と異なる箇所の有無</returns>
        public bool ExistDiffParameter()
        {
            // Only enabled, editable settings are compared. ToList takes a snapshot before the
            // loop.
            foreach (var param in Childs[0].SettingParameters.Where(p => p.IsEnable && p.CanEdit).ToList())
            {
                // SYSTEM-type parameters count only in maker mode; other types always count.
                if (WelvarexManager.Instance.IsMakerMode || param.ParameterType != ParameterType.SYSTEM)
                {
                    // Only entries whose ParentId is 0 or less are compared.
                    if (param.ParentId <= 0)
                    {

                        // This assumes each compared setting has a DisplayParameters entry with
                        // the same Id, since .Value is read on the FirstOrDefault result.
                        var displayParam = Childs[0].DisplayParameters.Where(x => x.Id == param.Id).FirstOrDefault();
                        if (displayParam.Value != param.Value)
                        {
                            // The method stops at the first differing value; it returns false only
                            // after all are equal.
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 多軸か判定
        /// </summary>
        /// <param name="productNo">製品型番</param>
        /// <returns>対応する場合true、未対応はfalse</returns>
        public bool IsMultiAxis(string productNo)
        {
            // Substring on a null or shorter-than-4 product number throws. The catch turns that
            // into false.
            try
            {
                // The method continues only if character 3 is "M" or character 1 is "P" or "Q".
                if (productNo.Substring(3, 1) != "M" && productNo.Substring(1, 1) != "P" && productNo.Substring(1, 1) != "Q")
                {
                    return false;
                }

                // Function 6 is sent only to check the exchange and its error code; its result
                // value is not read.
                var data = new ComGeneralPurpose(Expansion1Classification.LOAD_DATA);
                data.FuncNo = 6;

                if (Comm == null || Comm.SendCommand(data) == false)
                {
                    return false;
                }
                else if (data.ErrorResultCode != 0)
                {
                    return false;
                }
                else
                {
                    // After a successful exchange, the result still depends on character 3 alone.
                    // A number that passed only through "P" or "Q" returns false here.
                    return productNo.Substring(3, 1) == "M";
                }
            }
            catch
            {
                return false;
            }
        }


        /// <summary>
        /// FrmServoGainAdjustで使う、機能入力実施ボタン使用可否確認処理
        /// </summary>
        /// <returns></returns>
        public bool IsUsingGetExecutionRight()
        {
            
            // Any answer other than true from the query makes the button usable (true). Only a
            // successful query returns the reported flag.
            if (CanGetExecutionRight.IsEnableGetExecutionRight(out var enable) != true)
                return true;

            return enable;
        }

        /// <summary>
        /// CMDE1～4機能入力実施欄の使用許可フラグを設定する
        /// </summary>
        /// <param name="flg">機能入力実施欄を使用状態(true)</param>
        public bool SetFuncEnable(bool flg, out byte errcode)
        {
            // errcode stays 0 on success and is set from whichever command failed.
            errcode = 0;
            long value;
            // This is a read-modify-write of system parameter class 0x12, number 0x2C, so that
            // only bit 0x40 changes.
            var readCommand = new ComSystemParameterReadSingle(0x12, 0x2C, true);
            if (Comm != null && Comm.SendCommand(readCommand))
            {
                value = readCommand.Value;
            }
            else
            {
                errcode = readCommand.ErrorResultCode;
                return false;
            }

            // Setting the bit turns 0x0085 into 0x00C5; clearing it turns 0x00C5 back into 0x0085.
            // All other bits are kept.
            if (flg)
            {
                // 機能入力実施欄は使用状態
                value |= 0x0040;
            }
            else
            {
                value &= ~0x0040L;
            }

            // The write goes to the same class and number as the read. Comm is checked again
            // because it is read anew.
            var writeCommand = new ComSystemParameterWriteSingle(0x12, 0x2C);
            writeCommand.WriteValue = value;
            if (Comm != null && Comm.SendCommand(writeCommand))
            {
                return true;
            }
            else
            {
                errcode = writeCommand.ErrorResultCode;
                return false;
            }
        }

        /// <summary>
        /// BLOCK運転のパラメタ正常判定するビット位置取得_OPE-FUNCT5_FunctionNo1
        /// </summary>
        /// <returns></returns>
        public bool IsValidBlockOpeFunc(out bool dataError, out long value)
        {
            value = 0;
            dataError = false;

            //機能実施番号を送信して、"BLOCK運転のパラメタ正常判定するビット位置取得"の機能の値取得
            var data = new ComGeneralPurpose(Expansion1Classification.LOAD_DATA);
            // Function 2 is requested with Expansion1 = 1 and the other expansion fields cleared.
            data.FuncNo = 2;
            data.Expansion1 = 1;
            data.Expansion2 = 0;
            data.Expansion3 = 0;
            data.Expansion4 = 0;

            if (Comm != null && Comm.SendCommand(data))
            {
                // パラメタ情報取得成功
                value = data.ResultValue;
                // The device error code is kept only to derive dataError.
                long errcode = data.ErrorResultCode;
                //エラー情報取得　bit7
                dataError = Convert.ToBoolean(errcode & 0x40);
            }
            else
            {
                // False means only that the exchange failed; value and dataError then stay at
                // their cleared defaults.
                return false;
            }
            return true;
        }

        /// <summary>
        /// [AMP情報構築]アンプ情報取得(23xxh) [AMP-INFORM_Get]　の取得
        /// モータパラメータ確認(FftMeasurement)で使用
        /// </summary>
        /// <returns></returns>
        public bool GetPNVoltage(FFTParameter fftParameter)
        {
            // A null target returns false before any command is built.
            if (fftParameter is null)
            {
                return false;
            }

            // The bulk read addresses the first motor's axis number.
            var data = new ComBulkReadArray(Childs[0].AxisNo);

            if (Comm != null && Comm.SendCommand(data))
            {
                fftParameter.PNvoltage = data.State.PowerSupplyVoltage;
                // ErrorCode is stored even on success, so a caller can still inspect the device
                // code.
                fftParameter.ErrorCode = data.ErrorResultCode;
                return true;
            }
            else
            {
                // 0xFF marks a failed exchange where no device code is kept. Several methods in
                // this class use it the same way.
                fftParameter.ErrorCode = 0xFF;
                return false;
            }
        }

        /// <summary>
        /// Reads one frequency-response block per call. The caller supplies the block number and
        /// repeats until the status shows DataGet or Error.
        /// </summary>
        public bool ReadFFTData(FFTParameter fftParameter, ref byte blockNum)
        {
            //FFT測定制御ブロック単位送信(23C0h) [FFT-WAVE_NumberData]
            //周波数特性データ読出し
            //モータパラメータ確認(FftMeasurement)で使用
            var data = new ComReadFFTData(blockNum);
            if (Comm != null && Comm.SendCommand(data))
            {
                //バンド数データ書き込み成功
                fftParameter.NowStatus = Status.DataGet;

                short fft = 0;
                // Each value becomes an FFTData numbered i + 1 + 64 × blockNum. For block 2, index
                // 0 becomes point 129.
                for (int i = 0; i < data.ResultData.Length; i++)
                {
                    fft = data.ResultData[i];
                    fftParameter.FFTdatas.Add(new FFTData(i + 1 + (64 * blockNum), fft));
                }
                return true;
            }
            else
            {
                // 実行許可状態チェック　処理中
                if ((data.ErrorResultCode & 0x01) != 0)
                {
                    fftParameter.NowStatus = Status.Sampling;
                }
                // モータに関するエラー
                else if ((data.ErrorResultCode & 0x80) != 0)
                {
                    fftParameter.NowStatus = Status.Error;
                    //エラーコード
                    fftParameter.ErrorCode = data.ErrorResultCode;
                }
                else
                {
                    // A failure with neither bit set is reported as Error with 0xFF.
                    fftParameter.NowStatus = Status.Error;
                    fftParameter.ErrorCode = 0xFF;
                }
                return false;
            }
        }

        /// <summary>
        /// Comm is used here without a null check, unlike the other senders.
        /// </summary>
        public bool ApplyingWhiteNoise(FFTParameter fftParameter)
        {
            //モータ試運転機能(29エリア)FFT測定用ﾎﾜｲﾄﾉｲｽﾞ適用(28C0h) [FFT-WHITENOIS-Apply]
            var data = new ComApplyWhiteNoise((Types.Enums.FftMeasureMode)(byte)fftParameter.MeasurementModes);
            // Fields narrow by cast: the sampling rate to byte, amplitude and offset to short, and
            // the measurement mode through byte to FftMeasureMode.
            data.SamplingRate = (byte)fftParameter.SamplingRate;
            data.OnesidedAmplitude = (short)fftParameter.Amplitude;
            data.Offset = (short)fftParameter.Offset;

            // Even a successful send is rejected when the reply has bit 0x80 set.
            if (Comm.SendCommandForGetMotorError(data))
            {
                //バンド数データ書き込み成功
                if ((data.ErrorResultCode & 0x80) == 0x80)
                {
                    //サーボオブジェクト　モータエラー
                    fftParameter.NowStatus = Status.Error;
                    fftParameter.ErrorCode = data.ErrorResultCode;
                    return false;
                }
                // Sampling is the same state ReadFFTData reports while the device shows bit 0x01.
                fftParameter.NowStatus = Status.Sampling;
                return true;
            }
            else
            {
                // On a failed send, only ErrorCode changes; NowStatus is left as it was.
                fftParameter.ErrorCode = 0xFF;
                return false;
            }
        }

        public bool SetMASWaveData(WaveGraphics wg)
        {

            //波形グラフィック 測定条件設定(2350h) [WAV-MEAS_Set]
            var para = new WaveGraphicMeasurementParameter(4);
            para.Channels[0] = wg.Ch0;
            para.Channels[1] = wg.Ch1;

            var data = new ComWaveGraphicMeasurement() { SendParameter = para };
            // SendParameter is the same object as para, so setting Mode here updates what is sent.
            data.SendParameter.Mode = WaveGraphicMode.Write;


            if (Comm != null && Comm.SendCommand(data))
            {
                return true;
            }
            else
            {
                // Device codes with bit 0x80 are kept; any other failure stores 0xFF.
                if ((data.ErrorResultCode & 0x80) != 0)
                {
                    wg.ErrorCode = data.ErrorResultCode;
                }
                else
                {
                    wg.ErrorCode = 0xFF;
                }
                return false;
            }

        }

        public bool StartMASWaveGraphic(WaveGraphics wg)
        {
            // Triggers combine as A OR B, and the trigger position is one eighth.
            var parameter = new WaveGraphicBootParameter()
            {
                SamplingCycle = (long)wg.SamplingCycle,
                Mode = WaveGraphicMode.Write,
                TrgCombination = TriggerCombination.A_TRIGGER_OR_B_TRIGGER,
                TrgPosition = TriggerPosition.ONE_EIGHTH

            };
            parameter.TriggerParameters[0].TrgTarget = wg.TriggerA.Target;
            parameter.TriggerParameters[0].Filter = wg.TriggerA.Filter;
            parameter.TriggerParameters[0].TrgLevels = wg.TriggerA.Level;
            // Trigger A always fires on MORE_THAN and trigger B on LESS_THAN. Target, filter,
            // level and delay come from wg.
            parameter.TriggerParameters[0].TrgSlope = TriggerSlope.MORE_THAN;
            parameter.TriggerParameters[0].Delay = wg.TriggerA.Delay;

            parameter.TriggerParameters[1].TrgTarget = wg.TriggerB.Target;
            parameter.TriggerParameters[1].Filter = wg.TriggerB.Filter;
            parameter.TriggerParameters[1].TrgLevels = wg.TriggerB.Level;
            parameter.TriggerParameters[1].TrgSlope = TriggerSlope.LESS_THAN;
            parameter.TriggerParameters[1].Delay = wg.TriggerB.Delay;

            // The command also receives the minimum sampling cycle, cast to int, and a true flag.
            var data = new ComWaveGraphicBoot((int)this.GetSamplingCycleMin(), true) { SendParameter = parameter };

            if (Comm != null && Comm.SendCommand(data))
            {
                return true;
            }
            else
            {
                if ((data.ErrorResultCode & 0x80) != 0)
                {
                    wg.ErrorCode = data.ErrorResultCode;
                }
                else
                {
                    wg.ErrorCode = 0xFF;
                }
                return false;
            }
        }

        public bool GetWaveGraphic(WaveGraphics wg, byte blockNum)
        {
            ComWaveGraphicSplitReading data;
            // The second argument is 1 while Requesting and 0 otherwise.
            if (wg.NowStatus == WaveGraphics.Status.Requesting)
            {
                data = new ComWaveGraphicSplitReading(blockNum, 1, false);
            }
            else
            {
                data = new ComWaveGraphicSplitReading(blockNum, 0, false);
            }

            if (Comm != null && Comm.SendCommand(data))
            {                
                // A reply on channel 0 while the status is neither Waiting nor Requesting switches
                // to Waiting. That lets the block below append its points.
                if (data.Channel == 0
                    && wg.NowStatus != WaveGraphics.Status.Waiting
                    && wg.NowStatus != WaveGraphics.Status.Requesting)
                {
                    wg.NowStatus = WaveGraphics.Status.Waiting;
                }

                int no = 0;
                if (wg.NowStatus == WaveGraphics.Status.Waiting)
                {
                    // Each block holds 32 points numbered blockNum × 32 + i + 1, so block 3 gives
                    // points 97 to 128.
                    for (int i = 0; i < 32; i++)
                    {
                        no = blockNum * 32 + i + 1;
                        wg.MeasurementDataList.Add(new MeasurementData(no, Convert.ToInt32(data.ResultData[i])));
                    }
                }
                else
                {
                    if (wg.NowStatus == WaveGraphics.Status.Requesting)
                    {
                        // While Requesting, existing points are updated through
                        // SetMeasurementValue with index 1 instead of being appended.
                        for (int i = 0; i < 32; i++)
                        {
                            no = blockNum * 32 + i + 1;
                            wg.SetMeasurementValue(no, 1, Convert.ToInt32(data.ResultData[i]));
                        }
                    }
                }


                // True is returned even when the status matched neither branch and the block was
                // dropped.
                return true;

            }
            else
            {
                // Bits 0x04 and 0x01 both mean the measurement is still running. They are tested
                // before 0x80, so the caller can retry.
                if ((data.ErrorResultCode & 0x04) != 0)
                {
                    wg.NowStatus = WaveGraphics.Status.Measuring;

                }
                else if ((data.ErrorResultCode & 0x01) != 0)
                {
                    wg.NowStatus = WaveGraphics.Status.Measuring;

                }
                else if ((data.ErrorResultCode & 0x80) != 0)
                {
                    // Errors go to Error_Invalid_parameter, keeping the device code only when bit
                    // 0x80 is set.
                    wg.NowStatus = WaveGraphics.Status.Error_Invalid_parameter;
                    wg.ErrorCode = data.ErrorResultCode;
                }
                else
                {
                    wg.NowStatus = WaveGraphics.Status.Error_Invalid_parameter;
                    wg.ErrorCode = 0xFF;

                }
                return false;
            }
        }

        public bool LinearAutoSetup(LinearAutoSetupData linearAutoSetup, out byte errcode)
        {
            errcode = 0;
            var data = new ComLinearAutoSetup();
            // The request is built from the setup object, and on success the reply is written back
            // into the same object.
            data.SendData = linearAutoSetup.GetSendData();
            if (Comm != null && Comm.SendCommandForGetMotorError(data))
            {
                linearAutoSetup.SetRecvData(data.RecvData);
            }
            else
            {
                // On failure, only errcode reports the problem; the setup object is left
                // unchanged.
                errcode = data.ErrorResultCode;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Refreshes the linear motor type only when offline; online calls do nothing.
        /// </summary>
        public void UpdateLinearAmpMotorTypeForOffline()
        {
            // オンラインの場合処理不要
            if (IsOnline)
            {
                return;
            }
            UpdateLinearAmpMotorType();
        }

        /// <summary>
        /// モータタイプとエンコーダ（絶対値/インクリメンタル）を更新する
        /// </summary>
        protected void UpdateEncoderStatus()
        {
            // モータ配下を取得してIDを保存
            Motor motor = Childs[0];

            // Linear amplifiers always get Linear and return before any communication.
            if (SeriesInfo.Instance.IsLinearAmp(ProductNo))
            {
                // 絶対値/インクリメンタルはエンコーダの項目が存在しないため、
                // リニアの場合はリニアと表示する
                motor.EncoderType = EncoderType.Linear;
                return;
            }

            if (IsOnline)  // オンライン状態
            {
                //エンコーダ情報取得
                GetEncoderInfo();
                // GetEncoderInfo refills EncoderInfo. Without data the type becomes Unknown and
                // the turn counts are not read.
                if (!EncoderInfo.IsHaveData)
                {
                    motor.EncoderType = EncoderType.Unknown;  // 「不明」状態
                    return;
                }

                motor.EncoderId = EncoderInfo.EncoderId;

                // The encoder code is looked up in the encoder database: Type 1 gives Absolute,
                // any other type gives Incremental. With no match, EncoderType keeps its previous
                // value.
                foreach (var e in WelvarexManager.Instance.GetEncoderDB())
                {
                    if (motor.EncoderId == e.Code)
                    {
                        motor.EncoderType = e.Type == 1 ? EncoderType.Absolute : EncoderType.Incremental;
                        break;
                    }
                }

                // An absolute encoder is overridden to Incremental when class 0 parameter
                // USERPARAMFINALNUMBER has value 1.
                if (motor.EncoderType == EncoderType.Absolute)
                {
                    //絶対値 → 分類0のパラメータ(絶対値/インクリメンタル設定)を確認する
                    Parameter param = motor.SettingParameters.Where(x => x.Assrotment == 0x00 && x.No == USERPARAMFINALNUMBER).FirstOrDefault();
                    if (param != null && param.Value == 1)
                    {
                        //絶対値 → インクリメンタルで上書き
                        motor.EncoderType = EncoderType.Incremental;
                    }
                }

                // Turn counts come from the read arrays for this axis.
                var data = GetReadArrays(motor.AxisNo, null);

                motor.SingleTurn = data.EncoderSingleTurn;
                motor.MultiTurn = data.EncoderMultiTurn;

                // In mock mode, EncoderInfo's values replace the ones just read.
                if (IsMock)
                {
                    motor.SingleTurn = EncoderInfo.SingleTurn;
                    motor.MultiTurn = EncoderInfo.MultiTurn;
                }
            }
            else // オフライン状態
            {
                motor.EncoderType = EncoderType.Unknown;  // 「不明」状態
            }
        }

        /// <summary>
        /// モータタイプを更新する
        /// </summary>
        protected void UpdateMotorType()
        {
            // Offline, the motor type is left unchanged.
            if (!IsOnline)
            {
                return;
            }

            // 純正モータかを取得
            var data = new ComGeneralPurpose(Expansion1Classification.LOAD_DATA);
            // Function 5 with Expansion1 = 1 queries the motor type directly.
            data.Expansion1 = 1;
            data.FuncNo = 5;
            Motor motor = Childs[0];

            if (Comm == null || Comm.SendCommand(data) == false)
            {
                // M-Ⅱでは取得できないので、Basicとする
                motor.Type = Motor.MotorType.Basic;
                return;
            }

            // Only the low byte of ResultValue is used as the type.
            Motor.MotorType tmpMotorTypeValue = (Motor.MotorType)(byte)data.ResultValue;

            // The queried type is used only when it is not Unknown and the error code is 0.
            // Otherwise the parameters below decide.
            if (tmpMotorTypeValue != Motor.MotorType.Unknown && data.ErrorResultCode == 0)
            {
                motor.Type = tmpMotorTypeValue;
                return;
            }

            // Bitを見て純正品であるか判定する
            var ope = motor.SettingParameters.Where(x => x.Assrotment == 0x09 && x.No == 0).FirstOrDefault();

            // If class 9 number 0 is missing or has bit 0x80 set, the type falls back to Basic.
            if (ope == null ||
               (ope.Value & 0x80) > 0)
            {
                // 不正モ－タ
                motor.Type = Motor.MotorType.Basic;
                return;
            }

            // For multi-axis, non-EtherCAT units, the low byte of class 9 number 0 is taken
            // directly. IsMultiAxis sends a further command here.
            if (IsMultiAxis(productNo) && !SeriesInfo.Instance.IsEtherCATTypeServoAmp(productNo))
            {
                // Basic_2軸用、上位5bitは、0データがあり。正常だと解釈
                motor.Type = (Motor.MotorType)(byte)ope.Value;
                return;
            }

            var pro = motor.SettingParameters.Where(x => x.Assrotment == 0x10 && x.No == 0).FirstOrDefault();

            // The class 0x10 number 0 entry must exist. A value of 7 selects the class 9 low byte;
            // any other value gives Basic.
            if (pro.Value == 7)
            {
                motor.Type = (Motor.MotorType)(byte)ope.Value;
                return;
            }

            // M-ⅡのBASIC
            motor.Type = Motor.MotorType.Basic;
        }

        /// <summary>
        /// 波形グラフ受信イベント発火
        /// </summary>
        protected void CallReceiveWaveGraphicEvent()
        {
            // With no subscribers nothing happens; otherwise handlers get this as sender and null
            // arguments.
            ReceiveWaveGraphicEventHander?.Invoke(this, null);
        }

        /// <summary>
        /// ドライブレコーダ受信イベント発火
        /// </summary>
        protected void CallReceiveDriveRecorderEvent()
        {
            // This raises the drive recorder event the same way, with this as sender and null
            // arguments.
            ReceiveDriveRecorderEventHander?.Invoke(this, null);
        }

    }
}//end namespace

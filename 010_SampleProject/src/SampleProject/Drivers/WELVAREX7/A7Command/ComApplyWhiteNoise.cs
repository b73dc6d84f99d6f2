/*
 * Drives the amplifier's FFT frequency-response measurement. It builds the request that starts or
 * stops applying a test signal, reads back the FFT state, and builds a fake reply for mock
 * devices. GetDataSection always writes the apply mode and the measurement mode. Only when a
 * measurement is actually executed does it add the signal selection, sampling time, amplitudes,
 * offsets, frequency range and motor travel range, all taken from the FrequencyParameter given to
 * the constructor. GetAmplitudeAndOffset uses two lookup tables to decide which amplitude and
 * offset values are sent and which are forced to zero, and DummyResponse calls it too, so the mock
 * echoes the same values. SetDataSection keeps the mode, status and progress from the reply.
 */
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;

namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// 指定した振幅、条件でトルク信号を与える
    /// </summary>
    public class ComApplyWhiteNoise : A7CommandBase
    {
        /// <summary>
        /// Set by the constructor and read on every later build. It must be non-null for
        /// DummyResponse and for any GetDataSection call that gets past NeedSetZeroData.
        /// </summary>
        private FrequencyParameter parameter = null;

        /// <summary>
        /// For each measurement mode, states whether amplitude 1, amplitude 2 and offset 1 are sent
        /// (Item1–Item3); offset 2 is always zero for these modes. Example: Speed maps to (false,
        /// true, false), so only amplitude 2 is sent.
        /// </summary>
        private readonly Dictionary<FftMeasureMode, Tuple<bool, bool, bool>> amplitudeAndOffsets = new Dictionary<FftMeasureMode, Tuple<bool, bool, bool>>()
        {
            { FftMeasureMode.Position,new Tuple<bool, bool,bool>(true,false,true) },
            { FftMeasureMode.Speed, new Tuple<bool, bool,bool>(false,true,false) },
            { FftMeasureMode.Torque,new Tuple<bool, bool,bool>(false,true,false) },
            { FftMeasureMode.ServoOn,new Tuple<bool, bool,bool>(false,true,false) },
            { FftMeasureMode.Open,new Tuple<bool, bool,bool>(true,true,true) }
        };

        /// <summary>
        /// 《マニュアル》時
        /// </summary>
        private readonly Dictionary<FftSelectTestSignals, Tuple<bool, bool, bool, bool>> manualAmplitudeAndOffsets = new Dictionary<FftSelectTestSignals, Tuple<bool, bool, bool, bool>>()
        {
            { FftSelectTestSignals.SinglePhaseWave,new Tuple<bool, bool,bool,bool>(true,false,true,false) },
            { FftSelectTestSignals.FullPhaseWave,new Tuple<bool, bool,bool,bool>(true,false,true,false) },
            { FftSelectTestSignals.Frame, new Tuple<bool, bool,bool,bool>(false,true,false,true) },
            { FftSelectTestSignals.Circle, new Tuple<bool, bool,bool,bool>(false,true,false,true) },
            { FftSelectTestSignals.TwoPhaseAlternately,new Tuple<bool, bool,bool,bool>(true,false,true,false) }
        };

        public ComApplyWhiteNoise(FftApplyMode fftApplyMode, FftMeasureMode fftMeasureMode, FrequencyParameter parameter) : base(0x0A, 0x04, 0x35, 0x00, 0x00)
        {
            FftMode = fftApplyMode;
            FftMeasureMode = fftMeasureMode;
            this.parameter = parameter;
        }

        /// <summary>
        /// FFT解析制御プロパティ
        /// </summary>
        public FftApplyMode FftMode { get; private set; } = FftApplyMode.FftStop;

        /// <summary>
        /// FFT解析状態プロパティ
        /// </summary>
        public FFTStatus Status { get; private set; } = FFTStatus.Stop;

        /// <summary>
        /// FFT測定モードプロパティ
        /// </summary>
        public FftMeasureMode FftMeasureMode { get; private set; } = FftMeasureMode.Position;

        /// <summary>
        /// 進捗率
        /// </summary>
        public byte ProgressRate { get; set; } = 0;

        /// <summary>
        /// 各軸運転不可の可否
        /// </summary>
        public bool ResultIsServoOffError
        {
            // True when bit 2 (mask 0x04) of ErrorResultCode is set. For example, a code of 0x06
            // gives true and a code of 0x03 gives false.
            get
            {
                //19ビット目が運転不可の各軸運転不可の可否
                return (ErrorResultCode & 0b00000100) > 0;
            }
        }


        /// <summary>
        /// トルク信号印可の送信データを取得する
        /// </summary>
        /// <returns>トルク信号印可の送信データ</returns>
        public override byte[] GetDataSection()
        {
            byte[] werkData;
            // SendDataSectionSize comes from the base class and must reach index 32, the last byte
            // written here.
            byte[] sendData = new byte[SendDataSectionSize];

            for (int i = 0; i < SendDataSectionSize; i++)
            {
                sendData[i] = 0x00;
            }

            sendData[0] = (byte)FftMode;
            sendData[4] = (byte)FftMeasureMode;

            // Any apply mode other than execute, and the ServoOn and ServoOff measurements, send
            // only bytes 0 and 4; every other byte is zero.
            if (NeedSetZeroData(FftMode, FftMeasureMode))
            {
                return sendData;
            }

            // In Manual mode, the manual control mode, the input and output signal numbers and the
            // test-signal selection are sent. In other modes only the control mode is sent, and
            // bytes 6–8 and 10 stay zero.
            bool isManual = (FftMeasureMode == FftMeasureMode.Manual);

            //マニュアルの場合
            sendData[5] = isManual ? (byte)parameter.ManualControlMode : (byte)parameter.ControlMode;

            if (isManual)
            {
                sendData[6] = (byte)parameter.ManualInputSignal;
                sendData[7] = (byte)parameter.ManualOutputSignal1;
                sendData[8] = (byte)parameter.ManualOutputSignal2;
            }

            sendData[9] = (byte)parameter.TestSinal;

            sendData[10] = isManual ? (byte)parameter.ManualSelectTestSignal : (byte)0;

            // Each 16-bit field takes the first two bytes of BitConverter's output, which are the
            // low bytes on a little-endian machine. The 32-bit motor range fields take four bytes.
            werkData = BitConverter.GetBytes(parameter.SamplingRate);
            sendData[11] = werkData[0];
            sendData[12] = werkData[1];

            // If a mode does not use a value, that value comes back as 0, so its slot below is
            // still written but holds zero.
            GetAmplitudeAndOffset(parameter, out ushort amplitude1, out ushort amplitude2, out ushort offset1, out ushort offset2);

            werkData = BitConverter.GetBytes(amplitude1);
            sendData[13] = werkData[0];
            sendData[14] = werkData[1];

            werkData = BitConverter.GetBytes(offset1);
            sendData[15] = werkData[0];
            sendData[16] = werkData[1];

            werkData = BitConverter.GetBytes(amplitude2);
            sendData[17] = werkData[0];
            sendData[18] = werkData[1];

            werkData = BitConverter.GetBytes(parameter.StartFrequency);
            sendData[19] = werkData[0];
            sendData[20] = werkData[1];

            werkData = BitConverter.GetBytes(parameter.EndFrequency);
            sendData[21] = werkData[0];
            sendData[22] = werkData[1];

            werkData = BitConverter.GetBytes(parameter.MotorMoveMin);
            sendData[23] = werkData[0];
            sendData[24] = werkData[1];
            sendData[25] = werkData[2];
            sendData[26] = werkData[3];

            werkData = BitConverter.GetBytes(parameter.MotorMoveMax);
            sendData[27] = werkData[0];
            sendData[28] = werkData[1];
            sendData[29] = werkData[2];
            sendData[30] = werkData[3];

            // Offset 2 is written last, after the motor range, and not next to amplitude 2.
            werkData = BitConverter.GetBytes(offset2);
            sendData[31] = werkData[0];
            sendData[32] = werkData[1];

            return sendData;
        }

        /// <summary>
        /// 応答データから、トルク信号印可の応答データをセットする
        /// </summary>
        /// <param name="data">トルク信号印可の応答データ</param>
        /// <returns>設定に成功したらTrue / 失敗したらFalse</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Reply bytes 0–2 hold the apply mode, the status and the progress rate. FftMode is
            // overwritten with the mode the amplifier reports.
            FftMode = (FftApplyMode)data[0];
            Status = (FFTStatus)data[1];
            ProgressRate = data[2];

            return true;
        }
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var mock = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (mock is null)
            {
                return null;
            }

            // Most parameter fields sit 9 bytes after their positions in the request: sampling
            // time moves from 11 to 20, amplitude 1 from 13 to 22 and offset 2 from 31 to 40.
            // Bytes 15–17 stay zero. Measurement mode and control mode come from the parameter
            // object, not from FftMeasureMode.
            byte[] resData = new byte[54];

            for (var i = 0; i < resData.Length; i++)
            {
                resData[i] = 0x00;
            }

            // Byte[00]     データサイズ
            resData[0] = 54;

            // Byte[01]     応答アンプ固有情報（ターゲット軸No)
            resData[1] = (byte)TargetMotorNo;

            // Byte[02~04]  応答アンプ固有情報(応答要求, シーケンス番号）
            resData[2] = 14;
            resData[3] = 0;
            resData[4] = 0;

            // Byte[05]　　コマンドモード ※コマンドモードはフレームヘッダの13番目を参照
            resData[5] = CommandMode;

            // Byte[06]　　コマンド種別　 ※コマンド種別はフレームヘッダの14番目を参照
            resData[6] = CommandKind;

            // Byte[07~08]データ情報
            resData[7] = 0xFF;
            resData[8] = 0xFF;

            // Byte[09]      FFT解析状態モニタ
            resData[9] = (byte)FftMode;

            // Byte[10]      FFT解析実行状態モニタ
            resData[10] = mock.A7FftStatus;

            // Byte[11]      進捗率モニタ
            resData[11] = mock.ProgressRate;

            // Byte[12]      (Reserved)
            resData[12] = 0;

            // Byte[13]      測定モード
            resData[13] = (byte)parameter.MeasurementMode;

            // Byte[14]      制御モード
            resData[14] = (byte)parameter.ControlMode;

            // Byte[15~17]     (Reserved)

            // Byte[18]      テスト信号
            resData[18] = (byte)parameter.TestSinal;

            // Byte[19]      (Reserved)
            resData[19] = 0;

            // Byte[20~21]   サンプリング時間[100ns]
            var werkData = BitConverter.GetBytes(parameter.SamplingRate);
            resData[20] = werkData[0];
            resData[21] = werkData[1];

            GetAmplitudeAndOffset(parameter, out ushort amplitude1, out ushort amplitude2, out ushort offset1, out ushort offset2);

            // Byte[22~23]   入力信号1の振幅
            werkData = BitConverter.GetBytes(amplitude1);
            resData[22] = werkData[0];
            resData[23] = werkData[1];

            // Byte[24~25]    入力信号1のオフセット
            werkData = BitConverter.GetBytes(offset1);
            resData[24] = werkData[0];
            resData[25] = werkData[1];

            // Byte[26~27]   入力信号2の振幅
            werkData = BitConverter.GetBytes(amplitude2);
            resData[26] = werkData[0];
            resData[27] = werkData[1];

            // Byte[28~29]   開始周波数
            werkData = BitConverter.GetBytes(parameter.StartFrequency);
            resData[28] = werkData[0];
            resData[29] = werkData[1];

            // Byte[30~31]  終了周波数
            werkData = BitConverter.GetBytes(parameter.EndFrequency);
            resData[30] = werkData[0];
            resData[31] = werkData[1];

            // Byte[32~35]  モータ可動範囲最小移動量
            werkData = BitConverter.GetBytes(parameter.MotorMoveMin);
            resData[32] = werkData[0];
            resData[33] = werkData[1];
            resData[34] = werkData[2];
            resData[35] = werkData[3];

            // Byte[36~39]   モータ可動範囲最大移動量
            werkData = BitConverter.GetBytes(parameter.MotorMoveMax);
            resData[36] = werkData[0];
            resData[37] = werkData[1];
            resData[38] = werkData[2];
            resData[39] = werkData[3];

            // Byte[40~41]  入力信号2のオフセット
            werkData = BitConverter.GetBytes(offset2);
            resData[40] = werkData[0];
            resData[41] = werkData[1];

            return resData;
        }

        /// <summary>
        /// 停止や導通で値をクリアする処理の有無
        /// </summary>
        /// <param name="fftApplyMode"></param>
        /// <param name="fftMeasureMode"></param>
        /// <returns></returns>
        private bool NeedSetZeroData(FftApplyMode fftApplyMode, FftMeasureMode fftMeasureMode)
        {
            // Example: FftExec with the Position measurement gives false, so the full parameter
            // block is sent. FftStop with any measurement gives true.
            return fftApplyMode != FftApplyMode.FftExec || fftMeasureMode == FftMeasureMode.ServoOn || fftMeasureMode == FftMeasureMode.ServoOff;
        }

       
        /// <summary>
        /// 振幅とオフセットを利用不利用で取得
        /// </summary>
        /// <param name="parameter"></param>
        /// <param name="amplitude1"></param>
        /// <param name="amplitude2"></param>
        /// <param name="offset1"></param>
        /// <param name="offset2"></param>
        private void GetAmplitudeAndOffset(FrequencyParameter parameter, out ushort amplitude1, out ushort amplitude2, out ushort offset1, out ushort offset2)
        {
            // The lookup keys on parameter.MeasurementMode, not on the FftMeasureMode passed to
            // the constructor.
            if (amplitudeAndOffsets.ContainsKey((FftMeasureMode)parameter.MeasurementMode))
            {
                var tuple = amplitudeAndOffsets[(FftMeasureMode)parameter.MeasurementMode];

                // Each cast narrows the value to 16 bits.
                amplitude1 = tuple.Item1 ? (ushort)parameter.InputSignal1AmplitudeValue : (ushort)0;
                amplitude2 = tuple.Item2 ? (ushort)parameter.InputSignal2AmplitudeCommandSetValue : (ushort)0;
                offset1 = tuple.Item3 ? (ushort)parameter.InputSignal1OffsetValue : (ushort)0;
                offset2 = (ushort)0;

                return;
            }

            // Manual is not in the first table. For Manual, the values depend on the manual
            // test-signal selection read from the parameter field, with Item1–Item4 standing for
            // amplitude 1, amplitude 2, offset 1 and offset 2. Frame and Circle send only
            // amplitude 2 and offset 2. Single-phase, full-phase and two-phase-alternately send
            // only amplitude 1 and offset 1.
            if ((FftMeasureMode)parameter.MeasurementMode == FftMeasureMode.Manual)
            {
                if (manualAmplitudeAndOffsets.ContainsKey(this.parameter.ManualSelectTestSignal))
                {
                    var tuple = manualAmplitudeAndOffsets[this.parameter.ManualSelectTestSignal];

                    amplitude1 = tuple.Item1 ? (ushort)parameter.InputSignal1AmplitudeValue : (ushort)0;
                    amplitude2 = tuple.Item2 ? (ushort)parameter.InputSignal2AmplitudeCommandSetValue : (ushort)0;
                    offset1 = tuple.Item3 ? (ushort)parameter.InputSignal1OffsetValue : (ushort)0;
                    offset2 = tuple.Item4 ? (ushort)parameter.InputSignal2OffsetCommandSetValue : (ushort)0;

                    return;
                }
            }

            // Any other mode, or a manual selection missing from the table, gives all four values
            // as zero.
            amplitude1 = 0;
            amplitude2 = 0;
            offset1 = 0;
            offset2 = 0;
        }
    }
}

/*
 * Drives the A7 auto-tuning exchange. The constructor stores the request fields, GetDataSection
 * packs them into a ten-byte data section, and SetDataSection unpacks a 74-byte reply into the
 * status, error, alarm and TuningResult properties. The two flag enums give the bit meanings of
 * the start command and of the returned status byte. DummyResponse builds a 132-byte fake reply
 * from the mock device's A7TuningStatus, laid out so that its bytes from 9 onward follow the order
 * SetDataSection reads, and clears that status once reported. ByteToInt and ByteToShort share a
 * cursor that each read advances.
 */
using SampleProject.Model.A7StandardTuning;
using System;
using System.Text;

namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// チューニングのコマンド
    /// </summary>
    public class ComA7Tuning : A7CommandBase
    {
        /// <summary>
        /// チューニングのコマンドのコンストラクタ
        /// </summary>
        /// <param name="startCommand"></param>
        /// <param name="mode"></param>
        /// <param name="measurementNum"></param>
        /// <param name="measurementTime"></param>
        /// <param name="oscingDetection"></param>
        /// <param name="oscingDetectionLevel"></param>
        public ComA7Tuning(short startCommand, Enums.AutoTuningMeasurementMode mode, byte measurementNum, short measurementTime, byte oscingDetection, short oscingDetectionLevel)
            : base(0x0A, 0x10, 0x10, 0, 0)
        {
            // ParameterSize is 0x10, so the data section is 10 bytes, and header bytes 5 and 6
            // carry 0x0A and 0x10.
            StartCommand = startCommand;
            MeasurementMode = mode;
            // MeasurementNum, MeasurementTime, OscingDetection and OscingDetectionLevel have
            // private setters. These assignments are the only way to set them from outside the
            // class.
            MeasurementNum = measurementNum;
            MeasurementTime = measurementTime;
            OscingDetection = oscingDetection;
            OscingDetectionLevel = oscingDetectionLevel;
        }

        #region プロパティ
        /// <summary>
        /// コマンド指令
        /// </summary>
        public short StartCommand { get; set; }

        /// <summary>
        /// 計測モード
        /// </summary>
        public Enums.AutoTuningMeasurementMode MeasurementMode { get; set; }

        /// <summary>
        /// 計測回数
        /// </summary>
        public byte MeasurementNum { get; private set; }

        /// <summary>
        /// 指令停止時間
        /// </summary>
        public short MeasurementTime { get; private set; }

        /// <summary>
        /// 振動検出
        /// </summary>
        public byte OscingDetection { get; private set; }

        /// <summary>
        /// 振動検出レベル[rpm]
        /// </summary>
        public short OscingDetectionLevel { get; private set; }

        /// <summary>
        /// 状態モニタ
        /// </summary>
        public byte StatusMonitor { get; set; }

        /// <summary>
        /// チューニングエラー内容
        /// </summary>
        public byte TuningError { get; set; }

        /// <summary>
        /// アラーム発生状態
        /// </summary>
        public short Alert { get; set; }

        /// <summary>
        /// チューニング結果
        /// </summary>
        public A7TuningResult.TuningResultMonitors TuningResult { get; set; } = new A7TuningResult.TuningResultMonitors();

        #endregion

        /// <summary>
        /// ヘッダ部
        /// </summary>
        public enum StartCommandBit : short
        {
            /// <summary>
            /// Step1開始前のリセット処理
            /// </summary>
            ResetBeforeStep1 = 0,

            /// <summary>
            /// Step1完了
            /// →Step2指令
            /// </summary>
            StartStep2Command = 1 << 0,

            /// <summary>
            /// Step2開始通知
            /// </summary>
            StartStep1Notify = 1 << 1,

            /// <summary>
            /// 上位コントローラ制御
            /// </summary>
            UseUpperController = 1 << 2,

            /// <summary>
            /// Step1指令
            /// </summary>
            StartStep5Command = 1 << 3,

            /// <summary>
            /// Step3完了
            /// →Step4(2)指令
            /// </summary>
            ComplatedStep6Command = 1 << 4,

            /// <summary>
            /// Step3指令
            /// </summary>
            StartStep6Command = 1 << 5,

            /// <summary>
            /// チューニング中止指令
            /// </summary>
            StopTuningCommand = 1 << 6,

            /// <summary>
            /// パラメータ自動設定開始指令
            /// </summary>
            ReturnParameter = 1 << 7,
        }

        /// <summary>
        /// 状態モニタ
        /// </summary>
        public enum StatusMonitorBit : byte
        {
            /// <summary>
            /// チューニング処理中
            /// </summary>
            ContinueTuning = 0,

            /// <summary>
            /// Step2完了
            /// </summary>
            CompletedStep2 = 1 << 0,

            /// <summary>
            /// Step3完了
            /// </summary>
            CompletedStep3 = 1 << 1,

            /// <summary>
            /// Step4完了
            /// </summary>
            CompletedStep4_1 = 1 << 2,

            /// <summary>
            /// Step4(2)完了
            /// </summary>
            CompletedStep4_2 = 1 << 3,

            /// <summary>
            /// Step5完了
            /// </summary>
            CompletedStep5 = 1 << 4,

            /// <summary>
            /// Step6完了
            /// </summary>
            CompletedStep6 = 1 << 5,

            /// <summary>
            /// チューニング完了通知
            /// </summary>
            NotifyTuningStop = 1 << 6,
        }

        /// <summary>
        /// データセクション取得
        /// </summary>
        /// <returns></returns>
        public override byte[] GetDataSection()
        {
            // SendDataSectionSize is 10 here: the fields fill bytes 0 to 8 and byte 9 stays zero.
            // Multi-byte values are copied in BitConverter's platform byte order, which puts the
            // low byte first on little-endian machines.
            var data = new byte[SendDataSectionSize];

            // 指令はShort値
            var sdata = BitConverter.GetBytes(StartCommand);

            // A StartCommandBit value such as StopTuningCommand (64) goes out as bytes 40 00 on a
            // little-endian machine.
            data[0] = sdata[0];
            data[1] = sdata[1];

            // The measurement mode is sent as its enum ordinal, for example START_BY_TIME as 2.
            data[2] = (byte)MeasurementMode;
            data[3] = MeasurementNum;

            // 指令停止時間はShort値
            sdata = BitConverter.GetBytes(MeasurementTime);

            data[4] =sdata[0];
            data[5] = sdata[1];
            data[6] = OscingDetection;

            // 振動検出レベルはShort値
            sdata = BitConverter.GetBytes((Int16)(OscingDetectionLevel * 10));

            // The level is sent scaled by ten, so 300 becomes 3000 (B8 0B little-endian). The int
            // product is narrowed to Int16, so levels above 3276 do not fit; in an unchecked
            // context they wrap, and 4000 becomes -25536.
            data[7] = sdata[0];
            data[8] = sdata[1];

            return data;
        }
        /// <summary>
        /// データセクション取得
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public override bool SetDataSection(byte[] data)
        {
            // The cursor starts at 0, so data must begin at the first byte of the data section,
            // not at the header. Each read advances the cursor by the field's width, so the field
            // order below is the wire layout and must stay in step with DummyResponse.
            var index = 0;

            // StatusMonitor receives StatusMonitorBit flags, which is what DummyResponse writes at
            // this position.
            StatusMonitor = data[index++];
            TuningError = data[index++];
            // Alert occupies bytes 2 and 3. Tuning results start at byte 4 with a four-byte
            // Movement.
            Alert = ByteToShort(data, ref index);

            TuningResult.Movement = ByteToInt(data, ref index);
            TuningResult.MaxSpeed = ByteToShort(data, ref index);
            TuningResult.AccelerationAndDecelerationTime = ByteToShort(data, ref index);
            TuningResult.InertiaRatio = ByteToInt(data, ref index);
            TuningResult.UnbalancedLoad = ByteToShort(data, ref index);
            TuningResult.DynamicFrictionTorque = ByteToShort(data, ref index);
            TuningResult.ViscousFrictionTorque = ByteToShort(data, ref index);
            TuningResult.ResonanceFrequency = ByteToShort(data, ref index);
            TuningResult.VibrationFrequency = ByteToShort(data, ref index);
            TuningResult.TrialCount = ByteToShort(data, ref index);
            TuningResult.StabilizationTime = ByteToShort(data, ref index);
            TuningResult.OverInpNum = ByteToShort(data, ref index);
            TuningResult.VibrationLevel = ByteToShort(data, ref index);
            TuningResult.LoadRatio = ByteToShort(data, ref index);
            TuningResult.Tact = ByteToShort(data, ref index);
            TuningResult.CommandTime = ByteToShort(data, ref index);
            TuningResult.ZeroSpeedNum = ByteToShort(data, ref index);
            TuningResult.CommandSpeedMax = ByteToShort(data, ref index);
            TuningResult.CommandSpeedMin = ByteToShort(data, ref index);
            TuningResult.MotorSpeedMax = ByteToShort(data, ref index);
            TuningResult.MotorSpeedMin = ByteToShort(data, ref index);
            TuningResult.TorqueMax = ByteToShort(data, ref index);
            TuningResult.TorqueMin = ByteToShort(data, ref index);
            // The position deviations and CommandMovement are four-byte fields, like Movement and
            // InertiaRatio; all other results are two bytes. The last field ends at index 74, so
            // shorter input makes a helper read throw.
            TuningResult.PositionDeviationMax = ByteToInt(data, ref index);
            TuningResult.PositionDeviationMin = ByteToInt(data, ref index);
            TuningResult.SlightVibrationNum = ByteToShort(data, ref index);
            TuningResult.OverShooot = ByteToShort(data, ref index);
            TuningResult.CommandMovement = ByteToInt(data, ref index);
            TuningResult.StabilizationOverInpNum = ByteToShort(data, ref index);
            TuningResult.RegenerationLoadRate = ByteToShort(data, ref index);

            // Returns true whenever every read succeeded. A short buffer ends in an exception
            // rather than false.
            return true;
        }

        /// <summary>
        /// ダミー応答
        /// </summary>
        /// <param name="productNo"></param>
        /// <param name="serialNo"></param>
        /// <returns></returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // Returns null, and so produces no reply, when MockManager has no mock device for this
            // product and serial number.
            var device = Model.Managers.MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            var recieveBuffer = new byte[132];

            // Bytes 0 to 8 follow the request header layout, with three differences: 0x81 in place
            // of the parameter size, zero response sizes, and this command's own mode and kind
            // bytes.
            recieveBuffer[0] = 0x81;
            recieveBuffer[1] = (byte)TargetMotorNo;
            recieveBuffer[2] = 0x0E;
            recieveBuffer[3] = 0x00;
            recieveBuffer[4] = 0x00;
            recieveBuffer[5] = CommandMode;
            recieveBuffer[6] = CommandKind;
            recieveBuffer[7] = 0xFF;
            recieveBuffer[8] = 0xFF;

            // Maps the mock's step number to one StatusMonitorBit flag, 1 << (status - 1). For
            // example, 1 gives CompletedStep2, 3 gives CompletedStep4_1 and 6 gives
            // CompletedStep6. Zero, negatives and values above 6 report 0x00, ContinueTuning.
            switch (device.A7TuningStatus)
            {
                case 1:
                    recieveBuffer[9] = 0x01;
                    break;

                case 2:
                    recieveBuffer[9] = 0x02;
                    break;

                case 3:
                    recieveBuffer[9] = 0x04;
                    break;

                case 4:
                    recieveBuffer[9] = 0x08;
                    break;

                case 5:
                    recieveBuffer[9] = 0x10;
                    break;

                case 6:
                    recieveBuffer[9] = 0x20;
                    break;

                default:
                    recieveBuffer[9] = 0x00;
                    break;
            }

            // A stop request overrides the step result with NotifyTuningStop (0x40). The test is
            // an equality, so a StartCommand with other bits set alongside 0x40 does not match.
            if (StartCommand == (short)StartCommandBit.StopTuningCommand)
            {
                recieveBuffer[9] = 0x40;
            }

            // Clearing a positive status makes each completion appear in one reply only. The next
            // poll reports ContinueTuning until the mock's status is set again. Negative values
            // are left unchanged.
            if (device.A7TuningStatus > 0)
            {
                device.A7TuningStatus = 0;
            }

            // The tuning error byte is zero, and so is the two-byte alarm field in bytes 11 and
            // 12.
            recieveBuffer[10] = 0x00;
            recieveBuffer[11] = 0x00;
            recieveBuffer[12] = 0x00;

            // 0E 05
            var bytes = BitConverter.GetBytes((int)100000000);

            // Response byte 13 is data-section index 4, where SetDataSection reads Movement. Every
            // later offset is likewise the SetDataSection index plus 9; for example, MaxSpeed in
            // bytes 17 and 18 reads back as 1000.
            recieveBuffer[13] = bytes[0];
            recieveBuffer[14] = bytes[1];
            recieveBuffer[15] = bytes[2];
            recieveBuffer[16] = bytes[3];

            bytes = BitConverter.GetBytes((short)1000);

            recieveBuffer[17] = bytes[0];
            recieveBuffer[18] = bytes[1];

            // 0E 06
            bytes = BitConverter.GetBytes((short)50);

            recieveBuffer[19] = bytes[0];
            recieveBuffer[20] = bytes[1];

            // InertiaRatio is a four-byte field, so 100 is written as an int across bytes 21 to
            // 24.
            bytes = BitConverter.GetBytes((int)100);

            recieveBuffer[21] = bytes[0];
            recieveBuffer[22] = bytes[1];
            recieveBuffer[23] = bytes[2];
            recieveBuffer[24] = bytes[3];

            // 0F 00
            bytes = BitConverter.GetBytes((short)55);

            recieveBuffer[25] = bytes[0];
            recieveBuffer[26] = bytes[1];

            // 0F 01
            bytes = BitConverter.GetBytes((short)60);

            recieveBuffer[27] = bytes[0];
            recieveBuffer[28] = bytes[1];

            // 0F 02
            bytes = BitConverter.GetBytes((short)65);

            recieveBuffer[29] = bytes[0];
            recieveBuffer[30] = bytes[1];

            bytes = BitConverter.GetBytes((short)70);

            recieveBuffer[31] = bytes[0];
            recieveBuffer[32] = bytes[1];

            // 0F 03
            bytes = BitConverter.GetBytes((short)75);

            recieveBuffer[33] = bytes[0];
            recieveBuffer[34] = bytes[1];

            // 0F 04
            bytes = BitConverter.GetBytes((short)10);

            recieveBuffer[35] = bytes[0];
            recieveBuffer[36] = bytes[1];

            // 0F 05
            bytes = BitConverter.GetBytes((short)100);

            recieveBuffer[37] = bytes[0];
            recieveBuffer[38] = bytes[1];

            // 0F 06
            bytes = BitConverter.GetBytes((short)5);

            recieveBuffer[39] = bytes[0];
            recieveBuffer[40] = bytes[1];

            // 0F 07
            bytes = BitConverter.GetBytes((short)80);

            recieveBuffer[41] = bytes[0];
            recieveBuffer[42] = bytes[1];

            // 0F 08
            bytes = BitConverter.GetBytes((short)15);

            recieveBuffer[43] = bytes[0];
            recieveBuffer[44] = bytes[1];

            // 0F 09
            bytes = BitConverter.GetBytes((short)200);

            recieveBuffer[45] = bytes[0];
            recieveBuffer[46] = bytes[1];

            // 0F 0A
            bytes = BitConverter.GetBytes((short)100);

            recieveBuffer[47] = bytes[0];
            recieveBuffer[48] = bytes[1];

            // 0F 0B
            bytes = BitConverter.GetBytes((short)85);

            recieveBuffer[49] = bytes[0];
            recieveBuffer[50] = bytes[1];

            // 0F 0C
            bytes = BitConverter.GetBytes((short)500);

            recieveBuffer[51] = bytes[0];
            recieveBuffer[52] = bytes[1];

            // 0F 0D
            bytes = BitConverter.GetBytes((short)200);

            recieveBuffer[53] = bytes[0];
            recieveBuffer[54] = bytes[1];

            // 0F 0E
            bytes = BitConverter.GetBytes((short)550);

            recieveBuffer[55] = bytes[0];
            recieveBuffer[56] = bytes[1];

            // 0F 0F
            bytes = BitConverter.GetBytes((short)190);

            recieveBuffer[57] = bytes[0];
            recieveBuffer[58] = bytes[1];

            // 0F 10
            bytes = BitConverter.GetBytes((short)150);

            recieveBuffer[59] = bytes[0];
            recieveBuffer[60] = bytes[1];

            // 0F 11
            bytes = BitConverter.GetBytes((short)15);

            recieveBuffer[61] = bytes[0];
            recieveBuffer[62] = bytes[1];

            // 0F 12
            bytes = BitConverter.GetBytes((int)200000000);

            // Bytes 63 to 66 and 67 to 70 are the four-byte position deviation maximum and
            // minimum, 200000000 and 50000000.
            recieveBuffer[63] = bytes[0];
            recieveBuffer[64] = bytes[1];
            recieveBuffer[65] = bytes[2];
            recieveBuffer[66] = bytes[3];

            bytes = BitConverter.GetBytes((int)50000000);

            recieveBuffer[67] = bytes[0];
            recieveBuffer[68] = bytes[1];
            recieveBuffer[69] = bytes[2];
            recieveBuffer[70] = bytes[3];

            // 0F 13
            bytes = BitConverter.GetBytes((short)30);

            recieveBuffer[71] = bytes[0];
            recieveBuffer[72] = bytes[1];

            // 0F 14
            bytes = BitConverter.GetBytes((short)75);

            recieveBuffer[73] = bytes[0];
            recieveBuffer[74] = bytes[1];

            // 0F 15
            bytes = BitConverter.GetBytes((int)250000000);

            // CommandMovement, another four-byte field, takes bytes 75 to 78.
            recieveBuffer[75] = bytes[0];
            recieveBuffer[76] = bytes[1];
            recieveBuffer[77] = bytes[2];
            recieveBuffer[78] = bytes[3];

            // 0F 16
            bytes = BitConverter.GetBytes((short)7);

            recieveBuffer[79] = bytes[0];
            recieveBuffer[80] = bytes[1];

            // 0F 17
            bytes = BitConverter.GetBytes((short)40);

            recieveBuffer[81] = bytes[0];
            recieveBuffer[82] = bytes[1];

            // RegenerationLoadRate, the last field read, ends at byte 82. The loop clears bytes 83
            // to 128, and bytes 129 to 131 stay zero from array creation.
            for (int i = 83; i < 129; i++)
            {
                recieveBuffer[i] = 0x00;
            }

            return recieveBuffer;
        }

        #region Byte–ShortChange
        /// <summary>
        /// Reads an Int32 at the cursor in the platform byte order and moves the cursor past it.
        /// BitConverter throws if fewer than four bytes remain.
        /// </summary>
        private static int ByteToInt(byte[] data, ref int index)
        {
            var retData = BitConverter.ToInt32(data, index);
            index += 4;
            return retData;
        }
        /// <summary>
        /// Two-byte counterpart of ByteToInt; every field read this way moves the cursor by exactly
        /// 2.
        /// </summary>
        private static short ByteToShort(byte[] data, ref int index)
        {
            var retData = BitConverter.ToInt16(data, index);
            index += 2;
            return retData;
        }
        #endregion
    }
}

/*
 * Simulates the IComm servo-amplifier interface in memory: reads return fixed values and most
 * writes only report success. The state it keeps is the connection flag, the servo-on flag, the
 * gear ratio fields, the gantry parameter object and an index into a torque table. SetObject
 * drives that index: writing 0 rewinds it and any other value advances it by one. Torque and
 * GetTorque(out) then read the table entry at the index, clamped to the last entry, or 0.0 for a
 * base axis. TestRunMock calls SetObject from ServoOff and Move, so moves step the simulated
 * torque downward through the table.
 */
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace Minas6ToolComm.Drivers
{
    public class MockComm : IComm
    {
        /// <summary>
        /// Set once by the constructor; when true, both torque readers return 0.0 and never touch
        /// the table or the index.
        /// </summary>
        private bool isBaseAxis;

        private bool isConnected;

        /// <summary>
        /// These three gear ratio fields stay at 0 until GetGearRatio is called, so GearRatio reads
        /// 0.0 before that call.
        /// </summary>
        private double gearRatio;

        private ulong gearRatioNumerator;

        private ulong gearRatioDenominator;

        /// <summary>
        /// Index into torqueList, moved only by SetObject (reset to 0 or incremented) and pulled
        /// back to the last index by the torque readers when it runs past the end.
        /// </summary>
        private int torqueListIndex;

        /// <summary>
        /// The setter is private and no member here assigns it; RunModeOn and RunModeOff leave it
        /// alone, so it always reads true.
        /// </summary>
        public bool IsRunMode { get; private set; } = true;

        public bool IsAtHome { get; set; } = true;

        public bool MagneticPolePosEs { get; } = true;

        public PolarityTypes? Polarity { get; } = PolarityTypes.NotReversal;

        public int? HomeOffset { get; } = 0;

        /// <summary>
        /// 8388608 is 2 to the power 23, returned unchanged.
        /// </summary>
        public int EncResolution { get; } = 8388608;

        /// <summary>
        /// Filled by the constructor, handed out by ReadGantryParameters and replaced only by
        /// WriteGantryParametersToRAM.
        /// </summary>
        private GantryParameters gantryParameters = new GantryParameters();

        /// <summary>
        /// 200 values falling from 25.1 to -24.8, with 0.0 at index 100; each nonzero SetObject
        /// moves one entry further down the table.
        /// </summary>
        private double[] torqueList = new double[]
        {
            25.1d, 24.8d, 24.2d, 23.9d, 23.6d, 23.1d, 22.8d, 22.5d, 22.2d, 21.7d,
            21.4d, 21.1d, 20.8d, 20.3d, 20.0d, 19.7d, 19.4d, 19.1d, 18.6d, 18.3d,
            18.0d, 17.7d, 17.4d, 17.2d, 16.9d, 16.3d, 16.0d, 15.7d, 15.5d, 15.2d,
            14.9d, 14.6d, 14.3d, 14.1d, 13.8d, 13.5d, 13.2d, 12.9d, 12.6d, 12.4d,
            12.1d, 11.8d, 11.5d, 11.2d, 11.0d, 10.7d, 10.4d, 10.1d,  9.8d,  9.5d,
             9.3d,  9.3d,  9.0d,  8.7d,  8.4d,  8.1d,  7.9d,  7.6d,  7.6d,  7.3d,
             7.0d,  6.7d,  6.4d,  6.4d,  6.2d,  5.9d,  5.6d,  5.6d,  5.3d,  5.0d,
             4.7d,  4.7d,  4.5d,  4.2d,  4.2d,  3.9d,  3.6d,  3.6d,  3.3d,  3.1d,
             3.1d,  2.8d,  2.8d,  2.5d,  2.2d,  2.2d,  1.9d,  1.9d,  1.6d,  1.6d,
             1.4d,  1.1d,  1.1d,  0.8d,  0.8d,  0.5d,  0.5d,  0.2d,  0.2d,  0.2d,
             0.0d, -0.2d, -0.2d, -0.2d, -0.5d, -0.5d, -0.8d, -0.8d, -1.1d, -1.1d,
            -1.4d, -1.6d, -1.6d, -1.9d, -1.9d, -2.2d, -2.2d, -2.5d, -2.8d, -2.8d,
            -3.1d, -3.1d, -3.3d, -3.6d, -3.6d, -3.9d, -4.2d, -4.2d, -4.5d, -4.7d,
            -4.7d, -5.0d, -5.3d, -5.6d, -5.6d, -5.9d, -6.2d, -6.4d, -6.4d, -6.7d,
            -7.0d, -7.3d, -7.6d, -7.6d, -7.9d, -8.1d, -8.4d, -8.7d, -9.0d, -9.3d,
            -9.3d, -9.5d, -9.8d, -10.1d, -10.4d, -10.7d, -11.0d, -11.2d, -11.5d, -11.8d,
           -12.1d,-12.4d,-12.6d,-12.9d, -13.2d, -13.5d, -13.8d, -14.1d, -14.3d, -14.6d,
           -14.9d, -15.2d, -15.5d, -15.7d, -16.0d, -16.3d, -16.9d, -17.2d, -17.4d, -17.7d,
           -18.0d, -18.3d, -18.6d, -19.1d, -19.4d, -19.7d, -20.0d, -20.3d, -20.8d, -21.1d,
           -21.4d, -21.7d, -22.2d, -22.5d, -22.8d, -23.1d, -23.6d, -23.9d, -24.2d, -24.8d
        };

        /// <summary>
        /// Reflects the last Connect or DisConnect call, including a Connect that returned Error.
        /// </summary>
        public bool IsConnected
        {
            get { return isConnected; }
        }

        public bool IsServoOn { get; set; }

        /// <summary>
        /// Always Normal, matching GetAlarmValue, which reports no error or warning.
        /// </summary>
        public AlarmStateTypes AlarmState
        {
            get { return AlarmStateTypes.Normal; }
        }

        /// <summary>
        /// Has no setter or initializer, so it is always false.
        /// </summary>
        public bool IsInteraxisCoordination { get; }

        /// <summary>
        /// Computed on each read by the private GetTorque, using the same rules as GetTorque(out).
        /// </summary>
        public double? Torque { get { return GetTorque(); } }

        public double GearRatio { get { return gearRatio; } }

        public ulong GearRatioNumerator { get { return gearRatioNumerator; } }

        public ulong GearRatioDenominator { get { return gearRatioDenominator; } }

        public int PHASE { get; set; }

        public int PDSState { get; set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MockComm(bool isBaseAxis)
        {
            // Builds gantry parameters with start 0, step 10 and count 100; the values are the
            // indices 0 to 99, not start plus a multiple of step.
            this.isBaseAxis = isBaseAxis;

            var start = 0;
            var step = 10;
            var count = 100;
            var values = new List<int>();
            for (var i = 0; i < count; i++)
            {
                values.Add(i);
            }

            gantryParameters.StartPosition = start;
            gantryParameters.Step = step;
            gantryParameters.Count = count;
            // A new list is built from values, so the temporary list is not shared with the
            // parameters.
            gantryParameters.Values = new List<int>(values);
        }

        /// <summary>
        /// ギア比取得
        /// </summary>
        public void GetGearRatio()
        {
            // Must run before the gear ratio properties read anything but zero; after it they read
            // 1, 1 and 1.0.
            gearRatioNumerator = 1;
            gearRatioDenominator = 1;
            gearRatio = 1.0;
        }

        /// <summary>
        /// 接続
        /// </summary>
        /// <param name="no"></param>
        /// <returns></returns>
        public ConnectResults Connect(int no)
        {
            // The flag is set before the range check, so Connect(2) returns Error but leaves
            // IsConnected true; Connect(0), Connect(1) and any negative number return Ok.
            isConnected = true;

            if (no >= 2) return ConnectResults.Error;

            return ConnectResults.Ok;
        }

        public ConnectResults Connect(Device dev)
        {
            // Accepts any device, including null, since dev is never read.
            isConnected = true;

            return ConnectResults.Ok;
        }

        /// <summary>
        /// 切断
        /// </summary>
        /// <returns></returns>
        public bool DisConnect()
        {
            // Only clears the flag; it always returns true, even when nothing was connected.
            isConnected = false;

            return true;
        }

        /// <summary>
        /// 指令送信
        /// </summary>
        /// <param name="command"></param>
        /// <returns></returns>
        public bool SendCommand(Minas6Tools.Drivers.Commands.A6CommandBase command)
        {
            // The command is ignored and success is reported.
            return true;
        }

        /// <summary>
        /// オブジェクト書込み
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool SetObject(int assortment, int no, int value)
        {
            // assortment and no are ignored; only the value matters. Example: SetObject(0,0,0)
            // then three SetObject(0,0,1) calls leave the index at 3, so Torque reads 23.9.
            if (value == 0)
            {
                torqueListIndex = 0;
            }
            else
            {
                torqueListIndex++;
            }

            return true;
        }

        /// <summary>
        /// オブジェクト読込み
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool GetObject(int assortment, int no, out int value)
        {
            // Every object reads as 0.
            value = 0;

            return true;
        }

        /// <summary>
        /// パラメーター書込み
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool SetParameter(int assortment, int no, int value)
        {
            return true;
        }

        /// <summary>
        /// パラメーター読込み
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool GetParameter(int assortment, int no, out int value)
        {
            // Every parameter reads as 0 regardless of earlier SetParameter calls, which store
            // nothing.
            value = 0;

            return true;
        }

        /// <summary>
        /// アンプバージョン情報取得
        /// </summary>
        /// <param name="main"></param>
        /// <param name="sub"></param>
        /// <param name="version"></param>
        /// <returns></returns>
        public bool GetAmpVersion(int main, int sub, out string version)
        {
            // The same version string is returned whatever main and sub are.
            version = "0.01";
            return true;
        }

        /// <summary>
        /// マシン情報取得
        /// </summary>
        /// <param name="model"></param>
        /// <param name="serial"></param>
        /// <returns></returns>
        public bool GetMachineInfo(out string model, out string serial)
        {
            // Fixed model and serial strings; the ConnectAlready resource strings in this project
            // carry the same kinds of data.
            model = "MADL0A3BN";
            serial = "1234567890";
            return true;
        }

        /// <summary>
        /// アラームコード読込
        /// </summary>
        /// <param name="errorNo"></param>
        /// <param name="warningNo"></param>
        /// <returns></returns>
        public bool GetAlarmValue(out int errorNo, out int warningNo)
        {
            // No alarm is ever reported.
            errorNo = 0;
            warningNo = 0;

            return true;
        }

        /// <summary>
        /// モータ最大トルク読込
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool GetTorque(out double value)
        {
            // Base axis: torque is fixed at 0.0 and the index is not clamped here.
            if (isBaseAxis)
            {
                value = 0.0;
                return true;
            }

            // Writes the clamp back into the field: after 250 nonzero writes the index becomes 199
            // on the next read, and every read returns -24.8 until a zero write rewinds it.
            if (torqueListIndex >= torqueList.Count())
            {
                torqueListIndex = torqueList.Count() - 1;
            }

            value = torqueList[torqueListIndex];

            return true;
        }

        /// <summary>
        /// エンコーダ読込
        /// </summary>
        /// <param name="encoderID"></param>
        /// <param name="encoderStatus"></param>
        /// <param name="encoderSingleTurnData"></param>
        /// <param name="encoderMultiTurnData"></param>
        /// <returns></returns>
        public bool GetEncoderData(out int encoderID, out int encoderStatus, out int encoderSingleTurnData, out int encoderMultiTurnData)
        {
            // All encoder fields read as zero.
            encoderID = 0;
            encoderStatus = 0;
            encoderSingleTurnData = 0;
            encoderMultiTurnData = 0;

            return true;
        }

        /// <summary>
        /// ランモードON
        /// </summary>
        /// <returns></returns>
        public bool RunModeOn()
        {
            return true;
        }

        /// <summary>
        /// ランモードOFF
        /// </summary>
        /// <returns></returns>
        public bool RunModeOff()
        {
            return true;
        }

        /// <summary>
        /// ガントリパラメータ取得
        /// </summary>
        /// <param name="param"></param>
        /// <returns></returns>
        public bool ReadGantryParameters(out GantryParameters param)
        {
            // Returns whatever the constructor or the last WriteGantryParametersToRAM stored.
            param = this.gantryParameters;
            return true;
        }

        /// <summary>
        /// レーザユニット同期機能オフ処理
        /// </summary>
        /// <returns></returns>
        public bool WriteGantryAdjustmentDisable()
        {
            return true;
        }

        /// <summary>
        /// ガントリパラメータ書き込み（RAMのみ）
        /// </summary>
        /// <param name="param"></param>
        /// <returns></returns>
        public bool WriteGantryParametersToRAM(GantryParameters param)
        {
            // The only gantry write that keeps its argument; later ReadGantryParameters calls
            // return this object.
            this.gantryParameters = param;
            return true;
        }

        /// <summary>
        /// ガントリパラメータ書き込み（RAM + EEPROM）
        /// </summary>
        /// <returns></returns>
        public bool WriteGantryParametersToEEPROM()
        {
            // Stores nothing; only the RAM write changes what reads return.
            return true;
        }

        /// <summary>
        /// レーザユニット同期機能設定書込み
        /// </summary>
        /// <returns></returns>
        public bool WriteLaserGantryParametersToEEPROM()
        {
            return true;
        }

        /// <summary>
        /// 二軸協調関連パラメータ取得
        /// </summary>
        /// <param name="assort"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool ReadGantryAxisControlParameter(int assort, int no, out int value)
        {
            // Looks up 11 fixed (assort, no) pairs. Example: (0x22, 0x44) gives 20000 and true,
            // while (0x22, 0x43) matches no branch and falls through to -1 and false.
            if (assort == 0x22 && no == 0x42)
            {
                value = 34;
            }
            else if (assort == 0x2C && no == 0x4A)
            {
                value = 0;
            }
            else if (assort == 0x2C && no == 0x79)
            {
                value = 100;
            }
            else if (assort == 0x22 && no == 0x44)
            {
                value = 20000;
            }
            else if (assort == 0x22 && no == 0x45)
            {
                value = 10000;
            }
            else if (assort == 0x22 && no == 0x46)
            {
                value = 1000;
            }
            else if (assort == 0x22 && no == 0x27)
            {
                value = 0;
            }
            else if (assort == 0x05 && no == 0x0C)
            {
                value = 0;
            }
            else if ((assort == 0x05 && no == 0x0D))
            {
                value = 0;
            }
            else if (assort == 0x05 && no == 0x0E)
            {
                value = 10;
            }
            else if (assort == 0x05 && no == 0x04)
            {
                value = 0;
            }
            else
            {
                // Unknown pairs are the only case in this class where a read reports failure.
                value = -1;
                return false;
            }

            return true;
        }

        /// <summary>
        /// 二軸協調関連パラメータ設定
        /// </summary>
        /// <param name="assort"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool WriteGantryAxisControlParameter(int assort, int no, int value)
        {
            // Stores nothing, so ReadGantryAxisControlParameter keeps returning its fixed table.
            return true;
        }

        /// <summary>
        /// アラームをクリアする
        /// </summary>
        public Task<bool> ClearAlarm()
        {
            // Returns an already completed task holding true.
            return Task.FromResult(true);
        }

        public bool GetMotorType(out int value)
        {
            // The motor type always reads 0.
            value = 0;

            return true;
        }

        public bool GetControlMode(out int value)
        {
            // The control mode always reads 0.
            value = 0;

            return true;
        }

        /// <summary>
        /// Backs the Torque property and repeats the logic of GetTorque(out), including the
        /// write-back clamp, so changes must be made in both places.
        /// </summary>
        private double GetTorque()
        {
            if (isBaseAxis)
            {
                return 0.0;
            }

            if (torqueListIndex >= torqueList.Count())
            {
                torqueListIndex = torqueList.Count() - 1;
            }

            return torqueList[torqueListIndex];
        }
    }
}

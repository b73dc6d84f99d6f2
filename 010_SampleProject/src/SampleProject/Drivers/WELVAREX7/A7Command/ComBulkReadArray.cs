/*
 * Reads the amplifier's bulk monitor state in one request and decodes it into State. The request's
 * data section is PinNoList. SetDataSection walks the reply with a single cursor, reading in this
 * order: 4-byte integers for control mode, voltages, pulse sums, deviations, speed, torque, loads
 * and alarms; one integer per PinCounts entry; bit-packed physical input, output driver and
 * logical signals; and finally the derating and pressure values. For mock devices, DummyResponse
 * fills State directly and returns null. It uses random values when the device has no MonitorData,
 * and otherwise replays MonitorData rows in turn through a static index.
 */
using CyleVik.Models;
using SampleProject.Model.Managers;
using System;
using System.Linq;


namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// A7一括情報取得クラス
    /// </summary>
    public class ComBulkReadArray : A7CommandBase
    {
        /// <summary>
        /// Static, so every instance and every mock device shares the same replay position, and the
        /// position carries over from one command to the next.
        /// </summary>
        private static int monitorDataIndex = 0;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ComBulkReadArray(int targetMotorNo) : base(0x02, 0x0F, 0x09, 0x00, 0x00)
        {
            TargetMotorNo = targetMotorNo;
        }

        /// <summary>
        /// 取得済みアナログ、レジスタ入力No
        /// </summary>
        public byte[] PinNoList { get; set; } = new byte[3];

        /// <summary>
        /// 情報取得結果値
        /// </summary>
        public AmpState State { get; set; } = new AmpState();

        /// <summary>
        /// Sends PinNoList unchanged, so the data section is as long as that array (3 bytes by
        /// default).
        /// </summary>
        public override byte[] GetDataSection()
        {
            return PinNoList;
        }

        /// <summary>
        /// 応答データから情報取得結果値を設定
        /// </summary>
        /// <param name="data">byte[]</param>
        /// <returns>bool</returns>
        public override bool SetDataSection(byte[] data)
        {
            // 応答データのデシリアライズ
            int p = 0;
            // The field order must match the reply exactly, because each ByteToInt call moves p on
            // by 4. The 23 integers before PinCounts end at p = 92.
            State.ControlMode = ByteToInt(data, ref p);                     // 現在の制御モード
            State.Pin14Voltage = ByteToInt(data, ref p);                    // アナログモニタ出力1
            State.Pin16Voltage = ByteToInt(data, ref p);                    // アナログモニタ出力2
            State.Pin18Voltage = ByteToInt(data, ref p);                    // アナログモニタ出力3
            State.PowerSupplyVoltage = ByteToInt(data, ref p);              // 電源電圧
            State.Temperature = ByteToInt(data, ref p);                     // 温度
            State.CommandPulseSum = ByteToInt(data, ref p);                 // 位置指令パルス積算値下位4バイト(パルス)
            State.EncoderFeedbackPulseSum = ByteToInt(data, ref p);         // エンコーダフィードバックパルス積算値下位4バイト(パルス)
            State.EncoderDeviation = ByteToInt(data, ref p);                // エンコーダ偏差量
            State.EncoderSingleTurn = ByteToInt(data, ref p);               // エンコーダ1回転内位置
            State.EncoderMultiTurn = ByteToInt(data, ref p);                // エンコーダ多回転ｶｳﾝﾀ
            State.EncoderStatus = ByteToInt(data, ref p);                   // エンコーダ通信状態
            State.ExternalScaleFeedbackPulseSum = ByteToInt(data, ref p);   // 外部スケールフィードバックパルス積算値下位4バイト(分解能単位)
            State.ExternalScaleDeviation = ByteToInt(data, ref p);          // 外部スケール偏差量
            State.ExternalScaleAbsolutePosition = ByteToInt(data, ref p);   // 外部スケール絶対位置情報下位4バイト
            State.ExternalScaleStatus = ByteToInt(data, ref p);             // 外部スケール通信状態
            State.PositionDeviation = ByteToInt(data, ref p);               // 位置偏差量(指令単位)
            State.RealSpeed = ByteToInt(data, ref p);                       // モータ回転速度
            State.Torque = ByteToInt(data, ref p);                          // トルク相当値
            State.LoadRate = ByteToInt(data, ref p);                        // 負荷率
            State.RegenerationLoadRate = ByteToInt(data, ref p);            // 回生負荷率
            State.AlarmNo = ByteToInt(data, ref p);                         // 警告番号
            State.ErrorStatusNo = ByteToInt(data, ref p);                   // エラーステータス番号
            // One 4-byte count is read per PinCounts element, so the length of that array decides
            // how far the cursor moves.
            for (int i = 0; i < State.PinCounts.Length; i++)
            {
                State.PinCounts[i] = ByteToInt(data, ref p);                // 要求に応じた物理信号エッジカウント回数
            }

            int bytes;

            // 物理入力情報(I/Fモジュール信号を含み、マスク設定を行わない物理信号50項目分)
            bytes = State.X4PhysicalSignals.Length / 8;
            if (State.X4PhysicalSignals.Length % 8 > 0)
            {
                bytes++;
            }
            for (int i = 0; i < bytes; i++)
            {
                for (int j = 0; j < 8; j++)
                {
                    if (i * 8 + j >= State.X4PhysicalSignals.Length)
                    {
                        break;
                    }
                    // Math.Pow(2, j % 8) gives the mask 1 << j.
                    State.X4PhysicalSignals[i * 8 + j] = (data[p] & (int)Math.Pow(2, j % 8)) > 0;
                }
                p++;
            }

            // 出力ドライバ情報(8項目分のうち有効であるものは2項目のみ)
            for (int i = 0; i < State.X3PhysicalSignals.Length / 8; i++)
            {
                for (int j = 0; j < 8; j++)
                {
                    State.X3PhysicalSignals[i * 8 + j] = (data[p] & (int)Math.Pow(2, j % 8)) > 0;
                }
                p++;
            }

            // 論理入力情報(マスク設定実施後の論理信号64項目分)
            for (int i = 0; i < State.LogicalSignals.Length / 8; i++)
            {
                for (int j = 0; j < 8; j++)
                {
                    State.LogicalSignals[i * 8 + j] = (data[p] & (int)Math.Pow(2, j % 8)) > 0;
                }
                p++;
            }

            // 負荷器定格情報モニタ
            State.AmpDeratingMonitor = ByteToInt(data, ref p);              // 負荷器定格情報モニタ
            // 積層制御圧力
            State.PressureDirection = ByteToInt(data, ref p);               // 圧力指令値
            State.PressureActual = ByteToInt(data, ref p);                  // 圧力実績値
            State.PressureDeviation = ByteToInt(data, ref p);               // 圧力偏差

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            //ドライバのプロパティの値を取得しに行く
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);

            // A null device also takes this branch, and DummyResposeRandom then leaves State
            // unchanged.
            if (device?.MonitorData is null)
            {
                DummyResposeRandom(device);
            }
            else
            {
                DummyResponseMock(device);
            }
            

            // The mock result is left in State and not returned as bytes.
            return null;
        }

        /// <summary>
        /// Reads a 4-byte Int32 at index in BitConverter byte order and moves index on by 4.
        /// Example: index 8 reads bytes 8–11 and leaves index at 12.
        /// </summary>
        private static int ByteToInt(byte[] data, ref int index)
        {
            var work = BitConverter.ToInt32(data, index);
            index += 4;
            return work;
        }

        private void DummyResposeRandom(CyleVik.Device target)
        {
            // Seeded from the tick count, so commands created within the same tick get the same
            // sequence of values.
            var random = new Random(Environment.TickCount);

            if (target is object)
            {
                // Next(min, max) never returns max, so ControlMode here is 0–4.
                State.ControlMode = random.Next(0, 5);
                State.Pin14Voltage = random.Next(0, 10); // 10, 10, 3.6
                State.Pin16Voltage = random.Next(0, 10);
                State.Pin18Voltage = random.Next(0, 10);
                State.PowerSupplyVoltage = random.Next(100, 200);
                State.Temperature = random.Next(20, 50);
                State.CommandPulseSum = random.Next(20, 50);
                State.EncoderFeedbackPulseSum = random.Next(20, 50);
                State.EncoderDeviation = random.Next(20, 50);
                State.EncoderSingleTurn = random.Next(0, 100);
                State.EncoderMultiTurn = random.Next(0, 100);
                State.EncoderStatus = random.Next(0, 2);
                State.ExternalScaleFeedbackPulseSum = random.Next(0, 100);
                State.ExternalScaleDeviation = random.Next(0, 100);
                State.ExternalScaleAbsolutePosition = random.Next(20, 50);
                State.ExternalScaleStatus = random.Next(0, 2);
                State.PositionDeviation = random.Next(20, 50);
                State.RealSpeed = random.Next(20, 50);
                State.Torque = random.Next(0, 2000);
                State.LoadRate = random.Next(0, 100);
                State.RegenerationLoadRate = random.Next(0, 100);
                // The alarm number, error status and pin counts are copied from the mock device,
                // so any warnings set on it are kept.
                State.AlarmNo = target.State.AlarmNo;             //A7WarningAndErrorは、弄らない
                State.ErrorStatusNo = target.State.ErrorStatusNo; //A7WarningAndErrorは、弄らない

                for (int i = 0; i < State.PinCounts.Length; i++)
                {//A7WarningAndErrorは、弄らない
                    State.PinCounts[i] = target.State.PinCounts[i];
                }

                // The counts 50, 8 and 64 must not exceed the array lengths, or an
                // IndexOutOfRangeException is thrown.
                for (int i = 0; i < 50; i++)
                {
                    State.X4PhysicalSignals[i] = random.Next(0, 10) < 5 ? false : true;
                }

                for (int i = 0; i < 8; i++)
                {
                    State.X3PhysicalSignals[i] = random.Next(0, 10) < 5 ? false : true;
                }

                for (int i = 0; i < 64; i++)
                {
                    // Logical signal 34 is always true here.
                    if (i == 34) //34番目(社内チェック用ダミーデータ)
                    {
                        State.LogicalSignals[i] = true;
                    }
                    else
                    {
                        State.LogicalSignals[i] = random.Next(0, 10) < 5 ? false : true;
                    }
                }

                //62番目(調整ソフト切断要求用)だけは、切断できるように、false
                State.LogicalSignals[62] = false;

                State.AmpDeratingMonitor = random.Next(0, 500);
                State.PressureDirection = random.Next(0, 500);
                State.PressureActual = random.Next(0, 500);
                State.PressureDeviation = random.Next(0, 500);
            }


        }

        private void DummyResponseMock(CyleVik.Device target)
        {
            // Wraps before reading in case MonitorData has shrunk since the last call, and wraps
            // again after reading so the next call starts on a valid row. Example with 3 rows:
            // index 2 reads row 2, becomes 3 and resets to 0.
            if (monitorDataIndex >= target.MonitorData.Count)
            {
                monitorDataIndex = 0;
            }
            var monitorData = target.MonitorData[monitorDataIndex++];
            if (monitorDataIndex >= target.MonitorData.Count)
            {
                monitorDataIndex = 0;
            }

            // Row layout: 14 monitor values, then up to six physical-signal flags, then the
            // derating value and three pressure values, so a full row has 24 entries.
            int idx = 0;

            State.PositionDeviation = monitorData[idx++];
            State.EncoderDeviation = monitorData[idx++];
            State.ExternalScaleDeviation = monitorData[idx++];
            State.CommandPulseSum = monitorData[idx++];
            State.EncoderFeedbackPulseSum = monitorData[idx++];
            State.ExternalScaleFeedbackPulseSum = monitorData[idx++];
            State.EncoderSingleTurn = monitorData[idx++];
            State.EncoderMultiTurn = monitorData[idx++];
            State.RealSpeed = monitorData[idx++];
            State.Torque = monitorData[idx++];
            State.LoadRate = monitorData[idx++];
            State.RegenerationLoadRate = monitorData[idx++];
            State.PowerSupplyVoltage = monitorData[idx++];
            State.Temperature = monitorData[idx++];

            // Each number is a 1-based signal number, stored at index addr − 1. For example, 0x19
            // sets X4PhysicalSignals[24]. Any nonzero row value counts as true.
            var physicalSignals = new int[] { 0x05, 0x07, 0x0B, 0x01, 0x19, 0x03 };
            foreach(var addr in physicalSignals)
            {
                // Stops reading flags when the cursor reaches the last entry of the row. With a
                // 24-entry row this never happens, because idx goes no higher than 19 here.
                if( idx >= monitorData.Length - 1)
                {
                    break;
                }
                State.X4PhysicalSignals[addr - 1] = monitorData[idx++] != 0;
            }

            State.AmpDeratingMonitor = monitorData[idx++];

            State.PressureDirection = monitorData[idx++];
            State.PressureActual = monitorData[idx++];
            State.PressureDeviation = monitorData[idx++];
        }
    }
}

/*
 * Requests the logical signal states of one motor and unpacks the reply into the
 * ExtendLogicalSignals object. The reply is a mode byte, a status byte, then seven bit-packed
 * groups in a fixed order: physical, logical and extended inputs, then physical, logical and
 * extended outputs, then warnings. The data section sent is an all-zero buffer of ParameterSize
 * bytes. For simulation, DummyResponse fills the same object with random values instead of
 * producing bytes, so readers of ExtendLogicalSignalsState see the mock result directly.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using System;

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// 論理信号取得
    /// </summary>
    public class ComGetLogicalSignals : A6CommandBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ComGetLogicalSignals(int targetMotorNo)
            : base(0x03, 0x03, 0x02, 0x1F)
        {
            this.TargetMotorNo = targetMotorNo;
        }

        /// <summary> 拡張論理信号 </summary>
        public ExtendLogicalSignals ExtendLogicalSignalsState { get; set; } = new ExtendLogicalSignals();

        /// <summary>
        /// データセクションの情報を得る
        /// </summary>
        /// <returns>データセクションの情報</returns>
        public override byte[] GetDataSection()
        {
            // Only the length matters here; every byte is zero.
            return new byte[ParameterSize];
        }

        /// <summary>
        /// データセクションの情報をセットする
        /// </summary>
        /// <param name="data">データセクションの情報</param>
        /// <returns>正常処理ならtrue、異常ならfalse</returns>
        public override bool SetDataSection(byte[] data)
        {
            // j is the read cursor into data; it advances one byte per group of eight signals, so
            // the group loops must run in the reply's byte order.
            int j = 0;

            // モード
            this.ExtendLogicalSignalsState.Mode = data[j++];
            // ステータス
            this.ExtendLogicalSignalsState.Status = data[j++];

            // Each byte holds eight signals, least significant bit first: bit k of the i-th byte
            // becomes element i*8+k, so a byte 0x05 sets elements 0 and 2 true and 1 and 3–7
            // false. Lengths are divided by 8 with integer division, so elements past the last
            // full multiple of 8 are left unchanged.
            for (int i = 0; i < this.ExtendLogicalSignalsState.PhysicalInputSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    // Math.Pow(2, k) gives 1 up to 128, which all fit in a byte; k % 8 equals k
                    // because k is below 8.
                    this.ExtendLogicalSignalsState.PhysicalInputSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }
            for (int i = 0; i < this.ExtendLogicalSignalsState.LogicalInputSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    this.ExtendLogicalSignalsState.LogicalInputSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }
            for (int i = 0; i < this.ExtendLogicalSignalsState.ExtendedLogicalInputSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    this.ExtendLogicalSignalsState.ExtendedLogicalInputSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }
            for (int i = 0; i < this.ExtendLogicalSignalsState.PhysicalOutputSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    this.ExtendLogicalSignalsState.PhysicalOutputSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }
            for (int i = 0; i < this.ExtendLogicalSignalsState.LogicalOutputSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    this.ExtendLogicalSignalsState.LogicalOutputSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }
            for (int i = 0; i < this.ExtendLogicalSignalsState.ExtendedLogicalOutputSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    this.ExtendLogicalSignalsState.ExtendedLogicalOutputSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }
            for (int i = 0; i < this.ExtendLogicalSignalsState.WarningSignal.Length / 8; i++)
            {
                for (int k = 0; k < 8; k++)
                {
                    this.ExtendLogicalSignalsState.WarningSignal[(i * 8) + k] = (data[j] & (byte)Math.Pow(2, k % 8)) > 0;
                }
                j++;
            }

            // No length check is made; data must cover 2 bytes plus one byte per eight signals in
            // every group, otherwise indexing throws.
            return true;
        }

        /// <summary>
        /// ダミーレスポンスを取得する
        /// </summary>
        /// <returns>ダミーレスポンス</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // Values are generated only when a mock device with these product and serial numbers
            // exists; otherwise the state is left as it was.
            if (MockManager.Instance.GetMockDevice(productNo, serialNo) != null)
            {
                // Seeding from Environment.TickCount means two commands created within the same
                // tick produce identical sequences.
                var random = new Random(Environment.TickCount);
                this.ExtendLogicalSignalsState.Mode = (byte)random.Next(0, 3);      // 0～2
                this.ExtendLogicalSignalsState.Status = (byte)random.Next(0, 15);   // 0～14
                for (int i = 0; i < this.ExtendLogicalSignalsState.PhysicalInputSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        // Next(0, 10) returns 0–9, so values 5–9 give true: each signal is true
                        // with probability one half.
                        this.ExtendLogicalSignalsState.PhysicalInputSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
                for (int i = 0; i < this.ExtendLogicalSignalsState.LogicalInputSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        this.ExtendLogicalSignalsState.LogicalInputSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
                for (int i = 0; i < this.ExtendLogicalSignalsState.ExtendedLogicalInputSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        this.ExtendLogicalSignalsState.ExtendedLogicalInputSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
                for (int i = 0; i < this.ExtendLogicalSignalsState.PhysicalOutputSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        this.ExtendLogicalSignalsState.PhysicalOutputSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
                for (int i = 0; i < this.ExtendLogicalSignalsState.LogicalOutputSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        this.ExtendLogicalSignalsState.LogicalOutputSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
                for (int i = 0; i < this.ExtendLogicalSignalsState.ExtendedLogicalOutputSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        this.ExtendLogicalSignalsState.ExtendedLogicalOutputSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
                for (int i = 0; i < this.ExtendLogicalSignalsState.WarningSignal.Length / 8; i++)
                {
                    for (int k = 0; k < 8; k++)
                    {
                        this.ExtendLogicalSignalsState.WarningSignal[i * 8 + k] = random.Next(0, 10) < 5 ? false : true;
                    }
                }
            }

            // The mock writes straight into ExtendLogicalSignalsState, so no byte buffer is
            // returned and callers receive null.
            return null;
        }
    }
}

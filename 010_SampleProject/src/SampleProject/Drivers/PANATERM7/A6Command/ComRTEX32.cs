/*
 * Reads one axis's 32-byte RTEX receive and send status and the phase byte into fixed buffers,
 * using the 16-byte read's layout with each status block doubled.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;

    /// <summary>
    /// RTEX 32バイトコマンドデータ読込（種別15・モード11）。送信なし、受信 [受信状態(32), 送信状態(32), フェーズ(1)]。
    /// ComRTEX の32バイト版。
    /// </summary>
    public class ComRTEX32 : A6CommandBase
    {
        public ComRTEX32(int axisNo)
            : base(commandKind: 15, commandMode: 11, parameterSize: 0, responseSize: 66)
        {
            this.TargetMotorNo = axisNo;
        }

        public byte Phase { get; private set; }

        public byte[] RxStatus { get; } = new byte[32];

        public byte[] TxStatus { get; } = new byte[32];

        public override bool SetDataSection(byte[] data)
        {
            // 32 + 32 status bytes plus the phase make 65; a shorter reply leaves the buffers as
            // they were.
            if (data == null || data.Length < 65)
            {
                return false;
            }

            Buffer.BlockCopy(data, 0, this.RxStatus, 0, 32);
            Buffer.BlockCopy(data, 32, this.TxStatus, 0, 32);
            this.Phase = data[64];
            return true;
        }
    }
}

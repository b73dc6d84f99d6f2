using SampleProject.Drivers.PANATERM7.A6Command;
using System;

namespace SampleProject.Drivers.WELVAREX7.A6Command
{
    /// <summary>
    /// 通信ログ読込（種別0x0A・モード0x0F）。送信 [ブロック番号]、受信 [ブロック番号, 状態(bit0 サンプリング中),
    /// 受信データ 4×16, 送信データ 4×16]。ComCommunicationLog で開始したログを読む。
    /// </summary>
    public class ComCommunicationLogRead : A6CommandBase
    {
        public ComCommunicationLogRead(int targetMotorNo, byte blockNo)
            : base(0x0A, 0x0F, 0x01, 0x83)
        {
            TargetMotorNo = targetMotorNo;
            BlockNo = blockNo;
        }

        public byte BlockNo { get; }

        public bool IsSampling { get; private set; }

        public byte[,] RecvData { get; } = new byte[4, 16];

        public byte[,] SendData { get; } = new byte[4, 16];

        public override byte[] GetDataSection()
        {
            return new byte[] { BlockNo };
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 130 || data[0] != BlockNo)
            {
                return false;
            }

            IsSampling = (data[1] & 0x01) != 0;
            // byte[,] is laid out row by row, so each 64-byte run fills the 4x16 array in order.
            Buffer.BlockCopy(data, 2, RecvData, 0, 64);
            Buffer.BlockCopy(data, 66, SendData, 0, 64);
            return true;
        }
    }
}

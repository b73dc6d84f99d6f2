namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;

    /// <summary>
    /// エンコーダ情報読込（種別2・モード13）。送信 予備1バイト、受信 [エンコーダID(2), 状態(2), 1回転データ(4), 多回転データ(2)]
    /// （リトルエンディアン）。
    /// </summary>
    public class ComReadEncoderInfo : A6CommandBase
    {
        public ComReadEncoderInfo()
            : base(commandKind: 2, commandMode: 13, parameterSize: 1, responseSize: 11)
        {
        }

        public int EncoderId { get; private set; }

        public int Status { get; private set; }

        public int SingleTurn { get; private set; }

        public int MultiTurn { get; private set; }

        public override byte[] GetDataSection()
        {
            return new byte[this.ParameterSize];
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 10)
            {
                return false;
            }

            this.EncoderId = BitConverter.ToUInt16(data, 0);
            this.Status = BitConverter.ToUInt16(data, 2);
            this.SingleTurn = BitConverter.ToInt32(data, 4);
            this.MultiTurn = BitConverter.ToUInt16(data, 8);
            return true;
        }
    }
}

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;

    /// <summary>
    /// RTEXコマンドデータ読込（種別15・モード10）。送信なし、受信 [受信状態(16), 送信状態(16), フェーズ(1)]。
    /// </summary>
    public class ComRTEX : A6CommandBase
    {
        public ComRTEX(int axisNo)
            : base(commandKind: 15, commandMode: 10, parameterSize: 0, responseSize: 34)
        {
            this.TargetMotorNo = axisNo;
        }

        public byte Phase { get; private set; }

        public byte[] RxStatus { get; } = new byte[16];

        public byte[] TxStatus { get; } = new byte[16];

        public override bool SetDataSection(byte[] data)
        {
            Buffer.BlockCopy(data, 0, this.RxStatus, 0, 16);
            Buffer.BlockCopy(data, 16, this.TxStatus, 0, 16);
            this.Phase = data[32];
            return true;
        }
    }
}

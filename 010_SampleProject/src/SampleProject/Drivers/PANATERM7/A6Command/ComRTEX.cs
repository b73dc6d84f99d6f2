/*
 * Reads one axis's 16-byte RTEX receive and send status plus a phase byte, copying them into fixed
 * buffers. The mock builds the same frame from the device's per-axis RTEX data.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using SampleProject.Model.Managers;

    /// <summary>
    /// RTEXコマンドデータ読込（種別15・モード10）。送信なし、受信 [受信状態(16), 送信状態(16), フェーズ(1)]。
    /// </summary>
    public class ComRTEX : A6CommandBase
    {
        public ComRTEX(int axisNo)
            : base(commandKind: 15, commandMode: 10, parameterSize: 0, responseSize: 34)
        {
            // The axis number serves as the target motor number and also indexes the mock's
            // per-axis arrays.
            this.TargetMotorNo = axisNo;
        }

        public byte Phase { get; private set; }

        public byte[] RxStatus { get; } = new byte[16];

        public byte[] TxStatus { get; } = new byte[16];

        public override bool SetDataSection(byte[] data)
        {
            // Receive status is data 0-15, send status is 16-31 and the phase is at 32, so 33
            // bytes are read.
            Buffer.BlockCopy(data, 0, this.RxStatus, 0, 16);
            Buffer.BlockCopy(data, 16, this.TxStatus, 0, 16);
            this.Phase = data[32];
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // The mock keeps each axis's received and sent RTEX data; its phase is 0.
            var reply = new byte[this.HeaderSize + 34];
            reply[0] = 34;
            reply[1] = (byte)this.TargetMotorNo;
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            // Data offset n is reply index 3 + n, so these copies fill data 0-15 and 16-31 as
            // SetDataSection expects.
            Buffer.BlockCopy(device.RTEXRecvData[this.TargetMotorNo], 0, reply, 3, 16);
            Buffer.BlockCopy(device.RTEXSendData[this.TargetMotorNo], 0, reply, 19, 16);
            return reply;
        }
    }
}

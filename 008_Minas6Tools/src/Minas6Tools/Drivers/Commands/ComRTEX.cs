/*
 * Reads the RTEX status for one axis. SetDataSection copies the received and sent 16-byte blocks
 * into RxStatus and TxStatus, then takes the phase byte at offset 32.
 */
using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// RTEXコマンドデータ読込. 0x0F_0xA: no body, reply received status (16), sent status (16),
    /// phase (1) + error code.
    /// </summary>
    public class ComRTEX : A6CommandBase
    {
        public ComRTEX(int axisNo)
            : base(commandKind: 15, commandMode: 10, parameterSize: 0, responseSize: 34)
        {
            // CreateCommandbuffer writes TargetMotorNo into header byte 1, so this selects which
            // axis answers.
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

/*
 * Decodes the encoder block a drive returns. GetDataSection supplies the body, and SetDataSection
 * splits the reply into ID, status and turn data; the offsets count within the data array that
 * SetDataSection receives.
 */
using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// エンコーダ情報読込. 0x02_0xD: body one reserved byte, reply encoder ID (2), status (2),
    /// single-turn data (4), multi-turn data (2), little endian, + error code.
    /// </summary>
    public class ComGetEncoder : A6CommandBase
    {
        public ComGetEncoder()
            : base(commandKind: 2, commandMode: 13, parameterSize: 1, responseSize: 11)
        {
        }

        public int EncoderID { get; private set; }

        public int Status { get; private set; }

        public int SingleTurnData { get; private set; }

        public int MultiTurnData { get; private set; }

        public override byte[] GetDataSection()
        {
            // The array is sized from ParameterSize (1), so the one reserved byte is sent as zero.
            return new byte[this.ParameterSize];
        }

        public override bool SetDataSection(byte[] data)
        {
            this.EncoderID = BitConverter.ToUInt16(data, 0);
            this.Status = BitConverter.ToUInt16(data, 2);
            this.SingleTurnData = BitConverter.ToInt32(data, 4);
            // The multi-turn count is read as unsigned 16-bit, so it is never negative: bytes FF
            // FF give 65535, not -1.
            this.MultiTurnData = BitConverter.ToUInt16(data, 8);
            return true;
        }
    }
}

/*
 * Reads one generic parameter. The body is the function number followed by the four expansion
 * bytes, and the 4-byte value comes from offset 1 of the reply, skipping its leading byte.
 */
using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// 汎用パラメータ読込（拡張コマンド）. 0x03_0x4: body [function No., expansion 1-4], reply
    /// one byte, a 4-byte value (little endian) and the error code.
    /// </summary>
    public class ComReadGenericParameter : A6CommandBase
    {
        private readonly byte[] expansion;

        private readonly uint funcNo;

        public ComReadGenericParameter(byte expansion1, byte expansion2, byte expansion3, byte expansion4, uint funcNo)
            : base(commandKind: 3, commandMode: 4, parameterSize: 5, responseSize: 6)
        {
            this.expansion = new byte[] { expansion1, expansion2, expansion3, expansion4 };
            this.funcNo = funcNo;
        }

        /// <summary>読込値</summary>
        public int Value { get; private set; }

        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // Only the low byte of funcNo is sent; ObjectIndexOperateTypes.MotorType (5) goes out
            // as 0x05.
            command[0] = (byte)this.funcNo;
            Buffer.BlockCopy(this.expansion, 0, command, 1, 4);
            return command;
        }

        public override bool SetDataSection(byte[] data)
        {
            // Value is signed: bytes FF FF FF FF at offsets 1-4 give -1.
            this.Value = BitConverter.ToInt32(data, 1);
            return true;
        }
    }
}

/*
 * Writes one object value to RAM. GetDataSection packs assort and number as single bytes and the
 * value as four little-endian bytes into the 6-byte body. The reply holds only the error code, so
 * SetDataSection is left to the base. ComWriteUserParameter reuses the frame with mode 1.
 */
using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// オブジェクト（システムパラメータ）1個書込（RAM）. 0x07_0x4: body [assort, no, 4-byte value
    /// little endian], reply error code only.
    /// </summary>
    public class ComWriteSystemParameter : A6CommandBase
    {
        public ComWriteSystemParameter(int assort, int no, int value)
            : this(4, assort, no, value)
        {
        }

        protected ComWriteSystemParameter(byte mode, int assort, int no, int value)
            : base(commandKind: 7, commandMode: mode, parameterSize: 6, responseSize: 1)
        {
            this.Assort = assort;
            this.No = no;
            this.Value = value;
        }

        public int Assort { get; }

        public int No { get; }

        public int Value { get; }

        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            command[0] = (byte)this.Assort;
            command[1] = (byte)this.No;
            Buffer.BlockCopy(BitConverter.GetBytes(this.Value), 0, command, 2, 4);
            return command;
        }
    }
}

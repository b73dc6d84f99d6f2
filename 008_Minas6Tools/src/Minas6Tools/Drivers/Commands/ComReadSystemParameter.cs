/*
 * Reads one object by assort and number. GetDataSection sends the two as single bytes, and
 * SetDataSection takes the little-endian 4-byte value at offset 0. The protected constructor lets
 * ComReadUserParameter reuse the frame with mode 0.
 */
using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// オブジェクト（システムパラメータ）1個読込. 0x07_0x3: body [assort, no], reply 4-byte value
    /// (little endian) + error code.
    /// </summary>
    public class ComReadSystemParameter : A6CommandBase
    {
        public ComReadSystemParameter(int assort, int no)
            : this(3, assort, no)
        {
        }

        protected ComReadSystemParameter(byte mode, int assort, int no)
            : base(commandKind: 7, commandMode: mode, parameterSize: 2, responseSize: 5)
        {
            this.Assort = assort;
            this.No = no;
        }

        public int Assort { get; }

        public int No { get; }

        /// <summary>読込値</summary>
        public int Value { get; private set; }

        public override byte[] GetDataSection()
        {
            // Values above 255 keep only their low byte; assort 0x122 goes out as 0x22.
            return new byte[] { (byte)this.Assort, (byte)this.No };
        }

        public override bool SetDataSection(byte[] data)
        {
            this.Value = BitConverter.ToInt32(data, 0);
            return true;
        }
    }
}

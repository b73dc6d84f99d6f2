/*
 * Reads up to eight objects in one frame. The constructor keeps the first eight inputs and
 * pre-fills Data with their assort and number. GetDataSection packs those pairs into a fixed
 * 16-byte body, and SetDataSection overwrites each Data entry from its 16-byte slot of the reply.
 * Subclasses pick another mode through the protected constructor and reuse both encodings.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// オブジェクト（システムパラメータ）一括読込（最大8個）. 0x07_0xA: body 8 x [assort, no], unused
    /// slots 0xFF; reply 8 x 16 bytes [assort, no, value, min, max (4 bytes each, little endian),
    /// attribute (2 bytes)] + error code.
    /// </summary>
    public class ComReadObjectParameters : A6CommandBase
    {
        private const int MaxCount = 8;

        private const int EntrySize = 16;

        public class InputTypes
        {
            public int Assort { get; set; }

            public int No { get; set; }
        }

        public class OutputTypes : InputTypes
        {
            public int Value { get; set; }

            public int Min { get; set; }

            public int Max { get; set; }

            public int Attribute { get; set; }
        }

        public ComReadObjectParameters(params InputTypes[] inputs)
            : this(10, inputs)
        {
        }

        protected ComReadObjectParameters(byte mode, InputTypes[] inputs)
            : base(commandKind: 7, commandMode: mode, parameterSize: 2 * MaxCount, responseSize: EntrySize * MaxCount + 1)
        {
            // Inputs past the eighth are dropped silently, so Data never holds more than MaxCount
            // entries; a caller passing ten inputs gets results for the first eight only.
            this.Inputs = inputs.Take(MaxCount).ToArray();
            this.Data = this.Inputs.Select(x => new OutputTypes() { Assort = x.Assort, No = x.No }).ToList();
        }

        public InputTypes[] Inputs { get; }

        /// <summary>読込結果（入力と同じ順）</summary>
        public List<OutputTypes> Data { get; }

        public override byte[] GetDataSection()
        {
            // Every byte starts as 0xFF, so unfilled pairs read as empty slots; with two inputs,
            // bytes 4-15 stay 0xFF.
            byte[] command = Enumerable.Repeat((byte)0xFF, this.ParameterSize).ToArray();
            for (int i = 0; i < this.Inputs.Length; i++)
            {
                command[2 * i] = (byte)this.Inputs[i].Assort;
                command[2 * i + 1] = (byte)this.Inputs[i].No;
            }
            return command;
        }

        public override bool SetDataSection(byte[] data)
        {
            for (int i = 0; i < this.Data.Count; i++)
            {
                // Entry i starts at 16*i; for the third entry (i=2) the slot spans bytes 32-47 and
                // its value sits at 34-37.
                int p = EntrySize * i;
                this.Data[i].Assort = data[p];
                this.Data[i].No = data[p + 1];
                this.Data[i].Value = BitConverter.ToInt32(data, p + 2);
                this.Data[i].Min = BitConverter.ToInt32(data, p + 6);
                this.Data[i].Max = BitConverter.ToInt32(data, p + 10);
                // Attribute is read as signed 16-bit, so 0x8000 becomes -32768.
                this.Data[i].Attribute = BitConverter.ToInt16(data, p + 14);
            }
            return true;
        }
    }
}

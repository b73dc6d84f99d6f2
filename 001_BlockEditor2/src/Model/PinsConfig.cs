/*
 * Holds one pin's description: input or output, a bit mask, a name and a symbol. DigitalIn and
 * DigitalOut share values with Input and Output.
 */
using System;

namespace BlockEditor2.Model
{
    public class PinsConfig
    {
        public PinTypes Type { get; set; }
        public uint Mask { get; set; }
        public string Name { get; set; }
        public string Symbol { get; set; }

        public enum PinTypes : byte
        {
            Input,
            Output,
            DigitalIn = Input,
            DigitalOut = Output,
        }
    }
}

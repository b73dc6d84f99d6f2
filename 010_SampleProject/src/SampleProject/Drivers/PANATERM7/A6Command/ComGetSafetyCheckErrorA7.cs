/*
 * Reads 32 safety-check cause flags. The fixed five-byte body is sent as is, and reply bytes 1 to
 * 4 are unpacked bit by bit into SafetyCheckError. In mock mode, every flag is set true before the
 * base dummy reply is returned.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Collections;
    using System.Linq;

    /// <summary>
    /// <para>電文種別	0xA7</para>
    /// <para>電文処理カテゴリ	0x4</para>
    /// <para>電文処理識別	0x0</para>
    /// <para>電文実行モード	0x4</para>
    /// <para>電文サブコード	0x0</para>
    /// </summary>
    public class ComGetSafetyCheckErrorA7 : A6CommandBase
    {
        /// <summary>原因数.</summary>
        public const int CauseBits = 32;

        /// <summary>Initializes a new instance of the <see cref="ComGetSafetyCheckErrorA7" /> class.</summary>
        public ComGetSafetyCheckErrorA7()
            : base(commandKind: 3, commandMode: 4, parameterSize: 5, responseSize: 5 + 1)
        {
        }

        public bool[] SafetyCheckError { get; set; } = new bool[CauseBits];

        /// <inheritdoc/>
        public override byte[] GetDataSection()
        {
            return new byte[] { 4, 4, 0, 0, 0 };
        }

        /// <inheritdoc/>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            foreach (var ordinal in Enumerable.Range(0, CauseBits))
            {
                this.SafetyCheckError[ordinal] = true;
            }

            return base.DummyResponse(productNo, serialNo);
        }

        /// <inheritdoc />
        public override bool SetDataSection(byte[] data)
        {
            // BitArray takes each byte's bits least significant first. So 0x05 in data[1] sets
            // indices 0 and 2, and data[4] maps to indices 24 to 31. A reply under 5 bytes gives
            // fewer bits, and the remaining flags keep their earlier values.
            var bitArray = new BitArray(data.Skip(1).Take(4).ToArray());
            for (int bitOrdinal = 0; bitOrdinal < bitArray.Length; bitOrdinal++)
            {
                this.SafetyCheckError[bitOrdinal] = bitArray[bitOrdinal];
            }

            return true;
        }
    }
}

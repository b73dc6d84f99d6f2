/*
 * Builds the request for one block of frequency-response data and unpacks the reply's 64 signed
 * 16-bit values into a reused array. The caller fixes the block number at construction and reads
 * ResultData after SetDataSection returns true.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;

    /// <summary>
    /// 周波数特性データ読込（種別10・モード5）。送信 [ブロック番号]、受信 [ブロック番号, 値(2バイト、リトルエンディアン)×64]。
    /// エラーコードのビット0は測定中（データなし）、ビット7は異常。
    /// </summary>
    public class ComReadFFTData : A6CommandBase
    {
        public const int DataCount = 64;

        /// <summary>
        /// The response size of 130 is one echoed block number, 64 × 2 value bytes and one more
        /// byte.
        /// </summary>
        public ComReadFFTData(byte blockNo)
            : base(commandKind: 10, commandMode: 5, parameterSize: 1, responseSize: 1 + DataCount * 2 + 1)
        {
            this.BlockNo = blockNo;
        }

        public byte BlockNo { get; }

        public short[] ResultData { get; } = new short[DataCount];

        public override byte[] GetDataSection()
        {
            return new[] { this.BlockNo };
        }

        public override bool SetDataSection(byte[] data)
        {
            // A reply shorter than 129 bytes is rejected before ResultData is touched, so the
            // values from the previous read stay in place.
            if (data == null || data.Length < 1 + DataCount * 2)
            {
                return false;
            }

            for (int i = 0; i < DataCount; i++)
            {
                // Offset 1 skips the echoed block number, so value i starts at 1 + 2i and the last
                // value starts at byte 127.
                this.ResultData[i] = BitConverter.ToInt16(data, 1 + i * 2);
            }

            return true;
        }
    }
}

/*
 * Reads diagnostic counters. A shared base sends the information kind and parses Count unsigned
 * 32-bit values after a leading 0xFF validity byte. Each subclass chooses the kind and the count
 * and exposes the values in its own form. Values that were not read come back as 0 from Get.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// 診断情報読込（種別9・モード15）。送信 [情報の種類, 0]、受信 [0xFF(有効), 値(4バイト、リトルエンディアン)×n]。
    /// </summary>
    public abstract class ComDiagnosisInfoReadBase : A6CommandBase
    {
        private readonly byte infoKind;

        protected ComDiagnosisInfoReadBase(byte infoKind)
            : base(commandKind: 9, commandMode: 15, parameterSize: 2, responseSize: 0x52)
        {
            this.infoKind = infoKind;
        }

        private readonly List<uint> values = new List<uint>();

        /// <summary>読む値の個数</summary>
        protected abstract int Count { get; }

        public override byte[] GetDataSection()
        {
            return new byte[] { this.infoKind, 0 };
        }

        public override bool SetDataSection(byte[] data)
        {
            // The checks run before the list is cleared, so a failed or invalid reply keeps the
            // values from the last good read. The lengths required are 41 bytes for the ten life
            // values and 21 bytes for the five error counts.
            if (data == null || data.Length < 1 + (4 * this.Count) || data[0] != 0xFF)
            {
                return false;
            }

            this.values.Clear();
            for (int i = 0; i < this.Count; i++)
            {
                this.values.Add(BitConverter.ToUInt32(data, 1 + (4 * i)));
            }

            return true;
        }

        /// <summary>読んだ生の値（読んでいない項目は 0。無効応答の値を 0 とするのと同じ）</summary>
        protected uint Get(int index) => index < this.values.Count ? this.values[index] : 0;
    }

    /// <summary>寿命診断情報読込（情報の種類2）：10項目の生の値。</summary>
    public class ComGetLifeAssessment : ComDiagnosisInfoReadBase
    {
        public ComGetLifeAssessment()
            : base(2)
        {
        }

        /// <summary>
        /// Count is read at parse time, so GetDataList always returns ten entries, with zeros for
        /// any values not read.
        /// </summary>
        protected override int Count => 10;

        /// <summary>項目順の生の値（DBの倍率は呼び出し側で掛ける）</summary>
        public List<double> GetDataList() => Enumerable.Range(0, this.Count).Select(i => (double)this.Get(i)).ToList();
    }

    /// <summary>RTEX通信エラー情報読込（情報の種類3）：5つのエラー回数。</summary>
    public class ComGetConnectionError : ComDiagnosisInfoReadBase
    {
        public ComGetConnectionError()
            : base(3)
        {
        }

        protected override int Count => 5;

        /// <summary>
        /// The unchecked cast maps large raw counts to negative ints, so 0xFFFFFFFF reads as −1
        /// rather than throwing in a checked context.
        /// </summary>
        public int RtexErrorCount1 => unchecked((int)this.Get(0));

        public int RtexErrorCount2 => unchecked((int)this.Get(1));

        public int RtexErrorTimeoutCount => unchecked((int)this.Get(2));

        public int RtexErrorCyclicDataCount => unchecked((int)this.Get(3));

        public int RtexErrorUpdateCounterCount => unchecked((int)this.Get(4));
    }
}

/*
 * Sends a function number and four expansion bytes as one extended command, then decodes a status
 * byte and a little-endian 32-bit value from the reply. The second class reuses all of this with
 * mode 6 and a zero classification byte.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;

    /// <summary>
    /// 拡張コマンド（種別3・モード4）。送信 [機能番号, 拡張1, 拡張2, 拡張3, 拡張4]、受信 [状態, 値(4バイト、リトルエンディアン)]。
    /// 拡張1 は機能の分類（Expansion1Classification）。
    /// </summary>
    public class ComGeneralPurpose : A6CommandBase
    {
        public ComGeneralPurpose(Expansion1Classification classification)
            : this(4, classification)
        {
        }

        protected ComGeneralPurpose(byte commandMode, Expansion1Classification classification)
            : base(commandKind: 3, commandMode: commandMode, parameterSize: 5, responseSize: 6)
        {
            // NONE is sent as 0, and any other classification goes out as its enum value.
            this.Expansion1 = classification == Expansion1Classification.NONE ? (byte)0 : (byte)classification;
        }

        /// <summary>機能番号</summary>
        public byte FuncNo { get; set; }

        public byte Expansion1 { get; set; }

        public byte Expansion2 { get; set; }

        public byte Expansion3 { get; set; }

        public byte Expansion4 { get; set; }

        /// <summary>受信データ</summary>
        public byte[] ResultData { get; private set; } = new byte[0];

        /// <summary>受信した値</summary>
        public int ResultValue { get; private set; }

        public override byte[] GetDataSection()
        {
            return new[] { this.FuncNo, this.Expansion1, this.Expansion2, this.Expansion3, this.Expansion4 };
        }

        public override bool SetDataSection(byte[] data)
        {
            // The reply needs the status byte plus four value bytes; a shorter reply leaves the
            // previous results untouched.
            if (data == null || data.Length < 5)
            {
                return false;
            }

            this.ResultData = data;
            // The value comes from bytes 1-4, so {0x00, 0x10, 0x27, 0, 0} gives 10000.
            this.ResultValue = BitConverter.ToInt32(data, 1);
            return true;
        }
    }

    /// <summary>
    /// 拡張コマンド2（種別3・モード6）。送信 [機能番号, 0, 0, 0, 0]（ブートバッテリのリフレッシュの開始・中止など）。
    /// </summary>
    public class ComGeneralPurpose2 : ComGeneralPurpose
    {
        public ComGeneralPurpose2()
            : base(6, Expansion1Classification.NONE)
        {
        }
    }
}

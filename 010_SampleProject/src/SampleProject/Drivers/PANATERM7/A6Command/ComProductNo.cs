/*
 * Reads the amplifier's 12-character ASCII product number and strips trailing padding; in mock
 * mode it takes the number straight from the caller.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System.Text;

    /// <summary>
    /// アンプ型式（品番）読込（種別0・モード5）。送信なし、受信 ASCII 12文字。
    /// </summary>
    public class ComProductNo : A6CommandBase
    {
        public ComProductNo()
            : base(commandKind: 0, commandMode: 5, parameterSize: 0, responseSize: 13)
        {
        }

        /// <summary>品番（後ろの空白と NUL は除く）</summary>
        public string ProductNo { get; private set; } = string.Empty;

        public override bool SetDataSection(byte[] data)
        {
            // A reply shorter than 12 bytes leaves ProductNo unchanged.
            if (data == null || data.Length < 12)
            {
                return false;
            }

            // For example, "ABC123" followed by six NUL bytes becomes "ABC123", while inner spaces
            // are kept.
            this.ProductNo = Encoding.ASCII.GetString(data, 0, 12).TrimEnd(' ', '\0');
            return true;
        }

        /// <summary>モックデバイスは自身の値をそのまま答える(応答データは作らない)</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            this.ProductNo = productNo;
            return null;
        }
    }
}

/*
 * Reads the amplifier's serial number as four bytes and formats it into a string. In mock mode,
 * the requested serial number becomes the result directly and no reply bytes are built.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;

    /// <summary>
    /// アンプ製造番号読込（種別0・モード10）。送信なし、受信4バイト：2桁ずつの2バイトと、16ビット値（下位が先）の
    /// 千の位を1文字（0-9, A-H, J-N, P-Z）と下3桁にしたもの。12, 34, 12345 → "1234C345"。
    /// </summary>
    public class ComSerialNo : A6CommandBase
    {
        private const string ThousandsLetters = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ";

        public ComSerialNo()
            : base(commandKind: 0, commandMode: 10, parameterSize: 0, responseSize: 5)
        {
        }

        /// <summary>製造番号</summary>
        public string SerialNo { get; private set; } = string.Empty;

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 4)
            {
                return false;
            }

            int value = BitConverter.ToUInt16(data, 2);
            int thousands = value / 1000;
            // The letter table has 34 characters, so a value of 34000 or more is rejected. For
            // example, 33999 maps to 'Z' and 999, so bytes 5 and 7 give "0507Z999".
            if (thousands >= ThousandsLetters.Length)
            {
                return false;
            }

            this.SerialNo = $"{data[0]:00}{data[1]:00}{ThousandsLetters[thousands]}{value % 1000:000}";
            return true;
        }

        /// <summary>モックデバイスは自身の値をそのまま答える(応答データは作らない)</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            this.SerialNo = serialNo;
            return null;
        }
    }
}

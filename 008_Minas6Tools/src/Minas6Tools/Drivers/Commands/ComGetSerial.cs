using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// アンプ製造番号読込. 0x00_0xA: no body, reply 4 bytes + error code. The serial is the first
    /// two bytes as two digits each, then a 16-bit value (byte 2 low) as one character for its
    /// thousands (0-9, A-H, J-N, P-Z) and its last three digits: 12, 34, 12345 give "1234C345".
    /// </summary>
    public class ComGetSerial : A6CommandBase
    {
        public ComGetSerial()
            : base(commandKind: 0, commandMode: 10, parameterSize: 0, responseSize: 5)
        {
        }

        public string Serial { get; private set; }

        public override bool SetDataSection(byte[] data)
        {
            int value = data[2] + (data[3] << 8);
            int thousands = value / 1000;
            string mark;
            if (thousands <= 9) mark = thousands.ToString();
            else if (thousands <= 17) mark = ((char)(thousands + 55)).ToString();
            else if (thousands <= 22) mark = ((char)(thousands + 56)).ToString();
            else if (thousands <= 33) mark = ((char)(thousands + 57)).ToString();
            else mark = thousands.ToString();
            this.Serial = data[0].ToString("00") + data[1].ToString("00") + mark + (value % 1000).ToString("000");
            return true;
        }
    }
}

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// CPU1（メイン）のソフトバージョン読込（種別0・モード1）。送信なし、受信 [上位, 下位]：
    /// 上位の上4ビットがメジャー、下4ビットがリビジョン、下位がマイナー（BCD 2桁）。例 0x31, 0x25 → "3.25"、リビジョン "1"。
    /// </summary>
    public class ComGetSoftVersionCpu1AndRevision : A6CommandBase
    {
        public ComGetSoftVersionCpu1AndRevision()
            : base(commandKind: 0, commandMode: 1, parameterSize: 0, responseSize: 3)
        {
        }

        /// <summary>バージョン</summary>
        public string VersionInfo { get; private set; } = string.Empty;

        /// <summary>リビジョン</summary>
        public string RevisionInfo { get; private set; } = string.Empty;

        public override bool SetDataSection(byte[] data)
        {
            // A major digit above 9 is not a valid version, the same range check as the main program's.
            if (data == null || data.Length < 2 || data[0] > 0x9F)
            {
                return false;
            }

            this.VersionInfo = $"{data[0] >> 4}.{data[1] >> 4}{data[1] & 0x0F}";
            this.RevisionInfo = (data[0] & 0x0F).ToString();
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The mock amp's CPU1 software is version 3.25, revision 1.
            return new byte[] { 3, (byte)this.TargetMotorNo, 0x10, 0x31, 0x25, 0 };
        }
    }
}

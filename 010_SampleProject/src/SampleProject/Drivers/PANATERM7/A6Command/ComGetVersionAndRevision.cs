namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// ソフトバージョン・リビジョン読込（種別0・モード12）。送信 [選択(主), 選択(副: 0 バージョン、1～ リビジョン)]、
    /// 受信 [選択(主), 選択(副), ASCII 4文字] — ComGetVersionAndRevisionA7 と同じ形。
    /// </summary>
    public class ComGetVersionAndRevision : A6CommandBase
    {
        public ComGetVersionAndRevision(GetVersionAndRevisionSelectMain selectMain, int selectSub)
            : base(commandKind: 0, commandMode: 12, parameterSize: 2, responseSize: 8)
        {
            this.SelectMain = (int)selectMain;
            this.SelectSub = selectSub;
        }

        public int SelectMain { get; private set; }

        public int SelectSub { get; private set; }

        /// <summary>バージョンまたはリビジョン（例 "3.1A"）</summary>
        public string VersionOrRevisionInfo { get; private set; } = string.Empty;

        public override byte[] GetDataSection()
        {
            return new[] { System.Convert.ToByte(this.SelectMain), System.Convert.ToByte(this.SelectSub) };
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 6)
            {
                return false;
            }

            this.VersionOrRevisionInfo = $"{(char)data[2]}.{(char)data[4]}{(char)data[5]}";
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            return new byte[] { 8, 1, 0xC0, (byte)this.SelectMain, (byte)this.SelectSub, 0x33, 0x2E, 0x31, 0x41, 0, 0 };
        }
    }

    /// <summary>
    /// CPU2 のソフトバージョン読込（ソフトバージョン読込の CPU2 主・バージョン）
    /// </summary>
    public class ComGetSoftVersionCpu2 : ComGetVersionAndRevision
    {
        public ComGetSoftVersionCpu2()
            : base(GetVersionAndRevisionSelectMain.CPU2Main, 0)
        {
        }

        /// <summary>バージョン</summary>
        public string VersionInfo => this.VersionOrRevisionInfo;
    }
}

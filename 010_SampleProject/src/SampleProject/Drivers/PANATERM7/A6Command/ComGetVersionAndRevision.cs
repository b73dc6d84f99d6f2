namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// ソフトバージョン・リビジョン読込（種別0・モード12）。送信 [選択(主), 選択(副: 0 バージョン、1～ リビジョン)]、
    /// 受信 [選択(主), 選択(副), ASCII 4文字] — ComGetVersionAndRevisionA7 と同じ形。
    /// </summary>
    public class ComGetVersionAndRevision : ComGetVersionAndRevisionA7
    {
        public ComGetVersionAndRevision(GetVersionAndRevisionSelectMain selectMain, int selectSub)
            : base((GetVersionAndRevisionSelectMainA7)(int)selectMain, selectSub)
        {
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

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The mock amp's CPU2 software is version 3.10 (ASCII "3.10").
            return new byte[] { 8, (byte)this.TargetMotorNo, 0xC0, (byte)this.SelectMain, (byte)this.SelectSub, 0x33, 0x2E, 0x31, 0x30, 0, 0 };
        }
    }
}

namespace SampleProject.Model.DeviceInformation.FirmwareVersionInfo
{
    /// <summary>
    /// ファームウェアバージョン情報のインターフェイス
    /// </summary>
    public interface IFirmwareVersionInfo
    {
        /// <summary>
        /// CPU1バージョン
        /// </summary>
        string CPU1Version { get; }


        /// <summary>
        /// CPU2バージョン
        /// </summary>
        string CPU2Version { get; }


        /// <summary>
        /// CPU1リビジョン
        /// </summary>
        string CPU1Revision { get; }


        /// <summary>
        /// 情報更新
        /// </summary>
        void Update();
    }
}

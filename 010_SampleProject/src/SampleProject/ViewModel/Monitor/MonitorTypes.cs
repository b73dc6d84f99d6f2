namespace SampleProject.ViewModel.Monitor
{
    /// <summary>モニタータイプ</summary>
    public enum MonitorTypes
    {
        /// <summary>リアルタイムモニター</summary>
        RealTimeMonitor,
        /// <summary>ファイルプレイヤー</summary>
        FilePlayer,
    }
}

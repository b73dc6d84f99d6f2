namespace SampleProject.ViewModel.Monitor
{
    /// <summary>モニタータイプ</summary>
    public enum MonitorTypes
    {
        /// <summary>リアルタイムモニター</summary>
        RealTimeMonitor,
        /// <summary>ファイルプレイヤー</summary>
        FilePlayer,
        /// <summary>リアルタイムモニター(モニタページでの名前)</summary>
        Monitoring = RealTimeMonitor,
        /// <summary>リアルタイムモニター(モニタページでの名前)</summary>
        OnlineMonitor = RealTimeMonitor,
        /// <summary>リアルタイムモニター(セーフティモニタページでの名前)</summary>
        Realtime = RealTimeMonitor,
    }
}

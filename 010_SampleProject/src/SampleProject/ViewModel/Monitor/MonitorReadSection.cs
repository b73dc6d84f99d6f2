namespace SampleProject.ViewModel.Monitor
{
    /// <summary>モニタファイル読み込み箇所フラグ</summary>
    public enum MonitorReadSection
    {
        /// <summary>不明</summary>
        Unknown,
        /// <summary>モニタ設定</summary>
        DispSetting,
        /// <summary>パラメータ設定</summary>
        ParameterSetting,
        /// <summary>高安値設定</summary>
        HighLowTarget,
        /// <summary>ログデータ</summary>
        LogData,
    }
}

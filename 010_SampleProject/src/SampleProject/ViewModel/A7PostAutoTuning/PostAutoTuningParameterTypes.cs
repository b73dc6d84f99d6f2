namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>ポスト自動調整のロギング種別</summary>
    public enum PostAutoTuningLoggingTypes
    {
        /// <summary>計測</summary>
        Measurement,

        /// <summary>周波数特性</summary>
        FrequencyCharacteristic
    }

    /// <summary>ポスト自動調整のモニタリング種別</summary>
    public enum PostAutoTuningMonitorTypes
    {
        /// <summary>A7後自動調整機能画面モニタ</summary>
        AutoTuningMonitor,

        /// <summary>A7後自動調整機能画面I/Oモニタ</summary>
        IOMonitor
    }

    /// <summary>A7 パラメータタイプ</summary>
    public enum PostAutoTuningParameterTypes
    {
        /// <summary>A7ポスト自動調整</summary>
        Standard,

        /// <summary>A7ポスト負荷特性推定</summary>
        LoadCharacteristics,

        /// <summary>A7ポスト鳴き戻り</summary>
        NotchFilter,

        /// <summary>A7ポスト振動</summary>
        Vibration,

        /// <summary>A7ポストアプリケーション</summary>
        Application,

        /// <summary>A7ポスト制御手動調整</summary>
        ManualTuning
    }
}

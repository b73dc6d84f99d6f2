namespace SampleProject.ViewModel.Alarm
{
    /// <summary>アラーム種別</summary>
    public enum AlarmType
    {
        /// <summary>アラーム</summary>
        Alarm = 0,

        /// <summary>多重アラーム</summary>
        SimultaneousAlarm,

        /// <summary>ワーニング</summary>
        Warning,

        /// <summary>多重ワーニング</summary>
        SimultaneousWarning,

        /// <summary>アラーム履歴</summary>
        History,
    }

    /// <summary>
    /// 時間単位
    /// </summary>
    public enum TimeUnitFormats
    {
        /// <summary>秒</summary>
        S = 0,

        /// <summary>ミリ秒</summary>
        MS,

        /// <summary>マイクロ秒</summary>
        US,

        /// <summary>ナノ秒</summary>
        NS,
    }
}

namespace SampleProject.ViewModel.AITuning
{
    /// <summary>EnumValue型定数(LimitValueOver)．</summary>
    public enum LimitOver
    {
        /// <summary>未満</summary>
        BELOW = -1,

        /// <summary>無し</summary>
        NONE = 0,

        /// <summary>超過</summary>
        ABOVE = 1,
    }

    /// <summary>試行条件</summary>
    public enum RetryTypeEnum
    {
        /// <summary>試行回数</summary>
        TrialCount,

        /// <summary>送信時間</summary>
        SendTime
    }
}

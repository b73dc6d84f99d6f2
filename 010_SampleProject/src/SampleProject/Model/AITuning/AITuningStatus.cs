namespace SampleProject.Model.AITuning
{
    /// <summary>状態</summary>
    public enum AITuningStatus
    {
        /// <summary>チューニング前である。</summary>
        BeforeAdjust,
        /// <summary>チューニング中である。</summary>
        Adjusting,
        /// <summary>チューニングを一時停止した</summary>
        Pausing,
        /// <summary>完了</summary>
        Complete,
        /// <summary>エラー</summary>
        Error,
        /// <summary>AIチューニング機能起動前。</summary>
        Startup,
        /// <summary>イナーシャ同定済み</summary>
        PreOperational,
    }
}

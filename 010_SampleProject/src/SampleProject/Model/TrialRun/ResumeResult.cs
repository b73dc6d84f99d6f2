namespace SampleProject.Model.TrialRun
{
    /// <summary>ステップ動作再開の結果</summary>
    public enum ResumeResult
    {
        /// <summary>成功</summary>
        Success,
        /// <summary>ステップ動作量範囲超過</summary>
        ErrorStepMovementMax,
        /// <summary>ステップ動作量範囲不足</summary>
        ErrorStepMovementMin,
        /// <summary>無効な操作</summary>
        InvalidOperation,
    }
}

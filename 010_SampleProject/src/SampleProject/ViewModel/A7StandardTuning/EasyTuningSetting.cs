namespace SampleProject.ViewModel.A7StandardTuning
{
    /// <summary>1.設定</summary>
    public enum EasyTuningSetting
    {
        /// <summary>無し</summary>
        None,

        /// <summary>安定</summary>
        Stability,

        /// <summary>最高応答</summary>
        HighResponse,

        /// <summary>バランス</summary>
        Balance,

        /// <summary>応答 (最高応答)</summary>
        Response = HighResponse
    }
}

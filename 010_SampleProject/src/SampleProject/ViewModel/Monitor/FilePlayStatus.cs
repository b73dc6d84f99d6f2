namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// モニタファイル再生状態
    /// </summary>
    public enum FilePlayStatus
    {
        /// <summary>準備完了　状態</summary>
        Ready,

        /// <summary>モニタ停止状態</summary>
        Stop,

        /// <summary>モニタ一時停止状態</summary>
        Pause,

        /// <summary>モニタ再生状態</summary>
        Play,

        /// <summary>モニタファイル巻き戻し中状態</summary>
        Rewind,

        /// <summary>モニタファイル早送り中状態</summary>
        FastFoward,
    }
}

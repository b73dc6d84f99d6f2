namespace SampleProject.Model.Logs
{
    /// <summary>
    /// ログの表示レベルを扱うEnum
    /// </summary>
    public enum P7LogLevels
    {
        /// <summary>致命的</summary>
        Critical,

        /// <summary>エラー</summary>
        Error,

        /// <summary>警告</summary>
        Warning,

        /// <summary>情報</summary>
        Information,

        /// <summary>デバッグ</summary>
        Developer,

        /// <summary>トレース</summary>
        Trace
    }
}

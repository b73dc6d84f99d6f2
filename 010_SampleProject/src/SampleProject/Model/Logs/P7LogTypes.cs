namespace SampleProject.Model.Logs
{
    /// <summary>
    /// ログの種別
    /// </summary>
    public enum P7LogTypes
    {
        /// <summary>
        /// 例外
        /// </summary>
        Exception,

        /// <summary>
        /// 通信
        /// </summary>
        Communication,

        /// <summary>
        /// 異常
        /// </summary>
        Abnormal,

        /// <summary>
        /// 正常
        /// </summary>
        Normal,

        /// <summary>
        /// その他
        /// </summary>
        Other,

        /// <summary>
        /// 強制
        /// </summary>
        Compulsion,

        /// <summary>
        /// デバッグ用
        /// </summary>
        Debug,
    }
}

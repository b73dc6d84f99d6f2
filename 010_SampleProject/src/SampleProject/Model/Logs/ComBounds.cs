namespace SampleProject.Model.Logs
{
    /// <summary>
    /// 通信に関する左右表示を扱うフラグ
    /// </summary>
    public enum ComBounds
    {
        /// <summary>送信</summary>
        SEND,

        /// <summary>受信</summary>
        RECV
    }
}

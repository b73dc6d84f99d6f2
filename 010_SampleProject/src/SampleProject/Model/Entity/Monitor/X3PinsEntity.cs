namespace SampleProject.Model.Entity.Monitor
{
    /// <summary>
    /// X3Pins情報を保持するエンティティです。
    /// </summary>
    public class X3PinsEntity
    {
        /// <summary>
        /// ピンNo を取得または設定します。
        /// </summary>
        public int PinNo { get; set; }
        /// <summary>
        /// 信号 を取得または設定します。
        /// </summary>
        public string SignalCode { get; set; }
    }
}

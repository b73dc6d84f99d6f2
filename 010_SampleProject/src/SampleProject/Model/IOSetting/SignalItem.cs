namespace SampleProject.Model.IOSetting {
    /// <summary>
    /// パラメータ設定で使用するコンボボックス要素
    /// </summary>
    public class SignalItem {
        /// <summary>値A</summary>
        public byte ValueA { get; set; }
        /// <summary>値B</summary>
        public byte ValueB { get; set; }
        /// <summary>表示名</summary>
        public string Label { get; set; }
        /// <summary>コード名</summary>
        public string SignalCode { get; set; }
    }
}

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// OneMinuteTuningLimits情報を保持するエンティティです。
    /// </summary>
    public class OneMinuteTuningLimitsEntity
    {
        /// <summary>
        /// パラメータ番号 を取得または設定します。
        /// </summary>
        public int Id { get; set; }
        /// <summary>
        /// ラベル を取得または設定します。
        /// </summary>
        public string Label { get; set; }
        /// <summary>
        /// 値 を取得または設定します。
        /// </summary>
        public int Value { get; set; }
    }
}

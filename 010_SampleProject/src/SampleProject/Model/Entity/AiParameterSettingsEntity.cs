namespace SampleProject.Model.Entity
{
    /// <summary>
    /// AiParameterSettings情報を保持するエンティティです。
    /// </summary>
    public class AiParameterSettingsEntity
    {
        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int ParameterId { get; set; }
        /// <summary>
        /// AI調整対象チェック種別 を取得または設定します。
        /// </summary>
        public int AdjustTargetCheckType { get; set; }
        /// <summary>
        /// AI調整時 初期値設定方法種別 を取得または設定します。
        /// </summary>
        public int AdjustInitialType { get; set; }
        /// <summary>
        /// AI調整時 初期値設定方法値 を取得または設定します。
        /// </summary>
        public string AdjustInitialValue { get; set; }
        /// <summary>
        /// AI調整時 範囲設定方法種別 を取得または設定します。
        /// </summary>
        public int AdjustRangeType { get; set; }
        /// <summary>
        /// AI調整時 範囲設定方法値 を取得または設定します。
        /// </summary>
        public string AdjustRangeValue { get; set; }
        /// <summary>
        /// AI調整時 範囲制限種別 を取得または設定します。
        /// </summary>
        public int AdjustRangeLimitationType { get; set; }
        /// <summary>
        /// AI調整時 範囲制限値 を取得または設定します。
        /// </summary>
        public string AdjustRangeLimitationValue { get; set; }
        /// <summary>
        /// AI調整時 最小感度設定値 を取得または設定します。
        /// </summary>
        public long AdjustStepSize { get; set; }
    }
}

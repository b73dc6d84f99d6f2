namespace SampleProject.Model.Entity
{
    /// <summary>
    /// PresetTriggerParameters情報を保持するエンティティです。
    /// </summary>
    public class PresetTriggerParametersEntity
    {
        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int PresetTriggerParameterId { get; set; }
        /// <summary>
        /// 遅延加算ID を取得または設定します。
        /// </summary>
        public int TriggerParameterDelay { get; set; }
        /// <summary>
        /// 起動・輪郭ID を取得または設定します。
        /// </summary>
        public int TriggerParameterTrgTarget { get; set; }
        /// <summary>
        /// トリガ・上下選択1ID を取得または設定します。
        /// </summary>
        public int TriggerParameterFilter { get; set; }
        public int TriggerParameterTrgLevels { get; set; }
        /// <summary>
        /// トリガ・パラメータスロープID を取得または設定します。
        /// </summary>
        public int TriggerParameterTrgTrgSlope { get; set; }
    }
}

namespace SampleProject.Model.Entity.ParameterSettings
{
    /// <summary>
    /// IOSettingParams情報を保持するエンティティです。
    /// </summary>
    public class IOSettingParamsEntity
    {
        /// <summary>
        /// パラメータIDを取得または設定します
        /// </summary>
        public int ParameterId { get; set; }
        /// <summary>
        /// IO種別 を取得または設定します。
        /// </summary>
        public int IOType { get; set; }
    }
}

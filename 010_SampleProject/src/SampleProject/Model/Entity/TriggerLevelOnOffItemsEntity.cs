using SampleProject.Model.Language;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// 機能トリガーレベル(On/Off)項目エンティティのクラスです。
    /// </summary>
    public class TriggerLevelOnOffItemsEntity
    {
        /// <summary>
        /// 機能トリガーレベル(On/Off)項目IDを取得、設定します。
        /// </summary>
        public int TriggerLevelOnOffItemId { get; set; }

        /// <summary>
        /// ラベルを取得します。
        /// </summary>
        public string Label { get { return (string)LanguageSettings.GetEntityCulturizeValue(this, "Label"); } }

        /// <summary>
        /// 英語でのラベルを取得、設定します。
        /// </summary>
        public string LabelEN { get; set; }

        /// <summary>
        /// 日本語でのラベルを取得、設定します。
        /// </summary>
        public string LabelJA { get; set; }

        /// <summary>
        /// 韓国語でのラベルを取得、設定します。
        /// </summary>
        public string LabelKO { get; set; }

        /// <summary>
        /// 中国語でのラベルを取得、設定します。
        /// </summary>
        public string LabelZH { get; set; }
    }
}

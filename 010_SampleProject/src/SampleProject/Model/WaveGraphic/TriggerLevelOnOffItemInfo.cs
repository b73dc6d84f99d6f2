/*
 * Copies the four per-language labels of an On/Off trigger level item out of its entity. The Label
 * getter stores nothing and asks LanguageSettings.GetEntityCulturizeValue on every read, passing
 * this object and the name "Label".
 */
using SampleProject.Model.Entity;
using SampleProject.Model.Language;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 機能トリガーレベル(On/Off)項目のクラスです。
    /// </summary>
    public class TriggerLevelOnOffItemInfo
    {
        /// <summary>
        /// TriggerLevelOnOffItemInfoクラスのインスタンスを初期化します。
        /// </summary>
        /// <param name="entity"></param>
        public TriggerLevelOnOffItemInfo(TriggerLevelOnOffItemsEntity entity)
        {
            // When entity is null, entity?.LabelEN yields null, so the label becomes string.Empty
            // and no NullReferenceException occurs. Empty or missing texts are also stored as
            // string.Empty. The same rule is applied to the other three languages below.
            LabelEN = string.IsNullOrEmpty(entity?.LabelEN) ? string.Empty : entity.LabelEN;
            LabelJA = string.IsNullOrEmpty(entity?.LabelJA) ? string.Empty : entity.LabelJA;
            LabelKO = string.IsNullOrEmpty(entity?.LabelKO) ? string.Empty : entity.LabelKO;
            LabelZH = string.IsNullOrEmpty(entity?.LabelZH) ? string.Empty : entity.LabelZH;
        }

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

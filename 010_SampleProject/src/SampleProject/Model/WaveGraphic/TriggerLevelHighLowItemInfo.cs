/*
 * Copies the four per-language labels of a High/Low trigger level item out of its entity. Label is
 * not stored; each read passes this object and the name "Label" to
 * LanguageSettings.GetEntityCulturizeValue.
 */
using SampleProject.Model.Entity;
using SampleProject.Model.Language;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 機能トリガーレベル(High/Low)項目のクラスです。
    /// </summary>
    public class TriggerLevelHighLowItemInfo
    {
        /// <summary>
        /// TriggerLevelHighLowItemInfoクラスのインスタンスを初期化します。
        /// </summary>
        /// <param name="entity"></param>
        public TriggerLevelHighLowItemInfo(TriggerLevelHighLowItemsEntity entity)
        {
            // The null-conditional check lets a null entity through, and then every label becomes
            // string.Empty. A null or empty text on a non-null entity also becomes string.Empty,
            // so none of the four properties is null after construction. The same rule is applied
            // to each language in the next three lines.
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

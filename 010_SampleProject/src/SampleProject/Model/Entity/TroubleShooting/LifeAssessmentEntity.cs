using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.TroubleShooting
{
    /// <summary>
    /// LifeAssessment情報を保持するエンティティです。
    /// </summary>
    public class LifeAssessmentEntity
    {
        /// <summary>
        /// ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当寿命診断種別 を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Name) is the lookup key; a rename changes what is passed to the lookup.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// 寿命診断種別(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 寿命診断種別(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 寿命診断種別(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// 寿命診断種別(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// サイズ を取得または設定します。
        /// </summary>
        public int Size { get; set; }

        /// <summary>
        /// 換算式 を取得または設定します。
        /// </summary>
        public double Scaling { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当単位系 を取得します。
        /// </summary>
        public string Unit
        {
            // The result follows the current culture at read time rather than being stored here.
            get
            {
                // nameof(Unit) is the lookup key, so renaming Unit changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Unit));
            }
        }

        /// <summary>
        /// 単位系(日本語) を取得または設定します。
        /// </summary>
        public string UnitJA { get; set; }

        /// <summary>
        /// 単位系(英語) を取得または設定します。
        /// </summary>
        public string UnitEN { get; set; }

        /// <summary>
        /// 単位系(韓国語) を取得または設定します。
        /// </summary>
        public string UnitKO { get; set; }

        /// <summary>
        /// 単位系(簡体字) を取得または設定します。
        /// </summary>
        public string UnitZH { get; set; }
    }
}

using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeRtexCodes情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeRtexCodesEntity
    {
        /// <summary>
        /// モータータイプRTEXコードID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// RTEXエラーコードID を取得または設定します。
        /// </summary>
        public int RtexCodesId { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当項目名 を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Name) is the lookup key; renaming Name changes what the lookup receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// RTEXコード名_日本語 を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// RTEXコード名_英語 を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// RTEXコード名_簡体字 を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// RTEXコード名_韓国語 を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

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
        /// 単位系_日本語 を取得または設定します。
        /// </summary>
        public string UnitJA { get; set; }

        /// <summary>
        /// 単位系_英語 を取得または設定します。
        /// </summary>
        public string UnitEN { get; set; }

        /// <summary>
        /// 単位系_簡体字 を取得または設定します。
        /// </summary>
        public string UnitZH { get; set; }

        /// <summary>
        /// 単位系_韓国語 を取得または設定します。
        /// </summary>
        public string UnitKO { get; set; }
    }
}

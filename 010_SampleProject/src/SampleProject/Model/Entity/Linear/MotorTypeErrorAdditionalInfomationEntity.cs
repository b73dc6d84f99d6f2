using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeErrorAdditionalInfomation情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeErrorAdditionalInfomationEntity
    {
        /// <summary>
        /// モータータイプエラー付加情報ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// エラー付加情報ID を取得または設定します。
        /// </summary>
        public int ErrorAdditionalInfomationId { get; set; }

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
                // nameof(Name) is the lookup key, so renaming Name changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// 項目名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 項目名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 項目名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 項目名(韓国語) を取得または設定します。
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
                // nameof(Unit) is the lookup key; renaming Unit changes what the lookup receives.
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
        /// 単位系(簡体字) を取得または設定します。
        /// </summary>
        public string UnitZH { get; set; }

        /// <summary>
        /// 単位系(韓国語) を取得または設定します。
        /// </summary>
        public string UnitKO { get; set; }
    }
}

using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeWarning情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeWarningEntity
    {
        /// <summary>
        /// モータータイプ警告ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// WNo を取得または設定します。
        /// </summary>
        public string WarningNo { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当警告名 を取得します。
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
        /// 警告名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 警告名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 警告名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 警告名(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当発生原因・対処方法 を取得します。
        /// </summary>
        public string Detail
        {
            // The result follows the current culture at read time rather than being stored here.
            get
            {
                // nameof(Detail) is the lookup key, so renaming Detail changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Detail));
            }
        }

        /// <summary>
        /// 発生原因・対処方法(日本語) を取得または設定します。
        /// </summary>
        public string DetailJA { get; set; }

        /// <summary>
        /// 発生原因・対処方法(英語) を取得または設定します。
        /// </summary>
        public string DetailEN { get; set; }

        /// <summary>
        /// 発生原因・対処方法(簡体字) を取得または設定します。
        /// </summary>
        public string DetailZH { get; set; }

        /// <summary>
        /// 発生原因・対処方法(韓国語) を取得または設定します。
        /// </summary>
        public string DetailKO { get; set; }
    }
}

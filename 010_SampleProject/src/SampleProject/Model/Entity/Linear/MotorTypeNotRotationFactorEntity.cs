using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeNotRotationFactor情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeNotRotationFactorEntity
    {
        /// <summary>
        /// モータータイプ非回転要因ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// FactorId を取得または設定します。
        /// </summary>
        public int FactorId { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当言語別非回転要因名 を取得します。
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
        /// 言語別非回転要因名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 言語別非回転要因名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 言語別非回転要因名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 言語別非回転要因名(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当言語別詳細情報 を取得します。
        /// </summary>
        public string Detail
        {
            // The result follows the current culture at read time rather than being stored here.
            get
            {
                // nameof(Detail) is the lookup key; renaming Detail changes what the lookup
                // receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Detail));
            }
        }

        /// <summary>
        /// 言語別詳細情報(日本語) を取得または設定します。
        /// </summary>
        public string DetailJA { get; set; }

        /// <summary>
        /// 言語別詳細情報(英語) を取得または設定します。
        /// </summary>
        public string DetailEN { get; set; }

        /// <summary>
        /// 言語別詳細情報(簡体字) を取得または設定します。
        /// </summary>
        public string DetailZH { get; set; }

        /// <summary>
        /// 言語別詳細情報(韓国語) を取得または設定します。
        /// </summary>
        public string DetailKO { get; set; }
    }
}

using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.TroubleShooting
{
    /// <summary>
    /// NoRotationCauseInfo情報を保持するエンティティです。
    /// </summary>
    public class NoRotationCauseInfoEntity
    {
        /// <summary>
        /// 要因ID を取得または設定します。
        /// </summary>
        public int FactorId { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当要因名 を取得します。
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
        /// 要因名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 要因名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 要因名(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// 要因名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 関連制御モード を取得または設定します。
        /// </summary>
        public string RelatedControlMode { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当詳細 を取得します。
        /// </summary>
        public string Detail
        {
            // The result follows the current culture at read time rather than being stored in this
            // entity.
            get
            {
                // nameof(Detail) is the lookup key, so a rename changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Detail));
            }
        }

        /// <summary>
        /// 詳細(英語) を取得または設定します。
        /// </summary>
        public string DetailEN { get; set; }

        /// <summary>
        /// 詳細(日本語) を取得または設定します。
        /// </summary>
        public string DetailJA { get; set; }

        /// <summary>
        /// 詳細(韓国語) を取得または設定します。
        /// </summary>
        public string DetailKO { get; set; }

        /// <summary>
        /// 詳細(簡体字) を取得または設定します。
        /// </summary>
        public string DetailZH { get; set; }
    }
}

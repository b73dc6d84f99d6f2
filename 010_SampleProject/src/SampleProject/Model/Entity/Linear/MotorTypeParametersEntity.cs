using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeParameters情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeParametersEntity
    {
        /// <summary>
        /// モータータイプパラメータID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int ParameterId { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当パラメータ名 を取得します。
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
        /// パラメータ名_日本語 を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// パラメータ名_英語 を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// パラメータ名_簡体字 を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// パラメータ名_韓国語 を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当メッセージ を取得します。
        /// </summary>
        public string Message
        {
            // The result follows the current culture at read time rather than being stored here.
            get
            {
                // nameof(Message) is the lookup key; renaming Message changes what the lookup
                // receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Message));
            }
        }

        /// <summary>
        /// メッセージ(日本語) を取得または設定します。
        /// </summary>
        public string MessageJA { get; set; }

        /// <summary>
        /// メッセージ(英語) を取得または設定します。
        /// </summary>
        public string MessageEN { get; set; }

        /// <summary>
        /// メッセージ(簡体字) を取得または設定します。
        /// </summary>
        public string MessageZH { get; set; }

        /// <summary>
        /// メッセージ(韓国語) を取得または設定します。
        /// </summary>
        public string MessageKO { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当項目 を取得します。
        /// </summary>
        public string Items
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Items) is the lookup key, so renaming Items changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Items));
            }
        }

        /// <summary>
        /// 項目(日本語) を取得または設定します。
        /// </summary>
        public string ItemsJA { get; set; }

        /// <summary>
        /// 項目(英語) を取得または設定します。
        /// </summary>
        public string ItemsEN { get; set; }

        /// <summary>
        /// 項目(簡体字) を取得または設定します。
        /// </summary>
        public string ItemsZH { get; set; }

        /// <summary>
        /// 項目(韓国語) を取得または設定します。
        /// </summary>
        public string ItemsKO { get; set; }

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

        /// <summary>
        /// 設定値単位 を取得または設定します。
        /// </summary>
        public double IncreaseValue { get; set; }
    }
}

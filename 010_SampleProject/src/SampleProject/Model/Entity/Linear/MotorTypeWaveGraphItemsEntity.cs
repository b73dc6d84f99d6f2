using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeWaveGraphItems情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeWaveGraphItemsEntity
    {
        /// <summary>
        /// モータータイプ波形グラフ項目ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// 波形グラフ項目ID を取得または設定します。
        /// </summary>
        public int WaveGraphItemsId { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当名称 を取得します。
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
        /// 名称(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 名称(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 名称(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 名称(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当説明 を取得します。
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
        /// 説明(日本語) を取得または設定します。
        /// </summary>
        public string DetailJA { get; set; }

        /// <summary>
        /// 説明(英語) を取得または設定します。
        /// </summary>
        public string DetailEN { get; set; }

        /// <summary>
        /// 説明(簡体字) を取得または設定します。
        /// </summary>
        public string DetailZH { get; set; }

        /// <summary>
        /// 説明(韓国語) を取得または設定します。
        /// </summary>
        public string DetailKO { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当単位 を取得します。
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
        /// 単位(日本語) を取得または設定します。
        /// </summary>
        public string UnitJA { get; set; }

        /// <summary>
        /// 単位(英語) を取得または設定します。
        /// </summary>
        public string UnitEN { get; set; }

        /// <summary>
        /// 単位(簡体字) を取得または設定します。
        /// </summary>
        public string UnitZH { get; set; }

        /// <summary>
        /// 単位(韓国語) を取得または設定します。
        /// </summary>
        public string UnitKO { get; set; }
    }
}

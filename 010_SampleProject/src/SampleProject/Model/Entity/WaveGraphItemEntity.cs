using SampleProject.Model.Language;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// WaveGraphItem情報を保持するエンティティです。
    /// </summary>
    public class WaveGraphItemEntity
    {
        /// <summary>
        /// 波形ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当項目名 を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Name) is the lookup key, so a rename changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// 項目名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当単位系 を取得します。
        /// </summary>
        public string Unit
        {
            // The result follows the current culture at read time, so bound views read a new value
            // only when they read the property again.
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
        /// 最大サイズ を取得または設定します。
        /// </summary>
        public int Size { get; set; }

        /// <summary>
        /// トリガレベル入力種別 を取得または設定します。
        /// </summary>
        public int TriggerLevelInputType { get; set; }

        /// <summary>
        /// 換算式 を取得または設定します。
        /// </summary>
        public double Scaling { get; set; }

        /// <summary>
        /// 平滑可否フラグ を取得または設定します。
        /// </summary>
        public int CanSmoothing { get; set; }

        /// <summary>
        /// フィルタリング可否フラグ を取得または設定します。
        /// </summary>
        public int CanFiltering { get; set; }

        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int ParameterId { get; set; }
        /// <summary>
        /// 入力用パラメータフラグ を取得または設定します。
        /// </summary>
        public int IsInput { get; set; }

        /// <summary>
        /// メーカ使用領域フラグ を取得または設定します。
        /// </summary>
        public int IsMaker { get; set; }

        /// <summary>
        /// デバッグモード使用領域フラグ を取得または設定します。
        /// </summary>
        public int IsInternalUse { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当説明 を取得します。
        /// </summary>
        public string Detail
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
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
        /// 説明(韓国語) を取得または設定します。
        /// </summary>
        public string DetailKO { get; set; }

        /// <summary>
        /// 説明(簡体字) を取得または設定します。
        /// </summary>
        public string DetailZH { get; set; }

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

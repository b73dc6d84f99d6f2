using SampleProject.Model.Language;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// OneMinuteTuningErrors情報を保持するエンティティです。
    /// </summary>
    public class OneMinuteTuningErrorsEntity
    {
        /// <summary>
        /// エラー番号 を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当詳細 を取得します。
        /// </summary>
        public string Detail
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Detail) is the lookup key, so renaming this property changes the key
                // passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Detail));
            }
        }

        /// <summary>
        /// 詳細(日本語) を取得または設定します。
        /// </summary>
        public string DetailJA { get; set; }

        /// <summary>
        /// 詳細(英語) を取得または設定します。
        /// </summary>
        public string DetailEN { get; set; }

        /// <summary>
        /// 詳細(簡体字) を取得または設定します。
        /// </summary>
        public string DetailZH { get; set; }

        /// <summary>
        /// 詳細(韓国語) を取得または設定します。
        /// </summary>
        public string DetailKO { get; set; }
    }
}

using SampleProject.Model.Language;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// AITuningErrorMsg情報を保持するエンティティです。
    /// </summary>
    public class AITuningErrorMsgEntity
    {
        /// <summary>
        /// 番号 を取得または設定します。
        /// </summary>
        public string Code { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当メッセージ を取得します。
        /// </summary>
        public string Message
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException here.
            get
            {
                // nameof passes the property name as the lookup key, so renaming Message changes
                // the key passed in.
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
    }
}

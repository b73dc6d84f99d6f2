using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeSignals情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeSignalsEntity
    {
        /// <summary>
        /// モータータイプ信号ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// 信号 を取得または設定します。
        /// </summary>
        public string SignalCode { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当信号名 を取得します。
        /// </summary>
        public string SignalName
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(SignalName) is the lookup key; renaming SignalName changes what the
                // lookup receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(SignalName));
            }
        }

        /// <summary>
        /// 信号名(日本語) を取得または設定します。
        /// </summary>
        public string SignalNameJA { get; set; }

        /// <summary>
        /// 信号名(英語) を取得または設定します。
        /// </summary>
        public string SignalNameEN { get; set; }

        /// <summary>
        /// 信号名(簡体字) を取得または設定します。
        /// </summary>
        public string SignalNameZH { get; set; }

        /// <summary>
        /// 信号名(韓国語) を取得または設定します。
        /// </summary>
        public string SignalNameKO { get; set; }
    }
}

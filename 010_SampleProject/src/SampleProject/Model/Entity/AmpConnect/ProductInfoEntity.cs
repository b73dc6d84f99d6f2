/*
 * Holds one product's descriptive data. Five text fields (Series, AcVolt, Control, Safety,
 * RegResistance) each have four settable copies with the suffixes EN, JA, KO and ZH, plus a
 * read-only property with the bare name. Each read-only property calls
 * LanguageSettings.GetEntityCulturizeValue with the entity itself and its own name, then casts the
 * result to string, while Alias, ProductNumber and MotorAmMax are plain single-language strings.
 */
using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.AmpConnect
{
    /// <summary>
    /// 製品情報
    /// </summary>
    public class ProductInfoEntity
    {
        /// <summary>別名型番</summary>
        public string Alias { get; set; }

        /// <summary>系列 文化設定から取得します</summary>
        public string Series
        {
            // Series has no setter, so assign the suffixed properties to change what it returns;
            // the value is looked up again on every read, with nothing cached.
            get
            {
                // nameof ties the key to the property name, so renaming Series changes the string
                // passed in; casting object to string throws InvalidCastException if the call
                // returns anything other than a string or null.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Series));
            }
        }

        /// <summary>系列（英語）</summary>
        public string SeriesEN { get; set; }

        /// <summary>系列（日本語）</summary>
        public string SeriesJA { get; set; }

        /// <summary>系列（韓国語）</summary>
        public string SeriesKO { get; set; }

        /// <summary>系列（中国語）</summary>
        public string SeriesZH { get; set; }

        /// <summary>型番</summary>
        public string ProductNumber { get; set; }

        /// <summary>交流電圧 文化設定から取得します</summary>
        public string AcVolt
        {
            get
            {
                // Uses the same lookup as Series, keyed by "AcVolt"; MotorAmMax below has no
                // language variants.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(AcVolt));
            }
        }

        /// <summary>交流電圧（英語）</summary>
        public string AcVoltEN { get; set; }

        /// <summary>交流電圧（日本語）</summary>
        public string AcVoltJA { get; set; }

        /// <summary>交流電圧（韓国語）</summary>
        public string AcVoltKO { get; set; }

        /// <summary>交流電圧（中国語）</summary>
        public string AcVoltZH { get; set; }

        /// <summary>制御 文化設定から取得します</summary>
        public string Control
        {
            get
            {
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Control));
            }
        }

        /// <summary>制御（英語）</summary>
        public string ControlEN { get; set; }

        /// <summary>制御（日本語）</summary>
        public string ControlJA { get; set; }

        /// <summary>制御（韓国語）</summary>
        public string ControlKO { get; set; }

        /// <summary>制御（中国語）</summary>
        public string ControlZH { get; set; }

        /// <summary>安全 文化設定から取得します</summary>
        public string Safety
        {
            get
            {
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Safety));
            }
        }

        /// <summary>安全（英語）</summary>
        public string SafetyEN { get; set; }

        /// <summary>安全（日本語）</summary>
        public string SafetyJA { get; set; }

        /// <summary>安全（韓国語）</summary>
        public string SafetyKO { get; set; }

        /// <summary>安全（中国語）</summary>
        public string SafetyZH { get; set; }

        /// <summary>回生抵抗 文化設定から取得します</summary>
        public string RegResistance
        {
            get
            {
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(RegResistance));
            }
        }

        /// <summary>回生抵抗（英語）</summary>
        public string RegResistanceEN { get; set; }

        /// <summary>回生抵抗（日本語）</summary>
        public string RegResistanceJA { get; set; }

        /// <summary>回生抵抗（韓国語）</summary>
        public string RegResistanceKO { get; set; }

        /// <summary>回生抵抗（中国語）</summary>
        public string RegResistanceZH { get; set; }

        /// <summary>モータ最大電流</summary>
        public string MotorAmMax { get; set; }
    }
}

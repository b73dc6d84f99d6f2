/*
 * Pairs an integer Code with a name and a unit, each stored as four language copies (EN, JA, KO,
 * ZH suffixes) and read through a getter that passes the entity and the property name to
 * LanguageSettings.GetEntityCulturizeValue and casts the result to string.
 */
using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.CommunicationSetting
{
    /// <summary>
    /// RTEX系コード
    /// </summary>
    public class RtexCodesEntity
    {
        /// <summary>コード</summary>
        public int Code { get; set; }

        /// <summary>名称 文化設定から取得します</summary>
        public string Name
        {
            get
            {
                // Name is read-only; set NameEN, NameJA, NameKO or NameZH to change what it
                // returns.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Name));
            }
        }

        /// <summary>名称（英語）</summary>
        public string NameEN { get; set; }

        /// <summary>名称（日本語）</summary>
        public string NameJA { get; set; }

        /// <summary>名称（韓国語）</summary>
        public string NameKO { get; set; }

        /// <summary>名称（中国語）</summary>
        public string NameZH { get; set; }

        /// <summary>単位 文化設定から取得します</summary>
        public string Unit
        {
            get
            {
                // The key is "Unit" through nameof; a non-string result makes the cast throw.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Unit));
            }
        }

        /// <summary>単位（日本語）</summary>
        public string UnitJA { get; set; }

        /// <summary>単位（英語）</summary>
        public string UnitEN { get; set; }

        /// <summary>単位（中国語）</summary>
        public string UnitZH { get; set; }

        /// <summary>単位（韓国語）</summary>
        public string UnitKO { get; set; }

    }
}

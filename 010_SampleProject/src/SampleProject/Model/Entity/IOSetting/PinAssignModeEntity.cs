/*
 * Names a pin-assignment mode by Id, with the name held in four language copies and read through a
 * computed Name getter.
 */
using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.IOSetting
{
    /// <summary>
    /// ピンアサインモ－ド
    /// </summary>
    public class PinAssignModeEntity
    {
        /// <summary>ID</summary>
        public int Id { get; set; }

        /// <summary>名称 文化設定から取得します</summary>
        public string Name
        {
            get
            {
                // Casts whatever LanguageSettings returns for "Name" to string, which throws if
                // the value is neither a string nor null.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Name));
            }
        }

        /// <summary>名称（日本語）</summary>
        public string NameJA { get; set; }

        /// <summary>名称（英語）</summary>
        public string NameEN { get; set; }

        /// <summary>名称（中国語）</summary>
        public string NameZH { get; set; }

        /// <summary>名称（韓国語）</summary>
        public string NameKO { get; set; }
    }
}

/*
 * Describes one encoder type by Id, Code, resolution in bits, single-turn position, type and
 * status, with a display name stored per language and resolved through
 * LanguageSettings.GetEntityCulturizeValue.
 */
using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.DeviceInformation
{
    /// <summary>
    /// エンコーダー情報
    /// </summary>
    public class EncoderEntity
    {
        /// <summary>ID</summary>
        public int Id { get; set; }

        /// <summary>コード</summary>
        public int Code { get; set; }

        /// <summary>名称 文化設定から取得します</summary>
        public string Name
        {
            get
            {
                // Passes this entity and the key "Name"; the getter has no backing field, so the
                // lookup runs on each read and only the suffixed properties can be assigned.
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

        /// <summary>最大分解能 bit</summary>
        public int Bit { get; set; }

        /// <summary>最大シングルターン位置</summary>
        public int SingleTurn { get; set; }

        /// <summary>種別</summary>
        public int Type { get; set; }

        /// <summary>ステータス
        /// 0: シリアル整合
        /// 1: Pulse整合
        /// </summary>
        public int Status { get; set; }

    }
}

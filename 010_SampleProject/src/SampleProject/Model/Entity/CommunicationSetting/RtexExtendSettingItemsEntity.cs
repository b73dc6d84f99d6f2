using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.CommunicationSetting
{
    /// <summary>
    /// RTEX拡張ステータス変更用処理構成情報
    /// </summary>
    public class RtexExtendSettingItemsEntity
    {
        /// <summary>ID</summary>
        public int Id { get; set; }

        /// <summary>項目ID</summary>
        public int ItemId { get; set; }

        /// <summary>名称 文化設定から取得します</summary>
        public string Name
        {
            // Language lookup by property name; renaming NameXX breaks the lookup.
            get
            {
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

        /// <summary>        パラメータID        </summary>
        public int ParameterId { get; set; }

        /// <summary>        パラメータ値        </summary>
        public int ParameterValue { get; set; }

        /// <summary>        関連パラメータID（条件）1        </summary>
        public int RelatedParameterId1 { get; set; }

        /// <summary>        関連パラメータ値（条件）1        </summary>
        public int RelatedParameterValue1 { get; set; }

        /// <summary>        関連パラメータID（条件）2        </summary>
        public int RelatedParameterId2 { get; set; }

        /// <summary>        関連パラメータ値（条件）2        </summary>
        public int RelatedParameterValue2 { get; set; }
    }
}

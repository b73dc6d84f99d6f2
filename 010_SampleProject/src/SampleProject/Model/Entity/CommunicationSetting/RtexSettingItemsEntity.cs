using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.CommunicationSetting
{
    /// <summary>
    /// RTEX拡張通信設定のUI定義情報
    /// </summary>
    public class RtexSettingItemsEntity
    {
        /// <summary>        Id        </summary>
        public int Id { get; set; }

        /// <summary>        パラメータコード        </summary>
        public int ParameterId { get; set; }
        /// <summary>        入力チェック 0：無し 1：有り        </summary>
        public int IsEnableInputCheck { get; set; }

        /// <summary>        有効になるRTEX設定条件        </summary>
        public int IsRtexExtendStatus { get; set; }

        /// <summary>        表示タイプ        </summary>
        public int Type { get; set; }

        /// <summary>メッセージ 文化設定から取得します</summary>
        public string Message
        {
            get
            {
                // Message uses the same lookup by property name, so MessageEN/JA/KO/ZH must keep
                // matching names.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(Message));
            }
        }

        /// <summary>メッセージ（英語）</summary>
        public string MessageEN { get; set; }

        /// <summary>メッセージ（日本語）</summary>
        public string MessageJA { get; set; }

        /// <summary>メッセージ（韓国語）</summary>
        public string MessageKO { get; set; }

        /// <summary>メッセージ（中国語）</summary>
        public string MessageZH { get; set; }

        /// <summary>        関連パラメータID（条件）1        </summary>
        public int RelatedParameterId1 { get; set; }

        /// <summary>        関連パラメータID（条件）2        </summary>
        public int RelatedParameterId2 { get; set; }

        /// <summary>        コードモード時の設定値妥当性に対応した場合:1、対応してない場合：0の設定必要        </summary>
        public int IsCodeMode { get; set; }
    }
}

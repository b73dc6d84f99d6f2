using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.TroubleShooting
{
    /// <summary>
    /// RtexComError情報を保持するエンティティです。
    /// </summary>
    public class RtexComErrorEntity
    {
        /// <summary>
        /// ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当RTEX通信Err情報(bit名) を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Name) is the lookup key. Unit in this class is a plain settable string,
                // not a culture-dependent value.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// RTEX通信Err情報(bit名)(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// RTEX通信Err情報(bit名)(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// RTEX通信Err情報(bit名)(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// RTEX通信Err情報(bit名)(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// サイズ を取得または設定します。
        /// </summary>
        public int Size { get; set; }

        /// <summary>
        /// 換算式 を取得または設定します。
        /// </summary>
        public double Scaling { get; set; }

        /// <summary>
        /// 単位系 を取得または設定します。
        /// </summary>
        public string Unit { get; set; }
    }
}

using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypePinAssignMode情報を保持するエンティティです。
    /// </summary>
    public class MotorTypePinAssignModeEntity
    {
        /// <summary>
        /// モータータイプピン割り当てモードID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// ピン割り当てモードID を取得または設定します。
        /// </summary>
        public int PinAssignModeId { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当項目名 を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Name) is the lookup key, so renaming Name changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// 項目名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 項目名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 項目名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 項目名(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }
    }
}

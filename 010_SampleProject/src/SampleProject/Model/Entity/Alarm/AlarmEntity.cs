using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Alarm
{
    /// <summary>
    /// アラームエンティティクラス
    /// </summary>
    public class AlarmEntity
    {
        /// <summary>
        /// アラームID
        /// </summary>
        public int AlarmId { get; set; }

        /// <summary>
        /// 名称
        /// </summary>
        public string Name => LanguageSettings.GetEntityCulturizeValue(this, "Name") as string;

        /// <summary>
        /// 名称（日本語）
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// 詳細説明（日本語）
        /// </summary>
        public string DetailJA { get; set; }

        /// <summary>
        /// 有効・無効
        /// </summary>
        public int IsEnable { get; set; }

        /// <summary>
        /// クリア可サポートソフト
        /// </summary>
        public int CanClear { get; set; }

        /// <summary>
        /// クリア可設定ソフト
        /// </summary>
        public int CanClearBySetting { get; set; }

        /// <summary>
        /// ビット値
        /// </summary>
        public int Bit { get; set; }

        /// <summary>
        /// 名称(英語)
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// 名称(中国語)
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 名称(朝鮮語)
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// 詳細説明
        /// </summary>
        public string Detail => LanguageSettings.GetEntityCulturizeValue(this, "Detail") as string;

        /// <summary>
        /// 詳細説明(英語)
        /// </summary>
        public string DetailEN { get; set; }

        /// <summary>
        /// 詳細説明(中国語)
        /// </summary>
        public string DetailZH { get; set; }

        /// <summary>
        /// 詳細説明(朝鮮語)
        /// </summary>
        public string DetailKO { get; set; }
    }
}

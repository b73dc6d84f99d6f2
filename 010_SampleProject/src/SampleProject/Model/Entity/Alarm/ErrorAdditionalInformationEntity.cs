using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Alarm
{
    /// <summary>
    /// エラー時追加情報エンティティクラス
    /// </summary>
    public class ErrorAdditionalInformationEntity
    {
        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// 名称
        /// </summary>
        public string Name => LanguageSettings.GetEntityCulturizeValue(this, "Name") as string;

        /// <summary>
        /// 名称（日本語）
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// サイズ
        /// </summary>
        public int Size { get; set; }

        /// <summary>
        /// スケーリング
        /// </summary>
        public double Scaling { get; set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit => LanguageSettings.GetEntityCulturizeValue(this, "Unit") as string;

        /// <summary>
        /// 単位（日本語）
        /// </summary>
        public string UnitJA { get; set; }

        /// <summary>
        /// メーカーモード対象
        /// </summary>
        public bool IsMakerMode { get; set; }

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
        /// 単位(英語)
        /// </summary>
        public string UnitEN { get; set; }

        /// <summary>
        /// 単位(中国語)
        /// </summary>
        public string UnitZH { get; set; }

        /// <summary>
        /// 単位(朝鮮語)
        /// </summary>
        public string UnitKO { get; set; }
        /// <summary>
        /// 表示順
        /// </summary>
        public int ViewOrder { get; set; }
    }
}

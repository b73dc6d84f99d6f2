using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Alarm
{
    /// <summary>
    /// 対応方法エンティティクラス
    /// </summary>
    public class SolutionsEntity
    {
        /// <summary>
        /// 対応方法ID
        /// </summary>
        public int SolutionId { get; set; }

        /// <summary>
        /// 対応方法詳細
        /// </summary>
        public string SolutionDetail => LanguageSettings.GetEntityCulturizeValue(this, "SolutionDetail") as string;

        /// <summary>
        /// 対応方法詳細（日本語）
        /// </summary>
        public string SolutionDetailJA { get; set; }

        /// <summary>
        /// アラームID
        /// </summary>
        public int AlarmId { get; set; }

        /// <summary>
        /// 表示ID
        /// </summary>
        public int ViewId { get; set; }

        /// <summary>
        /// パラメーター区分
        /// </summary>
        public int ParameterCategoryId { get; set; }

        /// <summary>
        /// 画像ファイル名
        /// </summary>
        public string ImageFileName { get; set; }

        /// <summary>
        /// 対応方法詳細(英語)
        /// </summary>
        public string SolutionDetailEN { get; set; }

        /// <summary>
        /// 対応方法詳細(中国語)
        /// </summary>
        public string SolutionDetailZH { get; set; }

        /// <summary>
        /// 対応方法詳細(朝鮮語)
        /// </summary>
        public string SolutionDetailKO { get; set; }
    }
}

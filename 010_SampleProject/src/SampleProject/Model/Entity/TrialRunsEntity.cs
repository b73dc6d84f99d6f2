using System;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// TrialRuns情報を保持するエンティティです。
    /// </summary>
    public class TrialRunsEntity
    {
        /// <summary>
        /// タイプ を取得または設定します。
        /// </summary>
        public int Type { get; set; }
        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int ParameterId { get; set; }
    }
}

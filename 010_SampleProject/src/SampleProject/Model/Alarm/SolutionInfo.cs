/*
 * Wraps one remedy row from SolutionsEntity. Only Solution has a setter, so its text can be
 * rewritten after construction, while the ids, view id, category and image name stay as read.
 */
using System.Collections.Generic;
using SampleProject.Model.Entity.Alarm;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// アラームの対処法（データベースの Solutions の行）
    /// </summary>
    public class SolutionInfo
    {
        public SolutionInfo(SolutionsEntity entity)
        {
            this.SolutionId = entity.SolutionId;
            this.AlarmId = entity.AlarmId;
            // The entity's SolutionDetail column becomes Solution here.
            this.Solution = entity.SolutionDetail;
            this.ViewId = entity.ViewId;
            this.ParameterCategoryId = entity.ParameterCategoryId;
            this.ImageFileName = entity.ImageFileName;
        }

        public int SolutionId { get; }
        public int AlarmId { get; }
        /// <summary>対処法の文（モータ種別で置き換えられる）</summary>
        public string Solution { get; set; }
        public int ViewId { get; }
        public int ParameterCategoryId { get; }
        public string ImageFileName { get; }
        /// <summary>対処法に関係するパラメータのID</summary>
        public List<int> ParameterIDList { get; } = new List<int>();
    }
}

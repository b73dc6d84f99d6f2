/*
 * Holds one cause of a motor not rotating: its number, item, related control mode and description,
 * built from a stored entity or copied from another instance.
 */
#region

using SampleProject.Model.Entity.TroubleShooting;

#endregion

namespace SampleProject.Model.TroubleShooting
{
    public class NoRotationCauseInfo
    {
        #region Constructor

        /// <summary>
        /// Entity fields are renamed on the way in: FactorId to No, Name to Item,
        /// RelatedControlMode to ControlMode, and Detail to Content.
        /// </summary>
        public NoRotationCauseInfo(NoRotationCauseInfoEntity entity)
        {
            No = entity.FactorId;
            Item = entity.Name;
            ControlMode = entity.RelatedControlMode;
            Content = entity.Detail;
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="source">コピー元</param>
        public NoRotationCauseInfo(NoRotationCauseInfo source)
        {
            No = source.No;
            Item = source.Item;
            ControlMode = source.ControlMode;
            Content = source.Content;
        }

        #endregion

        #region Property categories

        public int No { get; set; }
        public string Item { get; set; }
        public string ControlMode { get; set; }
        public string Content { get; set; }

        #endregion
    }
}

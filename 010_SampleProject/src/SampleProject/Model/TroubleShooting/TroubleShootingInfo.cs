/*
 * Groups four lists of troubleshooting results: no-rotation causes, life assessment, safety-check
 * errors and connection errors.
 */
#region

using System.Collections.Generic;

#endregion

namespace SampleProject.Model.TroubleShooting
{
    public class TroubleShootingInfo
    {
        /// <summary>
        /// All four lists start empty rather than null, so callers can add items without creating
        /// the lists first.
        /// </summary>
        public TroubleShootingInfo()
        {
            NoRotationCauseInfo = new List<NoRotationCauseInfo>();
            LifeAssessmentInfo = new List<LifeAssessmentInfo>();
            SafetyCheckErrorInfo = new List<SafetyCheckErrorInfo>();
            ConnectionErrorInfo = new List<ConnectionErrorInfo>();
        }

        #region ファイルから取り出す項目

        public List<NoRotationCauseInfo> NoRotationCauseInfo { get; set; }
        public List<LifeAssessmentInfo> LifeAssessmentInfo { get; set; }
        public List<SafetyCheckErrorInfo> SafetyCheckErrorInfo { get; set; }
        public List<ConnectionErrorInfo> ConnectionErrorInfo { get; set; }

        #endregion
    }
}

/*
 * Holds a trial run's type and parameter ID, taken from a stored TrialRunsEntity.
 */
#region

using SampleProject.Model.Entity;
using SampleProject.Types.Enums;

#endregion

namespace SampleProject.Model.TrialRun
{
    public class TrialParameter
    {
        #region Constructor

        public TrialParameter(TrialRunsEntity entity)
        {
            // entity.Type passes through a byte cast on its way to TrialParameterType.
            Type = (TrialParameterType) (byte) entity.Type;
            ParameterId = entity.ParameterId;
        }

        #endregion

        #region Property categories

        /// <summary>
        /// 種類
        /// </summary>
        public TrialParameterType Type { get; set; }

        /// <summary>
        /// パラメータID
        /// </summary>
        public int ParameterId { get; set; }

        #endregion
    }
}

/*
 * Carries the id of the parameter a remedy refers to, fixed at construction, for a handler that
 * moves to that parameter's page.
 */
using System;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// 関連パラメータのページへ移動する時のイベント引数
    /// </summary>
    public class SolutionParameterEventArgs : EventArgs
    {
        public SolutionParameterEventArgs(int solutionParameterId)
        {
            this.SolutionParameterId = solutionParameterId;
        }

        /// <summary>関連パラメータのID</summary>
        public int SolutionParameterId { get; }
    }
}

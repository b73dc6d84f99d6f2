/*
 * Models the JSON reply to an "analysis" call. It holds a method name plus a result with a status
 * string, per-trial analysis values, captured waves and an evaluation flag. The four Status
 * constants are the values the status string can be compared against; they carry no DataMember and
 * so never appear in the JSON.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace SampleProject.Model.Entity.Json
{

    [DataContract]
    public class ComAdjustRes
    {
        public const string StatusOk = "0.0.0";
        public const string StatusDone = "0.0.1";
        public const string StatusPreOperation = "0.0.3";
        public const string StatusPreOperationComp = "0.0.4";

        [DataMember(Name = "method")]
        public string Method { get; set; } = "analysis";

        /// <summary>
        /// The constructor creates Result so a new instance can have its fields set directly, but
        /// Conditions and Waves are still null. Serializers that skip constructors, as the
        /// DataContract serializers do, leave Result null if the JSON has no "result".
        /// </summary>
        public ComAdjustRes()
        {
            Result = new AdjustResult();
        }

        [DataMember(Name = "result")]
        public AdjustResult Result { get; set; }

        [DataContract]
        public class AdjustResult
        {
            [DataMember(Name = "status")]
            public string Status { get; set; }
            [DataMember(Name = "analysis_results")]
            public AdjustConditions Conditions { get; set; }
            [DataMember(Name = "waves")]
            public List<List<int>> Waves { get; set; }
            [DataMember(Name = "evaluation_operation_flag")]
            public bool EvaluationOperationFlag { get; set; }
        }

        [DataContract]
        public class AdjustConditions
        {
            [DataMember(Name = "trial_num")]
            public int TrialNumber { get; set; }
            /// <summary>
            /// Several JSON keys differ from the property names: current_tuning_time maps to
            /// TrialTime, motion_id to CondID and current_motion_num to DriveTimes.
            /// </summary>
            [DataMember(Name = "current_tuning_time")]
            public int TrialTime { get; set; }
            [DataMember(Name = "motion_id")]
            public int CondID { get; set; }
            [DataMember(Name = "evaluation_value")]
            public double EvaluationValue { get; set; }
            [DataMember(Name = "evaluation_start_time")]
            public double EvaluationStartTime { get; set; }
            [DataMember(Name = "current_motion_num")]
            public int DriveTimes { get; set; }
            [DataMember(Name = "best_evaluation_value")]
            public double BestEvaluationValue { get; set; }
            [DataMember(Name = "settling_time")]
            public double SettlingTime { get; set; }
            [DataMember(Name = "best_settling_time")]
            public double BestSettlingTime { get; set; }
            [DataMember(Name = "best_trial_num")]
            public int BestTrialNum { get; set; }
            [DataMember(Name = "not_best_trial_flag")]
            public bool NotBestTrialFlag { get; set; }
        }
    }
}

/*
 * Models the reply to "get_params": a status, wave measurement settings with a two-trigger setup,
 * a trial-run motion, candidate parameter ids and values, an evaluation flag and a maximum wait
 * time. The constructors in GetParamResponse, Measurement and Trigger create their nested objects
 * ahead of time, so a new instance can be filled without null checks, while TriggerSetting,
 * TrialRun and Params have no constructor. StatusOk is the value to compare Status against and is
 * not serialized.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace SampleProject.Model.Entity.Json
{

    [DataContract]
    public class ComGetParamsResp
    {
        public const string StatusOk = "0.0.0";

        [DataMember(Name = "method")]
        public string Method { get; set; } = "get_params";
        [DataMember(Name = "result")]
        public GetParamResponse Result { get; set; }

        /// <summary>
        /// Only Result is created here. GetParamResponse's constructor then builds Measurement,
        /// TrialRun and Params, and Measurement's constructor builds Target and Trigger, which in
        /// turn builds Trigger1 and Trigger2. Deserializers that bypass constructors leave each of
        /// these null when the JSON omits it.
        /// </summary>
        public ComGetParamsResp()
        {
            Result = new GetParamResponse();
        }

        [DataContract]
        public class GetParamResponse
        {
            public GetParamResponse()
            {
                Measurement = new Measurement();
                TrialRun = new TrialRun();
                Params = new Params();
            }
            /// <summary>
            /// "0.0.0"
            /// </summary>
            [DataMember(Name = "status")]
            public string Status { get; set; }
            /// <summary>
            /// The JSON key "wave_conditions" maps to Measurement; other renames in this class are
            /// signal_id_list to Target, distance to Step and pause to DwellTime.
            /// </summary>
            [DataMember(Name = "wave_conditions")]
            public Measurement Measurement { get; set; }
            [DataMember(Name = "trial_run")]
            public TrialRun TrialRun { get; set; }
            [DataMember(Name = "candidate_params")]
            public Params Params { get; set; }
            /// <summary>
            /// true : 評価値計算あり（計測失敗) 
            /// false : 前動作が終わっていな
            /// </summary>
            [DataMember(Name = "evaluation_operation_flag")]
            public bool EvaluationOperationFlag { get; set; }
            /// <summary>
            /// in second
            /// </summary>
            [DataMember(Name = "max_wait_time")]
            public int MaxWaitTime { get; set; }
        }

        [DataContract]
        public class Measurement
        {
            public Measurement()
            {
                Target = new List<int>();
                Trigger = new Trigger();
            }
            [DataMember(Name = "sampling_cycle")]
            public double SamplingCycle { get; set; }
            [DataMember(Name = "signal_id_list")]
            public List<int> Target { get; set; }
            [DataMember(Name = "trigger")]
            public Trigger Trigger { get; set; }
        }

        [DataContract]
        public class Trigger
        {
            public Trigger()
            {
                Trigger1 = new TriggerSetting();
                Trigger2 = new TriggerSetting();
            }
            [DataMember(Name = "triggered_condition")]
            public int Condition { get; set; }
            [DataMember(Name = "ratio")]
            public int Ratio { get; set; }
            [DataMember(Name = "trigger1")]
            public TriggerSetting Trigger1 { get; set; }
            [DataMember(Name = "trigger2")]
            public TriggerSetting Trigger2 { get; set; }
        }

        [DataContract]
        public class TriggerSetting
        {
            [DataMember(Name = "target")]
            public int Target { get; set; }
            [DataMember(Name = "level")]
            public int Level { get; set; }
            [DataMember(Name = "slope")]
            public int Slope { get; set; }
            [DataMember(Name = "filter")]
            public int Filter { get; set; }
        }

        [DataContract]
        public class TrialRun
        {
            [DataMember(Name = "pattern")]
            public int Pattern { get; set; }
            [DataMember(Name = "cycle")]
            public int Cycle { get; set; }
            [DataMember(Name = "distance")]
            public int Step { get; set; }
            [DataMember(Name = "velocity")]
            public int Velocity { get; set; }
            [DataMember(Name = "acceleration")]
            public int Acceleration { get; set; }
            [DataMember(Name = "pause")]
            public int DwellTime { get; set; }
        }

        [DataContract]
        public class Params
        {
            /// <summary>
            /// Params has no constructor or initializers, so IDs and Values both stay null until
            /// assigned or read from JSON.
            /// </summary>
            [DataMember(Name = "param_id_list")]
            public List<int> IDs { get; set; }
            /// <summary>
            /// Values are long, so a parameter value outside the int range still fits.
            /// </summary>
            [DataMember(Name = "param_value_list")]
            public List<long> Values { get; set; }
        }
    }
}

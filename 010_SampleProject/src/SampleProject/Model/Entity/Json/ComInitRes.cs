/*
 * Models the reply to an initialization call: a status string and, nested under the optimization
 * conditions and evaluation index, the calculated total number of motions.
 */
using System.Runtime.Serialization;

namespace SampleProject.Model.Entity.Json
{
    [DataContract]
    public class ComInitRes
    {
        /// <summary>
        /// STATUS_OK is a static property, not a const: it is never serialized, and unlike a const
        /// it cannot appear in a switch case label or an attribute argument.
        /// </summary>
        public static string STATUS_OK
        {
            get
            {
                return "0.0.0";

            }
        }


        [DataMember(Name = "method")]
        public string Method { get; set; }
        [DataMember(Name = "result")]
        public InitRes Result { get; set; }

        [DataContract]
        public class InitRes
        {
            [DataMember(Name = "status")]
            public string Status { get; set; }
            [DataMember(Name = "optimization_conditions")]
            public OptConditions Conditions { get; set; }
        }
        [DataContract]
        public class OptConditions
        {
            [DataMember(Name = "evaluation_index")]
            public EvalIndex Index { get; set; }
        }
        [DataContract]
        public class EvalIndex
        {
            [DataMember(Name = "calculated_total_motion_num")]
            public int MotionNum { get; set; }
        }
    }
}

/*
 * Builds the "get_params" request; a new instance serializes as
 * {"method":"get_params","query":{"get_params_conditions":{"status":"continue"}}}.
 */
using System.Runtime.Serialization;

namespace SampleProject.Model.Entity.Json
{

    [DataContract]
    public class ComGetParamsReq
    {
        [DataMember(Name = "method")]
        public string Method { get; set; } = "get_params";
        [DataMember(Name = "query")]
        public GetParamsQuery Query { get; set; }

        /// <summary>
        /// The constructor chain (this, then GetParamsQuery) creates every nested object, so a new
        /// request needs no further setup before serializing; only Status needs changing to send a
        /// value other than "continue".
        /// </summary>
        public ComGetParamsReq()
        {
            Query = new GetParamsQuery();
        }

        [DataContract]
        public class GetParamsQuery
        {
            public GetParamsQuery()
            {
                Condition = new GetParamsCond();
            }
            [DataMember(Name = "get_params_conditions")]
            public GetParamsCond Condition { get; set; }
        }

        [DataContract]
        public class GetParamsCond
        {
            [DataMember(Name = "status")]
            public string Status { get; set; } = "continue";
        }
    }
}

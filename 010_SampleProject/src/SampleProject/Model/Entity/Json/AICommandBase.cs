/*
 * Minimal JSON envelope carrying a "method" name and an untyped "result" payload.
 */
using System.Runtime.Serialization;

namespace SampleProject.Model.Entity.Json
{
    [DataContract]
    public class AICommandBase
    {
        [DataMember(Name = "method")]
        public string Method { get; set; }
        [DataMember(Name = "result")]
        public object Result { get; set; }
    }
}

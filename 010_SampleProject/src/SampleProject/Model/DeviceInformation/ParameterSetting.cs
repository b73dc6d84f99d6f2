/*
 * Serializable pair of a parameter ID and a value, with Equals comparing both fields.
 */
using System.Runtime.Serialization;

namespace SampleProject.Model.DeviceInformation
{
    /// <summary>
    /// ParamSettingクラスの概要説明です
    /// </summary>
    [DataContract(IsReference = true, Namespace = "http://schemas.datacontract.org/2004/07/SampleProject.Model")]
    [System.Serializable]
    public class ParameterSetting
    {
        /// <summary>
        /// パラメータID
        /// </summary>
        [DataMember]
        public int Id{ get; set; }

        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        [DataMember]
        public long Value { get; set; }

        public override bool Equals(object obj)
        {
            // The as cast gives null for null or for any other type, and such arguments compare
            // unequal.
            ParameterSetting tmp = obj as ParameterSetting;
            if (tmp != null)
            {
                // Two settings are equal only when both Id and Value match, for example Id 5 with
                // Value 10 against Id 5 with Value 10.
                if (Id != tmp.Id)
                    return false;
                if (Value != tmp.Value)
                    return false;
                return true;
            }
            return false;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}

/*
 * Holds a serializable favorite entry describing one parameter. It defines equality so that an
 * entry can be matched against another entry or directly against a Parameter.
 */
using System;
using System.Runtime.Serialization;

namespace SampleProject.Model.ParameterSettings
{
    [Serializable]
    public class FavoriteInfo
    {
        public FavoriteInfo(int id, string name, Types.Enums.RebootAttribute rebootAttribute, int fromBit, string unit, Types.Enums.InputTypes inputType, string message)
        {
            this.Id = id;
            this.Name = name;
            this.RebootAttribute = rebootAttribute;
            this.FromBit = fromBit;
            this.Unit = unit;
            this.InputType = inputType;
            this.Message = message;
        }

        [DataMember]
        public int Id { get; set; }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public Types.Enums.RebootAttribute RebootAttribute { get; set; }

        [DataMember]
        public int FromBit { get; set; }

        [DataMember]
        public string Unit { get; set; }

        [DataMember]
        public Types.Enums.InputTypes InputType { get; set; }

        /// <summary>
        /// The constructor overwrites this default with its message argument, which may be null.
        /// </summary>
        [DataMember]
        public string Message { get; set; } = string.Empty;

        public override bool Equals(object obj)
        {
            if (obj is FavoriteInfo favoriteInfo)
            {
                // Between two entries, all seven fields must match, Message included.
                return this.Id == favoriteInfo.Id
                    && this.Name == favoriteInfo.Name
                    && this.RebootAttribute == favoriteInfo.RebootAttribute
                    && this.FromBit == favoriteInfo.FromBit
                    && this.Unit == favoriteInfo.Unit
                    && this.InputType == favoriteInfo.InputType
                    && this.Message == favoriteInfo.Message;
            }
            // Against a Parameter, Message is left out and only the six shared fields are
            // compared; any other type, or null, is unequal.
            if (obj is Parameter parameter)
            {
                return this.Id == parameter.Id
                    && this.Name == parameter.Name
                    && this.RebootAttribute == parameter.RebootAttribute
                    && this.FromBit == parameter.FromBit
                    && this.Unit == parameter.Unit
                    && this.InputType == parameter.InputType;
            }
            return false;
        }
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}

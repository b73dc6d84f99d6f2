/*
 * A rule attached to a property-grid row. When the row whose Id matches Id changes its displayed
 * value, the owning row compares that value's text with DecisionValue and applies Action. The
 * values are set only here and by deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridItemの値が変更された時にチェックする条件値の構造体
    /// </summary>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridCondition
    {
        public enum ChangeActions
        {
            Visiblity,
            Enable,
        }

        [DataMember]
        public string Id { get; private set; }
        [DataMember]
        public object DecisionValue { get; private set; }
        [DataMember]
        public ChangeActions Action { get; private set; }


        public PropertyGridCondition(string id, object decisionValue, ChangeActions action)
        {
            this.Id = id;
            this.DecisionValue = decisionValue;
            this.Action = action;
        }
    }
}

/*
 * Holds one extended setting entry: an item id and name, the parameter it sets with a value, and
 * two related parameters with their values.
 */
namespace SampleProject.Model.CommunicationSetting
{
    public class RtexExtendSettingItem
    {
        public int ItemId { get; set; }
        public string Name { get; set; }
        public int ParameterId { get; set; }
        public int ParameterValue { get; set; }
        public int RelatedParameterId1 { get; set; }
        public int RelatedParameterValue1 { get; set; }
        public int RelatedParameterId2 { get; set; }
        public int RelatedParameterValue2 { get; set; }

    }
}

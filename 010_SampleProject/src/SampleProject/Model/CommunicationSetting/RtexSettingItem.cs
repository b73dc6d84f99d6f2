/*
 * Holds one setting row: its ids and type, flags for input checking, extended status and code
 * mode, a message, and two related parameter ids.
 */
namespace SampleProject.Model.CommunicationSetting
{
    public class RtexSettingItem
    {
        public int Id { get; set; }
        public int ParameterId { get; set; }
        public int Type { get; set; }
        public bool IsEnableInputCheck { get; set; }
        public bool IsRtexExtendStatus { get; set; }
        public bool IsCodeMode { get; set; }
        public string Message { get; set; }
        public int RelatedParameterId1 { get; set; }
        public int RelatedParameterId2 { get; set; }
    }
}

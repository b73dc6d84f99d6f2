/*
 * Declares three enums for view-model choice lists. Each member carries an EnumDisplayName
 * attribute whose key string differs from the member identifier, so the text shown for a member
 * comes from that key.
 */
namespace BlockEditor2.ViewModel
{
    // 速度のリスト。
    public enum Speeds
    {
        /// <summary>
        /// No member has an explicit value, so Speed00 is 0 and Speed15 is 15. Reordering or
        /// inserting members changes every stored numeric value after that point.
        /// </summary>
        [Attributes.EnumDisplayName("SpeedsItem00")] Speed00,
        [Attributes.EnumDisplayName("SpeedsItem01")] Speed01,
        [Attributes.EnumDisplayName("SpeedsItem02")] Speed02,
        [Attributes.EnumDisplayName("SpeedsItem03")] Speed03,
        [Attributes.EnumDisplayName("SpeedsItem04")] Speed04,
        [Attributes.EnumDisplayName("SpeedsItem05")] Speed05,
        [Attributes.EnumDisplayName("SpeedsItem06")] Speed06,
        [Attributes.EnumDisplayName("SpeedsItem07")] Speed07,
        [Attributes.EnumDisplayName("SpeedsItem08")] Speed08,
        [Attributes.EnumDisplayName("SpeedsItem09")] Speed09,
        [Attributes.EnumDisplayName("SpeedsItem10")] Speed10,
        [Attributes.EnumDisplayName("SpeedsItem11")] Speed11,
        [Attributes.EnumDisplayName("SpeedsItem12")] Speed12,
        [Attributes.EnumDisplayName("SpeedsItem13")] Speed13,
        [Attributes.EnumDisplayName("SpeedsItem14")] Speed14,
        [Attributes.EnumDisplayName("SpeedsItem15")] Speed15,
    }

    // 停止時の挙動のリスト。
    public enum StopModes
    {
        /// <summary>
        /// DecelerationStop is 0, so it is the value of any unset StopModes field or
        /// default(StopModes).
        /// </summary>
        [Attributes.EnumDisplayName("StopModeDecelerationStop")] DecelerationStop,
        [Attributes.EnumDisplayName("StopModeImmediatelyStop")] ImmediatelyStop,
    }

    // 時間の単位。
    public enum TimeUints
    {
        /// <summary>
        /// Numbering starts at zero despite the names, so TimeUint01 is 0 and TimeUint04 is 3.
        /// </summary>
        [Attributes.EnumDisplayName("TimeUintItem01")] TimeUint01,
        [Attributes.EnumDisplayName("TimeUintItem02")] TimeUint02,
        [Attributes.EnumDisplayName("TimeUintItem03")] TimeUint03,
        [Attributes.EnumDisplayName("TimeUintItem04")] TimeUint04,
    }
}

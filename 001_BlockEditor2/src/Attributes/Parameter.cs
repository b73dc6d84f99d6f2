/*
 * Turns option enum values into localized display text and back, and defines the option enums
 * whose members carry the resource keys for that text. GetLabel finds a value's field by name,
 * reads the key kept on its EnumDisplayNameAttribute and looks it up in a resource manager over
 * Properties.Resources. GetEnum walks an enum's fields and returns the first whose attribute
 * DisplayName equals a label. Unnamed values, untagged members and missing keys all yield the
 * unsupported-item text. Enum numbers are not always contiguous or zero-based (BlockCountsTo8
 * starts at 1, HomingMethods jumps from 4 to 0xF), so a value is not an index into its members.
 */
using System;
using System.Text;

namespace BlockEditor2.Attributes
{
    /// <summary>
    /// Marks an enum member with a resource key. The key is handed to the base attribute and also
    /// kept here, so GetLabel can resolve it without going through the base type. GetLabel only
    /// sees fields tagged with this exact type, whereas GetEnum accepts any attribute derived from
    /// the base.
    /// </summary>
    public class EnumDisplayNameAttribute : ConetCommon.Utilities.Attributes.EnumDisplayNameBaseAttribute
    {
        /// <summary>
        /// The resource key given at construction, e.g. "AnalogInputAI2" on AnalogInputs.AI2.
        /// GetLabel reads it from the first such attribute on the member's field and passes it to
        /// ResourceManager.GetString.
        /// </summary>
        private readonly string resourceKey;

        /// <summary>
        /// The same key goes to the base constructor and into resourceKey, so both lookup paths
        /// start from one string.
        /// </summary>
        public EnumDisplayNameAttribute(string key) : base(key)
        {
            resourceKey = key;
        }

        /// <summary>
        /// Resolves the display text for one enum value in three steps: member name, then the
        /// attribute on that member's field, then the resource string. For AnalogInputs.AI2 the
        /// name is "AI2", its attribute holds "AnalogInputAI2", and that key is looked up. For
        /// (AnalogInputs)5 there is no member, so the unsupported text is returned. A null value
        /// throws at GetType before any check.
        /// </summary>
        public static string GetLabel(Enum value)
        {
            // The runtime enum type is taken from the boxed value, so one method serves every enum
            // declared below.
            Type itemType = value.GetType();
            // Enum.GetName returns null when the number matches no member. An example is
            // (PinStates)1, which falls in the gap between HOLD = 0 and OFF = 2.
            string itemName = Enum.GetName(itemType, value);
            if (itemName == null)
            {
                // Undefined numbers stop here and never reach GetField, which would throw on a
                // null name.
                return Properties.Resources.BlockItemNameUnsupported;
            }
            // Reads only attributes declared directly on the member's field (inherit is false).
            // The returned array is created with the requested attribute type as its element type,
            // which is what lets the cast to EnumDisplayNameAttribute[] succeed.
            EnumDisplayNameAttribute[] ss = (EnumDisplayNameAttribute[])itemType.GetField(itemName).GetCustomAttributes(typeof(EnumDisplayNameAttribute), false);
            if (ss.Length == 0)
            {
                // A member without this attribute, or one carrying only another subclass of the
                // base attribute, is reported as unsupported rather than by its code name.
                return Properties.Resources.BlockItemNameUnsupported;
            }

            // Uses the first attribute's key. GetString returns null for a key missing from the
            // resources, and the ?? turns that into the unsupported text. When
            // Properties.Resources.Culture is null, ResourceManager uses the current UI culture.
            // GetResourceManager builds a fresh ResourceManager on every call.
            return ss[0].GetResourceManager().GetString(ss[0].resourceKey, Properties.Resources.Culture) ?? Properties.Resources.BlockItemNameUnsupported;
        }

        /// <summary>
        /// Reverse lookup from display text to member. The constraints admit any value type with
        /// those interfaces, not only enums; for a type without tagged fields the loop finds
        /// nothing and default is returned.
        /// </summary>
        public static T GetEnum<T>(string label) where T : struct, IComparable, IConvertible, IFormattable
        {
            // For an enum, GetFields() also yields the instance field that holds the underlying
            // value; it has no attribute and is skipped by the null check. Reflection does not
            // guarantee field order, so if two members carried the same display name, which one is
            // returned is not fixed.
            foreach (var field in typeof(T).GetFields())
            {
                // Matches the base attribute type, so EnumDisplayNameAttribute and any other
                // subclass are found. GetCustomAttribute throws AmbiguousMatchException if a field
                // carries more than one such attribute.
                ConetCommon.Utilities.Attributes.EnumDisplayNameBaseAttribute attribute = Attribute.GetCustomAttribute(field,
                    typeof(ConetCommon.Utilities.Attributes.EnumDisplayNameBaseAttribute)) as ConetCommon.Utilities.Attributes.EnumDisplayNameBaseAttribute;

                // Uses ordinal, case-sensitive string equality against DisplayName as the base
                // attribute provides it, so a label must match exactly. GetValue(null) reads the
                // static member's value, boxed, and the cast unboxes it as T.
                if (attribute != null && attribute.DisplayName == label)
                    return (T)field.GetValue(null);
            }

            // No match gives default(T), the value 0. For AccelerationTimes that is
            // AccelerationTime00, so an unknown label cannot be told apart from the first item;
            // for SignalSettings it is NoCompere. For BlockCountsTo8 and CompareOperators, 0 is
            // not a member, and passing that result to GetLabel yields the unsupported text.
            return default;
        }

        /// <summary>
        /// Supplies the resource source for the base attribute and for GetLabel. It returns a new
        /// ResourceManager over Properties.Resources on each call, with no caching here.
        /// </summary>
        public override System.Resources.ResourceManager GetResourceManager()
        {
            // ResourceManager(Type) takes its base name from the type's full name and loads from
            // that type's assembly, so every key named on the enum members below must exist in
            // that resource set.
            return new System.Resources.ResourceManager(typeof(Properties.Resources));
        }
    }
}
namespace BlockEditor2.ViewModel
{
    /// <summary>
    /// 加速時間列挙型定義.
    /// </summary>
    public enum AccelerationTimes : int
    {
        /// <summary>Acceleration time0</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem00")] AccelerationTime00 = 0,
        /// <summary>Acceleration time1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem01")] AccelerationTime01 = 1,
        /// <summary>Acceleration time2</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem02")] AccelerationTime02 = 2,
        /// <summary>Acceleration time3</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem03")] AccelerationTime03 = 3,
        /// <summary>Acceleration time4</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem04")] AccelerationTime04 = 4,
        /// <summary>Acceleration time5</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem05")] AccelerationTime05 = 5,
        /// <summary>Acceleration time6</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem06")] AccelerationTime06 = 6,
        /// <summary>Acceleration time7</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem07")] AccelerationTime07 = 7,
        /// <summary>Acceleration time8</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem08")] AccelerationTime08 = 8,
        /// <summary>Acceleration time9</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem09")] AccelerationTime09 = 9,
        /// <summary>Acceleration time10</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem10")] AccelerationTime10 = 10,
        /// <summary>Acceleration time11</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem11")] AccelerationTime11 = 11,
        /// <summary>Acceleration time12</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem12")] AccelerationTime12 = 12,
        /// <summary>Acceleration time13</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem13")] AccelerationTime13 = 13,
        /// <summary>Acceleration time14</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem14")] AccelerationTime14 = 14,
        /// <summary>Acceleration time15</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AccelerationTimesItem15")] AccelerationTime15 = 15
    }

    /// <summary>
    /// アナログ入力列挙型定義.
    /// </summary>
    public enum AnalogInputs : int
    {
        /// <summary>Analog input 1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AnalogInputAI1")] AI1 = 0,
        /// <summary>Analog input 2</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AnalogInputAI2")] AI2 = 1,
        /// <summary>Analog input 3</summary>
        [BlockEditor2.Attributes.EnumDisplayName("AnalogInputAI3")] AI3 = 2
    }


    /// <summary>
    /// ブロックカウント値(1~15)列挙型定義.
    /// </summary>
    public enum BlockCountsTo15 : int
    {
        /// <summary>N was 1.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item01")] BlockCountTo15_01 = 1,
        /// <summary>N was 2.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item02")] BlockCountTo15_02 = 2,
        /// <summary>N was 3.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item03")] BlockCountTo15_03 = 3,
        /// <summary>N was 4.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item04")] BlockCountTo15_04 = 4,
        /// <summary>N was 5.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item05")] BlockCountTo15_05 = 5,
        /// <summary>N was 6.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item06")] BlockCountTo15_06 = 6,
        /// <summary>N was 7.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item07")] BlockCountTo15_07 = 7,
        /// <summary>N was 8.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item08")] BlockCountTo15_08 = 8,
        /// <summary>N was 9.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item09")] BlockCountTo15_09 = 9,
        /// <summary>N was 10</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item10")] BlockCountTo15_10 = 10,
        /// <summary>N was 11</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item11")] BlockCountTo15_11 = 11,
        /// <summary>N was 12</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item12")] BlockCountTo15_12 = 12,
        /// <summary>N was 13</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item13")] BlockCountTo15_13 = 13,
        /// <summary>N was 14</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item14")] BlockCountTo15_14 = 14,
        /// <summary>N was 15</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo15Item15")] BlockCountTo15_15 = 15
    }


    /// <summary>
    /// ブロックカウント値(1~8)列挙型定義.
    /// </summary>
    public enum BlockCountsTo8 : int
    {
        /// <summary>N was 1.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item01")] BlockCountTo8_01 = 1,
        /// <summary>N was 2.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item02")] BlockCountTo8_02 = 2,
        /// <summary>N was 3.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item03")] BlockCountTo8_03 = 3,
        /// <summary>N was 4.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item04")] BlockCountTo8_04 = 4,
        /// <summary>N was 5.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item05")] BlockCountTo8_05 = 5,
        /// <summary>N was 6.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item06")] BlockCountTo8_06 = 6,
        /// <summary>N was 7.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item07")] BlockCountTo8_07 = 7,
        /// <summary>N was 8.</summary>
        [BlockEditor2.Attributes.EnumDisplayName("BlockCountTo8Item08")] BlockCountTo8_08 = 8
    }


    /// <summary>
    /// 比較オペレータ列挙型定義.
    /// </summary>
    public enum CompareOperators : int
    {
        /// <summary>＝</summary>
        [BlockEditor2.Attributes.EnumDisplayName("CompareOperatorEqual")] CommandPosition = 0xA,
        /// <summary>＞</summary>
        [BlockEditor2.Attributes.EnumDisplayName("CompareOperatorGreater")] ActualPosition = 0xB,
        /// <summary>＜</summary>
        [BlockEditor2.Attributes.EnumDisplayName("CompareOperatorSmaller")] PositionFollowingError = 0xC,
        /// <summary>≠</summary>
        [BlockEditor2.Attributes.EnumDisplayName("CompareOperatorNotEqual")] NotEqualTo = 0xD
    }

	/// <summary>
	/// Comparison operators numbered 0 to 2 instead of 0xA to 0xC, with no not-equal member. It
	/// reuses the first three display keys of CompareOperators, so both types show the same texts
	/// while the stored numbers differ: the greater-than entry is 0xB in CompareOperators but 1
	/// here. Casting a number between the two types therefore changes its meaning, and
	/// (CompareOperators73h)0xB names no member.
	/// </summary>
	public enum CompareOperators73h : int
	{
		/// <summary>＝</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareOperatorEqual")] CommandPosition = 0,
		/// <summary>＞</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareOperatorGreater")] ActualPosition = 1,
		/// <summary>＜</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareOperatorSmaller")] PositionFollowingError = 2	
	}

	/// <summary>
	/// 比較対象列挙型定義.
	/// </summary>
	public enum CompareTargets : int
	{
		/// <summary>指令位置</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetCommandPosition")] CommandPosition = 0,
		/// <summary>実位置</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetActualPosition")] ActualPosition = 1,
		/// <summary>位置偏差</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetPositionFollowingError")] PositionFollowingError = 2,
		/// <summary>指令速度</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetCommandSpeed")] CommandSpeed = 3,
		/// <summary>実速度</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetActualSpeed")] ActualSpeed = 4,
		/// <summary>指令トルク</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetCommandTorque")] CommandTorque = 5,
		/// <summary>タイムカウント</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetTimeCount")] TimeCount = 6,
		/// <summary>入力信号</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetInputSignal")] InputSignal = 7,
		/// <summary>出力信号</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetOutputSignal")] OutputSignal = 8,
		/// <summary>指令圧力</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetCommandPressure")] CommandPressure = 9,
		/// <summary>実圧力</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetActualPressure")] ActualPressure = 10,
		/// <summary>圧力偏差</summary>
		[BlockEditor2.Attributes.EnumDisplayName("CompareTargetPressureFollowingError")] PressureFollowingError = 11,

	}

	/// <summary>
	/// 条件式のタイプ列挙型定義.
	/// </summary>
	public enum ConditionTypes : int
    {
        /// <summary>判定</summary>
        [BlockEditor2.Attributes.EnumDisplayName("ConditionTypesJudgment")] Judgment = 0,
        /// <summary>WAIT TRUE</summary>
        [BlockEditor2.Attributes.EnumDisplayName("ConditionTypesWaitTrue")] WaitTrue = 1
    }

    /// <summary>
    /// コンティニューのタイプ列挙型定義.
    /// </summary>
    public enum Continues : int
    {
        /// <summary>Reset continue</summary>
        [BlockEditor2.Attributes.EnumDisplayName("ContinuesOFF")] OFF = 0,
        /// <summary>Continue</summary>
        [BlockEditor2.Attributes.EnumDisplayName("ContinuesON")] ON = 1
    }


    /// <summary>
    /// 減速時間列挙型定義.
    /// </summary>
    public enum DecelerationTimes : int
    {
        /// <summary>Deceleration time0</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem00")] DecelerationTime00 = 0,
        /// <summary>Deceleration time1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem01")] DecelerationTime01 = 1,
        /// <summary>Deceleration time2</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem02")] DecelerationTime02 = 2,
        /// <summary>Deceleration time3</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem03")] DecelerationTime03 = 3,
        /// <summary>Deceleration time4</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem04")] DecelerationTime04 = 4,
        /// <summary>Deceleration time5</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem05")] DecelerationTime05 = 5,
        /// <summary>Deceleration time6</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem06")] DecelerationTime06 = 6,
        /// <summary>Deceleration time7</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem07")] DecelerationTime07 = 7,
        /// <summary>Deceleration time8</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem08")] DecelerationTime08 = 8,
        /// <summary>Deceleration time9</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem09")] DecelerationTime09 = 9,
        /// <summary>Deceleration time10</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem10")] DecelerationTime10 = 10,
        /// <summary>Deceleration time11</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem11")] DecelerationTime11 = 11,
        /// <summary>Deceleration time12</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem12")] DecelerationTime12 = 12,
        /// <summary>Deceleration time13</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem13")] DecelerationTime13 = 13,
        /// <summary>Deceleration time14</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem14")] DecelerationTime14 = 14,
        /// <summary>Deceleration time15</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DecelerationTimesItem15")] DecelerationTime15 = 15
    }

    /// <summary>
    /// 減圧時間列挙型定義.
    /// </summary>
    public enum DepressureTimes : int
    {
        /// <summary>Depressure time0</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem00")] DepressureTime00 = 0,
        /// <summary>Depressure time1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem01")] DepressureTime01 = 1,
        /// <summary>Depressure time2</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem02")] DepressureTime02 = 2,
        /// <summary>Depressure time3</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem03")] DepressureTime03 = 3,
        /// <summary>Depressure time4</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem04")] DepressureTime04 = 4,
        /// <summary>Depressure time5</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem05")] DepressureTime05 = 5,
        /// <summary>Depressure time6</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem06")] DepressureTime06 = 6,
        /// <summary>Depressure time7</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem07")] DepressureTime07 = 7,
        /// <summary>Depressure time8</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem08")] DepressureTime08 = 8,
        /// <summary>Depressure time9</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem09")] DepressureTime09 = 9,
        /// <summary>Depressure time10</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem10")] DepressureTime10 = 10,
        /// <summary>Depressure time11</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem11")] DepressureTime11 = 11,
        /// <summary>Depressure time12</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem12")] DepressureTime12 = 12,
        /// <summary>Depressure time13</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem13")] DepressureTime13 = 13,
        /// <summary>Depressure time14</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem14")] DepressureTime14 = 14,
        /// <summary>Depressure time15</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DepressureTimesItem15")] DepressureTime15 = 15
    }

    /// <summary>
    /// 手動操作用の方向の定義.
    /// </summary>
    public enum Directions : int
    {
        /// <summary>Positive direction</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DirectionsPositive")] Positive = 0,
        /// <summary>Negative direction</summary>
        [BlockEditor2.Attributes.EnumDisplayName("DirectionsNegative")] Negative = 1
    }

    /// <summary>
    /// エントリ先定義.
    /// </summary>
    public enum EntryDestinations : int
    {
        /// <summary>ブロック制御用DB1_1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("EntryDestinationB_Ctrl1")] B_Ctrl1 = 1,
        /// <summary>ブロック制御用DB2_1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("EntryDestinationB_Ctrl2")] B_Ctrl2 = 2,
        /// <summary>ブロック制御用DB3_1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("EntryDestinationB_Ctrl3")] B_Ctrl3 = 3,
        /// <summary>ブロック制御用DB4_1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("EntryDestinationB_Ctrl4")] B_Ctrl4 = 4,
        /// <summary>ブロック制御用DB5_1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("EntryDestinationB_Ctrl5")] B_Ctrl5 = 5,
        /// <summary>ブロック制御用DB6_1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("EntryDestinationB_Ctrl6")] B_Ctrl6 = 6
    }

    /// <summary>
    /// 原点復帰モード列挙型定義.
    /// </summary>
    public enum HomingMethods : int
    {
        /// <summary>原点ありZ相認識</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingMethodHomeAndZphase")] HomeAndZphas = 1,
        /// <summary>原点認識あり</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingMethodHomeOnly")] HomeOnly = 2,
        /// <summary>Z相認識あり</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingMethodZphasOnly")] ZphasOnly = 3,
        /// <summary>Z相認識あり-ショートカット</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingMethodZphasShortcut")] ZphasShortcut = 4,
        /// <summary>実位置設定</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingMethodActualPosition")] ActualPosition = 0xF
    }

    /// <summary>
    /// ブロック制御-原点復帰モード-設定値列挙型定義.
    /// </summary>
    public enum Homings : int
    {
        /// <summary>サーチSpeed1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingSpeedHigh")] HomingSpeedHigh = 0,
        /// <summary>サーチSpeed2</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingSpeedLow")] HomingSpeedLow = 1,
        /// <summary>加速時間</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingAccelerationTime")] HomingAccelerationTime = 2,
        /// <summary>原点復帰の終了計画無効閾値</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HomingDisableSetting")] HomingDisableSetting = 3
    }

    /// <summary>
    /// ブロック制御-制御機能-使用方法列挙型定義.
    /// </summary>
    public enum HowUses : int
    {
        /// <summary>デクリメント</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HowUseDecrement")] Decrement = 0,
        /// <summary>待ち時間</summary>
        [BlockEditor2.Attributes.EnumDisplayName("HowUseWaitTimer")] WaitTimer = 1
    }

    /// <summary>
    /// モニタ設定列挙型定義.
    /// </summary>
    public enum MonitorSettings : int
    {
        /// <summary>ﾎｰﾙﾄﾞ</summary>
        [BlockEditor2.Attributes.EnumDisplayName("MonitorStateHOLD")] HOLD = 0,
        /// <summary>ｽﾄｯﾌﾟ(OFF)</summary>
        [BlockEditor2.Attributes.EnumDisplayName("MonitorStateSTOP_OFF")] STOP_OFF = 1,
        /// <summary>ｽﾄｯﾌﾟ(ﾎｰﾙﾄﾞ)</summary>
        [BlockEditor2.Attributes.EnumDisplayName("MonitorStateSTOP_HOLD")] STOP_HOLD = 2,
        /// <summary>運転中</summary>
        [BlockEditor2.Attributes.EnumDisplayName("MonitorStateSTART")] START = 3
    }

    /// <summary>
    /// ピンセッティングの状態定義.
    /// </summary>
    public enum PinStates : int
    {
        /// <summary>PIN_STATE_HOLD</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PinStateHOLD")] HOLD = 0,
        /// <summary>PIN_STATE_OFF</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PinStateOFF")] OFF = 2,
        /// <summary>PIN_STATE_ON</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PinStateON")] ON = 3
    }

    /// <summary>
    /// 加圧時間列挙型定義.
    /// </summary>
    public enum PressureTimes : int
    {
        /// <summary>Pressure time0</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem00")] PressureTime00 = 0,
        /// <summary>Pressure time1</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem01")] PressureTime01 = 1,
        /// <summary>Pressure time2</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem02")] PressureTime02 = 2,
        /// <summary>Pressure time3</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem03")] PressureTime03 = 3,
        /// <summary>Pressure time4</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem04")] PressureTime04 = 4,
        /// <summary>Pressure time5</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem05")] PressureTime05 = 5,
        /// <summary>Pressure time6</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem06")] PressureTime06 = 6,
        /// <summary>Pressure time7</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem07")] PressureTime07 = 7,
        /// <summary>Pressure time8</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem08")] PressureTime08 = 8,
        /// <summary>Pressure time9</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem09")] PressureTime09 = 9,
        /// <summary>Pressure time10</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem10")] PressureTime10 = 10,
        /// <summary>Pressure time11</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem11")] PressureTime11 = 11,
        /// <summary>Pressure time12</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem12")] PressureTime12 = 12,
        /// <summary>Pressure time13</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem13")] PressureTime13 = 13,
        /// <summary>Pressure time14</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem14")] PressureTime14 = 14,
        /// <summary>Pressure time15</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PressureTimesItem15")] PressureTime15 = 15
    }

    /// <summary>
    /// 前回条件式列挙型定義.
    /// </summary>
    public enum PreviousLosicalOperations : int
    {
        /// <summary>前回条件式との論理演算-AND</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PreviousLosicalOperationAND")] AND = 0,
        /// <summary>前回条件式との論理演算-OR</summary>
        [BlockEditor2.Attributes.EnumDisplayName("PreviousLosicalOperationOR")] OR = 1
    }

    /// <summary>
    /// 割込通知の条件列挙型定義.
    /// </summary>
    public enum RunTypes : int
    {
        /// <summary>非同期</summary>
        [BlockEditor2.Attributes.EnumDisplayName("RunTypesAsync")] Async = 0,
        /// <summary>同期</summary>
        [BlockEditor2.Attributes.EnumDisplayName("RunTypesSync")] Sync = 1
    }

    /// <summary>
    /// 自己保持列挙型定義.
    /// </summary>
    public enum SelfLosicals : int
    {
        /// <summary>自己保持-保持</summary>
        [BlockEditor2.Attributes.EnumDisplayName("SelfLosicalKEEP")] KEEP = 0,
        /// <summary>自己保持-転送</summary>
        [BlockEditor2.Attributes.EnumDisplayName("SelfLosicalTURN")] TURN = 1
    }

    /// <summary>
    /// 入出力判定設定列挙型定義.
    /// </summary>
    public enum SignalSettings : int
    {
        /// <summary>値[1]始動信号として比較</summary>
        [BlockEditor2.Attributes.EnumDisplayName("SignalSettingON")] ON = 65537,
        /// <summary>値[0]停止信号として比較</summary>
        [BlockEditor2.Attributes.EnumDisplayName("SignalSettingOFF")] OFF = 65536,
        /// <summary>値[65535]比較(判定)しない</summary>
        [BlockEditor2.Attributes.EnumDisplayName("SignalSettingNoCompere")] NoCompere = 0
    }
}

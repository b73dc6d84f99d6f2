/*
 * Holds four sets of lookup tables for an AI tuning step. Each table maps a tuning-rule enum to a
 * function. Target checks decide from the amp's display parameters whether a parameter takes part
 * in tuning. Initial-value functions pick the starting value, and range functions return a (first,
 * second, RangeConditions) triple for the search window. Limitation functions turn a flat list of
 * longs into bound pairs. Callers look up a function by enum and pass a tuple holding the AI
 * settings row, the amp and the parameter. Gain-relative rules read the product's gain table
 * through GetGainValue or LookupRigiditValue, and the class keeps no state of its own.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Device;
using SampleProject.Types.Enums;

namespace SampleProject.Model.AITuning
{
    /// <summary>
    /// Stateless and static; every function reads its inputs from the passed tuple, the amp's first
    /// child's DisplayParameters and the gain table held by the manager singleton, and writes
    /// nothing back.
    /// </summary>
    public static class ParamTuneAdjust
    {
        /// <summary>
        /// Expression-bodied property, so each read builds a fresh dictionary; changes a caller
        /// makes to the returned instance are not seen by later reads. Each function receives (amp,
        /// parameter) and returns whether that parameter is an adjustment target for the given
        /// check kind. An enum value missing here makes the indexer throw KeyNotFoundException.
        /// </summary>
        public static Dictionary<AiTuningCheckType, Func<Tuple<ServoAmp, Parameter>, bool>> AdjustTargetCheckTypeFuncs =>
            new Dictionary<AiTuningCheckType, Func<Tuple<ServoAmp, Parameter>, bool>>
            {
                { AiTuningCheckType.CheckType0, AdjustTargetCheckType0 },
                { AiTuningCheckType.CheckType1, AdjustTargetCheckType1 },
                { AiTuningCheckType.CheckType2, AdjustTargetCheckType2 },
                { AiTuningCheckType.CheckType3, AdjustTargetCheckType3 },
                { AiTuningCheckType.CheckType4, AdjustTargetCheckType4 },
                { AiTuningCheckType.CheckType5, AdjustTargetCheckType5 },
                { AiTuningCheckType.CheckType6, AdjustTargetCheckType6 },
                { AiTuningCheckType.CheckType7, AdjustTargetCheckType7 },
                { AiTuningCheckType.CheckType8, AdjustTargetCheckType8 },
                { AiTuningCheckType.CheckType9, AdjustTargetCheckType9 },
                { AiTuningCheckType.CheckType10, AdjustTargetCheckType10 },
                { AiTuningCheckType.CheckType11, AdjustTargetCheckType11 },
                { AiTuningCheckType.CheckType12, AdjustTargetCheckType12 },
                { AiTuningCheckType.CheckType13, AdjustTargetCheckType13 },
                { AiTuningCheckType.CheckType14, AdjustTargetCheckType14 },
                { AiTuningCheckType.CheckType15, AdjustTargetCheckType15 },
                { AiTuningCheckType.CheckType16, AdjustTargetCheckType16 },
                { AiTuningCheckType.CheckType17, AdjustTargetCheckType17 },
                { AiTuningCheckType.CheckType18, AdjustTargetCheckType18 },
            };

        /// <summary>
        /// Maps each initial-value kind to a function taking (settings, amp, parameter) and
        /// returning the starting value as a long. Like the other tables, a new dictionary is built
        /// on every access. Several entries return a percentage of a gain-table value rather than a
        /// raw parameter value.
        /// </summary>
        public static Dictionary<AiTuningAdjustInitialType, Func<Tuple<AiParameterSettings, ServoAmp, Parameter>, long>> AdjustInitialTypeFuncs =>
            new Dictionary<AiTuningAdjustInitialType, Func<Tuple<AiParameterSettings, ServoAmp, Parameter>, long>>
            {
                { AiTuningAdjustInitialType.InitType0, AdjustInitialType0 },
                { AiTuningAdjustInitialType.InitType1, AdjustInitialType1 },
                { AiTuningAdjustInitialType.InitType2, AdjustInitialType2 },
                { AiTuningAdjustInitialType.InitType3, AdjustInitialType3 },
                { AiTuningAdjustInitialType.InitType4, AdjustInitialType4 },
                { AiTuningAdjustInitialType.InitType5, AdjustInitialType5 },
                { AiTuningAdjustInitialType.InitType6, AdjustInitialType6 },
                { AiTuningAdjustInitialType.InitType7, AdjustInitialType7 },
                { AiTuningAdjustInitialType.InitType8, AdjustInitialType8 },
                { AiTuningAdjustInitialType.InitType9, AdjustInitialType9 },
                { AiTuningAdjustInitialType.InitType10, AdjustInitialType10 },
                { AiTuningAdjustInitialType.InitType11, AdjustInitialType11 },
                { AiTuningAdjustInitialType.InitType12, AdjustInitialType12 },
                { AiTuningAdjustInitialType.InitType13, AdjustInitialType13 },
                { AiTuningAdjustInitialType.InitType14, AdjustInitialType14 },
                { AiTuningAdjustInitialType.InitType15, AdjustInitialType15 },
            };

        /// <summary>
        /// Maps each range kind to a function returning a triple. The functions fill the first two
        /// longs from the current value, the settings' AdjustRangeValues or the gain table, and the
        /// RangeConditions tag says which branch produced them. Branch-free kinds report
        /// NoConditional, and branching kinds report UseCondition_1, _2 or _3.
        /// </summary>
        public static Dictionary<AiTuningAdjustRangeType, Func<Tuple<AiParameterSettings, ServoAmp, Parameter>, Tuple<long, long, RangeConditions>>> AdjustRangeTypeFuncs =>
            new Dictionary<AiTuningAdjustRangeType, Func<Tuple<AiParameterSettings, ServoAmp, Parameter>, Tuple<long, long, RangeConditions>>>
            {
                { AiTuningAdjustRangeType.RangeType0, AdjustRangeType0 },
                { AiTuningAdjustRangeType.RangeType1, AdjustRangeType1 },
                { AiTuningAdjustRangeType.RangeType2, AdjustRangeType2 },
                { AiTuningAdjustRangeType.RangeType3, AdjustRangeType3 },
                { AiTuningAdjustRangeType.RangeType4, AdjustRangeType4 },
                { AiTuningAdjustRangeType.RangeType5, AdjustRangeType5 },
                { AiTuningAdjustRangeType.RangeType6, AdjustRangeType6 },
                { AiTuningAdjustRangeType.RangeType7, AdjustRangeType7 },
                { AiTuningAdjustRangeType.RangeType8, AdjustRangeType8 },
                { AiTuningAdjustRangeType.RangeType9, AdjustRangeType9 },
                { AiTuningAdjustRangeType.RangeType10, AdjustRangeType10 },
                { AiTuningAdjustRangeType.RangeType11, AdjustRangeType11 },
                { AiTuningAdjustRangeType.RangeType12, AdjustRangeType12 },
                { AiTuningAdjustRangeType.RangeType13, AdjustRangeType13 },
                { AiTuningAdjustRangeType.RangeType14, AdjustRangeType14 },
                { AiTuningAdjustRangeType.RangeType15, AdjustRangeType15 },
                { AiTuningAdjustRangeType.RangeType16, AdjustRangeType16 },
                { AiTuningAdjustRangeType.RangeType17, AdjustRangeType17 },
                { AiTuningAdjustRangeType.RangeType18, AdjustRangeType18 },
                { AiTuningAdjustRangeType.RangeType19, AdjustRangeType19 },
                { AiTuningAdjustRangeType.RangeType20, AdjustRangeType20 },
                { AiTuningAdjustRangeType.RangeType21, AdjustRangeType21 },
                { AiTuningAdjustRangeType.RangeType22, AdjustRangeType22 },
                { AiTuningAdjustRangeType.RangeType23, AdjustRangeType23 },
                { AiTuningAdjustRangeType.RangeType24, AdjustRangeType24 },
            };

        /// <summary>
        /// Maps each limitation kind to a function that turns a flat list of longs into (low, high)
        /// pairs. No ignores the list, Normal uses the first pair and NormalPlus pairs up every two
        /// entries.
        /// </summary>
        public static Dictionary<AiTuningAdjustRangeLimitationType, Func<List<long>, List<Tuple<long, long>>>> AdjustRangeLimitationTypeFuncs =>
            new Dictionary<AiTuningAdjustRangeLimitationType, Func<List<long>, List<Tuple<long, long>>>>
            {
                { AiTuningAdjustRangeLimitationType.No, AdjustRangeLimitationType0 },
                { AiTuningAdjustRangeLimitationType.Normal, AdjustRangeLimitationType1 },
                { AiTuningAdjustRangeLimitationType.NormalPlus, AdjustRangeLimitationType2 },
            };

        /// <summary>
        /// Returns one column of the gain-table row whose Rtat (for Pr0_27) or Stiffness (any other
        /// setting) equals rigiditValue. The result is -1 when the product has no table, no row
        /// matches, or gainType has no arm. Every call in this class passes Pr0_27, so only the
        /// Rtat match is exercised here.
        /// </summary>
        private static long GetGainValue(ServoAmp amp, long rigiditValue, RigiditSettings rigiditType, GainItems gainType)
        {
            // The table is chosen by the amp's ProductNo, so two amps of the same product read the
            // same rows.
            var gainData = PanatermManager.Instance.GetGainTable(amp.ProductNo);
            if (gainData == null) return -1;

            // Picks the first row whose key column equals rigiditValue. If duplicate keys exist,
            // the earlier row in table order wins.
            var gainRecord = rigiditType switch
            {
                RigiditSettings.Pr0_27 => gainData.Where(x => x.Rtat == rigiditValue)?.FirstOrDefault(),
                _ => gainData.Where(x => x.Stiffness == rigiditValue)?.FirstOrDefault(),
            };

            if (gainRecord == null) return -1;

            // Plain column projection. Adding a GainItems member without an arm here makes it fall
            // to the -1 default.
            return gainType switch
            {
                GainItems.Rtat => gainRecord.Rtat,
                GainItems.Stiffness => gainRecord.Stiffness,
                GainItems.FirstLoopGain => gainRecord.FirstLoopGain,
                GainItems.SpeedLoopGain => gainRecord.SpeedLoopGain,
                GainItems.VelocityIntegration => gainRecord.VelocityIntegration,
                GainItems.TorqueFilter => gainRecord.TorqueFilter,
                GainItems.SecondPositionLoopGain => gainRecord.SecondPositionLoopGain,
                GainItems.SecondVelocityLoopGain => gainRecord.SecondVelocityLoopGain,
                GainItems.SecondVelocityLoopIntegrationTimeConstant => gainRecord.SecondVelocityLoopIntegrationTimeConstant,
                GainItems.SecondTorqueFilterTimeConstant => gainRecord.SecondTorqueFilterTimeConstant,
                GainItems.LoadChangeCompensationFilter => gainRecord.LoadChangeCompensationFilter,
                GainItems.Stan_PositionalCommandSmoothingFilterLow => gainRecord.Stan_PositionalCommandSmoothingFilterLow,
                GainItems.Stan_PositionalCommandSmoothingFilterHigh => gainRecord.Stan_PositionalCommandSmoothingFilterHigh,
                GainItems.Stan_TuningFilter => gainRecord.Stan_TuningFilter,
                GainItems.Stan_LoadChangeCompensationFilter => gainRecord.Stan_LoadChangeCompensationFilter,
                GainItems.Sync_TuningFilter => gainRecord.Sync_TuningFilter,
                GainItems.Sync_LoadChangeCompensationFilter => gainRecord.Sync_LoadChangeCompensationFilter,
                GainItems.Sync_FirstLoopGain => gainRecord.Sync_FirstLoopGain,
                GainItems.Sync_LoadChangeCompensationFilterRt6 => gainRecord.Sync_LoadChangeCompensationFilterRt6,
                GainItems.TorqueCompensationFrequencLow => gainRecord.TorqueCompensationFrequencLow,
                GainItems.TorqueCompensationFrequencHigh => gainRecord.TorqueCompensationFrequencHigh,
                _ => -1
            };
        }

        /// <summary>
        /// Finds the highest Rtat (or Stiffness) whose row satisfies comparison. It keeps rows with
        /// a non-negative key, sorts them descending and takes the first match, and returns 0 when
        /// there is no table or no row matches. For example, with Rtat 0..3 having SpeedLoopGain
        /// 10, 20, 30, 40 and a test of SpeedLoopGain &lt;= 25, rows 1 and 0 pass, and 1 is
        /// returned.
        /// </summary>
        private static long LookupRigiditValue(
            ServoAmp amp,
            Func<GainTable, bool> comparison,
            RigiditSettings rigiditType)
        {
            var gainData = PanatermManager.Instance.GetGainTable(amp.ProductNo);
            if (gainData == null) return 0;

            // Descending order is what makes FirstOrDefault yield the largest qualifying key;
            // sorting ascending would return the smallest instead.
            return rigiditType switch
            {
                RigiditSettings.Pr0_27 =>
                    gainData.Where(x => x.Rtat >= 0)
                          .OrderByDescending(x => x.Rtat)
                          .FirstOrDefault(comparison)?.Rtat ?? 0,

                _ =>
                    gainData.Where(x => x.Stiffness >= 0)
                          .OrderByDescending(x => x.Stiffness)
                          .FirstOrDefault(comparison)?.Stiffness ?? 0
            };
        }

        /// <summary>
        /// CheckType0 never selects the parameter and CheckType1 always does, independent of the
        /// amp's settings.
        /// </summary>
        private static bool AdjustTargetCheckType0(Tuple<ServoAmp, Parameter> data) => false;

        private static bool AdjustTargetCheckType1(Tuple<ServoAmp, Parameter> data) => true;

        /// <summary>
        /// Target only when the display entry with Assrotment 1 and No 13 is nonzero. The lookup
        /// goes through Childs[0], so the amp must have at least one child holding that entry.
        /// </summary>
        private static bool AdjustTargetCheckType2(Tuple<ServoAmp, Parameter> data) =>
            data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 13).Value != 0;

        /// <summary>
        /// Target when bit 0x02 of entry (2, 38) is clear. AdjustInitialType10 and
        /// AdjustRangeType23 test the same bit to choose between a gain-relative value and a fixed
        /// 100.
        /// </summary>
        private static bool AdjustTargetCheckType3(Tuple<ServoAmp, Parameter> data) =>
            (data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 38).Value & 0x02) == 0;

        /// <summary>
        /// Entry (2, 13) is read as the control mode throughout this class. This check passes for
        /// modes 0x00, 0x03 or 0x07 when entry (2, 14) is at least 0x05, since !(x &lt; 0x05) is
        /// the same as x &gt;= 0x05.
        /// </summary>
        private static bool AdjustTargetCheckType4(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var commandPulseMultiplyingFactor = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 14).Value;

            return (ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07) &&
                   !(commandPulseMultiplyingFactor < 0x05);
        }

        /// <summary>
        /// Same mode set as CheckType4, but the threshold test is on entry (2, 16) instead of (2,
        /// 14).
        /// </summary>
        private static bool AdjustTargetCheckType5(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var commandPulseSubtractAddExceedAmountNumber = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 16).Value;

            return (ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07) &&
                   !(commandPulseSubtractAddExceedAmountNumber < 0x05);
        }

        /// <summary>
        /// Narrower mode set (0x03 or 0x07 only) with entry (2, 18) at least 0x05. CheckType16
        /// applies the identical test, and AdjustRangeType19/20 widen the window under the same
        /// condition.
        /// </summary>
        private static bool AdjustTargetCheckType6(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var connectedMotorSetting = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 18).Value;

            return (ctrlMode == 0x03 || ctrlMode == 0x07) &&
                   !(connectedMotorSetting < 0x05);
        }

        /// <summary>
        /// Passes only in mode 0x03 with entry (2, 20) at least 0x05. This matches CheckType17 and
        /// the widening condition of AdjustRangeType17/18.
        /// </summary>
        private static bool AdjustTargetCheckType7(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var synchronizationParameterSelection = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 20).Value;

            return ctrlMode == 0x03 &&
                   !(synchronizationParameterSelection < 0x05);
        }

        /// <summary>
        /// CheckType8 and CheckType9 are exact complements on bit 0x4000 of entry (6, 47). For any
        /// amp exactly one of them is true, e.g. a value of 0x4001 passes 9 and fails 8.
        /// </summary>
        private static bool AdjustTargetCheckType8(Tuple<ServoAmp, Parameter> data) =>
            (data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 47).Value & 0x4000) == 0;

        private static bool AdjustTargetCheckType9(Tuple<ServoAmp, Parameter> data) =>
            (data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 47).Value & 0x4000) != 0;

        /// <summary>
        /// The only check that looks at the tuned parameter itself rather than the amp: it passes
        /// when its current Value is at least 0x064 (100).
        /// </summary>
        private static bool AdjustTargetCheckType10(Tuple<ServoAmp, Parameter> data) =>
            data.Item2.Value >= 0x064;

        /// <summary>
        /// Target when entry (6, 50) is nonzero.
        /// </summary>
        private static bool AdjustTargetCheckType11(Tuple<ServoAmp, Parameter> data) =>
            data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 50).Value != 0;

        /// <summary>
        /// Modes 0x04, 0x05 and 0x06 form the second mode group used here and in AdjustInitialType9
        /// and AdjustRangeType21/22. This check requires entry (6, 61) to be at least 0x05.
        /// </summary>
        private static bool AdjustTargetCheckType12(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var frictionDisturbanceTorqueCompensationGain = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 61).Value;

            return (ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06) &&
                   frictionDisturbanceTorqueCompensationGain >= 0x05;
        }

        /// <summary>
        /// Same mode group as CheckType12, with the threshold applied to entry (6, 63).
        /// </summary>
        private static bool AdjustTargetCheckType13(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var inertiaRatio = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 63).Value;

            return (ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06) &&
                   inertiaRatio >= 0x05;
        }

        /// <summary>
        /// Same mode group, threshold on entry (6, 66).
        /// </summary>
        private static bool AdjustTargetCheckType14(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var frictionTorque = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 66).Value;

            return (ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06) &&
                   frictionTorque >= 0x05;
        }

        /// <summary>
        /// Same mode group, threshold on entry (6, 68).
        /// </summary>
        private static bool AdjustTargetCheckType15(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var viscousFriction = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 68).Value;

            return (ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06) &&
                   viscousFriction >= 0x05;
        }

        /// <summary>
        /// Identical condition to CheckType6: mode 0x03 or 0x07 and entry (2, 18) at least 0x05.
        /// </summary>
        private static bool AdjustTargetCheckType16(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var connectedMotorSetting = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 18).Value;

            return (ctrlMode == 0x03 || ctrlMode == 0x07) &&
                   !(connectedMotorSetting < 0x05);
        }

        /// <summary>
        /// Identical condition to CheckType7: mode 0x03 and entry (2, 20) at least 0x05.
        /// </summary>
        private static bool AdjustTargetCheckType17(Tuple<ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var synchronizationParameterSelection = data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 20).Value;

            return ctrlMode == 0x03 &&
                   !(synchronizationParameterSelection < 0x05);
        }

        /// <summary>
        /// Target when bit 0x02 of entry (6, 10) is set.
        /// </summary>
        private static bool AdjustTargetCheckType18(Tuple<ServoAmp, Parameter> data) =>
            (data.Item1.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 10).Value & 0x02) != 0;

        /// <summary>
        /// Starts from the first configured initial value in the settings row; AdjustInitialValues
        /// must have at least one element.
        /// </summary>
        private static long AdjustInitialType0(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
            => data.Item1.AdjustInitialValues[0];

        /// <summary>
        /// Starts from the parameter's own current value unchanged.
        /// </summary>
        private static long AdjustInitialType1(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
            => data.Item3.Value;

        /// <summary>
        /// Expresses entry (1, 0) as a floored percentage of the FirstLoopGain column for the
        /// current Rtat setting, read from entry (0, 27). The decimal cast keeps the division from
        /// truncating as integer math would. For example, 480 against a table value of 320 gives
        /// 480 / 320 * 100 = 150.
        /// </summary>
        private static long AdjustInitialType2(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var positionLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 0).Value;
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;

            var firstLoopGain = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.FirstLoopGain);

            return (long)Math.Floor((decimal)positionLoopGain / firstLoopGain * 100m);
        }

        /// <summary>
        /// Same percentage scheme as AdjustInitialType2, here entry (1, 2) against the
        /// VelocityIntegration column. For example, 30 over 20 yields 150.
        /// </summary>
        private static long AdjustInitialType3(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var velocityLoopIntegrationTimeConstant = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 2).Value;
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;

            var velocityIntegration = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.VelocityIntegration);

            return (long)Math.Floor((decimal)velocityLoopIntegrationTimeConstant / velocityIntegration * 100m);
        }

        /// <summary>
        /// Percentage of entry (1, 5) against FirstLoopGain for the current Rtat. It uses the same
        /// column as AdjustInitialType2 but a different source entry.
        /// </summary>
        private static long AdjustInitialType4(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var velocityLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 5).Value;
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;

            var firstLoopGain = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.FirstLoopGain);

            return (long)Math.Floor((decimal)velocityLoopGain / firstLoopGain * 100m);
        }

        /// <summary>
        /// Percentage of entry (1, 6) against the SpeedLoopGain column. For example, 250 over 1000
        /// gives floor(25.0) = 25.
        /// </summary>
        private static long AdjustInitialType5(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var positionLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 6).Value;
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;

            var speedLoopGain = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.SpeedLoopGain);

            return (long)Math.Floor((decimal)positionLoopGain / speedLoopGain * 100m);
        }

        /// <summary>
        /// Percentage of entry (1, 7) against VelocityIntegration, mirroring AdjustInitialType3 for
        /// a different source entry.
        /// </summary>
        private static long AdjustInitialType6(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var velocityLoopIntegrationTimeConstant = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 7).Value;
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;

            var velocityIntegration = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.VelocityIntegration);

            return (long)Math.Floor((decimal)velocityLoopIntegrationTimeConstant / velocityIntegration * 100m);
        }

        /// <summary>
        /// Returns the fixed value 0x07 when entry (1, 15) is 0x00, 0x01 or 0x04; any other setting
        /// keeps the parameter's current value.
        /// </summary>
        private static long AdjustInitialType7(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var rtatSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 15).Value;

            if (rtatSetting == 0x00 || rtatSetting == 0x01 || rtatSetting == 0x04)
            {
                return 0x07;
            }

            return data.Item3.Value;
        }

        /// <summary>
        /// Only in modes 0x00, 0x03 and 0x07 can this return 0. It does so when the entry whose Id
        /// equals AdjustInitialValues[0] is below 0x05. Every other path returns the current value,
        /// so e.g. mode 0x04 keeps Value regardless of that entry.
        /// </summary>
        private static long AdjustInitialType8(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;

            if (ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07)
            {
                // The Id lookup happens only inside this mode branch, so the settings' first
                // initial value is used as an entry Id, not as a number.
                var positionLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustInitialValues[0]).Value;

                if (positionLoopGain < 0x05)
                {
                    return 0x00;
                }

                return data.Item3.Value;
            }

            return data.Item3.Value;
        }

        /// <summary>
        /// Mirror of AdjustInitialType8 for the 0x04/0x05/0x06 mode group. The Id-based lookup on
        /// the next line runs before the mode test, so the entry named by AdjustInitialValues[0] is
        /// read even when the mode branch is not taken.
        /// </summary>
        private static long AdjustInitialType9(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var positionLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustInitialValues[0]).Value;

            if (ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06)
            {
                if (positionLoopGain < 0x05)
                {
                    return 0x00;
                }

                return data.Item3.Value;
            }

            return data.Item3.Value;
        }

        /// <summary>
        /// When bit 0x02 of entry (2, 38) is clear, it returns entry (6, 48) as a floored
        /// percentage of Stan_TuningFilter for the current Rtat. When the bit is set, it returns
        /// 100. AdjustRangeType23 pairs with this by giving the range 100..101 in the set-bit case.
        /// </summary>
        private static long AdjustInitialType10(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;
            var followUpCommandTuningSelection = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 38).Value;
            var followUpCommandTuningFrequency = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 48).Value;

            if ((followUpCommandTuningSelection & 0x02) == 0) // 有効にしない場合
            {
                var stan_TuningFilter = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.Stan_TuningFilter);

                // For example, a frequency of 90 against a table value of 60 gives floor(150.0) =
                // 150.
                return (long)Math.Floor((decimal)followUpCommandTuningFrequency / stan_TuningFilter * 100m);
            }

            return 100;
        }

        /// <summary>
        /// When bit 0x04 of entry (2, 45) is clear, entry (6, 7) is scaled by ten (e.g. 35 becomes
        /// 350); otherwise the current value is kept.
        /// </summary>
        private static long AdjustInitialType11(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var adaptiveCharacteristicDetector = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 45).Value;
            var customTunePulsation = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 7).Value;

            if ((adaptiveCharacteristicDetector & 0x04) == 0)
            {
                return customTunePulsation * 10;
            }

            return data.Item3.Value;
        }

        /// <summary>
        /// Same bit test as AdjustInitialType11, but the value scaled by ten comes from the entry
        /// whose Id equals AdjustInitialValues[0]. That lookup runs before the bit test, on every
        /// call.
        /// </summary>
        private static long AdjustInitialType12(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var adaptiveCharacteristicDetector = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 45).Value;
            var customTuneFrequency = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustInitialValues[0]).Value;

            if ((adaptiveCharacteristicDetector & 0x04) == 0)
            {
                return customTuneFrequency * 10;
            }

            return data.Item3.Value;
        }

        /// <summary>
        /// Entry (6, 24) as a floored percentage of Stan_LoadChangeCompensationFilter for the
        /// current Rtat from entry (0, 27).
        /// </summary>
        private static long AdjustInitialType13(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var rigidityRatio = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 24).Value;
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;

            var stan_LoadChangeCompensationFilter = GetGainValue(data.Item2, rtatSettingValue, RigiditSettings.Pr0_27, GainItems.Stan_LoadChangeCompensationFilter);

            return (long)Math.Floor((decimal)rigidityRatio / stan_LoadChangeCompensationFilter * 100m);
        }

        /// <summary>
        /// Returns the highest Rtat whose SpeedLoopGain does not exceed entry (1, 1), or 0 when
        /// none qualifies. For example, with entry 25 and table gains 10, 20, 30, 40 for Rtat 0..3,
        /// the result is 1.
        /// </summary>
        private static long AdjustInitialType14(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var velocityLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 1).Value;

            var rtat = LookupRigiditValue(data.Item2, x => x.SpeedLoopGain <= velocityLoopGain, RigiditSettings.Pr0_27);

            return rtat;
        }

        /// <summary>
        /// Picks the highest Rtat whose smoothing-filter column is at least entry (2, 22), then
        /// caps the result at 0x2A. The column used is Low when entry (0, 2) is 0x01, and High
        /// otherwise. If no row qualifies the result is 0.
        /// </summary>
        private static long AdjustInitialType15(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var rtatSettingValue = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 2).Value;
            var positionCommandAccelerationError = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 22).Value;

            var rtat = LookupRigiditValue(data.Item2, (x) =>
            {
                // The column choice is made per row inside the predicate, but it depends only on
                // entry (0, 2), so all rows are compared through the same column.
                var positionCommandSmoothingFilter = (rtatSettingValue == 0x01) ? x.Stan_PositionalCommandSmoothingFilterLow : x.Stan_PositionalCommandSmoothingFilterHigh;

                return positionCommandSmoothingFilter >= positionCommandAccelerationError;
            }, RigiditSettings.Pr0_27);

            // Clamp applied after the lookup: a found Rtat of 50 becomes 0x2A, while 30 passes
            // through unchanged.
            rtat = (rtat > 0x2A) ? 0x2A : rtat;

            return rtat;
        }

        /// <summary>
        /// Uses the parameter's own Min and Max as the window, with no condition.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType0(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            return new Tuple<long, long, RangeConditions>(data.Item3.Min, data.Item3.Max, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Takes the window straight from AdjustRangeValues[0] and [1]; the settings row must
        /// supply at least two values.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType1(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            return new Tuple<long, long, RangeConditions>(data.Item1.AdjustRangeValues[0], data.Item1.AdjustRangeValues[1], RangeConditions.NoConditional);
        }

        /// <summary>
        /// Window relative to the current value: [0] below and [1] above. For example, Value 100
        /// with values 10 and 20 gives (90, 120).
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType2(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var min = data.Item3.Value - data.Item1.AdjustRangeValues[0];
            var max = data.Item3.Value + data.Item1.AdjustRangeValues[1];

            return new Tuple<long, long, RangeConditions>(min, max, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Window as floored percentages of the current value. For example, Value 200 with 80 and
        /// 120 gives (160, 240). Decimal arithmetic avoids integer truncation before the floor.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType3(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var min = (long)Math.Floor((decimal)data.Item3.Value * data.Item1.AdjustRangeValues[0] / 100m);
            var max = (long)Math.Floor((decimal)data.Item3.Value * data.Item1.AdjustRangeValues[1] / 100m);

            return new Tuple<long, long, RangeConditions>(min, max, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Item1 receives floor(Value * 0.5). Item2 receives the larger of entry (1, 106) and
        /// floor(pi * entry (1, 1) / FirstLoopGain * 100), computed in double. For example, 480
        /// against 320 gives 471.2, floored to 471. With entry (1, 106) at 300, Item2 is 471, and
        /// Value 1000 gives Item1 500.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType4(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            const double value1 = Math.PI;
            var value2 = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 106).Value;
            var positionLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 1).Value;
            var rtatSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;
            var firstLoopGain = GetGainValue(data.Item2, rtatSetting, RigiditSettings.Pr0_27, GainItems.FirstLoopGain);
            var value3 = value1 * positionLoopGain / firstLoopGain * 100;
            var max = (long)Math.Floor(data.Item3.Value * 0.5);
            var min = Math.Max(value2, (long)Math.Floor(value3));

            return new Tuple<long, long, RangeConditions>(max, min, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Same layout as AdjustRangeType4, but the pi-scaled ratio uses entry (1, 6), and Item2 is
        /// the larger of that and the parameter's current value.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType5(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            const double value1 = Math.PI;
            var value2 = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 6).Value;
            var rtatSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;
            var firstLoopGain = GetGainValue(data.Item2, rtatSetting, RigiditSettings.Pr0_27, GainItems.FirstLoopGain);
            var value3 = value1 * value2 / firstLoopGain * 100;
            var max = (long)Math.Floor(data.Item3.Value * 0.5);
            var min = Math.Max(data.Item3.Value, (long)Math.Floor(value3));
            return new Tuple<long, long, RangeConditions>(max, min, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Item1 is the smaller of the current value and floor(1 / (entry (1, 1) * pi * 0.00001) /
        /// VelocityIntegration * 100). Item2 is floor(entry (1, 107) * 1.5). For example, 500 gives
        /// 1 / 0.0157080 = 63.66. Dividing by 20 gives 3.183, and times 100 that is 318, so Value
        /// 400 yields Item1 318.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType6(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var velocityLoopGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 1).Value;
            var rtatSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;
            var torqueFilter = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 107).Value;
            var velocityIntegration = GetGainValue(data.Item2, rtatSetting, RigiditSettings.Pr0_27, GainItems.VelocityIntegration);
            var value = 1m / (velocityLoopGain * 3.14159265358979m * 0.00001m) / velocityIntegration * 100;
            var max = Math.Min(data.Item3.Value, (long)Math.Floor(value));
            var min = (long)Math.Floor(torqueFilter * 1.5m);
            return new Tuple<long, long, RangeConditions>(max, min, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Same pi formula as AdjustRangeType6 but driven by entry (1, 6). Item1 is capped by the
        /// current value, and Item2 is floor(Value * 1.5), e.g. 300 gives 450.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType7(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var torqueFilter = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 1 && x.No == 6).Value;
            var rtatSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27).Value;
            var velocityIntegration = GetGainValue(data.Item2, rtatSetting, RigiditSettings.Pr0_27, GainItems.VelocityIntegration);
            var value = 1m / (torqueFilter * 3.14159265358979m * 0.00001m) / velocityIntegration * 100;
            var max = Math.Min(data.Item3.Value, (long)Math.Floor(value));
            var min = (long)Math.Floor(data.Item3.Value * 1.5m);
            return new Tuple<long, long, RangeConditions>(max, min, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Lower bound fixed at 0. The upper bound is the larger of entry (2, 22) times 30 and
        /// entry (6, 5); for example, 10 and 200 give max(300, 200) = 300.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType8(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            var positionCommandAccelerationError = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 22).Value;
            var refZCmpTime = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 6 && x.No == 5).Value;
            var max = Math.Max(positionCommandAccelerationError * 30, refZCmpTime);
            return new Tuple<long, long, RangeConditions>(0, max, RangeConditions.NoConditional);
        }

        /// <summary>
        /// Two-way choice on the threshold AdjustRangeValues[0], so the row needs at least four
        /// values. With values [50, 80, 60, 120], Value 30 gives (30, 80, UseCondition_1) and Value
        /// 70 gives (60, 120, UseCondition_2).
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType9(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            // Strict less-than: a value equal to the threshold takes the second branch.
            if (data.Item3.Value < data.Item1.AdjustRangeValues[0])
            {
                min = data.Item3.Value;
                max = data.Item1.AdjustRangeValues[1];
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item1.AdjustRangeValues[2];
                max = data.Item1.AdjustRangeValues[3];
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Three-way choice needing six range values. Below [0] it uses (Value, [1]), and above [2]
        /// it uses ([5], Value). Otherwise it uses ([3], [4]), tagged UseCondition_1, _3 and _2
        /// respectively.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType10(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            // The below-[0] test runs first, so if [0] is greater than [2], a value satisfying
            // both tests still takes UseCondition_1.
            if (data.Item3.Value < data.Item1.AdjustRangeValues[0])
            {
                min = data.Item3.Value;
                max = data.Item1.AdjustRangeValues[1];
                condition = RangeConditions.UseCondition_1;
            }
            else if (data.Item3.Value > data.Item1.AdjustRangeValues[2])
            {
                min = data.Item1.AdjustRangeValues[5];
                max = data.Item3.Value;
                condition = RangeConditions.UseCondition_3;
            }
            else
            {
                min = data.Item1.AdjustRangeValues[3];
                max = data.Item1.AdjustRangeValues[4];
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// An exact match with [0] gives the fixed window ([1], [2]); any other value gets [3]% and
        /// [4]% of Value.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType11(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            if (data.Item3.Value == data.Item1.AdjustRangeValues[0])
            {
                min = data.Item1.AdjustRangeValues[1];
                max = data.Item1.AdjustRangeValues[2];
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                // Long integer arithmetic truncates toward zero here instead of flooring through
                // decimal. For example, 151 * 50 / 100 = 75. The product Value * percent is formed
                // before dividing.
                min = data.Item3.Value * data.Item1.AdjustRangeValues[3] / 100;
                max = data.Item3.Value * data.Item1.AdjustRangeValues[4] / 100;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// AdjustRangeValues[0] is used as an entry Id, not a bound. If that entry is zero, the
        /// window is the fixed ([1], [2]); otherwise it is [3]% and [4]% of the current value, with
        /// the same integer truncation as AdjustRangeType11.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType12(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var customTuneFrequency = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustRangeValues[0]).Value;
            if (customTuneFrequency == 0)
            {
                min = data.Item1.AdjustRangeValues[1];
                max = data.Item1.AdjustRangeValues[2];
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value * data.Item1.AdjustRangeValues[3] / 100;
                max = data.Item3.Value * data.Item1.AdjustRangeValues[4] / 100;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// In modes 0x00, 0x03 or 0x07 with entry (2, 14) at least 0x05, the window is Value plus
        /// or minus AdjustRangeValues[0]. Otherwise it collapses to Value plus or minus 1. The
        /// condition matches AdjustTargetCheckType4.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType13(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var syncMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 14).Value;
            if ((ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07) && syncMode >= 0x05)
            {
                min = data.Item3.Value - data.Item1.AdjustRangeValues[0];
                max = data.Item3.Value + data.Item1.AdjustRangeValues[0];
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Same as AdjustRangeType13 except the threshold entry is (2, 16), matching
        /// AdjustTargetCheckType5.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType14(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var syncMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 16).Value;
            if ((ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07) && syncMode >= 0x05)
            {
                min = data.Item3.Value - data.Item1.AdjustRangeValues[0];
                max = data.Item3.Value + data.Item1.AdjustRangeValues[0];
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// AdjustRangeValues[0] and [1] name entries by Id. In the same mode group, with the first
        /// of those entries at least 0x05, the window is (10 minus entry (2, 14), floor(second
        /// entry * 1.2)). Otherwise it is Value plus or minus 1.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType15(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            // Keeps the entry objects rather than their values, so .Value is read only where each
            // is used.
            var encoderOutputPulse = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 14);
            var positionCommandSmoothingFilter = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustRangeValues[0]);
            var followUpGainMultiplyingFactor = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustRangeValues[1]);
            if ((ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07) && positionCommandSmoothingFilter.Value >= 0x05)
            {
                min = 10 - encoderOutputPulse.Value;
                // For example, a factor entry of 25 gives floor(30.0) = 30, and an entry (2, 14)
                // of 3 gives a lower value of 7.
                max = (long)Math.Floor(followUpGainMultiplyingFactor.Value * 1.2m);
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Same mode test, with an Id-selected entry at least 0x05, widens to 80%..120% of the
        /// current value (e.g. 250 gives 200..300). Otherwise the window is plus or minus 1.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType16(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var positionCommandSmoothingFilter = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustRangeValues[0]).Value;
            if ((ctrlMode == 0x00 || ctrlMode == 0x03 || ctrlMode == 0x07) && positionCommandSmoothingFilter >= 0x05)
            {
                min = (long)Math.Floor(data.Item3.Value * 0.8m);
                max = (long)Math.Floor(data.Item3.Value * 1.2m);
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Mode 0x03 with entry (2, 20) at least 0x05 allows plus or minus 100 around the current
        /// value, else plus or minus 1. AdjustRangeType18 uses the same test with plus or minus
        /// 300.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType17(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var synchronizationParameterSelection = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 20).Value;
            if (ctrlMode == 0x03 && synchronizationParameterSelection >= 0x05)
            {
                min = data.Item3.Value - 100;
                max = data.Item3.Value + 100;
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Same condition as AdjustRangeType17 but a plus or minus 300 window, e.g. 1000 gives
        /// 700..1300.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType18(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var synchronizationParameterSelection = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 20).Value;
            if (ctrlMode == 0x03 && synchronizationParameterSelection >= 0x05)
            {
                min = data.Item3.Value - 300;
                max = data.Item3.Value + 300;
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Modes 0x03 or 0x07 with entry (2, 18) at least 0x05 give plus or minus 100, otherwise
        /// plus or minus 1. It follows the same condition as AdjustTargetCheckType6.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType19(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var connectedMotorSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 18).Value;
            if ((ctrlMode == 0x03 || ctrlMode == 0x07) && connectedMotorSetting >= 0x05)
            {
                min = data.Item3.Value - 100;
                max = data.Item3.Value + 100;
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Same condition as AdjustRangeType19 with a plus or minus 300 window.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType20(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var connectedMotorSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 18).Value;
            if ((ctrlMode == 0x03 || ctrlMode == 0x07) && connectedMotorSetting >= 0x05)
            {
                min = data.Item3.Value - 300;
                max = data.Item3.Value + 300;
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Second mode group (0x04, 0x05, 0x06) with the entry whose Id is AdjustRangeValues[0] at
        /// least 0x05 gives plus or minus 300. Otherwise the window is plus or minus 1.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType21(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var frictionDisturbanceTorqueCompensationGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustRangeValues[0]).Value;
            if ((ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06) && frictionDisturbanceTorqueCompensationGain >= 0x05)
            {
                min = data.Item3.Value - 300;
                max = data.Item3.Value + 300;
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Same condition as AdjustRangeType21, but the wide window is 80%..120% of the current
        /// value instead of a fixed offset.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType22(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var ctrlMode = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 13).Value;
            var frictionDisturbanceTorqueCompensationGain = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == data.Item1.AdjustRangeValues[0]).Value;
            if ((ctrlMode == 0x04 || ctrlMode == 0x05 || ctrlMode == 0x06) && frictionDisturbanceTorqueCompensationGain >= 0x05)
            {
                min = (long)Math.Floor(data.Item3.Value * 0.8m);
                max = (long)Math.Floor(data.Item3.Value * 1.2m);
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = data.Item3.Value - 1;
                max = data.Item3.Value + 1;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// When bit 0x02 of entry (2, 38) is clear, the window is 50%..150% of the current value,
        /// e.g. 200 gives 100..300. When it is set, the fixed 100..101 is used, matching the 100
        /// that AdjustInitialType10 returns in that case.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType23(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var followUpCommandTuningSelection = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 38).Value;
            if ((followUpCommandTuningSelection & 0x02) == 0)
            {
                min = (long)Math.Floor(data.Item3.Value * 0.5m);
                max = (long)Math.Floor(data.Item3.Value * 1.5m);
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = 100;
                max = 101;
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// If entry (5, 48) is zero, the window is 0..floor(TorqueFilter * 1.5), with TorqueFilter
        /// taken from the gain table for the current Rtat. Otherwise it is 50%..150% of the current
        /// value, e.g. 300 gives 150..450.
        /// </summary>
        private static Tuple<long, long, RangeConditions> AdjustRangeType24(Tuple<AiParameterSettings, ServoAmp, Parameter> data)
        {
            long min = 0, max = 0;
            RangeConditions condition = RangeConditions.NoConditional;
            var notchFilter = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 5 && x.No == 48).Value;
            // Unlike the other lookups, a missing (0, 27) entry falls back to 0 here, so the
            // gain-table row with Rtat 0 is used.
            var rtatSetting = data.Item2.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 0 && x.No == 27)?.Value ?? 0;
            if (notchFilter == 0x00)
            {
                var torqueFilter = GetGainValue(data.Item2, rtatSetting, RigiditSettings.Pr0_27, GainItems.TorqueFilter);

                min = 0;
                max = (long)Math.Floor(torqueFilter * 1.5m);
                condition = RangeConditions.UseCondition_1;
            }
            else
            {
                min = (long)Math.Floor(data.Item3.Value * 0.5m);
                max = (long)Math.Floor(data.Item3.Value * 1.5m);
                condition = RangeConditions.UseCondition_2;
            }
            return new Tuple<long, long, RangeConditions>(min, max, condition);
        }

        /// <summary>
        /// Ignores the input and returns one pair spanning the full long range, so no value is
        /// excluded.
        /// </summary>
        private static List<Tuple<long, long>> AdjustRangeLimitationType0(List<long> values)
        {
            return new List<Tuple<long, long>> { new Tuple<long, long>(long.MinValue, long.MaxValue)};
        }

        /// <summary>
        /// Uses only the first two values as one (low, high) pair; any extra entries are ignored,
        /// and fewer than two yields an empty list.
        /// </summary>
        private static List<Tuple<long, long>> AdjustRangeLimitationType1(List<long> values)
        {
            if (values.Count < 2)
            {
                return new List<Tuple<long, long>>();
            }
            return new List<Tuple<long, long>> { new Tuple<long, long>(values[0], values[1]) };
        }

        /// <summary>
        /// Pairs consecutive entries, e.g. [1, 2, 5, 8] gives (1, 2) and (5, 8). Lists with fewer
        /// than four values return an empty list rather than a single pair.
        /// </summary>
        private static List<Tuple<long, long>> AdjustRangeLimitationType2(List<long> values)
        {
            var returnValues = new List<Tuple<long, long>>();
            if (values.Count < 4)
            {
                return returnValues;
            }
            // Steps by two, reading i and i + 1, so the list length is expected to be even.
            for (int i = 0; i < values.Count; i += 2)
            {
                var tmpValues = new Tuple<long, long>(values[i], values[i + 1]);
                returnValues.Add(tmpValues);
            }
            return returnValues;
        }
    }
}

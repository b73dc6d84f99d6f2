/*
 * Translates drive recorder settings between a DriveRecorderWaveGraphicParameter object and 28
 * numeric device parameters keyed by the ids 11000000 to 11027000. In the Revert direction,
 * GetParameterData fetches the product's parameter list and runs one RevertPr11_xx method per id
 * in DrcTargetPrmIds order. Each method builds a long from the object's fields, or copies the
 * stored value for ids the object does not model. In the Convert direction, callers look up
 * ConvertPr11_xx through ConvertToWaveGraphicParameter and pass a (value, object) tuple; the
 * method writes the unpacked fields into the object. Several ids pack four 8-bit fields into one
 * 32-bit value, and the trigger ids depend on IsSimple, IsTriggerAll and the alarm flags.
 */
using SampleProject.Model.WaveGraphic;
using SampleProject.Types;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.DriveRecorder
{
    /// <summary>
    /// Keeps no per-call state: both lookup properties build new dictionaries on every read, and
    /// each Revert or Convert method works only on the objects passed to it.
    /// </summary>
    public static class DriveRecorderParameterConvert
    {
        /// <summary>
        /// 対象となるパラメータID <br/>
        /// </summary>
        public static readonly List<int> DrcTargetPrmIds = new List<int>()
        {
            11000000,
            11001000,
            11002000,
            11003000,
            11004000,
            11005000,
            11006000,
            11007000,
            11008000,
            11009000,
            11010000,
            11011000,
            11012000,
            11013000,
            11014000,
            11015000,
            11016000,
            11017000,
            11018000,
            11019000,
            11020000,
            11021000,
            11022000,
            11023000,
            11024000,
            11025000,
            11026000,
            11027000
        };

        /// <summary>
        /// Maps each parameter id to the method that writes that id's value into the wave graphic
        /// object. The tuple's Item1 is the raw parameter value and Item2 is the object that is
        /// changed in place. Every converter in this class returns true, including the ones that
        /// write nothing.
        /// </summary>
        public static Dictionary<int, Func<Tuple<long, DriveRecorderWaveGraphicParameter>, bool>> ConvertToWaveGraphicParameter
        {
            // Each read builds a new 28-entry dictionary, so a caller can change the returned map
            // without affecting later reads.
            get =>
                new Dictionary<int, Func<Tuple<long, DriveRecorderWaveGraphicParameter>, bool>>()
                {
                    { 11000000, ConvertPr11_00 },
                    { 11001000, ConvertPr11_01 },
                    { 11002000, ConvertPr11_02 },
                    { 11003000, ConvertPr11_03 },
                    { 11004000, ConvertPr11_04 },
                    { 11005000, ConvertPr11_05 },
                    { 11006000, ConvertPr11_06 },
                    { 11007000, ConvertPr11_07 },
                    { 11008000, ConvertPr11_08 },
                    { 11009000, ConvertPr11_09 },
                    { 11010000, ConvertPr11_10 },
                    { 11011000, ConvertPr11_11 },
                    { 11012000, ConvertPr11_12 },
                    { 11013000, ConvertPr11_13 },
                    { 11014000, ConvertPr11_14 },
                    { 11015000, ConvertPr11_15 },
                    { 11016000, ConvertPr11_16 },
                    { 11017000, ConvertPr11_17 },
                    { 11018000, ConvertPr11_18 },
                    { 11019000, ConvertPr11_19 },
                    { 11020000, ConvertPr11_20 },
                    { 11021000, ConvertPr11_21 },
                    { 11022000, ConvertPr11_22 },
                    { 11023000, ConvertPr11_23 },
                    { 11024000, ConvertPr11_24 },
                    { 11025000, ConvertPr11_25 },
                    { 11026000, ConvertPr11_26 },
                    { 11027000, ConvertPr11_27 },
                };
        }

        /// <summary>
        /// ParameterDataに関数の戻り値を設定する処理 <br/>
        /// </summary>
        public static Dictionary<int, long> GetParameterData(DriveRecorderWaveGraphicParameter waveGraphicParameter, string productNo)
        {
            // The same list is handed to every Revert method, because some ids are copied from it
            // unchanged rather than computed from the wave graphic object.
            var dbParams = Managers.PanatermManager.Instance.GetParameterDB(productNo);
            // With no parameter list for the product, nothing is built and an empty map is
            // returned, so no Revert method runs.
            if (dbParams == null) {
                return new Dictionary<int, long>();
            }
            var result = new Dictionary<int, long>();
            // Result entries follow DrcTargetPrmIds order. Each id must appear in that list only
            // once, because Dictionary.Add throws on a second entry with the same key.
            foreach (var prmId in DrcTargetPrmIds)
            {
                // Every id in DrcTargetPrmIds has an entry here, so TryGetValue only skips ids
                // that have no Revert method. The property is read on each pass, so a new lookup
                // map is built for every id.
                if (RevertToWaveGraphicParameter.TryGetValue(prmId, out var revertFunc))
                {
                    // Stores the computed value under the same id it was looked up by. For
                    // example, 11000000 maps to 1 when the drive recorder is enabled.
                    result.Add(prmId, revertFunc(waveGraphicParameter, dbParams));
                }
            }
            return result;
        }

        /// <summary>
        /// Maps each parameter id to the method that computes its device value from the wave
        /// graphic object. The ids match ConvertToWaveGraphicParameter, so a value produced here
        /// can be written back by the Convert method with the same id.
        /// </summary>
        public static Dictionary<int, FuncParamDelegate> RevertToWaveGraphicParameter
        {
            get =>
                new Dictionary<int, FuncParamDelegate>()
                {
                    { 11000000, RevertPr11_00 },
                    { 11001000, RevertPr11_01 },
                    { 11002000, RevertPr11_02 },
                    { 11003000, RevertPr11_03 },
                    { 11004000, RevertPr11_04 },
                    { 11005000, RevertPr11_05 },
                    { 11006000, RevertPr11_06 },
                    { 11007000, RevertPr11_07 },
                    { 11008000, RevertPr11_08 },
                    { 11009000, RevertPr11_09 },
                    { 11010000, RevertPr11_10 },
                    { 11011000, RevertPr11_11 },
                    { 11012000, RevertPr11_12 },
                    { 11013000, RevertPr11_13 },
                    { 11014000, RevertPr11_14 },
                    { 11015000, RevertPr11_15 },
                    { 11016000, RevertPr11_16 },
                    { 11017000, RevertPr11_17 },
                    { 11018000, RevertPr11_18 },
                    { 11019000, RevertPr11_19 },
                    { 11020000, RevertPr11_20 },
                    { 11021000, RevertPr11_21 },
                    { 11022000, RevertPr11_22 },
                    { 11023000, RevertPr11_23 },
                    { 11024000, RevertPr11_24 },
                    { 11025000, RevertPr11_25 },
                    { 11026000, RevertPr11_26 },
                    { 11027000, RevertPr11_27 },
                };
        }

        /// <summary>
        /// Signature shared by all Revert methods. Only the methods that copy a stored value read
        /// dbParams; the rest use only the wave graphic object.
        /// </summary>
        public delegate long FuncParamDelegate(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams);
        /// <summary>
        /// 記録器記録パラメータ <br/>
        /// ドライブレコーダ記録するか否か <br/>
        /// </summary>
        private static long RevertPr11_00(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Encodes the flag as 1 or 0. ConvertPr11_00 treats only 1 as enabled.
            return waveGraphicParameter.IsEnableDriveRecorder ? 1 : 0;
        }

        /// <summary>
        /// A系列モニタ①機能選択 0～3 byte(8bit一つ) <br/>
        /// A系列モニタ②機能選択 0～3 byte(8bit一つ) <br/>
        /// A系列モニタ③機能選択 0～3 byte(8bit一つ) <br/>
        /// A系列モニタ④機能選択 0～3 byte(8bit一つ) <br/>
        /// </summary>
        private static long RevertPr11_01(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Channels must hold at least four entries, or bytes has fewer than four elements and
            // bytes[3] throws. Each channel keeps only its low 8 bits: a channel value of 0x0102
            // contributes 0x02.
            ushort[] bytes = waveGraphicParameter.MeasurementParameter.Channels.Take(4).ToArray();
            // Channel 0 goes to bits 0-7 and channel 3 to bits 24-31. For example, channels 1, 2,
            // 3, 4 give 0x04030201 = 67305985. The shifts are done in int, so a channel 3 value of
            // 0x80 or more makes the result negative, and it stays negative after widening to
            // long. ConvertPr11_03 and later cast back to int before splitting, so that sign is
            // kept.
            return 0
                | ((bytes[0] & 0xff) << 0)
                | ((bytes[1] & 0xff) << 8)
                | ((bytes[2] & 0xff) << 16)
                | ((bytes[3] & 0xff) << 24)
                ;
        }

        /// <summary>
        /// A系列モニタ⑤機能選択 0～3 byte(8bit一つ) <br/>
        /// A系列モニタ⑥機能選択 0～3 byte(8bit一つ) <br/>
        /// A系列モニタ⑦機能選択 0～3 byte(8bit一つ) <br/>
        /// 予備                  3 byte <br/>
        /// </summary>
        private static long RevertPr11_02(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Takes channels 4 to 6 and appends a 0 so that bits 24-31 stay empty. Channels needs
            // at least seven entries, or the padded array is shorter than four and indexing
            // throws.
            ushort[] bytes = waveGraphicParameter.MeasurementParameter.Channels.Skip(4).Take(3).ToArray().Concat(new ushort[] { 0, }).ToArray();
            return 0
                | ((bytes[0] & 0xff) << 0)
                | ((bytes[1] & 0xff) << 8)
                | ((bytes[2] & 0xff) << 16)
                | ((bytes[3] & 0xff) << 24)
                ;
        }

        /// <summary>
        /// デジタル信号取込みパラメータ1 <br/>
        /// </summary>
        private static long RevertPr11_03(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // DataType bytes 0-3 go little-end first: DataType[0] becomes bits 0-7. DataType must
            // hold at least four bytes.
            byte[] bytes = waveGraphicParameter.DigitalSignalPackageParameter.DataType.Take(4).ToArray();
            return 0
                | ((bytes[0] & 0xff) << 0)
                | ((bytes[1] & 0xff) << 8)
                | ((bytes[2] & 0xff) << 16)
                | ((bytes[3] & 0xff) << 24)
                ;
        }

        /// <summary>
        /// デジタル信号取込みパラメータ2 <br/>
        /// </summary>
        private static long RevertPr11_04(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Same packing for DataType bytes 4-7. Each of the four digital signal ids covers one
            // 4-byte slice, so DataType needs at least 16 bytes in all.
            byte[] bytes = waveGraphicParameter.DigitalSignalPackageParameter.DataType.Skip(4).Take(4).ToArray();
            return 0
                | ((bytes[0] & 0xff) << 0)
                | ((bytes[1] & 0xff) << 8)
                | ((bytes[2] & 0xff) << 16)
                | ((bytes[3] & 0xff) << 24)
                ;
        }

        /// <summary>
        /// デジタル信号取込みパラメータ3 <br/>
        /// </summary>
        private static long RevertPr11_05(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Packs DataType bytes 8-11, with byte 8 in the lowest 8 bits.
            byte[] bytes = waveGraphicParameter.DigitalSignalPackageParameter.DataType.Skip(8).Take(4).ToArray();
            return 0
                | ((bytes[0] & 0xff) << 0)
                | ((bytes[1] & 0xff) << 8)
                | ((bytes[2] & 0xff) << 16)
                | ((bytes[3] & 0xff) << 24)
                ;
        }

        /// <summary>
        /// デジタル信号取込みパラメータ4 <br/>
        /// </summary>
        private static long RevertPr11_06(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Packs DataType bytes 12-15, with byte 12 in the lowest 8 bits.
            byte[] bytes = waveGraphicParameter.DigitalSignalPackageParameter.DataType.Skip(12).Take(4).ToArray();
            return 0
                | ((bytes[0] & 0xff) << 0)
                | ((bytes[1] & 0xff) << 8)
                | ((bytes[2] & 0xff) << 16)
                | ((bytes[3] & 0xff) << 24)
                ;
        }

        /// <summary>
        /// サンプリング周期 <br/>
        /// </summary>
        private static long RevertPr11_07(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Reverses ConvertPr11_07, and the fractional part is dropped. For example, a
            // SamplingCycle of 125000 gives 125000 / 0.0625 = 2000000, then / 1000000 = 2. A
            // SamplingCycle of 100000 gives 1.6, which becomes 1.
            return (long)(waveGraphicParameter.BootParameter.SamplingCycle / 0.0625 / 1000000.0);
        }

        /// <summary>
        /// トリガ波形位置 <br/>
        /// </summary>
        private static long RevertPr11_08(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Sends the enum's value cut to one byte. ConvertPr11_08 reads it back the same way.
            return (byte)waveGraphicParameter.BootParameter.TrgPosition;
        }

        /// <summary>
        /// リガ条件OR/AND <br/>
        /// </summary>
        private static long RevertPr11_09(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {

            // Outside simple mode, the stored combination is sent as it is.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return (byte)waveGraphicParameter.BootParameter.TrgCombination;
            }

            // 単純モードは個別によって値が変わる
            if (waveGraphicParameter.BootParameter.IsTriggerAll)
            {
                // In simple mode, triggering on all alarms always reports A_TRIGGER, whatever the
                // two alarm flags say.
                return (byte)TriggerCombination.A_TRIGGER;
            }

            // The two flags select the combination: both enabled gives A_B_TRIGGER, and only one
            // enabled gives A_TRIGGER or B_TRIGGER.
            var alarm0 = waveGraphicParameter.BootParameter.TriggerAlarms[0].IsEnable;
            var alarm1 = waveGraphicParameter.BootParameter.TriggerAlarms[1].IsEnable;
            var convTriggerCombination = new Dictionary<Tuple<bool, bool>, TriggerCombination>
            {
                { new Tuple<bool, bool>(true, true), TriggerCombination.A_B_TRIGGER },
                { new Tuple<bool, bool>(true, false), TriggerCombination.A_TRIGGER },
                { new Tuple<bool, bool>(false, true), TriggerCombination.B_TRIGGER }
            };
            // Tuple<bool,bool> compares by value, so a new tuple finds the matching key. The map
            // has no (false, false) entry, so in simple mode without IsTriggerAll at least one
            // alarm must be enabled, or the indexer throws KeyNotFoundException.
            return (byte)convTriggerCombination[new Tuple<bool, bool>(alarm0, alarm1)];
        }

        /// <summary>
        /// トリガ対象① <br/>
        /// </summary>
        private static long RevertPr11_10(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Outside simple mode, an enabled alarm 0 replaces the stored target with the fixed
            // value 44. Otherwise TriggerParameters[0].TrgTarget is sent.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerAlarms[0].IsEnable
                ? 44  // 常に固定
                : waveGraphicParameter.BootParameter.TriggerParameters[0].TrgTarget;
            }
            // The all-alarms case for this slot needs both an enabled alarm and IsAlarmCodeNone.
            var isAlarmAllTrigger = waveGraphicParameter.BootParameter.TriggerAlarms[0].IsEnable && waveGraphicParameter.BootParameter.TriggerAlarms[0].IsAlarmCodeNone;
            // Either the global IsTriggerAll or the slot's own all-alarms case gives the fixed
            // value 129, before the alarm check below.
            if (waveGraphicParameter.BootParameter.IsTriggerAll || isAlarmAllTrigger)   /* 全・ALLトリガ */
            {
                return 129; // 常に固定
            }
            // In simple mode, the stored TrgTarget is never used: the result is 44 for an enabled
            // alarm and 255 otherwise. ConvertPr11_10 stores whichever of these comes back as the
            // raw target.
            return waveGraphicParameter.BootParameter.TriggerAlarms[0].IsEnable
                ? 44    // 常に固定
                : 255;
        }

        /// <summary>
        /// トリガフィルタ① <br/>
        /// </summary>
        private static long RevertPr11_11(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Only simple mode with IsTriggerAll forces 0. Every other case sends
            // TriggerParameters[0].Filter.
            return waveGraphicParameter.BootParameter.IsSimple
                ? (waveGraphicParameter.BootParameter.IsTriggerAll ? 0 : waveGraphicParameter.BootParameter.TriggerParameters[0].Filter)
                : waveGraphicParameter.BootParameter.TriggerParameters[0].Filter;
        }

        /// <summary>
        /// トリガレベル① <br/>
        /// </summary>
        private static long RevertPr11_12(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Outside simple mode, the stored level is always sent.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerParameters[0].TrgLevels;
            }

            // Simple mode with IsTriggerAll sends 0 instead of the stored level.
            return waveGraphicParameter.BootParameter.IsTriggerAll
                ? 0 // 単純モードかつALLトリガの場合は常に固定
                : waveGraphicParameter.BootParameter.TriggerParameters[0].TrgLevels;
        }

        /// <summary>
        /// トリガスロープ① <br/>
        /// </summary>
        private static long RevertPr11_13(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Outside simple mode, an enabled alarm gives the fixed value 2. Otherwise any slope
            // whose byte value is 2 or more is sent as TriggerSlope.RISE, so the device only
            // receives values below 2 from the stored slope.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerAlarms[0].IsEnable
                ? 2  // 常に固定
                : (byte)((byte)waveGraphicParameter.BootParameter.TriggerParameters[0].TrgSlope >= 2
                    ? TriggerSlope.RISE : waveGraphicParameter.BootParameter.TriggerParameters[0].TrgSlope);
            }
            // Same all-alarms test as RevertPr11_10, using alarm slot 0.
            var isAlarmAllTrigger = waveGraphicParameter.BootParameter.TriggerAlarms[0].IsEnable && waveGraphicParameter.BootParameter.TriggerAlarms[0].IsAlarmCodeNone;
            if (waveGraphicParameter.BootParameter.IsTriggerAll || isAlarmAllTrigger)   /* 全・ALLトリガ */
            {
                return 0; // 常に固定
            }
            // In simple mode the stored slope is never used: the result is 0 for the all-alarms
            // cases and 2 for everything else, even when no alarm is enabled.
            return 2;   // 常に固定
        }

        /// <summary>
        /// 予備（トリガ遅延） <br/>
        /// </summary>
        private static long RevertPr11_14(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // The object does not model this id, so the value stored for 11014000 is returned
            // unchanged, and ConvertPr11_14 writes nothing back.
            return dbParams.Where(x => x.Id == 11014000).FirstOrDefault().Value;
        }

        /// <summary>
        /// 機能アラーム固定トリガする機能設定 アラームメイン（8bit) + サブ（8bit) + ファクタ（8bit）+ 0 3byte分で1個 <br/>
        /// </summary>
        private static long RevertPr11_15(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Each field is zeroed when the alarm is disabled, so a disabled slot packs to 0.
            var alarm0 = waveGraphicParameter.BootParameter.TriggerAlarms[0];
            ushort[] bytes = new ushort[]{
                alarm0.IsEnable ? alarm0.AlarmMain : (ushort)0,
                alarm0.IsEnable ? alarm0.AlarmSub : (ushort)0,
                alarm0.IsEnable ? alarm0.AlarmFactor : (ushort)0,
                0,
            };
            // Main goes to bits 0-7, sub to bits 8-15 and factor to bits 16-23, and bits 24-31
            // stay 0. For example, main 0x12, sub 0x34 and factor 0x05 give 0x00053412 = 341010.
            int byteValue = 0;
            byteValue |= (bytes[0] & 0xff) << 0;
            byteValue |= (bytes[1] & 0xff) << 8;
            byteValue |= (bytes[2] & 0xff) << 16;
            byteValue |= (bytes[3] & 0xff) << 24;
            // Only IsTriggerAll is checked here, not IsSimple, so the packed value is dropped in
            // either mode when it is set.
            var isAlarmAllTrigger = waveGraphicParameter.BootParameter.IsTriggerAll;
            // 全トリガ（単純モード時）
            if (isAlarmAllTrigger) {   /* 全・ALLトリガ */
                // Unlike slot 1 in RevertPr11_21, slot 0 sends 0 rather than the stored value.
                return 0;
            }
            // ConvertPr11_15 enables the alarm again whenever this value is above 0.
            return byteValue;
        }

        /// <summary>
        /// トリガ対象② <br/>
        /// </summary>
        private static long RevertPr11_16(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Slot 1 version of RevertPr11_10, using TriggerAlarms[1] and TriggerParameters[1].
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerAlarms[1].IsEnable
                ? 44  // 常に固定
                : waveGraphicParameter.BootParameter.TriggerParameters[1].TrgTarget;
            }
            // All-alarms test for slot 1: the alarm must be enabled and have IsAlarmCodeNone.
            var isAlarmAllTrigger = waveGraphicParameter.BootParameter.TriggerAlarms[1].IsEnable && waveGraphicParameter.BootParameter.TriggerAlarms[1].IsAlarmCodeNone;
            if (waveGraphicParameter.BootParameter.IsTriggerAll || isAlarmAllTrigger)   /* 全・ALLトリガ */
            {
                return 129; // 常に固定
            }
            // In simple mode this gives 44 for an enabled slot 1 alarm and 255 otherwise.
            return waveGraphicParameter.BootParameter.TriggerAlarms[1].IsEnable
                ? 44    // 常に固定
                : 255;
        }

        /// <summary>
        /// トリガフィルタ② <br/>
        /// </summary>
        private static long RevertPr11_17(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Outside simple mode, the stored filter of slot 1 is sent.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerParameters[1].Filter;
            }

            // Simple mode with IsTriggerAll falls back to the stored value for 11017000, whereas
            // slot 0 in RevertPr11_11 sends 0.
            return waveGraphicParameter.BootParameter.IsTriggerAll
                ? dbParams.Where(x => x.Id == 11017000).FirstOrDefault().Value
                : waveGraphicParameter.BootParameter.TriggerParameters[1].Filter;
        }

        /// <summary>
        /// トリガレベル② <br/>
        /// </summary>
        private static long RevertPr11_18(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Outside simple mode, the stored level of slot 1 is sent.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerParameters[1].TrgLevels;
            }

            // Simple mode with IsTriggerAll returns the stored value for 11018000, whereas slot 0
            // in RevertPr11_12 sends 0.
            return waveGraphicParameter.BootParameter.IsTriggerAll
                ? dbParams.Where(x => x.Id == 11018000).FirstOrDefault().Value
                : waveGraphicParameter.BootParameter.TriggerParameters[1].TrgLevels;
        }

        /// <summary>
        /// トリガスロープ② <br/>
        /// </summary>
        private static long RevertPr11_19(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Slot 1 version of RevertPr11_13: an enabled alarm gives 2, and slopes of 2 or more
            // are sent as RISE.
            if (!waveGraphicParameter.BootParameter.IsSimple)
            {
                return waveGraphicParameter.BootParameter.TriggerAlarms[1].IsEnable
                ? 2  // 常に固定
                : (byte)((byte)waveGraphicParameter.BootParameter.TriggerParameters[1].TrgSlope >= 2
                    ? TriggerSlope.RISE : waveGraphicParameter.BootParameter.TriggerParameters[1].TrgSlope);
            }
            // In simple mode this gives 0 for the all-alarms cases and 2 otherwise.
            var isAlarmAllTrigger = waveGraphicParameter.BootParameter.TriggerAlarms[1].IsEnable && waveGraphicParameter.BootParameter.TriggerAlarms[1].IsAlarmCodeNone;
            if (waveGraphicParameter.BootParameter.IsTriggerAll || isAlarmAllTrigger)   /* 全・ALLトリガ */
            {
                return 0; // 常に固定
            }
            return 2;   // 常に固定
        }

        /// <summary>
        /// 予備（トリガ遅延） <br/>
        /// </summary>
        private static long RevertPr11_20(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Copied unchanged from the stored value for 11020000; ConvertPr11_20 writes nothing
            // back.
            return dbParams.Where(x => x.Id == 11020000).FirstOrDefault().Value;
        }

        /// <summary>
        /// 機能アラーム固定トリガする機能設定 アラームメイン（8bit) + サブ（8bit) + ファクタ（8bit）+ 0 3byte分で1個 <br/>
        /// </summary>
        private static long RevertPr11_21(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Here alarm0 holds TriggerAlarms[1], the second alarm slot. A disabled slot packs to
            // 0.
            var alarm0 = waveGraphicParameter.BootParameter.TriggerAlarms[1];
            ushort[] bytes = new ushort[]{
                alarm0.IsEnable ? alarm0.AlarmMain : (ushort)0,
                alarm0.IsEnable ? alarm0.AlarmSub : (ushort)0,
                alarm0.IsEnable ? alarm0.AlarmFactor : (ushort)0,
                0,
            };
            // Same byte layout as RevertPr11_15: main, sub and factor in bits 0-23, with bits
            // 24-31 zero.
            int byteValue = 0;
            byteValue |= (bytes[0] & 0xff) << 0;
            byteValue |= (bytes[1] & 0xff) << 8;
            byteValue |= (bytes[2] & 0xff) << 16;
            // When IsTriggerAll is set, in any mode, the packed value is replaced by the stored
            // value for 11021000 rather than by 0.
            byteValue |= (bytes[3] & 0xff) << 24;
            // 全トリガ（単純モード時）
            return waveGraphicParameter.BootParameter.IsTriggerAll
                ? dbParams.Where(x => x.Id == 11021000).FirstOrDefault().Value
                : byteValue;
        }

        /// <summary>
        /// デジタル波形 ビット表示 <br/>
        /// </summary>
        private static long RevertPr11_22(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // The ids 11022000 to 11026000 are copied unchanged from the stored values, and their
            // Convert methods write nothing, so the object never changes them.
            return dbParams.Where(x => x.Id == 11022000).FirstOrDefault().Value;
        }


        /// <summary>
        /// デジタル波形 ビット表示 <br/>
        /// </summary>
        private static long RevertPr11_23(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            return dbParams.Where(x => x.Id == 11023000).FirstOrDefault().Value;
        }

        /// <summary>
        /// デジタル波形 ビット表示 <br/>
        /// </summary>
        private static long RevertPr11_24(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            return dbParams.Where(x => x.Id == 11024000).FirstOrDefault().Value;
        }


        /// <summary>
        /// デジタル波形 ビット表示 <br/>
        /// </summary>
        private static long RevertPr11_25(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            return dbParams.Where(x => x.Id == 11025000).FirstOrDefault().Value;
        }

        /// <summary>
        /// 予備 予備（マスク解除）
        /// </summary>
        private static long RevertPr11_26(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            return dbParams.Where(x => x.Id == 11026000).FirstOrDefault().Value;
        }

        /// <summary>
        /// ドライブレコーダパラメータの取込み平均有無 <br/>
        /// </summary>
        private static long RevertPr11_27(DriveRecorderWaveGraphicParameter waveGraphicParameter, List<ParameterSettings.Parameter> dbParams)
        {
            // Encodes the averaging flag as 1 or 0. ConvertPr11_27 treats only 1 as true.
            return waveGraphicParameter.TriggerAveraging ? 1 : 0;
        }



        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_00(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Only exactly 1 enables recording; 0, 2 or a negative value all give false.
            data.Item2.IsEnableDriveRecorder = data.Item1 == 1;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_01(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Splits the value into four 8-bit fields, lowest first, as RevertPr11_01 packs them.
            // Channels must already hold at least four entries.
            data.Item2.MeasurementParameter.Channels[0] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 0, 8));
            data.Item2.MeasurementParameter.Channels[1] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 8, 8));
            data.Item2.MeasurementParameter.Channels[2] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 16, 8));
            data.Item2.MeasurementParameter.Channels[3] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 24, 8));
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_02(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Only bits 0-23 are read. Bits 24-31, which RevertPr11_02 always leaves at 0, are
            // ignored, and Channels needs at least seven entries.
            data.Item2.MeasurementParameter.Channels[4] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 0, 8));
            data.Item2.MeasurementParameter.Channels[5] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 8, 8));
            data.Item2.MeasurementParameter.Channels[6] = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 16, 8));
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_03(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // The cast to int keeps the low 32 bits, so a negative value from RevertPr11_03 is
            // handled. BitConverter follows the machine byte order: on little-endian hardware
            // bytes[0] is bits 0-7, matching how RevertPr11_03 packs DataType[0].
            var bytes = BitConverter.GetBytes((int)data.Item1);
            data.Item2.DigitalSignalPackageParameter.DataType[0] = bytes[0];
            data.Item2.DigitalSignalPackageParameter.DataType[1] = bytes[1];
            data.Item2.DigitalSignalPackageParameter.DataType[2] = bytes[2];
            data.Item2.DigitalSignalPackageParameter.DataType[3] = bytes[3];
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_04(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Same split, written into DataType bytes 4-7.
            var bytes = BitConverter.GetBytes((int)data.Item1);
            data.Item2.DigitalSignalPackageParameter.DataType[4] = bytes[0];
            data.Item2.DigitalSignalPackageParameter.DataType[5] = bytes[1];
            data.Item2.DigitalSignalPackageParameter.DataType[6] = bytes[2];
            data.Item2.DigitalSignalPackageParameter.DataType[7] = bytes[3];
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_05(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Same split, written into DataType bytes 8-11.
            var bytes = BitConverter.GetBytes((int)data.Item1);
            data.Item2.DigitalSignalPackageParameter.DataType[8] = bytes[0];
            data.Item2.DigitalSignalPackageParameter.DataType[9] = bytes[1];
            data.Item2.DigitalSignalPackageParameter.DataType[10] = bytes[2];
            data.Item2.DigitalSignalPackageParameter.DataType[11] = bytes[3];
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_06(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Same split, written into DataType bytes 12-15, so DataType needs at least 16 bytes.
            var bytes = BitConverter.GetBytes((int)data.Item1);
            data.Item2.DigitalSignalPackageParameter.DataType[12] = bytes[0];
            data.Item2.DigitalSignalPackageParameter.DataType[13] = bytes[1];
            data.Item2.DigitalSignalPackageParameter.DataType[14] = bytes[2];
            data.Item2.DigitalSignalPackageParameter.DataType[15] = bytes[3];
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_07(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // A raw value of 0 is read as 1, so the sampling cycle is never set to 0.
            var bootVal = data.Item1 == 0 ? 1 : data.Item1;
            // For example, a raw value of 2 gives 2 * 0.0625 * 1000000 = 125000, and RevertPr11_07
            // turns 125000 back into 2. A raw value of 0 or 1 gives 62500.
            data.Item2.BootParameter.SamplingCycle = (long)(bootVal * 0.0625 * 1000000.0);
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_08(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Only the low 8 bits become the enum value, and the value is not checked against the
            // defined members.
            data.Item2.BootParameter.TrgPosition = (TriggerPosition)(byte)data.Item1;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_09(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            var trgCombination = (TriggerCombination)(byte)data.Item1;
            // A raw value of 0 is replaced by A_TRIGGER, so TrgCombination is never 0 after this
            // step. For example, 0 gives A_TRIGGER, and a value whose low byte is 0, such as 256,
            // does too.
            data.Item2.BootParameter.TrgCombination = (byte)trgCombination == 0 ? TriggerCombination.A_TRIGGER : trgCombination;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_10(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Stores the low byte as given, including the fixed values 44, 129 or 255 that
            // RevertPr11_10 can send.
            data.Item2.BootParameter.TriggerParameters[0].TrgTarget = (byte)data.Item1;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_11(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // The byte cast comes before the range check. With the default unchecked conversion,
            // 260 becomes 4 and is accepted.
            var filterValue = (byte)data.Item1;
            // Values above 8 are ignored and leave the existing Filter in place; the method still
            // returns true.
            if (filterValue <= 8)
            {
                data.Item2.BootParameter.TriggerParameters[0].Filter = filterValue;
            }
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_12(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Keeps the low 32 bits of the value as the trigger level.
            data.Item2.BootParameter.TriggerParameters[0].TrgLevels = (int)(data.Item1);
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_13(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Stores the low byte as the slope enum. A stored value of 2 or more is sent as RISE
            // the next time RevertPr11_13 runs in non-simple mode.
            data.Item2.BootParameter.TriggerParameters[0].TrgSlope = (TriggerSlope)(byte)data.Item1;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_14(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            // Nothing in the object corresponds to this id; RevertPr11_14 copies the stored value
            // instead.
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_15(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Reverses RevertPr11_15: bits 0-7, 8-15 and 16-23 become main, sub and factor.
            data.Item2.BootParameter.TriggerAlarms[0].AlarmMain = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 0, 8));
            data.Item2.BootParameter.TriggerAlarms[0].AlarmSub = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 8, 8));
            data.Item2.BootParameter.TriggerAlarms[0].AlarmFactor = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 16, 8));
            // Any value above 0 enables the slot, and 0 disables it while the three fields are
            // still written as 0.
            data.Item2.BootParameter.TriggerAlarms[0].IsEnable = data.Item1 > 0;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_16(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Slot 1 target, stored as the low byte as given.
            data.Item2.BootParameter.TriggerParameters[1].TrgTarget = (byte)data.Item1;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_17(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Slot 1 filter. Values whose low byte is above 8 are ignored.
            var filterValue = (byte)data.Item1;
            if (filterValue <= 8)
            {
                data.Item2.BootParameter.TriggerParameters[1].Filter = filterValue;
            }
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_18(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Keeps the low 32 bits of the value as the slot 1 trigger level.
            data.Item2.BootParameter.TriggerParameters[1].TrgLevels = (int)(data.Item1);
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_19(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Stores the low byte as the slot 1 slope enum.
            data.Item2.BootParameter.TriggerParameters[1].TrgSlope = (TriggerSlope)(byte)data.Item1;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_20(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            // Nothing is written for this id; RevertPr11_20 copies the stored value.
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_21(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Reverses RevertPr11_21 for alarm slot 1: bits 0-7, 8-15 and 16-23 become main, sub
            // and factor.
            data.Item2.BootParameter.TriggerAlarms[1].AlarmMain = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 0, 8));
            data.Item2.BootParameter.TriggerAlarms[1].AlarmSub = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 8, 8));
            data.Item2.BootParameter.TriggerAlarms[1].AlarmFactor = Convert.ToUInt16(BitValueUtility.GetBitRangeValue(data.Item1, 16, 8));
            // A value above 0 enables slot 1, and 0 disables it.
            data.Item2.BootParameter.TriggerAlarms[1].IsEnable = data.Item1 > 0;
            return result;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_22(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            // The ids 11022000 to 11026000 have no field in the object, so their Convert methods
            // only report success.
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_23(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_24(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_25(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_26(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            return true;
        }

        /// <summary>
        /// Tupleのデータに関数を設定する処理 <br/>
        /// </summary>
        private static bool ConvertPr11_27(Tuple<long, DriveRecorderWaveGraphicParameter> data)
        {
            bool result = true;
            // Only exactly 1 turns averaging on; any other value turns it off.
            data.Item2.TriggerAveraging = data.Item1 == 1;
            return result;
        }
    }
}

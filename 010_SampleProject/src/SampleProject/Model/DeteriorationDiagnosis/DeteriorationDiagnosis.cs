/*
 * Reads an amplifier's deterioration diagnosis and builds monitor snapshots for two groups: load
 * characteristic estimation (inertia ratio, unbalanced load, dynamic and viscous friction) and
 * torque command estimation. Each snapshot first sends a general-purpose diagnosis command with
 * function 1 to get a status word. Bits of that word give the estimation setting, the start flag
 * and an error flag for each item. Then, for each item, the code sends the command with that
 * item's function number and reads its upper and lower limit parameters. The communication link,
 * product number, parameter reading, modified-parameter listing and writing are all delegates
 * passed to the constructor. The class also reads and writes a fixed set of related parameter ids,
 * and decides when an alarm link is shown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Managers;
using SampleProject.Utility;
using SampleProject.Drivers;
using System.Windows;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Drivers.PANATERM7.A6Command;

namespace SampleProject.Model.DeteriorationDiagnosis
{

    public class DeteriorationDiagnosis : IDeteriorationDiagnosis
    {
        //Link表示が有効となるアラームID
        private const int LinkVisibleAlarmId = 172;

        /// <summary>
        /// This parent id is added to every set of ids that is read or written.
        /// </summary>
        private static readonly int ParentDeteriorationDiagnosi = 6097000;
        private static readonly int DeteriorationDiagnosi = 6097002;

        //診断情報の機能No
        private const int FuncNo = 1;

        //各診断項目のパラメータID
        public enum LoadCharacteristic
        {
            /// <summary>
            /// Each value is a parameter id. ReadParameters and WriteParameters include every
            /// member, while only the Upper and Lower ids feed the monitor.
            /// </summary>
            AutoTuningSetting = 2000,
            AutoTuningSpeed = 6031000,
            JudgmentTime = 5066000,
            InertiaUpper = 5067000,
            InertiaLower = 5068000,
            UnbalancedUpper = 5069000,
            UnbalancedLower = 5070000,
            DynamicUpper = 5071000,
            DynamicLower = 5072000,
            ViscousUpper = 5073000,
            ViscousLower = 5074000,
        }

        //各診断項目を識別するためのID
        public enum EstimationSubject
        {
            InertiaRatio,           //慣性モーメント比
            UnbalancedLoad,         //不平衡負荷
            DynamicFriction,        //動摩擦
            ViscousFriction,        //粘性摩擦
            TorqueCommandAverage,   //トルク指令
        }

        //パラメータ設定の診断項目切り替えのためのEnum
        private enum Expansions : byte
        {
            /// <summary>
            /// Only the first expansion byte is nonzero. Expansion2 to 4 all equal 0, so they name
            /// the same enum value.
            /// </summary>
            Expansion1 = 9,
            Expansion2 = 0,
            Expansion3 = 0,
            Expansion4 = 0,
        }

        //診断情報の詳細（機能No等）
        private struct EstimationCombi
        {
            /// <summary>
            /// Bundles four values for one item: the function number sent to fetch its current
            /// value, its upper and lower limit parameter ids, and the bit in the status word that
            /// marks it as in error.
            /// </summary>
            public EstimationCombi(int funcNo, int upLimitId, int lowLimitId, int err)
            {
                FuncNo = funcNo;
                UpperLimitParameterId = upLimitId;
                LowerLimitParameterId = lowLimitId;
                ErrorBit = err;
            }
            public int FuncNo { get; }
            public int UpperLimitParameterId { get; }
            public int LowerLimitParameterId { get; }
            public int ErrorBit { get; }
        }

        //トルク指令の診断項目
        public enum TorqueCommand
        {
            /// <summary>
            /// SpeedSetting, SpeedMatching and TorqueAverage are only read and written along with
            /// the rest. The monitor uses only TorqueUpper and TorqueLower.
            /// </summary>
            SpeedSetting = 5075000,
            SpeedMatching = 4035000,
            TorqueAverage = 5076000,
            TorqueUpper = 5077000,
            TorqueLower = 5078000,
        }

        public int DeteriorationDiagnosisEnableParam { get; } = DeteriorationDiagnosi;

        private Func<ICom> getCom;
        private Func<string> getProductNo;
        private Func<bool, Func<Parameter, bool>, bool> readParameters;
        private Func<List<Parameter>, WriteMode, ParameterWriteResult> writeParameters;

        /// <summary>
        /// Returns id/value pairs of modified parameters. WriteParameters keeps only the ids and
        /// discards the reboot flag.
        /// </summary>
        public delegate List<(int Id, long Value)> GetModifiedParametersDelegate(ref bool isNeedReboot);
        private readonly GetModifiedParametersDelegate modParameters;

        //負荷特性診断の診断項目
        private readonly Dictionary<EstimationSubject, EstimationCombi> loadCharacteristicDictionary =
            new Dictionary<EstimationSubject, EstimationCombi> {
                {
                    EstimationSubject.InertiaRatio,
                    new EstimationCombi(4, (int)LoadCharacteristic.InertiaUpper, (int)LoadCharacteristic.InertiaLower, 6)
                },
                {
                    EstimationSubject.UnbalancedLoad,
                    new EstimationCombi(5, (int)LoadCharacteristic.UnbalancedUpper, (int)LoadCharacteristic.UnbalancedLower, 7)
                },
                {
                    EstimationSubject.DynamicFriction,
                    new EstimationCombi(6, (int)LoadCharacteristic.DynamicUpper, (int)LoadCharacteristic.DynamicLower, 8)
                },
                {
                    EstimationSubject.ViscousFriction,
                    new EstimationCombi(7, (int)LoadCharacteristic.ViscousUpper, (int)LoadCharacteristic.ViscousLower, 9)
                }
            };

        /// <summary>
        /// Has the same shape as the load table. The load items use function numbers 4 to 7 with
        /// error bits 6 to 9; torque uses function 2 with error bit 5.
        /// </summary>
        private readonly Dictionary<EstimationSubject, EstimationCombi> torqueCommandDictionary =
            new Dictionary<EstimationSubject, EstimationCombi> {
                {
                    EstimationSubject.TorqueCommandAverage,
                    new EstimationCombi(2, (int)TorqueCommand.TorqueUpper, (int)TorqueCommand.TorqueLower, 5)
                }
            };

        /// <summary>
        /// The constructor only stores the delegates; no command is sent until a method is called.
        /// </summary>
        public DeteriorationDiagnosis(Func<ICom> getComFunc,
            Func<string> productNoFunc,
            Func<bool, Func<Parameter, bool>, bool> readParameters,
            GetModifiedParametersDelegate modParameters,
            Func<List<Parameter>, WriteMode, ParameterWriteResult> writeParameters)
        {
            this.getCom = getComFunc;
            this.getProductNo = productNoFunc;
            this.readParameters = readParameters;
            this.modParameters = modParameters;
            this.writeParameters = writeParameters;
        }

        /// <summary>
        /// The link is visible only when the diagnosis setting is on and the alarm id is exactly
        /// 172.
        /// </summary>
        public static Visibility GetLinkVisibility(int alarmId)
        {
            if (Settings.Default.UseDeteriorationDiagnosis == false)
            {
                return Visibility.Collapsed;
            }

            if (alarmId != LinkVisibleAlarmId)
            {
                return Visibility.Collapsed;
            }

            return Visibility.Visible;
        }

        /// <summary>
        /// 負荷特性の診断のモニタ値を取得
        /// </summary>
        public EstimationMonitor GetLoadCharacteristicEstimationMonitor()
        {
            // If reading the status word fails, an empty monitor is returned: setting and start
            // are both -1 and there are no item values.
            int value;
            if (GetDiagnosticInfo(FuncNo, out value) == false)
            {
                return new EstimationMonitor();
            }

            // The setting and start flags come from bits 1 and 2 of the status word, as 1 or 0.
            var isEstimatingSetting = BitValueUtility.IsBitStand(value, 1) ? 1 : 0;
            var isEstimationStart = BitValueUtility.IsBitStand(value, 2) ? 1 : 0;

            var monitor = new EstimationMonitor(isEstimatingSetting, isEstimationStart);

            // The unit comes from the database entry for the item's upper limit parameter. If
            // there is no such entry, the unit is null.
            string productNo = getProductNo();
            var parameters = PanatermManager.Instance.GetParameterDB(productNo);
            foreach (EstimationSubject key in loadCharacteristicDictionary.Keys)
            {
                int parameterId = loadCharacteristicDictionary[key].UpperLimitParameterId;
                string unit = parameters.FirstOrDefault(x => x.Id == parameterId)?.Unit;

                // Each item costs one more diagnosis command and two parameter reads. The same
                // status word is passed in so the item's error bit can be read from it.
                var subjectValue = GetEstimatedValues(loadCharacteristicDictionary[key], value, unit);

                monitor.EstimatedValues.Add(key, subjectValue);
            }

            return monitor;
        }

        /// <summary>
        /// トルク指令の診断のモニタ値を取得
        /// </summary>
        public EstimationMonitor GetTorqueCommandEstimationMonitor()
        {
            int value;
            if (GetDiagnosticInfo(FuncNo, out value) == false)
            {
                return new EstimationMonitor();
            }

            // Torque estimation uses bits 3 and 4 of the same function-1 status word.
            var isEstimatingSetting = BitValueUtility.IsBitStand(value, 3) ? 1 : 0;
            var isEstimationStart = BitValueUtility.IsBitStand(value, 4) ? 1 : 0;

            var monitor = new EstimationMonitor(isEstimatingSetting, isEstimationStart);

            string productNo = getProductNo();
            var parameters = PanatermManager.Instance.GetParameterDB(productNo);
            foreach (EstimationSubject key in torqueCommandDictionary.Keys)
            {
                int parameterId = torqueCommandDictionary[key].UpperLimitParameterId;
                string unit = parameters.FirstOrDefault(x => x.Id == parameterId)?.Unit;

                var subjectValue = GetEstimatedValues(torqueCommandDictionary[key], value, unit);

                monitor.EstimatedValues.Add(key, subjectValue);
            }

            return monitor;
        }

        /// <summary>
        /// パラメータをいくつか読み出し
        /// </summary>
        public bool ReadParameters()
        {
            // Collects every LoadCharacteristic and TorqueCommand id plus the parent id.
            // WriteParameters builds the same set.
            List<int> dicValues =
            Enum.GetValues(typeof(LoadCharacteristic)).Cast<LoadCharacteristic>().Select(e => (int)e).ToList();
            dicValues.AddRange(Enum.GetValues(typeof(TorqueCommand)).Cast<TorqueCommand>().Select(e => (int)e).ToList());
            dicValues.Add(ParentDeteriorationDiagnosi);

            Func<Parameter,bool> predicate = (x => dicValues.Contains(x.Id));

            // The delegate's result is ignored, so this method returns true even if the read
            // fails.
            readParameters(true, predicate);

            return true;
        }

        /// <summary>
        /// インポート用にパラメータの書き込み
        /// </summary>
        public ParameterWriteResult WriteParameters(List<Parameter> parameters)
        {
            List<int> dicValues =
                Enum.GetValues(typeof(LoadCharacteristic)).Cast<LoadCharacteristic>().Select(e => (int)e).ToList();
            dicValues.AddRange(Enum.GetValues(typeof(TorqueCommand)).Cast<TorqueCommand>().Select(e => (int)e).ToList());
            dicValues.Add(ParentDeteriorationDiagnosi);

            bool isReboot = false;
            // Only ids that are both in the fixed set and reported as modified are kept. The
            // values written come from the parameters argument, not from the delegate, so a
            // modified id missing from that list is skipped.
            var parametersToWrite = modParameters(ref isReboot).Where(x => dicValues.Contains(x.Id)).Select(x => x.Id).ToList();

            var diffParameters = parameters.Where(x => parametersToWrite.Contains(x.Id)).ToList();

            return writeParameters(diffParameters, WriteMode.None);
        }

        /// <summary>
        /// Convert.ToByte throws OverflowException for a function number outside 0 to 255. The
        /// result value is copied out even when the send fails.
        /// </summary>
        private bool GetDiagnosticInfo(int funcNo, out int value)
        {
            var command = new ComGeneralPurpose(Expansion1Classification.DETERIORATION_DIAGNOSIS)
            {
                FuncNo = Convert.ToByte(funcNo),
                Expansion1 = (byte)Expansions.Expansion1,
                Expansion2 = (byte)Expansions.Expansion2,
                Expansion3 = (byte)Expansions.Expansion3,
                Expansion4 = (byte)Expansions.Expansion4
            };
            // If no communication delegate was given, the send counts as a failure.
            bool result = getCom != null ? getCom().SendCommand(command) : false;
            value = command.ResultValue;

            return result;
        }

        /// <summary>
        /// Reads one parameter by assortment and number. The value is taken from the command
        /// whether or not the read succeeded.
        /// </summary>
        private bool ReadPararameter(int assortment, int no, bool isSigned, out long value)
        {
            var command = new ComUserParameterReadSingle(assortment, no, isSigned);
            bool result = getCom != null ? getCom().SendCommand(command) : false;
            value = command.Value;

            return result;
        }

        private EstimationValueInfo GetEstimatedValues(EstimationCombi info ,int state, string unit)
        {
            bool enableCurrentValue = false;
            int currentValue = -1;
            // If the current-value read fails, the value stays -1 and its flag stays false.
            if (GetDiagnosticInfo(info.FuncNo, out int diagnoseValue)) {
                enableCurrentValue = true;
                currentValue = diagnoseValue;
            }

            bool enableUpperLimit = false;
            long upperLimit = -1;
            // The Parameter helpers split each parameter id into assortment and number. On failure
            // the limit holds whatever the command returned, so callers should rely on the flag
            // rather than on -1.
            if (ReadPararameter(Parameter.GetAnssrotment(info.UpperLimitParameterId),
                                Parameter.GetNo(info.UpperLimitParameterId),
                                true, out upperLimit)) {
                enableUpperLimit = true;
            }

            bool enableLowerLimit = false;
            long lowerLimit = -1;
            if (ReadPararameter(Parameter.GetAnssrotment(info.LowerLimitParameterId),
                                Parameter.GetNo(info.LowerLimitParameterId),
                                true, out lowerLimit)) {
                enableLowerLimit = true;
            }

            // The item is in error when its bit is set in the status word. For example, ErrorBit 6
            // masks 64, so a status of 0x40 marks the inertia ratio as in error.
            bool isError = ((state & (int)Math.Pow(2, info.ErrorBit)) > 0);

            return new EstimationValueInfo(
                enableCurrentValue, currentValue,
                enableUpperLimit, upperLimit,
                enableLowerLimit, lowerLimit,
                isError, unit);
        }
    }
}

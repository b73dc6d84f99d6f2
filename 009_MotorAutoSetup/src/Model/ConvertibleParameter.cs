/*
 * Describes one parameter, identified by an assort group and a number, whose name and unit can
 * differ per motor kind, and builds its display label. PartsList is indexed by MotorType minus
 * one, so its entries must be in Linear, Rotary, VCM order. The label also depends on the shared
 * manager's IsDecimal setting.
 */
using System.Collections.Generic;

namespace MotorAutoSetup.Model
{
    public class ConvertibleParameter
    {
        public ConvertibleParameter(int assort, int no, List<ConvertibleParameterParts> partsList, ConvertibleType type)
        {
            this.Assort = assort;
            this.No = no;
            this.PartsList = partsList;
            this.Type = type;
        }

        /// <summary>
        /// The aliases share values with the first four names, so None, LinearAndRotary and
        /// LinearEqualRotary are all 0 and cannot be told apart at run time.
        /// </summary>
        public enum ConvertibleType
        {
            LinearEqualRotary,
            RotaryEqualVCM,
            LinearEqualVCM,
            AllDifferent,
            LinearAndRotary = LinearEqualRotary,
            None = LinearEqualRotary,
            B2 = RotaryEqualVCM,
            B3 = LinearEqualVCM,
            Abnormal = AllDifferent
        }

        /// <summary>
        /// Numbering starts at 1 so that subtracting 1 gives a zero-based PartsList index.
        /// </summary>
        public enum MotorType
        {
            Linear = 1,
            Rotary,
            VCM,
        }

        public int Assort { get; private set; }

        public int No { get; private set; }

        public ConvertibleType Type { get; private set; }

        public List<ConvertibleParameterParts> PartsList { get; set; }

        public string GetConvertibleLabel(MotorType type)
        {
            // Linear (1) maps to index 0 and VCM (3) maps to index 2; a PartsList too short for
            // the index makes the list indexer throw ArgumentOutOfRangeException.
            int index = (int)type - 1;
            var parameterParts = PartsList[index];

            // 付加単位を取得する
            string unit;
            if (string.IsNullOrEmpty(parameterParts.Unit))
            {
                unit = string.Empty;
            }
            else if (parameterParts.DecimalPlaces != 0 && !MotorAutoSetupManager.Instance.IsDecimal)
            {
                unit = parameterParts.IncreaseValue.ToString($"F{parameterParts.DecimalPlaces}") + parameterParts.Unit;
            }
            else
            {
                unit = parameterParts.Unit;
            }

            string label;
            if (string.IsNullOrEmpty(unit))
            {
                // Assort 3 and No 5 give "Pr3.05 " plus the part name, because No is zero-padded
                // to two digits; the other branch appends " [unit]".
                label = string.Format("Pr{0}.", this.Assort) + this.No.ToString("D2") + " " + parameterParts.Name;
            }
            else
            {
                label = string.Format("Pr{0}.", this.Assort) + this.No.ToString("D2") + " " + parameterParts.Name + " [" + unit + "]";
            }
            return label;
        }
    }

    public class ConvertibleParameterParts
    {
        public string Name { get; set; }

        public string Unit { get; set; }

        public double IncreaseValue { get; set; }

        public int DecimalPlaces { get; set; }
    }
}

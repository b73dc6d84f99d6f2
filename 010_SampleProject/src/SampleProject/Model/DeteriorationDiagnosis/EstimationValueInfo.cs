/*
 * Holds one diagnosis item's current value and its upper and lower limits, each with a flag
 * telling whether it was read, plus an error flag and a unit.
 */
namespace SampleProject.Model.DeteriorationDiagnosis
{
    public class EstimationValueInfo
    {
        /// <summary>
        /// The constructor overwrites these -1 initializers with the caller's values. Check the
        /// matching flag before using a value.
        /// </summary>
        public int CurrentValue { get; } = -1;
        public long UpperLimit { get; } = -1;
        public long LowerLimit { get; } = -1;
        public string Unit { get; } = string.Empty;

        public EstimationValueInfo(bool isEnableCurrentValue, int currentValue, 
            bool isEnableUpperLimit, long upperLimit, 
            bool isEnableLowerLimit, long lowerLimit,
            bool isError, string unit)
        {
            IsEnableCurrentValue = isEnableCurrentValue;
            CurrentValue = currentValue;
            IsEnableUpperLimit = isEnableUpperLimit;
            UpperLimit = upperLimit;
            IsEnableLowerLimit = isEnableLowerLimit;
            LowerLimit = lowerLimit;
            IsError = isError;
            // The unit may be null when no parameter database entry matched the item.
            Unit = unit;
        }

        public bool IsEnableCurrentValue { get; }
        public bool IsEnableUpperLimit { get; }
        public bool IsEnableLowerLimit { get; }
        public bool IsError { get; }
    }
}

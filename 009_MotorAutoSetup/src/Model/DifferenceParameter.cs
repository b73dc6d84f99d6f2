/*
 * A snapshot of one parameter for the difference list. Every value is copied once from a
 * ParametersConfig at construction and is read-only afterwards.
 */
namespace MotorAutoSetup.Model
{
    /// <summary>
    /// 差分パラメータ (アンプの値と書き込む値の組)
    /// </summary>
    public class DifferenceParameter
    {
        /// <summary>
        /// Only values and strings are taken, not the config object, so later edits of the
        /// ParametersConfig leave this entry unchanged.
        /// </summary>
        public DifferenceParameter(ParametersConfig parametersConfig)
        {
            this.Assort = parametersConfig.Assort;
            this.No = parametersConfig.No;
            this.Label = parametersConfig.Label;
            this.Unit = parametersConfig.Unit;
            this.SettingValue = parametersConfig.SettingValue;
            this.DisplayValue = parametersConfig.DisplayValue;
        }

        public int Assort { get; private set; }
        public int No { get; private set; }
        public string Label { get; private set; }
        public string Unit { get; private set; }
        /// <summary>変更前 (アンプ) の値</summary>
        public long SettingValue { get; private set; }
        /// <summary>変更後の値</summary>
        public long DisplayValue { get; private set; }
    }
}

/*
 * Builds one row comparing a displayed parameter with a setting parameter that share an Id. It
 * keeps both raw values and a text form of each, chosen by the parameter's input type. The
 * constructor copies the descriptive fields from the display side and takes only the value and its
 * string from the setting side, while ValueToDisplayString does the per-type formatting.
 */
using SampleProject.Types.Enums;
using System;

namespace SampleProject.Model.ParameterSettings
{
    public class DifferenceParameter
    {
        public DifferenceParameter(Parameter displayParameter, Parameter settingParameter, string ampDisplayName = "")
        {
            // When the Ids differ nothing is copied: IsSelected stays false, the numbers stay 0
            // and every string property stays null, AmpDisplayName included.
            if (displayParameter.Id == settingParameter.Id)
            {
                this.IsSelected = true;
                this.Id = displayParameter.Id;
                this.Assrotment = displayParameter.Assrotment;
                this.No = displayParameter.No;
                this.ObjectCode = displayParameter.ObjectCode;
                this.ParameterName = displayParameter.Name;
                this.ObjectName = displayParameter.ObjectName;
                this.DisplayParameterValue = displayParameter.Value;
                this.SettingParameterValue = settingParameter.Value;
                this.DisplayParameterString = this.ValueToDisplayString(displayParameter);
                this.SettingParameterString = this.ValueToDisplayString(settingParameter);
                this.DisplayParamterNo = displayParameter.ParameterDisplayCode;
                this.AmpDisplayName = ampDisplayName;
            }
        }

        public bool IsSelected { get; set; }

        public int Id { get; private set; }

        public int Assrotment { get; private set; }

        public int No { get; private set; }

        public string DisplayParamterNo { get; }

        public string ObjectCode { get; }

        public string ParameterName { get; }

        public string ObjectName {get; }

        public long DisplayParameterValue { get; }

        public long SettingParameterValue { get; }

        public string DisplayParameterString { get; }

        public string SettingParameterString { get; }

        public string AmpDisplayName { get; set; }

        /// <summary>
        /// オブジェクト名を取得する
        /// </summary>
        public static string GetObjectName(int anssrotment, int no) => $"Pr.{anssrotment}.{no:000}";

        /// <summary>
        /// Turns a raw value into text according to its input type; any type not listed gives an
        /// empty string.
        /// </summary>
        private string ValueToDisplayString(Parameter param)
        {
            switch (param.InputType)
            {
                case InputTypes.INT:
                    return param.Value.ToString();
                case InputTypes.DOUBLE:
                    // Scales the raw value by the step and shows as many decimals as the step has.
                    // For example, Value 25 with IncreaseValue 0.1 gives 2.5, and the digit count
                    // is |log10 0.1| = 1, so the result is "2.5". A step of 0, or of 1 and above,
                    // shows no decimals.
                    double dispVal = param.Value * param.IncreaseValue;
                    int digit = param.IncreaseValue.Equals(0) || param.IncreaseValue >= 1 ? 0 : (int)Math.Abs(Math.Log10(param.IncreaseValue));
                    return dispVal.ToString($"F{digit}");
                case InputTypes.ENUM:
                    // Items are indexed from Min, so Min 1 and Value 3 picks SelectItems[2]; an
                    // index outside the array falls back to the number itself.
                    long index = param.Value - param.Min;
                    if (index < 0 || index >= param.SelectItems.Length)
                    {
                        return param.Value.ToString();
                    }
                    return param.SelectItems[index];
                case InputTypes.BOOL:
                    // Here Value is the index itself, and the label is used only when there are at
                    // least two items and Value is below their count.
                    if (param.SelectItems.Length < 2 || param.Value >= param.SelectItems.Length)
                    {
                        return param.Value.ToString();
                    }
                    return param.SelectItems[(int)param.Value];
                default:
                    return string.Empty;
            }
        }
    }
}

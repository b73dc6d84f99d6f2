/*
 * Models one drive parameter as a bindable value kept in three copies: Value for communication,
 * SettingValue for what the amplifier holds and DisplayValue for what the screen edits.
 * NumericValue, DecimalValue, SelectedIndex and DisplayValueString are all derived from
 * DisplayValue. A real change of DisplayValue raises PropertyChanged for all of them and then the
 * value-change event. NumericValue clamps to Min..Max, DecimalValue scales by IncreaseValue, and
 * SelectedIndex counts the selection items from Min.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// 入力方法 (数値入力/選択入力)
    /// </summary>
    public enum ParameterInputType
    {
        NumericInput,
        SelectInput
    }

    /// <summary>
    /// One drive parameter: its definition, the value set in the amplifier (SettingValue) and the
    /// value shown and edited on screen (DisplayValue).
    /// </summary>
    public class ParametersConfig : INotifyPropertyChanged
    {
        /// <summary>
        /// The host's input kind: Combo gives a selection list, None a numeric input.
        /// </summary>
        public enum InputTypes
        {
            None,
            Combo
        }

        private long displayValue;

        /// <summary>
        /// All three values start equal, so a new parameter carries no pending edit. A null item
        /// list becomes empty, and an IncreaseValue of 0 becomes 1, so DecimalValue's setter has no
        /// zero divisor for a parameter built that way.
        /// </summary>
        public ParametersConfig(int assort, int no, string name, InputTypes inputType, string unit, long value, long max, long min, string[] input, double increaseValue, int decimalPlaces, long attribute)
        {
            this.Assort = assort;
            this.No = no;
            this.Name = name;
            this.InputType = inputType == InputTypes.Combo ? ParameterInputType.SelectInput : ParameterInputType.NumericInput;
            this.Unit = unit;
            this.Max = max;
            this.Min = min;
            this.SelectionItems = input == null ? new List<string>() : new List<string>(input);
            this.IncreaseValue = increaseValue == 0 ? 1 : increaseValue;
            this.DecimalPlaces = decimalPlaces;
            this.Attribute = attribute;
            this.Value = value;
            this.SettingValue = value;
            // Writes the field, not the property, so construction raises no events.
            this.displayValue = value;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// 表示値変更イベント
        /// </summary>
        public event Action<ParametersConfig> ParameterValueChangeEventHandler;

        public int Assort { get; private set; }
        public int No { get; private set; }
        public string Name { get; set; }
        public string Unit { get; set; }
        public double IncreaseValue { get; set; }
        public int DecimalPlaces { get; set; }
        public long Attribute { get; private set; }
        public long Max { get; private set; }
        public long Min { get; private set; }
        public ParameterInputType InputType { get; private set; }
        public List<string> SelectionItems { get; private set; }

        /// <summary>
        /// 通信用の値 (読み込んだ値、送信する値)
        /// </summary>
        public long Value { get; set; }

        /// <summary>
        /// アンプに設定されている値
        /// </summary>
        public long SettingValue { get; set; }

        /// <summary>
        /// 画面表示用の値
        /// </summary>
        public long DisplayValue
        {
            get { return this.displayValue; }
            set
            {
                // An equal value returns early, so setting the same value again notifies nobody.
                if (this.displayValue == value)
                {
                    return;
                }
                this.displayValue = value;
                // Bindings are notified before the value-change event, so its listeners, such as
                // ServoAmp's motor-type handler, run after the views were told.
                this.UpdateDecimal();
                this.ParameterValueChangeEventHandler?.Invoke(this);
            }
        }

        /// <summary>
        /// 数値入力の値。範囲外の値は最小値、最大値に丸める。
        /// </summary>
        public long NumericValue
        {
            get { return this.DisplayValue; }
            set
            {
                // Clamped: with Min 0 and Max 1000, input 1500 stores 1000 and -5 stores 0.
                // NumericValue is raised even when DisplayValue did not change, so a box showing
                // 1500 is reset to 1000.
                this.DisplayValue = Math.Max(this.Min, Math.Min(this.Max, value));
                this.OnPropertyChanged(nameof(this.NumericValue));
            }
        }

        /// <summary>
        /// 小数表示の値 (DisplayValue × IncreaseValue)
        /// </summary>
        public double DecimalValue
        {
            // Example: DisplayValue 15 with IncreaseValue 0.1 and one decimal place gives 1.5.
            // Setting 1.53 gives round(15.3) = 15, which is then clamped; halves round to even.
            get { return Math.Round(this.DisplayValue * this.IncreaseValue, this.DecimalPlaces); }
            set { this.NumericValue = (long)Math.Round(value / this.IncreaseValue); }
        }

        /// <summary>
        /// 選択入力の選択位置 (最小値を 0 番目とする)
        /// </summary>
        public int SelectedIndex
        {
            get
            {
                // Items map from Min: with Min 1, DisplayValue 3 is item 2. A value outside the
                // list gives -1.
                long index = this.DisplayValue - this.Min;
                return index >= 0 && index < this.SelectionItems.Count ? (int)index : -1;
            }
            set
            {
                // Negative indices, which a list control reports when nothing is selected, are
                // ignored.
                if (value >= 0)
                {
                    this.DisplayValue = this.Min + value;
                }
            }
        }

        /// <summary>
        /// 表示文字列 (選択入力は項目名、小数表示時は小数)
        /// </summary>
        public string DisplayValueString
        {
            get
            {
                if (this.InputType == ParameterInputType.SelectInput)
                {
                    int index = this.SelectedIndex;
                    // A value with no matching item shows as the raw number.
                    return index >= 0 ? this.SelectionItems[index] : this.DisplayValue.ToString();
                }
                // The decimal form is used only for parameters with decimal places while the
                // manager's decimal mode is on. For example, 15 at 0.1 with one place shows "1.5",
                // and "15" otherwise.
                if (this.DecimalPlaces != 0 && MotorAutoSetupManager.Instance.IsDecimal)
                {
                    return this.DecimalValue.ToString($"F{this.DecimalPlaces}");
                }
                return this.DisplayValue.ToString();
            }
        }

        /// <summary>
        /// 表示ラベル (例: "Pr9.01 名称 [単位]")
        /// </summary>
        public string Label
        {
            get
            {
                // Builds a one-part convertible parameter only to reuse its label format, always
                // in the linear form. A new object is made on each read.
                var parts = new ConvertibleParameterParts { Name = this.Name, Unit = this.Unit, IncreaseValue = this.IncreaseValue, DecimalPlaces = this.DecimalPlaces };
                var convertible = new ConvertibleParameter(this.Assort, this.No, new List<ConvertibleParameterParts> { parts }, ConvertibleParameter.ConvertibleType.AllDifferent);
                return convertible.GetConvertibleLabel(ConvertibleParameter.MotorType.Linear);
            }
        }

        /// <summary>
        /// 小数表示切替時に表示を更新する
        /// </summary>
        public void UpdateDecimal()
        {
            // Raises every bindable property, because a change of the value or of the decimal mode
            // alters all of their texts.
            this.OnPropertyChanged(nameof(this.DisplayValue));
            this.OnPropertyChanged(nameof(this.NumericValue));
            this.OnPropertyChanged(nameof(this.DecimalValue));
            this.OnPropertyChanged(nameof(this.SelectedIndex));
            this.OnPropertyChanged(nameof(this.DisplayValueString));
            this.OnPropertyChanged(nameof(this.Label));
        }

        private void OnPropertyChanged(string name)
        {
            this.PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}

/*
 * Holds one axis row of a view-range settings dialog: the axis tag and title, the limits a user
 * may enter, and the editable minimum and maximum. Editing either bound clears the error flag.
 * Validate checks the pair against the limits, and the caller sets IsValidateError from the
 * result.
 */
using OxyPlot.Axes;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 表示範囲設定画面の軸1本分(入力できる範囲と表示範囲)
    /// </summary>
    public class GraphRangeItem : ViewModelBase
    {
        private double minimum;
        private double maximum;
        private bool isValidateError;

        /// <param name="axis">対象の軸</param>
        /// <param name="minimumForInputMinimum">最小値に入力できる下限</param>
        /// <param name="maximumForInputMaximum">最大値に入力できる上限</param>
        /// <param name="minimum">表示範囲の最小値</param>
        /// <param name="maximum">表示範囲の最大値</param>
        public GraphRangeItem(LinearAxis axis, double minimumForInputMinimum, double maximumForInputMaximum, double minimum, double maximum)
        {
            // A null axis, or a tag that is not a string, leaves AxisTag null; a null axis also
            // leaves AxisName null.
            AxisTag = axis?.Tag as string;
            AxisName = axis?.Title;
            MinimumForInputMinimum = minimumForInputMinimum;
            MaximumForInputMaximum = maximumForInputMaximum;
            // The fields are written directly, so construction raises no change notification and
            // IsValidateError starts false.
            this.minimum = minimum;
            this.maximum = maximum;
        }

        /// <summary>軸のタグ</summary>
        public string AxisTag { get; }

        /// <summary>軸の名前</summary>
        public string AxisName { get; }

        /// <summary>最小値に入力できる下限</summary>
        public double MinimumForInputMinimum { get; }

        /// <summary>最大値に入力できる上限</summary>
        public double MaximumForInputMaximum { get; }

        /// <summary>表示範囲の最小値</summary>
        public double Minimum
        {
            get => minimum;
            set
            {
                minimum = value;
                // Any new value clears a shown error, so the flag reflects the last validation
                // only until the user edits again.
                IsValidateError = false;
                OnPropertyChanged(() => Minimum);
            }
        }

        /// <summary>表示範囲の最大値</summary>
        public double Maximum
        {
            get => maximum;
            set
            {
                maximum = value;
                IsValidateError = false;
                OnPropertyChanged(() => Maximum);
            }
        }

        /// <summary>入力エラーがあるか</summary>
        public bool IsValidateError
        {
            get => isValidateError;
            set
            {
                isValidateError = value;
                OnPropertyChanged(() => IsValidateError);
            }
        }

        /// <summary>画面を開いた時の表示範囲を設定する</summary>
        public void SetInitValue(double minimum, double maximum)
        {
            // Goes through the property setters, so the view is notified and any error flag is
            // cleared.
            Minimum = minimum;
            Maximum = maximum;
        }

        /// <summary>最小 &lt; 最大で、入力できる範囲内か</summary>
        public bool Validate()
        {
            // The minimum must be strictly below the maximum, so equal bounds fail. For example,
            // with limits 0 and 100, the ranges 10 to 10 and -5 to 50 fail, while 10 to 50 passes.
            return Minimum < Maximum && Minimum >= MinimumForInputMinimum && Maximum <= MaximumForInputMaximum;
        }
    }
}

/*
 * Numeric up/down control with plus and minus buttons. The value lives in one of three bindable
 * properties chosen by mode: Value (double) when DecimalPlaces is above 0, otherwise LongValue
 * when IsLongValue is set, otherwise IntValue. Each click moves the active value by StepValue only
 * if the result stays within Minimum and Maximum, and a step that would cross a bound is refused
 * rather than clamped. The value properties and mode flag bind two-way by default so clicks flow
 * back to the source, while limits, step and decimal places bind one-way.
 */
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.UserControls.Stepper
{
    /// <summary>
    /// Interaction logic for Stepper.xaml
    /// </summary>
    public partial class Stepper : UserControl
    {
        /// <summary>
        /// 最小数値
        /// </summary>
        public static readonly DependencyProperty MinimumProperty =
            DependencyProperty.Register(nameof(Minimum),
                typeof(double),
                typeof(Stepper),
                new FrameworkPropertyMetadata());
        /// <summary>
        /// 最小値
        /// </summary>
        public double Minimum
        {
            // Minimum, Maximum and StepValue are registered without a default, so they start at
            // 0.0. With all three left at 0 a click adds or subtracts 0 or is refused, and the
            // value never moves.
            get => (double)GetValue(MinimumProperty);
            set => SetValue(MinimumProperty, value);
        }

        /// <summary>
        /// 最大値
        /// </summary>
        public static readonly DependencyProperty MaximumProperty =
            DependencyProperty.Register(nameof(Maximum),
                typeof(double),
                typeof(Stepper),
                new FrameworkPropertyMetadata());
        /// <summary>
        /// 最大値
        /// </summary>
        public double Maximum
        {
            get => (double)GetValue(MaximumProperty);
            set => SetValue(MaximumProperty, value);
        }

        /// <summary>
        /// long型値
        /// </summary>
        public static readonly DependencyProperty LongValueProperty =
            DependencyProperty.Register(nameof(LongValue),
                typeof(long),
                typeof(Stepper),
                new FrameworkPropertyMetadata(0L, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// long型値
        /// </summary>
        public long LongValue
        {
            // Used only in integer mode with IsLongValue true, and the handlers cast StepValue to
            // long before adding.
            get => (long)GetValue(LongValueProperty);
            set => SetValue(LongValueProperty, value);
        }


        /// <summary>
        /// 数値
        /// </summary>
        public static readonly DependencyProperty IntValueProperty =
            DependencyProperty.Register(nameof(IntValue),
                typeof(int),
                typeof(Stepper),
                new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// 数値
        /// </summary>
        public int IntValue
        {
            // Default integer store, used when DecimalPlaces is 0 or below and IsLongValue is
            // false.
            get => (int)GetValue(IntValueProperty);
            set => SetValue(IntValueProperty, value);
        }

        /// <summary>
        /// long型値
        /// </summary>
        public static readonly DependencyProperty IsLongValueProperty =
            DependencyProperty.Register(nameof(IsLongValue),
                typeof(bool),
                typeof(Stepper),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// long型値
        /// </summary>
        public bool IsLongValue
        {
            get => (bool)GetValue(IsLongValueProperty);
            set => SetValue(IsLongValueProperty, value);
        }

        /// <summary>
        /// 小数値の指定
        /// </summary>
        public static readonly DependencyProperty DecimalPlacesProperty =
            DependencyProperty.Register(nameof(DecimalPlaces),
                typeof(int),
                typeof(Stepper),
                new FrameworkPropertyMetadata(0)); //0-> 整数 or 1以上小数指定
        /// <summary>
        /// 小数値の指定
        /// </summary>
        public int DecimalPlaces
        {
            // Only the sign matters in the handlers. Any value above 0 switches to the double
            // Value, and 0 or below uses the integer stores.
            get => (int)GetValue(DecimalPlacesProperty);
            set => SetValue(DecimalPlacesProperty, value);
        }

        /// <summary>
        /// 数値
        /// </summary>
        public static readonly DependencyProperty ValueProperty =
            DependencyProperty.Register(nameof(Value),
                typeof(double),
                typeof(Stepper),
                new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// 数値
        /// </summary>
        public double Value
        {
            // Double store used only while DecimalPlaces is above 0. IntValue and LongValue are
            // left untouched in that mode, and the reverse holds in integer mode.
            get => (double)GetValue(ValueProperty);
            set => SetValue(ValueProperty, value);
        }

        /// <summary>
        /// １ステップ値
        /// </summary>
        public static readonly DependencyProperty StepValueProperty =
            DependencyProperty.Register(nameof(StepValue),
                typeof(double),
                typeof(Stepper),
                new FrameworkPropertyMetadata());
        /// <summary>
        /// １ステップ値
        /// </summary>
        public double StepValue
        {
            get => (double)GetValue(StepValueProperty);
            set => SetValue(StepValueProperty, value);
        }
        /// <summary>
        /// 直接入力の無効化
        /// </summary>
        public bool IsDisabledDirectInput
        {
            get => (bool)GetValue(IsDisabledDirectInputProperty);
            set => SetValue(IsDisabledDirectInputProperty, value);
        }
        public static readonly DependencyProperty IsDisabledDirectInputProperty =
            DependencyProperty.Register(nameof(IsDisabledDirectInput),
                typeof(bool),
                typeof(Stepper),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        /// <summary>
        /// コンストラクタ。
        /// </summary>
        public Stepper()
        {
            InitializeComponent();
            // Setting the inner panel's DataContext rather than the control's lets markup inside
            // the panel bind to the control's own properties. Bindings placed on the Stepper by
            // its user still resolve against the inherited outer DataContext.
            MainPanel.DataContext = this;
        }
        /// <summary>
        /// +ボタン処理
        /// </summary>
        void PlusButton_Click(object sender, RoutedEventArgs e)
        {
            if (DecimalPlaces > 0)
            {
                // The check happens before adding. Value 9.5, StepValue 1 and Maximum 10 give
                // 10.5, so the click is ignored and Value stays 9.5 instead of stopping at 10.
                if (Value + StepValue <= Maximum)
                {
                    Value += StepValue;
                }
            }
            else
            {
                if (IsLongValue)
                {
                    // StepValue is truncated toward zero, so 2.9 steps by 2, and any step below 1
                    // becomes 0, so integer modes never move with a fractional step smaller than
                    // one. The sum is widened to double for the comparison.
                    if (LongValue + (long)StepValue <= Maximum)
                    {
                        LongValue += (long)StepValue;
                    }
                }
                else
                {
                    // Same rule with an int cast: IntValue 8, StepValue 3 and Maximum 10 give 11,
                    // so the click is refused.
                    if (IntValue + (int)StepValue <= Maximum)
                    {
                        IntValue += (int)StepValue;
                    }
                }
            }
        }

        /// <summary>
        /// -ボタン処理
        /// </summary>
        void MinusButton_Click(object sender, RoutedEventArgs e)
        {
            if (DecimalPlaces > 0)
            {
                // Mirror of the plus check against Minimum. Value 0.5, StepValue 1 and Minimum 0
                // give −0.5, so nothing changes.
                if (Value - StepValue >= Minimum)
                {
                    Value -= StepValue;
                }
            }
            else
            {
                if (IsLongValue)
                {
                    // Truncation applies here too, so StepValue 1.5 subtracts 1.
                    if (LongValue - (long)StepValue >= Minimum)
                    {
                        LongValue -= (long)StepValue;
                    }
                }
                else
                {
                    if (IntValue - (int)StepValue >= Minimum)
                    {
                        IntValue -= (int)StepValue;
                    }
                }
            }
        }
    }
}

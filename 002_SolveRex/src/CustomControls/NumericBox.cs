/*
 * A TextBox for numbers that filters keystrokes, commits the typed text into a typed value
 * property and rewrites the text in a fixed format. DecimalPlaces and IsLongValue choose the mode:
 * zero places without IsLongValue uses IntValue, zero places with IsLongValue uses LongValue, and
 * any other combination uses the double Value. OnTextInput rejects characters that cannot be part
 * of a number. TextValueInputed runs on Enter, on losing keyboard focus and on enabled changes; it
 * parses the text and checks it against Minimum and Maximum. It then either stores the value or
 * restores the previous one and raises an error event. Property-changed callbacks reformat Text
 * whenever a value or format property changes.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SolriroCommon.Logs;
using Microsoft.VisualBasic;

namespace SolveRex.CustomControls
{
    public class NumericBox : TextBox
    {
        /// <summary>
        /// When true, a mouse press that brings focus to the box is not marked handled, so it keeps
        /// routing as usual.
        /// </summary>
        protected bool IsNumericKeypad { get; set; } = false;

        /// <summary>
        /// DecimalPlaces(小数点位置)プロパティー
        /// </summary>
        public static readonly DependencyProperty DecimalPlacesProperty =
            DependencyProperty.Register("DecimalPlaces", typeof(int), typeof(NumericBox), new FrameworkPropertyMetadata(0, DecimalPlacesPropertyChanged));

        /// <summary>
        /// IsLongValue(Longで取得)プロパティー
        /// </summary>
        public static readonly DependencyProperty IsLongValueProperty =
            DependencyProperty.Register("IsLongValue", typeof(bool), typeof(NumericBox), new FrameworkPropertyMetadata(false, DecimalPlacesPropertyChanged));

        /// <summary>
        /// ValueName(変数名)プロパティー
        /// </summary>
        public static readonly DependencyProperty ValueNameProperty =
            DependencyProperty.Register("ValueName", typeof(string), typeof(NumericBox), new PropertyMetadata(null));

        /// <summary>
        /// IntValue(値)プロパティー
        /// </summary>
        public static readonly DependencyProperty IntValueProperty =
            DependencyProperty.Register("IntValue", typeof(int), typeof(NumericBox), new FrameworkPropertyMetadata(int.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, ValuePropertyChanged));

        /// <summary>
        /// LongValue(値)プロパティー
        /// </summary>
        public static readonly DependencyProperty LongValueProperty =
            DependencyProperty.Register("LongValue", typeof(long), typeof(NumericBox), new FrameworkPropertyMetadata(long.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, ValuePropertyChanged));

        /// <summary>
        /// Value(値)プロパティー
        /// </summary>
        public static readonly DependencyProperty ValueProperty =
            DependencyProperty.Register("Value", typeof(double), typeof(NumericBox), new FrameworkPropertyMetadata(double.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, ValuePropertyChanged));

        /// <summary>
        /// Minimum(最小値)プロパティー
        /// </summary>
        public static readonly DependencyProperty MinimumProperty =
            DependencyProperty.Register("Minimum", typeof(double), typeof(NumericBox), new PropertyMetadata(double.MinValue));

        /// <summary>
        /// Maximum(最大値)プロパティー
        /// </summary>
        public static readonly DependencyProperty MaximumProperty =
            DependencyProperty.Register("Maximum", typeof(double), typeof(NumericBox), new PropertyMetadata(double.MaxValue));

        /// <summary>
        /// 入力値の変換失敗時のイベント
        /// </summary>
        public event Action<NumericBox, string, KeyboardFocusChangedEventArgs> InputValidationError;

        /// <summary>
        /// 入力値の範囲外時のイベント
        /// </summary>
        public event Action<NumericBox, double, KeyboardFocusChangedEventArgs> InputRageError;

        /// <summary>
        /// ValueName(変数名)プロパティー
        /// </summary>
        public string ValueName
        {
            get { return (string)GetValue(ValueNameProperty); }
            set { SetValue(ValueNameProperty, value); }
        }

        /// <summary>
        /// DecimalPlaces(小数点位置)プロパティー
        /// </summary>
        public int DecimalPlaces
        {
            get { return (int)GetValue(DecimalPlacesProperty); }
            set { SetValue(DecimalPlacesProperty, value); }
        }

        /// <summary>
        /// IsLongValue(Longで取得)プロパティー
        /// </summary>
        public bool IsLongValue
        {
            get { return (bool)GetValue(IsLongValueProperty); }
            set { SetValue(IsLongValueProperty, value); }
        }

        /// <summary>
        /// IntValue(値)プロパティー
        /// </summary>
        public int IntValue
        {
            get { return (int)GetValue(IntValueProperty); }
            set { SetValue(IntValueProperty, value); }
        }

        /// <summary>
        /// LongValue(値)プロパティー
        /// </summary>
        public long LongValue
        {
            get { return (long)GetValue(LongValueProperty); }
            set { SetValue(LongValueProperty, value); }
        }

        /// <summary>
        /// Value(値)プロパティー
        /// </summary>
        public double Value
        {
            get { return (double)GetValue(ValueProperty); }
            set { SetValue(ValueProperty, value); }
        }

        /// <summary>
        /// Maximum(最大値)プロパティー
        /// </summary>
        public double Maximum
        {
            get { return (double)GetValue(MaximumProperty); }
            set { SetValue(MaximumProperty, value); }
        }

        /// <summary>
        /// Minimum(最小値)プロパティー
        /// </summary>
        public double Minimum
        {
            get { return (double)GetValue(MinimumProperty); }
            set { SetValue(MinimumProperty, value); }
        }

        public NumericBox()
        {
            // Turns off the input method for this box, so typed characters reach OnTextInput
            // without IME composition.
            InputMethod.SetIsInputMethodEnabled(this, false);
            // Enabling or disabling the box commits the current text through TextValueInputed.
            this.IsEnabledChanged += OnIsEnabledChanged;
            // A non-null ToolTip is needed for the tooltip to open at all; OnToolTipOpening
            // replaces this empty string with the formatted value and range.
            this.ToolTip = string.Empty;
        }

        /// <summary>
        /// Narrows full-width characters first, then parses with int.TryParse, which uses the
        /// current culture; a full-width 5 becomes "5" and parses to 5. Through ref the caller gets
        /// the narrowed text back.
        /// </summary>
        protected static bool TryParse(ref string str, out int value)
        {
            value = 0;
            // The result is ignored: if the conversion throws, parsing goes on with the
            // unconverted text.
            StringNarrow(ref str);
            if (!int.TryParse(str, out value))
            {
                return false;
            }
            return true;
        }

        protected static bool TryParse(ref string str,out double value)
        {
            value = 0;
            StringNarrow(ref str);

            // Invariant culture is tried first, so "." always works as the separator. "1,5" fails
            // there, because NumberStyles.Float allows no group separators, and then parses as 1.5
            // under a culture whose decimal separator is a comma.
            if (!double.TryParse(str, NumberStyles.Float, CultureInfo.InvariantCulture.NumberFormat, out value))
            {
                // インバリアントカルチャで失敗したら現在のカルチャで再試行
                if (!double.TryParse(str, NumberStyles.Float, CultureInfo.CurrentCulture.NumberFormat, out value))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Converts wide characters to narrow ones with StrConv; when that throws, it logs, returns
        /// false and leaves str as it was.
        /// </summary>
        protected static bool StringNarrow(ref string str)
        {
            try
            {
                str = Strings.StrConv(str, VbStrConv.Narrow, 1041);
            }
            catch (Exception e)
            {
                // The log entry records the current thread culture's LCID together with the
                // exception message and stack trace.
                SolriroLog.Print(LogLevels.CAUTION, LogTypes.ERROR, string.Format("Exception in Microsoft.VisualBasic.Strings.StrConv(Current LCID:{0})\n{1}\n{2}",
                    System.Threading.Thread.CurrentThread.CurrentCulture.LCID.ToString(), e.Message, e.StackTrace));
                return false;
            }
            return true;
        }

        /// <summary>
        /// Shows exactly decimalDigit fractional digits and cuts off any extra digits rather than
        /// rounding. Example with 2 places: 1.236 gives valueText "1.236", idx 1 and figure 3 &gt;
        /// 2, so it returns the first 4 characters, "1.23"; 1.2 has figure 1 and goes to F2, giving
        /// "1.20".
        /// </summary>
        protected static string ConvertValueToText(double value, int decimalDigit)
        {
            // 小数点以下の有無
            string valueText = value.ToString("0.############################");
            // valueText is formatted with the current culture, so the separator is searched for in
            // that same culture; up to 28 fractional digits are kept.
            int idx = valueText.IndexOf(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
            // A whole number has no separator in valueText and goes straight to fixed-point
            // formatting, e.g. 5 with 2 places gives "5.00".
            if (idx == -1)
            {
                return value.ToString("F" + decimalDigit.ToString());
            }

            // 小数点以下の桁数計算
            int figure = valueText.Substring(idx + 1).Length;

            // 現在の桁数が入力小数点以下を超えている場合
            if (figure > decimalDigit)
            {
                // 超えた桁を切り捨てて表示
                return valueText.Substring(0, idx + 1 + decimalDigit);
            }

            return value.ToString("F" + decimalDigit.ToString());
        }

        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            if (e.Key == Key.Space)
            {
                // Space is stopped at key-down, before it can turn into text input.
                e.Handled = true;
            }
            else if (e.Key == Key.Return)
            {
                // Enter commits at once with null focus-change arguments, which is also what the
                // error events receive. It then selects everything, so the next keystroke replaces
                // the value.
                TextValueInputed(null);
                this.SelectAll();
            }

            this.OnKeyDown(e);
        }

        /// <summary>
        /// Decides whether to accept each typed piece of text; rejected text is marked handled
        /// before the base call.
        /// </summary>
        protected override void OnTextInput(TextCompositionEventArgs e)
        {
            // str is the text with the selection removed; e.g. Text "-12" with caret 1 and
            // selection length 2 gives "-".
            string str = this.Text.Remove(this.CaretIndex, this.SelectionLength);
            string insertStr = e.Text;

            // A minus sign is accepted only when Minimum is negative, the caret is at 0 and the
            // rest of the text has no minus yet; with Minimum 0 it is always refused.
            if (e.Text == CultureInfo.CurrentCulture.NumberFormat.NegativeSign)
            {
                if (0 <= Minimum)
                {
                    e.Handled = true;
                }
                else if (0 < this.CaretIndex)
                {
                    e.Handled = true;
                }
                else if (str.Contains(e.Text))
                {
                    e.Handled = true;
                }
            }
            else if (e.Text == CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            {
                // The decimal separator is refused in the integer modes (DecimalPlaces 0) and when
                // the remaining text already contains one.
                if (DecimalPlaces == 0)
                {
                    e.Handled = true;
                }
                else if (str.Contains(e.Text))
                {
                    e.Handled = true;
                }
            }
            else
            {
                if (DecimalPlaces == 0)
                {

                    // Nothing may be typed in front of an existing minus sign.
                    if (str.Contains(CultureInfo.CurrentCulture.NumberFormat.NegativeSign) && this.CaretIndex == 0)
                    {
                        e.Handled = true;
                    }
                    else
                    {
                        int value;
                        // Each typed piece must parse as an int by itself, so "7" is accepted and
                        // "a" is rejected.
                        if (!TryParse(ref insertStr, out value))
                        {
                            e.Handled = true;
                        }
                    }
                }
                else
                {
                    double value;

                    // 小数点位置
                    int idx = str.IndexOf(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);

                    // Same rule as in integer mode: no typing in front of an existing minus sign.
                    if (str.Contains(CultureInfo.CurrentCulture.NumberFormat.NegativeSign) && this.CaretIndex == 0)
                    {
                        e.Handled = true;
                    }
                    else if (idx != -1 && this.CaretIndex > idx)
                    {
                        // The fractional digit count matters only when the caret is after an
                        // existing separator; with DecimalPlaces 2, str "3.14" and the caret at
                        // the end, figure is 2, so a third digit is refused.
                        int figure = str.Substring(idx + 1).Length;

                        // 小数点以下の文字数がDecimalPlaces以上は入力不能にする
                        if (DecimalPlaces <= figure)
                        {
                            e.Handled = true;
                        }
                        else
                        {
                            // Below the limit, the typed text must still parse as a double by
                            // itself.
                            if (!TryParse(ref insertStr, out value))
                            {
                                e.Handled = true;
                            }
                        }
                    }
                    else
                    {
                        // Before the separator, or while there is none, only the parse check
                        // applies, so the integer part has no length limit.
                        if (!TryParse(ref insertStr, out value))
                        {
                            e.Handled = true;
                        }
                    }
                }
            }
            // The base runs in every case; whether the text goes in depends on the Handled flag
            // set above.
            base.OnTextInput(e);
        }

        protected override void OnGotFocus(RoutedEventArgs e)
        {
            // Selecting everything on focus lets the first keystroke replace the whole value.
            this.SelectAll();
            base.OnGotFocus(e);
        }

        protected override void OnPreviewMouseDown(MouseButtonEventArgs e)
        {
            // Only a press that arrives while focus is elsewhere is intercepted; presses inside an
            // already focused box pass by untouched.
            if (!this.IsKeyboardFocusWithin)
            {
                this.Focus();

                // 数値キーパッド以外ならイベントを処理済みにする
                if (!IsNumericKeypad)
                {
                    // Marking the press handled keeps later mouse handling from replacing the
                    // selection that OnGotFocus just made.
                    e.Handled = true;
                }
            }
        }

        protected bool ConvertTextToValue(string text, out double value)
        {
            // Works on a local copy of text, so the caller's string is not changed by the
            // narrowing.
            if (TryParse(ref text, out value))
            {
                return true;
            }
            return false;
        }

        protected bool ConvertTextToValue(string text, out int value)
        {
            if (TryParse(ref text, out value))
            {
                return true;
            }
            return false;
        }

        protected void TextValueInputed(KeyboardFocusChangedEventArgs e)
        {
            // The value currently stored for the active mode; it is used to restore Text when the
            // input is rejected.
            double nowValue;

            if (DecimalPlaces == 0 && !IsLongValue)
            {
                nowValue = IntValue;
            }
            else if (DecimalPlaces == 0 && IsLongValue)
            {
                nowValue = LongValue;
            }
            else
            {
                nowValue = Value;
            }

            double value;
            string beforeText;
            // The text is always parsed as double and compared with Minimum and Maximum
            // inclusively, whatever the mode; IntValue's mode also checks the int range.
            bool success = ConvertTextToValue(Text, out value);
            if (!success)
            {
                // 変換失敗
                beforeText = Text;
                // After a failed parse, Text is rebuilt from the stored value before
                // InputValidationError receives the rejected text. With IntValue 5 and text "1a",
                // the box shows "5" and the handler gets "1a".
                Text = ConvertValueToText(nowValue, DecimalPlaces);

                // 変換失敗のイベント
                if (InputValidationError != null)
                {
                    InputValidationError(this, beforeText, e);
                }
            }
            else if (value < Minimum || Maximum < value
                || (DecimalPlaces == 0 && !IsLongValue && (value < int.MinValue || int.MaxValue < value)))
            {
                // 範囲外
                Text = ConvertValueToText(nowValue, DecimalPlaces);

                // 範囲外のイベント
                if (InputRageError != null)
                {
                    // InputRageError receives the parsed out-of-range number; with Maximum 100 and
                    // text "150", the previous value is restored and 150 is reported.
                    InputRageError(this, value, e);
                }
            }
            else
            {
                // Valid input is formatted and parsed back, so extra fractional digits are cut off
                // before storing; with DecimalPlaces 2, "1.239" is stored as 1.23.
                beforeText = ConvertValueToText(value, DecimalPlaces);
                ConvertTextToValue(beforeText, out value);

                // 格納
                if (DecimalPlaces == 0 && !IsLongValue)
                {
                    // The cast drops any fraction; the int range check above keeps the double
                    // within int.
                    IntValue = (int)value;
                    // Setting the same value again fires no property callback, so Text is set here
                    // as well; with IntValue 5 and typed "005", the text still goes back to "5".
                    Text = ConvertValueToText(IntValue, 0);
                }
                else if (DecimalPlaces == 0 && IsLongValue)
                {
                    // In long mode only Minimum and Maximum bound the value before the cast.
                    LongValue = (long)value;
                    Text = ConvertValueToText(LongValue, 0);
                }
                else
                {
                    Value = value;
                    Text = ConvertValueToText(Value, DecimalPlaces);
                }
            }
        }

        protected override void OnPreviewLostKeyboardFocus(KeyboardFocusChangedEventArgs e)
        {
            // Commits before the base handler, so the error event handlers receive these focus
            // arguments and can set Handled to keep focus in the box; the text is then selected
            // again.
            TextValueInputed(e);
            base.OnPreviewLostKeyboardFocus(e);
            if (e.Handled)
            {
                this.SelectAll();
            }
        }

        protected override void OnToolTipOpening(ToolTipEventArgs e)
        {
            // The tooltip is rebuilt just before each opening, so it reflects the current text and
            // range.
            SetToolTip();
        }

        /// <summary>
        /// Builds the tooltip as the value, a newline and "(min - max)", in the active mode's
        /// number format. In integer mode with Text "12345", Minimum 0 and Maximum 99999, it reads
        /// "12,345" and "(0 - 99,999)" under a culture that uses commas for grouping.
        /// </summary>
        protected void SetToolTip()
        {
            string viewText;
            string minText;
            string maxText;

            if (DecimalPlaces == 0 && !IsLongValue)
            {
                int num;
                if (!int.TryParse(Text, out num)) // parse failed
                {
                    viewText = Text;
                }
                else
                {
                    viewText = num.ToString("N0");
                }

                // The untouched double defaults are shown as the int limits without grouping, for
                // example -2147483648.
                if (Minimum == double.MinValue)
                {
                    minText = int.MinValue.ToString();
                }
                else
                {
                    // Other bounds are cast to int, dropping any fraction, so Minimum 1.9 shows as
                    // 1.
                    minText = ((int)Minimum).ToString("N0");
                }

                if (Maximum == double.MaxValue)
                {
                    maxText = int.MaxValue.ToString();
                }
                else
                {
                    maxText = ((int)Maximum).ToString("N0");
                }
            }
            else if (DecimalPlaces == 0 && IsLongValue)
            {
                long num;
                if (!long.TryParse(Text, out num)) // parse failed
                {
                    viewText = Text;
                }
                else
                {
                    viewText = num.ToString("N0");
                }

                if (Minimum == double.MinValue)
                {
                    // The untouched double defaults are shown as the long limits without grouping.
                    minText = long.MinValue.ToString();
                }
                else
                {
                    minText = ((long)Minimum).ToString("N0");
                }

                if (Maximum == double.MaxValue)
                {
                    maxText = long.MaxValue.ToString();
                }
                else
                {
                    maxText = ((long)Maximum).ToString("N0");
                }
            }
            else
            {
                double num;
                // Text is parsed with the current culture and shown rounded to DecimalPlaces
                // digits; Minimum and Maximum are formatted the same way, even at their double
                // defaults.
                if (!double.TryParse(Text, out num)) // parse failed
                {
                    viewText = Text;
                }
                else
                {
                    viewText = num.ToString(string.Format("N{0}", DecimalPlaces));
                }

                minText = Minimum.ToString(string.Format("N{0}", DecimalPlaces));
                maxText = Maximum.ToString(string.Format("N{0}", DecimalPlaces));
            }


            this.ToolTip = viewText + "\n(" + minText + " - " + maxText + ")";
        }

        /// <summary>
        /// Shared by IntValue, LongValue and Value: the new value is turned into a string, parsed
        /// back as a double and formatted with the box's DecimalPlaces. A change to any of the
        /// three rewrites Text, whichever mode is active.
        /// </summary>
        private static void ValuePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            NumericBox nb = d as NumericBox;
            if (nb != null)
            {
                double newValue;
                string newValueStr = e.NewValue.ToString();
                TryParse(ref newValueStr, out newValue);

                nb.Text = ConvertValueToText(newValue, nb.DecimalPlaces);
            }
        }

        /// <summary>
        /// Reformats Text from the value property that the new DecimalPlaces and IsLongValue
        /// combination selects, so a mode switch shows that property's stored value and does not
        /// convert the old one.
        /// </summary>
        private static void DecimalPlacesPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            NumericBox nb = d as NumericBox;
            if (nb != null)
            {
                if (nb.DecimalPlaces == 0 && !nb.IsLongValue)
                {
                    nb.Text = ConvertValueToText(nb.IntValue, 0);
                }
                else if (nb.DecimalPlaces == 0 && nb.IsLongValue)
                {
                    nb.Text = ConvertValueToText(nb.LongValue, 0);
                }
                else
                {
                    nb.Text = ConvertValueToText(nb.Value, nb.DecimalPlaces);
                }
            }
        }

        private void OnIsEnabledChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Runs on both enabling and disabling, with null passed as the focus-change arguments.
            TextValueInputed(null);
        }
    }
}

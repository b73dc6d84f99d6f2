/*
 * A TextBox that edits a whole number held in the long Value, limited to the range Minimum through
 * Maximum. OnTextInput filters each typed chunk. The text is committed on Enter or on loss of
 * focus by TextValueInputed, which either stores a new Value or reverts the text and raises an
 * error event. Parsing first converts full-width characters to half-width, so full-width digits
 * are accepted. Every Value change, including one from a binding, rewrites Text through
 * ValuePropertyChanged.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SolriroCommon.Logs;
using Microsoft.VisualBasic;

namespace Gantry.CustomControls {
    public class NumericLongBox : TextBox {

        public NumericLongBox() {
            InputMethod.SetIsInputMethodSuspended(this, true);//IMEを無効にする
            InputMethod.SetIsInputMethodEnabled(this, false);//IMEを無効にする
        }

        /// <summary>
        /// Raised with the rejected text and the focus event args; the args are null when the
        /// commit came from the Enter key.
        /// </summary>
        public event Action<NumericLongBox, string, KeyboardFocusChangedEventArgs> InputValidationError;
        /// <summary>
        /// Raised with the parsed value that fell outside Minimum to Maximum.
        /// </summary>
        public event Action<NumericLongBox, long, KeyboardFocusChangedEventArgs> InputRageError;

        #region Dependency Properties
        public static readonly DependencyProperty ValueNameProperty = DependencyProperty.Register(nameof(ValueName), typeof(string), typeof(NumericLongBox), new PropertyMetadata(null));
        public string ValueName {
            get { return (string)GetValue(ValueNameProperty); }
            set { SetValue(ValueNameProperty, value); }
        }

        /// <summary>
        /// The default long.MaxValue also acts as an "unset" marker in EndInit; the property binds
        /// two-way by default.
        /// </summary>
        public static readonly DependencyProperty LongValueProperty = DependencyProperty.Register(nameof(Value), typeof(long), typeof(NumericLongBox), new FrameworkPropertyMetadata(long.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, ValuePropertyChanged));
        public long Value {
            get { return (long)GetValue(LongValueProperty); }
            set { SetValue(LongValueProperty, value); }
        }

        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register(nameof(Maximum), typeof(long), typeof(NumericLongBox), new PropertyMetadata(long.MaxValue));
        public long Maximum {
            get { return (long)GetValue(MaximumProperty); }
            set { SetValue(MaximumProperty, value); }
        }

        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register(nameof(Minimum), typeof(long), typeof(NumericLongBox), new PropertyMetadata(long.MinValue));
        public long Minimum {
            get { return (long)GetValue(MinimumProperty); }
            set { SetValue(MinimumProperty, value); }
        }
        #endregion

        #region Property
        protected bool IsNumericKeypad { get; set; }
        #endregion Property

        public override void EndInit() {
            base.EndInit();
            // Setting the value to itself would not fire the change callback. Going through 0
            // fires it twice, so Text ends up showing 9223372036854775807 instead of staying
            // empty.
            if (Value == long.MaxValue) {
                Value = 0;
                Value = long.MaxValue;
            }
        }

        /// <summary>
        /// Parses with long.TryParse under the current culture after narrowing. A failed narrowing
        /// is ignored and the unconverted text is parsed. Overflow such as "9223372036854775808"
        /// returns false.
        /// </summary>
        protected static bool TryParse(ref string str, out long value) {
            value = 0;
            StringNarrow(ref str);
            if (!long.TryParse(str, out value)) {
                return false;
            } else {
                return true;
            }
        }

        /// <summary>
        /// 文字列を半角変換します
        /// </summary>
        /// <param name="str">変換を行う文字列</param>
        protected static bool StringNarrow(ref string str) {
            try {
                // LCID 1041 (Japanese) makes VbStrConv.Narrow turn full-width characters such as
                // "５" into "5".
                str = Strings.StrConv(str, VbStrConv.Narrow, 1041);
            } catch (Exception ex) {
                // The failure is logged with the thread culture's LCID, and str is left unchanged.
                SolriroLog.Print(LogLevels.ERROR, LogTypes.SYSTEM, string.Format("Exception in Microsoft.VisualBasic.Strings.StrConv(Current LCID:{0})\n{1}\n{2}", Thread.CurrentThread.CurrentCulture.LCID.ToString(), ex.Message, ex.StackTrace));
                return false;
            }
            return true;
        }

        protected override void OnPreviewKeyDown(KeyEventArgs e) {

            // Spaces never reach the text.
            if (e.Key == Key.Space) {
                e.Handled = true;
            } else if (e.Key == Key.Return) {
                // Enter commits immediately and then selects the result for the next entry.
                this.TextValueInputed(null);
                this.SelectAll();
            }

            this.OnKeyDown(e);

        }

        protected override void OnTextInput(TextCompositionEventArgs e) {

            // Approximates the text that will remain after the typed text replaces the selection
            // at the caret.
            string firstText = Text.Remove(this.CaretIndex, this.SelectionLength);
            string comboText = e.Text;

            // A minus sign is accepted only if Minimum is negative, the caret is at the start, and
            // no minus remains in the rest of the text. With Minimum -10, text "5" and the caret
            // at 0, the result is "-5".
            if (e.Text == CultureInfo.CurrentCulture.NumberFormat.NegativeSign) {
                if (Minimum >= 0) {
                    e.Handled = true;
                } else if (CaretIndex > 0) {
                    e.Handled = true;
                } else if (firstText.Contains(e.Text)) {
                    e.Handled = true;
                }
            } else if (e.Text == CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) {
                // The decimal separator is let through here; the commit-time long parse then
                // rejects any text containing it.
                e.Handled = false;
            } else if (firstText.Contains(CultureInfo.CurrentCulture.NumberFormat.NegativeSign) && CaretIndex == 0) {
                e.Handled = true;
            } else if (!TryParse(ref comboText, out _)) {
                e.Handled = true;
            }

            base.OnTextInput(e);
        }

        protected override void OnGotFocus(RoutedEventArgs e) {
            this.SelectAll();
            base.OnGotFocus(e);
        }

        /// <summary>
        /// The first click only focuses the box. Unless IsNumericKeypad is set, the click is marked
        /// handled so the caret is not placed and OnGotFocus's select-all survives.
        /// </summary>
        protected override void OnPreviewMouseDown(MouseButtonEventArgs e) {
            if (!IsKeyboardFocusWithin) {
                this.Focus();
                if (!IsNumericKeypad) {
                    e.Handled = true;
                }
            }
        }

        protected bool ConvertTextToValue(string text, out long value) {
            if (TryParse(ref text, out value)) {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Failed parse: the text reverts to the old Value and InputValidationError is raised.
        /// Out-of-range value: the text reverts and InputRageError is raised. Otherwise Value is
        /// stored and Text is rewritten in canonical form.
        /// </summary>
        protected void TextValueInputed(KeyboardFocusChangedEventArgs e) {

            long oldValue = Value;

            if (!ConvertTextToValue(Text, out long inputValue)) {
                string errorText = Text;
                Text = oldValue.ToString();
                if (InputValidationError != null) {
                    InputValidationError(this, errorText, e);
                }
                return;
            }

            if ((inputValue < Minimum) || (Maximum < inputValue)) {
                Text = oldValue.ToString(); 
                if (InputRageError != null) {
                    InputRageError(this, inputValue, e);
                }
                return;
            }

            string preValueText = inputValue.ToString();

            ConvertTextToValue(preValueText, out inputValue);
            Value = inputValue;
            // This is needed when Value does not change, because the change callback does not run
            // then. For example, typing "００７" when Value is already 7 still normalizes the text to
            // "7".
            Text = Value.ToString();

        }

        /// <summary>
        /// The commit runs before the base handler. If an error handler marks e handled, which
        /// cancels the focus change, the text is selected for re-entry.
        /// </summary>
        protected override void OnPreviewLostKeyboardFocus(KeyboardFocusChangedEventArgs e) {

            this.TextValueInputed(e);
            base.OnPreviewLostKeyboardFocus(e);

            if (e.Handled) {
                this.SelectAll();
            }
        }

        /// <summary>
        /// Pushes each new Value into Text, which discards any uncommitted typing; if parsing fails
        /// the text becomes "0".
        /// </summary>
        private static void ValuePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) {
            if (d is NumericLongBox numBox) {
                long value;
                var text = e.NewValue.ToString();
                TryParse(ref text, out value);
                numBox.Text = value.ToString();
            }
        }
    }
}

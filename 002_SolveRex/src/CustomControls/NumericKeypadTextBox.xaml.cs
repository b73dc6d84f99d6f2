/*
 * Turns a NumericBox into a field whose input comes from a popup keypad: clicking a writable box
 * shows a NumericKeypad below it with the decimal and sign keys disabled, and losing keyboard
 * focus is passed on to the keypad.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    public class NumericKeypadTextBox : NumericBox
    {

        public NumericKeypadTextBox()
        {
            this.IsNumericKeypad = true;
            this.numPop.IsDecimalEnabled = false;
            this.numPop.IsNegateEnabled = false;
            this.numPop.Style = this.FindResource("SolriroKeypad") as Style;
            this.LostKeyboardFocus += NumericKeypadTextBox_LostKeyboardFocus;
            this.PreviewMouseLeftButtonDown += NumericKeypadTextBox_PreviewMouseLeftButtonDown;
        }

        void NumericKeypadTextBox_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (!((TextBox)sender).IsReadOnly)
            {
                this.numPop.ShowKeypad((UIElement)sender, PlacementMode.Bottom);
            }
        }

        void NumericKeypadTextBox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            numPop.LostKeyFocus();
        }

        /// <summary>
        /// The initializer runs before the constructor body, so the keypad already exists when the
        /// constructor configures it.
        /// </summary>
        private NumericKeypad numPop = new NumericKeypad();
    }
}

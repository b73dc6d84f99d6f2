/*
 * Makes a NumericBox turn each text edit into updated numeric values and push them to their
 * bindings. With EnableTextPropertyChanged true, each TextChanged parses the text as a double and
 * keeps it inside Minimum to Maximum. It then copies the number into LongValue and Value and
 * forces both bindings to update their sources.
 */
using SolveRex.CustomControls;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Interactivity;

namespace SampleProject.View.Behavior
{
    public static class NumericBoxBehavior
    {
        public static readonly DependencyProperty EnableTextPropertyChangedProperty =
            DependencyProperty.RegisterAttached(
                name: "EnableTextPropertyChanged",
                propertyType: typeof(bool),
                ownerType: typeof(NumericBoxBehavior),
                defaultMetadata: new FrameworkPropertyMetadata() { DefaultValue = false, PropertyChangedCallback = (d, e) => EnableTextPropertyChangedChanged(d, e) }
                );


        public static bool GetEnableTextPropertyChanged(DependencyObject obj) => (bool)obj.GetValue(EnableTextPropertyChangedProperty);
        public static void SetEnableTextPropertyChanged(DependencyObject obj, bool value) => obj.SetValue(EnableTextPropertyChangedProperty, value);

        private static void EnableTextPropertyChangedChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            NumericBox numericBox = sender as NumericBox;
            if (numericBox == null)
            {
                return;
            }

            // Removing first keeps at most one subscription, and makes false detach the handler.
            numericBox.TextChanged -= NumericBox_TextChanged;
            if (GetEnableTextPropertyChanged(numericBox))
            {
                numericBox.TextChanged += NumericBox_TextChanged;
                numericBox.DataContextChanged += NumericBox_DataContextChanged;


            }
        }

        private static void NumericBox_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
        }

        private static void NumericBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            NumericBox numericBox = sender as NumericBox;
            if (numericBox == null) return;



            // Text that does not parse as a double under the current culture, such as an empty box
            // or a lone minus sign, changes nothing.
            if (Double.TryParse(numericBox.Text, out double temp))
            {
                if (numericBox.LongValue != long.MaxValue && numericBox.LongValue != long.MinValue)
                {
                    double oldValue = numericBox.Value;
                    // Equal Minimum and Maximum turn the range check off. Otherwise an
                    // out-of-range entry falls back to the previous Value: with Minimum 0, Maximum
                    // 100 and Value 42, typing 150 stores 42.
                    if ((numericBox.Minimum != numericBox.Maximum) && (numericBox.Minimum > temp || numericBox.Maximum < temp))
                    {
                        temp = oldValue;
                    }

                    // The cast truncates toward zero, so text 12.7 gives LongValue 12 while Value
                    // keeps 12.7.
                    numericBox.LongValue = (long)temp;
                    numericBox.Value = temp;

                    BindingExpression ValueBE = BindingOperations.GetBindingExpression(numericBox, NumericBox.ValueProperty);
                    BindingExpression BindingExpression = BindingOperations.GetBindingExpression(numericBox, NumericBox.LongValueProperty);

                    // UpdateSource pushes the values to their sources at once, whatever
                    // UpdateSourceTrigger the bindings use. A property with no binding is skipped.
                    if (ValueBE != null)
                    {
                        ValueBE.UpdateSource();
                    }

                    if (BindingExpression != null)
                    {
                        BindingExpression.UpdateSource();
                    }


                }
            }
        }
    }
}

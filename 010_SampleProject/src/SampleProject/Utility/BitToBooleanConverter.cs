/*
 * Converts between an enum value and a bool for one flag, where the binding parameter is the
 * flag's member name. Convert reports whether that flag is set in the value, and ConvertBack
 * returns the named member only when the bool is true.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace SampleProject.Utility
{
    public class BitToBooleanConverter : IValueConverter
    {
        #region Implementation of IValueConverter

        /// <summary>
        /// 変換
        /// </summary>
        /// <param name="value">true/false</param>
        /// <param name="targetType">typeof(bool)</param>
        /// <param name="parameter">チェック対象</param>
        /// <param name="culture">culture</param>
        /// <returns>true/false</returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // A parameter that is not a string yields UnsetValue, so the binding falls back
            // instead of comparing.
            var bitPfield = parameter as string;
            if (bitPfield == null)
            {
                return DependencyProperty.UnsetValue;
            }

            int ti;
            // Rejects a value with no named member whose text is numeric, such as an integer cast
            // to the enum; a combination of [Flags] members prints as names, fails the parse, and
            // is still accepted.
            if (!Enum.IsDefined(value.GetType(), value) && int.TryParse(value.ToString(), out ti))
            {
                return DependencyProperty.UnsetValue;
            }

            Enum valueEnum = value as Enum;
            Enum targetEnum = Enum.Parse(value.GetType(), bitPfield) as Enum;

            // HasFlag is true when every bit of the named member is set in the value, so a member
            // whose value is zero always reads as true.
            return valueEnum?.HasFlag(targetEnum) ?? false;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var bitPfield = parameter as string;
            if (bitPfield == null)
            {
                return DependencyProperty.UnsetValue;
            }

            // Only true maps back to the named member; false returns UnsetValue, so clearing the
            // box writes nothing to the source.
            if (true.Equals(value))
            {
                return Enum.Parse(targetType, bitPfield);

            }
            else
            {
                return DependencyProperty.UnsetValue;
            }
        }

        #endregion
    }
}

/*
 * Lets a boolean control, such as a radio button's IsChecked, bind to an enum property by
 * comparing the enum value with the member named in the converter parameter.
 */
using System;

namespace MotorAutoSetup.View.Converters
{
    using System.Windows;
    using System.Windows.Data;

    public class EnumToBooleanConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string parameterString = parameter as string;
            if (parameterString == null)
            {
                return DependencyProperty.UnsetValue;
            }

            if (Enum.IsDefined(value.GetType(), value) == false)
            {
                return DependencyProperty.UnsetValue;
            }

            // The parameter is parsed as a member of the value's own enum type, so with value
            // Mode.B a parameter "B" gives true and "A" gives false.
            return Enum.Parse(value.GetType(), parameterString).Equals(value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string parameterString = parameter as string;
            if (parameterString == null)
            {
                return DependencyProperty.UnsetValue;
            }

            // Only a true value, meaning a checked control, is turned into the enum member named
            // by the parameter, so an unchecked control yields no enum value.
            if (true.Equals(value) == true)
            {
                return Enum.Parse(targetType, parameterString);
            }
            else
            {
                return DependencyProperty.UnsetValue;
            }
        }
    }
}

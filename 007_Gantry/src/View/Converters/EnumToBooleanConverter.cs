/*
 * Converts between an enum value and a flag telling whether it equals the member named by the
 * string converter parameter; only a true flag converts back to an enum value.
 */
namespace Gantry.View.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;

    /// <summary>
    /// enum値をboolean値へ変換するコンバーター
    /// </summary>
    public class EnumToBooleanConverter : IValueConverter
    {
        #region IValueConverter メンバ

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

            // The parameter is parsed as a member name of the value's own enum type, so a value of
            // B with parameter "B" gives true and with parameter "A" gives false.
            object parameterValue = Enum.Parse(value.GetType(), parameterString);

            return parameterValue.Equals(value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string parameterString = parameter as string;

            if (parameterString == null)
            {
                return DependencyProperty.UnsetValue;
            }

            // A false flag yields UnsetValue instead of a member, because false does not name any
            // single enum value.
            if (true.Equals(value))
            {
                return Enum.Parse(targetType, parameterString);
            }
            else
            {
                return DependencyProperty.UnsetValue;
            }
        }

        #endregion
    }
}

/*
 * Maps an int to Visibility by comparing it with the binding parameter parsed as an int, and maps
 * Visible back to that parameter's number.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace SampleProject.Utility
{
    public class IntToVisibilityConverter : IValueConverter
    {
        #region Convert(コンバート)

        /// <summary>
        /// コンバート
        /// </summary>
        /// <param name="value">int</param>
        /// <param name="targetType">targetType</param>
        /// <param name="parameter">int</param>
        /// <param name="culture">culture</param>
        /// <returns>Visibility</returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only a boxed int counts; any other value, or a parameter that is not an integer,
            // gives Collapsed. Value 2 with parameter "2" is Visible, and with "3" it is
            // Collapsed.
            if (value is int intValue)
            {
                if (int.TryParse(parameter.ToString(), out var comparison))
                {
                    return intValue == comparison ? Visibility.Visible : Visibility.Collapsed;
                }
            }

            return Visibility.Collapsed;
        }

        #endregion Convert(コンバート)

        #region ConvertBack(逆コンバート)

        /// <summary>
        /// 逆コンバート
        /// </summary>
        /// <param name="value">value</param>
        /// <param name="targetType">targetType</param>
        /// <param name="parameter">parameter</param>
        /// <param name="culture">culture</param>
        /// <returns>コンバート値</returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only Visible writes the parameter's number back; Collapsed or Hidden return
            // UnsetValue, so the source keeps its value.
            if (value is Visibility visibilityValue)
            {
                if (int.TryParse(parameter.ToString(), out var comparison))
                {
                    return visibilityValue == Visibility.Visible ? comparison : DependencyProperty.UnsetValue;
                }
            }

            return DependencyProperty.UnsetValue;
        }

        #endregion ConvertBack(逆コンバート)
    }
}

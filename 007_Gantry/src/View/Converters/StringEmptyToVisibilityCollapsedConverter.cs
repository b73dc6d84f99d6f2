/*
 * Turns a bound value into Visible only when it is a non-empty string; null, the empty string and
 * any non-string value give Collapsed, which also gives up the element's layout space, and
 * converting back is not supported.
 */
namespace Gantry.View.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;

    /// <summary>
    /// Visibilityコンバーター
    /// 文字列判定に使用可能
    /// </summary>
    internal class StringEmptyToVisibilityCollapsedConverter : IValueConverter
    {
        #region IValueConverter Member

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value is string)
            {
                // Only exact string.Empty counts as empty, so a string of spaces such as " " is
                // shown as Visible.
                if (!((string)value).Equals(string.Empty))
                {
                    return Visibility.Visible;
                }
            }

            return Visibility.Collapsed;
        }

        public object ConvertBack(
                                   object value,
                                   Type targetType,
                                   object parameter,
                                   System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}

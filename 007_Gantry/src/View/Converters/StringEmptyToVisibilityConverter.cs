/*
 * Shows a bound value as Visible only when it is a non-empty string; null, "" and any non-string
 * value give Hidden, so the element stays invisible but keeps its layout space, and converting
 * back is not supported.
 */
namespace Gantry.View.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;

    /// <summary>
    /// バインディングプロパティ文字列判定時、Visibility→Hiddenへ
    /// し空白文字列が外部から取得した場合、Hiddenにする
    /// </summary>
    internal class StringEmptyToVisibilityConverter : IValueConverter
    {
        #region IValueConverter Member

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value is string)
            {
                if (!((string)value).Equals(string.Empty))
                {
                    return Visibility.Visible;
                }
            }

            // Reached for null, non-strings and string.Empty only; a whitespace string like " "
            // returned Visible above.
            return Visibility.Hidden;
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

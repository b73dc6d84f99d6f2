namespace Gantry.View.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;

    /// <summary>
    /// null to boolコンバーター
    /// </summary>
    public class NullToBoolConverter : IValueConverter
    {
        #region IValueConverter メンバ

        /// <summary>
        /// コンバートメソッド
        /// </summary>
        /// <param name="value">値.</param>
        /// <param name="targetType">.</param>
        /// <param name="parameter">.</param>
        /// <param name="culture">.</param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null value gives true and any other value gives false, so the result is the
            // reverse of a "has value" test.
            return value == null;
        }

        /// <summary>
        /// ConvertBack
        /// </summary>
        /// <param name="value">.</param>
        /// <param name="targetType">.</param>
        /// <param name="parameter">.</param>
        /// <param name="culture">.</param>
        /// <returns></returns>
        public object ConvertBack(
                                   object value,
                                   Type targetType,
                                   object parameter,
                                   System.Globalization.CultureInfo culture)
        {
            // This converter works one way only, so a TwoWay binding through it would throw.
            throw new NotImplementedException();
        }

        #endregion
    }
}

namespace Gantry.View.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;

    /// <summary>
    /// ブールインバーターコンバーター
    /// </summary>
    public class BoolInverterConverter : IValueConverter
    {
        #region IValueConverter メンバ

        /// <summary>
        /// コンバートメソッド.
        /// </summary>
        /// <param name="value">値.</param>
        /// <param name="targetType">パラメータ.</param>
        /// <param name="parameter">.</param>
        /// <param name="culture">.</param>
        /// <returns></returns>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Only a real bool is inverted. Null or any other type gives null, which the binding
            // treats as no value.
            if (value is bool)
            {
                return !(bool)value;
            }
            return null;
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
            // This converter works one way only, so it suits OneWay bindings.
            throw new NotImplementedException();
        }

        #endregion
    }
}

using System;
using System.Globalization;
using System.Windows.Data;

namespace SampleProject.Utility
{
    public class HexValueConverter : IValueConverter
    {
        private long v;
        #region Implementation of IValueConverter

        /// <summary>
        /// アドレスを16進数化
        /// </summary>
        /// <param name="value">本来型は無しかlong</param>
        /// <param name="targetType">typeof(string)</param>
        /// <param name="parameter">使用しない</param>
        /// <param name="culture">culture</param>
        /// <returns>16進数化した文字列</returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // A byte value is boxed as a byte and cannot be unboxed straight to long, so it is
            // parsed instead. Any other value type except long makes the cast throw.
            long adrs = 0;
            if (value is byte)
            {
                adrs = long.Parse(value.ToString());
            }
            else if (value != null)
            {
                adrs = (long)value;
            }

            // X2 sets a minimum of two digits, so 5 gives "0x05" and 300 gives "0x12C".
            return $"0x{adrs:X2}";
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // AllowHexSpecifier does not accept the "0x" prefix that Convert writes, so the prefix
            // is removed before parsing. On failure the result is a boxed int 0, not
            // a long.
            string text = (string)value;
            if (text != null && text.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
            {
                text = text.Substring(2);
            }
            if (long.TryParse(text, NumberStyles.AllowHexSpecifier, null, out v))
            {
                return v;
            }

            return 0;
        }

        #endregion
    }
}

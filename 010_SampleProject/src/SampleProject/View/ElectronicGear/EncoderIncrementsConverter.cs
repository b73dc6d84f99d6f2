/*
 * One-way binding converter that maps a long increment to (increment - 1) * 1024, so 1 gives 0 and
 * 3 gives 2048; values below 1, or values that are not a long, give 0.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace SampleProject.View.ElectronicGear
{
    public class EncoderIncrementsConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value is long increment)
            {
                //インクリメント値から多回転数を求める
                return increment< 1 ? 0 : ((increment - 1)* 1024);
            }
            
            return 0;
        }

        /// <summary>
        /// Returns null for any input, as the converter has no reverse mapping.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }
    }
}

/*
 * Double helpers: a tolerance-based equality test and a count of decimal places.
 */
using System;

namespace SampleProject.Utility
{
    /// <summary>
    /// ダブル値検証クラス
    /// </summary>
    public static class DoubleValueUtility
    {
        /// <summary>
        /// 値の等価判定
        /// </summary>
        /// <param name="value1">doubleValue</param>
        /// <param name="value2">doubleValue</param>
        /// <returns>等価:true</returns>
        public static bool EqualsValue(double value1, double value2)
        {
            // The allowed difference is double.Epsilon, the smallest positive double, scaled by
            // the larger of 1 and the two magnitudes.
            return Math.Abs(value1 - value2) <= double.Epsilon * Math.Max(1.0, Math.Max(Math.Abs(value1), Math.Abs(value2)));
        }

        /// <summary>
        /// 指定値の小数桁数取得
        /// </summary>
        /// <param name="val">double</param>
        /// <returns>小数桁数</returns>
        public static int GetPrecision(double val)
        {
            // Trailing zeros are trimmed from the decimal text so they are not counted: 0.125
            // gives "0.125" and 3, while 100 trims to "1", has no point, and gives 0.
            var str = new decimal(val).ToString().TrimEnd('0');
            var index = str.IndexOf('.');

            return index == -1 ? 0 : str.Substring(index + 1).Length;
        }
    }
}

/*
 * Converts nano-unit values to milli units by dividing by one million.
 */
namespace SampleProject.Utility
{
    /// <summary>
    /// 数値の単位の換算
    /// </summary>
    public static class NumericUnitConvertHelper
    {
        /// <summary>ナノ（秒など）をミリに換算する</summary>
        public static double ConvertToMilliFromNano(double nano)
        {
            // Example: 2,500,000 ns gives 2.5 ms.
            return nano / 1000000.0;
        }
    }
}

using System;

namespace Gantry.Model
{
    /// <summary>
    /// 電子ギアに関するユーティリティクラスです。
    /// </summary>
    public static class ElectricGearUtility
    {
        /// <summary>
        /// 指定された値をもとに位置情報パルス数に変換します。
        /// </summary>
        /// <param name="value">位置[cmd]</param>
        /// <param name="ratioNum">（1回転当たりのエンコーダパルス出力パルス数 × 2^22）/ {（モーターエンコーダーパルス数）× 4}出力パルス数[pulse]</param>
        /// <param name="ratioDen">出力パルス数[pulse]</param>
        /// <return>パルスに変換された値</return>
        public static int ConvertToPulse(object value, UInt64 ratioNum, UInt64 ratioDen)
        {
            // Rounds half up by doubling, adding one and halving; with value 3, ratio 3/2 this
            // gives (9+1)/2 = 5 rather than truncating 4.5 to 4. The cast to int truncates toward
            // zero, so negative results round differently.
            return (int)((System.Convert.ToDouble(value) * ratioNum * 2 / ratioDen + 1) / 2);
        }

        /// <summary>
        /// 指定された値をもとに指令情報パルス数に変換します。
        /// </summary>
        /// <param name="value">位置[pulse]</param>
        /// <param name="ratioNum">（1回転当たりのエンコーダパルス出力パルス数 × 2^22）/ {（モーターエンコーダーパルス数）× 4}出力パルス数[pulse]</param>
        /// <param name="ratioDen">出力パルス数[pulse]</param>
        /// <return>指令[cmd]に変換された値</return>
        public static int ConvertToCommand(object value, UInt64 ratioNum, UInt64 ratioDen)
        {
            // Inverse of ConvertToPulse with the ratio flipped, using the same half-up rounding;
            // value 5, ratio 3/2 gives (20/3+1)/2 = 3.83, truncated to 3.
            return (int)((System.Convert.ToDouble(value) * ratioDen * 2 / ratioNum + 1) / 2);
        }

        /// <summary>
        /// 電子ギアが等しいかどうかを判定します。
        /// </summary>
        /// <param name="ratio1Num">（1回転当たりのエンコーダパルス出力パルス数 × 2^22）/ {（モーターエンコーダーパルス数）× 4}出力パルス数[pulse]</param>
        /// <param name="ratio1Den">出力パルス数[pulse]</param>
        /// <param name="ratio2Num">（1回転当たりのエンコーダパルス出力パルス数 × 2^22）/ {（モーターエンコーダーパルス数）× 4}出力パルス数[pulse]</param>
        /// <param name="ratio2Den">出力パルス数[pulse]</param>
        public static bool IsErectricGearEqual(UInt64 ratio1Num, UInt64 ratio1Den, UInt64 ratio2Num, UInt64 ratio2Den)
        {
            // Cross-multiplies in decimal so two ratios compare equal without division; a UInt64
            // product could overflow, decimal holds it exactly.
            var product1 = ((decimal)ratio1Num) * ((decimal)ratio2Den);
            var product2 = ((decimal)ratio2Num) * ((decimal)ratio1Den);

            return product1 == product2;
        }
    }
}

/*
 * Bit helpers on integer values: reading a run of bits as a number, testing a single bit, and
 * packing a 32-entry bool array into an unsigned integer with entry 0 as the lowest bit.
 */
using System;

namespace SampleProject.Utility
{
    /// <summary>
    /// ビット計算クラス
    /// </summary>
    public class BitValueUtility
    {
        /// <summary>
        /// 値の指定範囲のビットを取得
        /// </summary>
        /// <param name="value"></param>
        /// <param name="startBit"></param>
        /// <param name="length"></param>
        /// <returns>取得したビットの値</returns>
        public static long GetBitRangeValue(long value, int startBit, int length)
        {
            long result = 0;
            // Each set bit at position startBit + i adds 2^i, which moves the run down to bit 0;
            // for example value 44 (binary 101100) with startBit 2 and length 3 reads bits 1, 1, 0
            // and returns 3.
            for (int i = 0; i < length; i++)
            {
                if (((value & (long)Math.Pow(2, startBit + i)) > 0))
                {
                    result += (long)Math.Pow(2, i);
                }
            }

            return result;
        }

        /// <summary>
        /// 指定のBit地が立っているか?
        /// </summary>
        /// <param name="value"></param>
        /// <param name="bit"></param>
        public static bool IsBitStand(long value, int bit)
        {
            // Same mask test as GetBitRangeValue for one bit: value 5 with bit 2 gives 5 & 4 = 4,
            // so true.
            return ((value & (long)Math.Pow(2, bit)) > 0);
        }

        /// <summary>
        ///  32ビット分のBit配列をUint32へ変換。
        /// </summary>
        /// <param name="byteData"></param>
        /// <returns></returns>
        public static uint BytesToUInt32(Boolean[] byteData)
        {
            if (byteData == null)
            {
                return 0;
            }

            // A null array and one of the wrong length both return 0, the same result as 32 false
            // entries.
            if (byteData.Length != 32)
            {
                return 0;
            }

            UInt32 returnData = 0;

            for (int i = 0; i < 32; i++)
            {
                if (byteData[i])
                {
                    // Entry i sets bit i, so {true, false, true, rest false} gives 5.
                    returnData = returnData | ((UInt32)1 << i);
                }
            }

            return returnData;
        }
    }
}

/*
 * Shared constants for the FFT routines: the status codes every method returns, π, and the
 * radians-to-degrees factor.
 */
using System;

namespace FFT2
{
    class Define
    {

        public static readonly short FFT_TRUE = 1;   /* 成功 */
        public static readonly short FFT_FALSE = 0;    /* 失敗 */
        public static readonly double FFT_PI = Math.PI; /* M_PI = 3.14･･･ */

        public static readonly double FFT_RAD2DEG = 180.0 / FFT_PI;   /* ラジアンから度への変換係数 */

    }
}

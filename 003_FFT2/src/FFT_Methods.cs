/*
 * Routines for a frequency-response measurement built on a radix-2 FFT. FFT_BunRi splits packed
 * samples into a square-wave input and a response signal. FFT_EnZan turns a real signal into real
 * and imaginary spectra. FFT_ShinPuku and FFT_ISou compare an output spectrum with an input
 * spectrum bin by bin, as gain in decibels and as unwrapped phase in degrees, and each smooths its
 * result in place through FFT_NameRaka. FFT_SyuHaSu builds a logarithmic axis for those bins,
 * FFT_EnZan keeps its lookup tables in static fields shared by every caller, and the byte helpers
 * pack and unpack big-endian integers.
 */
using System;

namespace FFT2
{
    public class FFT_Methods
    {
        /// <summary>
        /// 雑音付きデータ生成
        /// </summary>
        /// <param name="inbuf">入力信号(時間表示)</param>
        /// <param name="outbuf">比較用信号(時間表示)</param>
        /// <param name="rcvbuf">乱数データ</param>
        /// <param name="input_AMP">入力振幅</param>
        /// <param name="input_OFS">入力オフセット</param>
        /// <param name="n">分割数</param>
        /// <returns>エラー判定</returns>
        public static short FFT_BunRi(double[] inbuf, double[] outbuf, short[] rcvbuf, double input_AMP, double input_OFS, short n)
        {
            short i, ibuf;
            for (i = 0; i != n; i++)
            {
                // Bit 0 of each packed sample picks the input level: 1 gives OFS + AMP and 0 gives
                // OFS - AMP.
                inbuf[i] = ((rcvbuf[i] & 0x01) * 2.0 - 1.0) * input_AMP + input_OFS; /*入力*/
                // The remaining bits, shifted down one, form the response value, so a sample of 5
                // gives input AMP + OFS and response 2.
                ibuf = (short)(rcvbuf[i] & 0xfffe);             /*比較用信号*/
                ibuf >>= 1;
                outbuf[i] = ibuf;
            }
            return (Define.FFT_TRUE);

        }

        /// <summary>
        /// なめらか
        /// </summary>
        /// <param name="buf"></param>
        /// <param name="window"></param>
        /// <param name="n"></param>
        /// <returns></returns>
        public static short FFT_NameRaka(double[] buf, short window, short n)
        {
            short i, j;
            double[] ibuf = new double[n + window];

            /* 平滑化 */
            for (i = 0; i != n; i++)
            {
                ibuf[i] = 0.0;
                // Averages window samples starting at i, not centred on i; samples past the end
                // repeat buf[n - 1], so with n = 10 and window = 4, ibuf[8] averages buf[8],
                // buf[9], buf[9], buf[9].
                for (j = 0; j != window; j++)
                {
                    /* 前後が限界を越えていたら端っこのデータを使う */
                    if (i + j >= n)
                        ibuf[i] += buf[n - 1];
                    else
                        ibuf[i] += buf[i + j];
                }
                // window must be nonzero and no larger than n for this division and the indexes
                // below.
                ibuf[i] /= window;
            }

            /* 前を埋める */
            for (i = 0; i != window; i++)
            {
                // The edge fills run before the copy, which then overwrites the middle; with n =
                // 10 and window = 4 the result is buf[0..1] = ibuf[0], buf[2..7] = ibuf[0..5] and
                // buf[8..9] = ibuf[6].
                buf[i] = ibuf[0];
            }

            /* 後を埋める */
            for (i = 0; i != window; i++)
            {
                buf[n - 1 - i] = ibuf[n - window];
            }
            /* 平滑化したデータをコピー */
            for (i = 0; i != (n - window); i++)
            {
                // Shifting by window / 2 puts each forward average at the middle of the span it
                // covers.
                buf[i + window / 2] = ibuf[i];
            }
            return (Define.FFT_TRUE);
        }
        /// <summary>
        /// 進幅操作
        /// 
        /// </summary>
        /// <param name="pBuf"></param>
        /// <param name="ixBuf"></param>
        /// <param name="iyBuf"></param>
        /// <param name="oxBuf"></param>
        /// <param name="oyBuf"></param>
        /// <param name="window"></param>
        /// <param name="n"></param>
        /// <returns></returns>
        public static short FFT_ShinPuku(double[] pBuf, double[] ixBuf, double[] iyBuf, double[] oxBuf, double[] oyBuf, short window, short n)
        {
            short i;
            double ibuf, ibuf2;
            // buf refers to the same array as pBuf, so the smoothing below works on the gain
            // values written in this loop.
            double[] buf = pBuf;

            for (i = 0; i != n; i++)
            {
                if (i != 0)
                {   /*直流は無視*/
                    // The gain of bin i is the ratio of output to input magnitude in decibels; an
                    // output of 0.5 over an input of 1 gives about -6.02 dB.
                    ibuf2 = Math.Sqrt(oxBuf[i] * oxBuf[i] + oyBuf[i] * oyBuf[i]);
                    ibuf = Math.Sqrt(ixBuf[i] * ixBuf[i] + iyBuf[i] * iyBuf[i]);
                }
                else
                {      /*初期値*/
                    // Bin 0 takes bin 1's magnitudes, so the first point repeats its neighbour
                    // instead of using the DC term.
                    ibuf2 = Math.Sqrt(oxBuf[1] * oxBuf[1] + oyBuf[1] * oyBuf[1]);
                    ibuf = Math.Sqrt(ixBuf[1] * ixBuf[1] + iyBuf[1] * iyBuf[1]);
                }

                /*0のときは-∞になる
                極小値にしておくか*/
                if (ibuf2 < 0.000001)
                    ibuf2 = 0.000001;
                // Flooring both magnitudes at 1e-6 keeps Log10 finite; each term then contributes
                // no less than -120 dB.
                if (ibuf < 0.000001)
                    ibuf = 0.000001;

                pBuf[i] = 20.0 * Math.Log10(ibuf2) - 20.0 * Math.Log10(ibuf);
            }

            /* 平滑化 */
            FFT_NameRaka(buf, window, n);

            return (Define.FFT_TRUE);
        }

        /// <summary>
        /// Fills sintbl with sin(2πi/n) for i from 0 to n + n/4 - 1, so cos(2πi/n) can be read at
        /// index i + n/4. The first eighth comes from a recurrence seeded with dc = 1 - cos(2π/n)
        /// and ds = sin(2π/n), and the rest is mirrored and negated; for n = 8 the table is 0,
        /// √0.5, 1, √0.5, 0, -√0.5, -1, -√0.5, 0, √0.5.
        /// </summary>
        private static void make_sintbl(short n, double[] sintbl)
        {
            short n2, n4, n8;
            double c, s, dc, ds, t;

            n2 = (short)(n / 2);
            n4 = (short)(n / 4);
            n8 = (short)(n / 8);
            t = Math.Sin(Define.FFT_PI / n);
            dc = 2.0 * t * t;
            ds = Math.Sqrt(dc * (2.0 - dc));
            t = 2.0 * dc;
            c = sintbl[n4] = 1.0;
            s = sintbl[0] = 0.0;
            for (int i = 1; i < n8; i++)
            {
                c -= dc;
                dc += t * c;
                s += ds;
                ds -= t * s;
                sintbl[i] = s;
                sintbl[n4 - i] = c;
            }
            if (n8 != 0) sintbl[n8] = Math.Sqrt(0.5);
            for (int i = 0; i < n4; ++i) sintbl[n2 - i] = sintbl[i];

            for (int i = 0; i < (n2 + n4); ++i)
                sintbl[i + n2] = -sintbl[i];
        }

        /// <summary>
        /// Stores in bitrev[i] the index i with its log2(n) bits reversed, counting j upward in
        /// reversed binary; for n = 8 the table is 0, 4, 2, 6, 1, 5, 3, 7.
        /// </summary>
        private static void make_bitrev(short n, short[] bitrev)
        {
            short i = 0, j = 0, k = 0, n2 = (short)(n / 2);

            while (true)
            {
                bitrev[i] = j;
                if (++i >= n)
                    break;
                for (k = n2; k <= j; k /= 2) j -= k;
                j += k;
            }
        }



        /* グローバル変数 */
        private static short last_n = 0;
        /// <summary>
        /// The bit-reversal permutation and sine table for length last_n, built by make_bitrev and
        /// make_sintbl inside FFT_EnZan.
        /// </summary>
        private static short[] bitrev = null;
        private static double[] sintbl = null;

        /* バタフライ演算 */
        public static short FFT_EnZan(double[] x, double[] y, double[] src, short n)
        {
            short i, j, k, ik, h, d, k2, n4, inverse;
            double t, s, c, dx, dy;


            // Clearing the cached state here makes the n != last_n test below true for every
            // nonzero n, so both tables are built afresh on each call.
            last_n = 0;
            bitrev = null;
            sintbl = null;
            // The source becomes the real part with a zero imaginary part; this runs before a
            // negative n is made positive, so the bound uses its absolute value.
            for (i = 0; i != Math.Abs((int)n); i++)
            {
                x[i] = src[i];
                y[i] = 0;
            }

            /* 逆FFT */
            if (n < 0)
            {
                // A negative n selects the inverse transform, which negates the sine of each
                // twiddle and skips the 1/n scaling.
                n = (short)(-1 * n);
                inverse = 1;
            }
            else
                inverse = 0;

            n4 = (short)(n / 4);
            if (n != last_n || n == 0)
            {
                last_n = n;
                /* テーブル長さが違う場合は再設定 */
                if (sintbl != null)
                    System.GC.Collect();
                if (bitrev != null)
                    System.GC.Collect();
                sintbl = null;
                bitrev = null;
                // A length of 0 returns FFT_TRUE before any table is built or any butterfly runs.
                if (n == 0)
                    return (Define.FFT_TRUE);
                // The table needs n + n/4 entries because cosines are read n/4 past the sine
                // index.
                sintbl = new double[n + n4];
                bitrev = new short[n];
                if (sintbl == null || bitrev == null)
                    return (Define.FFT_FALSE);
                make_sintbl(n, sintbl);
                make_bitrev(n, bitrev);
            }

            /* バタフライ */
            for (i = 0; i < n; i++)
            {
                j = bitrev[i];
                // Swapping only when i < j applies each pair of the permutation once; swapping on
                // both visits would undo it.
                if (i < j)
                {

                    t = x[i];
                    x[i] = x[j];
                    x[j] = t;

                    t = y[i];
                    y[i] = y[j];
                    y[j] = t;
                }

            }

            // Each stage merges blocks of size k into blocks of k2 = 2k, and d = n / k2 steps the
            // table index h, so butterfly j uses angle 2πj / k2; with n = 8 the second stage uses
            // h = 0 and 2, that is 0 and 90 degrees.
            for (k = 1; k < n; k = k2)
            {
                h = 0;
                k2 = (short)(k + k);
                d = (short)(n / k2);
                for (j = 0; j < k; j++)
                {
                    // c is the cosine and s the sine of the twiddle angle, with s negated for the
                    // inverse transform.
                    c = sintbl[h + n4];
                    if (inverse != 0)
                        s = -sintbl[h];
                    else
                        s = sintbl[h];

                    for (i = j; i < n; i += k2)
                    {
                        ik = (short)(i + k);
                        // (dx, dy) is the element at ik rotated by the twiddle; the pair at i and
                        // ik then becomes their sum and difference.
                        dx = s * y[ik] + c * x[ik];
                        dy = c * y[ik] - s * x[ik];
                        x[ik] = x[i] - dx;
                        x[i] += dx;
                        y[ik] = y[i] - dy;
                        y[i] += dy;
                    }

                    h += d;
                }
            }

            /* 順FFTのときは正規化 */
            if (inverse == 0)
            {
                // Only the forward result is scaled by 1/n, so a constant signal of value a leaves
                // a in x[0].
                for (i = 0; i < n; i++)
                {
                    x[i] /= n;
                    y[i] /= n;
                }
            }

            return (Define.FFT_TRUE);
        }


        /// <summary>
        /// 演算
        /// </summary>
        /// <param name="p"></param>
        /// <param name="pBefore"></param>
        /// <returns></returns>
        public static double ISouRenZokuKa(double p, double pBefore)
        {
            // Moves p by whole turns toward pBefore while they differ by 180 degrees or more;
            // for example, 170 after -170 becomes -190.
            double ibuf = p - pBefore;
            if (ibuf >= 180.0)
            {
                do
                {
                    p = p - 360.0;
                    ibuf = p - pBefore;
                } while (ibuf >= 180.0);
            }
            else if (ibuf <= -180.0)
            {
                do
                {
                    p = p + 360.0;
                    ibuf = p - pBefore;
                } while (ibuf <= -180.0);
            }
            return (p);
        }

        /// <summary>
        /// 演算
        /// </summary>
        /// <param name="pHBuf"></param>
        /// <param name="iXBuf"></param>
        /// <param name="iYBuf"></param>
        /// <param name="oXBuf"></param>
        /// <param name="oYBuf"></param>
        /// <param name="window"></param>
        /// <param name="n"></param>
        /// <returns></returns>
        public static short FFT_ISou(double[] pHBuf, double[] iXBuf, double[] iYBuf, double[] oXBuf, double[] oYBuf, short window, short n)
        {
            int i;
            double iHBuf, oHBuf;
            double[] hBuf = pHBuf;

            for (i = 0; i != n; i++)
            {
                if (i != 0)
                {
                    // The phase of bin i is the output phase minus the input phase in degrees,
                    // each taken from Atan2 in the range -180 to 180.
                    oHBuf = Define.FFT_RAD2DEG * Math.Atan2(oYBuf[i], oXBuf[i]);
                    iHBuf = Define.FFT_RAD2DEG * Math.Atan2(iYBuf[i], iXBuf[i]);
                    pHBuf[i] = oHBuf - iHBuf;
                }
                else
                {
                    oHBuf = Define.FFT_RAD2DEG * Math.Atan2(oYBuf[1], oXBuf[1]);
                    iHBuf = Define.FFT_RAD2DEG * Math.Atan2(iYBuf[1], iXBuf[1]);
                    pHBuf[i] = oHBuf - iHBuf;
                    // Bin 0 is pinned at 0 degrees, which anchors the unwrapping of every later
                    // bin.
                    pHBuf[i] = 0;
                }
                // Each bin is unwrapped against the previous bin, which is already unwrapped, so
                // the curve can run past ±180; a raw -5 after 350 becomes 355.
                if (i != 0)
                    pHBuf[i] = ISouRenZokuKa(pHBuf[i], pHBuf[i - 1]);
            }
            /* 平滑化 */
            FFT_NameRaka(hBuf, window, n);
            return (Define.FFT_TRUE);
        }

        public static short FFT_SyuHaSu(double[] fBuf, double mag1, double mag2, short n)
        {
            short i;

            /* 縦軸の間隔を調整 */
            fBuf[0] = 0;
            // fBuf[0] is set apart because Log10 of 0 is negative infinity; the other entries are
            // mag2 * log10(i * mag1), so mag1 = 10, mag2 = 100 and i = 10 give 200.
            for (i = 1; i != n; i++)
            {
                fBuf[i] = (Math.Log10(i * mag1)) * mag2;
            }
            return (Define.FFT_TRUE);
        }

        /// <summary>Library version checked at start-up against the definition's minimum (200 = 2.00).</summary>
        public static int FFT_Version(IntPtr v, IntPtr r) { return 200; }

        /// <summary>Answers a liveness check with the value it was given.</summary>
        public static short FFT_Ping(short i) { return i; }

        // Byte helpers of the drive protocol: arguments run from the most significant byte down.
        public static short UTY_BtoS(byte a, byte b) { return (short)(a << 8 | b); }
        /// <summary>
        /// The bytes are shifted as int values, so 0x12, 0x34, 0x56, 0x78 give 0x12345678.
        /// </summary>
        public static int UTY_BtoL(byte a, byte b, byte c, byte d) { return a << 24 | b << 16 | c << 8 | d; }
        /// <summary>
        /// Each cast to byte keeps the low eight bits, so s = -2 gives a = 0xFF and b = 0xFE.
        /// </summary>
        public static short UTY_StoB(short s, ref byte a, ref byte b) { a = (byte)(s >> 8); b = (byte)s; return Define.FFT_TRUE; }
        public static short UTY_LtoB(int l, ref byte a, ref byte b, ref byte c, ref byte d) { a = (byte)(l >> 24); b = (byte)(l >> 16); c = (byte)(l >> 8); d = (byte)l; return Define.FFT_TRUE; }
    }
}

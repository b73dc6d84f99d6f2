/*
 * Simulates the frequency response of cascaded servo filters as a len×3 array of frequency (Hz),
 * gain (dB) and phase (degrees). NotchFilter and DumpingFilter each turn their parameters into
 * second-order transfer-function coefficients per stage and pass them to FilterCalc. FilterCalc
 * evaluates one stage on a fixed frequency grid and adds its gain and phase into the shared
 * result, so cascading stages is plain summation. Row 0 is never written and stays zero.
 * DumpingFilter returns false on rejected parameters, and by then result may already hold the sum
 * of the earlier stages.
 */
using System;

namespace SampleProject.Model.A7PostAutoTuning
{
    /// <summary>
    /// フィルタシミュレーションクラス。
    /// </summary>
    public class FilterSimulation
    {
        #region NotchFilter

        /// <summary>
        /// NotchFilterCalc treats a notch whose frequency is below this value as disabled, giving a
        /// flat 0 dB stage.
        /// </summary>
        private const int FreqMin = 10; // 最小値(単位：Hz)

        /// <summary>
        /// A notch at or above this frequency is likewise flattened to 0 dB.
        /// </summary>
        private const int FreqMax = 5000; // 最大値(単位：Hz)

        /// <summary>
        /// ノッチフィルタに関する情報を表すクラス
        /// </summary>
        public class NotchParam
        {
            /// <summary>
            /// ノッチフィルタに関する情報を初期化する
            /// </summary>
            /// <param name="frequency">周波数の値</param>
            /// <param name="width">幅の値</param>
            /// <param name="depth">深さの値</param>
            public NotchParam(int frequency, int width, int depth)
            {
                Frequency = frequency;
                Width = width;
                Depth = depth;
            }
            /// <summary>
            /// ノッチフィルタ周波数
            /// </summary>
            public int Frequency { get; set; }
            /// <summary>
            /// ノッチフィルタ幅
            /// </summary>
            public int Width { get; set; }
            /// <summary>
            /// ノッチフィルタ形状
            /// </summary>
            public int Depth { get; set; }
        }

        /// <summary>
        /// ウインドウの幅を記録するリスト
        /// </summary>
        private static readonly double[] ZTable =
        {
            0.500, 0.590, 0.710,
            0.840, 1.000, 1.190,
            1.410, 1.680, 2.000,
            2.380, 2.830, 3.360,
            4.000, 4.760, 5.660,
            6.730, 8.000, 9.510,
            11.310,13.450,16.000
        };

        /// <summary>
        /// ノッチフィルタの計算を行う
        /// </summary>
        /// <param name="len">周波数特性の配列の要素数</param>
        /// <param name="notch1">1段目ノッチフィルタ</param>
        /// <param name="notch2">2段目ノッチフィルタ</param>
        /// <param name="notch3">3段目ノッチフィルタ</param>
        /// <param name="notch4">4段目ノッチフィルタ</param>
        /// <param name="notch5">5段目ノッチフィルタ</param>
        /// <param name="customNotch">カスタムノッチフィルタ</param>
        /// <param name="torqueFilter1">1次伝達関数ローパスフィルタパラメータ</param>
        /// <param name="torqueFilter2Const">2次伝達関数ローパスフィルタ周波数</param>
        /// <param name="torqueFilter2Damping">2次伝達関数ローパスフィルタ減衰比</param>
        /// <returns>周波数特性のn段目要素数</returns>
        public static double[,] NotchFilter(
            int len,
            NotchParam notch1,
            NotchParam notch2,
            NotchParam notch3,
            NotchParam notch4,
            NotchParam notch5,
            NotchParam customNotch,
            int torqueFilter1,
            int torqueFilter2Const,
            int torqueFilter2Damping)
        {
            // A fresh array is allocated on every call, and all six notch stages are always added.
            // A disabled notch contributes 0 dB and 0 degrees, so it changes nothing.
            double[,] result = new double[len, 3];

            // ノッチフィルタ計算
            NotchFilterCalc(notch1, len, ref result);
            NotchFilterCalc(notch2, len, ref result);
            NotchFilterCalc(notch3, len, ref result);
            NotchFilterCalc(notch4, len, ref result);
            NotchFilterCalc(notch5, len, ref result);
            NotchFilterCalc(customNotch, len, ref result);

            // 1次伝達関数形ローパスフィルタ
            double a0 = 0;
            // With these locals FilterCalc evaluates H = 1/(1 + jτω), a first-order low-pass
            // filter.
            double a1 = 0;
            double a2 = 1;
            double b0 = 0;
            // τ = torqueFilter1 / 100000 seconds. For example, 100 gives τ = 1 ms, which is -3 dB
            // at ω = 1000 rad/s, about 159 Hz.
            double b1 = torqueFilter1 / 100000.0; ; // (1次伝達関数形ローパスフィルタパラメータ)
            double b2 = 0;

            // The first argument lands in FilterCalc's a0, and b1 lands in its a1, so the
            // denominator becomes 1 + jb1ω with a numerator of 1.
            FilterCalc(1, b1, b2, a2, a1, a0, len, ref result);

            // 2次伝達関数形ローパスフィルタ
            
            // 2次伝達関数周波数
            double torqueFilter2Freq = torqueFilter2Const;
            
            // 最小値が1～3の時、f=4Hz , 最大値159以上, f=159Hzとする
            if (torqueFilter2Damping < 49)
            {
                // 1次伝達関数形ローパスフィルタ(励振無し)
                a0 = 0;
                // Below a damping value of 49, the second filter is modelled as another
                // first-order stage, using the frequency value as its time constant.
                a1 = 0;
                a2 = 1;
                b0 = 0;
                b1 = torqueFilter2Freq / 100000.0; // (1次伝達関数形ローパスフィルタパラメータ)
                b2 = 0;

                FilterCalc(1, b1, b2, a2, a1, a0, len, ref result);
            }
            else if (torqueFilter2Damping <= 1000)
            {
                // 2次伝達関数形ローパスフィルタ(励振有り)
                double torqueFilter2Damping2 = torqueFilter2Damping / 1000.0;

                // w acts as the time constant 1/ωn, so the stage peaks near ω = 100000 / frequency
                // rad/s.
                double w = 0;
                if (torqueFilter2Freq >= 1 && torqueFilter2Freq <= 3)
                {
                    torqueFilter2Freq = 4;
                    w = torqueFilter2Freq / 100000.0;
                }
                else if (torqueFilter2Freq >= 159)
                {
                    torqueFilter2Freq = 159;
                    w = torqueFilter2Freq / 100000.0;
                }
                else
                {
                    w = torqueFilter2Freq / 100000.0;
                }


                // These locals give H = 1/(1 - w²ω² + j2ζwω), a second-order low-pass filter with
                // damping ratio ζ. For example, damping 707 gives ζ = 0.707.
                a0 = 0;
                a1 = 0;
                a2 = 1;
                b0 = 0;
                b1 = 2.0 * torqueFilter2Damping2 * w;
                b2 = w * w;

                FilterCalc(1, b1, b2, a2, a1, a0, len, ref result);
            }

            // When damping is above 1000 no second stage is added, so the result holds only the
            // notches and the first low-pass stage.
            return result;

        }

        /// <summary>
        /// ノッチフィルタの計算を行う
        /// </summary>
        /// <param name="notch">ノッチフィルタのパラメータ情報</param>
        /// <param name="len">周波数特性の配列の要素数</param>
        /// <param name="result">ノッチフィルタの周波数特性</param>
        private static void NotchFilterCalc(NotchParam notch, int len, ref double[,] result)
        {
            // ω0 = 2πf0
            double w0 = 2 * Math.PI * notch.Frequency;

            // W = Z(Width) / 2;
            double width = ZTable[notch.Width] / 2.0;

            // Depth is a percentage, so 50 gives 0.5 and attenuates the notch centre by about 6
            // dB.
            double dpt = notch.Depth / 100.0;
            if (notch.Frequency >= FreqMax || notch.Frequency < FreqMin)
            {
                // With dpt = 1 the numerator equals the denominator, so the stage is exactly 0 dB
                // and 0 degrees across the whole grid.
                dpt = 1.0;
            }
            else if (dpt < 0.001)
            {
                // The clamp keeps the centre gain finite. Depth 0 becomes 0.001, which is -60 dB
                // at the notch frequency.
                dpt = 0.001;
            }

            // These coefficients give H = (w0² - ω² + j2·dpt·W·w0·ω)/(w0² - ω² + j2·W·w0·ω). At ω
            // = w0 the magnitude is dpt, and far from w0 it tends to 1.
            double a0 = 1;
            double a1 = 2 * dpt * width * w0;
            double a2 = w0 * w0;
            double b0 = 1;
            double b1 = 2 * width * w0;
            double b2 = w0 * w0;

            // The swapped argument order places this method's a-terms in FilterCalc's numerator
            // and its b-terms in the denominator. notch.Width must be an index from 0 to 20 into
            // ZTable.
            FilterCalc(b2, b1, b0, a2, a1, a0, len, ref result);
            
        }

        #endregion NotchFilter

        #region DumpingFilter

        /// <summary>
        /// 制振フィルタの計算に必要な情報を表すクラス
        /// </summary>
        public class DumpingCalcInfo
        {
            /// <summary>
            /// 制振フィルタの計算に必要な情報を初期化する
            /// </summary>
            /// <param name="resonanceFrequency">共振周波数の値</param>
            /// <param name="resonanceDamping">共振減衰比の値</param>
            /// <param name="untiResonanceFrequency">反共振周波数係数の値</param>
            /// <param name="untiResonanceDamping">反共振減衰係数の値</param>
            /// <param name="responseFrequency">制振フィルタ周波数</param>
            public DumpingCalcInfo(int resonanceFrequency, int resonanceDamping, int untiResonanceFrequency, int untiResonanceDamping, int responseFrequency)
            {
                ResonanceFrequency = resonanceFrequency;
                ResonanceDamping = resonanceDamping;
                UntiResonanceFrequency = untiResonanceFrequency;
                UntiResonanceDamping = untiResonanceDamping;
                ResponseFrequency = responseFrequency;

            }
            /// <summary>
            /// 共振周波数
            /// </summary>
            public int ResonanceFrequency { get; set; }
            /// <summary>
            /// 共振減衰比f0
            /// </summary>
            public int ResonanceDamping { get; set; }
            /// <summary>
            /// 反共振周波数
            /// </summary>
            public int UntiResonanceFrequency { get; set; }
            /// <summary>
            /// 反共振減衰比f0
            /// </summary>
            public int UntiResonanceDamping { get; set; }
            /// <summary>
            /// 応答周波数
            /// </summary>
            public int ResponseFrequency { get; set; }
        }

        /// <summary>
        /// 制振フィルタを計算を行う
        /// </summary>
        /// <param name="len">周波数特性の配列の要素数</param>
        /// <param name="dumpingInfo1">1つ目の制振フィルタの計算に必要な情報</param>
        /// <param name="dumpingInfo2">2つ目の制振フィルタの計算に必要な情報</param>
        /// <param name="inertiaRate">モーメント（≒イナーシャ）（pr21.0）</param>
        /// <param name="pr20_40">モータ選択番号(pr20.40)</param>
        /// <param name="pr20_42">モータ定格速度（pr20.42）</param>
        /// <param name="result">制振フィルタの周波数特性</param>
        /// <returns>フィルタ変換可否</returns>
        public static bool DumpingFilter(
            int len,
            DumpingCalcInfo dumpingInfo1,
            DumpingCalcInfo dumpingInfo2,
            int inertiaRate,
            int pr20_40,
            int pr20_42,
            out double[,] result)
        {
            // Both stages add into the same array. Because the checks run after the stages, a
            // false return can leave the data from one or both stages in result.
            result = new double[len, 3];

            if (!DumpingFilterCalc(dumpingInfo1, len, ref result))
            {
                return false;
            }

            if (!DumpingFilterCalc(dumpingInfo2, len, ref result))
            {
                return false;
            }

            // 振動が2つのフィルタ間で重なっている場合は弾かれる
            double fr1 = dumpingInfo1.UntiResonanceFrequency / 10.0;
            // The stage frequencies arrive in units of 0.1 Hz, so dividing by 10 gives Hz.
            double fr2 = dumpingInfo1.ResponseFrequency / 10.0;
            double fr3 = dumpingInfo2.UntiResonanceFrequency / 10.0;
            double fr4 = dumpingInfo2.ResponseFrequency / 10.0;
            // The two response/anti-resonance ratios are multiplied and the product must not
            // exceed 8. For example, 3×3 = 9 is rejected while 2×3 = 6 passes. The check is
            // skipped when either anti-resonance frequency is 0.
            if (fr1 > 0 && fr3 > 0 && ((fr4 / fr3) * fr2) / fr1 > 8)
            {
                return false;
            }

            // イナーシャを換算して求める
            double motorInertia = RoterInertiaCalc(pr20_40, pr20_42);

            // モーメント（≒イナーシャ not:[(pr21.0 / 100) + 1] * 100）
            double inertiaratio = inertiaRate;
            // For example, an inertia ratio of 100 doubles the motor inertia. When pr20_42 is 0
            // the load inertia is fixed at 1.
            double loadInertia = pr20_42 == 0
                ? 1
                : ((1 + (inertiaratio / 100)) * motorInertia);

            // 入力diへのイナーシャ比
            FilterCalc(0, loadInertia, 0, 1, 0, 0, len, ref result);

            return true;
        }

        /// <summary>
        /// イナーシャを換算して求める
        /// </summary>
        /// <param name="pr20_40">モータ選択番号(pr20.40)</param>
        /// <param name="pr20_42">モータ定格速度（pr20.42）</param>
        /// <returns>イナーシャを換算して求めた値</returns>
        public static double RoterInertiaCalc(int pr20_40, int pr20_42)
        {
            //interia: 下位8bitを符号付きとして扱う
            sbyte interia = (sbyte)(pr20_40 & 0xFF);
            // Bits above the low byte of pr20_40 are ignored. For example, a low byte of 0xFB
            // reads as -5, so a pr20_42 of 123 gives 0.00123.
            return pr20_42 * Math.Pow(10, interia);
        }

        /// <summary>
        /// 1段目の制振フィルタの周波数特性を計算
        /// </summary>
        /// <param name="dumpingInfo">制振フィルタの計算に必要な情報</param>
        /// <param name="len">周波数特性の配列の要素数</param>
        /// <param name="result">制振フィルタの周波数特性</param>
        /// <returns>フィルタ変換可否</returns>
        private static bool DumpingFilterCalc(DumpingCalcInfo dumpingInfo, int len, ref double[,] result)
        {
            // Frequencies are scaled from 0.1 Hz units and dampings from 0.001 units. A
            // ResonanceFrequency of 500 means 50.0 Hz.
            double resonanceFrequency = dumpingInfo.ResonanceFrequency / 10.0;
            double w0 = 2 * Math.PI * resonanceFrequency;

            double resonanceDamping = dumpingInfo.ResonanceDamping / 1000.0;

            double untiResonanceFrequency = dumpingInfo.UntiResonanceFrequency / 10.0;
            double wr = 2 * Math.PI * untiResonanceFrequency;

            double untiResonanceDamping = dumpingInfo.UntiResonanceDamping / 1000.0;

            double responseFrequency = dumpingInfo.ResponseFrequency / 10.0;

            // The stage is accepted if either condition holds. For example, an anti-resonance of
            // 20 Hz with a resonance of 40 Hz passes the first test. ResponseFrequency is used
            // only by these checks and not in the coefficients.
            bool isNormalResonanceFrequency = untiResonanceFrequency >= 5 && untiResonanceFrequency < resonanceFrequency && resonanceFrequency <= 300;
            bool isNormalResponseFrequency = untiResonanceFrequency >= 5 && untiResonanceFrequency <= responseFrequency && responseFrequency <= untiResonanceFrequency * 4 && untiResonanceFrequency * 4 <= 300;
            if (!isNormalResonanceFrequency && !isNormalResponseFrequency)
            {
                // A stage whose five inputs are all zero counts as switched off; any other
                // out-of-range combination makes the method return false before anything is
                // written.
                bool isOutOfRange = Math.Abs(resonanceFrequency) < double.Epsilon && Math.Abs(untiResonanceFrequency) < double.Epsilon &&
                                    Math.Abs(resonanceDamping) < double.Epsilon && Math.Abs(untiResonanceDamping) < double.Epsilon &&
                                    Math.Abs(responseFrequency) < double.Epsilon;
                if (!isOutOfRange)
                {
                    return false;
                }

                // With equal frequencies and both dampings clamped to 0.001, the numerator and
                // denominator match, so the switched-off stage adds 0 dB and 0 degrees.
                w0 = 100.0;
                wr = 100.0;
            }
    
            if (resonanceDamping < 0.001)
            {
                resonanceDamping = 0.001;
            }

            if (untiResonanceDamping < 0.001)
            {
                untiResonanceDamping = 0.001;
            }

            // After the argument swap, FilterCalc evaluates H = (1 - ω²/wr² + j2ζr·ω/wr)/(1 -
            // ω²/w0² + j2ζ0·ω/w0). This is a dip at the anti-resonance and a peak at the
            // resonance.
            double a0 = 1 / wr / wr;
            double a1 = 2 * untiResonanceDamping / wr;
            double a2 = 1;

            double b0 = 1 / w0 / w0;
            double b1 = 2 * resonanceDamping / w0;
            double b2 = 1;

            FilterCalc(b2, b1, b0, a2, a1, a0, len, ref result);
            
            return true;
        }

        #endregion DumpingFilter

        #region Common

        /// <summary>
        /// フィルタの計算
        /// </summary>
        /// <param name="a0">分母の３項目</param>
        /// <param name="a1">分母の２項目</param>
        /// <param name="a2">分母の１項目</param>
        /// <param name="b0">分子の１項目</param>
        /// <param name="b1">分子の２項目</param>
        /// <param name="b2">分子の３項目</param>
        /// <param name="len">周波数特性の配列の要素数</param>
        /// <param name="result">フィルタの周波数特性</param>
        private static void FilterCalc(double a0, double a1, double a2, double b0, double b1, double b2, int len, ref double[,] result)
        {
            // f1 holds the last frequency of the previous grid segment, so each segment continues
            // from where the last one ended.
            double f1 = 0;

            // The grid has three linear segments. Up to i = 416 the step is 0.244140625 Hz,
            // reaching 101.5625 Hz. Up to i = 876 the step is 1.953125 Hz, reaching 1000 Hz. After
            // that the step is 3.90625 Hz.
            for (int i = 1; i < len; ++i) 
            {
                // ローグとリニアなスケールの切り替え
                double f2 = (i < 417) ? (3.90625 * i / 16.0) : ((i < 877) ? (3.9062500E+00 * (i - 416) / 2.0 + f1) : (3.9062500E+00 * (i - 876) + f1)); 

                // f1 is updated only after f2 has been computed with the old value, so row 876
                // itself lands exactly on 1000 Hz.
                if ((i == 416) || (i == 876))
                {
                    f1 = f2;
                }

                // ω = 2πf
                double w = 2 * Math.PI * f2;
                
                // ゲイン計算
                double x = ((b0 - b2 * Math.Pow(w, 2)) * (a0 - a2 * Math.Pow(w, 2)) + (a1 * b1 * Math.Pow(w, 2))) / (Math.Pow((a0 - a2 * Math.Pow(w, 2)), 2) + Math.Pow((a1 * w), 2));
                // x + jy is the stage response (b0 - b2ω² + jb1ω)/(a0 - a2ω² + ja1ω), computed as
                // the numerator times the conjugate of the denominator, divided by the squared
                // magnitude of the denominator.
                double y = ((b0 - b2 * Math.Pow(w, 2)) * (-a1 * w) + b1 * w * (a0 - a2 * Math.Pow(w, 2))) / (Math.Pow((a0 - a2 * Math.Pow(w, 2)), 2) + Math.Pow((a1 * w), 2));
                double gain = Math.Sqrt((x * x) + (y * y));        // 絶対値 |x+jy| = √((x^2)+(y^2))

                // 位相計算
                double phase = Math.Abs(x) < double.MinValue
                                   ? -90.0
                                   : (Math.Atan(y / x) / Math.PI) * 180.0;

                // Atan only returns values between -90 and 90 degrees. When the numerator is a
                // constant, a lag beyond -90 degrees shows up as positive; for example, a true
                // -135 degrees reads as +45 and is corrected here.
                if (Math.Abs(b2) < double.Epsilon && Math.Abs(b1) < double.Epsilon && phase > 0)
                {
                    phase -= 180.0;
                }

                // 結果を渡す
                result[i, 0] = f2;                                  // 周波数
                // Gain is converted to decibels and, like phase, is added to the existing value,
                // so every stage applied to the same array accumulates.
                result[i, 1] += 20 * Math.Log(gain) / Math.Log(10); // ゲイン
                result[i, 2] += phase;                              // 位相
            }
        }

        #endregion Common
    }
}

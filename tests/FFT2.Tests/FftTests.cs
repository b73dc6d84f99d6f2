/*
 * Tests for FFT2's FFT_Methods on 256-sample sine waves built by Sine. FFT_EnZan fills real and
 * imaginary arrays, and the same arrays from an input and an output signal feed FFT_ShinPuku
 * (gain) and FFT_ISou (phase). ISouRenZokuKa and FFT_NameRaka are checked on their own with small
 * hand-picked values.
 */
using System;
using FFT2;
using Xunit;

public class FftTests
{
    /// <summary>
    /// A power of two, passed as a short and negated to ask for the inverse transform.
    /// </summary>
    const short N = 256;

    static double[] Sine(int bin, double phaseDeg, double amp = 1.0)
    {
        var s = new double[N];
        for (int i = 0; i < N; i++)
            s[i] = amp * Math.Sin(2 * Math.PI * bin * i / N + phaseDeg * Math.PI / 180);
        return s;
    }

    [Fact]
    public void Spectrum_of_a_sine_peaks_at_its_frequency()
    {
        double[] x = new double[N], y = new double[N];
        Assert.Equal(1, FFT_Methods.FFT_EnZan(x, y, Sine(10, 0), N));
        int peak = 1;
        for (int i = 1; i < N / 2; i++)
            if (Math.Sqrt(x[i] * x[i] + y[i] * y[i]) > Math.Sqrt(x[peak] * x[peak] + y[peak] * y[peak])) peak = i;
        Assert.Equal(10, peak);
        // A unit sine making 10 cycles over 256 samples gives magnitude 0.5 at bin 10, which is
        // 128 divided by 256, so the forward transform divides by N.
        Assert.Equal(0.5, Math.Sqrt(x[10] * x[10] + y[10] * y[10]), 6);
    }

    [Fact]
    public void Gain_and_phase_of_output_against_input()
    {
        double[] ix = new double[N], iy = new double[N], ox = new double[N], oy = new double[N];
        FFT_Methods.FFT_EnZan(ix, iy, Sine(10, 0), N);
        FFT_Methods.FFT_EnZan(ox, oy, Sine(10, -30, 10.0), N);
        var gain = new double[N];
        FFT_Methods.FFT_ShinPuku(gain, ix, iy, ox, oy, 1, N);
        // An output amplitude of 10 times the input gives 20 at bin 10, which is 20·log10(10), so
        // the gain is in decibels. The output's -30 degree shift comes back as -30 in phase.
        Assert.Equal(20.0, gain[10], 6);
        var phase = new double[N];
        FFT_Methods.FFT_ISou(phase, ix, iy, ox, oy, 1, N);
        Assert.Equal(-30.0, phase[10], 6);
    }

    [Fact]
    public void Inverse_transform_returns_the_samples()
    {
        var src = Sine(3, 45);
        double[] x = new double[N], y = new double[N];
        FFT_Methods.FFT_EnZan(x, y, src, N);
        // the inverse (negative n) of the real part alone keeps the even part of the signal
        double[] rx = new double[N], ry = new double[N];
        FFT_Methods.FFT_EnZan(rx, ry, x, (short)-N);
        // Because the forward pass already divided by N, the mean of src[5] and src[251] matching
        // rx[5] shows that the inverse applies no further 1/N.
        Assert.Equal((src[5] + src[N - 5]) / 2, rx[5], 9);
    }

    [Fact]
    public void A_steady_phase_delay_is_unwrapped_over_several_turns()
    {
        // the output lags the input by 100 degrees more at each bin
        double[] ix = new double[8], iy = new double[8], ox = new double[8], oy = new double[8];
        // Unit input at every bin, and output rotated by -100 degrees per bin. Bin 2 is at -200,
        // which a wrapped angle would show as +160, so the expected -100·i holds only if each bin
        // is unwrapped against the one before it.
        for (int i = 0; i < 8; i++)
        {
            ix[i] = 1;
            ox[i] = Math.Cos(-i * 100 * Math.PI / 180);
            oy[i] = Math.Sin(-i * 100 * Math.PI / 180);
        }
        var phase = new double[8];
        FFT_Methods.FFT_ISou(phase, ix, iy, ox, oy, 1, 8);
        for (int i = 1; i < 8; i++)
            Assert.Equal(-100.0 * i, phase[i], 6);
    }

    [Fact]
    public void Phase_is_unwrapped_by_one_turn_and_smoothing_averages_forward()
    {
        // 170 lies 340 away from -170, so it is moved one turn to -190, within 180 degrees of
        // -170. 100 lies only 100 from 0 and stays.
        Assert.Equal(-190.0, FFT_Methods.ISouRenZokuKa(170, -170));
        Assert.Equal(100.0, FFT_Methods.ISouRenZokuKa(100, 0));
        var buf = new double[] { 1, 2, 6, 6, 6, 6 };
        FFT_Methods.FFT_NameRaka(buf, 3, 6);
        // With width 3, buf[1] becomes 3, the mean of 1, 2 and 6 at indices 0 to 2.
        Assert.Equal(3.0, buf[1], 9);
    }
}

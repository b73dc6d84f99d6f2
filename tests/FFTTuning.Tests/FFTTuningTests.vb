Imports System
Imports Xunit

Public Class FFTTuningTests

    ' A two-inertia load, velocity over torque: 1/(jωJ) with an anti-resonance at fz and a
    ' resonance at fp. Input is a multisine on every bin, so each bin of Output / Input is exactly
    ' the load times the Td0 delay that Exec divides out.
    Private Shared Function TwoInertia(fz As Double, fp As Double) As Global.FFTTuning.FFTTuning
        Dim tf As New Global.FFTTuning.FFTTuning(4096, 16)
        Dim n As Integer = tf.Length
        Dim wz = 2 * Math.PI * fz, wp = 2 * Math.PI * fp, zeta = 0.03, j = 0.00003
        Dim rnd As New Random(1)
        For k As Integer = 1 To n \ 2 - 1
            Dim w = 2 * Math.PI * k / (tf.Ts * n)
            Dim mag = (wp * wp / (wz * wz)) * Math.Sqrt(Math.Pow(wz * wz - w * w, 2) + Math.Pow(2 * zeta * wz * w, 2)) /
                      Math.Sqrt(Math.Pow(wp * wp - w * w, 2) + Math.Pow(2 * zeta * wp * w, 2)) / (w * j)
            Dim ph = Math.Atan2(2 * zeta * wz * w, wz * wz - w * w) - Math.Atan2(2 * zeta * wp * w, wp * wp - w * w) -
                     Math.PI / 2 - w * tf.Td0
            Dim phi = rnd.NextDouble() * 2 * Math.PI
            For t As Integer = 0 To n - 1
                Dim a = 2 * Math.PI * k * t / n + phi
                tf.Input(t) += Math.Cos(a)
                tf.Output(t) += mag * Math.Cos(a + ph)
            Next
        Next
        Return tf
    End Function

    <Fact>
    Public Sub ExecPutsNotchAtResonance()
        Dim tf = TwoInertia(400.0, 600.0)
        Assert.Equal(0, tf.Exec())
        Assert.Equal(1, tf.dim_fpfz)
        Assert.InRange(tf.best_notch_f1, 570, 630)
        Assert.InRange(tf.Freq(tf.fz_num(0)), 370, 430)
    End Sub

    <Fact>
    Public Sub ExecReportsBadParameterBeforeAnalysis()
        Dim tf = New Global.FFTTuning.FFTTuning(4096, 16)
        tf.Td = 0.0
        Assert.Equal(7, tf.Exec())
        Assert.Equal(0, tf.best_notch_f1)
    End Sub

    <Fact>
    Public Sub CutoffOfAFlatResponseIsTheLastBin()
        Dim impulse(4095) As Double
        impulse(0) = 4096.0                                             ' the fft scales by 1/Length
        Dim fs As New Global.FFTTuning.FreqSeries(impulse, 0.0000833)    ' 0 dB on every bin

        Assert.Equal(2047, fs.cutoff_i())
    End Sub

End Class

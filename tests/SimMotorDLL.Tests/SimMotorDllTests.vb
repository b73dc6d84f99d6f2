Imports System
Imports SimMotorDLL
Imports Xunit

Public Class SimMotorDllTests
    ''' <summary>
    ''' Base sampling period in seconds, shared by every data object built in these tests.
    ''' </summary>
    Private Const TU As Double = 0.0001666

    ' The simulator's default parameter set (class, number, value).
    Private Shared ReadOnly Defaults(,) As Integer = {{0, 4, 250}, {1, 0, 320}, {1, 1, 180}, {1, 2, 310}, {1, 4, 126},
        {1, 5, 380}, {1, 6, 180}, {1, 7, 10000}, {1, 9, 126}, {1, 10, 300}, {1, 11, 50}, {1, 14, 1},
        {1, 16, 50}, {1, 17, 50}, {1, 18, 33}, {1, 19, 33}, {2, 1, 5000}, {2, 2, 2}, {2, 4, 5000}, {2, 5, 2},
        {2, 7, 5000}, {2, 8, 2}, {2, 10, 5000}, {2, 11, 2}, {16, 3, 1}, {16, 12, 20}, {0, 8, 10000}}

    ''' <summary>
    ''' Each row of Defaults is written as class, number, value, in table order.
    ''' </summary>
    Private Shared Function DefaultParameters() As Parameters
        Dim pr As New Parameters()
        For i As Integer = 0 To Defaults.GetLength(0) - 1
            pr.SetData(Defaults(i, 0), Defaults(i, 1), Defaults(i, 2))
        Next
        Return pr
    End Function

    ''' <summary>
    ''' A single signal of two samples keeps the time run small; the result is the 16384-point
    ''' frequency response at the level set by tp.
    ''' </summary>
    Private Shared Function Response(pr As Parameters, tp As Integer) As FFTData
        Dim wd As New WaveData(TU, 1, 2)
        Dim fd As New FFTData(TU, 16384)
        fd.SetTp(tp)
        Call New SimMotorDll().SimMotorExecute(wd, fd, pr, 10000, 10000, -1, -1, 0)
        Return fd
    End Function

    <Fact>
    Public Sub VelocityStepSettlesToTheCommand()
        ' Signal 3 is the command: sample 0 stays 0 and samples 1 to 1023 hold 100, which gives a
        ' step.
        Dim wd As New WaveData(TU, 4, 1024)
        For i As Integer = 1 To 1023
            wd.SetData(3, i, 100)
        Next
        Dim fd As New FFTData(TU, 16)
        fd.SetTp(4)

        Call New SimMotorDll().SimMotorExecute(wd, fd, DefaultParameters(), 10000, 10000, 250, -1, 0)

        Assert.InRange(wd.GetData(0, 1023), 99.0, 101.0)
        Assert.True(wd.GetData(0, 100) > 50, "the motor follows the command within about 70 ms")
        ' The run must leave the command signal unchanged.
        Assert.Equal(100.0, wd.GetData(3, 1023))
    End Sub

    <Fact>
    Public Sub ExchangeFFTDataAtLevel1TurnsGIntoGOver1MinusG()
        Dim fc As New FFTData(TU, 2)
        fc.SetTp(2)
        ' A 20 dB gain with 0° phase gives G = 10, so G/(1−G) = −10/9: |10/9| in dB with a phase
        ' of ±180°.
        fc.SetData(0, 0, 20) : fc.SetData(1, 0, 0)       ' G = 10
        ' For G = −10j, G/(1−G) = (−100 − 10j)/101, which gives a magnitude of √10100/101 and the
        ' angle atan2(−10, −100).
        fc.SetData(0, 1, 20) : fc.SetData(1, 1, -90)     ' G = -10j
        Dim fo As New FFTData(TU, 2)

        Call New SimMotorDll().exchangeFFTData(fc, fo)

        Assert.Equal(20 * Math.Log10(10.0 / 9.0), fo.GetData(0, 0), 6)
        Assert.Equal(180.0, Math.Abs(fo.GetData(1, 0)), 6)
        Assert.Equal(20 * Math.Log10(Math.Sqrt(10100.0) / 101.0), fo.GetData(0, 1), 6)
        Assert.Equal(Math.Atan2(-10.0, -100.0) * 180 / Math.PI, fo.GetData(1, 1), 6)
    End Sub

    <Fact>
    Public Sub ExchangeFFTDataCopiesTheOtherLevels()
        Dim fc As New FFTData(TU, 1)
        ' At level 8 the data is expected to come through unchanged.
        fc.SetTp(8)
        fc.SetData(0, 0, -3.5) : fc.SetData(1, 0, -45)
        Dim fo As New FFTData(TU, 1)

        Call New SimMotorDll().exchangeFFTData(fc, fo)

        Assert.Equal(-3.5, fo.GetData(0, 0))
        Assert.Equal(-45.0, fo.GetData(1, 0))
    End Sub

    <Fact>
    Public Sub ClosedPositionLoopPassesLowAndCutsHighFrequencies()
        Dim fd As FFTData = Response(DefaultParameters(), 8)

        ' With 16384 points at 0.0001666 s the bin spacing is about 0.366 Hz, so index 3 is about
        ' 1.1 Hz, and bin 8000 is about 2.9 kHz.
        Assert.InRange(fd.GetData(0, 3), -0.5, 0.5)                ' about 1 Hz
        Assert.True(fd.GetData(0, 8000) < -20, "far above the loop bandwidth the gain has fallen")
    End Sub

    <Fact>
    Public Sub SecondRunWithGainSwitchingRepeatsTheFirst()
        Dim pr As Parameters = DefaultParameters()
        pr.SetData(1, 15, 5)                    ' mode 5: first gains after pr(1,16) steps below pr(1,17) - pr(1,18)
        ' One simulator instance runs both times, so any state left over from the first run would
        ' make the second differ at some sample.
        Dim sim As New SimMotorDll()
        Dim runs(1) As WaveData
        For r As Integer = 0 To 1
            runs(r) = New WaveData(TU, 4, 1024)
            ' A command of 10 from sample 1 to 400 followed by zero, so the motor stops and the
            ' gain switching condition is reached.
            For i As Integer = 1 To 400
                runs(r).SetData(3, i, 10)
            Next
            Dim fd As New FFTData(TU, 16)
            fd.SetTp(4)
            sim.SimMotorExecute(runs(r), fd, pr, 10000, 10000, 250, -1, 0)
        Next

        For i As Integer = 0 To 1023
            Assert.Equal(runs(0).GetData(0, i), runs(1).GetData(0, i))
        Next
    End Sub

End Class

Imports System
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports SimMotorDLL
Imports Xunit

' The simulator's jobs, driven through the form's own handlers as its buttons and menus call them.
Public Class SimMotorFormTests
    Implements IDisposable

    ''' <summary>
    ''' Members are looked up as instance members, private or public, so the tests can reach the
    ''' designer controls and internal data fields of the form.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly form As SimMotor.SimMotorForm
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own form and its own
    ''' temporary file name, and Dispose removes that file afterwards.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), "simmotor-test-" & Guid.NewGuid().ToString("N") & ".wgp5")

    Public Sub New()
        form = New SimMotor.SimMotorForm()
        ' The form is shown so that its controls are visible, because PerformClick raises Click
        ' only on a control that can be selected; DoEvents then lets the Load and Shown work
        ' finish before a test starts.
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        form.Dispose()
        ' Only this file is removed here; a test that writes any other file deletes it itself.
        If IO.File.Exists(file) Then IO.File.Delete(file)
    End Sub

    ''' <summary>
    ''' A property with the given name is preferred; otherwise a field of that name is read, and if
    ''' neither exists the GetField result is Nothing and the call throws.
    ''' </summary>
    Private Function Member(name As String) As Object
        Dim p As PropertyInfo = GetType(SimMotor.SimMotorForm).GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(form)
        Return GetType(SimMotor.SimMotorForm).GetField(name, Flags).GetValue(form)
    End Function

    Private Sub Click(button As String)
        ' DoEvents after the click runs any messages the handler queued, such as chart and label
        ' repaints, before the test reads them back.
        DirectCast(Member(button), Button).PerformClick()
        Application.DoEvents()
    End Sub

    Private Function Grid(row As Integer) As Integer
        ' Column 4 of the parameter grid holds the simulation values, and row N follows the row
        ' order the form fills in.
        Return CInt(DirectCast(Member("ParaGridView"), DataGridView).Rows(row).Cells(4).Value)
    End Function

    ' A measured file as the main program writes it: keyword rows, four signals, then "class,no,value".
    Private Sub WriteWaveFile()
        Dim sb As New StringBuilder()
        sb.AppendLine("Wave form graphic")
        sb.AppendLine("MODEL,,AMP-T1")
        sb.AppendLine("MOTOR MODEL,MTRX100S1")
        sb.AppendLine("WAVE GRAPH DATE,2024/05/01 10:00:00")
        sb.AppendLine("WAVE GRAPH SAMPLING,0.0001666,2")
        sb.AppendLine("WAVE GRAPH STATUS SIGNALNO,0,1,4,5")
        For i As Integer = 0 To 4
            ' Row i holds the values i+1, 10i+0.5, 50, 40i and 3-i, so sample 2 carries 20.5, 50,
            ' 80 and 1 for signals 0, 1, 4 and 5.
            sb.AppendLine(String.Format("WAVE GRAPH DATA,{0:0000},{1}.5,{2},{3},{4}", i + 1, 10 * i, 50, 40 * i, 3 - i))
        Next
        For r As Integer = 1 To 10
            sb.AppendLine("WAVE REF" & r.ToString("00") & " GRAPH STATUS NUM,0")
        Next
        ' Sets class 0, number 4 to 300, with a trailing text field after the value.
        sb.AppendLine("0,4,300,#inertia")
        ' Class 4, number 31 is shown in CoinTextBox rather than in the grid.
        sb.AppendLine("4,31,15")
        ' A row without numbers, which the reader has to pass over without stopping.
        sb.AppendLine("not,a,parameter")
        sb.AppendLine("CSV END")
        ' This row sits after the end marker, so a value of 77 must not reach the parameters.
        sb.AppendLine("0,8,77")
        IO.File.WriteAllText(file, sb.ToString(), Encoding.Unicode)
    End Sub

    <Fact>
    Public Sub StartShowsTheDefaultParametersAndCommand()
        Assert.Equal(250, Grid(0))
        Assert.Equal(320, Grid(1))
        Dim wd As WaveData = DirectCast(Member("m_wdSim"), WaveData)
        ' The default command is a step of 30 in signal 3, already in place at sample 200.
        Assert.Equal(30.0, wd.GetData(3, 200))
    End Sub

    <Fact>
    Public Sub ReaderTakesSignalsParametersAndNames()
        WriteWaveFile()
        GetType(SimMotor.SimMotorForm).GetMethod("WaveParaFileRead", Flags).Invoke(form, New Object() {file})

        Dim wd As WaveData = DirectCast(Member("m_wdLoad"), WaveData)
        ' The sampling period is the base period from the SAMPLING row times its second field,
        ' here 0.0001666 × 2.
        Assert.Equal(0.0001666 * 2, wd.GetTs(), 10)
        Assert.Equal(20.5, wd.GetData(0, 2))          ' signal 0: motor speed
        Assert.Equal(50.0, wd.GetData(3, 2))          ' signal 1: command
        ' The file holds 80 at sample 2 for signal 4, and 80 / 20 gives 4.
        Assert.Equal(4.0, wd.GetData(1, 2))           ' signal 4: torque, divided by 20
        Assert.Equal(1.0, wd.GetData(2, 2))           ' signal 5: deviation
        Assert.Equal(20.5, DirectCast(Member("m_wdSim"), WaveData).GetData(0, 2))
        Dim pr As Parameters = DirectCast(Member("m_prLoad"), Parameters)
        Assert.Equal(300, pr.GetData(0, 4))
        Assert.Equal(0, pr.GetData(0, 8))             ' rows after CSV END are not read
        Assert.Equal("15", DirectCast(Member("CoinTextBox"), TextBox).Text)
        Assert.Equal(300, Grid(0))                    ' the sim column starts as a copy of the file's
        Assert.True(DirectCast(Member("ABS17bitRadioButton"), RadioButton).Checked)
        Assert.Contains("AMP-T1", DirectCast(Member("AmpNameLabel"), Label).Text)
    End Sub

    <Fact>
    Public Sub SimulationDrawsAndMeasuresTheResponse()
        Click("SimButton")

        Dim wd As WaveData = DirectCast(Member("m_wdSim"), WaveData)
        ' The window 25 to 31 allows for overshoot and ripple at sample 250 around the 30 r/min
        ' command.
        Assert.InRange(wd.GetData(0, 250), 25.0, 31.0)      ' the motor follows the 30 r/min command
        Assert.InRange(wd.GetData(0, 1023), -0.5, 0.5)      ' and stops after it
        Dim chart = DirectCast(Member("ChartWave"), System.Windows.Forms.DataVisualization.Charting.Chart)
        ' Series 4 carries one point per sample of the 1024-sample simulation.
        Assert.Equal(1024, chart.Series(4).Points.Count)
        Assert.Matches("^Sim = [0-9.]+\[ms\]$", DirectCast(Member("SettlingSimLabel"), Label).Text)
        ' The leading digit 1 to 9 rules out a zero or empty frequency result.
        Assert.Matches("^Sim = [1-9][0-9.]*\[Hz\]$", DirectCast(Member("FFTSimLabel1"), Label).Text)
    End Sub

    <Fact>
    Public Sub ShortMoveGivesATriangleCommand()
        ' The command controls sit on the second tab page, and they are visible, which
        ' PerformClick requires, only while that page is selected.
        DirectCast(Member("TabControl1"), TabControl).SelectedIndex = 1
        DirectCast(Member("CmdXTextBox"), TextBox).Text = "25"
        Click("CmdVelButton")

        Dim wd As WaveData = DirectCast(Member("m_wdSim"), WaveData)
        Dim peak As Double = 0
        For i As Integer = 0 To 1023
            peak = Math.Max(peak, wd.GetData(3, i))
        Next
        ' A 25 move is too short to reach the 30 speed that a 50 move reaches, so the peak scales
        ' with the square root of the distance ratio: 30 × √0.5 ≈ 21.2.
        Assert.InRange(peak, 20.0, 21.3)             ' 30 × √(25/50)
    End Sub

    <Fact>
    Public Sub StiffnessSettingTakesTheTableRowAndDefaultsRestore()
        ' Stiffness 14 selects the table row that writes 630, 160 and 65 into grid rows 1, 3 and
        ' 5.
        DirectCast(Member("RTATStiffnessNumericUpDown"), NumericUpDown).Value = 14
        Click("RTATSettingButton")
        Assert.Equal(630, Grid(1))
        Assert.Equal(160, Grid(3))
        Assert.Equal(65, Grid(5))

        Click("DefaultParameterButton")
        Assert.Equal(320, Grid(1))
        ' The default button resets the stiffness selector to 11 as well as the grid values.
        Assert.Equal(11D, DirectCast(Member("RTATStiffnessNumericUpDown"), NumericUpDown).Value)
    End Sub
    <Fact>
    Public Sub BlankLinesInAWaveFileAreSkipped()
        WriteWaveFile()
        Dim lines As New List(Of String)(IO.File.ReadAllLines(file, Encoding.Unicode))
        ' Index 7 falls between the first and second data rows, so if the blank line were counted,
        ' sample 2 would move to a different position.
        lines.Insert(7, "")
        IO.File.WriteAllLines(file, lines, Encoding.Unicode)
        Dim ci As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE a comma is the decimal separator, so this checks that "20.5" is still parsed
        ' as 20.5 and that the reader leaves the thread culture as it found it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            GetType(SimMotor.SimMotorForm).GetMethod("WaveParaFileRead", Flags).Invoke(form, New Object() {file})

            Assert.Equal("de-DE", Threading.Thread.CurrentThread.CurrentCulture.Name)
        Finally
            ' The culture is restored in Finally so the other tests run on this thread keep their
            ' own culture.
            Threading.Thread.CurrentThread.CurrentCulture = ci
        End Try
        Assert.Equal(20.5, DirectCast(Member("m_wdLoad"), WaveData).GetData(0, 2))
        Assert.Equal(300, DirectCast(Member("m_prLoad"), Parameters).GetData(0, 4))
    End Sub

    <Fact>
    Public Sub BlankLinesInAFrequencyFileAreSkipped()
        Dim fcp As String = Path.ChangeExtension(file, ".fcp5")
        Dim sb As New StringBuilder()
        sb.AppendLine("Frequency characteristics")
        sb.AppendLine("MODEL,,AMP-T1")
        sb.AppendLine("")
        sb.AppendLine("FREQ GRAPH CONDITION,2,1")
        ' Each data row gives index, frequency, gain and phase, and blank lines around the rows
        ' must not shift where they are stored.
        sb.AppendLine("FFT GRAPH DATA,1,10,-1.5,-20")
        sb.AppendLine("")
        sb.AppendLine("FFT GRAPH DATA,2,20,-6.5,-80")
        sb.AppendLine("CSV END")
        IO.File.WriteAllText(fcp, sb.ToString(), Encoding.Unicode)
        Try
            GetType(SimMotor.SimMotorForm).GetMethod("WaveParaFileRead", Flags).Invoke(form, New Object() {fcp})
        Finally
            ' The frequency file is deleted even when the reader throws, because Dispose only
            ' removes the wave file.
            IO.File.Delete(fcp)
        End Try

        Dim fd As FFTData = DirectCast(Member("m_fdLoad"), FFTData)
        Assert.Equal(-6.5, fd.GetData(0, 1))
        Assert.Equal(-80.0, fd.GetData(1, 1))
    End Sub
    <Fact>
    Public Sub ResponseInsideTheInPositionRangeSettlesAtOnce()
        ' An in-position width larger than any deviation in the run means the response counts as
        ' settled at time zero; the pattern accepts either decimal separator.
        DirectCast(Member("CoinTextBox"), TextBox).Text = "1000"
        Click("SimButton")

        Assert.Matches("^Sim = 0[.,]0\[ms\]$", DirectCast(Member("SettlingSimLabel"), Label).Text)
    End Sub
End Class

Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' Frequency response (item 6), troubleshooting (item 11) and the link's status rule, against the drive stand-in.
<Collection("drive")>
Public Class FrequencyJobTests
    Implements IDisposable

    Public Sub New()
        UseDriveOnUsb()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    ' FrmSokuTei's calls: the request (cmd 10 mode 4: sampling 1, amplitude 200 r/min, offset 0, 2048 points), then
    ' 32 pages (cmd 10 mode 5) read with length 1 in and the received length out, 64 samples a page.
    <Fact>
    Public Sub FrequencyMeasurementReturnsTheDrivesSamplesForTheExcitation()
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
        Dim send = DirectCast(App.Get("com", "send_buf"), Byte())
        Dim rcv = DirectCast(App.Get("com", "rcv_buf"), Byte())
        send(0) = 1 : send(1) = 200 : send(2) = 0 : send(3) = 0 : send(4) = 0 : send(5) = 0 : send(6) = 8
        Assert.Equal(-1S, CShort(App.Call("com", "COM_DriverAccess", 0S, 10S, 4S, 7S, 8S, -1S, 0S, 0S)))
        Dim r(2047) As Short
        For page As Integer = 0 To 31
            send(0) = CByte(page)
            Dim args() As Object = {0S, 10S, 5S, 1S, 130S, -1S, 0S, 0S}
            Assert.Equal(-1S, CShort(App.Call("com", "COM_DriverAccess", args)))
            Dim len As Short = CShort(args(3))
            Assert.Equal(130S, len)
            For i As Integer = 0 To (len - 2) \ 2 - 1
                r(page * 64 + i) = CShort(App.Call("define", "UTY_BtoS", rcv(i * 2 + 2), rcv(i * 2 + 1)))
            Next
        Next
        Dim inp(2047), outp(2047) As Double
        FFT2.FFT_Methods.FFT_BunRi(inp, outp, r, 200, 0, 2048)
        Dim corr As Double, peak As Double
        For i As Integer = 0 To 2047
            corr += inp(i) * outp(i)
            peak = Math.Max(peak, Math.Abs(outp(i)))
        Next
        Assert.True(corr > 0)
        Assert.InRange(peak, 100.0, 200.0)
    End Sub

    ' FrmTrbl's poll: with the servo off only factor 2 (no servo-on input) is shown; with the trial run's servo on
    ' (position control, no move) only factor 7 (no command pulse).
    <Fact>
    Public Sub TroubleshootingShowsWhyTheMotorDoesNotTurn()
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
        App.Set("Glb0", "GLB_Model", 26)
        App.Set("Glb0", "GLB_Protocol", 0)
        App.Set("Glb0", "GLB_UseDriverLock", 1)
        App.Set("Glb0", "GLB_ExecutionRight", 0)
        Assert.NotEqual(0S, CShort(App.Call("MSDA_cmd", "MSDA_AlmClr", 0S)))     ' FrmAlm's clear: no alarm left by an earlier test
        Dim t As Type = Assembly.Load("Project1").GetType("Project1.Glb0+TroubleFactor", True)
        Dim factors As Array = Array.CreateInstance(t, 14)
        For i As Integer = 0 To 13
            Dim f As ValueType = CType(factors.GetValue(i), ValueType)
            t.GetField("Bangou").SetValue(f, CShort(i + 1))
            factors.SetValue(f, i)
        Next
        App.Set("Glb0", "GLB_NotRotationFactor", factors)
        Dim shown = Function() As String
                        Assert.NotEqual(0S, CShort(App.Call("MSDA_cmd", "MSDA_GetNotRotation")))
                        Dim read = DirectCast(App.Get("Glb0", "GLB_NotRotationFactor"), Array)
                        Dim s As String = ""
                        For i As Integer = 0 To 13
                            If CBool(t.GetField("Disp").GetValue(read.GetValue(i))) Then s &= " " & (i + 1)
                        Next
                        Return s
                    End Function
        Dim err() As Object = {0S}
        App.Call("msd_cmd", "MSD_StepModeEnd", err)
        Assert.Equal(" 2", shown())
        App.Call("msd_cmd", "MSD_StepSrvOn", err)
        Try
            Assert.Equal(" 7", shown())
        Finally
            App.Call("msd_cmd", "MSD_StepModeEnd", err)
        End Try
    End Sub

    ' The RTEX grid's refresh (FrmTrbl.DispRtexComErr) after the life grid kept a selection: the RTEX grid still gets
    ' its first cell selected, and remembers it in its own slot.
    <Fact>
    Public Sub TheRtexGridSelectsItsFirstCellAfterTheLifeGridKeptOne()
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim t As Type = App.Type("FrmTrbl")
        Dim frm As Object = FormatterServices.GetUninitializedObject(t)    ' its constructor would open the main window
        Dim grid As DataGridView = CType(Activator.CreateInstance(App.Type("DataGridViewEx")), DataGridView)
        grid.Name = "Trbl_Grid_3"
        grid.ColumnCount = 4
        t.GetProperty("Trbl_Grid_3", Flags).SetValue(frm, grid)
        App.Set("Glb0", "GLB_RtexComErrInfo", Array.CreateInstance(App.Type("Glb0+strLifeAssessmentInformation"), 2))
        App.Set("Glb0", "GLB_RtexComErrInfoCount", 1S)
        Dim slot As Type = t.GetNestedType("SelectCell", Flags)
        Dim cells As Array = Array.CreateInstance(slot, 4)
        For i As Integer = 0 To 3
            Dim c As ValueType = CType(cells.GetValue(i), ValueType)
            slot.GetField("Col", Flags).SetValue(c, If(i = 1, 0S, -1S))    ' the life grid (slot 1) kept cell (0,0)
            slot.GetField("Row", Flags).SetValue(c, If(i = 1, 0S, -1S))
            cells.SetValue(c, i)
        Next
        t.GetField("m_Trbl_Grid_Error_SelectCell", Flags).SetValue(frm, cells)
        t.GetMethod("DispRtexComErr", Flags).Invoke(frm, Nothing)
        Assert.True(grid.Rows(0).Cells(0).Selected)
        Assert.Equal(0S, CShort(slot.GetField("Row", Flags).GetValue(cells.GetValue(3))))
    End Sub

    ' Over RS-232 a failed exchange leaves rcv_buf as it was: its status is no reply, not a byte of the last reply.
    <Fact>
    Public Sub AFailedExchangeReportsNoReplyNotTheLastReplysByte()
        App.Set("Glb0", "GLB_ComEnable", 0)      ' UseRs232C
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 9600, False)))
        Assert.Equal(-1S, CShort(App.Call("com", "COM_DriverAccess", 0S, 0S, 5S, 0S, 13S, -1S, 0S, CShort(&HFF))))
        Assert.Equal(0S, CShort(App.Call("com", "COM_DriverAccess", 3S, 0S, 5S, 0S, 5S, -1S, 0S, CShort(&HFF))))
        Assert.Equal(CByte(&H80), CByte(App.Call("com", "COM_GetErr", CByte(0))))
    End Sub
    ' The measured conditions (FrmFft.RefreshCondition, mode 0): the amplitude and offset are shown as numbers followed by
    ' their units, as the program's strings name them.
    <Fact>
    Public Sub TheAmplitudeAndOffsetAreShownWithTheirUnits()
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim t As Type = App.Type("FrmFft")
        Dim frm As Object = FormatterServices.GetUninitializedObject(t)    ' its constructor would open the main window
        For Each name As String In {"LblSmp", "LblAmp", "LblOff", "LblFce", "_Lbl1_0"}
            t.GetProperty(name, Flags).SetValue(frm, New Label())
        Next
        Dim rd As ValueType = CType(App.Get("Glb1", "RD"), ValueType)
        For Each f In {("Mode", CObj(0S)), ("Smp", CObj(1S)), ("Amp", CObj(200)), ("Off", CObj(30))}
            rd.GetType().GetField(f.Item1).SetValue(rd, f.Item2)
        Next
        App.Set("Glb1", "RD", rd)
        t.GetMethod("RefreshCondition", Flags).Invoke(frm, {False})
        Dim rm = DirectCast(App.Get("GLB15", "rm"), Resources.ResourceManager)
        Assert.Equal("200" & rm.GetString("FrmFFT_FrmFFT_LblAmp_Unit_0"), CType(t.GetProperty("LblAmp", Flags).GetValue(frm), Label).Text)
        Assert.Equal("30" & rm.GetString("FrmFFT_FrmFFT_LblOff_Unit_0"), CType(t.GetProperty("LblOff", Flags).GetValue(frm), Label).Text)
    End Sub
End Class

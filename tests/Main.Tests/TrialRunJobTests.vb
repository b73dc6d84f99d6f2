Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' Trial run, Z-phase search and analog input adjust, through the drive commands their windows send,
' against the drive stand-in over USB.
<Collection("drive")>
Public Class TrialRunJobTests
    Implements IDisposable

    Public Sub New()
        UseDriveOnUsb()
        App.Set("Glb0", "GLB_Model", 26)         ' protocol family 26: the step commands of 25 and 26, analog input adjust of 26
        App.Set("Glb0", "GLB_Protocol", 0)
        App.Set("Glb0", "GLB_UseDriverLock", 1)
        App.Set("Glb0", "GLB_ExecutionRight", 0)
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    Private Function Position() As Integer
        Return CInt(App.Get("Glb0", "GLB_StepNowValue"))
    End Function

    ''' <summary>Reads the step state until the drive no longer reports the move busy (bit 8).</summary>
    Private Sub WaitMoveEnd()
        For i As Integer = 1 To 100
            Dim args() As Object = {0S}
            Assert.NotEqual(0S, CShort(App.Call("msd_cmd", "MSD_StepErrGet", args)))
            If (CShort(args(0)) And 8) = 0 Then Exit Sub
        Next
        Assert.Fail("the move did not end")
    End Sub

    <Fact>
    Public Sub AStepMovesTheMotorByItsDistanceAndBack()
        Dim err() As Object = {0S}
        App.Call("msd_cmd", "MSD_StepSrvOn", err)
        Dim start As Integer = Position()
        App.Call("msd_cmd", "MSD_Ccw", 0S, 10000, 300, 500)
        WaitMoveEnd()
        Assert.Equal(start + 10000, Position())
        Assert.True(CInt(App.Get("Glb0", "GLB_StepMaxValue")) >= start + 10000)
        App.Call("msd_cmd", "MSD_Cw", 0S, 10000, 300, 500)
        WaitMoveEnd()
        Assert.Equal(start, Position())
        App.Call("msd_cmd", "MSD_StepModeEnd", err)
    End Sub

    ' FrmSpsr (item 14): its worker's sequence (servo on, search, then the step state until the move ends) and the
    ' position its window shows. Each search stops on the next Z-phase, so the positions found lie one turn apart.
    <Fact>
    Public Sub ZPhaseSearchShowsEvenlySpacedZPhases()
        Dim t As Type = App.Type("FrmSpsr")
        Dim f As Object = FormatterServices.GetUninitializedObject(t)    ' its constructor would open the main window
        GC.SuppressFinalize(f)
        Dim fld = Function(name As String) t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        fld("Paras_Spsr").SetValue(f, Array.CreateInstance(App.Type("Glb0+Para"), 0))     ' as its Load leaves them
        fld("Paras_Spsr_sys").SetValue(f, Array.CreateInstance(App.Type("Glb0+Para"), 0))
        Dim cmd As FieldInfo = fld("trd_InReserveCommand")
        Dim send As MethodInfo = t.GetMethod("Send_Command", BindingFlags.Instance Or BindingFlags.NonPublic)
        cmd.SetValue(f, [Enum].ToObject(cmd.FieldType, 2))            ' SrvOn, as CmdSrvOn_Click asks
        Assert.True(CBool(send.Invoke(f, Nothing)))
        Dim found As New Collections.Generic.List(Of Integer)
        For n As Integer = 1 To 3
            cmd.SetValue(f, [Enum].ToObject(cmd.FieldType, 3))        ' Search, as CmdSearch_Click asks
            For i As Integer = 1 To 100
                send.Invoke(f, Nothing)
                If CInt(cmd.GetValue(f)) = 2 Then Exit For           ' back to SrvOn once the move has ended
            Next
            Assert.Equal(2, CInt(cmd.GetValue(f)))
            found.Add(CInt(t.GetProperty("g_TeuMotor").GetValue(f)))
        Next
        Assert.NotEqual(found(0), found(1))
        Assert.Equal(found(1) - found(0), found(2) - found(1))
        cmd.SetValue(f, [Enum].ToObject(cmd.FieldType, 1))            ' SrvOff
        send.Invoke(f, Nothing)
    End Sub

    <Fact>
    Public Sub AnalogInputAutoAdjustSetsTheInputsOffset()
        Dim data = DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        data(4, 25) = 0
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 4S, 25S)))
        Dim args() As Object = {0S, 1S, 0S}                    ' the second tab of FrmAadj: analog input 2
        Assert.NotEqual(0S, CShort(App.Call("msd_cmd", "MSD_SendAIAutoAdjustment", args)))
        Assert.Equal(0S, CShort(args(2)))
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOnePara", 4S, 25S)))
        Assert.NotEqual(0.0, data(4, 25))
    End Sub

    ' FrmSelretiaSetting (item 12): its grids as its Load fills them, with the auto set box checked as Load leaves it. The
    ' over-speed protection row follows twice the jog speed typed, and that is the value its servo on sends.
    <Fact>
    Public Sub TrialRunAutoSetSetsTheOverSpeedLevelToTwiceTheJogSpeed()
        UseSeriesDefinition()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetTrialRunData")))
        Dim t As Type = App.Type("FrmSelretiaSetting")
        Dim f As Object = FormatterServices.GetUninitializedObject(t)    ' its constructor would open the main window
        GC.SuppressFinalize(f)
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim jog = CType(Activator.CreateInstance(App.Type("DataGridViewEx")), DataGridView)
        Dim protect = CType(Activator.CreateInstance(App.Type("DataGridViewEx")), DataGridView)
        jog.ColumnCount = 5
        protect.ColumnCount = 7
        t.GetProperty("dvgJogSetting", Flags).SetValue(f, jog)
        t.GetProperty("dvgProtectSetting", Flags).SetValue(f, protect)
        t.GetProperty("ChkAutoOverSpeed", Flags).SetValue(f, New CheckBox)
        t.GetMethod("DispJogSetting", Flags).Invoke(f, Nothing)
        t.GetMethod("DispProtectSetting", Flags).Invoke(f, Nothing)
        CType(t.GetProperty("ChkAutoOverSpeed", Flags).GetValue(f), CheckBox).Checked = True
        Dim protects = DirectCast(App.Get("Glb0", "GLB_TesProtectSetting"), Array)
        For Each speed As Integer In {120, 250}
            jog(2, 0).Value = CDec(speed)
            Assert.Equal(2 * speed, CInt(protect(2, 0).Value))
            t.GetMethod("GetDispUsrDATA", Flags).Invoke(f, Nothing)
            Dim row As Object = protects.GetValue(0)
            Assert.Equal(2.0 * speed, CDbl(row.GetType().GetField("Value").GetValue(row)) * CDbl(row.GetType().GetField("Scaling").GetValue(row)), 6)
        Next
    End Sub

    ' The auto set box checked with a jog speed shown at a scaling other than 1 (0.1: a jog speed of 300 shows as 30):
    ' the protection row shows twice the speed as shown, as typing the speed does.
    <Fact>
    Public Sub TrialRunAutoSetFollowsTheJogSpeedAsShownAtAnyScaling()
        UseSeriesDefinition()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetTrialRunData")))
        Dim jogs = DirectCast(App.Get("Glb0", "GLB_TesJogSetting"), Array)
        Dim jog0 As ValueType = CType(jogs.GetValue(0), ValueType)    ' not Object: Visual Basic would copy the box
        Dim scaling As FieldInfo = jog0.GetType().GetField("Scaling")
        Dim old As Object = scaling.GetValue(jog0)
        scaling.SetValue(jog0, 0.1)
        jogs.SetValue(jog0, 0)
        Try
            Dim t As Type = App.Type("FrmSelretiaSetting")
            Dim f As Object = FormatterServices.GetUninitializedObject(t)
            GC.SuppressFinalize(f)
            Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
            Dim jog = CType(Activator.CreateInstance(App.Type("DataGridViewEx")), DataGridView)
            Dim protect = CType(Activator.CreateInstance(App.Type("DataGridViewEx")), DataGridView)
            jog.ColumnCount = 5
            protect.ColumnCount = 7
            t.GetProperty("dvgJogSetting", Flags).SetValue(f, jog)
            t.GetProperty("dvgProtectSetting", Flags).SetValue(f, protect)
            t.GetProperty("ChkAutoOverSpeed", Flags).SetValue(f, New CheckBox)
            t.GetMethod("DispJogSetting", Flags).Invoke(f, Nothing)
            t.GetMethod("DispProtectSetting", Flags).Invoke(f, Nothing)
            CType(t.GetProperty("ChkAutoOverSpeed", Flags).GetValue(f), CheckBox).Checked = True
            Assert.Equal(2 * CDbl(jog(2, 0).Value), CDbl(protect(2, 0).Value), 6)
        Finally
            scaling.SetValue(jog0, old)
            jogs.SetValue(jog0, 0)
        End Try
    End Sub
End Class

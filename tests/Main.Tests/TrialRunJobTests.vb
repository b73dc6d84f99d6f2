Imports System
Imports System.IO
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

    <Fact>
    Public Sub ZPhaseSearchStopsOnTheNextZPhase()
        Dim err() As Object = {0S}
        App.Call("msd_cmd", "MSD_SpSearchSrvOn", err)
        App.Call("msd_cmd", "MSD_SpSearch", 0S, 0, 60, 0)    ' what FrmSpsr sends: no distance, 60 r/min
        WaitMoveEnd()
        Dim z As Integer = Position()
        Assert.Equal(0, ((z Mod 10000) + 10000) Mod 10000)  ' the stand-in's Z-phase: one a turn of 10000
        App.Call("msd_cmd", "MSD_SpSearch", 0S, 0, 60, 0)
        WaitMoveEnd()
        Assert.Equal(z + 10000, Position())
        App.Call("msd_cmd", "MSD_StepModeEnd", err)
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

    <Fact>
    Public Sub TrialRunAutoSetKeepsTheOverSpeedLevelInItsRange()
        Dim root As String = UseXlsDriver()
        Dim args() As Object = {Path.Combine(root, "010_SampleProject", "src", "AppFiles", "ini", "def", "LV1", "en", "TrialRun.XLS")}
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadTrialRunData", args)))
        ' FrmSelretiaSetting's auto set writes twice the jog velocity into protect row 0.
        Dim jog = DirectCast(App.Get("Glb0", "GLB_TesJogSetting"), Array)
        Dim protect = DirectCast(App.Get("Glb0", "GLB_TesProtectSetting"), Array)
        Dim highest As Integer = 2 * CInt(jog.GetValue(0).GetType().GetField("AreaTo").GetValue(jog.GetValue(0)))
        Assert.InRange(highest, 0, CInt(protect.GetValue(0).GetType().GetField("AreaTo").GetValue(protect.GetValue(0))))
    End Sub
End Class

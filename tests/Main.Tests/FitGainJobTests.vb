Imports System
Imports System.IO
Imports System.Reflection
Imports Xunit

' Fit gain (display item 15), the fit gain window's route: its trial round ends OK once the
' drive's load estimates change over the trials, against the drive stand-in on USB.
<Collection("drive")>
Public Class FitGainJobTests
    Implements IDisposable

    Public Sub New()
        UseXlsDriver()
        UseDriveOnUsb()
        App.Set("Glb0", "GLB_Model", 26)
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    <Fact>
    Public Sub FitGainTrialRoundEndsOk()
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ini", "def", "LV1", "en", "AutoGainTuning.XLS"))))
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOneParaAtr", 0S, 13S, True)))   ' the torque limit the trials are held to
        ' position 10, 3 trials, stiffness 13, level 1, mode 1
        Dim t As Type = Assembly.Load("Project1").GetType("Project1.FitGainChk", True)
        Dim chk As Object = Activator.CreateInstance(t, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Object() {10, 3, 13, 1, 1}, Nothing)
        Dim status As Integer = 0
        For i As Integer = 1 To 20
            status = CInt(t.GetMethod("Execute").Invoke(chk, New Object() {True}))
            If status = 2 Then Exit For              ' FG.Status.OK (18 is the friction fault)
        Next
        Assert.Equal(2, status)
    End Sub
End Class

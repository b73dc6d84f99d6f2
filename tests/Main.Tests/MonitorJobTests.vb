Imports System
Imports Xunit

' Programmable monitor (item 20) against the drive stand-in, through the calls their forms make.
<Collection("drive")>
Public Class MonitorJobTests
    Implements IDisposable

    Public Sub New()
        UseDriveOnUsb()
        App.Set("Glb0", "GLB_Model", 26)         ' LV1.DEF5's protocol family
        App.Set("Glb0", "GLB_ExtCmdSupported", True)
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    Private Shared ReadOnly Property UserData As Double(,)
        Get
            Return DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        End Get
    End Property

    ' FrmProgMonitor.GPMemoryRecve: row 0 shows the drive's general memory 0 (object 410Fh, Pr60.15) as written.
    <Fact>
    Public Sub TheProgrammableMonitorShowsTheGeneralMemoryWritten()
        Dim v As Integer = Environment.TickCount And &HFFFFFF
        UserData(60, 15) = v
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOneGpPara", 60S, 15S, True)))
        Dim args() As Object = {New Integer() {0}, New Integer() {-1}}
        Assert.NotEqual(0S, CShort(App.Call("msd_cmd", "MSD_Get_GPMemoryData", args)))
        Assert.Equal(v, DirectCast(args(1), Integer())(0))
    End Sub
End Class

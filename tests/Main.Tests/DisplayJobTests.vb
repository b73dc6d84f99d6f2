Imports System
Imports System.IO
Imports Xunit

' The display menu's jobs (parameters, monitor, alarm, waveform) through the program's drive
' commands, against the drive stand-in on USB as the connect dialog opens it.
<Collection("drive")>
Public Class DisplayJobTests
    Implements IDisposable

    Public Sub New()
        OpenDriveOnUsb()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    Private Function UserData() As Double(,)
        Return DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
    End Function

    ' A restart, as the program asks for one: the drive goes away after the next EEPROM write and
    ' comes back 3 s later with its parameters from the EEPROM.
    Private Sub AskForARestart()
        Dim args() As Object = {0S, 0S}
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_Reboot", args)))
    End Sub

    <Fact>
    Public Sub AParameterWrittenToEepromIsReadBackAfterAPowerCycle()
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_RecvOnePara", &H100)))
        AskForARestart()
        UserData()(1, 0) = 650
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_SendOnePara", &H100)))
        Assert.True(CBool(App.Call("msd_cmd", "MSD_eeprom", 0)))
        UserData()(1, 0) = 700                   ' sent, but not written to the EEPROM
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_SendOnePara", &H100)))
        Threading.Thread.Sleep(4000)
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_RecvOnePara", &H100)))
        Assert.Equal(650.0, UserData()(1, 0))
    End Sub

    <Fact>
    Public Sub AValueOutOfTheDrivesRangeIsClampedToIt()
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOneParaAtr", 1S, 0S, True)))
        Assert.Equal(30000, CInt(App.Call("pmt_Renamed", "PMT_SetValue", 1, 0, 99999.0)))
        Assert.Equal(0, CInt(App.Call("pmt_Renamed", "PMT_SetValue", 1, 0, -5.0)))
    End Sub

    ' The analog input adjust's write (FrmAadj.CngPmtVal): a value outside the drive's range of
    ' Pr3.02 (10-2000) fails, and the read back keeps the old value; one inside is kept.
    <Fact>
    Public Sub AWriteOutsideTheDrivesRangeFailsAndTheOldValueStays()
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOnePara", 3S, 2S)))
        Dim old As Double = UserData()(3, 2)
        UserData()(3, 2) = 5000
        Assert.False(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 3S, 2S)))
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOnePara", 3S, 2S)))
        Assert.Equal(old, UserData()(3, 2))
        UserData()(3, 2) = 1500
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 3S, 2S)))
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOnePara", 3S, 2S)))
        Assert.Equal(1500.0, UserData()(3, 2))
    End Sub

    <Fact>
    Public Sub AParameterFileIsReadForTheComparison()
        Dim name As String = Path.Combine(Path.GetTempPath(), "display-jobs-compare")
        File.WriteAllLines(name & ".prm5", {"Data,,,", "0,3,13        ,#Auto tuning stiffness", "1,0,600       ,#Position loop gain"})
        App.Set("GLB15", "culture", Threading.Thread.CurrentThread.CurrentUICulture)    ' as the start sets it
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetMasterDataParallel", name, True)))
        Dim par = DirectCast(App.Get("Glb0", "GLB_UserDataParallel"), Integer(,))
        Assert.Equal(13, par(0, 3))
        Assert.Equal(600, par(1, 0))
    End Sub

    <Fact>
    Public Sub TheMonitorShowsTheDrivesSpeedAsItChanges()
        Dim speeds As New Collections.Generic.HashSet(Of Double)
        Dim amp = DirectCast(App.Get("Glb0", "GLB_Amplifier"), Array)
        For i As Integer = 1 To 60
            Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_Monitor", New Short() {0, 0, 0}, True)))
            Dim a As Object = amp.GetValue(2)
            speeds.Add(CDbl(a.GetType().GetField("Value").GetValue(a)))
            Threading.Thread.Sleep(37)
        Next
        Assert.True(speeds.Count > 2)
        Assert.InRange(Linq.Enumerable.Max(speeds), 990.0, 1000.0)
    End Sub

    <Fact>
    Public Sub TheCurrentAlarmAndItsHistoryAreRead()
        Environment.SetEnvironmentVariable("PTDRIVE_ALARM", "16")
        Try
            AskForARestart()
            Assert.True(CBool(App.Call("msd_cmd", "MSD_eeprom", 0)))
            Threading.Thread.Sleep(4000)
            Dim init As ValueType = DirectCast(App.Get("Glb0", "GLB_ErrInfo"), ValueType)   ' as the alarm window's load
            init.GetType().GetMethod("Initialize").Invoke(init, Nothing)
            App.Set("Glb0", "GLB_ErrInfo", init)
            Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_RecvAlmInfo", 0S)))
            Dim info As Object = App.Get("Glb0", "GLB_ErrInfo")
            Dim main = DirectCast(info.GetType().GetField("AlmMain").GetValue(info), Array)
            Assert.Equal(16, CInt(main.GetValue(0)))
            Assert.Equal(16, CInt(main.GetValue(1)))
        Finally
            Environment.SetEnvironmentVariable("PTDRIVE_ALARM", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AWaveformMeasurementReturnsTheDrivesSamples()
        Dim dat(1023) As Double, raw(1023) As Double
        Dim args() As Object = {dat, raw, 0S, 16S, 1.0}
        Assert.Equal(-1S, CShort(App.Call("msd_cmd", "MSD_trans_graph", args)))
        dat = DirectCast(args(0), Double())
        Assert.Equal(0.0, dat(50))               ' the speed command starts at sample 100
        Assert.InRange(dat(590), 990.0, 1000.0)  ' settled at 1000 r/min
        Assert.Equal(0.0, dat(1000))             ' and back to a standstill
    End Sub
End Class

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports Xunit

' Display items 26-28 (block editor 2, gantry, motor auto setup): the WPF windows don't run on
' Mono, so each test runs the main program's part of the job on the shipped definition data, up to
' the point where the WPF window is made.
<Collection("drive")>
Public Class WpfWindowJobsTests
    Implements IDisposable

    Public Sub New()
        LoadStrings()
        UseSeriesDefinition()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
        Environment.SetEnvironmentVariable("PTDRIVE_USB_AMP2", Nothing)
    End Sub

    ' Item 26, "open from defaults": the editor's open callback fills its parameters from the
    ' series' DefaultObjectData.obj5 over the object list that the menu's check loads.
    <Fact>
    Public Sub BlockEditor2OpensTheSeriesDefaultObjectData()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetBlockEditorData", "")))
        Dim main As Object = Activator.CreateInstance(Assembly.Load("Project1").GetType("Project1.Panaterm", True), True)
        Dim p As New BlockEditor2.Model.Params()
        Assert.Equal(0, CInt(main.OpenBlockParams_Sub(p, "DefaultPath")))
        Assert.Equal(480, p.ParamsDic(1 * 256 + 0))
        Assert.Equal(10000, p.ParamsDic(34 * 256 + 46))
    End Sub

    ' Item 26, save: while another holder keeps the editor's file lock past the wait, or when the
    ' file can't be written, the save says so, so the editor keeps its data marked unsaved.
    <Fact>
    Public Sub BlockEditor2SaveWhileTheFileLockIsHeldReportsFailure()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetBlockEditorData", "")))
        Dim main As Object = Activator.CreateInstance(Assembly.Load("Project1").GetType("Project1.Panaterm", True), True)
        Dim p As New BlockEditor2.Model.Params()
        Assert.Equal(0, CInt(main.OpenBlockParams_Sub(p, "DefaultPath")))
        Dim name As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".obj5")
        Dim held As New Threading.ManualResetEvent(False), release As New Threading.ManualResetEvent(False)
        Dim holder As New Threading.Thread(Sub()
                                               Using lock As New Threading.Mutex(False, "PANATERM BlockEditor2USerPRC")
                                                   lock.WaitOne()
                                                   held.Set()
                                                   release.WaitOne()
                                                   lock.ReleaseMutex()
                                               End Using
                                           End Sub)
        holder.Start()
        held.WaitOne()
        Try
            Assert.False(CBool(main.SaveBlockParams_Sub(p, name)))
            Assert.False(File.Exists(name))
        Finally
            release.Set()
            holder.Join()
        End Try
        App.Set("GLB15", "culture", Globalization.CultureInfo.CurrentUICulture)     ' as the start sets it
        Using t As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each box As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToArray()
                                       If box.Modal Then box.DialogResult = Windows.Forms.DialogResult.OK     ' the error box
                                   Next
                               End Sub
            t.Start()
            Assert.False(CBool(main.SaveBlockParams_Sub(p, Path.Combine(name, "x.obj5"))))     ' a folder that isn't there
        End Using
    End Sub

    ' Item 27: the start dialog's search finds both drives on USB, the series' gantry information
    ' marks them as gantry drives, and the objects the gantry pages read are in the series' list.
    <Fact>
    Public Sub GantrySearchFindsTwoDrivesOfAGantrySeries()
        Environment.SetEnvironmentVariable("PTDRIVE_USB_AMP2", "1")
        Dim search = Minas6Tools.Drivers.Search.Instance
        search.PANATERMReadGantryInformation = Function(series) CInt(App.Call("ModGantry", "ReadGantryInformation", series))
        search.UpdateDevices()
        Assert.Equal(2, search.Devices.Count)
        Assert.Equal(search.Devices(0).Model, search.Devices(1).Model)
        Assert.Equal(3, CInt(App.Call("ModGantry", "ReadGantryInformation", "LV1")))
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetObjectMonitor")))
        Dim keys As New List(Of Integer)
        For Each c As Gantry.Model.ObjectsConfig In DirectCast(App.Call("ModGantry", "CreateObjectsConfigs"), IEnumerable)
            keys.Add(c.ObjectMainNo * 256 + c.ObjectSubNo)
        Next
        For Each key In {&H535000, &H535100, &H535200, &H607700, &H607A00, &H607C00, &H608100, &H608300, &H608400, &H609800, &H609901, &H609902, &H609A00}
            Assert.Contains(key, keys)
        Next
    End Sub

    ' Item 28, online: the setup file names every parameter that the manager requires, and the
    ' drive answers each of them (no attribute marks one absent).
    <Fact>
    Public Sub MotorAutoSetupDataHoldsEveryParameterTheManagerRequires()
        OpenDriveOnUsb()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetMotorAutoSetupData", "LV1\en\MotorAutoSetup")))
        Assert.True(CBool(App.Call("ModMotorAutoSetup", "RcvMoasData")))
        Assert.False(CBool(App.Call("pmt_Renamed", "PMT_ChkAtr", 16S, 3S, 128S)))
        Assert.True(CBool(App.Call("ModMotorAutoSetup", "IsRequiredParameter")))
    End Sub

    ' Item 28, linear auto setup: the enable bit of Pr18.44 is set for the run and cleared after it on the value
    ' the drive holds, so the drive's other bits stay as they were whatever the local copy holds.
    <Fact>
    Public Sub LinearAutoSetupKeepsTheDrivesOtherBitsOfItsEnableParameter()
        OpenDriveOnUsb()
        Dim data = DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        data(18, 44) = 5
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOneParaForSelretia", 18S, 44S)))
        data(18, 44) = &H100                     ' a local copy the drive no longer holds
        Assert.True(CBool(App.Call("ModMotorAutoSetup", "ExeLinearAutoSetup_Sub", New MotorAutoSetup.Model.LinearAutoSetupData())))
        data(18, 44) = 0
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOneParaForSelretia", 18S, 44S)))
        Assert.Equal(5.0, data(18, 44))
    End Sub

    ' Item 28, current loop measurement: a frequency response transfer cancelled after three blocks leaves the
    ' next measurement reading from its first block.
    <Fact>
    Public Sub AnFftTransferCancelledPartwayLeavesTheNextOneStartingAtItsFirstBlock()
        OpenDriveOnUsb()
        Dim fft As New MotorAutoSetup.Model.FFTParameter()
        For i As Integer = 1 To 3
            Assert.True(CBool(App.Call("ModMotorAutoSetup", "GetFFTData_Sub", fft)))
        Next
        Assert.Equal(129, fft.FFTdatas(128).Index)
        fft.InitFftData()                        ' the next measurement, as MeasureFFT starts it
        Assert.True(CBool(App.Call("ModMotorAutoSetup", "GetFFTData_Sub", fft)))
        Assert.Equal(1, fft.FFTdatas(0).Index)
    End Sub
End Class

Imports System
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' The main program's modules are Friend: the tests reach them by name, as the program's own code calls them.
Friend Module App
    Private ReadOnly Asm As Assembly = Assembly.Load("Project1")
    Private Const Flags As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function [Call](moduleName As String, name As String, ParamArray args() As Object) As Object
        Return Asm.GetType("Project1." & moduleName, True).InvokeMember(name, BindingFlags.InvokeMethod Or Flags, Nothing, Nothing, args)
    End Function

    Public Function [Get](moduleName As String, name As String) As Object
        Return Asm.GetType("Project1." & moduleName, True).GetField(name, Flags).GetValue(Nothing)
    End Function

    Public Sub [Set](moduleName As String, name As String, value As Object)
        Dim f As FieldInfo = Asm.GetType("Project1." & moduleName, True).GetField(name, Flags)
        f.SetValue(Nothing, If(f.FieldType.IsEnum, [Enum].ToObject(f.FieldType, value), Convert.ChangeType(value, f.FieldType)))
    End Sub

    ''' <summary>A type of the program (a form, a module's structure) by its name under Project1.</summary>
    Public Function [Type](name As String) As Type
        Return Asm.GetType("Project1." & name, True)
    End Function

    ''' <summary>The program's strings, as StartUp loads them.</summary>
    Public Sub LoadStrings()
        [Set]("GLB15", "rm", New System.Resources.ResourceManager("Project1.MyStrings", Asm))
    End Sub

    ''' <summary>The drive stand-in on USB, as the connect dialog opens it (its EEPROM in a file of the tests).</summary>
    Public Sub UseDriveOnUsb()
        LoadStrings()
        Environment.SetEnvironmentVariable("PTDRIVE_EEPROM", Path.Combine(Path.GetTempPath(), "main-tests-eeprom.bin"))
        [Set]("Glb0", "GLB_ComEnable", 1)      ' UseUsb
        [Set]("Glb0", "GLB_CommType", 4)       ' useusb
        [Set]("Glb0", "GLB_axis_no", 0)
        [Set]("com", "GLB_NumOfRetry", 2)
    End Sub

    ''' <summary>The drive stand-in on USB, opened for the series it answers as (LV1.DEF5's protocol family 26).</summary>
    Public Sub OpenDriveOnUsb()
        UseDriveOnUsb()
        [Set]("Glb0", "GLB_Model", 26)
        Assert.True(CBool([Call]("com", "COM_Open", 1, 0, False)))
    End Sub

    Private Root As String

    ''' <summary>The .XLS definition files' ODBC driver, as start.sh sets it, and the ODBC metadata, as StartUp.Main
    ''' hands it on. Returns the checkout's folder.</summary>
    Public Function UseXlsDriver() As String
        If Root IsNot Nothing Then Return Root
        Root = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(Root, "stubs", "native", "bin"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Environment.SetEnvironmentVariable("ODBCSYSINI", Path.Combine(Root, "stubs", "native", "bin"))
        AddHandler AppDomain.CurrentDomain.ResourceResolve, Function(s, e) If(e.Name = "System.Data.Odbc.OdbcMetaData.xml", Asm, Nothing)
        Return Root
    End Function

    ''' <summary>The shipped series LV1's definition files beside the tests, as the start's series check leaves them,
    ''' read through the .XLS driver.</summary>
    Public Sub UseSeriesDefinition()
        [Set]("Glb0", "GLB_CopyAppDataPath", AppContext.BaseDirectory)
        [Set]("Glb0", "GLB_SeriesMei", "LV1")
        UseXlsDriver()
    End Sub
End Module

' The connect dialog (FrmPortCom) against the drive stand-in on USB: the open of OkUsb and its
' identity check (ChkDriverInfo), and the scan that lists the drives (DispSelectAmp).
<Collection("drive")>
Public Class ConnectTests
    Implements IDisposable

    Public Sub New()
        UseDriveOnUsb()
        App.Set("Glb0", "GLB_CurrCommType", 4)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
        Environment.SetEnvironmentVariable("PTDRIVE_USB_AMP", Nothing)
    End Sub

    <Fact>
    Public Sub TheDriveOnUsbIsOpenedAndIdentified()
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
        ' The dialog's own check, without its window.
        Dim dialog As Object = FormatterServices.GetUninitializedObject(App.Type("FrmPortCom"))
        GC.SuppressFinalize(dialog)
        Dim check As MethodInfo = dialog.GetType().GetMethod("ChkDriverInfo", BindingFlags.Instance Or BindingFlags.NonPublic)
        Assert.True(CBool(check.Invoke(dialog, {0S, "LV1A05SD____", "24011234"})))
        Assert.False(CBool(check.Invoke(dialog, {0S, "LV1A05SD____", "24019999"})))
    End Sub

    <Fact>
    Public Sub WithNoDriveAnsweringNoneIsListedAndTheLinkStaysClosed()
        Environment.SetEnvironmentVariable("PTDRIVE_USB_AMP", "256")
        Dim scan() As Object = {CByte(0), Activator.CreateInstance(App.Type("ModAmpInfo+SelectAmpInfo")), Nothing}
        Assert.False(CBool(App.Call("ModAmpInfo", "GetSelectAmpInfo", scan)))
        Assert.False(CBool(App.Call("com", "COM_Open", 1, 0, False)))
        Assert.Equal(0, CInt(App.Get("com", "PTM")))
    End Sub
End Class

' The object monitor's value display (FrmObjectMonitor.DNtoHN) of an I32 object.
<Collection("drive")>
Public Class ObjectMonitorTests
    <Fact>
    Public Sub ANegativeI32IsShownInHexAsItsOwn32BitsAndReadBack()
        Dim para As Array = Array.CreateInstance(App.Type("Glb0+ObjData"), 1)
        Dim obj As ValueType = CType(para.GetValue(0), ValueType)
        obj.GetType().GetField("Type").SetValue(obj, "I32")
        para.SetValue(obj, 0)
        App.Type("Glb0").GetField("GLB_GP_Para").SetValue(Nothing, para)
        ' The form's own conversion without its window: only its radix box is made.
        Dim frm As Object = FormatterServices.GetUninitializedObject(App.Type("FrmObjectMonitor"))
        GC.SuppressFinalize(frm)
        Dim radix As New ToolStripComboBox
        radix.Items.AddRange({"Bin", "Dec", "Hex"})
        frm.GetType().GetField("_TSCmbExchg", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, radix)
        Dim show As MethodInfo = frm.GetType().GetMethod("DNtoHN", BindingFlags.Instance Or BindingFlags.NonPublic)
        radix.SelectedIndex = 2
        Assert.Equal("80000000h", show.Invoke(frm, {"-2147483648", 0, True}))
        radix.SelectedIndex = 1
        Assert.Equal("-1", show.Invoke(frm, {"FFFFFFFFh", 0, False}))
    End Sub
End Class

' The port and baud that the interface dialog (FrmCom) and the RS-232 probe (FrmHanTei) save
' (FIL_SaveJuncture), read back as the next start reads them (FIL_LoadJuncture).
<Collection("drive")>
Public Class JunctureTests
    <Fact>
    Public Sub SavedPortAndBaudAreReadBackOnTheNextStart()
        LoadStrings()
        App.Set("GLB15", "culture", CultureInfo.GetCultureInfo("en-US"))
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(dir, "data", "ini", "def"))
        Try
            App.Set("Glb0", "GLB_CopyAppDataPath", Path.Combine(dir, "data"))
            Assert.True(CBool(App.Call("DefFil", "FIL_SaveJuncture", 3S, 19200)))
            ' Its reader ends lines only at CR LF (a file it can't read stops the load with a message box).
            Assert.DoesNotMatch("[^\r]\n", File.ReadAllText(Directory.GetFiles(dir, "*", SearchOption.AllDirectories)(0)))
            Array.Clear(DirectCast(App.Get("Glb0", "GLB_ComJuncture"), String()), 0, 3)
            App.Call("DefFil", "FIL_LoadJuncture", "XXXX")
            Dim juncture = DirectCast(App.Get("Glb0", "GLB_ComJuncture"), String())
            Assert.Equal("COM3", juncture(1))
            Assert.Equal("19200", juncture(2))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class

' The readers of CsvFil and Fil on small files of their own formats: the FFT screen's frequency settings
' (FIL_CSVLoadFrequencySetting), the parameter value section of a definition file (FIL_CSVLoadName) and the
' FFT data file that FIL_SaveFile writes and FIL_LoadFile reads back.
<Collection("drive")>
Public Class CsvFilReaderTests
    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & extension)
    End Function

    <Fact>
    Public Sub AFrequencySettingsFileWithABlankLineStillGivesTheSmoothingAfterIt()
        LoadStrings()
        Dim name As String = TempFile(".csv")
        File.WriteAllText(name, "Frequency setting" & vbCrLf & vbCrLf & "FREQ SMOOTHING,3" & vbCrLf & "CSV END" & vbCrLf)
        Try
            Dim args() As Object = {name, 0}
            Assert.True(CBool(App.Call("CsvFil", "FIL_CSVLoadFrequencySetting", args)))
            Assert.Equal(3, CInt(args(1)))
        Finally
            File.Delete(name)
        End Try
    End Sub

    <Fact>
    Public Sub AParameterValueRowWiderThanTheRowsBeforeItKeepsThemAll()
        LoadStrings()
        Dim name As String = TempFile(".csv")
        File.WriteAllText(name, "ParameterValue" & vbCrLf &
                          "0,0,Rotational direction,1,0,1,0,0,COMBO,,,,0: CW,1: CCW" & vbCrLf &
                          "0,1,Control mode,2,0,0,0,0,COMBO,,,,0: Position,1: Velocity,2: Torque" & New String(","c, 60) & "end" & vbCrLf &
                          "CSV END" & vbCrLf)
        Try
            App.Set("Glb0", "GLB_TreeParameterYCount", 0)
            Assert.True(CBool(App.Call("CsvFil", "FIL_CSVLoadName", name, False, True, 4S)))
            Assert.Equal(2, CInt(App.Get("Glb0", "GLB_TreeParameterYCount")))
            Dim table = DirectCast(App.Get("Glb0", "GLB_TreeParameter"), String(,))
            Assert.Equal("Rotational direction", table(2, 0))
            Assert.Equal("1: CCW", table(13, 0))
            Assert.Equal("Control mode", table(2, 1))
        Finally
            File.Delete(name)
        End Try
    End Sub

    <Fact>
    Public Sub AnFftDataFileSavedWithFceGivesBackItsMeasuringModeAndFce()
        LoadStrings()
        Dim name As String = TempFile(".fcd5")
        Dim rd As ValueType = CType(Activator.CreateInstance(App.Type("Glb1+RcvDat")), ValueType)
        rd.GetType().GetMethod("Initialize").Invoke(rd, Nothing)
        Dim fields As Type = rd.GetType()
        fields.GetField("BuI").SetValue(rd, 1S)
        fields.GetField("Fce").SetValue(rd, 1S)
        fields.GetField("Smp").SetValue(rd, 2S)
        fields.GetField("Pnt").SetValue(rd, 2)
        App.Set("Glb1", "GLB_Points", 2)
        Try
            Dim save() As Object = {rd, name}
            Assert.NotEqual(0, CInt(App.Call("Fil", "FIL_SaveFile", save)))
            Dim back As ValueType = CType(Activator.CreateInstance(fields), ValueType)
            fields.GetMethod("Initialize").Invoke(back, Nothing)
            Dim load() As Object = {back, name}
            Assert.NotEqual(0, CInt(App.Call("Fil", "FIL_LoadFile", load)))
            Assert.Equal(1S, CShort(fields.GetField("BuI").GetValue(load(0))))
            Assert.Equal(1S, CShort(fields.GetField("Fce").GetValue(load(0))))
            Assert.Equal(2S, CShort(fields.GetField("Smp").GetValue(load(0))))
        Finally
            File.Delete(name)
        End Try
    End Sub

    ' A definition file of these lines loaded by DefFil's loader (FIL_LoadName, then the English FIL_LoadName_EN, as
    ' the start reads default.DEF5): the result and the message boxes shown, each closed as it shows (a reader that
    ' loses its place in the file stops the load with two).
    Private Shared Function LoadDefinition(loaders() As String, ByRef boxes As Integer, ParamArray lines() As String) As Boolean
        LoadStrings()
        Dim name As String = TempFile(".DEF5")
        File.WriteAllText(name, String.Join(vbCrLf, lines) & vbCrLf, Text.Encoding.UTF8)
        Dim shown As Integer = 0
        Dim ok As Boolean = True
        Using closer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                            shown += 1 : box.Close()
                                        Next
                                    End Sub
            closer.Start()
            Try
                For Each loader As String In loaders
                    ok = ok And CBool(App.Call("DefFil", loader, If(loader = "FIL_LoadName", New Object() {name, False, True}, New Object() {name, False})))
                Next
            Finally
                File.Delete(name)
            End Try
        End Using
        boxes = shown
        Return ok
    End Function

    <Fact>
    Public Sub ADefinitionFileWithTheParticularApplicationGroupLoadsInBothLanguages()
        Dim boxes As Integer
        Assert.True(LoadDefinition({"FIL_LoadName", "FIL_LoadName_EN"}, boxes, "PARTICULAR APPLICATION,1", "DATA,0", "1", "END", "DEF END"))
        Assert.Equal(0, boxes)
    End Sub

    <Fact>
    Public Sub AVersion2WaveConditionReadAsReferenceInTheEnglishPassKeepsItsPlace()
        App.Set("DefFil", "PVT_WavVersion", 2)
        App.Set("DefFil", "GLB_DEFFIL_WavRefLoading", True)
        Try
            Dim boxes As Integer
            ' 6 skipped, 10 read, 9 skipped and 12 read
            Assert.True(LoadDefinition({"FIL_LoadName_EN"}, boxes, "WAVE GRAPH CONDITION,1", "DATA,0", String.Join(",", Enumerable.Repeat("1", 37)), "END", "DEF END"))
            Assert.Equal(0, boxes)
        Finally
            App.Set("DefFil", "GLB_DEFFIL_WavRefLoading", False)
        End Try
    End Sub

    <Fact>
    Public Sub AVersion5WaveStatusInTheEnglishPassKeepsItsPlace()
        App.Set("DefFil", "PVT_WavVersion", 5)
        Dim mc As ValueType = CType(App.Get("WGD", "GLB_WaveMC"), ValueType)    ' its 19 channels, as the waveform window sets them
        mc.GetType().GetMethod("Initialize").Invoke(mc, Nothing)
        App.Type("WGD").GetField("GLB_WaveMC").SetValue(Nothing, mc)
        Dim boxes As Integer
        ' the channel count, 19 channels and 15 sampling and trigger values
        Assert.True(LoadDefinition({"FIL_LoadName_EN"}, boxes, "WAVE GRAPH STATUS,1", "DATA,0", "2," & String.Join(",", Enumerable.Repeat("1", 34)), "END", "DEF END"))
        Assert.Equal(0, boxes)
    End Sub
End Class

' The version list's paths from the INI's [VersionSetting] (GlbVer.ConvertEnvPath, as SetVersion reads each entry).
<Collection("drive")>
Public Class VersionSettingTests
    ' A %name% that is no environment variable stays as written and the names after it are still expanded (before,
    ' the rescan never ended and the start hung).
    <Fact>
    Public Sub APercentNameThatIsNoEnvironmentVariableIsLeftAsWritten()
        LoadStrings()
        App.Set("Glb0", "GLB_SeriesMei", "LV1")
        Environment.SetEnvironmentVariable("MAIN_TESTS_DIR", "v4")
        Dim args() As Object = {"%MAIN_TESTS_NO_SUCH_NAME%\%MAIN_TESTS_DIR%\a.csv"}
        Dim t As New Threading.Thread(Sub() App.Call("GlbVer", "ConvertEnvPath", args)) With {.IsBackground = True}
        t.Start()
        Assert.True(t.Join(5000))
        Assert.EndsWith("%MAIN_TESTS_NO_SUCH_NAME%\v4\a.csv", CStr(args(0)))
    End Sub
End Class

Imports System
Imports System.IO
Imports System.Reflection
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

    ''' <summary>The program's strings, as StartUp loads them.</summary>
    Public Sub LoadStrings()
        [Set]("GLB15", "rm", New System.Resources.ResourceManager("Project1.MyStrings", Asm))
    End Sub
End Module

' The drive link (com) against the drive stand-in, over USB as the connect dialog opens it.
<Collection("drive")>
Public Class ComTests
    Implements IDisposable

    Public Sub New()
        LoadStrings()
        Environment.SetEnvironmentVariable("PTDRIVE_EEPROM", Path.Combine(Path.GetTempPath(), "main-tests-eeprom.bin"))
        App.Set("Glb0", "GLB_ComEnable", 1)      ' UseUsb
        App.Set("Glb0", "GLB_CommType", 4)       ' useusb
        App.Set("Glb0", "GLB_axis_no", 0)
        App.Set("com", "GLB_NumOfRetry", 2)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    Private Function Open(port As Integer) As Boolean
        Return CBool(App.Call("com", "COM_Open", port, 0, False))
    End Function

    <Fact>
    Public Sub ParameterWrittenIsReadBackThroughTheDriveLink()
        Assert.True(Open(1))
        Dim data = DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        data(1, 5) = -123456
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_SendOnePara", &H105)))
        data(1, 5) = 0
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_RecvOnePara", &H105)))
        Assert.Equal(-123456.0, data(1, 5))
    End Sub

    <Fact>
    Public Sub AnAxisThatDoesNotAnswerFailsWithTheNoReplyStatus()
        Assert.True(Open(1))
        Dim send = DirectCast(App.Get("com", "send_buf"), Byte())
        send(0) = 1 : send(1) = 5
        Assert.Equal(-1S, CShort(App.Call("com", "COM_DriverAccess", 0S, 7S, 0S, 2S, 5S, -1S, 0S, CShort(&HFF))))
        Assert.Equal(0S, CShort(App.Call("com", "COM_DriverAccess", 3S, 7S, 0S, 2S, 5S, -1S, 0S, CShort(&HFF))))
        Assert.True(CBool(App.Call("com", "COM_Err", CByte(&H80))))
    End Sub

    <Fact>
    Public Sub NoDriveOnThePortLeavesTheProgramOffline()
        Assert.False(Open(2))
        Assert.Equal(0, CInt(App.Get("com", "PTM")))
    End Sub
End Class

' The uty helpers that the parameter, monitor and connect windows rest on.
Public Class UtyTests
    <Fact>
    Public Sub TextIsReadAsANumberInItsRadixAndBadTextIsKept()
        Dim edit As String = ""
        Dim args() As Object = {"1Fh", 0, 16, edit}
        Assert.Equal(31L, CLng(App.Call("uty", "StrToInt", args)))
        args = {"101b", 0, 2, ""}
        Assert.Equal(5L, CLng(App.Call("uty", "StrToInt", args)))
        args = {"12x", 0, 10, ""}
        Assert.Equal(0L, CLng(App.Call("uty", "StrToInt", args)))
        Assert.Equal("12x", CStr(args(3)))
    End Sub

    <Fact>
    Public Sub ValuesShownInDecimalHexAndBinaryConvertIntoEachOther()
        Assert.Equal("FFh", App.Call("uty", "UTY_ExchgHex", "255", 0, True))
        Assert.Equal("1010", App.Call("uty", "UTY_ExchgBit", "Ah", 0, False))
        Assert.Equal("10", App.Call("uty", "UTY_ExchgDec", "1010b", 0))
    End Sub

    <Fact>
    Public Sub DriveTextStopsAtTheFirstZeroAndLosesItsPadding()
        Dim buf() As Byte = {AscW("L"c), AscW("V"c), AscW("*"c), 0, AscW("X"c)}
        Assert.Equal("LV*", App.Call("uty", "UTY_BufToStr", buf, 0, 5))
        Assert.Equal("LV", App.Call("uty", "UTY_AstToNul", "LV**"))
    End Sub

    <Fact>
    Public Sub WindowsColoursAreBlueGreenRed()
        Dim c = DirectCast(App.Call("uty", "UTY_IntToColor", &H112233), Drawing.Color)
        Assert.Equal(Drawing.Color.FromArgb(&H33, &H22, &H11).ToArgb(), c.ToArgb())
    End Sub
End Class

' The settings file, read the way StartUp reads INI\PANATERM.INI.
Public Class SettingsFileTests
    <Fact>
    Public Sub TheShippedSettingsFileGivesTheStartItsValues()
        Dim ini As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "PANATERM.INI")
        Assert.True(File.Exists(ini))
        Assert.Equal(&H7FFFFFFF, CInt(App.Call("IniFil", "GetInifileInt", "VisibleFunction", "DefVal", ini, &H7DFF153F)))
        Dim args() As Object = {"CommunicationSetting", "NumOfRetry", "", ini, ""}
        App.Call("IniFil", "GetInifileString", args)
        Assert.Equal("5", CStr(args(2)))
    End Sub

    <Fact>
    Public Sub MissingOrBadKeysGiveTheDefaultAndCommentsAreSkipped()
        Dim ini As String = Path.GetTempFileName()
        Try
            File.WriteAllLines(ini, {"[other]", "Key=1", "[Sect]", ";Key=2", " key = 0x10 ", "Bad=abc"})
            Assert.Equal(16, CInt(App.Call("IniFil", "GetInifileInt", "SECT", "Key", ini, 7)))
            Assert.Equal(7, CInt(App.Call("IniFil", "GetInifileInt", "Sect", "Bad", ini, 7)))
            Assert.Equal(7, CInt(App.Call("IniFil", "GetInifileInt", "Sect", "None", ini, 7)))
            Assert.Equal(7, CInt(App.Call("IniFil", "GetInifileInt", "Sect", "Key", ini & ".missing", 7)))
        Finally
            File.Delete(ini)
        End Try
    End Sub
End Class

Imports System
Imports System.IO
Imports System.Reflection
Imports Xunit

' Block editor (item 19), block monitor (item 21) and MPPE copy (item 25) against the drive stand-in, through the calls their forms make.
<Collection("drive")>
Public Class BlockJobTests
    Implements IDisposable

    Private ReadOnly Eeprom As String = Path.Combine(Path.GetTempPath(), "main-tests-eeprom.bin")

    Public Sub New()
        UseDriveOnUsb()
        App.Set("Glb0", "GLB_ExtCmdSupported", True)
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 0, False)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PTDRIVE_MPPE", Nothing)
        App.Call("com", "COM_Close")
    End Sub

    Private Shared ReadOnly Property UserData As Double(,)
        Get
            Return DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        End Get
    End Property

    ' The value the drive keeps in its EEPROM file for a parameter.
    Private Function InEeprom(assort As Integer, no As Integer) As Integer
        Return BitConverter.ToInt32(File.ReadAllBytes(Eeprom), (assort * 256 + no) * 4)
    End Function

    ' The block editor's send of one block word (FrmBlockEditor.CngEditorVal) and its EEPROM write (FrmOdsEEP, option 3).
    <Fact>
    Public Sub ABlockWrittenSurvivesTheEepromWrite()
        Dim v As Integer = &H1000000 Or (Environment.TickCount And &HFFFF)   ' relative position, a new speed each run
        UserData(60, 2) = v
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOneGpPara", 60S, 2S, True)))
        Assert.True(CBool(App.Call("msd_cmd", "MSD_eeprom", 3)))
        Assert.Equal(v, InEeprom(60, 2))
    End Sub

    ' The block editor's menu check (Panaterm.CheckBlkeData) online: with block operation off the drive has no block
    ' program, so the block check dialog opens; with it on, the editor opens on the series' block data.
    <Fact>
    Public Sub TheBlockEditorOpensOnlyOnTheDrivesBlockProgram()
        UseSeriesDefinition()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetBlockEditorData", "")))
        Dim main As Object = Activator.CreateInstance(Assembly.Load("Project1").GetType("Project1.Panaterm", True), True)
        For Each op As Integer In {0, 1}
            UserData(6, 28) = op
            Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 6S, 28S)))
            Assert.Equal(op = 1, CBool(main.CheckBlkeData()))
        Next
    End Sub

    ' FrmBlockMonitor.GetBlockActData: under block operation (Pr6.28) the running block is one whose command is set.
    <Fact>
    Public Sub TheBlockMonitorReadsTheRunningBlock()
        For i As Integer = 0 To 7
            UserData(60, i) = If(i = 4, &H1000064, 0)
            Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOneGpPara", 60S, CShort(i), True)))
        Next
        Dim args() As Object = {0UI, 0UI, -1}
        For Each op As Integer In {1, 0}
            UserData(6, 28) = op
            Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 6S, 28S)))
            Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_BlockMonitor", args)))
            Assert.Equal(op * 2, CInt(args(2)))
        Next
    End Sub

    ' FrmMppeCopy.BtnExecute_Click: 18.09 goes to the EEPROM by msd_eeprom_Indv, with the value the file gave it.
    <Fact>
    Public Sub MppeCopyWritesTheFilesValueToTheDrivesEeprom()
        Environment.SetEnvironmentVariable("PTDRIVE_MPPE", "1")
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOneParaAtr", 18S, 9S, True)))
        Dim v As Integer = Environment.TickCount And &HFFFFFF
        UserData(18, 9) = v
        Dim t As Type = Reflection.Assembly.Load("Project1").GetType("Project1.Glb0+Para", True)
        Dim ch As Array = Array.CreateInstance(t, 1)
        Dim p As ValueType = CType(ch.GetValue(0), ValueType)
        t.GetField("assortment").SetValue(p, "18")
        t.GetField("no").SetValue(p, "9")
        ch.SetValue(p, 0)
        Assert.True(CBool(App.Call("msd_cmd", "MSD_eeprom_Indv", ch)))
        Assert.Equal(v, InEeprom(18, 9))
    End Sub
End Class

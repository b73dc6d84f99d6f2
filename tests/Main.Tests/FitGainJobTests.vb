Imports System
Imports System.IO
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection
Imports Xunit

' Fit gain (display item 15), the fit gain window's route: its trial round ends OK once the
' drive's load estimates change over the trials, against the drive stand-in on USB.
<Collection("drive")>
Public Class FitGainJobTests
    Implements IDisposable

    Public Sub New()
        UseXlsDriver()
        OpenDriveOnUsb()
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

    ' Fit gain 2's shortest-settling preset, as both windows build it: an at-most limit on the
    ' settling time that starts at step 1's settling limit and follows the window's spinner.
    <Fact>
    Public Sub ShortestSettlingPresetLimitsTheSettlingTime()
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ini", "def", "LV1", "en")
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", Path.Combine(dir, "AutoGainTuning.XLS"))))
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadFitGain2Data", Path.Combine(dir, "FitGain2.XLS"))))
        Dim format = DirectCast(App.Get("Glb0", "GLB_RealtimeAutoTuningCommandFormat"), Array)
        Dim header As New List(Of KeyValuePair(Of Integer, String)) From {New KeyValuePair(Of Integer, String)(-1, "")}
        For i As Integer = 0 To format.Length - 1
            header.Add(New KeyValuePair(Of Integer, String)(i, CStr(format.GetValue(i).GetType().GetField("DispName").GetValue(format.GetValue(i)))))
        Next
        Dim t As Type = Assembly.Load("Project1").GetType("Project1.FrmFitGain2Result", True)
        Dim packs = DirectCast(t.GetMethod("ExtCondPacks", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Nothing, {header}), IList)
        Dim first As Object = DirectCast(packs(0).GetType().GetField("Datalist").GetValue(packs(0)), IList)(0)
        Assert.Equal(1, header(CInt(first.GetType().GetField("Index").GetValue(first))).Key)   ' the settling time
        Assert.Equal(100, CInt(first.GetType().GetField("RestVal").GetValue(first)))
        Assert.Equal(2, CInt(first.GetType().GetField("RestCond").GetValue(first)))           ' at most
        Assert.Equal(1, CInt(first.GetType().GetField("Ext").GetValue(first)))                ' maximum: 1, as GetRecommData reads it
        Assert.Equal(1, CInt(first.GetType().GetField("Sort").GetValue(first)))               ' ascending: 1, as SortRecommData ranks it
    End Sub

    ' Fit gain 2 stopped while its first check still runs: Finish drops that check, and with it
    ' the only one, the run ends with nothing measured.
    <Fact>
    Public Sub FitGain2StoppedDuringItsFirstCheckFinishesEmpty()
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ini", "def", "LV1", "en")
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", Path.Combine(dir, "AutoGainTuning.XLS"))))
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadFitGain2Data", Path.Combine(dir, "FitGain2.XLS"))))
        ' position 10, 3 trials, stiffness 13, level 1, mode 1, no adaptive filter, 2000 ms, no detection
        Dim t As Type = Assembly.Load("Project1").GetType("Project1.FitGainExe2", True)
        Dim exe As Object = Activator.CreateInstance(t, 10, 3, 13, 1, 1, 0, 2000, CByte(0), True)
        Dim list = DirectCast(t.GetField("fg_list", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(exe), IList)
        list(0).GetType().GetMethod("Execute").Invoke(list(0), Nothing)   ' the first check starts its trials
        t.GetMethod("Finish").Invoke(exe, Nothing)
        Assert.Equal(0, list.Count)
    End Sub

    ' Fit gain 2's start (FrmFitGain2Load.SaveCheck) sends its parameter and restarts the drive: a value the
    ' drive refuses (Pr3.02 takes 10-2000) is reported as not written, so the window says so.
    <Fact>
    Public Sub ARefusedValueOfTheSendAndRestartIsReportedAsNotWritten()
        Dim paras As Array = Array.CreateInstance(App.Type("Glb0+WizardPara"), 1)
        Dim p As ValueType = CType(paras.GetValue(0), ValueType)
        p.GetType().GetField("assortment").SetValue(p, 3)
        p.GetType().GetField("no").SetValue(p, 2)
        paras.SetValue(p, 0)
        Dim data = DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        Dim old As Double = data(3, 2)
        data(3, 2) = 5000
        Try
            Assert.False(CBool(App.Call("MSDA_cmd", "MSDA_SendUserParaAndReboot", paras)))
        Finally
            data(3, 2) = old
        End Try
    End Sub
End Class

Imports System
Imports System.IO
Imports Xunit

' Auto gain tuning (display item 5) and fit gain (item 15) through the program's own code, with
' the shipped definition data, against the drive stand-in on USB as the connect dialog opens it.
<Collection("drive")>
Public Class TuningJobTests
    Implements IDisposable

    Public Sub New()
        UseXlsDriver()
        OpenDriveOnUsb()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
    End Sub

    Private Function UserData() As Double(,)
        Return DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
    End Function

    ' A definition file as shipped beside the program.
    Private Function DefFile(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ini", "def", "LV1", "en", name)
    End Function

    Private Function NewOf(typeName As String, ParamArray args() As Object) As Object
        Return Activator.CreateInstance(Reflection.Assembly.Load("Project1").GetType("Project1." & typeName, True), args)
    End Function

    <Fact>
    Public Sub AutoGainTuningReadsTheDrivesGainsAndEstimates()
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", DefFile("AutoGainTuning.XLS"))))
        UserData()(1, 0) = 520
        Assert.True(CBool(App.Call("msdZ_cmd", "MSDZ_SendOnePara", &H100)))
        UserData()(1, 0) = 0
        Dim p As ValueType = DirectCast(NewOf("Glb0+Para"), ValueType)   ' the polled gain, as RealtimeRecvGadj lists it
        p.GetType().GetField("assortment").SetValue(p, "1") : p.GetType().GetField("no").SetValue(p, "0")
        Dim paras = Array.CreateInstance(p.GetType(), 1)
        paras.SetValue(p, 0)
        Dim args() As Object = {NewOf("Glb0+AutoTuningParam"), paras}
        Assert.Equal(-1S, CShort(App.Call("MSDA_cmd", "MSDA_AutoTuning", args)))
        Assert.Equal(520.0, UserData()(1, 0))
        Dim format = DirectCast(App.Get("Glb0", "GLB_RealtimeAutoTuningCommandFormat"), Array)
        Dim est As Integer = -1
        For i As Integer = 0 To format.Length - 1
            If CStr(format.GetValue(i).GetType().GetField("Name").GetValue(format.GetValue(i))) = "EstPositionGain" Then est = i
        Next
        Assert.Equal(520, DirectCast(App.Get("Glb0", "GLB_autotune_data"), Integer())(est))
    End Sub

    <Fact>
    Public Sub AGainTypedOutOfRangeIsClampedToItsRange()
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOneParaAtr", 1S, 1S, True)))    ' Pr1.01, 1-32767
        ' The gain window's value entry, offline; its constructor would open the main window.
        Dim gadj As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(Reflection.Assembly.Load("Project1").GetType("Project1.FrmGadj", True))
        Dim port As Object = App.Get("com", "GLB_Port")
        Try
            App.Set("com", "GLB_Port", 0)
            Assert.True(CBool(gadj.GetType().GetMethod("CngPmtVal", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(gadj, {1, 1, 99999.0, 270.0})))
        Finally
            App.Set("com", "GLB_Port", port)
        End Try
        Assert.Equal(32767.0, UserData()(1, 1))
    End Sub

    <Fact>
    Public Sub FitGainRunsItsTrialsToTheResult()
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", DefFile("AutoGainTuning.XLS"))))
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadFitGain2Data", DefFile("FitGain2.XLS"))))
        ' position 10, 3 trials, stiffness 13, level 1, mode 1, no adaptive filter, 2000 ms, no detection
        Dim chk As Object = NewOf("FitGainChk2", 10, 3, 13, 1, 1, 0, 2000, CByte(0), False)
        Dim status As Integer = 0
        For i As Integer = 1 To 20
            status = CInt(chk.GetType().GetMethod("Execute").Invoke(chk, Nothing))
            If status = 2 Then Exit For              ' FG.Status.OK
        Next
        Assert.Equal(2, status)
        Dim boxes() As Object = {"", "", ""}
        chk.GetType().GetMethod("GetStatus", New Type() {GetType(String).MakeByRefType(), GetType(String).MakeByRefType(), GetType(String).MakeByRefType()}).Invoke(chk, boxes)
        Assert.Equal("3", CStr(boxes(0)))            ' trials run
        Assert.Equal("3", CStr(boxes(2)))            ' of the count asked
    End Sub

    ' Fit gain 2's first trial round writes the stiffness and the in-position range it tests; the
    ' stiffer round settles sooner.
    Private Function SettlingOfRound(inp As Integer, stiffness As Integer, Optional ByRef chk As Object = Nothing) As Double
        chk = NewOf("FitGainChk2", inp, 3, stiffness, 1, 1, 0, 2000, CByte(0), True)
        For i As Integer = 1 To 20
            If CInt(chk.GetType().GetMethod("Execute").Invoke(chk, Nothing)) = 2 Then Exit For
        Next
        Return CDbl(chk.GetType().GetProperty("max", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(chk, {1}))
    End Function

    ' Step 2's acceptance (SetStep3_ActSet, the check of InputActionCheck) on a round's last trial record as step 2
    ' saves it (DataSaveFunc): a setting is taken only when the record carries the load's friction estimates.
    Private Function Step2Accepts(chk As Object, Optional torqueLimit As Integer = 100, Optional acc As Integer = 1000) As Boolean
        For Each p As Short() In {New Short() {0, 4}, New Short() {6, 7}, New Short() {6, 8}, New Short() {6, 10}}
            Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOneParaAtr", p(0), p(1), True)))   ' the LC parameters' ranges
        Next
        Const F As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim t As Type = App.Type("FrmFitGain2")
        Dim frm As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(t)   ' its step 2 state, without its window
        GC.SuppressFinalize(frm)
        Dim input As ValueType = DirectCast(NewOf("FrmFitGain2+Comp_Value"), ValueType)
        input.GetType().GetField("Acc").SetValue(input, acc) : input.GetType().GetField("V_max").SetValue(input, 3000)
        Dim inertia As ValueType = DirectCast(NewOf("FrmFitGain2+LCPara"), ValueType)
        inertia.GetType().GetField("No").SetValue(inertia, 4)                                    ' Pr0.04, the first LC row
        Dim rows As New Collections.Generic.List(Of Collections.Generic.List(Of Double))
        For Each field As (String, Object) In New (String, Object)() {("NowInput", input), ("LS_inertia", inertia), ("move_pattern", chk),
                ("Limit_Trq_Max", torqueLimit), ("MesResultCount", -1), ("MesInertiaResult", rows),
                ("InputListStep2", Activator.CreateInstance(GetType(Collections.Generic.List(Of )).MakeGenericType(input.GetType())))}
            t.GetField(field.Item1, F).SetValue(frm, field.Item2)
        Next
        Assert.True(CBool(t.GetMethod("DataSaveFunc", F).Invoke(frm, {chk.GetType().GetProperty("at_data").GetValue(chk)})))
        t.GetField("MesResultAccNo", F).SetValue(frm, rows(0).Count - 1)                       ' the acceleration, last
        t.GetMethod("SetInputListStep2", F).Invoke(frm, Nothing)
        Return CBool(t.GetMethod("SetStep3_ActSet", F).Invoke(frm, Nothing))
    End Function

    <Fact>
    Public Sub FitGain2TrialsFollowTheStiffnessAndInPositionRange()
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", DefFile("AutoGainTuning.XLS"))))
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadFitGain2Data", DefFile("FitGain2.XLS"))))
        Dim soft As Double = SettlingOfRound(50, 13)
        Dim chk As Object = Nothing
        Dim stiff As Double = SettlingOfRound(50, 18, chk)
        UserData()(4, 31) = 0
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOnePara", 4S, 31S)))
        Assert.Equal(50.0, UserData()(4, 31))        ' the range reached the drive
        Assert.True(soft > 100 AndAlso stiff < 100, soft & " ms at 13, " & stiff & " ms at 18")
        Assert.True(Step2Accepts(chk))
    End Sub

    ' Step 2's only setting, at an acceleration below 1000, needs more torque than the limit allows:
    ' it is refused, as no setting fits.
    <Fact>
    Public Sub FitGain2Step2RefusesItsOnlySettingOverTheTorqueLimit()
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadAutoGainTuningData", DefFile("AutoGainTuning.XLS"))))
        Assert.True(CBool(App.Call("CsvFil", "FIL_LoadFitGain2Data", DefFile("FitGain2.XLS"))))
        Dim chk As Object = Nothing
        SettlingOfRound(50, 18, chk)
        Assert.False(Step2Accepts(chk, 0, 500))
    End Sub

    ' The gain window's automatic damping frequency (DampingFreqAutoSet): switched off and on again,
    ' it starts its average afresh. Here the drive reads back 190 when the new run's first estimate,
    ' 200, comes in; the average of the run before must not weigh in.
    <Fact>
    Public Sub DampingFrequencyStartsItsAverageAfreshWhenSwitchedOnAgain()
        Const F As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim t As Type = App.Type("FrmGadj")
        Dim gadj As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(t)   ' its state, without its window
        GC.SuppressFinalize(gadj)
        Dim freq As Object = NewOf("CalcDampingFreq", 2, 0, 0)
        Dim list As Object = Activator.CreateInstance(GetType(Collections.Generic.List(Of )).MakeGenericType(freq.GetType()))
        list.Add(freq)
        t.GetField("DFreqList", F).SetValue(gadj, list)
        Dim autoSet As Reflection.MethodInfo = t.GetMethod("DampingFreqAutoSet", F)
        Dim paras As Object = Activator.CreateInstance(GetType(Collections.Generic.List(Of )).MakeGenericType(App.Type("Glb0+Para")))
        Dim kept As Double = UserData()(2, 0)
        Try
            freq.Initialize(1)                         ' switched on, as StartFreqAuto does
            autoSet.Invoke(gadj, {100.0, paras})
            autoSet.Invoke(gadj, {110.0, paras})
            Assert.Equal(105.0, UserData()(2, 0))
            freq.Initialize(1)                         ' off and on again
            UserData()(2, 0) = 190
            autoSet.Invoke(gadj, {200.0, paras})
            Assert.Equal(200.0, UserData()(2, 0))
        Finally
            UserData()(2, 0) = kept
        End Try
    End Sub
End Class

Imports System
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' Programmable monitor (item 20) and deterioration diagnosis (item 23) against the drive stand-in.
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

    ' FrmDtrDiag (item 23) opened online as the menu opens it: its check loads the series' diagnosis definition, and the
    ' window shows the function switch (Pr6.97 bit 1) as the drive's condition word reports it.
    <Fact>
    Public Sub TheDiagnosisWindowShowsTheFunctionSwitch()
        UseSeriesDefinition()
        App.Set("GLB15", "culture", Globalization.CultureInfo.CurrentUICulture)
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetMasterData", True, False, 0S, True, False)))   ' the series' parameters, as a connect loads them
        App.Set("com", "GLB_Port", 1)                                ' as the connect dialog leaves it
        Dim main As Form = QuietMainWindow()
        Try
            For Each op As Integer In {1, 0}
                UserData(6, 97) = op * 2
                Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 6S, 97S)))
                Assert.True(CBool(main.GetType().GetMethod("MnuHyouji_Click_Diag_DispChk", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, Nothing)))
                Using w As Form = CType(Activator.CreateInstance(App.Type("FrmDtrDiag")), Form)
                    w.Show()
                    For i As Integer = 1 To 20                       ' its timers read the drive
                        Application.DoEvents()
                        Threading.Thread.Sleep(25)
                    Next
                    Assert.Equal(op = 1, CType(w.Controls.Find("rbtnEnable", True)(0), RadioButton).Checked)
                    Assert.Equal(op = 0, CType(w.Controls.Find("rbtnDisable", True)(0), RadioButton).Checked)
                    Assert.Equal(op = 1, CType(w.Controls.Find("grbInertia", True)(0), GroupBox).Enabled)
                    ' The inertia ratio's upper threshold, entered as the user enters it (Enter in its box), below and above the
                    ' stand-in's inertia ratio (250 %): a parameter of its own, so the position loop gain and the torque limit
                    ' keep their values, and the condition word's inertia bit follows the threshold.
                    Dim kept() As Double = {Recv(1, 0), Recv(0, 13), Recv(0, 3)}
                    Dim nud As NumericUpDown = CType(w.Controls.Find("nudLimitMax00", True)(0), NumericUpDown)
                    Dim cond As NumericUpDown = CType(w.Controls.Find("nudDecisionTime", True)(0), NumericUpDown)   ' a condition box: the stiffness Pr0.03 stays too
                    For Each up As Integer In {200, 300}
                        If op = 0 Then Exit For
                        nud.Value = up
                        nud.GetType().GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(nud, New Object() {Keys.Return})
                        cond.Value = up \ 10
                        cond.GetType().GetMethod("ProcessDialogKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cond, New Object() {Keys.Return})
                        Assert.Equal(kept, {Recv(1, 0), Recv(0, 13), Recv(0, 3)})
                        Dim args() As Object = {CByte(1), 0}
                        App.Call("msd_cmd", "MSDA_GetDiagnosisData", args)
                        Assert.Equal(up < 250, (CInt(args(1)) And 2) <> 0)
                    Next
                    w.Close()
                End Using
            Next
        Finally
            App.Set("com", "GLB_Port", 0)
            main.Dispose()
        End Try
    End Sub

    Private Shared Function Recv(c As Short, n As Short) As Double
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_RecvOnePara", c, n)))
        Return UserData(c, n)
    End Function
End Class

' The monitor's (item 2) DI table (FrmMonitor.GetGridDIDataObject), built from the pin assignment as the DI grid shows it.
<Collection("drive")>
Public Class MonitorGridTests
    ' Pins 1 and 2 are assigned, pin 3 is not: its row is left out and the table holds the two others, both from the
    ' plain assignment and from the signal-conversion one.
    <Fact>
    Public Sub TheDITableHoldsTheAssignedPinsWhenTheLastPinIsUnassigned()
        Dim pins As Array = Array.CreateInstance(App.Type("Glb0+PinAssign"), 3)
        For i As Integer = 0 To 2
            Dim pin As ValueType = CType(pins.GetValue(i), ValueType)
            pin.GetType().GetField("PinNo").SetValue(pin, i + 1)
            pin.GetType().GetField("DispPinNo").SetValue(pin, CStr(i + 1))
            pin.GetType().GetField("CommunicationKind").SetValue(pin, "DI")
            pin.GetType().GetField("NoSetFlg").SetValue(pin, i = 2)
            pins.SetValue(pin, i)
        Next
        Dim glb As Type = App.Type("Glb0")
        glb.GetField("GLB_PinAssign").SetValue(Nothing, pins)
        glb.GetField("GLB_PinAssign_Press").SetValue(Nothing, pins)
        glb.GetField("GLB_CN8_PinAssign").SetValue(Nothing, Array.CreateInstance(App.Type("Glb0+PinAssign"), 0))
        ' The form's own table build without its window.
        Dim frm As Object = FormatterServices.GetUninitializedObject(App.Type("FrmMonitor"))
        GC.SuppressFinalize(frm)
        Dim build As MethodInfo = frm.GetType().GetMethod("GetGridDIDataObject", BindingFlags.Instance Or BindingFlags.NonPublic)
        Try
            For Each conv As Integer In {0, 1}
                App.Set("Glb0", "GLB_SignalConvCount", conv)
                Assert.True(CBool(build.Invoke(frm, Nothing)))
                Dim table As Array = CType(frm.GetType().GetField("GridDataDI", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), Array)
                Assert.Equal({1, 2}, From row As Object In table Select CInt(row.GetType().GetField("PinNo").GetValue(row)))
            Next
        Finally
            App.Set("Glb0", "GLB_SignalConvCount", 0)
        End Try
    End Sub

    ' The high/low row of the warning code (set number 21, FrmMonitor.GetHighLowMessage) for a warning the table
    ' knows: its name with the code after it in brackets, as the error row shows a known error.
    <Fact>
    Public Sub AKnownWarningShowsItsNameWithTheCodeInBrackets()
        LoadStrings()
        Dim table As Array = Array.CreateInstance(App.Type("Glb0+strErrorExplanationMain"), 1)
        Dim entry As ValueType = CType(table.GetValue(0), ValueType)
        entry.GetType().GetField("No").SetValue(entry, &H90)
        entry.GetType().GetField("Name").SetValue(entry, "Overload warning")
        table.SetValue(entry, 0)
        App.Type("Glb0").GetField("GLB_WarningExplanation").SetValue(Nothing, table)
        Dim frm As Object = FormatterServices.GetUninitializedObject(App.Type("FrmMonitor"))
        GC.SuppressFinalize(frm)
        Dim message As MethodInfo = frm.GetType().GetMethod("GetHighLowMessage", BindingFlags.Instance Or BindingFlags.NonPublic)
        Assert.Equal("Overload warning(90)", message.Invoke(frm, New Object() {21, &H90}))
    End Sub
End Class

' The monitor's (item 2) sampling periods over RS-232 (ModMonitor.CheckTcmbSpeed): a period is offered when the
' monitor commands' data fit into it at the link's rate.
<Collection("drive")>
Public Class MonitorSamplingTests
    ' At 9600 baud (1200 data/s) one period's 173 data take about 144 ms: 100 ms is not offered, 200 ms and 1 s are.
    <Fact>
    Public Sub OnlySamplingPeriodsTheMonitorCommandsFitIntoAreOffered()
        Dim table = DirectCast(App.Get("Glb2", "GLB_MonitorCmb"), Array)
        Dim periods() As String = {"100", "200", "1000"}
        For i As Integer = 0 To periods.Length - 1
            Dim entry As ValueType = CType(table.GetValue(0, i), ValueType)
            entry.GetType().GetField("Name").SetValue(entry, periods(i))
            entry.GetType().GetField("Cmnt").SetValue(entry, periods(i) & " ms")
            table.SetValue(entry, 0, i)
        Next
        App.Set("Glb0", "GLB_CommType", 1)       ' use232
        App.Set("com", "GLB_Baud", 9600)
        Try
            Dim args() As Object = {False, False, False}
            Assert.True(CBool(App.Call("ModMonitor", "CheckTcmbSpeed", args)))
            Dim enabled = DirectCast(App.Get("Glb2", "GLB_MonitorCmbEnable"), Boolean())
            Assert.Equal({False, True, True}, enabled.Take(3).ToArray())
        Finally
            Array.Clear(table, 0, table.Length)
            App.Set("Glb0", "GLB_CommType", 4)
        End Try
    End Sub
End Class

' The monitor's (item 2) log start (FrmMonitor.TcmdStart_GO): the name is chosen in the save dialog, and the old page
' files of that log in its folder are deleted before the new log is written.
<Collection("drive")>
Public Class MonitorLogTests
    ' run2.mon5 is chosen in a folder that holds run2's old page 2 and run1 with its page 2: run2's page goes (after
    ' the overwrite question, answered OK), run1's files stay.
    <Fact>
    Public Sub StartingALogDeletesItsOwnOldPagesAndKeepsAnotherLogs()
        LoadStrings()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        For Each name As String In {"run1.mon5", "run1-002.mon5", "run2-002.mon5"}
            IO.File.WriteAllText(IO.Path.Combine(dir, name), "old")
        Next
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim main As Form = QuietMainWindow()
        Dim save As Object = main.GetType().GetField("ComDlgSave").GetValue(main)
        Dim frm As Object = FormatterServices.GetUninitializedObject(App.Type("FrmMonitor"))
        GC.SuppressFinalize(frm)
        frm.GetType().GetField("fOnline", Flags).SetValue(frm, True)
        Dim kept As Object = App.Get("Glb0", "file_name")
        Using answer As New Timer With {.Interval = 200}
            ' The save dialog gets the name and Save; a message box its first button (OK).
            AddHandler answer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                            Dim buttons As Object = box.GetType().GetField("buttons", Flags)?.GetValue(box)
                                            If buttons IsNot Nothing Then
                                                CType(buttons, Button())(0).PerformClick()
                                            Else
                                                CType(save.GetType().BaseType.GetField("fileNameComboBox", Flags).GetValue(save), ComboBox).Text = IO.Path.Combine(dir, "run2.mon5")
                                                CType(save.GetType().BaseType.GetField("openSaveButton", Flags).GetValue(save), Button).PerformClick()
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            Try
                frm.GetType().GetMethod("TcmdStart_GO", Flags).Invoke(frm, Nothing)   ' it goes on to the form's grid, which this form has not
                Assert.Equal({"run1-002.mon5", "run1.mon5"}, IO.Directory.GetFiles(dir).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
            Finally
                App.Set("Glb0", "file_name", kept)
                IO.Directory.Delete(dir, True)
                main.Dispose()
            End Try
        End Using
    End Sub
End Class

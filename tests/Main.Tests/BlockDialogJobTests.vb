Imports System
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Xunit

' Block editor (item 19): the custom enable dialog's choice from its bound list, as the user picks it.
<Collection("drive")>
Public Class BlockDialogJobTests
    <Fact>
    Public Sub TheCustomEnableChoiceCommitsItsValue()
        LoadStrings()
        UseSeriesDefinition()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetBlockEditorData", "")))
        Using f As Form = CType(Activator.CreateInstance(App.Type("FrmBlockCSetIN")), Form)
            f.Show()
            Dim g As DataGridView = CType(f.Controls.Find("dgvCustom", True)(0), DataGridView)
            g.CurrentCell = g(2, 0)
            g.BeginEdit(True)
            CType(g.EditingControl, ComboBox).SelectedIndex = 1
            g.EndEdit()
            Assert.Equal(1, CInt(g(2, 0).Value))
            Assert.Equal("Enable", CStr(g(2, 0).FormattedValue))
        End Using
    End Sub

    Private Const Inst As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ' The block editor's edit of a stored block (FrmBlockEditor.ExchgToBlockSetting, then FrmBlockIN.Exec): the
    ' user enters the command box, leaves it unchanged and presses OK; the block keeps its speed and distance.
    <Fact>
    Public Sub AStoredBlockKeepsItsValuesWhenTheCommandBoxIsLeftUnchanged()
        LoadStrings()
        UseSeriesDefinition()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetBlockEditorData", "")))
        ' The editor's own decode without its window (its constructor shows the main window); the dialog reads the
        ' editor's list through its default instance.
        Dim forms As Object = Assembly.Load("Project1").GetType("My.MyProject", True).GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim editor As Object = FormatterServices.GetUninitializedObject(App.Type("FrmBlockEditor"))
        GC.SuppressFinalize(editor)
        editor.GetType().GetField("P_EditINListBC", Inst).SetValue(editor, Array.CreateInstance(App.Type("FrmBlockEditor+InputItemEdit"), 1))
        Dim speed As Integer = 100 + (Environment.TickCount And &HFFF)
        Dim words() As Object = {&H1000000 Or speed, 5000, 0}                ' relative position, speed, travel distance
        Assert.Equal("Relative position, Speed:" & speed & ", Travel distance:5000", editor.GetType().GetMethod("ExchgToBlockSetting", Inst).Invoke(editor, words))
        forms.GetType().GetField("m_FrmBlockEditor", Inst).SetValue(forms, editor)
        Try
            Using dialog As Form = CType(Activator.CreateInstance(App.Type("FrmBlockIN")), Form), t As New Timer With {.Interval = 300}
                Dim ticks As Integer = 0
                AddHandler t.Tick, Sub()
                                       ticks += 1
                                       If Not dialog.Visible Then Return
                                       If ticks = 1 Then
                                           dialog.GetType().GetMethod("CmbCommand_LostFocus", Inst).Invoke(dialog, {dialog.Controls.Find("CmbCommand", True)(0), EventArgs.Empty})
                                       ElseIf ticks = 3 Then
                                           dialog.GetType().GetMethod("CmdOk_Click", Inst).Invoke(dialog, {Nothing, EventArgs.Empty})
                                       ElseIf ticks > 10 Then
                                           dialog.Close()
                                       End If
                                   End Sub
                t.Start()
                Dim args() As Object = {0, 0, "Block", 0}
                Assert.True(CBool(dialog.GetType().GetMethod("Exec").Invoke(dialog, args)))
                Assert.Equal(&H1000000 Or speed, CInt(args(0)))
                Assert.Equal(5000, CInt(args(1)))
            End Using
        Finally
            forms.GetType().GetField("m_FrmBlockEditor", Inst).SetValue(forms, Nothing)
        End Try
    End Sub
End Class

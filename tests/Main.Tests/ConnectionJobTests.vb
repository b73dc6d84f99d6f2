Imports System
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

' The axis dialog (FrmAxis, settings item 0) against the drive stand-in over RS-232, and the comment
' dialog (FrmRem) that the parameter and pin assignment saves ask for a file's comment in.
<Collection("drive")>
Public Class ConnectionJobTests
    Implements IDisposable

    Public Sub New()
        UseDriveOnUsb()
        App.Set("Glb0", "GLB_ComEnable", 0)      ' UseRs232C
        App.Set("Glb0", "GLB_CommType", 1)       ' use232
        App.Set("Glb0", "GLB_Model", 26)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Call("com", "COM_Close")
        App.Set("Glb0", "GLB_ComEnable", 1)
        App.Set("Glb0", "GLB_CommType", 4)
    End Sub

    Private Sub SetAxisAddress(address As Integer)
        Dim data = DirectCast(App.Get("Glb0", "GLB_user_data"), Double(,))
        data(5, 31) = address
        Assert.True(CBool(App.Call("MSDA_cmd", "MSDA_SendOnePara", 5S, 31S)))
    End Sub

    ' FrmAxis's OK checks the chosen axis (CheckAxis) before it talks to it. The drive on the RS-232 port
    ' answers ID 0 with its own axis address (Pr5.31): only that axis is accepted, as the scan lists only it.
    <Fact>
    Public Sub TheAxisDialogAcceptsOnlyTheAxisTheDriveAnswersAs()
        Assert.True(CBool(App.Call("com", "COM_Open", 1, 9600, False)))
        Dim t As Type = App.Type("FrmAxis")
        Dim f As Object = FormatterServices.GetUninitializedObject(t)    ' its constructor would open the main window
        GC.SuppressFinalize(f)
        Dim check As MethodInfo = t.GetMethod("CheckAxis", BindingFlags.Instance Or BindingFlags.NonPublic)
        SetAxisAddress(3)
        Try
            Assert.True(CBool(check.Invoke(f, {3S})))
            Assert.False(CBool(check.Invoke(f, {0S})))
            Assert.False(CBool(check.Invoke(f, {5S})))
        Finally
            SetAxisAddress(0)
        End Try
        Assert.True(CBool(check.Invoke(f, {0S})))
    End Sub

    ' A comment line longer than 200 Shift_JIS bytes is cut from its end to at most 200 bytes, character by
    ' character: here one single-byte character and one double-byte one go, and no more.
    <Fact>
    Public Sub ACommentLineOverTheLimitIsCutToTheLimit()
        LoadStrings()
        Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim line As String = New String("a"c, 190) & New String(ChrW(&H3042), 6) & "b"      ' 190 + 12 + 1 = 203 bytes
        Using dialog = CType(Activator.CreateInstance(App.Type("FrmRem"), True), Form)
            Dim box = DirectCast(dialog.GetType().GetField("TxtCmt").GetValue(dialog), TextBox())(0)
            box.Text = "first" & vbCrLf & line
            Assert.Equal({"first", New String("a"c, 190) & New String(ChrW(&H3042), 5)}, box.Lines)
            Assert.Equal(200, sjis.GetByteCount(box.Lines(1)))
        End Using
    End Sub

    ' The battery refresh (display item 22) with another tool window open asks whether to close the windows: Yes
    ' closes them all (AllClose), as the RTEX monitor's and the gantry's checks do, and the screen opens once they are closed.
    <Fact>
    Public Sub YesToTheBatteryRefreshsQuestionClosesTheOpenWindows()
        Const Instance As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        App.Set("com", "GLB_Baud_High", False)
        Dim main As Form = QuietMainWindow()
        Dim closing As Timer = CType(main.GetType().GetProperty("TimAllClose", Instance).GetValue(main), Timer)
        Try
            Using other As New Form With {.Name = "FrmAlm"}, t As New Timer With {.Interval = 200}
                other.Show()
                AddHandler t.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                           box.DialogResult = DialogResult.Yes     ' the answer Yes
                                       Next
                                   End Sub
                t.Start()
                Assert.False(CBool(main.GetType().GetMethod("MnuHyouji_Click_Bate_DispChk", Instance).Invoke(main, Nothing)))
            End Using
            Assert.True(closing.Enabled)
            main.GetType().GetMethod("AfterAllClose").Invoke(main, New Object() {CShort(352)})     ' what the close timer runs last
            Dim refresh As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "FrmBatteryRefresh")
            Assert.NotNull(refresh)     ' the battery refresh then opens by itself
            refresh.Close()
        Finally
            closing.Enabled = False
            main.Dispose()
        End Try
    End Sub
End Class

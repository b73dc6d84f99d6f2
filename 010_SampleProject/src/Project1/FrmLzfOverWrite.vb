' Asks whether an existing destination file should be overwritten, showing both files' timestamps
' and sizes in a modal dialog. Execute returns the caption of the clicked button, taken from the
' resource strings Yes, YesToAll, No and Cancel, which the constructor wires to one shared click
' handler. Callers pass the previous answer back in as OvwMsg, so a YesToAll answer skips later
' prompts.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmLzfOverWrite
	Inherits System.Windows.Forms.Form
	Private PVT_RetValue As String
	Public CmdBtn(3) As System.Windows.Forms.Button
	Public Function Execute(ByRef SrcPath As Object, ByRef DstPath As Object, ByRef SrcName As Object, ByRef OvwMsg As String) As String
		Dim DstDate As String

		Execute = OvwMsg

		Call Err.Clear()
		On Error Resume Next
		' With errors resumed, a missing destination leaves DstDate empty, and the check further
		' down treats that as nothing to overwrite.
		DstDate = FileDateTime(DstPath)

		LblDstDate.Text = rm.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_data").ToString() & DstDate

		LblSrcDate.Text = rm.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_data").ToString() & FileDateTime(SrcPath)
		LblSrcSize.Text = Replace(rm.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_Size").ToString(), "%SIZE%", FileLen(SrcPath))
		LblDstSize.Text = Replace(rm.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_Size").ToString(), "%SIZE%", FileLen(DstPath))

		Call Err.Clear()
		On Error GoTo 0

		' すでに"すべて上書"を選択していた場合は上書処理をスルー
		If OvwMsg = rm.GetString("YesToAll").ToString Then
			Exit Function
		End If

		' File が存在しなかった場合は上書処理をスルー
		If DstDate = "" Then
			Exit Function
		End If

		LblTitle.Text = Replace(rm.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_File").ToString(), "%FILE%", SrcName)

		' Closing the dialog without pressing a button leaves this default, so the caller gets
		' Cancel.
		PVT_RetValue = rm.GetString("Cancel").ToString
		Me.ShowDialog()

		Execute = PVT_RetValue
		' The form is disposed after one use, so each prompt needs a new instance.
		Call Me.Dispose()

	End Function

	Private Sub CmdBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = Array.IndexOf(CmdBtn, eventSender)
		' The result is the button's caption set from resources in Load, so callers compare it
		' with the same resource strings.
		PVT_RetValue = CmdBtn(Index).Text
		Call Me.Close()
	End Sub

	Private Sub FrmLzfOverWrite_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Me.Hide()
	End Sub
Public Sub New()
	MyBase.New()
	
	Call Me.InitializeComponent()
	CmdBtn(0) = _CmdBtn_0
	CmdBtn(1) = _CmdBtn_1
	CmdBtn(2) = _CmdBtn_2
	CmdBtn(3) = _CmdBtn_3
	Dim i As Integer
	For i = 0 To CmdBtn.Length - 1
		AddHandler CmdBtn(i).Click, AddressOf CmdBtn_Click
	Next i
	' フォント設定
	Me.Font = AppFonts.MiddleFont(False)
	
End Sub
	
	Private Sub FrmLzfOverWrite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

		If AutoScrolEnable(Me.Name, Me.GetType) Then
			Me.AutoScroll = True
		End If

		CmdBtn(0).Text = rm.GetString("Yes")
		CmdBtn(1).Text = rm.GetString("YesToAll")
		CmdBtn(2).Text = rm.GetString("No")
		CmdBtn(3).Text = rm.GetString("Cancel")
	End Sub
End Class
End Namespace

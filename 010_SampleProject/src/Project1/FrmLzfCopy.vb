' Copies every file matching a pattern from one folder to another, one file per timer tick, while
' this modal dialog shows the current name, a count and a progress bar. Execute counts the
' matches, starts the Dir enumeration, shows the first file and opens the dialog. Each TimCopyFile
' tick asks the overwrite dialog, copies the file, advances Dir and redraws. PVT_Canceled starts
' True and is cleared by Cancel, by a copy the user gives up on, or by closing with files left;
' Execute returns it.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmLzfCopy
	Inherits System.Windows.Forms.Form
	Private PVT_Fname As String
	Private PVT_SrcDir As String
	Private PVT_DstDir As String
	Private PVT_SrcFile As String
	Private PVT_CntAll As Short
	Private PVT_CntNow As Short
	Private PVT_OvwMsg As String
	Private PVT_Canceled As Boolean
	
	''' <summary>
	''' Keeps the last Cnt characters behind "...": "C:\data\sub" with Cnt 5 gives "...a\sub".
	''' </summary>
	Function LimStr(ByRef Str_Renamed As String, ByRef Cnt As Object) As String
		
		If Len(Str_Renamed) > Cnt Then 
			LimStr = "..." & Microsoft.VisualBasic.Right(Str_Renamed, CInt(Cnt))
		Else
			LimStr = Str_Renamed
		End If
		
	End Function
	
	Sub DirMsg(ByRef Src As String, ByRef Dst As String)
		Dim i As Object
		Dim Message As String
		For i = 40 To 5 Step -1
			Message = LimStr(Src, i) & GLB15.rm.GetString("from").ToString & LimStr(Dst, i) & GLB15.rm.GetString("StrTo").ToString
		Next 
		Refresh()
	End Sub
	
	Private Function ShowFile() As Boolean
		
		PVT_CntNow = PVT_CntNow + 1
		LblFileName.Text = PVT_Fname
		DirMsg(PVT_SrcDir, PVT_DstDir)
		LblCnt.Text = CStr(PVT_CntNow) & "/" & CStr(PVT_CntAll)
		' Execute returns before any call when PVT_CntAll is 0, so this never divides by zero.
		' With a client width of 300 and file 2 of 3, the bar is 200 wide.
		ShpWork.Width = (PicWork.ClientRectangle.Width * PVT_CntNow) / PVT_CntAll
		ShpWork.Height = PicWork.ClientRectangle.Height
		Refresh()
	End Function
	
	Private Function CopyFile() As Boolean
		
		CopyFile = True
		
		' The previous answer is passed in and the new one stored, so it carries over to later
		' files and later Execute calls.
		PVT_OvwMsg = FrmLzfOverWrite.Execute((PVT_SrcDir & "\" & PVT_Fname), (PVT_DstDir & "\" & PVT_Fname), PVT_Fname, PVT_OvwMsg)
		Select Case PVT_OvwMsg
			Case GLB15.rm.GetString("Yes").ToString, GLB15.rm.GetString("YesToAll").ToString
				' Retries the copy until it succeeds or the user picks Cancel in the error box.
				Do
					If COPY_CopyFile((PVT_SrcDir & "\" & PVT_Fname), (PVT_DstDir & "\" & PVT_Fname)) Then Exit Select
				Loop Until MsgBox(Replace(GLB15.rm.GetString("FrmLzfCopy_FrmLzfCopy_CopyFile_File").ToString, "%FILE%", (PVT_Fname)) & vbCrLf & GLB15.rm.GetString("FrmLzfCopy_FrmLzfCopy_CopyFile_end").ToString, MsgBoxStyle.RetryCancel, (GLB15.rm.GetString("StrError").ToString)) = MsgBoxResult.Cancel
				
				PVT_Canceled = False
				CopyFile = False
				Exit Function
			Case GLB15.rm.GetString("Cancel").ToString
				PVT_Canceled = False
				CopyFile = False
				Exit Function
			Case GLB15.rm.GetString("No").ToString
				'無処理
		End Select
		
		' Continues the Dir enumeration begun in Execute; an empty name means no files remain, and
		' the tick then closes the form.
		PVT_Fname = Dir()
		If PVT_Fname = "" Then CopyFile = False
	End Function
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		PVT_Canceled = False
		Me.Hide()
	End Sub
	
	Private Sub FrmLzfCopy_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Reaching the end of the list leaves PVT_Fname empty, so a normal finish keeps the True
		' result.
		If PVT_Fname <> "" Then PVT_Canceled = False
		Me.Hide()
	End Sub
	
	Private Sub TimBlink_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimBlink.Tick
		ImgArrow.Visible = Not ImgArrow.Visible
	End Sub
	
	Private Sub TimCopyFile_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimCopyFile.Tick
		
		' Stays off while a file is handled, so no new tick starts during the modal prompts.
		TimCopyFile.Enabled = False
		
		If Not CopyFile() Then
			Close()
			Exit Sub
		End If
		
		Void = ShowFile()
		
		TimCopyFile.Enabled = True
	End Sub
	
	Private Function CntFile() As Short
		
		Dim FilePath As String
		Dim FileCnt As Short
		
		FileCnt = 0
		
		' Uses Dir itself, which is why Execute restarts the enumeration after calling this.
		FilePath = Dir(PVT_SrcDir & "\" & PVT_SrcFile)
		Do While FilePath <> ""
			FileCnt = FileCnt + 1
			
			FilePath = Dir()
		Loop 
		
		CntFile = FileCnt
	End Function
	
	Function Execute(ByRef SrcDir As String, ByRef SrcFile As String, ByRef DstDir As String, ByRef Title As String) As Boolean
		Execute = False
		
		PVT_Canceled = True
		Err.Clear()
		On Error Resume Next
		
		Me.Text = Title
		
		PVT_SrcDir = SrcDir
		PVT_SrcFile = SrcFile
		PVT_DstDir = DstDir
		
		If (PVT_OvwMsg = "") Then PVT_OvwMsg = GLB15.rm.GetString("Yes").ToString
		PVT_CntNow = 0
		PVT_CntAll = CntFile()
		
		If ERR_Chk((GLB15.rm.GetString("FrmLzfCopy_FrmLzfCopy_Execute_ReadFail").ToString)) Then Exit Function
		
		If PVT_CntAll = 0 Then
			Execute = True
			Exit Function
		End If
		
		' Must come after CntFile, because counting ran the earlier enumeration to its end.
		PVT_Fname = Dir((PVT_SrcDir & "\" & SrcFile))
		Void = ShowFile()
		
		TimCopyFile.Enabled = True
		ShowDialog()
		TimCopyFile.Enabled = False
		
		' True when every file was handled; False after Cancel, an abandoned copy or an early
		' close.
		Execute = PVT_Canceled
	End Function
	
	''' <summary>
	''' Relies on Execute's On Error Resume Next; any pending error is shown with its text and makes
	''' Execute return False.
	''' </summary>
	Private Function ERR_Chk(ByRef msg As String) As Boolean
		ERR_Chk = False
		If Err.Number Then
			MsgBox(msg, MsgBoxStyle.OkOnly, ErrorToString())
			ERR_Chk = True
		End If
	End Function
	Private Sub FrmLzfCopy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Icon = GLB15.rm.GetObject("IcoPANATERM")
        Me.Font = AppFonts.MiddleFont(False)

        Dim objName As String

        objName = Me.Name
        If GLB15.AutoScrolEnable(objName, Me.GetType) Then AutoScroll = True
        Me.Name = objName

    End Sub
End Class
End Namespace

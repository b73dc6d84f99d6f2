' Copies installation data from the application folder into an application-data folder and a
' documents folder, with a dialog that confirms the copy first. Execute sets up the labels, shows
' the form modally and returns a status that the button handlers set: 0 when cancelled, 1 once
' copying has started, and 2 only after all four copy phases finish. The Exec handler first
' creates the two root folders with COPY_Init. It then runs four phases in order: app-data files,
' app-data folders, documents files and documents folders. Each phase is skipped when its
' GLB_InstFin flag is already set, and each copy goes through FrmLzfCopy.Execute.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmLzfDataInst
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The numeric values matter. MakeFolder subtracts them from the last index of the split path,
	''' so File leaves out the final segment, which is the file name.
	''' </summary>
	Private Enum PathType
		Folder
		File
	End Enum
	
	Private PVT_DataPath As String
	
	Private PVT_TypeName(100) As String
	Private PVT_TypeCnt As Short
	
	''' <summary>
	''' Returns False if either root folder cannot be created, which stops CmdExec before any
	''' copying. A root is created only when neither its file flag nor its folder flag is set.
	''' </summary>
	Private Function COPY_Init() As Boolean
		
		Try
			
			COPY_Init = False
			
			If Not GLB_InstFin.AD_File And Not GLB_InstFin.AD_Folder Then
				If MakeFolder(GLB_CopyAppDataPath, PathType.Folder) = False Then
					Exit Try
				End If
			End If
			
			If Not GLB_InstFin.MD_File And Not GLB_InstFin.MD_Folder Then
				If MakeFolder(GLB_CopyMyDocuPath, PathType.Folder) = False Then
					Exit Try
				End If
			End If
			
			COPY_Init = True
			
		Catch ex As Exception
			COPY_Init = False
		End Try
		
	End Function
	
	''' <summary>
	''' Builds the path one segment at a time and creates each missing level. For example, "C:\A\B"
	''' as Folder creates "C:\A" and then "C:\A\B". As File it stops at "C:\A". An empty path, or a
	''' path with too few segments for the type, counts as success with nothing created.
	''' </summary>
	Private Function MakeFolder(ByVal Path As String, ByVal Type As PathType) As Boolean
		
		Try
			
			MakeFolder = False
			
			Dim Compare As String
			Dim PathList() As String
			Dim Cnt As Integer
			Dim Max As Integer
			
			If Path.Trim = "" Then
				MakeFolder = True
				Exit Try
			End If
			
			PathList = Path.Split("\")
			
			If UBound(PathList) - Type < 0 Then
				MakeFolder = True
				Exit Try
			End If
			
			Compare = ""
			
			Max = UBound(PathList) - Type
			
			For Cnt = LBound(PathList) To Max
				
				If Cnt = 0 Then
					Compare = PathList(Cnt)
				Else
					Compare = Compare & "\" & PathList(Cnt)
				End If
				
				If Not My.Computer.FileSystem.DirectoryExists(Compare) Then
					My.Computer.FileSystem.CreateDirectory(Compare)
				End If
				
			Next 
			
			MakeFolder = True
			
			
		Catch ex As Exception
			MakeFolder = False
		End Try
		
	End Function
	
	Private Function CombPath(ByVal Path1 As String, ByVal Path2 As String) As String
		CombPath = My.Computer.FileSystem.CombinePath(Path1, Path2)
	End Function
	
	Private Sub CmdCansel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCansel.Click
		' 0 tells the caller of Execute that the user cancelled.
		PVT_FileCopied = 0
		Me.Close()
	End Sub
	
	Private Sub CmdExec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExec.Click
		
		Dim SrcName As String
		Dim DstName As String
		Dim SrcPath As String
		Dim DstPath As String
		Dim FileName As String
		Dim Cnt As Integer
		Dim Max As Integer
		Dim CopyTitle As String
		
		' The form closes before copying starts, so the progress comes only from FrmLzfCopy. The
		' status is read only after this handler returns.
		Me.Close()
		
		' This stays 1 if a copy is refused or fails partway, so the caller can tell a partial run
		' from a completed one.
		PVT_FileCopied = 1
		
		If COPY_Init() = False Then
			Exit Sub
		End If
		
		'----------------------------------------------------------
		
		'ファイル数		------------
		Max = -1
		' The loop runs at most once and works as an If. When the flag is set, Max stays -1 and
		' the For loop below does nothing. The count is used as the highest index, inclusive.
		Do Until GLB_InstFin.AD_File = True
			If GLB_AD_FileListCount = -1 Then Exit Do
			Max = GLB_AD_FileListCount
			Exit Do
		Loop
		
		For Cnt = 0 To Max
			
			SrcName = CombPath(My.Application.Info.DirectoryPath, GLB_AD_FileList(Cnt).Path) 
			DstName = CombPath(GLB_CopyAppDataPath, GLB_AD_FileList(Cnt).Path) 
			
			SrcPath = My.Computer.FileSystem.GetParentPath(SrcName)
			DstPath = My.Computer.FileSystem.GetParentPath(DstName)
			FileName = My.Computer.FileSystem.GetName(SrcName)
			
			' Skips an entry when the source and destination folders are the same, because copying
			' would overwrite the file with itself.
			If SrcPath = DstPath Then
				GoTo Cnt4
			End If
			If My.Computer.FileSystem.FileExists(SrcName) = False Then
				GoTo Cnt4
			End If

			CopyTitle = GLB15.rm.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_AppData").ToString

			' A False result ends the whole install, and no later phase runs.
			If FrmLzfCopy.Execute(SrcPath, FileName, DstPath, CopyTitle) = False Then
				Exit Sub
			End If
			
Cnt4: 			
		Next 
		
		'フォルダ数		------------
		Max = -1
		Do Until GLB_InstFin.AD_Folder = True
			If GLB_AD_FolderListCount = -1 Then Exit Do
			Max = GLB_AD_FolderListCount
			Exit Do
		Loop
		
		For Cnt = 0 To Max
			
			SrcPath = CombPath(My.Application.Info.DirectoryPath, GLB_AD_FolderList(Cnt).Path) 
			DstPath = CombPath(GLB_CopyAppDataPath, GLB_AD_FolderList(Cnt).Path) 
			' The wildcard makes FrmLzfCopy copy every file in the folder.
			FileName = "*.*"
			
			If SrcPath = DstPath Then
				GoTo Cnt3
			End If
			
			' The destination folder is created before the source is checked, so it exists even
			' when there is nothing to copy.
			If My.Computer.FileSystem.DirectoryExists(DstPath) = False Then
				System.IO.Directory.CreateDirectory(DstPath)
			End If
			
			If My.Computer.FileSystem.DirectoryExists(SrcPath) = False Then
				GoTo Cnt3
			End If

			CopyTitle = GLB15.rm.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_AppData").ToString

			If FrmLzfCopy.Execute(SrcPath, FileName, DstPath, CopyTitle) = False Then
				Exit Sub
			End If
			
Cnt3: 
		Next 
		
		'ファイル数		------------
		Max = -1
		Do Until GLB_InstFin.MD_File = True
			If GLB_MD_FileListCount = -1 Then Exit Do
			Max = GLB_MD_FileListCount
			Exit Do
		Loop
		
		For Cnt = 0 To Max
			
			SrcName = CombPath(My.Application.Info.DirectoryPath, GLB_MD_FileList(Cnt).Path) 
			DstName = CombPath(GLB_CopyMyDocuPath, GLB_MD_FileList(Cnt).Path) 
			
			SrcPath = My.Computer.FileSystem.GetParentPath(SrcName)
			DstPath = My.Computer.FileSystem.GetParentPath(DstName)
			FileName = My.Computer.FileSystem.GetName(SrcName)
			
			If SrcPath = DstPath Then
				GoTo Cnt2
			End If
			
			If My.Computer.FileSystem.FileExists(SrcName) = False Then
				GoTo Cnt2
			End If

			CopyTitle = GLB15.rm.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_MyDocu").ToString

			If FrmLzfCopy.Execute(SrcPath, FileName, DstPath, CopyTitle) = False Then
				Exit Sub
			End If
Cnt2: 
		Next 
		
		'フォルダ数		------------
		Max = -1
		Do Until GLB_InstFin.MD_Folder = True
			If GLB_MD_FolderListCount = -1 Then Exit Do
			Max = GLB_MD_FolderListCount
			Exit Do
		Loop
		
		For Cnt = 0 To Max
			
			SrcPath = CombPath(My.Application.Info.DirectoryPath, GLB_MD_FolderList(Cnt).Path) 
			DstPath = CombPath(GLB_CopyMyDocuPath, GLB_MD_FolderList(Cnt).Path) 
			FileName = "*.*"
			
			If SrcPath = DstPath Then
				GoTo Cnt1
			End If
			
			If My.Computer.FileSystem.DirectoryExists(DstPath) = False Then
				System.IO.Directory.CreateDirectory(DstPath)
			End If
			
			If My.Computer.FileSystem.DirectoryExists(SrcPath) = False Then
				GoTo Cnt1
			End If

			CopyTitle = GLB15.rm.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_MyDocu").ToString
			
			If FrmLzfCopy.Execute(SrcPath, FileName, DstPath, CopyTitle) = False Then
				Exit Sub
			End If
Cnt1: 
		Next 
		
		' This is reached only when no copy in any phase returned False.
		PVT_FileCopied = 2
		
	End Sub
	
	''' <summary>
	''' ShowDialog blocks until the form closes, so the return value reflects what the button
	''' handlers stored. A non-empty DataPath calls GLB_InstFin.SetErr and puts the path into the
	''' label through the %FILE% placeholder.
	''' </summary>
	Public Function Execute(ByRef DataPath As String, ByRef BootMsgOn As Boolean) As Short
		
		PVT_FileCopied = 0
		
		LblReboot.Visible = BootMsgOn
		LblInsert.Text = GLB15.rm.GetString("FrmLzfDataInst_FrmLzfDataInst_Execute_Inst").ToString
		
		If DataPath = "" Then
			
			LblPath.Text = ""
			
		Else
			
			GLB_InstFin.SetErr()
			
			LblPath.Text = Replace(GLB15.rm.GetString("FrmLzfDataInst_FrmLzfDataInst_Execute_Path").ToString, "%FILE%", DataPath)
			
		End If
		
		PVT_DataPath = DataPath
		
		Me.ShowDialog()
		
		Execute = PVT_FileCopied
		
	End Function
	
	Private Sub FrmLzfDataInst_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		' The form is hidden rather than disposed here, so Execute can read the status and the
		' same instance can be shown again.
		Me.Hide()
		
	End Sub
	
	Public Sub ConnectError()
		
	End Sub
	
	''' <summary>
	''' The icon and font come from shared resources when the form loads.
	''' </summary>
	Private Sub FrmLzfDataInst_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")
		Me.Font = AppFonts.MiddleFont(False)
	End Sub
	
	
End Class
End Namespace

' A modal dialog that picks where block parameters come from: the driver, the default file, or a
' .obj5 file. Exec loads at once through OkDrv, OkDefault or OkFile. Exec2 (NewBlk) only records
' the choice in GLB_Blk_Status.ReadFrom. Both return LoadOk and then dispose the form. ComOk is
' set True before each driver exchange, and ConnectError clears it. OkDefault and OkFile take
' copies of the version and model globals, then restore them when the driver option is enabled or
' the load failed.
Option Strict Off
Option Explicit On

Imports System.IO
Namespace Project1
Partial Friend Class FrmBlkLoad
	Inherits System.Windows.Forms.Form

#Region "グローバル変数定義"
	''' <summary>
	''' The result returned by Exec and Exec2. It is set True only on the success paths.
	''' </summary>
	Private LoadOk As Boolean
	Private ComOk As Boolean              'ＯＫボタン実行中に通信不良発生した(B)
	''' <summary>
	''' When True, CmdOk only records the chosen source and loads nothing.
	''' </summary>
	Private NewBlk As Boolean

#End Region

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		Me.Font = AppFonts.MiddleFont(False)
	End Sub

	''この部分には、すべてのForm表示更新系のコードが含まれます。
	Public Function Exec() As Boolean
		NewBlk = False
		GLB_Blk_Status.Initialize()
		Me.Enabled = True
		LoadOk = False
		Me.ShowDialog()
		' ShowDialog blocks until the form closes, so LoadOk holds the final choice here. After
		' Dispose the instance cannot be shown again.
		Exec = LoadOk
		Me.Dispose()
	End Function

	Public Function Exec2() As Boolean
		NewBlk = True
		GLB_Blk_Status.Initialize()
		Me.Enabled = True
		LoadOk = False
		Me.ShowDialog()
		Exec2 = LoadOk
		Me.Dispose()
	End Function

	''この部分には、すべてのFormイベントコードが含まれます。

	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		Dim Rtn As Boolean : Rtn = False
		Dim TmpOptDrv_Enabled As Boolean
		Dim i As Integer
		' Read before Me.Enabled = False. A child control reports Enabled as False while its
		' parent form is disabled.
		TmpOptDrv_Enabled = Me.OptDrv.Enabled
		' Clears entries 0 to 19 of comment row 6. This happens on every OK, including the
		' record-only path.
		For i = 0 To 19
			GLB_Comment_Back(6, i) = ""
			GLB_Comment(6, i) = ""
		Next
		If NewBlk = True Then
			If OptDrv.Checked Then  ''ドライバから取得
				GLB_Blk_Status.ReadFrom = BlkSet.toAmp
				LoadOk = True
			ElseIf OptDefault.Checked Then
				GLB_Blk_Status.ReadFrom = BlkSet.toDef
				LoadOk = True
			ElseIf OptFil.Checked Then  ''ファイルから取得
				GLB_Blk_Status.ReadFrom = BlkSet.toFile
				LoadOk = True
			Else
				GLB_Blk_Status.ReadFrom = BlkSet.NotSet
				LoadOk = False
			End If
			Me.Close()
			Exit Sub
		End If

		  Try
			' Disables the form so the load cannot be started twice. An Exit Sub below still runs
			' Finally, which enables it again and leaves the dialog open with LoadOk False.
			Me.Enabled = False     '（ボタンを使用不可にする）

			If OptDrv.Checked Then  ''ドライバから取得
				If OkDrv() = False Then
					Exit Sub
				Else
					LoadOk = True
				End If
			ElseIf OptDefault.Checked Then
				If OkDefault(TmpOptDrv_Enabled) = False Then
					Exit Sub
				Else
					LoadOk = True
				End If
			ElseIf OptFil.Checked Then  ''ファイルから取得
				If OkFile(TmpOptDrv_Enabled) = False Then
					Exit Sub
				Else
					LoadOk = True
				End If
			Else
				LoadOk = False
			End If
			' Marks success so that Finally does not enable the form again.
			Rtn = True
			Me.Enabled = True ' a disabled form ignores Close under Mono
			Me.Close()

		  Catch ex As Exception
			' A failed load leaves the dialog open, and Finally enables it again.
			LoadOk = False
		  Finally
			If Rtn = False Then
				' エラー時はボタン使用可能にする
				Me.Enabled = True
			End If
		  End Try
	End Sub

	Private Function OkDrv() As Boolean
		Dim RtnTmp As Boolean
		RtnTmp = False

		ComOk = True  ''最初に成功をセットし、通信が行われ、失敗を検知したら不成功とする。

		' Success needs both a True return and ComOk still True. ConnectError may clear ComOk
		' during the exchange.
		If msd_cmd.MSD_RecvGPParaBE() Then
			If ComOk Then
				RtnTmp = True
				FrmBlockEditor.SetParameterStatus(BlkSet.toAmp, "")
			End If
		End If

		OkDrv = RtnTmp
	End Function

	Private Function OkDefault(ByVal OptDrv_Enabled As Boolean) As Boolean
		Dim TmpVer As VerType()
		Dim TmpVerExt() As VerTypeExt
		Dim TmpMotModel As MotType
		Dim Rtn As Boolean : Rtn = False
		Dim i As Integer

		ComOk = True  ''最初に成功をセットし、通信が行われ、失敗を検知したら不成功とする。

		' Copies taken before any driver read or reset, so the globals can be put back afterwards.
		TmpVer = CType(GLB_CpuVer.Clone, VerType())
		TmpVerExt = CType(GLB_CpuVerExt.Clone, VerTypeExt())
		TmpMotModel = GLB_MotModel.Clone
		If OptDrv_Enabled Then
			If msd_cmd.MSD_RecvGPParaBE() = False Then       ' ドライバから読み込み
				Exit Function
			End If
		End If
		If ComOk Then
			' パラメータ初期化（全パラメータを属性のデフォルトに戻す。属性なしは０にする）-----------------
			For i = 0 To 2      ' ＣＭＤ／ＡＤ１／ＡＤ２
				GLB_CpuVer(i).Initialize()                              ' バージョン情報
			Next i
			For i = 0 To GLB_CpuVerExtCount    ' 拡張ＣＰＵ
				GLB_CpuVerExt(i).Initialize()                           ' バージョン情報
			Next
			GLB_MotModel.Initialize()  ''機種コード

			If DefFil.FIL_ReadDefaultObj("FrmBlkLoad") Then                      ' デフォルトファイル読み込み
				Rtn = True
			End If

			' The globals are restored when the driver option is enabled, even after a successful
			' load. Example: driver disabled and file read OK, so the new values are kept.
			If OptDrv_Enabled = True Or Rtn = False Then
				GLB_CpuVer = CType(TmpVer.Clone, VerType())
				GLB_CpuVerExt = CType(TmpVerExt.Clone, VerTypeExt())
				GLB_MotModel = TmpMotModel.Clone
			End If
		End If

		OkDefault = Rtn
	End Function

	Private Function OkFile(ByVal OptDrv_Enabled As Boolean) As Boolean
		Dim TmpVer As VerType()
		Dim TmpVerExt() As VerTypeExt
		Dim TmpMotModel As MotType
		Dim Rtn As Boolean : Rtn = False
		Dim i As Integer

		ComOk = True  ''最初に成功をセットし、通信が行われ、失敗を検知したら不成功とする。

		TmpVer = CType(GLB_CpuVer.Clone, VerType())
		TmpVerExt = CType(GLB_CpuVerExt.Clone, VerTypeExt())
		TmpMotModel = GLB_MotModel.Clone
		Try
			Dim FilTmp As String = ""
			' Cleared before the file dialog so that a communication resume during the dialog can
			' be detected just below.
			com.ComResume = False
			FilTmp = FIL_SelectFile("obj", "read", F_FILTER_OBJ)
			If FilTmp = "" Then
				Exit Function
			End If
			If com.ComResume Then
				If GLB_CommType = EnumCommType.usewifi Then
					'通信エラー
					MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
				Else
					'通信エラー
					MsgBox(rm.GetString("CommunicationResumeError"))
				End If
				Exit Function
			End If
			' Any other extension fails with a message, and the globals are left untouched.
			If Path.GetExtension(FilTmp) <> ".obj5" Then
				MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
				Exit Function
			End If
			If OptDrv_Enabled = True Then
				If msd_cmd.MSD_RecvGPParaBE() = False Then       ' ドライバから読み込み
					Exit Function
				End If
			End If

			If ComOk = False Then
				Exit Function
			End If
			' パラメータ初期化（全パラメータを属性のデフォルトに戻す。属性なしは０にする）-----------------
			For i = 0 To 2      ' ＣＭＤ／ＡＤ１／ＡＤ２
				GLB_CpuVer(i).Initialize()                              ' バージョン情報
			Next i
			For i = 0 To GLB_CpuVerExtCount    ' 拡張ＣＰＵ
				GLB_CpuVerExt(i).Initialize()                           ' バージョン情報
			Next
			GLB_MotModel.Initialize()  ''機種コード

			If Not DefFil.Fil_SerieseCheck(FilTmp) Then
				Exit Function
			End If
			Dim readOk As Boolean : readOk = False
			Dim ComTmp2 As Boolean : ComTmp2 = False
			If FIL_CSVLoadName(FilTmp, readOk, ComTmp2, 6) Then
				' The status shows only the text after the last backslash, for example C:\a\b.obj5
				' gives b.obj5.
				FrmBlockEditor.SetParameterStatus(BlkSet.toFile, FilTmp.Substring(FilTmp.LastIndexOf("\") + 1))
				Rtn = True
			Else
				MsgBox(rm.GetString("ReadingFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
			End If

		Catch ex As Exception
			MsgBox(rm.GetString("ReadingFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
		Finally
			' Also runs after the early Exit Function paths, such as a cancelled file dialog,
			' because Rtn is still False there.
			If OptDrv_Enabled = True Or Rtn = False Then
				GLB_CpuVer = CType(TmpVer.Clone, VerType())
				GLB_CpuVerExt = CType(TmpVerExt.Clone, VerTypeExt())
				GLB_MotModel = TmpMotModel.Clone
			End If
		End Try
		OkFile = Rtn
	End Function

	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		LoadOk = False
		Me.Close()
	End Sub

	Private Sub FrmBlkLoad_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		' The flag is True only while this dialog is open.
		DspBlkLoad = False
	End Sub

	Private Sub FrmBlkLoad_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		If Panaterm.WindowState <> FormWindowState.Minimized Then
			' Centres the dialog over Panaterm. Example: Left 100, Width 800 and a dialog 400 wide
			' give Left = 100 + 200 = 300.
			Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
			Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
		End If

		Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
		DspBlkLoad = True

		SetEnabled()
		Activate()
	End Sub

	Private Sub SetEnabled()

		' A nonzero PTM enables the driver option and preselects it. Otherwise the driver option
		' is disabled and the file option is preselected.
		If (PTM <> 0) Then
			Me.OptDrv.Enabled = True
			Me.OptDrv.Checked = True
		Else
			Me.OptDrv.Enabled = False
			Me.OptFil.Checked = True
		End If
		CmdOk.Focus()
	End Sub

	Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
		Try
			' The late-bound Enabled check relies on Option Strict Off. Tooltips for disabled
			' controls are cancelled, and any error is ignored.
			If CObj(e.AssociatedWindow).enabled = False Then
				e.Cancel = True
			End If
		Catch ex As Exception
		End Try
	End Sub

	Public Sub ConnectError()
		' Clearing ComOk makes a pending OkDrv, OkDefault or OkFile report failure. The dialog
		' then closes through the cancel path with LoadOk False.
		ComOk = False
		CmdCancel_Click(CmdCancel, Nothing)
	End Sub
End Class
End Namespace

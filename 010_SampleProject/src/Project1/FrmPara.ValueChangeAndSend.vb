' Handles the parameter screen's value changes and their transfer to a connected controller. A
' changed grid row reaches CngPmtVal through SendOne. CngPmtVal re-reads the stored value, writes
' the new one through PMT_SetValue or directly, sends it when online and reads it back. On a
' failed write it restores the old value. Display refresh is deferred to the one-shot TimReDisp
' timer, which RepaintPA arms and which does nothing while StopFlg is set. Initialization and
' parallel-operation flows open their dialogs only after alarm and connection checks.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.DataVisualization
Imports Microsoft.Office.Interop
Imports System.Text
Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Friend Class FrmPara
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで生成されたコード "
#End Region

	Private Sub Parallel_Sub()

		Dim Str As String

		' ComResume is cleared before the dialog so that the check after it only sees a resume
		' state raised during this dialog.
		com.ComResume = False
		Dim FrmParallel As FrmParaParallel = New FrmParaParallel
		Str = FrmParallel.Exec
		FrmParallel.Dispose()

		' Any result text containing "cancel" skips the rest; every other result goes on to the
		' resume check.
		If InStr(Str, "cancel") = 0 Then

			If com.ComResume = True Then

				If GLB_CommType = EnumCommType.usewifi Then
					MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
				Else
					MsgBox(rm.GetString("CommunicationResumeError"))
				End If
			Else

				' The form is disabled while the list dialog is open and enabled again after it is
				' disposed.
				EnabledSwitch(False)

				Dim FrmParaParallelItiran As FrmParaParallelItiran = New FrmParaParallelItiran
				FrmParaParallelItiran.Exec()
				FrmParaParallelItiran.Dispose()

				EnabledSwitch(True)
			End If
		End If

	End Sub

	Private Sub Primal_Check()
		Const MsdParaOK As Integer = 1

		Dim GLB_MsgBoxMsg As String
		Dim Ret As Integer
		Dim com_connect As Boolean
		Dim p_lDataBuf As Integer
		Dim InitializeErr As Boolean

		GLB_MsgBoxMsg = ""


		'てんこ盛り問題の為，アラームのチェックを追加
		If (Not Check_InitializeErr(InitializeErr)) Or InitializeErr Then
			GLB_MsgBoxMsg = rm.GetString("FrmPara_FrmPara_Primal_Check_Msg")
		Else
			If msd_cmd.MSD_ChkInitComp(p_lDataBuf, com_connect) = True Then

				' When the init-complete query succeeds and reports 1 in the data buffer, the
				' message is shown and initialization is blocked.
				If (p_lDataBuf = MsdParaOK) Then
					GLB_MsgBoxMsg = rm.GetString("FrmPara_FrmPara_Primal_Check_Msg")
				End If
			Else
				' A failed query blocks only when it reports no connection; a connected failure
				' still lets Primal_Sub run.
				If com_connect = False Then
					GLB_MsgBoxMsg = rm.GetString("FrmPara_FrmPara_Primal_Check_Msg")
				End If
			End If
		End If

		' An empty message means no check blocked initialization.
		If (GLB_MsgBoxMsg = "") Then
			Primal_Sub()
		Else
			Ret = MsgBox(GLB_MsgBoxMsg, 0)
		End If

	End Sub

	''' <summary>
	''' Returns False when an alarm read fails or the first main/sub alarm is 0x25/0x01; detectErr
	''' is True only when an error matching CheckErrCode is found. Callers must check both values.
	''' </summary>
	Private Function Check_InitializeErr(ByRef detectErr As Boolean) As Boolean

		Dim Result As Boolean = False

		Dim AlmcountSub As Integer

		Dim AlmcountMain As Integer
		Dim Alm As Integer

		Dim com_connect As Boolean
		Dim AlmCnt As Short
		Dim AlmMain As Short

		Dim Index As Integer

		detectErr = False

		Dim byteType As ErrByte = ErrByte.Byte64
		Dim RXErrRes As Boolean = False

		' The width of the alarm read follows the size of the bit definition table: for example, a
		' length of 200 selects Byte32, and 256 or less but over 128 also selects Byte32.
		If (GLB_ErrorBitDefinition.Length > 256) Then
			byteType = ErrByte.Byte64
		ElseIf (GLB_ErrorBitDefinition.Length > 128) Then
			byteType = ErrByte.Byte32
		Else
			byteType = ErrByte.Byte16
		End If

		If byteType = ErrByte.Byte64 Then
			RXErrRes = False
			AlmCnt = 0
			' A failed wide read with RXErrRes set falls back to the next narrower format; without
			' RXErrRes the function returns False.
			If msdZ_cmd.MSDZ_RecvAlmInfoExt64(AlmCnt, RXErrRes) = False Then
				If RXErrRes = False Then
					Exit Function
				Else
					byteType = ErrByte.Byte32
				End If
			End If
		End If

		If byteType = ErrByte.Byte32 Then
			RXErrRes = False
			AlmCnt = 0
			If msdZ_cmd.MSDZ_RecvAlmInfoExt(AlmCnt, RXErrRes) = False Then
				If RXErrRes = False Then
					Exit Function
				Else
					byteType = ErrByte.Byte16
				End If
			End If
		End If

		If byteType = ErrByte.Byte16 Then
			AlmCnt = 0
			If msdZ_cmd.MSDZ_RecvAlmInfo(AlmCnt) = False Then
				Exit Function
			End If
		End If

		' The first main/sub alarm pair alone sets detectErr, and Result stays False.
		If GLB_ErrInfo.AlmMain(0) = &H25S And GLB_ErrInfo.AlmSub(0) = &H1S Then
			detectErr = True

		Else

			AlmcountSub = 7

			' Scans each set bit of every alarm byte; the bit number is byte*8 + bit, so bit 2 of
			' AlmBit(3) checks definition 26. The scan stops at the first match.
			For AlmcountMain = 0 To GLB_ErrInfo.AlmBit.Length - 1
				If (GLB_ErrInfo.AlmBit(AlmcountMain) And &HFF) Then
					For Alm = 0 To AlmcountSub
						If (GLB_ErrInfo.AlmBit(AlmcountMain) >> Alm) And &H1 Then
							Index = AlmcountMain * 8 + Alm
							If CheckErrCode(Index) = True Then
								detectErr = True
								Exit Function
							End If
						End If
					Next Alm
				End If
			Next

			' Result is True only when all alarm data was read and the 0x25/0x01 pair was not the
			' first alarm, whether or not a bit matched.
			Result = True
		End If

		Return Result
	End Function

	''' <summary>
	''' A definition matches only when its No is nonzero and its No/SubNo pair equals 0x25/0x01.
	''' </summary>
	Private Function CheckErrCode(ByVal index As Integer) As Boolean
		Dim Result As Boolean = False

		If (CDbl(GLB_ErrorBitDefinition(index).No) <> 0) Then

			If (CDbl(GLB_ErrorBitDefinition(index).No) = &H25S And CDbl(GLB_ErrorBitDefinition(index).SubNo) = &H01S) Then

				' 37.01「緊急初期化中」，他
				Result = True
			End If

		End If

		Return Result
	End Function

	Private Sub Primal_Sub()

		Dim Str As String

		com.ComResume = False
		Dim FrmPrn As FrmEEPPrn = New FrmEEPPrn
		Str = FrmPrn.Exec
		FrmPrn.Dispose()

		If InStr(Str, "cancel") = 0 Then

			' Writing needs the parameters to be in sync with the controller; otherwise the user
			' only gets an explanation.
			If GLB_ParaSync = False Then
				MsgBox(rm.GetString("FrmPara_FrmPara_UpdCaption_Param_MnuEepromKakiKomi_Click_Mess").ToString, , rm.GetString("WritingEEPROM").ToString)
			Else
				Dim inicom As Boolean = True
				If msd_cmd.MSD_check(inicom, rm.GetString("WritingEEPROM").ToString) = True Then
					'中断状態が解除されていない場合
					If com.ComResume = True Then

						If GLB_CommType = EnumCommType.usewifi Then
							MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
						Else
							MsgBox(rm.GetString("CommunicationResumeError"))
						End If

					Else
						Dim Frm As FrmEEP
						Frm = New FrmEEP
						' GLB_OPT 1 initializes all parameters; any other value initializes only
						' the selected ones.
						If GLB_OPT = 1 Then 'インテリジェント
							Frm.Exec("/USER/初期化/全て", False)
						Else '標準
							Frm.Exec("/USER/初期化/選択分のみ", False)
						End If
						Frm.Dispose()

						' The grid is redrawn through the timer so the values after initialization
						' are shown.
						RepaintPA()
					End If
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' グリッドを再描画するタイマー発生時のイベント
	''' </summary>
	Private Sub TimReDisp_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReDisp.Tick
		' The timer is one-shot: it turns itself off, and RepaintPA turns it back on for the next
		' redraw.
		TimReDisp.Enabled = False

		If (StopFlg = True) Or (LoadFlg = False) Then
			Exit Sub
		End If

		If Me.IsDisposed = True Then
			Exit Sub
		End If

		Try

			Dim Idx As Integer
			For Idx = 0 To dvgData.RowCount - 1

				Dim dgr As DataGridViewRow = dvgData.Rows(Idx)

				Dim IsInputMode As Boolean
				' A cell in edit mode is made read-only while its value is overwritten, and the
				' edit is restored further down.
				If dgr.Cells("dvgCValue").IsInEditMode() = True Then
					dgr.Cells("dvgCValue").ReadOnly = True
					IsInputMode = True
				Else
					IsInputMode = False
				End If

				Try
				' With range-out display off, stored values are scaled directly. With it on, rows
				' with attribute bit 8 are first limited to the row's Min/Max by fRound.
				If cbxRangeOut.Checked = False Then
					'表示倍率がある場合
					If IsNumeric(dgr.Cells("dvgCScale").Value) = True Then
						dgr.Cells("dvgCValue").Value = GetScalingValue(GLB_user_data(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value), dgr.Cells("dvgCScale").Value)
					Else
						'表示倍率がない場合
						dgr.Cells("dvgCValue").Value = Get_CmbItemFromGLB_user_data(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value)
					End If
				Else
					'範囲外表示を許可する場合
					If IsNumeric(dgr.Cells("dvgCScale").Value) = True Then
						If pmt_Renamed.PMT_ChkAtr(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value, 8) = True Then
							dgr.Cells("dvgCValue").Value = GetScalingValue(uty.fRound(GLB_user_data(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value), dgr.Cells("dvgCMin").Value, dgr.Cells("dvgCMax").Value), dgr.Cells("dvgCScale").Value)
						Else
							dgr.Cells("dvgCValue").Value = GetScalingValue(GLB_user_data(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value), dgr.Cells("dvgCScale").Value)
						End If
					Else
						'表示倍率がない場合
						dgr.Cells("dvgCValue").Value = Get_CmbItemFromGLB_user_data(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value)
					End If
				End If
				Catch
				End Try
				' The front-protect column mirrors attribute bit 1 of the parameter.
				dgr.Cells("dvgCFrontProtect").Value = pmt_Renamed.PMT_ChkAtr(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value, 1)

				If (dgr.Cells("dvgCValue").ReadOnly = True) Then

					If (IsInputMode = True) Then

						' GridPoolData keeps the raw value of the cell that was being edited;
						' CngPmtVal uses it as the current value when offline.
						GridPoolData = GLB_user_data(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value)

						dgr.Cells("dvgCValue").ReadOnly = False
					End If
				End If

			Next Idx

			dvgData.Refresh()
		Catch ex As Exception

		Finally
			' The Finally block re-enables a grid that was disabled and reselects EnterRow, but
			' only when EnterRow is a valid row index.
			If ((dvgData.Enabled = False) And (dvgData.RowCount > EnterRow) And (EnterRow >= 0)) Then
				dvgData.Enabled = True
				dvgData.Rows(EnterRow).Selected = True
				SelectSet()
				dvgData.Focus()
			End If
			EnabledSwitch(True)
		End Try

	End Sub

	''' <summary>
	''' パラメータの再描画
	''' </summary>
	Private Sub RepaintPA()
		If (Me.IsDisposed = True) Then
			Exit Sub
		End If

		' Only arms the timer; the redraw happens on its next tick, and only if StopFlg is clear
		' by then.
		TimReDisp.Enabled = True	'ディスプレイのリフレッシュ
	End Sub

	Private Sub CmdUpdVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdUpdVal.Click
		CmdUpdVal.Enabled = False

		' StopFlg makes the redraw timer skip its work while the value is being sent.
		StopFlg = True

		'変化のある項目に対して表示＆コマンド送信処理を行う
		SendOne(Cursor_Renamed)

		'前の状態に戻す
		SetFocusPA(Cursor_Renamed)
		' Clears the flag before arming the timer, so the timer's next tick redraws the grid.
		StopFlg = False
		RepaintPA()
	End Sub

	''' <summary>
	''' パラメータ値の更新
	''' </summary>
	''' <param name="pag">クリックされたパラメータのページ番号</param>
	''' <param name="Cur">クリックされたパラメータのオフセット番号</param>
	''' <param name="V">値</param>
	Private Sub CngPmtVal(ByRef pag As Object, ByRef Cur As Object, ByRef V As Object)

		Dim io As Short ' パラメータ配列のインデックス
		Dim jo As Short ' パラメータ配列のインデックス
		Dim ko As Integer ' 変更前の値

		' Only the low byte is used as an index; for example, a page of 258 becomes 2.
		io = pag And &HFFS
		jo = Cur And &HFFS

		Dim GetMode As Boolean

		' User levels of 2 and above get GetMode True; only those users can write parameters with
		' attribute bit 8.
		If GLB_UserLevel >= 2 Then
			GetMode = True
		Else
			GetMode = False
		End If

		' The current value is refreshed first: online it is read from the driver, and offline the
		' pooled grid value is used. The comparison with V then runs against that value.
		If GLB_ParaSource = EnumParaSource.psdriver Then
			If GLB_Port <> 0 Then

				If PMT_ChkAtr(io, jo, 8) = True Then
					MSDA_RecvOneSysPara(io, jo)

				Else

					MSDA_RecvOneGpPara(io, jo, GetMode)
				End If
			Else
				'オフラインの時，詳細を開いた際に値を再更新
				GLB_user_data(io, jo) = GridPoolData

			End If
		Else
			'オフラインの時，詳細を開いた際に値を再更新
			GLB_user_data(io, jo) = GridPoolData

		End If

		If Not GLB_user_data(io, jo) = V Then

			' ko holds the value before the change so a failed send or check can restore it.
			ko = GLB_user_data(io, jo)
			' 384 is the sum of attribute bits 128 and 256; a parameter with either bit set is not
			' written.
			If Not PMT_ChkAtr(io, jo, 384) Then
				If PMT_ChkAtr(io, jo, 8) = True Then
					If GetMode Then
						Void = PMT_SetValue(io, jo, CDbl(V))
						If GLB_ParaSource = EnumParaSource.psdriver Then
							If GLB_Port <> 0 Then
								working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
								If msd_cmd.MSD_check(True, rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) = True Then
									If MSDA_SendOneSysPara(io, jo) = True Then
										working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
										' After a successful send the value is read back, so the
										' grid shows what the controller holds. Bit 16 starts the
										' timer that shows a message about taking effect after
										' reboot.
										MSDA_RecvOneSysPara(io, jo) '書き込み後値を読み直す
										If PMT_ChkAtr(io, jo, 16) Then TimShowValidAfterBoot.Enabled = True
										working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
									Else
										GLB_user_data(io, jo) = ko '元に戻す
										working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
									End If
								Else
									GLB_user_data(io, jo) = ko '元に戻す
									working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
								End If
							End If
						Else
							' Offline changes to bit-8 parameters mark the system parameters as
							' out of sync instead of sending them.
							GLB_ParaSyncSys = False
						End If
					End If
				Else

					' Unless range-out is allowed and the program is offline, writes go through
					' PMT_SetValue.
					If cbxRangeOut.Checked = False Or (GLB_ParaSource = EnumParaSource.psdriver And GLB_Port <> 0) Then
						'制約無しチェックを外しているか，ドライバーをオンライン接続している場合は制約有り書き込み方式に変更
						Void = PMT_SetValue(io, jo, CDbl(V))
					Else
						'制約無しの方式を用いて書き込む
						GLB_user_data(io, jo) = CDbl(V)
					End If


					If GLB_ParaSource = EnumParaSource.psdriver Then
						If GLB_Port <> 0 Then
							working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
							If msd_cmd.MSD_check(True, rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString()) = True Then
								If MSDA_SendOneGpPara(io, jo, GetMode) = True Then

									working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
									MSDA_RecvOneGpPara(io, jo, GetMode)

									If PMT_ChkAtr(io, jo, 16) Then TimShowValidAfterBoot.Enabled = True
									working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
								Else
									GLB_user_data(io, jo) = ko
									working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
								End If
							Else
								GLB_user_data(io, jo) = ko
								working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
							End If
						End If
					Else
						GLB_ParaSync = False
					End If
				End If
			End If

			' Only the first selected row is updated, and then the loop ends.
			Dim SelectedIndex As Integer
			For SelectedIndex = 0 To dvgData.RowCount - 1
				'選択されている行のグリッドを更新
				Dim dgr As DataGridViewRow = dvgData.Rows(SelectedIndex)

				If dgr.Selected = True Then
					If cbxRangeOut.Checked = False Then
						GridData(SelectedIndex).Value = uty.fRound(GLB_user_data(io, jo), dgr.Cells("dvgCMin").Value, dgr.Cells("dvgCMax").Value)
						If IsNumeric(dgr.Cells("dvgCScale").Value) = True Then
							dgr.Cells("dvgCValue").Value = GetScalingValue(uty.fRound(GLB_user_data(io, jo), dgr.Cells("dvgCMin").Value, dgr.Cells("dvgCMax").Value), dgr.Cells("dvgCScale").Value)
						Else
							dgr.Cells("dvgCValue").Value = Get_CmbItemFromGLB_user_data(io, jo)
						End If
					Else
						If PMT_ChkAtr(dgr.Cells("dvgCAssortment").Value, dgr.Cells("dvgCNo").Value, 8) = True Then
							GridData(SelectedIndex).Value = uty.fRound(GLB_user_data(io, jo), dgr.Cells("dvgCMin").Value, dgr.Cells("dvgCMax").Value)
							If IsNumeric(dgr.Cells("dvgCScale").Value) = True Then
								dgr.Cells("dvgCValue").Value = GetScalingValue(uty.fRound(GLB_user_data(io, jo), dgr.Cells("dvgCMin").Value, dgr.Cells("dvgCMax").Value), dgr.Cells("dvgCScale").Value)
							Else
								dgr.Cells("dvgCValue").Value = Get_CmbItemFromGLB_user_data(io, jo)
							End If
						Else
							' With range-out on and no bit 8, the stored value is clamped to the
							' Int32 range and written back before display, so 3e9 becomes
							' 2147483647.
							V = GLB_user_data(io, jo)
							If V > Integer.MaxValue Then
								V = Integer.MaxValue
							End If
							If V < -2147483648 Then
								V = -2147483648
							End If
							GLB_user_data(io, jo) = CDbl(V)
							GridData(SelectedIndex).Value = GLB_user_data(io, jo)
							If IsNumeric(dgr.Cells("dvgCScale").Value) = True Then
								dgr.Cells("dvgCValue").Value = GetScalingValue(GLB_user_data(io, jo), dgr.Cells("dvgCScale").Value)
							Else
								dgr.Cells("dvgCValue").Value = Get_CmbItemFromGLB_user_data(io, jo)
							End If
						End If
					End If
					Exit For
				End If
			Next SelectedIndex
		End If

	End Sub

	''' <summary>
	''' 前面保護の値変更
	''' </summary>
	''' <param name="pag">パラメータのページ番号</param>
	''' <param name="Cur">パラメータのオフセット番号</param>
	''' <param name="V">値(1:前面保護ON，0:前面保護OFF)</param>
	Private Sub CngFrontProtect(ByRef pag As Object, ByRef Cur As Object, ByRef V As Object)
		Dim i As Integer
		Dim ko As Short ' 変更前の値

		' The two indexes are joined into one absolute number; for example, page 2, offset 5 gives
		' 517, and i \ 256 and i Mod 256 split it again.
		i = (pag * 256) + Cur '前面保護GLB_Paramenuから該当項目のattrbを取得する為，インデックス番号(セクションから絶対番号)を計算

		If GLB_ParaSource = EnumParaSource.psdriver Then
			If GLB_Port <> 0 Then
				' Online, the current protect state is read first so the no-change check uses the
				' controller's value.
				MSDZ_RecvOneFrontProtect(i)
			End If
		End If

		' Nothing is done when bit 1 already equals V.
		If PMT_ChkAtr(i, 1) = V Then
			Exit Sub
		End If


		ko = GLB_ParaMenu(i \ 256, i Mod 256).Attrib

		Dim execFlag As Boolean = False

		' Only parameters without bits 128 and 256 can be changed. Bit-8 parameters also need user
		' level 2 or above.
		If (Not PMT_ChkAtr(i, 128)) And (Not PMT_ChkAtr(i, 256)) Then 'ユーザーが編集可能なパラメータ
			If PMT_ChkAtr(i, 8) = True Then
				If GLB_UserLevel >= 2 Then
					execFlag = True
				End If
			Else
				'上記以外(ユーザー設定)
				execFlag = True
			End If
		End If

		If execFlag = True Then

			If GLB_ParaSource = EnumParaSource.psdriver Then
				If GLB_Port <> 0 Then
					working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)

					If msd_cmd.MSD_check(True, rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) = True Then
						If msdz_cmd.MSDZ_SendOneFrontProtect(i, V) = True Then
							working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
							MSDZ_RecvOneFrontProtect(i)
							working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
						Else
							GLB_ParaMenu(i \ 256, i Mod 256).Attrib = ko '元に戻す
							working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
						End If
					Else
						GLB_ParaMenu(i \ 256, i Mod 256).Attrib = ko '元に戻す
						working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
					End If
				End If
			Else
				' Offline, only bit 1 of the attribute is set or cleared, and the system
				' parameters are marked out of sync.
				If CBool(V) Then
					GLB_ParaMenu(i \ 256, i Mod 256).Attrib = GLB_ParaMenu(i \ 256, i Mod 256).Attrib Or 1S
				Else
					GLB_ParaMenu(i \ 256, i Mod 256).Attrib = GLB_ParaMenu(i \ 256, i Mod 256).Attrib And (Not 1S)
				End If
				GLB_ParaSyncSys = False
			End If
		End If
	End Sub

	''' <summary>
	''' 最後に選択されているパラメータをコントローラに送信する
	''' </summary>
	''' <param name="Index"></param>
	Private Sub SendOne(ByRef Index As Short)
		'選択行の取得
		Dim SelectedIndex As Integer
		' -1 stands for no selection and ends the method early.
		Dim SelectedNum As Integer = -1

		For SelectedIndex = 0 To dvgData.RowCount - 1
			If dvgData.Rows(SelectedIndex).Selected = True Then
				SelectedNum = SelectedIndex
				Exit For
			End If
		Next SelectedIndex

		'行が一つも選択されていない場合
		If SelectedNum = -1 Then
			Exit Sub
		End If
		' Scaled rows convert the displayed number back to a raw value with GetTruthValue, and a
		' non-numeric entry is not sent. Unscaled rows map the displayed item back to its stored
		' value.
		If IsNumeric(dvgData.Rows(SelectedIndex).Cells("dvgCScale").Value) = True Then
			If IsNumeric(dvgData.Rows(SelectedIndex).Cells("dvgCValue").Value) = True Then
				CngPmtVal(dvgData.Rows(SelectedIndex).Cells("dvgCAssortment").Value, dvgData.Rows(SelectedIndex).Cells("dvgCNo").Value, GetTruthValue(CDbl(dvgData.Rows(SelectedIndex).Cells("dvgCValue").Value), dvgData.Rows(SelectedIndex).Cells("dvgCScale").Value))
			End If
		Else
			CngPmtVal(dvgData.Rows(SelectedIndex).Cells("dvgCAssortment").Value, dvgData.Rows(SelectedIndex).Cells("dvgCNo").Value, Get_GLB_user_dataFromCmbItem(dvgData.Rows(SelectedIndex).Cells("dvgCAssortment").Value, dvgData.Rows(SelectedIndex).Cells("dvgCNo").Value, dvgData.Rows(SelectedIndex).Cells("dvgCValue").Value))
		End If
	End Sub

	''' <summary>
	''' 軸情報の更新
	''' </summary>
	Public Sub UpdAxis()
		' The source is switched to the driver before the repaint and the full grid rebuild.
		Pmt_SetStat(EnumParaSource.psdriver, "", "")
		RepaintPA()
		GetGridData(True, False, -1)
	End Sub

	''' <summary>
	''' パラメータ保護に触れずパラメータの読込(comp)
	''' </summary>
	''' <param name="Title"></param>
	Public Sub UpdOnePara(ByRef Title As String)
		Dim PramReception As Boolean = True

		' When the data comes from a file, the user is asked whether to receive from the driver. A
		' resume state raised during that prompt stops the update.
		If Not (GLB_ParaSource = EnumParaSource.psdriver) Then
			com.ComResume = False
			If UTY_Sure(rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_Eliminate"), rm.GetString("ParameterReception")) = False Then
				PramReception = False
			Else
				If com.ComResume = True Then
					Exit Sub
				End If
			End If

			If PramReception = True Then
				PrmZyuShin(True)
				PMT_SetUserUse(True)
				Pmt_SetStat(EnumParaSource.psdriver, "", "")
			Else
				' If the user declines, the source stays a file under the given title.
				Pmt_SetStat(EnumParaSource.PSfile, Title, GLB_UserDataStatFile)
			End If

		End If

		RepaintPA()

		GetGridData(True, False, -1) '再読み込み
	End Sub

	''' <summary>
	''' 以前選択されていたパラメータのカーソル再開(idx)
	''' </summary>
	''' <param name="idx"></param>
	Private Sub SetFocusPA(ByRef idx As Short)

	End Sub

	''' <summary>
	''' 通信が確立出来ない時の処理
	''' </summary>
	Public Sub ConnectError()
	End Sub

	''' <summary>
	''' 通信が回復する時の処理
	''' </summary>
	Public Sub ConnectResume()

	End Sub

	''' <summary>
	''' RS232通信の不良
	''' </summary>
	Public Sub ConnectEnd()
		' Range-out locking is released and the checkbox handler runs again so its effect is
		' applied to all parameters. After that the source becomes a file.
		ComError = True '通信エラーフラグを立てる

		'範囲チェックロックを解除する
		GLB_RangeOut_LOCK = False
		'すべてのパラメータに適用されます
		cbxRangeOut_CheckedChanged(cbxRangeOut, New System.EventArgs())

		pmt_Renamed.PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID").ToString(), GLB_UserDataStatFile)
	End Sub

	Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
		' Only starts the capture timer; the screen capture happens on its tick.
		TimScrCap.Enabled = True
	End Sub

	''' <summary>
	''' テーマ選択が変更された時
	''' </summary>
	Private Sub cmbTheme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTheme.SelectedIndexChanged
		' StopFlg keeps this handler from running again while it rebuilds the grid, and keeps the
		' redraw timer idle.
		If (StopFlg = True) Then
			Exit Sub
		End If

		StopFlg = True

		'コンボボックスに画面の変更を行う
		If SetNode() = False Then
			'更新
			GetGridData(False, False, -1)
		Else
			' 作成（書き起こし）
			GetGridData(True, False, -1)
		End If

		' With an empty grid the flag is cleared and the method returns before any row is
		' selected.
		If dvgData.RowCount = 0 Then
			StopFlg = False
			Exit Sub
		End If
		Dim IsSelected As Boolean = False

		' All rows are deselected, then only the first row is selected, so SendOne and CngPmtVal
		' act on that row.
		For Idx = 0 To dvgData.RowCount - 1
			dvgData.Rows(Idx).Selected = IsSelected
		Next
		dvgData.Rows(0).Selected = True
		dvgData.Refresh()
		trvFile.Focus()

		StopFlg = False
	End Sub

End Class
End Namespace

' Handles the parameter form's commands to reset parameters to defaults, receive them from the
' device, send user or system ranges back to it, edit a value bit by bit, and write to EEPROM when
' the form closes. Each menu or toolbar handler guards against re-entry with a static flag,
' disables the UI through EnabledSwitch, runs the MSD_* communication calls, then refreshes the
' grid with RepaintPA or GetGridData. The send routines set GLB_ParaSync and GLB_ParaSyncSys from
' ComError. EnabledSwitch reads those flags to gate the EEPROM commands, and FormClosed reads them
' to choose which implicit EEPROM write to run.
Imports Project1.Glb0
Imports Project1.GLB15
Imports Project1.com
Imports Project1.uty
Imports Project1.msd_cmd
Imports Project1.pmt_Renamed
Imports Project1.CsvFil
Imports Project1.DefFil

Namespace Project1
Partial Friend Class FrmPara
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' ComResume is cleared before the confirmation dialog, so a true value afterwards means it was
	''' set during the confirmation step; the reset is then abandoned with a message that depends on
	''' whether the link is Wi-Fi.
	''' </summary>
	Public Sub MnuPrmKiTeiChi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmKiTeiChi.Click
		ComResume = False
		If Not UTY_Sure(rm.GetString("FrmPara_FrmPara_MnuPrmKiTeiChi_Click_Eliminate").ToString, "よろしいですか？") Then
			Exit Sub
		End If
		If ComResume = True Then
			If GLB_CommType = EnumCommType.usewifi Then
				MsgBox(rm.GetString("CommunicationResumeError_Wifi")) '再接続処理が行われたため、Wi-Fi設定が初期化されました。
				Exit Sub
			Else
				
				MsgBox(rm.GetString("CommunicationResumeError")) '再接続処理が行われたため、通信設定が初期化されました。
				Exit Sub
			End If
		End If
		PrmKiTeiChi()
	End Sub
	
	''' <summary>
	''' Snapshots the CPU version tables and motor model, blanks them, and fills them from the
	''' device (when a port is open) or from the offline file via CSV_GetMasterData. The snapshot is
	''' put back whenever the device path was used or the file read failed. Any exit, including Exit
	''' Sub inside Try, still runs Finally, which re-enables the UI and reloads the grid.
	''' </summary>
	Private Sub PrmKiTeiChi()
		'パラメータ設定を既定値に戻す
		Try
            CmdUpdVal.Enabled = False '全体更新
            dvgData.Enabled = False '前半のグリッドは操作不能に（押されそうだから）
            Call EnabledSwitch(False)

            Dim fRead, fParaFile, fByPass As Boolean
			' Copies are taken so every failure branch below can restore the globals exactly as
			' they were before the reset.
			Dim bakCpuVer() As VerType = CType(GLB_CpuVer.Clone, VerType())
			Dim bakCpuVerExt() As VerTypeExt = CType(GLB_CpuVerExt.Clone, VerTypeExt())
			Dim bakmoter As MotType = GLB_MotModel.Clone

			' Only entries 0 through 2 are blanked here; the extended table is blanked through
			' GLB_CpuVerExtCount inclusive.
			For I As Integer = 0 To 2                       'その時対象となる最大サイズにＣＰＵの内容を一時保存
				GLB_CpuVer(I).Initialize()
			Next
			For I As Integer = 0 To GLB_CpuVerExtCount
				GLB_CpuVerExt(I).Initialize()
			Next
			GLB_MotModel.Initialize()                       '初期コードは実機読み込みの前に入れておく

			' A nonzero GLB_Port selects the device path. PrmZyuShin(False) leaves the grid and
			' CmdUpdVal enabled state alone, since this routine already disabled them.
			If GLB_Port <> 0 Then
                If PrmZyuShin(False) = False Then        '実機のデータを読む
					GLB_CpuVer = CType(bakCpuVer.Clone, VerType())
					GLB_CpuVerExt = CType(bakCpuVerExt.Clone, VerTypeExt())
					GLB_MotModel = bakmoter.Clone
					' Exit Sub here still runs the Finally block, so the controls disabled above
					' are turned back on.
					Exit Sub
				End If
				' Example: a successful device read gives fByPass=True, fRead=False and
				' fParaFile=True. The CSV call then does not read the file, and the snapshot is
				' restored afterwards even if that call succeeds.
				fByPass = True  '最終手段のファイル読み込みでも上手くいかない場合を考慮してONにしておく
				fRead = False   '実機から読むからfalse
				fParaFile = True
			Else
				fByPass = False  'Offlineファイルから読むからfalse
				fRead = True   'ファイルから読むからtrue
				' Offline path. fParaFile is the last argument to CSV_GetMasterData and is False
				' only when communication is set to notuse.
				If GLB_CommType = EnumCommType.notuse Then
					fParaFile = False '実機データ無し扱い
				Else
					fParaFile = True
				End If
			End If

			' fRead is passed in two argument positions. The return value replaces fParaFile, and
			' False means the master data could not be obtained.
			fParaFile = CsvFil.CSV_GetMasterData(fRead, True, 0, fRead, fParaFile)

			' fByPass is True only on the device path, so the version tables and motor model end
			' up as the snapshot there; on the offline path they keep what the file load produced,
			' unless it failed.
			If fByPass = True OrElse fParaFile = False Then '実機読み込み成功もしくはCSVファイルへのアクセスが失敗の場合元に戻す
				GLB_CpuVer = CType(bakCpuVer.Clone, VerType())
				GLB_CpuVerExt = CType(bakCpuVerExt.Clone, VerTypeExt())
				GLB_MotModel = bakmoter.Clone
			End If

			If fParaFile = False Then
				MsgBox(rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Nofile").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadError").ToString)
				Exit Sub
			End If

			' fByPass tells PMT_SetUserUse whether the values came from the device; PMT_SetStat
			' then records the default source.
			Call PMT_SetUserUse(fByPass)
			Call PMT_SetStat(EnumParaSource.PSdefault, "", "")

			' The frame type is checked with alarm only when PTM is False.
			If PTM = False Then
				Call ChkMatchFrameType(GLB_KiSyuMei2, MatchFrameCtrl.Alarm)
			End If
		Catch ex As Exception
			MsgBox(rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Nofile").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadError").ToString)
			Exit Sub
		Finally
            ' A cell still in edit mode is made read-only, and GridPoolData is reloaded from
            ' GLB_user_data for the current row before the grid is rebuilt, so the stale edit
            ' buffer is not applied over the new values.
            If dvgData.IsCurrentCellInEditMode Then
                dvgData.CurrentCell.ReadOnly = True
                GridPoolData = GLB_user_data(dvgData.CurrentRow.Cells("dvgCAssortment").Value, dvgData.CurrentRow.Cells("dvgCNo").Value)
            End If

            Call GetGridData(True, False, -1)
            CmdUpdVal.Enabled = True    '全体更新解除
            dvgData.Enabled = True      '操作解除
			Call EnabledSwitch(True)
		End Try
	End Sub
	
	''' <summary>
	''' The static Processing flag drops clicks that arrive while a receive is running. It is
	''' cleared in Finally, so an early Exit Sub cannot leave it stuck.
	''' </summary>
	Public Sub MnuPrmZyuShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmZyuShin.Click
		
		Static Processing As Boolean = False    '処理状態
		
		If Processing Then Exit Sub   '処理中なら抜ける
		
		Processing = True
		
		Try
			
			' When the parameter source is already psdriver, the confirmation and ComResume check
			' are skipped and the receive starts at once.
			If GLB_ParaSource <> EnumParaSource.psdriver Then                       'ドライバ動作中ならそのまま
				ComResume = False
				If Not UTY_Sure(rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_Eliminate"), "よろしいですか？") Then
					Exit Sub
				End If
				If ComResume = True Then
					If GLB_CommType = EnumCommType.usewifi Then
						MsgBox(rm.GetString("CommunicationResumeError_Wifi")) '再接続処理が行われたため、Wi-Fi設定が初期化されました。
						Exit Sub
					Else
						MsgBox(rm.GetString("CommunicationResumeError")) '再接続処理が行われたため、通信設定が初期化されました。
						Exit Sub
					End If
				End If
			End If
			
			Call EnabledSwitch(False)
			' Source and user-use state change only when all three receive ranges succeed. The
			' grid is repainted and reloaded either way, because a partial receive may already
			' have changed values.
			If PrmZyuShin(True) = True Then
				Call PMT_SetUserUse(True)
				Call PMT_SetStat(EnumParaSource.psdriver, "", "")
			End If
			Call RepaintPA()
			Call GetGridData(True, False, -1)
			
		Finally
			Call EnabledSwitch(True)
			Processing = False
		End Try
		
	End Sub
	
	''' <summary>
	''' Receives three ranges in order: 0–15 through MSD_RecvUserPara, 16–31 through
	''' MSD_RecvSystemPara, and 32–76 through either call depending on GLB_UserLevel. A failed range
	''' shows a message but the next range is still attempted. The result is True only when all
	''' three succeed, and an exception returns False. When fData is True, the grid and CmdUpdVal
	''' are disabled for the duration.
	''' </summary>
	Private Function PrmZyuShin(ByVal fData As Boolean) As Boolean
		'パラメータを実軸から受信する
		Dim fSysR1, fUsrR1, fSysR2 As Boolean
        Dim Min, Max As Short
		Dim Msg As String

		Try
			If fData = True Then
				CmdUpdVal.Enabled = False   'Tab全体の更新
				dvgData.Enabled = False          'data_grid_use=false
			End If

			' False is the default, so the MSD_check exit, the exception path, and any partial
			' failure all return False.
			PrmZyuShin = False
			fSysR1 = False

			Msg = rm.GetString("ParameterReception").ToString    'comment(" パラメータ受信中")
			' When MSD_check refuses, the interrupted message is posted, and Finally calls working
			' with an empty string, which leaves that status text in place.
			If MSD_check(True, Msg) = False Then                         '複数スレッド対処
				Msg = rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted").ToString 'comment("中断されました。")
				Call working(Msg, False)                                        'comment ""
				Exit Function
			End If

			Msg = ""
			Call working(Msg, True)                                             'comment ""
			Min = 0
			Max = 15
            fUsrR1 = MSD_RecvUserPara(Min, Max, False, fData)                                 '必要数を入力できるように
            If fUsrR1 = False Then
                MsgBox(rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)  '16bitユーザーパラメータの受信に失敗しました'Comment("パラメータ受信中")
            End If
			Msg = ""
			Call working(Msg, True)                                             'comment ""

			Min = 16
			Max = 31
			fSysR1 = MSD_RecvSystemPara(Min, Max, fData)
			If fSysR1 = False Then
				MsgBox(rm.GetString("bit16SysParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString) '16bitシステムパラメータの受信に失敗しました'Comment("パラメータ受信中")
			End If
			Msg = ""
			Call working(Msg, True)                                         'comment ""

			' Users above level 1 read 32–76 as system parameters; everyone else reads the same
			' range through the user call. A failure in either case shows the user-parameter
			' message below.
			If GLB_UserLevel > 1 Then                    '内部設計ならシステムから
				Min = 32
				Max = 76
				fSysR2 = MSD_RecvSystemPara(Min, Max, fData)
			Else
				Min = 32
				Max = 76
				fSysR2 = MSD_RecvUserPara(Min, Max, False, fData)
			End If
			If fSysR2 = False Then
				MsgBox(rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString) '16bitユーザーパラメータの受信に失敗しました'Comment("パラメータ受信中")
			End If

			If fUsrR1 = True AndAlso fSysR1 = True AndAlso fSysR2 = True Then     '正常終了
				PrmZyuShin = True
			End If

		Catch ex As Exception
			PrmZyuShin = False
		Finally
			Msg = ""
			Call working(Msg, False)                                            'comment ""
			If fData = True Then
				CmdUpdVal.Enabled = True    'Tab全体の更新解除
				dvgData.Enabled = True      '操作解除
			End If
		End Try

	End Function
	
	''' <summary>
	''' The static flag ignores re-clicks until the send finishes. Finally clears it and re-enables
	''' the UI even if the sub-routine throws.
	''' </summary>
	Public Sub MnuSysPrmSouShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSysPrmSouShin.Click
		
		Static PreventReEntryEx As Boolean = False
		If PreventReEntryEx Then Exit Sub
		PreventReEntryEx = True
		
		Try
			Call EnabledSwitch(False) 'All Disabled
			Call MnuSysPrmSouShin_ClickSub()
		Finally
			PreventReEntryEx = False
			Call EnabledSwitch(True) 'All Enabled
		End Try
		
	End Sub
	
	''' <summary>
	''' Runs only when both PMT_ChkExtentSys and PMT_ChkExtentGp pass, and only for user level 2 or
	''' higher. It sends 16–31, reads them back, then sends 32–76 and reads them back. A failed send
	''' is reported, but the following steps still run.
	''' </summary>
	Private Sub MnuSysPrmSouShin_ClickSub()     'システムパラメータ
		Dim Msg As String
		Dim n As Short
		Dim mn As Short
		Dim Max As Short
		
		If PMT_ChkExtentSys() = True AndAlso PMT_ChkExtentGp() = True Then
			If GLB_UserLevel < 2 Then '内部設計権限以下ならエラー
				MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_NeedPass").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Error").ToString) 'comment("内部設計者以上でパスワードを入力して下さい。"),,comment("上書きエラー")
				Exit Sub
			End If

			Msg = ""
			Call working(Msg, True) 'comment ""

			If MSD_check(True, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString) = False Then
				Msg = rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_interrupted").ToString 'comment("中断されました。")
				Call working(Msg, False) 'comment ""
				Exit Sub
			End If
			If MSD_SendSystemPara(16, 31) = False Then
				MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_16BitFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString) 'comment("16bitシステムパラメータの上書きに失敗しました。")
			End If
			' The read-back runs even after a failed send, and its return value is not checked
			' here.
			MSD_RecvSystemPara(16, 31, True)
			If MSD_SendSystemPara(32, 76) = False Then
				MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_GPFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString) 'comment("GP3ゲインシステムパラメータの上書きに失敗しました。")
			End If
			MSD_RecvSystemPara(32, 76, True)

			Msg = ""
			Call working(Msg, False) 'comment

			' ComError is examined only after all four calls. GLB_ParaSyncSys then enables the
			' system EEPROM commands in EnabledSwitch and selects the SYSTEM or ALL write in
			' FormClosed.
			If ComError = True Then
                GLB_ParaSyncSys = False
            Else
                GLB_ParaSyncSys = True
            End If

            Call RepaintPA()

        End If
		
	End Sub
	
	''' <summary>
	''' Same re-entry guard and enable and disable pattern as the system send, around the user send.
	''' </summary>
	Public Sub MnuUsrPrmSouShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuUsrPrmSouShin.Click
		
		Static PreventReEntryEx As Boolean = False
		If PreventReEntryEx Then Exit Sub
		PreventReEntryEx = True
		
		Try
			Call EnabledSwitch(False)
			Call MnuUsrPrmSouShin_ClickSub()
		Finally
			PreventReEntryEx = False
			Call EnabledSwitch(True) 'All Enabled
		End Try
		
	End Sub
	
	''' <summary>
	''' Checking cbxRangeOut skips PMT_ChkExtentUsr entirely. EnabledSwitch allows that box only
	''' when PTM is False. Only range 0–15 is sent and then read back.
	''' </summary>
	Private Sub MnuUsrPrmSouShin_ClickSub()     'ユーザーパラメータ
		Dim Msg As String
		Dim n As Short
		Dim mn As Short
		Dim Max As Short
		
		If cbxRangeOut.Checked = True OrElse PMT_ChkExtentUsr() = True Then

			Msg = ""
			Call working(Msg, True) 'comment ""

			If MSD_check(True, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString) = False Then
				Msg = rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_interrupted").ToString 'comment("中断されました。")
				Call working(Msg, False) 'comment ""
				Exit Sub
			End If
            If MSD_SendUserPara(0, 15) = False Then
                MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString)
            End If
            MSD_RecvUserPara(0, 15, False, True)

            Msg = ""
            Call working(Msg, False) 'comment

            ' GLB_ParaSync drives the user EEPROM commands and the USER or ALL write performed on
            ' close.
            If ComError = True Then
                GLB_ParaSync = False
            Else
                GLB_ParaSync = True
            End If

            Call RepaintPA()

        End If
		
	End Sub
	
	''' <summary>
	''' The first close request sets the flag and proceeds. The flag is never cleared, so every
	''' later close request while the form is still shutting down is cancelled.
	''' </summary>
	Private Sub FrmPara_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Static PreventReEntry As Boolean = False
		If PreventReEntry Then
			e.Cancel = True
			Exit Sub
		End If
		PreventReEntry = True
	End Sub
	
	''' <summary>
	''' Stops all timers first so no tick runs against a closing form. It then writes EEPROM
	''' implicitly according to the sync flags. At level 2 or higher, both flags choose ALL, only
	''' user chooses USER, and only system chooses SYSTEM. Below level 2, only USER is written, and
	''' only when GLB_ParaSync is set.
	''' </summary>
	Private Sub FrmPara_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		Try

			TimReDisp.Enabled = False
			TimScrCap.Enabled = False
			TimDispDataSource.Enabled = False
			TimReShow.Enabled = False
			TimMsgParaNotSend.Enabled = False
            TimShowValidAfterBoot.Enabled = False
			TimReSize.Enabled = False

            dvgData.Enabled = False

            Dim fre As New FrmEEP


			If GLB_UserLevel >= 2 Then
				If GLB_ParaSync And GLB_ParaSyncSys Then 'SysPara&userpara Sended
					fre.Exec("/ALL/暗黙的に書込", True)
				ElseIf GLB_ParaSync And Not GLB_ParaSyncSys Then 'User系のパラメータだけを書込む
					fre.Exec("/USER/暗黙的に書込", False)
				ElseIf Not GLB_ParaSync And GLB_ParaSyncSys Then 'System系のパラメータだけを書込む
					fre.Exec("/SYSTEM/暗黙的に書込", True)
				Else
					'Noop
				End If
			Else
				If GLB_ParaSync = True Then 'Only EEP User Para
					fre.Exec("/USER/暗黙的に書込", False)
				End If
			End If

			fre.Dispose()
			Me.Visible = False

		Catch ex As Exception
			' The UI culture is reset to culture before the exception text is shown.
			System.Threading.Thread.CurrentThread.CurrentUICulture = culture
			MsgBox(ex.ToString)
		End Try

    End Sub

    Private Sub set_para_end_Click()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the first selected row. After Exit For, i still holds that row's index and becomes
    ''' PVT_HexBitCursor. If no row is selected, no stays -1 and nothing happens. The result from
    ''' FrmHexBit is applied later by the TimReShow tick rather than in this handler.
    ''' </summary>
    Public Sub bit_value_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuInputBitValue.Click
        Dim i As Integer
        Dim axe As Integer = -1
        Dim no As Integer = -1
        Dim rtn As Integer
        For i = 0 To dvgData.RowCount - 1
            If dvgData.Rows(i).Selected() Then
                axe = dvgData.Rows(i).Cells("dvgCAssortment").Value
                no = dvgData.Rows(i).Cells("dvgCNo").Value
                Exit For
            End If
        Next i
        If no <> -1 Then
            rtn = FrmHexBit.Exec(axe, no)
            PVT_HexBitValue = rtn : PVT_HexBitCursor = i
            TimReShow.Enabled = True
        End If
    End Sub
    '
    Private Sub TimReShow_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReShow.Tick
        ' One-shot timer, disabled first. With StopFlg held True, it stores PVT_HexBitValue into
        ' GLB_user_data and calls CngPmtVal for the remembered row. It then clears EditBuf,
        ' reloads GridPoolData for the current row, and moves the selection to the value cell.
        Dim axe, no As Integer
        TimReShow.Enabled = False
        StopFlg = True                                                                              '作成したValue値を保存
        axe = dvgData.Rows.Item(PVT_HexBitCursor).Cells("dvgCAssortment").Value
        no = dvgData.Rows.Item(PVT_HexBitCursor).Cells("dvgCNo").Value
        GLB_user_data(axe, no) = PVT_HexBitValue
        Call CngPmtVal(axe, no, PVT_HexBitValue)
        dvgData.Rows(PVT_HexBitCursor).Cells("dvgCMin_Max").Selected = True        '仮反映

        StopFlg = False
        Call RepaintPA()
        '
        EditBuf = ""
        GridPoolData = GLB_user_data(dvgData.CurrentRow.Cells("dvgCAssortment").Value, dvgData.CurrentRow.Cells("dvgCNo").Value)
        dvgData.Rows(PVT_HexBitCursor).Cells("dvgCValue").Selected = True
    End Sub


    ''' <summary>
    ''' Only checks that communication is available and toggles the wait cursor. On success, nothing
    ''' else is done.
    ''' </summary>
    Public Sub PS_load_Click() '*****************ＰＳ読込Webサービス／スレッドまで*******************
        Dim msg As String

        msg = ""
        Call working(msg, True)
        If MSD_check(False, "通信エラー") = False Then             '複数スレッド対処
            MsgBox(rm.GetString("CommunicationFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_PS_load_Click_Read").ToString) '通信エラー
            msg = rm.GetString("FrmPara_FrmPara_PS_load_Click_interrupted").ToString     'comment("中断されました。")
            Call working(msg, False)                                            'comment ""
            Exit Sub
        End If

        msg = ""
        Call working(msg, False) 'comment
    End Sub

    ''' <summary>
    ''' The status bar is updated only for a non-empty message, so callers pass "" just to change
    ''' the cursor.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then Panaterm.UpdStat(msg)
        If SW = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    '2005.04.07 添_E
    Private Sub EnabledSwitch(ByVal SW As Boolean)

        '
        '2005.06.13 add start
        '全部使用禁止にするプロシージャを設ける。parallel 読込処理中 など。
        '2005.06.13 add end
        '
        Static sw_bak As Boolean = True
        ' sw_bak holds the last state applied, so a repeated call with the same value changes
        ' nothing. For example, the EnabledSwitch(True) in a Finally after an early exit is a
        ' no-op if the controls were never disabled.
        Dim bool As Boolean
        '
        If SW <> sw_bak Then
            ' bool is True when PTM is True. Device commands need bool and SW, while cbxRangeOut
            ' needs the opposite. Example: PTM False and SW True enable Read but disable Recv and
            ' enable cbxRangeOut.
            bool = (PTM <> False)
            Read.Enabled = SW
            Write.Enabled = SW
            Comment.Enabled = SW
            Recv.Enabled = bool And SW
            Send.Enabled = bool And SW
            Sends.Enabled = bool And SW
            Print.Enabled = SW
            tbExit.Enabled = SW
            ' The EEPROM buttons also require the matching sync flag, set only after a send
            ' without ComError.
            EEP.Enabled = GLB_ParaSync And SW
            EEPs.Enabled = GLB_ParaSyncSys And SW

            ScreenCap.Enabled = SW
            Parallel.Enabled = SW
            Primal.Enabled = bool And SW
            InputBitValue.Enabled = SW

            MnuPrmHoZon.Enabled = SW
            MnuPrmYomiDashi.Enabled = SW 'read
            MnuPrmKiTeiChi.Enabled = SW


            MnuPrmZyuShin.Enabled = bool And SW
            MnuUsrPrmSouShin.Enabled = bool And SW
            MnuSysPrmSouShin.Enabled = bool And SW

            MnuEepromKakiKomi.Enabled = GLB_ParaSync And SW
            MnuSysEepromKakiKomi.Enabled = GLB_ParaSyncSys And SW

            MnuInSatu.Enabled = SW
            MenuScreen.Enabled = SW
            MnuHenSyuComment.Enabled = SW

            MnuInputBitValue.Enabled = SW

            ' The Panaterm setting menus are only disabled here. Passing True does not re-enable
            ' them.
            If SW = False Then
                Panaterm.MnuSeTtei(0).Enabled = False
                Panaterm.MnuSeTtei(1).Enabled = False
                Panaterm.MnuSeTtei(2).Enabled = False
                Panaterm.MnuSeTtei(3).Enabled = False
                Panaterm.MnuSeTtei(5).Enabled = False
                Panaterm.MnuSeTtei(4).Enabled = False
            End If
            Panaterm.MnuClose.Enabled = SW
            Panaterm.MnuSyuuRyou.Enabled = SW

            cmbTheme.Enabled = SW
            trvFile.Enabled = SW


            dvgData.Enabled = SW

            cbxRangeOut.Enabled = Not bool And SW
            cbxDspDecimal.Enabled = SW
            CmdUpdVal.Enabled = SW        'ユーザーパラメータタブ全体の更新
            '
            sw_bak = SW
        End If
    End Sub

    ''' <summary>
    ''' One-shot timer: it turns itself off and shows the notice once.
    ''' </summary>
    Private Sub TimShowValidAfterBoot_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimShowValidAfterBoot.Tick
        TimShowValidAfterBoot.Enabled = False
        MsgBox(rm.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Title").ToString)     '立ち上げ後に有効化するパラメータの更新を行いました。,,名称(設定)選択による変化のお知らせ
    End Sub
    '
    '2005.05.10 (Wed)
    '
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Read.Click, Write.Click, Comment.Click, Recv.Click, Send.Click, Sends.Click, Print.Click, tbExit.Click, EEP.Click, EEPs.Click, ScreenCap.Click, Parallel.Click, Primal.Click, InputBitValue.Click
        ' First commits the edited text of each selected row and runs dvgData_RowLeave, so a
        ' pending grid edit is saved before the command runs. It then routes by the sender's Name
        ' to the same handler the matching menu item uses.
        Dim r As Integer

        TBar.Refresh()
        For r = 0 To dvgData.RowCount - 1
            If dvgData.Rows(r).Selected() Then
                dvgData.Rows(r).Cells("dvgCValue").Value = dvgData.Rows(r).Cells("dvgCValue").EditedFormattedValue
                Call dvgData_RowLeave(sender, Nothing)
            End If
        Next
        '
        Select Case sender.Name
            Case "Write"
                MnuPrmHoZon_Click(MnuPrmHoZon, New System.EventArgs())

            Case "Read"
                MnuPrmYomiDashi_Click(MnuPrmYomiDashi, New System.EventArgs())

            Case "Recv"
                MnuPrmZyuShin_Click(MnuPrmZyuShin, New System.EventArgs())
            Case "Send"
                MnuUsrPrmSouShin_Click(MnuUsrPrmSouShin, New System.EventArgs())
            Case "Print"
                MnuInSatu_Click(MnuInSatu, New System.EventArgs())


            Case "Sends"
                MnuSysPrmSouShin_Click(MnuSysPrmSouShin, New System.EventArgs())
            Case "EEP"
                MnuEepromKakiKomi_Click(MnuEepromKakiKomi, New System.EventArgs())


            Case "EEPs"
                MnuSysEepromKakiKomi_Click(MnuSysEepromKakiKomi, New System.EventArgs())


            Case "tbExit"
                set_para_end_Click()

            Case "Comment"
                MnuHenSyuComment_Click(MnuHenSyuComment, New System.EventArgs())

            Case "ScreenCap"
                ' The screen capture runs from the TimScrCap tick, not from this click.
                If True Then
                    TimScrCap.Enabled = True
                End If

            Case "Parallel"
                Call Parallel_Sub() 'Parallel処理
            Case "Primal"
                Call Primal_Check()
            Case "InputBitValue"
                Call bit_value_Click(MnuInputBitValue, New System.EventArgs())
        End Select
    End Sub
    '
    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        ' GetScreen receives the form size, position and window state. The size is restored
        ' afterwards in case the capture changed it.
        Dim scrSize As Size
        TimScrCap.Enabled = False
        scrSize = Me.Size
        Call GetScreen(scrSize, Me.Location.Y, Me.Location.X, Me.WindowState)
        Me.Size = scrSize
    End Sub

End Class
End Namespace

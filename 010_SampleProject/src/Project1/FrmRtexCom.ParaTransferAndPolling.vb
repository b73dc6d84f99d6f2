' Handles parameter transfer between this form and the drive, plus the cyclic communication
' measurement. Receive and send split a parameter list into user and system groups with an
' attribute check and move the groups in batches of up to eight entries. Every send ends by
' receiving the same list back. File read and default loading save the global CPU versions and
' motor model, reset them, and restore them when online or on failure. Measurement runs on three
' chained timers: TimPolling steps a state machine on MeasureMode and starts TimReDraw, which
' refreshes the labels and status picture and starts TimMsg to report a detected communication
' error once.
Imports System.Threading
Imports BlockEditor2
Imports Project1.Glb0
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Globalization

Namespace Project1
Partial Friend Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------------------------------------
    'パラメータ既定値
    '---------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub MnuPrmKiTeiChi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) '
        ' Static, so the flag keeps its value across calls of this handler; a run that finds it
        ' set exits at once, and the Finally block clears it.
        Static fExec As Boolean = False
        If fExec Then Exit Sub
        Try
            EnabledSwitch(False)
            ' ComResume is cleared before the confirmation dialog and checked after it. If it
            ' became True meanwhile, the defaults are not loaded and an error matching the
            ' connection type (Wi-Fi or other) is shown instead.
            ComResume = False

            If UTY_Sure(rm.GetString("FrmPara_FrmPara_MnuPrmKiTeiChi_Click_Eliminate").ToString, "よろしいですか？") Then
                If ComResume Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                Else
                    PrmKiTeiChi()
                End If
            End If

        Catch ex As Exception
        Finally
            ' Runs on every exit path, including a declined confirmation or a swallowed exception,
            ' so the controls are always re-enabled.
            EnabledSwitch(True)
            fExec = False
        End Try
    End Sub
    Private Sub MenuScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        ' The capture runs on the next TimScrCap tick, not inside the click handler; the tick
        ' handler disables the timer again, so one click gives one capture.
        TimScrCap.Enabled = True
    End Sub

    '***************************************************************************************************************************************
    '* <メニュー>ファイル			                                                                                                       *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Public Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening

        ' Item states are refreshed each time the File drop-down is about to open, with this form
        ' passed in.
        Panaterm.MnuFilEnable(Me)
    End Sub
    '***************************************************************************************************************************************
    '* <メニュー>クリア			                                                                                                       *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Private Sub MnuHenSyuComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Modal comment dialog, opened with mode 0 and localized caption and button texts, then
        ' disposed once Exec returns.
        Dim FrmComment As New FrmRem

        FrmComment.Exec(CType(0, Short), rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment").ToString, rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send").ToString)

        FrmComment.Dispose()
    End Sub

    '***************************************************************************************************************************************
    '* <メニュー>パラメータ受信			                                                                                                   *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Private Function RcvRTEXPara(ByVal Paras() As Glb0.Para, Optional ByVal fUpdateAll As Boolean = False) As Boolean
        ' Defaults to True. Only a user or system failure reported by RcvRTEXParaSub turns it
        ' False; an interrupted multidrop check or a swallowed exception leaves it True.
        RcvRTEXPara = True

        Try
            Dim RetSts As RetRcvState = RetRcvState.Success

            'マルチドロップ対応
            If MSD_check(True, rm.GetString("ParameterReception").ToString) = False Then
                ' The interruption is only reported, and the receive is skipped entirely.
                MsgBox(rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)
                GoTo Exit_Function
            End If

            ' The returned state is the last failure seen, so a system failure is reported even if
            ' the user group also failed.
            RetSts = RcvRTEXParaSub(Paras, fUpdateAll)

            If RetSts = RetRcvState.ErrUser Then
                MsgBox(rm.GetString("bit16UserParaFailed"), MsgBoxStyle.OkOnly, rm.GetString("ParameterReception"))
                RcvRTEXPara = False
            ElseIf RetSts = RetRcvState.ErrSys Then
                MsgBox(rm.GetString("bit16SysParaFailed"), MsgBoxStyle.OkOnly, rm.GetString("ParameterReception"))
                RcvRTEXPara = False
            End If

Exit_Function:
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Splits Paras into user and system groups. System entries are received in batches of eight as
    ''' soon as each batch fills; user entries are received in one call after the loop. Example: ten
    ''' system entries give one batch of eight inside the loop and a batch of two after it. A failed
    ''' in-loop system batch returns ErrSys at once, without receiving the user group.
    ''' </summary>
    Private Function RcvRTEXParaSub(ByVal Paras() As Glb0.Para, Optional ByVal fUpdateAll As Boolean = False) As RetRcvState
        Dim ret As RetRcvState = RetRcvState.Success

        Try
            Dim i As Integer
            Dim AryUser() As Glb0.Para = Nothing
            Dim UserIndx As Short = -1
            Dim ArySys() As Glb0.Para = Nothing
            Dim SysIndx As Short = -1

            For i = LBound(Paras) To UBound(Paras)
                With Paras(i)
                    ' Entries for which PMT_ChkAtr with attribute 8 is False go to the user group;
                    ' all others go to the system group.
                    If Not PMT_ChkAtr(.assortment, .no, 8) Then
                        '************************************************************
                        ' ユーザパラメータ
                        '************************************************************
                        UserIndx += 1
                        ' The batch array grows by one element per entry, and only the assortment
                        ' and number are copied into it.
                        ReDim Preserve AryUser(UserIndx)

                        AryUser(UserIndx).assortment = Paras(i).assortment
                        AryUser(UserIndx).no = Paras(i).no
                    Else
                        '************************************************************
                        ' システムパラメータ受信
                        '************************************************************
                        SysIndx += 1
                        ReDim Preserve ArySys(SysIndx)

                        ArySys(SysIndx).assortment = Paras(i).assortment
                        ArySys(SysIndx).no = Paras(i).no

                        ' Index 7 means eight system entries are collected. That batch is received
                        ' now and the index is reset to -1, so the next ReDim Preserve shrinks the
                        ' array back to one element and drops the previous batch's entries.
                        If SysIndx = 7 Then
                            If MSDA_RecvSystemPara(ArySys, True) = False Then
                                ret = RetRcvState.ErrSys
                                GoTo ExitFunction
                            Else
                                SysIndx = -1
                            End If
                        End If
                    End If
                End With
            Next

            '************************************************************
            ' ユーザパラメータ受信
            '************************************************************
            If UserIndx > -1 Then
                ' Every user entry is received in this one call, whatever the count; receive does
                ' not split the user group into batches of eight.
                If MSDA_RecvUserPara(AryUser, True) = False Then
                    ret = RetRcvState.ErrUser
                End If
            End If

            ' Receives the leftover partial batch of system entries. SysIndx is -1 when the last
            ' batch was exactly full, e.g. sixteen system entries give two in-loop batches and
            ' nothing here.
            If SysIndx > -1 Then
                If MSDA_RecvSystemPara(ArySys, True) = False Then
                    ' This overwrites an earlier ErrUser, so a system failure takes precedence in
                    ' the result.
                    ret = RetRcvState.ErrSys
                End If
            End If

            ' fUpdateAll acts only on full success: the list's parameters are marked in use and
            ' the display timer is started.
            If ret = RetRcvState.Success Then
                If fUpdateAll Then
                    PMT_SetUserUse(Paras, True)

                    ActiVateTimShowDataSource()
                End If
            End If

ExitFunction:
        Catch ex As Exception
        Finally
            ' Assigned in Finally so a value is returned even after an exception; the result is
            ' then whatever state was reached before the failure.
            RcvRTEXParaSub = ret
        End Try
    End Function
    '***************************************************************************************************************************************
    '* <メニュー>パラメータ送信			                                                                                                   *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Private Function SendRTEXPara(ByVal Paras() As Glb0.Para, Optional ByVal fUpdateAll As Boolean = False) As Object
        ' Declared As Object but always holds a Boolean: True unless the check fails or a batch
        ' send fails.
        SendRTEXPara = True

        Try
            '************************************************************
            ' 書き込み可能判定
            '************************************************************
            If MSD_check(True, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString) = False Then
                ' The interruption is reported through working with False, and the method jumps to
                ' the exit without sending anything.
                working(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_interrupted").ToString, False)
                SendRTEXPara = False
                GoTo Exit_Function
            End If
            '************************************************************
            ' パラメータバッファ初期化
            '************************************************************
            Dim i As Integer
            Dim AryUser() As Glb0.Para = Nothing
            Dim UserIndx As Short = -1
            Dim ArySys() As Glb0.Para = Nothing
            Dim SysIndx As Short = -1

            ' Unlike receive, both groups are sent in batches of eight inside the loop; a failed
            ' batch shows a message and ends the send, leaving later entries unsent.
            For i = LBound(Paras) To UBound(Paras)
                With Paras(i)
                    If Not PMT_ChkAtr(.assortment, .no, 8) Then
                        '************************************************************
                        ' ユーザパラメータ
                        '************************************************************
                        UserIndx += 1
                        ReDim Preserve AryUser(UserIndx)
                        AryUser(UserIndx).assortment = Paras(i).assortment
                        AryUser(UserIndx).no = Paras(i).no

                        ' The eighth user entry completes a batch, which is sent at once; on
                        ' success the index resets so the next ReDim Preserve starts a new
                        ' one-element batch.
                        If UserIndx = 7 Then
                            If MSDA_SendUserPara(AryUser) = False Then
                                MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                                SendRTEXPara = False
                                GoTo Exit_Function
                            Else
                                UserIndx = -1
                            End If
                        End If
                    Else
                        '************************************************************
                        ' システムパラメータ
                        '************************************************************
                        SysIndx += 1
                        ReDim Preserve ArySys(SysIndx)
                        ArySys(SysIndx).assortment = Paras(i).assortment
                        ArySys(SysIndx).no = Paras(i).no

                        If SysIndx = 7 Then
                            If MSDA_SendSystemPara(ArySys) = False Then
                                MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_16BitFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                                SendRTEXPara = False
                                GoTo Exit_Function
                            Else
                                SysIndx = -1
                            End If
                        End If
                    End If
                End With
            Next

            '************************************************************
            ' ユーザパラメータ送信
            '************************************************************
            If UserIndx > -1 Then
                ' Sends the remaining user entries (one to seven); -1 means the last user batch
                ' was exactly full and has already been sent.
                If MSDA_SendUserPara(AryUser) = False Then
                    MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                    SendRTEXPara = False
                    GoTo Exit_Function
                End If
            End If

            If SysIndx > -1 Then
                If MSDA_SendSystemPara(ArySys) = False Then
                    MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_16BitFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                    SendRTEXPara = False
                End If
            End If

Exit_Function:
        Catch ex As Exception
        Finally
            ' Runs after every outcome, including an interrupted check, a failed batch or an
            ' exception, so the same list is always read back after a send attempt. The read's
            ' result is ignored here, and fUpdateAll is passed through to it.
            RcvRTEXParaSub(Paras, fUpdateAll)
        End Try
    End Function
    '***************************************************************************************************************************************
    '* <メニュー>パラメータ書込			                                                                                                   *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Private Sub SaveRTEXPara()
        Try
            '****************************************************************
            ' ファイル名入力
            '****************************************************************
            Dim FileNam As String
            Dim MlangCode As String

            ' ComResume is cleared before each dialog and checked after it, so a communication
            ' resume during file selection or the overwrite confirmation aborts the save.
            ComResume = False '
            FileNam = Fil.FIL_SelectFile("prm", "write", Fil.F_FILTER_PRM)

            ' An empty name means the file dialog was cancelled.
            If FileNam = "" Then Exit Sub
            '
            If ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If
            '上書き確認
            ComResume = False '
            ' A True result from the overwrite check ends the save without writing.
            If DefFil.FIL_SaveYame(FileNam) Then
                Exit Sub
            End If
            If ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If


            '****************************************************************
            ' 書込み
            '****************************************************************
            MlangCode = rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString
            ' working is called with True here and with False after the write to show the progress
            ' message.
            working(MlangCode, True)

            ' When the resource encoding is not UTF-16, the UI culture is switched to en-US for
            ' the write and then set back to culture. The third argument of FIL_SaveDataFile
            ' follows the same split: True in this branch, False in the other.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                'PrmファイルをCffブラグイン方式に変更
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                ' Only names whose last four characters are prm5 are written, e.g. a.prm5; any
                ' other extension skips the write but still reports completion.
                MlangCode = Microsoft.VisualBasic.Right(FileNam, 4)
                If MlangCode = "prm5" Then Void = CsvFil.FIL_SaveDataFile(FileNam, "Data", True, 0)
                Thread.CurrentThread.CurrentUICulture = culture
            Else
                MlangCode = Microsoft.VisualBasic.Right(FileNam, 4)
                If MlangCode = "prm5" Then Void = CsvFil.FIL_SaveDataFile(FileNam, "Data", False, 0)
            End If

            MlangCode = rm.GetString("FileWritingCompleted").ToString '"ファイル書込完了"
            working(MlangCode, False)
        Catch ex As Exception
            ' The culture may have been switched before the failure, so it is restored here as
            ' well before the exception text is shown.
            Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
        End Try
    End Sub
    '***************************************************************************************************************************************
    '* <メニュー>パラメータ読出			                                                                                                   *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Private Sub ReadRTEXPara()
        Try
            '****************************************************************
            ' ファイル選択
            '****************************************************************
            Dim FileNam As String
            Dim fRtn As Boolean

            '---------------------------------------------------------------------------------------------
            'RE-Export機能を使用する機種では、テーブル内容を空にしておく
            '---------------------------------------------------------------------------------------------
            Dim cpuver() As VerType = CType(GLB_CpuVer.Clone, VerType())
            Dim cpuverext() As VerTypeExt = CType(GLB_CpuVerExt.Clone, VerTypeExt())
            Dim dMot As MotType = GLB_MotModel.Clone
            Dim FrmSel As New FrmPrmSel

            FileNam = FrmSel.Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
            FrmSel.Dispose()

            ' On cancel nothing has been reset yet, so restoring the clones only reassigns equal
            ' copies.
            If FileNam = "" Then
                GLB_CpuVer = CType(cpuver.Clone, VerType())
                GLB_CpuVerExt = CType(cpuverext.Clone, VerTypeExt())
                GLB_MotModel = dMot.Clone
                Exit Sub
            End If

            ' Three CPU version slots (0 to 2) are reset, and the extended slots from 0 through
            ' GLB_CpuVerExtCount inclusive.
            For i As Integer = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next
            For i As Integer = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next
            GLB_MotModel.Initialize()
            GLB_RangeOut = False
            '****************************************************************
            ' パラメータ読込
            '****************************************************************
            If fOnline Then
                ' Online, the master data comes from the connected drive; offline it comes from
                ' the master CSV. Either failure skips the file load.
                fRtn = msd_cmd.MSD_RecvPara(False)
            Else
                fRtn = CSV_GetMasterData(True, False, 0, True, False)
            End If

            ' The file is loaded only after master data was obtained, so a failed read skips the
            ' load.
            If fRtn Then fRtn = PMT_Load_Para(FileNam, GLB_Model, True, False)

            ' Online, or after a failed read or load, the saved versions and motor model are restored.
            ' Only a successful offline load keeps the versions taken from the file.
            If fOnline Or (fRtn = False) Then
                GLB_CpuVer = CType(cpuver.Clone, VerType())
                GLB_CpuVerExt = CType(cpuverext.Clone, VerTypeExt())
                GLB_MotModel = dMot.Clone
                GLB_RangeOut = False
            End If
            If fRtn = True Then
                ' Use flags are set only after a successful load, with the online state passed in.
                PMT_SetUserUse(fOnline)
            End If
        Catch ex As Exception
        Finally
            ' Runs on every exit, including a cancelled dialog, so the data display timer is
            ' always restarted.
            ActiVateTimShowDataSource()
        End Try
    End Sub
    Public Sub WriteToEEP()
        ' The EEPROM write runs only if the multidrop check passes; controls stay disabled while
        ' FrmEEP runs.
        If MSD_check(True, rm.GetString("WritingEEPROM").ToString) Then
            EnabledSwitch(False)
            Dim f As New FrmEEP
            f.Exec_Indv("/明示的に書込", GLB_RTEX_Para)               'システムパラメータのEEPROM書込
            f.Dispose()

            EnabledSwitch(True)
        End If
    End Sub

    '***************************************************************************************************************************************
    '* <メニュー>パラメータ既定値			                                                                                               *
    '--------------------------------------------------------------------------------------------------------------------------------------*
    Private Sub PrmKiTeiChi()
        Try
            '------------------------------------------------------------------------------------------------
            ' 既定値読込
            '------------------------------------------------------------------------------------------------
            Dim flgMot As Boolean
            Dim flgRemote As Boolean
            Dim blnRtn As Boolean
            ' Clones of the versions and motor model are kept so they can be restored after the
            ' defaults are read, following the same rules as file reading.
            Dim cpuver() As VerType = CType(GLB_CpuVer.Clone, VerType())
            Dim cpuverext() As VerTypeExt = CType(GLB_CpuVerExt.Clone, VerTypeExt())
            Dim dMot As MotType = GLB_MotModel.Clone
            For i As Integer = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next
            For i As Integer = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next
            GLB_MotModel.Initialize()
            GLB_RangeOut = False

            ' Online, the drive's parameters are read first; a failed read restores the clones and
            ' exits, and the Finally block still redraws. Online uses flgMot False and flgRemote
            ' True; offline uses flgMot True, with flgRemote set only when a communication type is
            ' in use.
            If fOnline Then
                If msd_cmd.MSD_RecvPara(False) = False Then
                    GLB_CpuVer = CType(cpuver.Clone, VerType())
                    GLB_CpuVerExt = CType(cpuverext.Clone, VerTypeExt())
                    GLB_MotModel = dMot.Clone
                    Exit Sub
                End If
                flgMot = False
                flgRemote = True
            Else
                flgMot = True
                If GLB_CommType = EnumCommType.notuse Then
                    flgRemote = False
                Else
                    flgRemote = True
                End If
            End If
            ' flgMot is passed as both the first and the fourth flag, so both follow the online
            ' state.
            blnRtn = CSV_GetMasterData(flgMot, True, 0, flgMot, flgRemote)

            ' Same restore rule as file reading: online, or after a failed read, the saved
            ' versions and motor model come back; only an offline success keeps the values just
            ' read.
            If fOnline Or (blnRtn = False) Then
                GLB_CpuVer = CType(cpuver.Clone, VerType())
                GLB_CpuVerExt = CType(cpuverext.Clone, VerTypeExt())
                GLB_MotModel = dMot.Clone
                GLB_RangeOut = False
            End If
            If blnRtn = False Then
                MsgBox(rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Nofile").ToString, , rm.GetString("ReadError").ToString)
                Exit Sub
            End If

            PMT_SetUserUse(fOnline)
            ' The frame type check, in alarm mode, runs only when com.PTM is 0.
            If com.PTM = 0 Then DefFil.ChkMatchFrameType(GLB_KiSyuMei2, MatchFrameCtrl.Alarm)
        Catch ex As Exception
        Finally
            ' Runs on every exit, including the early returns, so the screen is always redrawn.
            ActivateTimReDisp()
        End Try
    End Sub
    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Write.Click, Recv.Click, Send.Click, tbExit.Click, EEP.Click, ScreenCap.Click, Mesure.Click, Off.Click
        ' Dispatches on the sender's Name string, which must match exactly. Read and Comment have
        ' no action here.
        Select Case sender.Name
            Case "Read"
            Case "Write"
                MnuPrmHoZon_Click(MnuPrmHoZon, New System.EventArgs)
            Case "Comment"
            Case "Recv"
                MnuPrmZyuShin_Click(MnuPrmZyuShin, New System.EventArgs)
            Case "Send"
                MnuPrmSouShin_Click(MnuPrmSouShin, New System.EventArgs)
            Case "tbExit"
                Me.Close()
            Case "EEP"
                MnuEepromKakiKomi_Click(MnuEepromKakiKomi, New System.EventArgs)
            Case "ScreenCap"
                TimScrCap.Enabled = True
            Case "Mesure"
                StartMeasure()
            Case "Off"
                StopMeasure()
        End Select
    End Sub

    Private Sub TimScrCap_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        ' Disabled first so each enabling of the timer gives exactly one capture.
        TimScrCap.Enabled = False

        ' The form's size, position and window state are passed so the capture covers this window.
        GLB15.GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)

    End Sub


    Private Sub ActivateTimPolling()
        ' All three Activate helpers start their timer only while the cycle tab page is present
        ' and the timer is not already running.
        If Me.TabRTEX.TabPages.Contains(Me.tpCycle) And Not TimPolling.Enabled Then
            TimPolling.Enabled = True
        End If
    End Sub
    Private Sub ActivateTimReDraw()
        If Me.TabRTEX.TabPages.Contains(Me.tpCycle) And Not TimReDraw.Enabled Then
            TimReDraw.Enabled = True
        End If
    End Sub
    Private Sub ActivateTimMsg()
        If Me.TabRTEX.TabPages.Contains(Me.tpCycle) And Not TimMsg.Enabled Then
            TimMsg.Enabled = True
        End If
    End Sub
    Private Sub TimPolling_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimPolling.Tick
        ' Disabled on entry so no tick is handled while this one is still running; activate
        ' decides at the end whether polling continues.
        TimPolling.Enabled = False
        Dim activate As Boolean = True
        ' State machine: PreStart moves to StartMes once the monitor is set up; StartMes moves to
        ' Polling after the first successful receive and switches to the PVT_CyclelCom interval;
        ' Polling keeps receiving. Finish or any failure stops the measurement and resets the
        ' interval to PVT_CyclelStart. Any other mode keeps polling with the interval unchanged.
        Select Case MeasureMode
            Case MeasurModeSeq.Finish
                TimPolling.Interval = PVT_CyclelStart
                activate = False
            Case MeasurModeSeq.PreStart
                If SetRTEXMonitor(True) = True Then
                    MeasureMode = MeasurModeSeq.StartMes
                    TimPolling.Interval = PVT_CyclelStart
                Else
                    activate = False
                End If
            Case MeasurModeSeq.StartMes
                If RecvRTEXCycleData() Then
                    MeasureMode = MeasurModeSeq.Polling
                    TimPolling.Interval = PVT_CyclelCom
                Else
                    activate = False
                End If
                ' The redraw timer is started after every receive attempt, failed or not, so the
                ' labels and status picture stay current.
                ActivateTimReDraw()
            Case MeasurModeSeq.Polling
                If RecvRTEXCycleData() = False Then
                    activate = False
                End If
                ActivateTimReDraw()
        End Select
        If activate = False Then
            StopMeasure()
            TimPolling.Interval = PVT_CyclelStart
        End If
        TimPolling.Enabled = activate
    End Sub
    Private Sub TimReDraw_Tick(sender As Object, e As EventArgs) Handles TimReDraw.Tick
        TimReDraw.Enabled = False
        ' Labels update only while online with no detected error. The first three values are
        ' scaled in place by 4.762/1000, e.g. 1000 becomes 4.762, and formatted with CycleFormat;
        ' the rest are shown as integers rounded by CInt.
        If (fOnline And (Me.DetecComtErr = ComErrType.NotSet)) Then
            For i As Integer = 0 To lblCycleData.Length - 1
                If i < 3 Then
                    CycleData(i) = CycleData(i) * 4.762 / 1000
                    lblCycleData(i).Text = (CycleData(i)).ToString(CycleFormat)
                Else
                    lblCycleData(i).Text = CInt(CycleData(i)).ToString
                End If
            Next
        End If
        ' This runs after the in-place scaling, so ChkCycleMonDev compares against the scaled
        ' values. The warning or normal image is chosen, and the picture is invalidated so it
        ' repaints.
        If ChkCycleMonDev() Then
            PicCyclelMonitor = PicCyclelMonitor_Warn
        Else
            PicCyclelMonitor = PicCyclelMonitor_Normal
        End If
        picCycleMon.Invalidate()
        ' A detected error hands off to TimMsg, which shows it once and clears it.
        If DetecComtErr <> ComErrType.NotSet Then
            ActivateTimMsg()

        End If
    End Sub
    Private Sub TimMsg_Tick(sender As Object, e As EventArgs) Handles TimMsg.Tick
        TimMsg.Enabled = False
        ' Static guard against re-entry while the modal message box is open, because the redraw
        ' tick can re-enable TimMsg during that time.
        Static fExec As Boolean = False
        If fExec Then Exit Sub
        fExec = True

        Dim msg As String
        Dim Title As String
        msg = ""
        Title = ""
        If DetecComtErr <> ComErrType.NotSet Then
            Select Case DetecComtErr
                Case ComErrType.ErrAve
                    msg = rm.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Average_Msg")
                    Title = rm.GetString("CommunicationError")
                Case ComErrType.ErrMax
                    msg = rm.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Maxmum_Msg")
                    Title = rm.GetString("CommunicationError")
                Case ComErrType.ErrMin
                    msg = rm.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Minimum_Msg")
                    Title = rm.GetString("CommunicationError")
                Case ComErrType.ErrRes
                    msg = rm.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_ResDelay_Msg")
                    Title = rm.GetString("CommunicationError")
                Case ComErrType.ErrCmd
                    msg = rm.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_CmdDelay_Msg")
                    Title = rm.GetString("CommunicationError")
                Case ComErrType.ErrAlm
                    msg = rm.GetString("FrmRtexCom_FrmRtexCom_DetectRtexComErr_Msg")
                    Title = rm.GetString("FrmRtexCom_FrmRtexCom_DetectRtexComErr_Title")
            End Select
        End If
        ' The error is cleared before the box is shown, so one detection produces one message.
        ' NotSet or any unlisted type leaves msg empty, and nothing is shown.
        DetecComtErr = ComErrType.NotSet
        If msg <> "" Then
            MessageBox.Show(Me, msg, Title)
        End If
        fExec = False
    End Sub
    Private Sub PicCycleMon_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs)
        ' Draws the selected status image unscaled at the top-left corner, and nothing if no image
        ' is set.
        If PicCyclelMonitor IsNot Nothing Then
            eventArgs.Graphics.DrawImage(PicCyclelMonitor, 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' True only online during Polling, when a measured time differs from pCycle_Time by more than
    ''' the tolerance. Only index 0 is checked unless chbInclude is ticked, which adds indices 1 and
    ''' 2.
    ''' </summary>
    Private Function ChkCycleMonDev() As Boolean
        If fOnline = False Then Return False
        If MeasureMode <> MeasurModeSeq.Polling Then Return False
        ' Static initializer: the tolerance is computed once, on the first call, so later changes
        ' to pCycle_Time do not change it. Example: pCycle_Time 1000 gives 0.5, so a CycleData(0)
        ' of 1000.6 (difference 0.6) returns True.
        Static CheckInterval As Double = pCycle_Time * 0.0005
        Dim tim1 As Double
        Dim tim2 As Double
        Dim tim3 As Double
        tim1 = Math.Abs(pCycle_Time - CycleData(0))
        If chbInclude.Checked = True Then
            tim2 = Math.Abs(pCycle_Time - CycleData(2))
            tim3 = Math.Abs(pCycle_Time - CycleData(1))
            If CheckInterval < tim1 Or CheckInterval < tim3 Or CheckInterval < tim2 Then
                Return True
            End If
        Else
            If CheckInterval < tim1 Then
                Return True
            End If
        End If
        Return False
    End Function

End Class
End Namespace

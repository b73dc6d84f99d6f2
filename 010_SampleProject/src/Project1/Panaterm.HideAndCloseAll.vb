' Manages the main form's side of opening, showing and closing its many tool windows. A pre-check
' gates the motor auto setup screen against conflicting open windows, definition files and device
' parameters. FormShow restores a window with regard to the MDI child that is currently maximized.
' Closing the application asks for confirmation, hides every open tool window, then shuts
' communication down and ends the process. AllClose starts a deferred sequence: it disables the
' menus, raises a shared in-progress flag and arms TimAllClose, whose tick hides and closes every
' tool window, restores the menus and then runs the follow-up step that AllClose stored, through
' AfterAllClose.
#Region "導入"
Imports BlockEditor2.Model

#End Region

Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

#Region "共通変数"
    ''' <summary>
    ''' True from AllClose until DoAllClose finishes; IsCloseGoing reads it so other timers can
    ''' stand down while windows are being closed.
    ''' </summary>
    Dim PVT_CloseGoing As Boolean
    ''' <summary>
    ''' Follow-up code handed to AllClose and acted on by AfterAllClose once every window is closed;
    ''' AfterAllClose shows how the value is decoded.
    ''' </summary>
    Dim PVT_ToDoAfterAllClose As Short
    ''' <summary>
    ''' Block editor dialog that is hidden or closed whenever BlockEditorManager.Instance reports
    ''' its window visible; visibility is asked of the manager, not of this field.
    ''' </summary>
    Private dlgBlockEditor As BlockEditorManager
#End Region

    ''' <summary>
    ''' Armed by AllClose and disabled again on its first tick, so each AllClose call runs
    ''' DoAllClose once.
    ''' </summary>
    Public WithEvents TimAllClose As System.Windows.Forms.Timer
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuWindow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip

#Region "パラメータセット中メニュークリック時使用関数"
    ''' <summary>
    ''' Returns True only when every check passes. The checks run in order, and the first failure
    ''' shows one message and returns False. That message combines its own text with the motor auto
    ''' setup exclusion text, under the motor auto setup title. Example: with FrmPara and FrmGraph
    ''' both open, only the FrmPara message appears.
    ''' </summary>
    Friend Function MnuHyouji_Click_Moas_DispChk() As Boolean
        MnuHyouji_Click_Moas_DispChk = False
        Dim ls_Message_Moas_A As String = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetupExclusionError")
        Dim ls_Message_Moas_B As String = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetup")
        Dim lz_str_path_Moas As String
        Dim lz_Str_path_FitP As String

        ' Each block refuses while a conflicting window is loaded; some blocks cover a family of
        ' forms, such as the four fit gain forms.
        If UTY_IsLoad("FrmPara") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForPara") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmGadj") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGadj") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmFitGain") = True OrElse UTY_IsLoad("FrmFitGain2Load") = True OrElse UTY_IsLoad("FrmFitGain2") = True OrElse UTY_IsLoad("FrmFitGain2Result") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmAssign") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmSelretia") = True OrElse UTY_IsLoad("FrmSelretiaSetting") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSelretia") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmAadj") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAadj") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmSpsr") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSpsr") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmRtexCom") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmObjectMonitor") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmBlockEditor") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        ' The newer block editor is not found by form name, so its manager is asked whether its
        ' window is visible.
        If BlockEditorManager.Instance.IsWindowVisible Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmDtrDiag") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmWizard") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmMppeCopy") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmBlockMonitor") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockMonitor") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmFFT") = True Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        If UTY_IsLoad("FrmGraph") Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGraph") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        ' Both definition files must load. On failure, the %FILE% placeholder in the message is
        ' replaced with the name of the file that failed.
        lz_str_path_Moas = GLB_GetDefFilePath(Glb0.DefFilePrm.MotorAutoSetup, False)
        If CSV_GetMotorAutoSetupData(lz_str_path_Moas) = False Then
            MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", GLB_GetDefFileName(Glb0.DefFilePrm.MotorAutoSetup, True)) & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        lz_Str_path_FitP = GLB_GetDefFilePath(Glb0.DefFilePrm.FRTuning, False)
        If CSV_GetGainData(lz_Str_path_FitP) = False Then
            MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", GLB_GetDefFileName(Glb0.DefFilePrm.FRTuning, True)) & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        ' The device checks run only when PTM is nonzero; otherwise parameter receipt and the
        ' attribute test are skipped.
        If PTM <> 0 Then
            If RcvMoasData() = False Then
                Exit Function
            End If

            ' Any motor auto setup parameter for which PMT_ChkAtr returns True with 128 stops the
            ' check with the nickname parameter message.
            For ii As Integer = 0 To GLB_MotorAutoSetupParameter.Count - 1
                If PMT_ChkAtr(GLB_MotorAutoSetupParameter.Item(ii).Assortment, GLB_MotorAutoSetupParameter.Item(ii).No, 128) = True Then
                    MsgBox(rm.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Msg") & vbCrLf & ls_Message_Moas_A, , ls_Message_Moas_B)
                    Exit Function
                End If
            Next
        End If

        ' Checked last, after the definition data and device parameters above have been loaded.
        If IsRequiredParameter() = False Then
            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetupNotRequiredParameterError") + vbCrLf + ls_Message_Moas_A, , ls_Message_Moas_B)
            Exit Function
        End If

        MnuHyouji_Click_Moas_DispChk = True
    End Function

#End Region

#Region "フォーム位置用関数"
    ''' <summary>
    ''' Shows frm, first restoring it from minimized or un-maximizing the active MDI child as the
    ''' case needs; Show runs in every case.
    ''' </summary>
    Private Sub FormShow(ByRef frm As System.Windows.Forms.Form)
        '表示中の場合、最小化されていたら戻す
        If frm.Visible = True Then
            ' A minimized window is restored only when no MDI child is maximized, or when the
            ' window has no maximize box. A window with a maximize box stays minimized beside a
            ' maximized child. Example: FrmGraph is minimized with MaximizeBox True and the active
            ' child is maximized, so its state is left unchanged and only Show runs.
            If frm.WindowState = FormWindowState.Minimized Then
                If GetActiveMdiChildWindowState() <> FormWindowState.Maximized Then
                    frm.WindowState = FormWindowState.Normal
                Else
                    If frm.MaximizeBox = False Then
                        frm.WindowState = FormWindowState.Normal
                    End If
                End If
            End If
            '表示中でない場合、最大化されてかつ画面によってはコントロールが隠れてしまうため暫定的に戻す
        ElseIf frm.MaximizeBox = False Then
            ' Only windows without a maximize box, and only while they are not yet visible, cause
            ' the active child to be un-maximized.
            If GetActiveMdiChildWindowState() = FormWindowState.Maximized Then
                Me.ActiveMdiChild.WindowState = FormWindowState.Normal
            End If
        End If
        frm.Show()
    End Sub

    ''' <summary>
    ''' With no active MDI child the result is -1 cast to FormWindowState. That value matches none
    ''' of Normal, Minimized or Maximized, so callers comparing with Maximized treat it as not
    ''' maximized.
    ''' </summary>
    Private Function GetActiveMdiChildWindowState() As FormWindowState
        Dim Result As Integer
        If Me.ActiveMdiChild Is Nothing Then
            Result = -1
        Else
            Result = Me.ActiveMdiChild.WindowState
        End If
        Return Result
    End Function
#End Region

#Region "アプリケーションを終了する"
    ''' <summary>
    ''' Works on a local copy of Cancel and writes it back at EventExitSub, so every path that
    ''' returns through the label sets eventArgs.Cancel.
    ''' </summary>
    Private Sub Panaterm_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' On a Windows shutdown the process ends at once, without the confirmation, the hiding or
        ' bye.
        If UnloadMode = CloseReason.WindowsShutDown Then
            End
        End If
        ' When UTY_Sure returns False the close is cancelled and no window is hidden.
        If UTY_Sure(rm.GetString("Panaterm_Panaterm_Panaterm_FormClosing_Exit").ToString, "よろしいですか？") = False Then
            Cancel = True
            GoTo EventExitSub
        End If
        ' Hides the tool windows before the form closes, which also runs the save steps that some
        ' windows perform in AllHide; the return value is not used here.
        Void = AllHide()
EventExitSub:
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Disconnects communication, hides the form and stops the PDF processes before End terminates
    ''' the process.
    ''' </summary>
    Public Sub bye()
        ''COM切断
        COM_Close()
        Me.Visible = False '非表示にする。(信頼性向上)
        PdfProcessKill()
        End
    End Sub

    Private Sub Panaterm_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        '終了
        bye()
        'フォント開放
        AppFonts.DisposeAllFonts()
    End Sub

    ''' <summary>
    ''' Routes the exit menu through Close, so the confirmation in FormClosing still applies.
    ''' </summary>
    Public Sub MnuSyuuRyou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSyuuRyou.Click
        Close()
    End Sub

#End Region

#Region "全表示色のフォームを非表示にする"
    Private Function AllHide() As Boolean
        ' Becomes True as soon as at least one window is hidden; stays False when none is loaded
        ' or visible.
        AllHide = False

        '無条件にグラフ更新をすぐ閉じる
        GLB_DoThreadEnd = True

        If UTY_IsLoad("FrmAlm") = True Then
            AllHide = True
            FrmAlm.Hide()
        End If

        ' The graph and FFT windows call their condition save routines right after Hide, and the
        ' object monitor saves its extraction settings the same way.
        If UTY_IsLoad("FrmGraph") = True Then
            AllHide = True
            FrmGraph.Hide()
            FrmGraph.ConditionSaveFunc()
        End If

        If UTY_IsLoad("FrmPara") = True Then
            AllHide = True
            FrmPara.Hide()
        End If

        If UTY_IsLoad("FrmFft") = True Then
            AllHide = True
            FrmFft.Hide()
            FrmFft.ConditionSaveFunc()
        End If

        If UTY_IsLoad("FrmAssign") = True Then
            AllHide = True
            FrmAssign.Hide()
        End If

        If UTY_IsLoad("FrmTrbl") = True Then
            AllHide = True
            FrmTrbl.Hide()
        End If

        If UTY_IsLoad("FrmMonitor") = True Then
            AllHide = True
            FrmMonitor.Hide()
        End If

        If UTY_IsLoad("FrmSelretiaSetting") = True Then
            AllHide = True
            FrmSelretiaSetting.Hide()
        End If

        If UTY_IsLoad("FrmSelretia") = True Then
            AllHide = True
            ' The load check uses the name FrmSelretia, but the instance hidden is m_FrmSelretia.
            m_FrmSelretia.Hide()
        End If

        If UTY_IsLoad("FrmAadj") = True Then
            AllHide = True
            FrmAadj.Hide()
        End If

        If UTY_IsLoad("FrmSpsr") = True Then
            AllHide = True
            FrmSpsr.Hide()
        End If

        If UTY_IsLoad("FrmGadj") = True Then
            AllHide = True
            FrmGadj.Hide()
        End If

        If UTY_IsLoad("FrmFitGain") = True Then
            AllHide = True
            FrmFitGain.Hide()
        End If

        If UTY_IsLoad("FrmFitGain2") = True Then
            AllHide = True
            FrmFitGain2.Hide()
        End If

        If UTY_IsLoad("FrmFitGain2Result") = True Then
            AllHide = True
            FrmFitGain2Result.Hide()
        End If

        If UTY_IsLoad("FrmFitGain2Load") = True Then
            AllHide = True
            FrmFitGain2Load.Hide()
        End If

        If UTY_IsLoad("FrmWizard") = True Then
            AllHide = True
            FrmWizard.Hide()
        End If

        If UTY_IsLoad("FrmObjectMonitor") = True Then
            AllHide = True
            FrmObjectMonitor.Hide()
            FrmObjectMonitor.SaveExtractionFunc()
        End If

        If UTY_IsLoad("FrmBlockEditor") = True Then
            AllHide = True
            FrmBlockEditor.Hide()
        End If
        ' The newer block editor is detected through its manager and hidden through the
        ' dlgBlockEditor field.
        If BlockEditorManager.Instance.IsWindowVisible Then
            AllHide = True
            dlgBlockEditor.Hide()
        End If

        If UTY_IsLoad("FrmBlockMonitor") = True Then
            AllHide = True
            FrmBlockMonitor.Hide()
        End If

        If UTY_IsLoad("FrmProgMonitor") = True Then
            AllHide = True
            FrmProgMonitor.Hide()
        End If

        If UTY_IsLoad("FrmBatteryRefresh") = True Then
            AllHide = True
            FrmBatteryRefresh.Hide()
        End If

        If UTY_IsLoad("FrmDtrDiag") = True Then
            AllHide = True
            FrmDtrDiag.Hide()
        End If

        If UTY_IsLoad("FrmRtexCom") = True Then
            AllHide = True
            FrmRtexCom.Hide()
        End If

        If UTY_IsLoad("FrmMppeCopy") = True Then
            AllHide = True
            FrmMppeCopy.Hide()
        End If

        ' The gantry and motor auto setup windows are checked through their modules' own
        ' visibility functions rather than UTY_IsLoad.
        If ModGantry.IsGantryVisible() = True Then
            AllHide = True
            ModGantry.HideGantry()
        End If

        If ModMotorAutoSetup.IsWindowVisible Then
            AllHide = True
            ModMotorAutoSetup.Hide()
        End If

        ' Reset once every window is hidden, so graph updates that run later are not stopped.
        GLB_DoThreadEnd = False
    End Function
#End Region

#Region "全表示色のフォームを閉じる。但し、メインフォームを除く"
    ''' <summary>
    ''' After each Close, Activate and DoEvents return focus to the main form and let the close
    ''' messages be processed before the next form is closed. Most forms are closed unconditionally.
    ''' FrmSelretia, FrmFitGain2, the block editor dialog and ModMotorAutoSetup are closed only when
    ''' loaded or visible.
    ''' </summary>
    Private Sub AllCloseSub()

        FrmAlm.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmGraph.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmPara.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmFft.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmAssign.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmTrbl.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmMonitor.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmSelretiaSetting.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        If UTY_IsLoad("FrmSelretia") = True Then
            m_FrmSelretia.Close()
        End If
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmAadj.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmSpsr.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        ' FrmSelretiaErr is closed only when no Invoke is required, that is, when it is called on the
        ' thread that owns it.
        If FrmSelretiaErr.InvokeRequired = False Then
            FrmSelretiaErr.Close()
        End If
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmGadj.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmFitGain.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        If UTY_IsLoad("FrmFitGain2") = True Then
            FrmFitGain2.Close()
            Activate()
            System.Windows.Forms.Application.DoEvents()
        End If

        FrmFitGain2Result.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmFitGain2Load.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmWizard.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmObjectMonitor.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmBlockEditor.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        If BlockEditorManager.Instance.IsWindowVisible Then
            ' Set on the manager before Close, so the dialog's closing code sees this value.
            BlockEditorManager.Instance.IsShowFileSaveMessageDialogCancel = False
            dlgBlockEditor.Close()
            Activate()
            System.Windows.Forms.Application.DoEvents()
        End If

        FrmBlockMonitor.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmProgMonitor.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmBatteryRefresh.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmDtrDiag.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmRtexCom.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        FrmMppeCopy.Close()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        ' The gantry is closed without a visibility check, unlike the motor auto setup window
        ' below.
        ModGantry.CloseGantry()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        If ModMotorAutoSetup.IsWindowVisible Then
            ModMotorAutoSetup.Close()
            Activate()
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the six top-level menus and FrmMenu together; MainMenu1 and ToolStrip1
    ''' are switched separately by AllClose and DoAllClose.
    ''' </summary>
    Private Sub EnableMenu(ByRef SW As Boolean)
        MnuFil.Enabled = SW
        _MnuHyouji_Oya_0.Enabled = SW
        MnuWindow.Enabled = SW
        MnuHelp.Enabled = SW
        FrmMenu.Enabled = SW
        MnuTool_Oya.Enabled = SW
    End Sub

    ''' <summary>
    ''' Runs from the timer tick, so AllClose has already returned and stored the follow-up code
    ''' before any window is closed.
    ''' </summary>
    Private Sub DoAllClose()
        Dim SW As Boolean
        SW = False
        Call EnableMenu(SW)

        Activate()
        System.Windows.Forms.Application.DoEvents()
        ' Hiding first stops graph updates through GLB_DoThreadEnd and lets windows save their
        ' settings before they are closed.
        Void = AllHide()
        Call AllCloseSub()
        Activate()
        System.Windows.Forms.Application.DoEvents()

        SW = True
        Call EnableMenu(SW)
        ' The flag is cleared before AfterAllClose, so a follow-up step that calls AllClose again
        ' starts a fresh sequence.
        PVT_CloseGoing = False
        MainMenu1.Enabled = True
        ToolStrip1.Enabled = True
        AfterAllClose(PVT_ToDoAfterAllClose)
    End Sub

    ''' <summary>
    ''' Disabling the timer first makes it one-shot. DoAllClose pumps messages with DoEvents, and a
    ''' timer left enabled could tick again during that and restart the sequence.
    ''' </summary>
    Private Sub TimAllClose_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimAllClose.Tick
        TimAllClose.Enabled = False

        Call DoAllClose()
    End Sub

    Public Sub AllClose(ByRef ToDoAfter As Object)
        MainMenu1.Enabled = False
        ToolStrip1.Enabled = False
        PVT_CloseGoing = True
        TimAllClose.Enabled = True
        PVT_ToDoAfterAllClose = ToDoAfter
    End Sub

    ''' <summary>
    ''' Lets a periodic timer ask whether a close-all is under way. When it is, the caller's timer
    ''' is switched off and True is returned so the tick can skip its work.
    ''' </summary>
    Public Function IsCloseGoing(ByRef Tim As System.Windows.Forms.Timer) As Boolean
        IsCloseGoing = False
        If PVT_CloseGoing = False Then
            Exit Function
        End If
        Tim.Enabled = False
        IsCloseGoing = True
    End Function

    ''' <summary>
    ''' Codes 0, 1, 2, 3, 5 and 6 name a step to return to. Any other code is shifted right four
    ''' bits to pick a menu command to replay, and the low four bits do not affect that choice.
    ''' Example: 32 and 37 both give 2 and replay ToolStripButton2. Code 4 gives 0, which matches no
    ''' case, so only BringToFront and UpdCaption run.
    ''' </summary>
    Public Sub AfterAllClose(ByRef Index As Short)
        Select Case Index

            Case 2      'シリアルポートセットアップに戻って、リトライ

                ' Each retry branch disables ComRetry before showing its dialog.
                ComRetry.Enabled = False

                ' The port setup screen depends on the communication type: FrmPortCom for anything
                ' except RS-232C, and FrmPort as a modal dialog for RS-232C.
                If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then
                    FrmPortCom.Exec()
                    SetVisibleCom()
                Else
                    FrmPort.ShowDialog()
                    FrmPort.Dispose()
                    SetVisibleRS232()
                End If

                ' GLB_OK, as left by the port screen, decides what follows. 0 does nothing more,
                ' 123 ends the application through bye, and any other value restarts the welcome
                ' PDF display.
                Select Case GLB_OK
                    Case 0
                        'Pass
                    Case 123
                        bye()
                    Case Else
                        PdfProcessKill_Welcome(False)
                        PdfProcessKill_Info(False)
                        PdfProcessKill_ParaHelp(False)

                        dsp_welcome(True)
                End Select

            Case 3 '通信I/F選択に戻って再試行

                ComRetry.Enabled = False

                FrmCom.ShowDialog()
                FrmCom.Dispose()

            Case 6      'Wifi設定に戻ってリトライ

                ComRetry.Enabled = False
                ' The Wi-Fi dialog opens only when the system parameter read succeeds; otherwise
                ' this branch does nothing more.
                If ChkRecvWifiPrm() = True Then
                    FrmWifi.ShowDialog()
                    FrmWifi.Dispose()
                End If

            Case 5      'シリーズ選択に戻って再試行

                ComRetry.Enabled = False

                FrmSeries.ShowDialog()
                FrmSeries.Dispose()

            Case 1      'モデルタイプ選択に戻ってリトライ

                ' The old series and model names are kept so that a series change made in FrmType
                ' can be detected afterwards.
                GLB_oSeriesMei = GLB_SeriesMei
                GLB_oKiSyuMei = GLB_KiSyuMei

                ComRetry.Enabled = False

                GLB_SelectSeriesAndModel = 2
                FrmType.Exec(False)

                'モデル選択でシリーズを変更した場合ウェルカムのPDF表示処理
                If GLB_oSeriesMei <> GLB_SeriesMei Then
                    PdfProcessKill_Welcome(False)
                    PdfProcessKill_Info(False)
                    PdfProcessKill_ParaHelp(False)
                    dsp_welcome(True)
                End If

            Case 0 'パナテト起動

                'ウェルカムのPDF表示処理
                PdfProcessKill_Welcome(False)
                PdfProcessKill_Info(False)
                PdfProcessKill_ParaHelp(False)
                dsp_welcome(True)

            Case Else

                ' Case numbers are the shifted value; for example, case 16 is reached by codes 256
                ' to 271.
                Select Case Index >> 4
                    Case 1      '（32png）トーンを数値入力の画面の位置を記憶して再表示
                        MnuHyouji_Click(ToolStripButton1, Nothing)

                    Case 2          '（33.png）グラフ機能
                        MnuHyouji_Click(ToolStripButton2, Nothing)

                    Case 3            '（34.png）FFT
                        MnuHyouji_Click(ToolStripButton3, Nothing)

                    Case 4        '（35.png）モニタ
                        MnuHyouji_Click(ToolStripButton6, Nothing)

                    Case 6         '15.redo off.gif  グラフ機能
                        MnuHyouji_Click(ToolStripMenuItem5, Nothing)

                    Case 10         '10.gif
                        MnuHyouji_Click(ToolStripMenuItem3, Nothing)

                    Case 16         '16.gif
                        MnuHyouji_Click(ToolStripMenuItem8, Nothing)

                    Case 22
                        MnuHyouji_Click(ToolStripMenuItem14, Nothing)

                    Case 24          '24.gif
                        MnuHyouji_Click(ToolStripMenuItem16, Nothing)

                    Case 27    '27.gif
                        MnuHyouji_Click(ToolStripMenuItem19, Nothing)


                End Select

        End Select

        'メインフォームよりも前面に。(信頼性向上)
        Me.BringToFront()

        ' Runs after every code, including codes that match no case.
        Call UpdCaption()
    End Sub


    ''' <summary>
    ''' Returns True only when the device check and the system parameter read both succeed. Any
    ''' exception from either call is caught and returned as False, and the catch shows no message.
    ''' </summary>
    Private Function ChkRecvWifiPrm() As Boolean
        Try
            ChkRecvWifiPrm = False

            'オフラインモードを例外とする。(信頼性向上)
            If msd_cmd.MSD_check(True, rm.GetString("ParameterReception")) = False Then
                Exit Function
            End If

            If msd_cmd.MSD_RecvSystemPara(18, 18, True) = False Then
                MsgBox(rm.GetString("bit16SysParaFailed"), , rm.GetString("ParameterReception"))
                Exit Function
            End If

            ChkRecvWifiPrm = True
        Catch ex As Exception
            '通信本体の失敗はパラメータを読み込んでいないことになる
            ChkRecvWifiPrm = False
        End Try
    End Function
#End Region

End Class
End Namespace

' Gate checks that run before a display-menu window opens, each returning True only when that
' window may be shown. Each check looks for open windows that conflict, loads a definition file,
' queries the device through MSDA_ calls and then returns a result. Any refusal shows one
' localized MsgBox and leaves the result at its default False. The trial-run check uses
' IsValidBlockOpeFunc, and the block editor check uses CheckBlkeData, which stores the block and
' program selection in the shared GLB_BlockEditC. The object monitor and block editor checks also
' prepare the shared GLB_GP_Para values before the window is shown: the first sets them to "-",
' the second copies them from GLB_user_data.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq
Imports BlockEditor2.Model
Imports BlockEditor2.ErrorMessage
Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Friend Class Panaterm
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The checks run in a fixed order: conflicting windows, the trial-run definition file, the
    ''' block-operation status, the control mode, then the protected parameters. The first one that
    ''' fails shows its message and exits. The function result is assigned only on the last line, so
    ''' every Exit Function returns False.
    ''' </summary>
    Private Function MnuHyouji_Click_Spsr_DispChk() As Boolean
        Dim bFlg As Boolean

        bFlg = False

        ' Every exclusion message puts the specific reason first and str_ExclusionError on the
        ' next line, under the caption as the title.
        Dim str_ExclusionError As String
        Dim caption As String
        str_ExclusionError = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_SpsrExclusionError")
        caption = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Spsr")

        '//------------------------------------------------------------------------------------------------------------------
        '　他機能の排他チェック
        '//------------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmAssign") = True Then
            ' The first loaded conflicting form stops the checks, so only one reason is reported
            ' per attempt.
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        If UTY_IsLoad("FrmRtexCom") = True Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        ' Either of the two forms blocks; OrElse stops testing at the first one found loaded.
        If UTY_IsLoad("FrmFitGain2") = True OrElse UTY_IsLoad("FrmFitGain2Load") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        If UTY_IsLoad("FrmSelretia") = True OrElse UTY_IsLoad("FrmSelretiaSetting") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForSelretia") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        If UTY_IsLoad("FrmWizard") = True Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        If UTY_IsLoad("FrmMppeCopy") = True Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        ' This window is tested through the IsWindowVisible property of ModMotorAutoSetup, not
        ' through UTY_IsLoad.
        If ModMotorAutoSetup.IsWindowVisible Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//------------------------------------------------------------------------------------------------------------------
        '　定義ファイルの読み込み
        '//------------------------------------------------------------------------------------------------------------------
        If Not CSV_GetTrialRunData() Then
            ' The %FILE% placeholder in the localized text is replaced with the name that
            ' GLB_GetDefFileName returns for the trial-run definition file.
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError"), "%FILE%", GLB_GetDefFileName(DefFilePrm.TrialRun, True)) & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//------------------------------------------------------------------------------------------------------------------
        '　[ｵｰﾄﾁｭｰﾆﾝｸﾞ実施状態]と[z相サーチ]の無効条件チェック 
        '//------------------------------------------------------------------------------------------------------------------
        If IsValidBlockOpeFunc() Then
            ' A True result from IsValidBlockOpeFunc means refusal here. This message, unlike the
            ' others, has no str_ExclusionError line appended.
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ZphaseSearchDisableError"), , caption)
            Exit Function
        End If

        '//------------------------------------------------------------------------------------------------------------------
        '　トライアル運転での排他チェック
        '//------------------------------------------------------------------------------------------------------------------
        If MSDA_Status() Then
            Dim i As Integer
            Dim pMode As Integer

            ' The mode is the first element of com.rcv_buf and is read only after MSDA_Status
            ' returns True. When MSDA_Status returns False, the whole mode check is skipped.
            pMode = com.rcv_buf(0)

            ' The first GLB_SpsrUseCheck entry whose Mode equals pMode blocks. For example, if
            ' rcv_buf(0) is 3 and entry 2 has Mode 3, entry 2's Name replaces %MODE% in the
            ' message.
            For i = 0 To GLB_SpsrUseCheckCount - 1
                If pMode = GLB_SpsrUseCheck(i).Mode Then
                    MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForControlMode"), "%MODE%", GLB_SpsrUseCheck(i).Name) & vbNewLine & str_ExclusionError, , caption)
                    Exit Function
                End If
            Next i
        End If

        '//------------------------------------------------------------------------------------------------------------------
        'すべてのデータをSUにもどします
        '//------------------------------------------------------------------------------------------------------------------

        ' 2019/10/16 保護パラメータの初期化:更新に修正　↓
        If GLB_SpsrProtectSettingCount > 0 Then
            ' Both arrays are replaced by the ToArray results below, so their final lengths equal
            ' the list counts, which may be zero.
            Dim lPara_u_in(UBound(GLB_SpsrProtectSetting)) As Para
            Dim lPara_s_in(UBound(GLB_SpsrProtectSetting)) As Para
            Dim lPara_u_lst As New List(Of Para)
            Dim lPara_s_lst As New List(Of Para)

            For i As Int16 = LBound(GLB_SpsrProtectSetting) To UBound(GLB_SpsrProtectSetting)
                Dim paraItem As Para
                paraItem = New Para
                ' Entries with Bunrui above 15 go to the system list; 15 or below go to the user
                ' list. For example, settings (Bunrui 3, No 10) and (Bunrui 20, No 4) give one
                ' user and one system parameter.
                If GLB_SpsrProtectSetting(i).Bunrui > 15 Then
                    paraItem.assortment = CStr(GLB_SpsrProtectSetting(i).Bunrui)
                    paraItem.no = CStr(GLB_SpsrProtectSetting(i).No)
                    lPara_s_lst.Add(paraItem)
                Else
                    paraItem.assortment = CStr(GLB_SpsrProtectSetting(i).Bunrui)
                    paraItem.no = CStr(GLB_SpsrProtectSetting(i).No)
                    lPara_u_lst.Add(paraItem)
                End If
            Next
            lPara_u_in = lPara_u_lst.ToArray
            lPara_s_in = lPara_s_lst.ToArray

            ' A read is issued only for a non-empty list. Its result is not used here; refusal
            ' depends only on the attribute loop below.
            If lPara_u_in.Length > 0 Then
                MSDA_RecvUserPara(lPara_u_in, True)
            End If
            If lPara_s_in.Length > 0 Then
                MSDA_RecvSystemPara(lPara_s_in, True)
            End If

            '保護パラメータ属性チェック
            For Cnt As Integer = 0 To GLB_SpsrProtectSettingCount - 1
                With GLB_SpsrProtectSetting(Cnt)
                    ' Runs after both reads. The first protected parameter for which PMT_ChkAtr
                    ' returns True stops the trial run, using the FrmSelretia message and title
                    ' instead of this window's caption.
                    If PMT_ChkAtr(.Bunrui, .No, 384S) Then
                        MsgBox(GLB15.rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title"))

                        Exit Function
                    End If
                End With
            Next
        End If

        '// 2020/02/17 絶対位置データ表示 追加 ed
        If (Not MSDA_AbsoMon(GLB_AbsoUse, GLB_AbsoStat, GLB_AbsoPosS, GLB_AbsoPosM)) = 0 Then
            bFlg = True
        End If

        ' 2019/10/16 保護パラメータの初期化:更新に修正　↑

        MnuHyouji_Click_Spsr_DispChk = bFlg
    End Function
    ''' <summary>
    ''' When FrmWizard is already loaded, the function returns True at once and skips every other
    ''' check. Otherwise it asks about open forms, loads the wizard definition and tests the
    ''' amplifier error table before returning True.
    ''' </summary>
    Private Function MnuHyouji_Click_Wizard_DispChk() As Boolean
        Dim bFlg As Boolean
        Dim caption As String

        If UTY_IsLoad("FrmWizard") = True Then         '既に表示している場合
            MnuHyouji_Click_Wizard_DispChk = True
            Exit Function
        End If

        bFlg = False

        caption = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Wizard").ToString()
        ' When FormCheck is True, the user must confirm. No returns False. Yes calls
        ' AllClose(256S) and still returns False, so the wizard is not opened on this call.
        If FormCheck() Then
            If MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Wizard_Confirm").ToString, MsgBoxStyle.YesNo, caption) = MsgBoxResult.No Then
                Exit Function
            End If

            AllClose(256S)
            Exit Function
        End If

        ''定義ファイルの読み込み
        If Not CSV_GetWizardParameter() Then
            ' The file placeholder here is filled from GLB_GetDefFilePath, not GLB_GetDefFileName,
            ' and no exclusion line is appended.
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError").ToString, "%FILE%", GLB_GetDefFilePath(DefFilePrm.SetupWizard, True)), , caption)
            Exit Function
        End If

        Dim i As Integer
        ' aMonNo is a three-element Short array (indexes 0 to 2) passed to MSDA_Monitor with its
        ' default zero values.
        Dim aMonNo(2) As Short
        ' If MSDA_Monitor returns False, the error table is skipped and the wizard is allowed.
        If MSDA_Monitor(aMonNo, True) Then
            If GLB_WizardErrorCount > 0 Then
                For i = 0 To GLB_WizardErrorCount - 1
                    ' An entry matches when the masked monitor value equals err_val. For example,
                    ' Value &H05 masked with err_bit &H04 gives &H04, which matches an err_val of
                    ' &H04. The first matching entry's own err_message is shown and the function
                    ' returns False.
                    If (GLB_Amplifier(GLB_WizardError(i).mon_no).Value And GLB_WizardError(i).err_bit) = GLB_WizardError(i).err_val Then
                        MsgBox(GLB_WizardError(i).err_message, , caption)
                        Exit Function
                    End If
                Next i
            End If
        End If

        bFlg = True

        MnuHyouji_Click_Wizard_DispChk = bFlg

    End Function
    ''' <summary>
    ''' When FrmObjectMonitor is already loaded, the function returns True at once. Otherwise it
    ''' refuses if any of a longer list of windows is open, then loads the object monitor
    ''' definition. Only then does it clear the shared monitor values and return True.
    ''' </summary>
    Private Function MnuHyouji_Click_Objm_DispChk() As Boolean
        Dim bFlg As Boolean
        Dim str_ExclusionError As String
        Dim caption As String

        If UTY_IsLoad("FrmObjectMonitor") = True Then
            ' 既に表示している場合
            MnuHyouji_Click_Objm_DispChk = True
            Exit Function
        End If

        bFlg = False

        ' These strings are read only after the early return above, so an already open monitor
        ' needs no resource lookups.
        str_ExclusionError = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ObjectMonitorExclusionError").ToString()
        caption = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ObjectMonitor").ToString()

        '//------------------------------------------------------------------------------------------------------------------
        '　他機能の排他チェック
        '//------------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmAssign") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign").ToString() & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        If UTY_IsLoad("FrmRtexCom") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        If UTY_IsLoad("FrmWizard") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard").ToString() & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        ' This check covers four fit-gain forms, while the trial-run check above tests only two of
        ' them.
        If UTY_IsLoad("FrmFitGain") OrElse UTY_IsLoad("FrmFitGain2") OrElse UTY_IsLoad("FrmFitGain2Result") OrElse UTY_IsLoad("FrmFitGain2Load") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//-----------------------------------------------------------------------------------------------------------------
        '　パラメータ設定画面 排他チェック
        '//-----------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmPara") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForPara") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//-----------------------------------------------------------------------------------------------------------------
        '　ゲインチューニング画面 排他チェック
        '//-----------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmGadj") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForGadj") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//-----------------------------------------------------------------------------------------------------------------
        '　ブロックエディタ
        '//-----------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmBlockEditor") Then
            ' The older block editor form is tested by UTY_IsLoad; the next check tests the
            ' BlockEditor2 window through its manager instance. Either one blocks the monitor.
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//-----------------------------------------------------------------------------------------------------------------
        '　ブロックエディター
        '//-----------------------------------------------------------------------------------------------------------------
        If BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//-----------------------------------------------------------------------------------------------------------------
        '　ブロックモニタ
        '//-----------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmBlockMonitor") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockMonitor") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '//-----------------------------------------------------------------------------------------------------------------
        '　プログラムモニタ
        '//-----------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmProgMonitor") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForProgramableMonitor") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        '//------------------------------------------------------------------------------------------------------------------
        '　劣化診断
        '//------------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmDtrDiag") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        '//------------------------------------------------------------------------------------------------------------------
        '　MPPE情報コピー
        '//------------------------------------------------------------------------------------------------------------------
        If UTY_IsLoad("FrmMppeCopy") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If
        '//------------------------------------------------------------------------------------------------------------------
        '　[自動ｹﾞｲﾝとﾁｭｰﾆﾝｸﾞ]の無効条件チェック 
        '//------------------------------------------------------------------------------------------------------------------
        If ModMotorAutoSetup.IsWindowVisible Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        '定義ファイルの読み込み
        If Not CSV_GetObjectMonitor() Then
            ' The %FILE% placeholder is replaced with the object monitor definition file name.
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError").ToString, "%FILE%", GLB_GetDefFileName(DefFilePrm.ObjectMonitor, True)) & vbNewLine & str_ExclusionError, , caption)
            Exit Function
        End If

        'moniter表示の前に表示をクリア
        Dim l As Integer
        ' Every GLB_GP_Para Value is set to "-" before the monitor is shown. With GLB_GP_ParaCount
        ' 0 the loop does not run. The block editor check fills the same array from GLB_user_data
        ' instead.
        For l = 0 To GLB_GP_ParaCount - 1
            GLB_GP_Para(l).Value = "-"
        Next l

        bFlg = True

        MnuHyouji_Click_Objm_DispChk = bFlg
    End Function


    ' 2019/11/20 ブロック動作機能制限対応 ↓
    Public Function IsValidBlockOpeFunc() As Boolean
        ' The result is True only when MSDA_ExtStatus with arguments 2 and 1 succeeds, io_sts
        ' comes back False and blk_sts is non-zero. A failed call returns False. CheckBlkeData
        ' reads the same status pair into GLB_BlockEditC.blk on its PTM path.
        Dim ret As Boolean = False
        Dim io_sts As Boolean
        Dim blk_sts As Byte

        If MSDA_ExtStatus(2, 1, io_sts, blk_sts) Then
            If io_sts = False Then
                If blk_sts <> 0 Then
                    ret = True
                End If
            End If
        End If

        Return ret
    End Function
    ''' <summary>
    ''' menuIndex picks one of two message sets and decides which already-open editor counts as
    ''' itself. The function returns True only when the matching editor is already open, or when
    ''' every conflict check passes and CheckBlkeData returns True.
    ''' </summary>
    Private Function MnuHyouji_Click_Blke_DispChk(menuIndex As Integer) As Boolean
        Dim bFlg As Boolean
        Dim str_ExclusionError As String
        Dim caption As String
        Dim rMsg As String

        ' Index 19 selects the first message set. Any other value, 26 included, selects the
        ' BlockEditor2 set.
        If menuIndex = 19 Then
            str_ExclusionError = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditorExclusionError").ToString()
            caption = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditor").ToString()
            rMsg = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditorDisableError").ToString()

        Else
            str_ExclusionError = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditor2ExclusionError").ToString()
            caption = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditor2").ToString()
            rMsg = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditor2DisableError").ToString()
        End If

        ' If FrmBlockEditor is loaded, index 19 returns True and any other index is refused. If
        ' instead the BlockEditor2 window is visible, index 26 returns True and any other index,
        ' 19 included, is refused. No further checks run in these two branches.
        If UTY_IsLoad("FrmBlockEditor") Then
            If menuIndex = 19 Then
                MnuHyouji_Click_Blke_DispChk = True
            Else
                MnuHyouji_Click_Blke_DispChk = False
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor").ToString() & vbNewLine & str_ExclusionError, , caption)
            End If

        ElseIf BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then

            If menuIndex = 26 Then
                MnuHyouji_Click_Blke_DispChk = True
            Else
                MnuHyouji_Click_Blke_DispChk = False
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor2").ToString() & vbNewLine & str_ExclusionError, , caption)
            End If

        Else

            ' The result is set to False before the checks, and only the CheckBlkeData success
            ' branch changes it to True.
            MnuHyouji_Click_Blke_DispChk = False

            '//------------------------------------------------------------------------------------------------------------------
            '　他機能の排他チェック
            '//------------------------------------------------------------------------------------------------------------------
            If UTY_IsLoad("FrmAssign") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign").ToString() & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If
            If UTY_IsLoad("FrmRtexCom") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            If UTY_IsLoad("FrmWizard") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard").ToString() & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            If UTY_IsLoad("FrmFitGain") OrElse UTY_IsLoad("FrmFitGain2") OrElse UTY_IsLoad("FrmFitGain2Result") OrElse UTY_IsLoad("FrmFitGain2Load") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            '//-----------------------------------------------------------------------------------------------------------------
            '　パラメータ設定画面 排他チェック
            '//-----------------------------------------------------------------------------------------------------------------
            If UTY_IsLoad("FrmPara") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForPara") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            '//-----------------------------------------------------------------------------------------------------------------
            '　ゲインチューニング画面 排他チェック
            '//-----------------------------------------------------------------------------------------------------------------
            If UTY_IsLoad("FrmGadj") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForGadj") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If


            '//-----------------------------------------------------------------------------------------------------------------
            '　オブジェクトモニタ
            '//-----------------------------------------------------------------------------------------------------------------
            If UTY_IsLoad("FrmObjectMonitor") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            '//------------------------------------------------------------------------------------------------------------------
            '　MPPE情報コピー
            '//------------------------------------------------------------------------------------------------------------------
            If UTY_IsLoad("FrmMppeCopy") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If
            '//------------------------------------------------------------------------------------------------------------------
            '　劣化診断
            '//------------------------------------------------------------------------------------------------------------------
            If UTY_IsLoad("FrmDtrDiag") Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If
            '//-----------------------------------------------------------------------------------------------------------------
            '　ブロックモニタ
            If menuIndex = 26 Then
                If UTY_IsLoad("FrmBlockMonitor") Then
                    MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockMonitor") & vbNewLine & str_ExclusionError, , caption)
                    Exit Function
                End If
            End If

            '//------------------------------------------------------------------------------------------------------------------
            '　[自動ｹﾞｲﾝとﾁｭｰﾆﾝｸﾞ]の無効条件チェック 
            '//------------------------------------------------------------------------------------------------------------------
            If ModMotorAutoSetup.IsWindowVisible Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            '//------------------------------------------------------------------------------------------------------------------
            '　定義ファイルの読み込み
            '//------------------------------------------------------------------------------------------------------------------

            Dim filepath As String = ""
            ' filepath starts empty, and the message uses whatever value it holds after
            ' CSV_GetBlockEditorData returns.
            If Not CSV_GetBlockEditorData(filepath) Then
                MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError"), "%FILE%", filepath) & vbNewLine & str_ExclusionError, , caption)
                Exit Function
            End If

            ' When the block data check fails, the function reads the attribute of the first
            ' GLB_BlockOpeParameter entry. If that read succeeds, FrmBlkChk runs. If the read
            ' fails, no message is shown and the function returns False.
            If Not CheckBlkeData() Then
                If MSDA_RecvOneParaAtr(GLB_BlockOpeParameter(0).Assort, GLB_BlockOpeParameter(0).No, True) Then
                    Dim chkBlk As New FrmBlkChk
                    ' The form is disposed right after Exec. A False result shows rMsg. A True
                    ' result also leaves the function returning False, so the editor is not opened
                    ' on this call.
                    Dim rcv As Boolean = chkBlk.Exec
                    chkBlk.Dispose()
                    If rcv = False Then
                        MsgBox(rMsg & vbNewLine, , caption)
                        Exit Function
                    End If
                End If
            Else
                Dim l As Integer
                ' Each GLB_GP_Para Value is filled from GLB_user_data, using the entry's own
                ' Assort and No as indexes, before the function returns True.
                For l = 0 To GLB_GP_ParaCount - 1
                    GLB_GP_Para(l).Value = GLB_user_data(GLB_GP_Para(l).Assort, GLB_GP_Para(l).No)
                Next l
                MnuHyouji_Click_Blke_DispChk = True
            End If
        End If
    End Function
    ''' <summary>
    ''' The function returns True only when a block and program selection is read and a
    ''' GLB_BlockOpeCondition entry matching it has a non-zero step. Any exception is caught by the
    ''' empty Catch and leaves the result False. The values read stay in GLB_BlockEditC whatever the
    ''' result.
    ''' </summary>
    Public Function CheckBlkeData() As Boolean

        Dim Disable As Boolean
        CheckBlkeData = False

        Try

            ' Or evaluates both Count tests. An empty parameter list or an empty condition list
            ' gives False.
            If GLB_BlockOpeParameter.Count = 0 Or GLB_BlockOpeCondition.Count = 0 Then
                Exit Try
            End If

            Dim step_blk As Integer = 0
            Dim step_prg As Integer = 0

            ' blk and prg are reset first, so values from an earlier call cannot leak into this
            ' check when a read below fails.
            GLB_BlockEditC.blk = 0
            GLB_BlockEditC.prg = 0

            ' On the PTM path both values come from the device and need GLB_ExtCmdSupported. On
            ' the other path, blk is fixed at 1 and prg comes from a user parameter.
            If PTM Then
                If GLB_ExtCmdSupported = False Then
                    Exit Try
                Else
                    ' Or evaluates its left side first, so the MSDA_ExtStatus call has already set
                    ' Disable when it is tested. A failed read or Disable True for either status
                    ' pair gives False.
                    If MSDA_ExtStatus(2, 1, Disable, GLB_BlockEditC.blk) = False Or Disable = True Then
                        Exit Try
                    End If
                    If MSDA_ExtStatus(3, 1, Disable, GLB_BlockEditC.prg) = False Or Disable = True Then
                        Exit Try
                    End If
                End If
            Else
                ' This reads the second GLB_BlockOpeParameter entry. With only one entry the index
                ' access throws, and the Catch returns False.
                Dim Assort As Integer = GLB_BlockOpeParameter(1).Assort '// 運転指令選択
                Dim No As Integer = GLB_BlockOpeParameter(1).No
                ' Because blk is 1 on this path, the both-zero test below can never exit here.
                GLB_BlockEditC.blk = 1
                GLB_BlockEditC.prg = GLB_user_data(Assort, No)
            End If

            ' When both blk and prg are 0, nothing is selected and the result is False.
            If GLB_BlockEditC.blk = 0 AndAlso GLB_BlockEditC.prg = 0 Then
                Exit Try
            End If

            ' The first condition whose value_prog and value_block both match is taken. For
            ' example, blk 1 and prg 2 match a condition with value_block 1 and value_prog 2. With
            ' step_block 3 and step_prog 0, the result is True.
            For i As Integer = 0 To GLB_BlockOpeCondition.Count - 1
                Dim Cond As BlockOpeCondition = GLB_BlockOpeCondition(i)
                If GLB_BlockEditC.prg = Cond.value_prog AndAlso GLB_BlockEditC.blk = Cond.value_block Then
                    step_blk = Cond.step_block
                    step_prg = Cond.step_prog
                    Exit For
                End If
            Next

            ' No matching condition, or a match whose two steps are both 0, leaves the steps at 0
            ' and gives False.
            If step_blk = 0 AndAlso step_prg = 0 Then
                Exit Try
            End If
            CheckBlkeData = True

        Catch ex As Exception

        End Try

    End Function

End Class
End Namespace

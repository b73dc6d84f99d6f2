' Decides whether the alarm, fit-gain, fit-gain-2 and gain-adjustment windows of the Panaterm form
' may be opened. The check functions look for windows that must not be open at the same time,
' either by form name through UTY_IsLoad or through visibility flags. For the first conflict found
' they show a message box naming it and stop. Only when nothing conflicts do they load the needed
' definition CSV and, when PTM is nonzero, query the device. Along the way they consume
' GLB_FromWizardFlg and write properties on the default instances of FrmAlm and FrmFitGain2Load.
' CheckFitGain2Condition folds definition loading, motor-type and control-mode checks into one
' FitGain2_Senni value that MnuHyouji_Click_FitGain2_DispChk turns into -1, 0 or 1.
Option Explicit On
' 2014.11.04
'------------------------------------------------------------------------------
'File Name   : Panaterm.vb
'Description : メインプログラム（V6.0.0.0）
'
'＜修正履歴＞
'Ver.1.0.0	2004/12/24
'	05.01.20	外観検査DB対応
'		(1.2.1)		:自動調整追加対応	05.07.08
'					:モデフォロ追加対応	05.11.02
'	06.06.07	'06秋設計検査対応
'	06.09.22	排他仕様変更対応
'	07.10.19	信州対応版コピー
'	08.10.07	一括処理項目追加
'						Mode Follow
'						SYSTEM_PARA & MOTION_PROF
'						Quwith & Prof&Open
'	09.05.27	ComErr SWS対応
'	13.11.18	Aging Max 500->1000
'------------------------------------------------------------------------------   

Namespace Project1

    Partial Friend Class Panaterm
        Inherits System.Windows.Forms.Form

#Region "変数宣言"
        ''' <summary>
        ''' Returns True when the alarm window may be shown: at once if FrmAlm is already loaded,
        ''' otherwise once the alarm definition data is loaded and no conflicting window blocks it.
        ''' With GLB_Baud_High set, conflicts are only reported and the result stays False.
        ''' Otherwise FormCheck decides, and on a conflict the user is offered to close the other
        ''' windows. On that path the result is False whether or not they close, so this call never
        ''' opens the alarm window there.
        ''' </summary>
        Private Function MnuHyouji_Click_Alarm_DispChk() As Boolean
            Dim Ret As Boolean
            Dim sComExpMsg As String
            Dim sAlmExpMsg As String
            Dim fSafetyDisp As Boolean = False

            ' An already loaded alarm window skips every check, including the safety-unit query
            ' further down.
            If UTY_IsLoad("FrmAlm") Then
                Ret = True
            Else
                Ret = False
                sAlmExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Alm").ToString()
                sComExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_AlmExclusionError").ToString()

                ' Without the alarm-message CSV no alarm text can be shown. The message names the
                ' definition file by substituting its name for %FILE%.
                If CSVFILEErrorDataLoaded = False Then
                    MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError").ToString(), "%FILE%", GLB_GetDefFileName(DefFilePrm.AlarmMessage, True)) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                ElseIf GLB_Baud_High Then
                    If UTY_IsLoad("FrmAssign") Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString() & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                    ElseIf UTY_IsLoad("FrmRtexCom") Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                    ElseIf UTY_IsLoad("FrmWizard") Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString() & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                    Else
                        ' Exit Function returns the function's implicit return value, which is
                        ' False, rather than Ret. The outcome matches because Ret is still False
                        ' at this point.
                        If GLB_ComEnable = Glb0.EnumComEnable.UseRs232C Then
                            If UTY_IsLoad("FrmFft") Then
                                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT").ToString() & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                                Exit Function
                            End If
                        ElseIf PTM = 0 Then
                            If UTY_IsLoad("FrmObjectMonitor") Then
                                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                                Exit Function
                            End If

                            If UTY_IsLoad("FrmBlockEditor") Then
                                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                                Exit Function
                            End If

                            If BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then
                                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sAlmExpMsg)
                                Exit Function
                            End If
                        End If

                        ' Safety-unit alarms are fetched only when PTM is nonzero, the safety CSV
                        ' is loaded and both counts are positive. For example,
                        ' GLB_SafetyUnitInfoCount 3 with GLB_SafetyExplanationCount 0 skips the
                        ' query and leaves fSafetyDisp False.
                        If PTM <> 0 AndAlso CSVFILESafetyDataLoaded AndAlso GLB_SafetyUnitInfoCount > 0 And GLB_SafetyExplanationCount > 0 Then
                            If MSD_RecvSafetyUnitAlarm(True) Then
                                fSafetyDisp = True
                            Else
                                fSafetyDisp = False
                            End If
                        End If
                        ' The flag is written through My.Forms, so it lands on FrmAlm's default
                        ' instance. With PTM 0 nothing is written and the form keeps whatever
                        ' fSafetyDisp it already had.
                        If PTM <> 0 Then
                            My.Forms.FrmAlm.fSafetyDisp = fSafetyDisp
                        End If
                        Ret = True
                    End If
                ElseIf FormCheck() Then
                    ' Any answer other than No closes the open windows through AllClose. Ret stays
                    ' False either way, so the alarm window is not opened by this call.
                    If MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Alm_Confirm").ToString(), MsgBoxStyle.YesNo, sAlmExpMsg) <> MsgBoxResult.No Then
                        Call AllClose(48S)
                    End If
                Else
                    ' Same safety-unit handling as the high-baud path, reached here when FormCheck
                    ' reports no conflict.
                    If PTM <> 0 AndAlso CSVFILESafetyDataLoaded AndAlso GLB_SafetyUnitInfoCount > 0 And GLB_SafetyExplanationCount > 0 Then
                        If MSD_RecvSafetyUnitAlarm(True) Then
                            fSafetyDisp = True
                        Else
                            fSafetyDisp = False
                        End If
                    End If
                    If PTM <> 0 Then
                        My.Forms.FrmAlm.fSafetyDisp = fSafetyDisp
                    End If
                    Ret = True
                End If
            End If
            Return Ret
        End Function

        '2015.02.18 ------------------( FIT GAIN )-------------------
        '2015.02.27 Update--------------------------------------------
        ' 排他チェックが１つの関数で処理できないため関数を追加。
        ' FitGain2は Senniの変数があるために問題が起きている。
        '-------------------------------------------------------------
        '変数のリテラルをいれておく
        Enum FitGain2_Senni
            ''' <summary>
            ''' Result codes of CheckFitGain2Condition. FitGain2Active (0) makes
            ''' MnuHyouji_Click_FitGain2_DispChk return 0 at once. ErrToFitGain leads into its
            ''' window-exclusion checks. The other three each show their own message and yield -1.
            ''' </summary>
            FitGain2Active = 0      ' 選択可能
            ErrCtrlMode             ' ToルートでControlModeを確認する必要がある。
            ErrMotorType            ' モータタイプが異なる。
            ErrDefRead              ' 定義ファイル読み込みエラー
            ErrToFitGain            ' Toルートから辿れ！
        End Enum
        ''' <summary>
        ''' Returns True when the fit-gain window may be opened. Conflicting windows are checked in
        ''' a fixed order and only the first one found is reported. After that, the fit-gain
        ''' definition CSV must load and the device must answer a status request with a mode other
        ''' than 1 or 2. Every Exit Function yields False.
        ''' </summary>
        Friend Function MnuHyouji_Click_FitGain_DispChk() As Boolean     'V4.0L
            Dim Ret As Boolean = False
            Dim sComExpMsg As String
            Dim sFitGainExpMsg As String
            Dim sFName As String
            sComExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGainExclusionError")    'ｺﾒﾝﾄ               '20080610
            sFitGainExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGain")    'ｺﾒﾝﾄ               '20080610

            If UTY_IsLoad("FrmAssign") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign") & vbNewLine & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If
            If UTY_IsLoad("FrmRtexCom") Then    'V2.14
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If UTY_IsLoad("FrmPara") Then    'V2.14
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForPara") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If UTY_IsLoad("FrmGadj") Then    'V2.14    add 2011.06.30
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGadj") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If UTY_IsLoad("FrmObjectMonitor") Then    'V3.05 add 2011.08.22  'V4.0L
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If UTY_IsLoad("FrmBlockEditor") Then    'V3.11
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then    'V3.11 add 2015.01.26
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            'F-gain分割対応 2012.12.03 >>
            If (UTY_IsLoad("FrmDtrDiag")) Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbCrLf & _
                       sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            ' An open wizard is allowed once when GLB_FromWizardFlg is set. The flag is cleared
            ' here, before the later checks, so a failure further down still consumes it. The
            ' MppeCopy, motor-auto-setup and FFT checks run only when no wizard is loaded.
            If UTY_IsLoad("FrmWizard") Then
                If GLB_FromWizardFlg = True Then
                    GLB_FromWizardFlg = False
                Else
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If
            Else
                ' 2018.1.15 for P/PR v2.04>>
                If UTY_IsLoad("FrmMppeCopy") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If
                ' 2018.1.15 for P/PR v2.04<<

                '20141130
                If ModMotorAutoSetup.IsWindowVisible Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If
                '20141129

                If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C AndAlso UTY_IsLoad("FrmFft") Then    '2016.04.20
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If
            End If

            ' sFName is passed to CSV_GetFitGainData, and its value after that call is what the
            ' error message shows in place of %FILE%.
            sFName = ""
            If CSV_GetFitGainData(sFName) = False Then
                MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", sFName) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            ' After a successful MSDA_Status, rcv_buf(0) is read as the control mode. Values 1 and
            ' 2 block fit gain and name the mode through ControlName1 or ControlName2, while 0 or
            ' any other value passes. A failed status request is reported as not connected.
            If MSDA_Status() = True Then
                Select Case rcv_buf(0)
                    Case 1
                        MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForControlMode"), "%MODE%", GLB_PinInfomation.ControlName1) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    Case 2
                        MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForControlMode"), "%MODE%", GLB_PinInfomation.ControlName2) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                End Select
            Else
                MsgBox(rm.GetString("FrmVersion_FrmVersion_FrmVersion_Shown_NotConnect") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If
            Ret = True
            Return Ret
        End Function
        ''' <summary>
        ''' Returns -1 when fit gain 2 must not open, 0 when CheckFitGain2Condition reports
        ''' FitGain2Active, and 1 when it reports ErrToFitGain and no conflicting window is open.
        ''' The Active case returns 0 without looking at any other window; only the ErrToFitGain
        ''' branch walks the exclusion list.
        ''' </summary>
        Private Function MnuHyouji_Click_FitGain2_DispChk() As Integer
            Dim sComExpMsg As String
            Dim sFitGainExpMsg As String
            Dim ret As Integer = -1
            ' Setting the function name to -1 matters because every Exit Function below returns
            ' this value, not ret.
            MnuHyouji_Click_FitGain2_DispChk = -1
            Dim mode As Integer
            Dim stet As Boolean
            Dim sFName = ""

            sComExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGainExclusionError")    'ｺﾒﾝﾄ               
            sFitGainExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGain")    'ｺﾒﾝﾄ  

            Dim FG_R As FitGain2_Senni
            ' sFName starts empty and goes in ByRef, so the definition-file error below can name
            ' the file the check tried to read.
            FG_R = CheckFitGain2Condition(sFName)

            ' Each of the three error codes below shows its own message and leaves ret at -1.
            If FG_R = FitGain2_Senni.FitGain2Active Then
                ret = 0
            ElseIf FG_R = FitGain2_Senni.ErrDefRead Then
                MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", sFName) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
            ElseIf FG_R = FitGain2_Senni.ErrMotorType Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGainMotorTypeError") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
            ElseIf FG_R = FitGain2_Senni.ErrCtrlMode Then
                MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForNotControlMode"), "%MODE%", GLB_PinInfomation.ControlName0) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
            Else
                ' Assign select
                If UTY_IsLoad("FrmAssign") Then
                    ' Only ErrToFitGain reaches this branch, since it is the one enum value not
                    ' tested above.
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmRtexCom") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmGadj") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGadj") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmObjectMonitor") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmBlockEditor") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                ElseIf BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If
                If (UTY_IsLoad("FrmDtrDiag")) Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbCrLf & _
                           sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                ' Selretia and Spsr windows block fit gain 2, but the plain fit-gain check does
                ' not test them.
                If UTY_IsLoad("FrmSelretia") OrElse UTY_IsLoad("FrmSelretiaSetting") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSelretia") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmSpsr") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSpsr") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                ' Same one-shot wizard allowance as in MnuHyouji_Click_FitGain_DispChk, with the
                ' flag cleared before the remaining checks.
                If UTY_IsLoad("FrmWizard") Then
                    If GLB_FromWizardFlg = True Then
                        GLB_FromWizardFlg = False
                    Else
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    End If
                Else
                    If UTY_IsLoad("FrmMppeCopy") Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    End If

                    '20141130
                    If ModMotorAutoSetup.IsWindowVisible Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    End If
                    '20141129

                    If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then    '2016.04.20
                        If UTY_IsLoad("FrmFft") Then
                            MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                            Exit Function
                        End If

                        ' Unlike the plain fit-gain and gain-adjustment checks, FrmPara blocks
                        ' here only for user levels below 2, and only when the link is not
                        ' RS-232C.
                        If GLB_UserLevel < 2 Then ' OPERATION = 2
                            If UTY_IsLoad("FrmPara") Then
                                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForPara") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                                Exit Function
                            End If
                        End If
                    End If
                End If

                ' With a device attached, the current load mode is read through MSDA_ExtStatus(1,
                ' 1, ...) and stored on FrmFitGain2Load's default instance. A failed read exits
                ' with -1 through the function name. With PTM 0 nothing is read and ret becomes 1
                ' directly.
                If PTM <> 0 Then
                    If MSDA_ExtStatus(1, 1, stet, mode) = False Then Exit Function
                    My.Forms.FrmFitGain2Load.Curloadmode = mode
                End If
                ret = 1
            End If

            Return ret


        End Function
        ''' <summary>
        ''' Chooses the path fit gain 2 may take. FName is passed through to CSV_GetFitGain2Data.
        ''' With PTM 0 only that load counts: failure gives ErrDefRead and success gives
        ''' FitGain2Active. With PTM nonzero a failed load never gives ErrDefRead; the motor data
        ''' from MSDA_ExtStatus(5, 1, ...) picks ErrToFitGain or ErrMotorType instead.
        ''' </summary>
        Private Function CheckFitGain2Condition(ByRef FName As String) As FitGain2_Senni
            Dim MotorMatch As Boolean                ' True = Active
            Dim MotorNum As FG2_MoterType = FG2_MoterType.Set_Other
            Dim Status As Boolean
            Dim ret As FitGain2_Senni

            ret = FitGain2_Senni.FitGain2Active
            MotorMatch = True

            ' The definition file is loaded before the device query so that its result is
            ' available in both PTM branches.
            Status = CSV_GetFitGain2Data(FName)
            If PTM <> 0 Then
                ' The Boolean result of this call is not checked. MotorMatch and MotorNum as they
                ' stand afterwards drive the branches below, having started as True and Set_Other.
                Call MSDA_ExtStatus(5, 1, MotorMatch, MotorNum)

                If Status = True Then
                    ' With a matching motor, the configured GLB_FG2_MoterType must be Set_Normal
                    ' or Set_Linear; any other value gives ErrMotorType.
                    If MotorMatch Then
                        If (GLB_FG2_MoterType <> FG2_MoterType.Set_Normal) And (GLB_FG2_MoterType <> FG2_MoterType.Set_Linear) Then
                            'モータ接続失敗フラグが立っている。
                            ret = FitGain2_Senni.ErrMotorType
                        End If
                    Else
                        ' Without a match, the reported MotorNum must be Normal or Linear and also
                        ' equal GLB_FG2_MoterType. For example, device Set_Linear against
                        ' configured Set_Normal gives ErrMotorType, as does any other MotorNum.
                        Select Case MotorNum
                            Case FG2_MoterType.Set_Normal, FG2_MoterType.Set_Linear
                                ' for tuning no motor
                                ' high loggerから開かれた場合
                                If MotorNum <> GLB_FG2_MoterType Then
                                    ret = FitGain2_Senni.ErrMotorType
                                End If
                            Case Else
                                ret = FitGain2_Senni.ErrMotorType
                        End Select
                    End If
                    ' Control mode is checked only when the motor checks passed. A nonzero
                    ' com.rcv_buf(0) after MSDA_Status gives ErrToFitGain if GLB_FG2_MoterType is
                    ' 0, and ErrCtrlMode otherwise. A failed MSDA_Status leaves the result at
                    ' FitGain2Active.
                    If ret = FitGain2_Senni.FitGain2Active Then
                        If MSDA_Status() Then
                            If com.rcv_buf(0) > 0 Then
                                Select Case GLB_FG2_MoterType
                                    Case 0      'Torque Mode
                                        ret = FitGain2_Senni.ErrToFitGain
                                    Case Else
                                        ret = FitGain2_Senni.ErrCtrlMode
                                End Select
                            End If
                        End If
                    End If
                Else
                    ' The definition load failed with a device attached. A matching motor, or an
                    ' unmatched MotorNum of 0, yields ErrToFitGain; any other MotorNum yields
                    ' ErrMotorType.
                    If MotorMatch Then
                        ret = FitGain2_Senni.ErrToFitGain
                    Else
                        Select Case MotorNum
                            Case 0      'Tourque Mode モータリストなし
                                ret = FitGain2_Senni.ErrToFitGain
                            Case Else
                                ret = FitGain2_Senni.ErrMotorType
                        End Select
                    End If
                End If

            ElseIf Status = False Then
                ' Reached only with PTM 0, because the nonzero case is fully handled in the branch
                ' above.
                Return FitGain2_Senni.ErrDefRead
            End If

            Return ret
        End Function
        ' 2018.1.15 for P/PR v2.04>>
        Private Function MnuHyouji_Click_Gadj_DispChk() As Boolean
            ' Returns True when the gain-adjustment window may open. Assign, RtexCom and Para
            ' windows always block. If any of the four fit-gain forms is loaded, the wizard flag
            ' alone decides and the other window checks are skipped. Otherwise ObjectMonitor, both
            ' block editors, DtrDiag and then the wizard, MppeCopy and motor-auto-setup group are
            ' checked in that order.
            Dim Ret As Boolean = False
            Dim sComExpMsg As String
            Dim sFitGainExpMsg As String

            sComExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_GadjExclusionError")    'ｺﾒﾝﾄ              
            ' Despite its name, sFitGainExpMsg holds the gain-adjustment caption that titles every
            ' message box in this function.
            sFitGainExpMsg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Gadj")    'ｺﾒﾝﾄ              


            If UTY_IsLoad("FrmAssign") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign") & vbNewLine & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If
            If UTY_IsLoad("FrmRtexCom") Then    'V2.14
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If UTY_IsLoad("FrmPara") Then    'V2.14
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForPara") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If

            If UTY_IsLoad("FrmFitGain") OrElse UTY_IsLoad("FrmFitGain2") OrElse UTY_IsLoad("FrmFitGain2Result") OrElse UTY_IsLoad("FrmFitGain2Load") Then    'V2.14
                ' A pending GLB_FromWizardFlg lets gain adjustment open once alongside a fit-gain
                ' form, and the flag is cleared as it is used.
                If GLB_FromWizardFlg = True Then
                    GLB_FromWizardFlg = False
                Else
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If
            Else
                If UTY_IsLoad("FrmObjectMonitor") Then    'V3.05 add 2011.08.22  'V4.0L
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmBlockEditor") Then    'V3.11
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then    'V3.11 add 2015.01.26
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                If UTY_IsLoad("FrmDtrDiag") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbCrLf & _
                           sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                    Exit Function
                End If

                ' Same one-shot wizard allowance as the fit-gain checks; MppeCopy and motor auto
                ' setup are tested only when no wizard is loaded.
                If UTY_IsLoad("FrmWizard") Then
                    If GLB_FromWizardFlg = True Then
                        GLB_FromWizardFlg = False
                    Else
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    End If
                Else
                    If UTY_IsLoad("FrmMppeCopy") Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    End If

                    '20141130
                    If ModMotorAutoSetup.IsWindowVisible Then
                        MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                        Exit Function
                    End If
                    '20141129
                End If
            End If

            ' The auto-gain-tuning definition file must load; the message takes its name from
            ' GLB_GetDefFileName.
            If CSV_GetAutoGainTuningData() = False Then
                MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", GLB_GetDefFileName(DefFilePrm.AutoGainTuning, True)) & vbCrLf & sComExpMsg, MsgBoxStyle.OkOnly, sFitGainExpMsg)
                Exit Function
            End If
            ' OrElse short-circuits, so RcvGadjPara runs only with a device attached (PTM
            ' nonzero), and a False result from it keeps Ret False. With PTM 0 no parameters are
            ' read and the check passes.
            If PTM = 0 OrElse RcvGadjPara() Then
                Ret = True
            End If
            Return Ret
        End Function
        ' 2018.1.15 for P/PR v2.04<<

#End Region

    End Class

End Namespace

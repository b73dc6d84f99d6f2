' Decides whether the parameter window or the monitor window may be opened, returning True to
' proceed and False to stop. Each function returns True at once if its own window is already
' loaded. When com.GLB_Baud_High is set, it walks an ElseIf chain of other windows that can block
' opening and shows an exclusion message for the one that does. Otherwise, if FormCheck reports
' open forms, the user is asked to confirm and those forms are closed through AllClose. The
' monitor check also loads definition data, then reads amplifier state and monitor data from the
' drive before it can succeed.
Imports System.Text
Imports BlockEditor2.Model
Imports BlockEditor2.Common
Imports FFTTuning
Imports System.IO.MemoryMappedFiles
Imports System.IO
Imports BlockEditor2.Model.Helper
Imports PANATERM.Function
Imports PANATERM.Common
Imports PANATERM.Model
Imports TuneLib
Imports System.Windows.Interop

Namespace Project1
Partial Friend Class Panaterm
    Inherits Form

#Region "[Method]Event(Method)"

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Sub    : パラメータ選択チェック
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Function MnuHyouji_Click_Para_DispChk() As Boolean
        Dim RtnCode As Boolean
        Dim StrPls As String
        Dim Msg As String

        ' An already loaded parameter window needs no checks and is reported as openable.
        If uty.UTY_IsLoad("FrmPara") Then
            RtnCode = True
            Return RtnCode
        End If

        RtnCode = False

        ' StrPls is the title of every message box in this function, and Msg is appended under
        ' each exclusion text.
        StrPls = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Para")
        ' Only the first matching ElseIf branch is evaluated. If FrmAssign and FrmFft are both
        ' loaded, only the Assign error is shown. A branch that does not return falls through to
        ' the True result below.
        If com.GLB_Baud_High Then
            Msg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ParaExclusionError")
            If uty.UTY_IsLoad("FrmAssign") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmRtexCom") Then
                ' With GLB_RtexComFlg set, a loaded RTEX window does not block, and control
                ' reaches RtnCode = True.
                If Not Glb0.GLB_RtexComFlg Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & Msg, , StrPls)
                    Return RtnCode
                End If
            ElseIf uty.UTY_IsLoad("FrmGadj") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGadj") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmFitGain") OrElse
                uty.UTY_IsLoad("FrmFitGain2Load") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmWizard") Then
                ' A request coming from the wizard consumes the flag by resetting it, so only that
                ' one request passes. A later request while the wizard is still loaded gets the
                ' error.
                If Glb0.GLB_FromWizardFlg Then
                    Glb0.GLB_FromWizardFlg = False
                Else
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard") & vbCrLf & Msg, , StrPls)
                    Return RtnCode
                End If
            ElseIf uty.UTY_IsLoad("FrmObjectMonitor") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmBlockEditor") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf BlockEditorManager.Instance.IsWindowVisible Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmDtrDiag") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmMppeCopy") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbCrLf & Msg, , StrPls)
                Return RtnCode
            ElseIf ModMotorAutoSetup.IsWindowVisible() Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & vbCrLf & Msg, , StrPls)
                Return RtnCode
                '高速通信時は、FFT立ち上げ可
            ElseIf Glb0.GLB_ComEnable = Glb0.EnumComEnable.UseRs232C Then
                If uty.UTY_IsLoad("FrmFft") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT") & vbCrLf & Msg, , StrPls)
                    Return RtnCode
                End If
            ElseIf Glb0.GLB_UserLevel < 2 Then
                If uty.UTY_IsLoad("FrmFitGain2") OrElse
                    uty.UTY_IsLoad("FrmFitGain2Result") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain") & vbCrLf & Msg, , StrPls)
                    Return RtnCode
                End If
            End If

            RtnCode = True
            Return RtnCode
        End If

        ' At normal speed, open forms need confirmation. No returns False, and Yes passes 16 to
        ' AllClose. RtnCode is not changed on either path, so both return False.
        If FormCheck() Then
            If MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Para_Confirm"), MsgBoxStyle.YesNo, StrPls) = MsgBoxResult.No Then
                Return RtnCode
            End If
            Call AllClose(CShort(16))
        Else
            RtnCode = True
            Return RtnCode
        End If

        Return RtnCode
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Sub    : モニタ選択チェック
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Function MnuHyouji_Click_Monitor_DispChk() As Boolean
        Dim RtnCode As Boolean
        Dim Msg As String
        Dim StrMon As String
        Dim StrPls As String

        ' An already loaded monitor window is reported as openable without loading data or talking
        ' to the drive.
        If uty.UTY_IsLoad("FrmMonitor") Then
            RtnCode = True
            Return RtnCode
        End If

        RtnCode = False
        ' The flag is cleared before any monitor read, so a value left from an earlier attempt
        ' cannot pick the error message below.
        PVT_DispMonOprErrF = False


        ' Msg is appended to every error message, and StrMon is used as the title of every message
        ' box.
        Msg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_MonitorExclusionError").ToString
        StrMon = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Monitor").ToString
        'GLB データ読込み

        If Not CsvFil.CSV_GetPinData() Then
            StrPls = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError").ToString
            MsgBox(Replace(StrPls, "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.PinAssign, True)) & vbCrLf & Msg, , StrMon)
            Return RtnCode
        End If

        'オブジェクトモニタデータ取込み
        If GLB_PinInfomation.HomeOffset Then
            If Not CsvFil.CSV_GetObjectMonitor() Then
                StrPls = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError").ToString
                MsgBox(Replace(StrPls, "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.ObjectMonitor, True)) & vbCrLf & Msg, , StrMon)
                Return RtnCode
            End If

            For i As Integer = 0 To Glb0.GLB_GP_ParaCount - 1
                GLB_GP_Para(i).Value = "-"
            Next i
        End If

        If com.GLB_Baud_High Then
            Msg = rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_MonitorExclusionError").ToString
            ' This exclusion chain is shorter than the parameter one. A loaded RTEX window blocks
            ' here regardless of GLB_RtexComFlg.
            If uty.UTY_IsLoad("FrmAssign") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString & vbCrLf & Msg, , StrMon)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmRtexCom") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & Msg, , StrMon)
                Return RtnCode
            ElseIf uty.UTY_IsLoad("FrmWizard") Then
                MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString & vbCrLf & Msg, , StrMon)
                Return RtnCode
            ElseIf Glb0.GLB_ComEnable = Glb0.EnumComEnable.UseRs232C Then
                '高速通信時は、FFT立ち上げ可
                If uty.UTY_IsLoad("FrmFft") Then
                    MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT").ToString & vbCrLf & Msg, , StrMon)
                    Return RtnCode
                End If
            End If

            'ドライブパラメータのアンプ種別、SWの現在状況をモニタする
            SetGLB_Amplifier()
            SetExtGLB_Amplifier()

            ' A failed read shows a message only for 232 or 485 communication types, and other
            ' types return False silently. PVT_DispMonOprErrF chooses between the communication
            ' error and the speed error text.
            If Not RcvMonitorData() Then
                If Glb0.GLB_CommType = Glb0.EnumCommType.use232 Or
                Glb0.GLB_CommType = Glb0.EnumCommType.use485 Then
                    If Not PVT_DispMonOprErrF Then
                        MsgBox(rm.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication") & vbCrLf & Msg, , StrMon)
                    Else
                        MsgBox(rm.GetString("Panaterm_Panaterm_CheckTcmbSpeed_ErrorMsg"), , StrMon)
                    End If
                End If
                Return RtnCode
            End If
            RtnCode = True
            Return RtnCode
        End If

        ' This is the same confirm step as for parameters. Answering Yes closes forms with
        ' ExtInputSignal_Limit as the argument and returns False without reading the drive.
        If FormCheck() Then
            If MsgBox(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Monitor_Confirm").ToString, MsgBoxStyle.YesNo, StrMon) = MsgBoxResult.No Then
                Return RtnCode
            End If
            Call AllClose(CShort(ExtInputSignal_Limit))
        Else
            'ドライブパラメータのアンプ種別、SWの現在状況をモニタする
            SetGLB_Amplifier()
            SetExtGLB_Amplifier()

            If Not RcvMonitorData() Then
                If Glb0.GLB_CommType = Glb0.EnumCommType.use232 Or
                Glb0.GLB_CommType = Glb0.EnumCommType.use485 Then
                    If Not PVT_DispMonOprErrF Then
                        MsgBox(rm.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication") & vbCrLf & Msg, , StrMon)
                    Else
                        MsgBox(rm.GetString("Panaterm_Panaterm_CheckTcmbSpeed_ErrorMsg"), , StrMon)
                    End If
                End If
                Return RtnCode
            End If
            ' True is reached only after a successful RcvMonitorData.
            RtnCode = True
        End If

        Return RtnCode
    End Function

#End Region

End Class
End Namespace

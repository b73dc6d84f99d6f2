' Decides whether each monitor, diagnosis or utility window may open, showing a localized message
' and returning False when it may not. Most checks start by returning True if the requested window
' is already loaded. They then test conflicting windows with UTY_IsLoad, and the first hit ends
' the check with a message titled by CommandName. After the window checks, most load definition
' CSV data and test support flags. The block monitor path also seeds GLB_GP_Para and pulls live
' amplifier data through RcvBlkMonitorData into GLB_Amplifier and GLB_AmplifierExt. The battery
' refresh, RTEX and gantry checks can instead offer to close everything through FormCheck and
' AllClose, and those paths end with False.
Imports Project1.DefFil
Imports Project1.DspDat
Imports Project1.FitGainSub



Namespace Project1
Partial Class Panaterm
    Inherits System.Windows.Forms.Form

    '    ========================================================================================
    '        WELVAREX 定数
    '    ========================================================================================
    'モニタ系インデックス

    '    ========================================================================================
    '       モニター関連処理
    '    ========================================================================================
    '   -------------------------------------------------------------------------
    '       機能            :   Ｐモニタ画面の表示チェック処理
    '       返り値          :   True/False  = OK/NG
    '       機能説明        :  
    '       備考            :  
    '   -------------------------------------------------------------------------
    Private Function MnuHyouji_Click_Prgm_DispChk() As Boolean

        ' The program monitor is accepted at once when already open, so the conflict checks and
        ' the definition load below run only for a first opening.
        MnuHyouji_Click_Prgm_DispChk = True

        'フォームがロードされているとき
        If (UTY_IsLoad("FrmProgMonitor")) Then
            Return True
        End If

        'ロードされていないとき
        MnuHyouji_Click_Prgm_DispChk = False
        ' Each refusal below shows the conflict-specific text, a line break, then this command's
        ' exclusion text, with CommandName as the caption; the first matching check returns, so
        ' the order of the checks decides which message appears.
        Dim ExclusionError As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ProgramableMonitorExclusionError").ToString
        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ProgramableMonitor").ToString
        'フォームがロードされているとき(各機能画面タイトル、ロード時の定義File読込み状態等)
        If (UTY_IsLoad("FrmAssign")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign").ToString + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmRtexCom")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmWizard")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard").ToString + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmObjectMonitor")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForObjectMonitor") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        '定義ファイル読込み失敗時
        Dim dirpath As String
        ' dirpath is reset and passed to CSV_GetBlockEditorData; whatever it holds after the call
        ' is substituted for %FILE% in the failure message.
        dirpath = ""
        If (CSV_GetBlockEditorData(dirpath) <> True) Then
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError"), "%FILE%", dirpath) + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        ' The extended-command flag is tested only after the definition file has loaded, so a load
        ' failure is reported ahead of an unsupported device.
        If (GLB_ExtCmdSupported = False) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditorDisableError") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If


        Dim i As Integer
        ' Every program monitor parameter value is reset to the string "0" before the window
        ' opens; with GLB_GP_ParaCount at 0 the loop does nothing.
        For i = 0 To GLB_GP_ParaCount - 1
            GLB_GP_Para(i).Value = "0"
        Next i

        Return True

    End Function

    ''' <summary>
    ''' Follows the program monitor check with the same window conflicts plus two more: Block Editor
    ''' 2 and the window tested by IsWindowVisible(). It loads the block monitor definitions
    ''' instead, and it succeeds only if RcvBlkMonitorData also succeeds.
    ''' </summary>
    Private Function MnuHyouji_Click_Blkm_DispChk() As Boolean

        MnuHyouji_Click_Blkm_DispChk = True

        'フォームがロードされているとき
        If (UTY_IsLoad("FrmBlockMonitor")) Then
            Return True
        End If

        'ロードされていないとき
        MnuHyouji_Click_Blkm_DispChk = False
        Dim ExclusionError As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockMonitorExclusionError").ToString
        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockMonitor").ToString
        'フォームがロードされているとき(各機能画面タイトル、ロード時の定義File読込み状態等)
        If (UTY_IsLoad("FrmAssign")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign").ToString + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmRtexCom")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmWizard")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard").ToString + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmObjectMonitor")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForObjectMonitor") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        ' Block Editorが起動中の場合
        If (BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor2") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        ' The parameterless IsWindowVisible() is a separate check from the BlockEditorManager
        ' property above; its message key names motor auto setup.
        If IsWindowVisible() Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        '定義ファイル読込み失敗時
        Dim dirpath As String
        dirpath = ""
        If (CSV_GetBlockMonitorData(dirpath) <> True) Then
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError"), "%FILE%", dirpath) + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (GLB_ExtCmdSupported = False) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BlockEditorDisableError") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        Dim i As Integer
        For i = 0 To GLB_GP_ParaCount - 1
            ' Unlike the program monitor, each value is seeded from GLB_user_data using the
            ' entry's own Assort and No as indices, so the monitor starts from the parameter
            ' values already held.
            GLB_GP_Para(i).Value = GLB_user_data(GLB_GP_Para(i).Assort, GLB_GP_Para(i).No)
        Next i

        ' A communication failure while reading the first monitor data keeps the window from
        ' opening even though all the checks passed.
        If RcvBlkMonitorData() Then
            Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' Reads live data for the block monitor. It first requests single parameters for irreversible
    ''' DI/DO pin assignments, then takes one monitor reply and unpacks it into GLB_Amplifier, then
    ''' reads I/O status into GLB_AmplifierExt. When PTM is 0 no communication happens and True is
    ''' returned.
    ''' </summary>
    Private Function RcvBlkMonitorData() As Boolean

        Dim i As Integer
        Dim Rcv_idx As Integer

        ' Four elements, indices 0 to 3, are handed to MSDA_Monitor.
        Dim buf(3) As Short

        Rcv_idx = 0
        Dim rcv_buf_idx As Integer
        rcv_buf_idx = 0
        ' Setting the function value to False makes every Exit Function below report failure.
        RcvBlkMonitorData = False


        'コネクション時
        If (PTM <> 0) Then

            ' A parameter is requested only for DI or DO entries whose Irrever is True and whose
            ' ParamAssortment and ParamNo are both set, that is, not -1.
            For i = 0 To GLB_PinAssign.Length - 1
                With GLB_PinAssign(i)
                    If ((.CommunicationKind = "DI") Or _
                        (.CommunicationKind = "DO")) _
                        And _
                        (.Irrever = True) Then
                        '初期値表示の時
                        If (.ParamAssortment <> -1) And _
                            (.ParamNo <> -1) Then
                            ' A failed read aborts the whole receive only when COM_Err(128)
                            ' returns False; otherwise the loop moves on to the next pin.
                            If (MSDA_RecvOnePara(.ParamAssortment, .ParamNo) <> True) And _
                                (COM_Err(128) = False) Then
                                Exit Function
                            End If
                        End If
                    End If
                End With
            Next i

            ' This passes timect as False; the gantry check makes the same call with True.
            Dim timect As Boolean = False
            If MSDA_Monitor(buf, timect) = False Then
                Exit Function
            End If

            'アナログモニタのみ抽出

            For i = 0 To 25
                ' Entries 0 to 25 are four-byte values: entry i uses rcv_buf(i*4) through (i*4+3),
                ' with the highest offset passed first, matching the single-byte entries below
                ' that pass their byte last. For example, i = 2 passes bytes 11, 10, 9 and 8.
                Rcv_idx = i * 4
                With GLB_Amplifier(i)
                    .No = i
                    .Value = UTY_BtoL(com.rcv_buf(Rcv_idx + 3), _
                                      com.rcv_buf(Rcv_idx + 2), _
                                      com.rcv_buf(Rcv_idx + 1), _
                                      com.rcv_buf(Rcv_idx))
                End With
            Next i

            ' 26 four-byte entries fill offsets 0 to 103, so the one-byte area starts at 104;
            ' entries 26 to 55 take one byte each, offsets 104 to 133.
            Rcv_idx = 104
            For i = 26 To 55
                With GLB_Amplifier(i)
                    .No = i
                    .Value = UTY_BtoL(0, 0, 0, com.rcv_buf(Rcv_idx))
                    Rcv_idx = Rcv_idx + 1
                End With
            Next i

            ' The reads below come after this call and use offsets unrelated to the monitor layout
            ' above, so they must stay after it.
            If MSDA_IOStatus() = False Then
                Exit Function
            End If


            ' The +1 shifts each offset by one: Input combines rcv_buf(10) to (13) and Output
            ' combines rcv_buf(22) to (25), highest byte offset first.
            With GLB_AmplifierExt
                .Input = UTY_BtoL(com.rcv_buf(12 + 1), _
                                  com.rcv_buf(11 + 1), _
                                  com.rcv_buf(10 + 1), _
                                  com.rcv_buf(9 + 1))
                .Output = UTY_BtoL(com.rcv_buf(24 + 1), _
                                   com.rcv_buf(23 + 1), _
                                   com.rcv_buf(22 + 1), _
                                   com.rcv_buf(21 + 1))
            End With


        End If

        ' Reached with True both after a full read and when PTM is 0 and nothing was requested.
        Return True


    End Function


    '    ========================================================================================
    '       バッテリーリフレッシュ関連処理
    '    ========================================================================================
    '    ---------------------------------------------------------------------
    '     機能       : バッテリーリフレッシュ画面の表示チェック処理
    '     返り値     : True/False    : OK/NG
    '     機能説明   : 
    '     備考       :
    '    ---------------------------------------------------------------------
    Private Function MnuHyouji_Click_Bate_DispChk() As Boolean

        '------------------------------------------------------
        '   既にフォームがロードされている場合
        '------------------------------------------------------
        If (UTY_IsLoad("FrmBatteryRefresh")) Then
            ' An already loaded battery refresh window is accepted without any further checks.
            Return True
        End If

        Dim ExclusionError As String
        '------------------------------------------------------
        '   フォームがロードされていないとき
        '------------------------------------------------------
        '親ターミナルからの制御を考慮し、IsLoad関数を使用
        '共通して、アラームが発生している場合、停止と二重起動を除外する
        MnuHyouji_Click_Bate_DispChk = False

        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BatteryRefresh").ToString

        '------------------------------------------------------
        '   高速通信を行う場合は、ここで排他チェックをとる
        '------------------------------------------------------
        If (GLB_Baud_High = True) Then
            ' Conflict windows are checked only when GLB_Baud_High is True, and passing them
            ' returns True without going through the FormCheck path below.
            ExclusionError = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_BatteryRefreshExclusionError").ToString
            If (UTY_IsLoad("FrmAssign")) Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign").ToString + vbCrLf & ExclusionError, , CommandName)
                Return False
            End If
            If (UTY_IsLoad("FrmRtexCom")) Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") + vbCrLf & ExclusionError, , CommandName)
                Return False
            End If
            If (UTY_IsLoad("FrmWizard")) Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard").ToString + vbCrLf & ExclusionError, , CommandName)
                Return False
            End If
            If IsWindowVisible() Then
                MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") + vbCrLf & ExclusionError, , CommandName)
                Return False
            End If
            Return True
        End If

        ' When FormCheck() reports True, the user is asked to confirm. No leaves the result False;
        ' Yes calls AllClose(352) and still exits with False, so this call never opens the window
        ' on that path.
        If (FormCheck()) Then
            If (MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Monitor_Confirm").ToString(), MsgBoxStyle.YesNo, CommandName) = MsgBoxResult.No) Then
                Exit Function
            End If
            Call AllClose(CShort(352))
            Exit Function
        End If

        Return True
    End Function

    Private Function MnuHyouji_Click_Diag_DispChk() As Boolean

        Dim DtrDiagMsgCnt As Integer


        ' The result starts as False, so every Exit Function in this check refuses the diagnosis
        ' window.
        MnuHyouji_Click_Diag_DispChk = False

        'フォームがロードされているとき
        If (UTY_IsLoad("FrmDtrDiag")) Then
            Return True
        End If

        'ロードされていないとき
        Dim ExclusionError As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DeteriorationDiagnosisExclusionError").ToString
        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DeteriorationDiagnosis").ToString

        'フォームがロードされているとき(各機能画面タイトル、ロード時の定義File読込み状態等)
        If (UTY_IsLoad("FrmAssign")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign").ToString + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmRtexCom")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        If (UTY_IsLoad("FrmWizard")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard").ToString + vbCrLf & ExclusionError, , CommandName)
            Return False
        End If

        ' The nested tests jump to _Exit only when none of the four fit gain forms is loaded; if
        ' any one is loaded, control falls through to the fit gain message.
        If (UTY_IsLoad("FrmFitGain") = False) Then
            If (UTY_IsLoad("FrmFitGain2") = False) Then
                If (UTY_IsLoad("FrmFitGain2Result") = False) Then
                    If (UTY_IsLoad("FrmFitGain2Load") = False) Then
                        GoTo _Exit
                    End If
                End If
            End If
        End If

        MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") + vbCrLf & ExclusionError, , CommandName)
        Exit Function

_Exit:

        '共通して、アラームを発生している場合、停止と二重起動を除外する
        If (UTY_IsLoad("FrmPara")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForPara") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmGadj")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForGadj") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmObjectMonitor")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForObjectMonitor") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmBlockEditor")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        ' Block Editorが起動中の場合
        If (BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor2") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmMppeCopy")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If IsWindowVisible() Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        '定義ファイル読込み失敗時
        If (CSV_GetSignMonitorData(GLB_GetDefFilePath(DefFilePrm.SignMonitor, True)) <> True) Then
            ' The file is loaded from the path given by GLB_GetDefFilePath, but the message shows
            ' the name from GLB_GetDefFileName.
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError"), "%FILE%", GLB_GetDefFileName(DefFilePrm.SignMonitor, True)) + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        'Diagnosis対応チェック
        If (GLB_SignFacterCount < 0 Or GLB_SignConditionCount < 0 Or GLB_SignMonitorCount < 0) Then
            ' A negative factor, condition or monitor count after loading the sign monitor
            ' definitions is treated as diagnosis not being supported.
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DeteriorationDiagnosisNotCompatible") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If
        ' A zero result from MSDA_GetDiagnosisData(1, ...) gives the same not-compatible refusal
        ' as the definition counts above.
        If MSDA_GetDiagnosisData(1, DtrDiagMsgCnt) = 0 Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DeteriorationDiagnosisNotCompatible") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        Return True
    End Function

    ''' <summary>
    ''' The RTEX definition file is loaded before the already-loaded test, so a load failure refuses
    ''' the command even while the window is open. If the window is not open, FormCheck decides
    ''' between returning True and asking to close everything.
    ''' </summary>
    Private Function MnuHyouji_Click_Rtex_DispChk() As Boolean

        MnuHyouji_Click_Rtex_DispChk = False

        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_RtexCom") 'フォームタイトル
        Dim ExclusionError As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_RtexComExclusionError")

        '定義ファイル読込み失敗時
        If (CSV_GetRtexMonitorData(GLB_GetDefFilePath(DefFilePrm.RtexMonitor, True)) <> True) Then
            MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError").ToString, "%FILE%", GLB_GetDefFileName(DefFilePrm.RtexMonitor, True)) + vbCrLf & ExclusionError, _
                    , CommandName)
            Exit Function
        End If

        '共通して、アラームを発生している場合、停止と二重起動を除外する
        '既にフォームがロードされている場合
        If (UTY_IsLoad("FrmRtexCom")) Then
            Return True
        End If

        'フォームがロードされているとき(各機能画面タイトル、ロード時の定義File読込み状態等)
        '親ターミナルからの制御を考慮し、IsLoad関数を使用
        '------------------------------------------------------
        '   実行中である場合・・・終了OK?
        '------------------------------------------------------
        If (FormCheck()) Then
            If (MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_RtexCom_Confirm").ToString(), MsgBoxStyle.YesNo, GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_RtexCom").ToString) = MsgBoxResult.No) Then
                Exit Function
            End If

            ' After AllClose(384) the function runs off its end with the value still False.
            Call AllClose(CShort(384))
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Has no already-loaded shortcut, so every call runs the full conflict list and then the
    ''' device capability test at the end.
    ''' </summary>
    Friend Function MnuHyouji_Click_Mppe_DispChk() As Boolean

        MnuHyouji_Click_Mppe_DispChk = False

        Dim ExclusionError As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_MppeInfoCopyExclusionError")
        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_MppeInfoCopy") 'フォームタイトル
        'フォームがロードされているとき(各機能画面タイトル、ロード時の定義File読込み状態等)
        If (UTY_IsLoad("FrmPara")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForPara") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmGadj")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForGadj") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        '共通して、アラームを発生している場合、停止と二重起動を除外する
        If (UTY_IsLoad("FrmFitGain") = False) Then
            ' The fit gain forms are tested in a different order than in the diagnosis check, but
            ' only the same condition, none of the four being loaded, reaches _Exit.
            If (UTY_IsLoad("FrmFitGain2Load") = False) Then
                If (UTY_IsLoad("FrmFitGain2") = False) Then
                    If (UTY_IsLoad("FrmFitGain2Result") = False) Then
                        GoTo _Exit
                    End If
                End If
            End If
        End If
        MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") + vbCrLf & ExclusionError, , CommandName)
        Exit Function
_Exit:

        If (UTY_IsLoad("FrmAssign")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If
        If (UTY_IsLoad("FrmSelretia") = False) Then
            If (UTY_IsLoad("FrmSelretiaSetting") = False) Then
                GoTo _Exit2
            End If
        End If
        ' Reached when FrmSelretia or FrmSelretiaSetting is loaded. With neither loaded, control jumps to
        ' _Exit2.
        MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForSelretia") + vbCrLf & ExclusionError, , CommandName)
        Exit Function
_Exit2:
        If (UTY_IsLoad("FrmAadj")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAadj") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmSpsr")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForSpsr") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmRtexCom")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If
        If (UTY_IsLoad("FrmObjectMonitor")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForObjectMonitor") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If
        If (UTY_IsLoad("FrmBlockEditor")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        ' Block Editorが起動中の場合
        If (BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor2") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmDtrDiag")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If (UTY_IsLoad("FrmWizard")) Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        If IsWindowVisible() Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        'Mppeを搭載していないとき
        If (GLB_user_data(16, 0) <> 7 OrElse (GLB_ParaMenu(18, 9).Attrib And 384) <> 0) Then
            ' Copying is refused unless GLB_user_data(16, 0) equals 7 and GLB_ParaMenu(18,
            ' 9).Attrib has no bit of the mask 384 (256 + 128) set; OrElse skips the attribute
            ' test once the first value differs.
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_MppeInfoCopyNotCompatible") + vbCrLf & ExclusionError, , CommandName)
            Exit Function
        End If

        Return True

    End Function

    ''' <summary>
    ''' Has no window conflict list. When FormCheck() is True it offers AllClose(432) and returns
    ''' False either way. Otherwise it loads the series type if needed, the object monitor and pin
    ''' assignment definitions, prepares GLB_Amplifier, and takes one monitor reading when
    ''' connected.
    ''' </summary>
    Friend Function MnuHyouji_Click_Gantry_DispChk() As Boolean

        MnuHyouji_Click_Gantry_DispChk = False

        Dim ExclusionError As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_GantryExclusionError").ToString
        Dim CommandName As String = GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Gantry").ToString 'フォームタイトル

        If (FormCheck()) Then
            If (MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Gantry_Confirm").ToString(), MsgBoxStyle.YesNo, CommandName) = MsgBoxResult.No) Then
                Exit Function
            End If
            Call AllClose(CShort(432))
        Else
            Dim DefData As String
            ' The series type is loaded only when GLB_ComType is still Nothing, so a type that is
            ' already set is kept.
            If (GLB_ComType Is Nothing) Then
                DefData = "SeriesType"
                FIL_LoadSeriesType(DefData)
            End If

            Dim objmoni_csv As Boolean
            objmoni_csv = CSV_GetObjectMonitor()
            If (objmoni_csv <> True) Then
                ' This message shows the full path from GLB_GetDefFilePath, where the other
                ' definition errors show only the file name.
                MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError"), "%FILE%", GLB_GetDefFilePath(DefFilePrm.ObjectMonitor, True)) + vbCrLf & ExclusionError, , CommandName)
                Exit Function
            End If

            Dim pinassign_csv As Boolean
            pinassign_csv = CSV_GetPinData()
            If (pinassign_csv <> True) Then
                MsgBox(Replace(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_DefFileError").ToString, "%FILE%", GLB_GetDefFileName(DefFilePrm.PinAssign, True)) + vbCrLf & ExclusionError, , CommandName)
                Exit Function
            End If

            ' SetGLB_Amplifier runs only after both definition files have loaded, and before the
            ' monitor request.
            Call SetGLB_Amplifier()
            If (PTM <> 0) Then
                Dim buf(3) As Short
                ' timect is True here, unlike the False passed by RcvBlkMonitorData; a failed
                ' reading refuses the gantry window.
                Dim timect As Boolean = True

                If MSDA_Monitor(buf, timect) = False Then
                    Exit Function
                End If
            End If

            Return True
        End If
    End Function

End Class

End Namespace

' Extends the monitor form with layout constants, grid row structures, a home-offset write
' handler, reactions to communication loss, resume and end, and an Operate menu that mirrors the
' toolbar. The home-offset handler runs a strict sequence: an exclusion check against other open
' forms, two confirmations, a parameter receive, the offset calculation, then a set-bit, send,
' FrmOdsEEP.Exec and clear-bit cycle on one parameter. StopFlg is shared across the handlers and
' marks work in progress. ConnectError saves the three timer stop flags into buf_ fields, and
' ConnectResume puts them back only when its checks pass. The menu handlers add no logic of their
' own and route every action through Tcmd_Click.
Option Strict Off
Option Explicit On

#Region "インポート"
Imports System.Windows.Forms

#End Region

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "設定"
#Region "ローカル変数"

#End Region

#Region "コントロール"

#End Region

    '定数の定義
#Region "定数"
    Private Enum Form_Size
        Width = 1020
        Height = 730
    End Enum

    Private Enum Button_Size
        LeftSpace = 10     '左マージン
        Width = 90         'ボタンスペース幅
        Height = 22        '高さ
    End Enum

    Private Enum Tool_Size
        MainHight = 50
        CmbHight = 24
        CmbWidth1 = 100
        CmbWidth2 = 180
        CmbTop = 12
        CmbLeft = 620
        CmdHight = 40
        CmdWidth1 = 120
        CmdWidth2 = 60
        LblHight = 30
        LblWidth1 = 20
        LblWidth2 = 10
        LblWidth3 = 80
    End Enum

    ''' <summary>
    ''' Column widths for the input data grids, grouped by the comment headings; members may share a
    ''' value, but each name must be unique, so the two DO groups use different member names.
    ''' </summary>
    Private Enum dvgInpData_Size
        'DI
        min = 5
        PinNoDI = 35       'Pin番号
        PinSingDI = 70      '信号
        PinNameDI = 157      '名前
        ConnectorDI = 70

        'DO
        PinChkDO = 25
        PinNoDO = 35       'Pin番号
        PinSingDO = 70      '信号
        PinNameDO = 132     '名前
        ConnectorDO = 70

        'AI
        PinNoAI = 35       'Pin番号
        PinSingAI = 70      '信号
        PinNameAI = 164     '名前
        AmpValueAI = 55     '計測値
        AmpUnitAI = 50      '単位

        'PI
        AmpCountPI = 135    '名前
        AmpValuePI = 75     '計測値
        AmpUnitPI = 50      '単位

        'DO
        AmpCountDO = 135    '名前
        AmpValueDO = 75     '計測値
        AmpUnitDO = 59      '単位

        'その他
        AmpCountETC = 75    '名前
        AmpValueETC = 50     '計測値
        AmpUnitETC = 143     '単位

        'Monitor
        MoniTorStem = 135
        MoniTorValue = 75
        MoniTorUnit = 50

        PinSing = 100
        PinValue = 57

        'LatchIn
        PinNoLI = 35       'Pin番号
        PinSingLI = 70      '信号
        PinNameLI = 157      '名前

        'LatchOut
        PinNoLO = 35       'Pin番号
        PinSingLO = 70      '信号
        PinNameLO = 157      '名前
    End Enum

    ''' <summary>
    ''' Selects the play-button icon; ConnectError passes Play when it stops log playback.
    ''' </summary>
    Private Enum eTcmdPlayIcon
        Play = 0
        Teishi = 1
    End Enum

    Private Enum ePlace
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Private Enum sDispMode
        Hex
        Bin
    End Enum

    ''' <summary>
    ''' The numeric value of each connector member matches the number in its name; None (0) is the
    ''' value GridPara.Initialize assigns.
    ''' </summary>
    Private Enum AssignConnector
        None = 0
        CN5 = 5
        CN8 = 8
    End Enum

#End Region

#Region "構造体"
    ''' <summary>
    ''' One selectable pin entry; the constructor fills all three fields in one call.
    ''' </summary>
    Private Structure GridDrop
        Public No As Long
        Public PinNo As Long
        Public Name As String

        Public Sub New(ByVal Id As Long, ByVal Pin As Long, ByVal DspName As String)
            No = Id
            PinNo = Pin
            Name = DspName
        End Sub
    End Structure

    ''' <summary>
    ''' One row of pin assignment data. As a Structure, a new instance has zeros and Nothing, so
    ''' Initialize must be called to get the -1 "not set" markers.
    ''' </summary>
    Private Structure GridPara
        Public PinNo As Integer
        Public DispPinNo As String
        Public NoSetFlg As Boolean
        Public CommunicationKind As String
        Public Irrever As Boolean
        Public SetPinNo As Integer
        Public DispSetPinNo As String
        Public Point As Integer
        Public Position As Glb0.PinNameSelection
        Public Speed As Glb0.PinNameSelection
        Public Toruku As Glb0.PinNameSelection
        Public FullColse As Glb0.PinNameSelection
        Public AssignConnector As FrmMonitor.AssignConnector

        ''' <summary>
        ''' Sets PinNo, SetPinNo and Point to -1 and NoSetFlg to True, and sets every string to ""
        ''' rather than Nothing, so later comparisons against "" work. Each PinNameSelection field
        ''' is cleared member by member.
        ''' </summary>
        Public Sub Initialize()
            PinNo = -1
            DispPinNo = ""
            NoSetFlg = True
            CommunicationKind = ""
            Irrever = False
            SetPinNo = -1
            DispSetPinNo = ""
            Point = -1
            Position.CommunicationSign = ""
            Position.CommunicationName = ""
            Speed.CommunicationSign = ""
            Speed.CommunicationName = ""
            Toruku.CommunicationSign = ""
            Toruku.CommunicationName = ""
            FullColse.CommunicationSign = ""
            FullColse.CommunicationName = ""
            Me.AssignConnector = FrmMonitor.AssignConnector.None
        End Sub
    End Structure

    Private Structure GridAmplifier
        Public Code As String
        Public Name As String
        Public Value As Double
        Public Unit As String
    End Structure

    Private Structure GridHighLow
        Public Time As DateTime
        Public HorL As Long
        Public Count As Long
    End Structure

#End Region

#Region "原点オフセット"
    ''' <summary>
    ''' Runs only when no other operation holds StopFlg and the form has finished loading. StopFlg
    ''' is set for the whole sequence, and the Finally block clears it even on each Exit Sub inside
    ''' the Try.
    ''' </summary>
    Private Sub CmdHomeOffset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdHomeOffset.Click

        Dim homeOffsetValue As Integer
        Dim gpParaIndex As Integer

        If Not StopFlg AndAlso LoadFlg Then
            StopFlg = True
            Try
                Dim errMsg As String
                Dim confirmMsg As String
                Dim gpGroup As Integer
                Dim gpIndex As Integer
                Dim setBit As Integer
                Dim clearMask As Integer
                Dim userValue As Integer
                Dim sendErrMsg As String

                ' The exclusion check runs before any communication, so a blocking form stops the
                ' operation without touching the device.
                If Not ExclusionFormCheck() Then
                    Exit Sub
                End If

                If Not uty.UTY_Sure(GLB15.rm.GetString("FrmObjectMonitor_MnuObjZyuShin_Click_Eliminate"), "よろしいですか？") Then
                    Exit Sub
                End If

                ' All parameters are received before the offset is calculated. If the receive
                ' fails, the method ends without showing a message of its own.
                If Not ModObject.GPPrmRecve_ALL() Then
                    Exit Sub
                End If

                errMsg = ""
                ' CalcHomeOffsetValue fills gpParaIndex and homeOffsetValue through its arguments;
                ' gpParaIndex then indexes GLB_GP_Para for the message and for the send.
                If Not ModObject.CalcHomeOffsetValue(gpParaIndex, homeOffsetValue, errMsg) Then
                    MsgBox(errMsg, MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

                confirmMsg = GLB15.rm.GetString("FrmObjectMonitor_HomeSet_ValueCheck_Msg")
                ' Fills the placeholders of the confirmation text with the target's main and sub
                ' index and the calculated value.
                confirmMsg = Replace(confirmMsg, "%MAIN%", Glb0.GLB_GP_Para(gpParaIndex).MainIndex)
                confirmMsg = Replace(confirmMsg, "%SUB%", Glb0.GLB_GP_Para(gpParaIndex).SubIndex)
                confirmMsg = Replace(confirmMsg, "%VALUE%", CStr(homeOffsetValue))

                ' Group 7, index 110 is the parameter whose bit is raised around the offset write.
                ' clearMask is the bitwise complement of setBit; for example, &H20000000 gives
                ' &HDFFFFFFF, so And clearMask clears only that one bit.
                gpGroup = 7
                gpIndex = 110
                setBit = &H20000000
                clearMask = Not setBit
                userValue = 0

                sendErrMsg = GLB15.rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Failed") & vbCrLf
                sendErrMsg &= GLB15.rm.GetString("FrmMonitor_HomeOffset_Reset_Msg")

                ' Reset just before the second confirmation, so a communication resume that
                ' happens while the dialog is open is caught by the next check.
                com.ComResume = False

                If Not uty.UTY_Sure(confirmMsg, "よろしいですか？") Then
                    Exit Sub
                End If

                If com.ComResume Or Not fOnline Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"), MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

                ' The current value is read first, and the bit is set, sent and read back only
                ' when it is clear. For example, 5 becomes &H20000005; if the bit is already set,
                ' the code goes straight to sending the offset.
                If MSDA_cmd.MSDA_RecvOneGpPara(CShort(gpGroup), CShort(gpIndex), False) Then
                    If (CLng(Glb0.GLB_user_data(gpGroup, gpIndex)) And setBit) = 0 Then
                        userValue = CInt(Glb0.GLB_user_data(gpGroup, gpIndex))
                        Glb0.GLB_user_data(gpGroup, gpIndex) = userValue Or setBit
                        If MSDA_cmd.MSDA_SendOneGpPara(CShort(gpGroup), CShort(gpIndex), False) Then
                            MSDA_cmd.MSDA_RecvOneGpPara(CShort(gpGroup), CShort(gpIndex), False)
                        Else
                            MsgBox(GLB15.rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Failed"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                            Exit Sub
                        End If
                    End If

                    ' The offset is sent only after the bit is confirmed set, and only to the
                    ' single parameter chosen by CalcHomeOffsetValue.
                    If Not ModObject.GPPrmSend_One(gpParaIndex, homeOffsetValue) Then
                        MsgBox(sendErrMsg, MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                        Exit Sub
                    End If
                Else
                    MsgBox(GLB15.rm.GetString("ObjectDataFailed"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ObjectReception"))
                    Exit Sub
                End If

                ' The form is created only to run Exec and is disposed right away; the branch
                ' below reads Glb0.GLB_OK as its outcome.
                Dim frmEep As New FrmOdsEEP
                frmEep.Exec("/GP/明示的に書込", 1, 0)
                frmEep.Dispose()

                ' Both branches clear the bit and write it back. When GLB_OK is nonzero, a failed
                ' write ends before AmpReset, and AmpReset runs only after a successful clear.
                ' When GLB_OK is zero, a failed write only shows a message.
                userValue = CInt(Glb0.GLB_user_data(gpGroup, gpIndex))
                If Glb0.GLB_OK <> 0 Then
                    Glb0.GLB_user_data(gpGroup, gpIndex) = userValue And clearMask
                    If MSDA_cmd.MSDA_SendOneGpPara(CShort(gpGroup), CShort(gpIndex), False) Then
                        MSDA_cmd.MSDA_RecvOneGpPara(CShort(gpGroup), CShort(gpIndex), False)
                    Else
                        MsgBox(GLB15.rm.GetString("ModObject_AmpReset_Failed_Msg"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                        Exit Sub
                    End If
                    ModObject.AmpReset()
                Else
                    Glb0.GLB_user_data(gpGroup, gpIndex) = userValue And clearMask
                    If MSDA_cmd.MSDA_SendOneGpPara(CShort(gpGroup), CShort(gpIndex), False) Then
                        MSDA_cmd.MSDA_RecvOneGpPara(CShort(gpGroup), CShort(gpIndex), False)
                    Else
                        MsgBox(GLB15.rm.GetString("uty_uty_UTY_UTY_ErrBox_error") & vbCrLf & GLB15.rm.GetString("FrmMonitor_HomeOffset_Reset_Msg"), MsgBoxStyle.OkOnly)
                    End If
                End If

            Catch ex As Exception
                ' Any exception ends the sequence with a status-bar message instead of a dialog;
                ' the Finally block still releases StopFlg.
                My.Forms.Panaterm.UpdStat(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail"))
            Finally
                StopFlg = False
            End Try
        End If

    End Sub

    '排他チェック
    Private Function ExclusionFormCheck() As Boolean

        ' The forms are tested in a fixed order and only the first one found open is reported. The
        ' result is True only when none of them is open. The two FitGain checks share one message,
        ' and the second block editor is detected through its manager's window visibility rather
        ' than UTY_IsLoad.
        Dim ret As Boolean = False
        Dim exclusionMsg As String = GLB15.rm.GetString("FrmMonitor_FrmMonitor_HomeOffset_ExclusionError_Msg")

        If uty.UTY_IsLoad("FrmAssign") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForAssign") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmPara") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForPara") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmRtexCom") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForRtexCom") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmGadj") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForGadj") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmFitGain") OrElse uty.UTY_IsLoad("FrmFitGain2Load") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmFitGain2") OrElse uty.UTY_IsLoad("FrmFitGain2Result") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForFitGain") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmWizard") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForWizard") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmObjectMonitor") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmBlockEditor") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmBlockMonitor") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockMonitor") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmDtrDiag") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        ElseIf uty.UTY_IsLoad("FrmMppeCopy") Then
            MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & vbCrLf & exclusionMsg, MsgBoxStyle.OkOnly)
        Else
            ret = True
        End If

        Return ret

    End Function

#End Region

#Region "通信"
    '通信エラー
    Public Sub ConnectError()

        ' Does nothing while the form is hidden. The three timer stop flags are copied first, so
        ' ConnectResume can restore them after the timers are switched off here.
        If Me.Visible Then
            buf_GetDateStopFlg = GetDateStopFlg
            buf_PinSetStopFlg = PinSetStopFlg
            buf_PlaySetStopFlg = PlaySetStopFlg

            StopFlg = True
            fOnline = False
            dvgPinData_ReadOnlyF = False

            tmrPinSet.Enabled = False
            tmrGetDate.Enabled = False
            tmrPlaySet.Enabled = False

            fCmdStop = True
            Glb0.GLB_MonitorCmdMode = Glb0.MonitorCmdMode.Monitor

            ' The mode is detected by comparing the toolbar label with localized resource strings,
            ' so these keys must match the ones used when the label is set.
            Select Case TcmdMode.Text
                Case GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop"), GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Monitor"), GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop"), GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut")
                    ToolBer_Set(0)
                Case GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogWrite")
                    ' The date picker's allowed range is widened before TcmdStop_GO is called. The
                    ' toolbar state then depends on whether that stop succeeded.
                    dtpTime.MaxDate = New DateTime(2100, 1, 1, 0, 0, 0, 0)
                    dtpTime.MinDate = New DateTime(1990, 1, 1, 0, 0, 0, 0)
                    If TcmdStop_GO() Then
                        ToolBer_Set(5)
                    Else
                        ToolBer_Set(0)
                    End If
                ' Any other mode is treated as playback: it is unchecked, time navigation is
                ' re-enabled and the label is switched to the log-stop text.
                Case Else
                    TcmdPlay.Checked = False
                    dtpTime.Enabled = True
                    ScrTime.Enabled = True
                    ChangeTcmdPlay(eTcmdPlayIcon.Play)
                    TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop")
            End Select

            StopFlg = False
        End If

    End Sub

    '通信復帰
    Public Sub ConnectResume()

        ' Does nothing while the form is hidden. If either check fails, the rest of the method is
        ' skipped, so the saved stop flags are not restored, but StopFlg is still cleared.
        If Me.Visible Then
            StopFlg = True
            fOnline = True
            dvgPinData_ReadOnlyF = False

            If CheckPressEnable() Then
                CheckExtMonitor()
                If CheckComResumeUseRs232C() Then
                    ' Grids are refreshed from the device only when no log playback is running, so
                    ' displayed playback data is not overwritten.
                    If Not fPlay Then
                        GetAmpData()
                        GetGridDIData(RT_PIN)
                        GetGridAIData(RT_PIN)
                        GetGridDOData(RT_PIN)
                        GetGridPinData(RT_PIN, True)
                    End If

                    fCmdStop = False

                    If TcmdMode.Text <> GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop") Then
                        ToolBer_Set(0)
                    End If

                    If ComErrFlg Then
                        My.Forms.Panaterm.UpdStat("")
                        ' After a communication error, the data timer interval is reloaded from
                        ' the speed combo's current choice.
                        tmrGetDate.Interval = CInt(GetTcmbSpeed())
                        ComErrFlg = False
                    End If

                    GetDateStopFlg = buf_GetDateStopFlg
                    PinSetStopFlg = buf_PinSetStopFlg
                    PlaySetStopFlg = buf_PlaySetStopFlg
                End If
            End If

            StopFlg = False
        End If

    End Sub

    ''' <summary>
    ''' The device is queried only when signal conversions exist; otherwise the method returns True
    ''' and leaves the press flags unchanged. It returns False only when the status read fails
    ''' without isErr, or when the attribute read fails and COM_Err(8) is False.
    ''' </summary>
    Private Function CheckPressEnable() As Boolean

        Dim extStatus As Integer
        Dim ret As Boolean

        If Glb0.GLB_SignalConvCount > 0 Then
            ret = False
            Dim isErr As Boolean = False
            Dim result As Boolean = MSDA_cmd.MSDA_ExtStatus(2, 1, isErr, extStatus)
            If isErr Then
                fPressEnable = False
            Else
                If Not result Then
                    Return ret
                End If

                ' The press is enabled only when the external status is nonzero, the attribute is
                ' received, PMT_ChkAtr(18, 43, 128) is False and bit &H4000 of the value is set.
                ' For example, &H4001 enables it and &H0001 does not.
                If extStatus = 0 Then
                    fPressEnable = False
                ElseIf MSDA_cmd.MSDA_RecvOneSysParaAtr(18, 43, True) Then
                    If pmt_Renamed.PMT_ChkAtr(18, 43, 128) Then
                        fPressEnable = False
                    ElseIf (&H4000 And CLng(Glb0.GLB_user_data(18, 43))) = 0 Then
                        fPressEnable = False
                    Else
                        fPressEnable = True
                    End If
                Else
                    If Not com.COM_Err(8) Then
                        Return ret
                    End If
                    fPressEnable = False
                End If
            End If
            ' The copy is updated only on the paths that reach this line, after every early Return
            ' has been passed.
            fzPressEnable = fPressEnable
        End If

        ret = True
        Return ret

    End Function

    ''' <summary>
    ''' Only the 232 and 485 communication types are checked; any other type returns True at once.
    ''' </summary>
    Private Function CheckComResumeUseRs232C() As Boolean

        Dim ret As Boolean = False

        Select Case Glb0.GLB_CommType
            Case Glb0.EnumCommType.use232, Glb0.EnumCommType.use485
                If (CsvFil.CSVFILESafetyDataLoaded AndAlso Glb0.GLB_SafetyUnitInfoCount > 0) And Glb0.GLB_SafetyExplanationCount > 0 Then
                    Dim safetyEnable As Boolean
                    If msd_cmd.MSD_RecvSafetyUnitAlarm(True) Then
                        safetyEnable = True
                    Else
                        safetyEnable = False
                    End If

                    ' A change in safety-unit availability is handled in one direction each way.
                    ' If the tab was shown, it is removed. If safety only now becomes available, a
                    ' message appears, the close timer is armed and False is returned.
                    If fSafetyDisp <> safetyEnable Then
                        If fSafetyDisp Then
                            fSafetyDisp = False
                            tcInpData.TabPages.Remove(TabPage7)
                        Else
                            MsgBox(GLB15.rm.GetString("FrmMonitor_FrmMonitor_SaftyTab_DisabledErrorMsg"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Monitor"))
                            tmrFrmClose.Enabled = True
                            Return ret
                        End If
                    End If
                End If

                Dim isErr As Boolean = False
                ' A failure without isErr returns False silently; a failure with isErr shows a
                ' message and closes the form through the timer.
                If Not ModMonitor.CheckTcmbSpeed(fSafetyDisp, fCompExtMonitor, isErr) Then
                    If Not isErr Then
                        Return ret
                    End If
                    MsgBox(GLB15.rm.GetString("Welvarex_Welvarex_CheckTcmbSpeed_ErrorMsg"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_Monitor"))
                    tmrFrmClose.Enabled = True
                    Return ret
                End If

                TcmbSpeed.Items.Clear()
                LoadCmb(TcmbSpeed, 0)
                ' LoadFlg is held False while the selection is set, so handlers that require
                ' LoadFlg, such as CmdHomeOffset_Click, ignore this programmatic change.
                LoadFlg = False
                TcmbSpeed.SelectedIndex = 0
                LoadFlg = True
        End Select

        ret = True
        Return ret

    End Function

    '通信終了
    Public Sub ConnectEnd()

        ' Unlike ConnectResume, this method makes no device checks. It enables the press directly
        ' when signal conversions exist and does not touch StopFlg or the saved stop flags.
        If fSafetyDisp Then
            fSafetyDisp = False
            tcInpData.TabPages.Remove(TabPage7)
        End If

        CheckExtMonitor()

        If Glb0.GLB_SignalConvCount > 0 Then
            fPressEnable = True
            fzPressEnable = fPressEnable
            If Not fPlay Then
                GetAmpData()
                GetGridDIData(RT_PIN)
                GetGridAIData(RT_PIN)
                GetGridDOData(RT_PIN)
                GetGridPinData(RT_PIN, True)
            End If
        End If

        If TcmdMode.Text <> GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop") Then
            ToolBer_Set(0)
        End If

    End Sub

#End Region

#Region "DropMenu"
    ''' <summary>
    ''' Each menu item mirrors the enabled state of its toolbar button when the menu opens. The Play
    ''' and Stop labels are rebuilt from the current button text with an access key appended.
    ''' </summary>
    Private Sub MnuOperate_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MnuOperate.DropDownOpening

        '開始(&R)
        MnuStart.Enabled = TcmdStart.Enabled

        '逆送(&W)
        MnuRewsind.Enabled = TcmdRewsind.Enabled

        '再生(&P)
        MnuPlay.Enabled = TcmdPlay.Enabled

        '順送(&F)
        MnuForward.Enabled = TcmdForward.Enabled

        '停止(&T)
        MnuStop.Enabled = TcmdStop.Enabled

        '再生/停止の末尾にPを追加
        MnuPlay.Text = TcmdPlay.Text & " &P"

        MnuStop.Text = TcmdStop.Text & " &T"

    End Sub

    '開始
    Private Sub MnuStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuStart.Click

        ' Start and Play flip Checked before calling Tcmd_Click, so the shared handler sees the
        ' new state. Rewind, Forward, Stop and Help pass their button unchanged, and every call
        ' passes Nothing as the event arguments.
        TcmdStart.Checked = Not TcmdStart.Checked

        '開始イベントを実行
        Tcmd_Click(TcmdStart, Nothing)

    End Sub

    '逆送
    Private Sub MnuRewsind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuRewsind.Click

        '逆送イベントを実行
        Tcmd_Click(TcmdRewsind, Nothing)

    End Sub

    '再生
    Private Sub MnuPlay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuPlay.Click

        TcmdPlay.Checked = Not TcmdPlay.Checked

        '再生イベントを実行
        Tcmd_Click(TcmdPlay, Nothing)

    End Sub

    '順送
    Private Sub MnuForward_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuForward.Click

        '順送イベントを実行
        Tcmd_Click(TcmdForward, Nothing)

    End Sub

    '停止
    Private Sub MnuStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuStop.Click

        '停止イベントを実行
        Tcmd_Click(TcmdStop, Nothing)

    End Sub

    Private Sub MnuMoniHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuMoniHelp.Click

        'ヘルプボタンイベントを実行
        Tcmd_Click(TcmdInfo, Nothing)

    End Sub

#End Region
#End Region

End Class
End Namespace

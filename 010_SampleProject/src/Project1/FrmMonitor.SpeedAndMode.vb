' Handles three actions on the monitor form: changing the sampling speed, switching between
' monitor and PWM output mode through the mode button, and reading which output pins are checked
' in the DO grid. A speed change stops every timer and clears the pin display and sample buffers.
' It then restarts the two sampling timers only when neither pause caption is showing and
' CheckOnline is true. Switching to output mode first calls GetAmpIOSeparationData to fill one
' byte per output. It packs those bytes into a bitmask and sends the mask twice through
' MSDA_SendAmpIOSeparation, first with False and then with True. StopFlg blocks re-entry into the
' mode handler while a switch is under way, and LoadFlg gates both handlers until the form has
' loaded.
Option Compare Binary
Option Strict Off
Option Explicit On

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "Monitor 各種変数宣言"
    '■メインフォーム用変数

#End Region

#Region "[設定] タイマースピード"
    '#####################################################
    '　機能：タイマースピード [設定] コマンド部分
    '　機能：タイマースピード選択
    '　引数：sender <- 選択されたコンボボックス
    '　戻値：無し
    '#####################################################
    Private Sub TcmbSpeed_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TcmbSpeed.SelectedIndexChanged
        ' The handler does nothing before the form has loaded or while the CSV array is being
        ' built, so programmatic changes to the combo box during those phases are ignored.
        If LoadFlg = True And CsvMakeArrayFlg = False Then
            ' All three timers are stopped first so that no tick runs while the counters and
            ' arrays below are being reset.
            tmrPinSet.Enabled = False
            tmrGetDate.Enabled = False
            tmrPlaySet.Enabled = False

            ' When the combo text is empty, both timers fall back to an interval of 1 ms.
            ' Otherwise GetCmbValue2Data(0, text) supplies the value.
            Dim cmbSpeed As Short = 1
            If sender.text <> "" Then
                cmbSpeed = GetCmbValue2Data(0, sender.text)
            End If

            tmrPinSet.Interval = cmbSpeed
            tmrGetDate.Interval = cmbSpeed
            ' Me. is required because the local variable has the same name as the form field it
            ' updates.
            Me.cmbSpeed = cmbSpeed

            Call PinReSet()

            ListSetFlg = True
            m_ResetFlg = False

            Call SubPicture1_Refresh()

            m_Data1Count = 0
            m_Data2Count = 0
            m_Data3Count = 0

            Call ClearPaintNo()
            ' The first three grid rows are refilled from GLB_Amplifier entries 23, 24 and 25, in
            ' that order.
            dvgPinData.Rows(0).Cells(1).Value = GLB_Amplifier(23).Value
            dvgPinData.Rows(1).Cells(1).Value = GLB_Amplifier(24).Value
            dvgPinData.Rows(2).Cells(1).Value = GLB_Amplifier(25).Value

            ' Each sample array is shrunk to a single element by name, and that element's HorL is
            ' set to -1 rather than left at 0.
            Call RedimDummy(NameOf(m_SetData1), 0, 0, False)
            m_SetData1(0).HorL = -1

            Call RedimDummy(NameOf(m_SetData2), 0, 0, False)
            m_SetData2(0).HorL = -1

            Call RedimDummy(NameOf(m_SetData3), 0, 0, False)
            m_SetData3(0).HorL = -1

            ' The caption of TcmdMode serves as the pause state, so these comparisons depend on
            ' the localized resource strings matching exactly.
            If TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then
                'モニター一時停止中は、サンプリング時間を更新するだけ
                tmrPinSet.Enabled = False
                tmrGetDate.Enabled = False

            ElseIf TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                'PWM出力一時停止中の場合、停止と判断
                tmrPinSet.Enabled = False
                tmrGetDate.Enabled = False
            Else
                ' The sampling timers resume only while the device is online. CheckOnline is
                ' evaluated separately for each timer.
                tmrPinSet.Enabled = CheckOnline()
                tmrGetDate.Enabled = CheckOnline()
            End If

            ' tmrPlaySet stays off in every branch.
            tmrPlaySet.Enabled = False
        End If
    End Sub
#End Region

#Region "[Monitor] モード表示処理"
    '#####################################################
    '　機能：[Monitor] モード表示処理
    '　引数：無し
    '　戻値：無し
    '#####################################################
    Private Sub CmdMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMode.Click
        '■フォーム上で定義している変数定義
        'fCmdStop : モニタ処理中[TRUE]

        '------------------------------------------------------------------------------
        'スタートモニター中であればモニタ処理を停止させる
        '------------------------------------------------------------------------------

        If StopFlg Or LoadFlg = False Then
            Exit Sub
        End If
        ' StopFlg is set before the Try block so that the Finally clause clears it on every exit
        ' path, including the many Exit Sub statements inside it.
        StopFlg = True
        Try
            ' The current button caption decides whether this click switches to output mode or
            ' performs an amplifier reset.
            If CmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_CmdMode_Output").ToString Then
                ' PWM取得ボタンの挙動

                com.ComResume = False
                ' Choosing Cancel falls through to Exit Sub with nothing changed.
                Select Case MsgBox(rm.GetString("FrmMonitor_FrmMonitor_ModeCheckMsg1").ToString _
                            & vbNewLine _
                            & rm.GetString("FrmMonitor_FrmMonitor_ModeCheckMsg2").ToString, MsgBoxStyle.OkCancel)

                    Case MsgBoxResult.Cancel
                    ' ComResume was cleared just before the dialog, so a True value here means it
                    ' was set again while the dialog was open, and the mode switch is refused.
                    Case MsgBoxResult.Ok
                        '-----------------------------
                        '■PWMを停止し、PWM出力モードに設定
                        '-----------------------------
                        ' 通信復帰処理中の場合は、通信復帰してからでないと実行できないこととする。
                        ' 通信復帰処理中(Wifi仕様において発生)
                        If com.ComResume Then
                            ' メッセージ表示
                            If GLB_CommType = EnumCommType.usewifi Then
                                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                            Else
                                MsgBox(rm.GetString("CommunicationResumeError"))
                            End If
                            Exit Sub
                        End If

                        ' When offline, no device commands are sent, but the form still switches
                        ' to output mode below.
                        If CheckOnline() Then
                            Dim setValue As Integer
                            Dim i As Integer
                            Dim errVal As Short
                            ' This array has six entries, indexed 0 to 5. Entries that
                            ' GetAmpIOSeparationData does not match stay 0.
                            Dim pinIO As Byte() = New Byte(5) {}    ' 1ビット目 10ピン単位, 2ビット目 11ピン単位, 3ビット目 12ピン単位 (下3ビットが有効)

                            If Not GetAmpIOSeparationData(pinIO) Then
                                Exit Sub
                            End If

                            setValue = 0
                            ' Each entry becomes bit i of the mask. For example, pinIO =
                            ' {1,0,1,0,0,0} gives 1 + 4 = 5.
                            For i = LBound(pinIO) To UBound(pinIO)
                                setValue += pinIO(i) * (2 ^ (i))
                            Next

                            Dim ret As Boolean

                            ' PWMを停止
                            ret = (MSDA_cmd.MSDA_SendAmpIOSeparation(setValue, errVal, False) <> 0)

                            ' errVal is checked before ret. Bit 4 selects a specific error
                            ' message, and any other nonzero value selects the generic one.
                            If errVal <> 0 Then
                                If (errVal And 4) Then
                                    MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_SrvOn").ToString, , rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title").ToString)
                                Else
                                    MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Anything").ToString, , rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title").ToString)
                                End If

                                '-----------------------------
                                '■この時点でのCmdModeは変更してはならない
                                '-----------------------------
                                Exit Sub
                            End If

                            If Not ret Then
                                Exit Sub
                            End If

                            ' PWM出力ON
                            ret = (MSDA_cmd.MSDA_SendAmpIOSeparation(setValue, errVal, True) <> 0)

                            ' The second send uses the same mask with the flag True. Any error
                            ' here also leaves the mode unchanged.
                            If errVal <> 0 Then
                                MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Anything").ToString, , rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title").ToString)
                                Exit Sub
                            End If

                            If Not ret Then
                                Exit Sub
                            End If
                        End If

                        '*** 各ボタンの状態を設定する ***
                        GLB_MonitorCmdMode = MonitorCmdMode.Output
                        ' The captions are rebuilt only after GLB_MonitorCmdMode has been set.
                        CmdMode.Text = GetCmdModeText()

                        TcmdMode.Text = GetTcmdModeText()

                        If fCmdStop = True Then
                            Call GetGridDODataSet()
                        End If

                        ' Start and Play are disabled while in output mode.
                        TcmdStart.Enabled = False

                        TcmdPlay.Enabled = False
                End Select
                Exit Sub
            End If

            ' AmpResetMsgBox(False, 2) must return True before the form returns to monitor mode.
            ' Otherwise nothing changes.
            If CmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_CmdMode_AmpReset").ToString Then      '[Control]
                If Panaterm.AmpResetMsgBox(False, 2) = True Then
                    '*** 各ボタンの状態を設定する ***
                    GLB_MonitorCmdMode = MonitorCmdMode.Monitor
                    CmdMode.Text = GetCmdModeText()

                    TcmdMode.Text = GetTcmdModeText()

                    If fCmdStop = True Then
                        Call GetGridDODataSet()
                    End If

                    'コマンドデータボタン押下可否制御
                    TcmdStart.Enabled = CheckOnline()

                    TcmdPlay.Enabled = True

                    ' If CheckPressEnable returns False, the mode has already switched but the
                    ' data below is not refreshed.
                    If Not CheckPressEnable() Then Exit Sub 'False=再取得OK => PinSet停止

                    'AI_Data Get
                    'DO_Data Get
                    Call GetAmpData()
                    ' After the external monitor check, the DI, AI and DO grids are refreshed in
                    ' that order, and then the pin waveform is redrawn with RT_PIN.
                    Call CheckExtMonitor()
                    Call GetGridDIData(RT_PIN)
                    Call GetGridAIData(RT_PIN)
                    Call GetGridDOData(RT_PIN)
                    'ここで波形表示処理
                    Call GetGridPinData(RT_PIN, True)

                    Exit Sub
                Else
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            '-----------------------------
            '■異常終了処理
            '-----------------------------

            Exit Sub
        Finally
            ' Clearing StopFlg here lets the next click through, whether this one succeeded,
            ' returned early or threw.
            StopFlg = False
        End Try

    End Sub
#End Region

    '#####################################################
    '　機能：PWM出力モード 1パルス	
    '　引数：Value() <- 出力ピンごとの設定値
    '　戻値：処理結果(成功[TRUE],失敗[FALSE])
    '#####################################################
    Private Function GetAmpIOSeparationData(ByRef Value() As Byte) As Boolean
        '■関数定義
        '===================================================================================================
        '－Value()　　　　：ドライバ・エクスパンダーI/O関数　 Byte 方向
        '　　　　　　　　　（12,11,10 ピン）
        '■返り値
        'GetAmpIOSeparationData ： 処理結果(成功[TRUE],失敗[FALSE])
        '■機能
        '選択されたPWN出力タイプでデータを取得・配列に保存する。
        '===================================================================================================
        '■変数定義
        Dim rc As Boolean
        '#####################################################
        Dim tmpdvgCOConnectorDO As String
        Dim tmpdvgCOPinNoDO As String

        Dim tmpAddress As Integer
        Dim i As Integer
        Dim j As Integer

        rc = False

        ' Rows are walked up to GridDataDO.Length. Only visible rows whose connector column equals
        ' 5 are used, and each such row's pin address is matched against GLB_OutPoint(j) for each
        ' j in the bounds of Value.
        Try
            With dvgExpDataDO
                For i = 0 To GridDataDO.Length - 1
                    With .Rows(i)
                        tmpdvgCOPinNoDO = .Cells("dvgCOPinNoDO").Value
                        tmpAddress = GetGridParaPinNo(tmpdvgCOPinNoDO, GridDataDO)

                        tmpdvgCOConnectorDO = .Cells("dvgCOConnectorDO").Value.ToString

                        ' Under Option Strict Off, the connector text is converted to a number for
                        ' this comparison. Non-numeric text throws, and the Catch then returns
                        ' False.
                        If tmpdvgCOConnectorDO = 5 And .Visible = True Then
                            For j = LBound(Value) To UBound(Value)
                                ' An output with a single pin (upper bound 0) matches only on
                                ' PinNo(0). Otherwise it matches on PinNo(0) or PinNo(1).
                                If UBound(GLB_OutPoint(j).PinNo) = 0 Then
                                    If tmpAddress = GLB_OutPoint(j).PinNo(0) Then
                                        ' The row's checkbox sets the entry to 1 or 0, and Exit
                                        ' For stops at the first matching output.
                                        Value(j) = IIf(CBool(.Cells("dvgCOChkDO").Value), 1, 0)
                                        Exit For
                                    End If
                                ElseIf tmpAddress = GLB_OutPoint(j).PinNo(0) Or tmpAddress = GLB_OutPoint(j).PinNo(1) Then
                                    Value(j) = IIf(CBool(.Cells("dvgCOChkDO").Value), 1, 0)
                                    Exit For
                                End If
                            Next j
                        End If
                    End With
                Next
            End With

            rc = True
        Catch ex As Exception
            rc = False
        End Try

        ' The caller aborts the mode switch when this returns False.
        GetAmpIOSeparationData = rc

    End Function

End Class
End Namespace

' Two form timers run this part of the form, and Disp_ButtonStep sets which controls are usable in
' each operating state. The first timer's tick reads the motor values g_TesMotor, g_TesMax and
' g_TesMin, widens the recorded max/min and redraws the slider. It also moves m_ReserveCommand
' from Wait to SrvOn, and it can check the current step's start box by itself after a countdown
' runs out. The second timer's tick redisplays data and shows error dialogs for flags that other
' code sets. Disp_ButtonStep uses write-only properties to apply one value to the matching
' controls on every step page, then stores the state in m_StatusSenni, which both tick handlers
' read. Mouse presses and Space-key presses on the jog and start check boxes go to
' chk_MouseDownSub, and the Step 2 start is first checked by CheckMoveVal.
Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form




    Private WithEvents btnStep3_Stop As Button
    Private WithEvents tlpStep2_Setting As TableLayoutPanel
    Private WithEvents picStep2_Slider As Panel
    Private WithEvents gbxStep4_SelectCommand As GroupBox
    Private WithEvents btnStep4_Stop As Button
    Private WithEvents chkStep4_Start As CheckBox
    Private WithEvents btnStep4_On As Button
    ''' <summary>
    ''' These two Step 4 jog boxes must be declared WithEvents because the Handles clauses of
    ''' chk_MouseDown and chk_KeyDown below bind to their events.
    ''' </summary>
    Private WithEvents chkStep4_JogCcw As CheckBox
    Private WithEvents chkStep4_JogCw As CheckBox
    Private WithEvents chkStep5_Start As CheckBox
    Private WithEvents btnStep3_ON As Button

    ''' <summary>
    ''' The timer is disabled on entry and turned back on only at the end, so a message box or
    ''' DoEvents inside this handler cannot start a second, overlapping tick.
    ''' </summary>
    Private Sub SelretiaTimer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelretiaTimer1.Tick
        SelretiaTimer1.Enabled = False
        ' A hidden form raises both global end requests and returns with the timer still off, so
        ' polling stops until the timer is enabled somewhere else.
        If Me.Visible = False Then
            GLB_trd_SrvOff_BeforeTrdEnd = True
            GLB_trd_EndReq = True
            Exit Sub
        End If
        ' DoEvents runs any queued input first, so button handlers may change m_ReserveCommand or
        ' m_StatusSenni before this tick reads them.
        Application.DoEvents()
        ' When the form is closing or ErrorClose is set, servo-off is reserved and the timer stays
        ' off, which ends the polling loop.
        If Panaterm.IsCloseGoing(SelretiaTimer1) Then
            g_SetReserveSrvOffBeforeClose()
            Exit Sub
        End If
        If ErrorClose Then
            g_SetReserveSrvOffBeforeClose()
            Exit Sub
        End If

        If Me.m_ReserveChkOff = True Then
            '外部要因で運転停止になった場合（JOG運転時CW/CCW両方ONでの停止は除く)  
            Me.m_ReserveChkOff = False
            Chk_Off_Click_Sub()

        End If
        ' SrvOff does nothing here. SrvOn refreshes the display unless the thread is jogging or
        ' stepping. Wait refreshes the display and then hands over to SrvOn.
        Select Case Me.m_ReserveCommand

            Case ReserveCommand.SrvOff
            Case ReserveCommand.SrvOn
                '今回、ジョグまたはステップ中はステップ処理を行わない
                If Me.trd_InReserveCommand = trdReserveCommand.JogCcw Or Me.trd_InReserveCommand = trdReserveCommand.JogCw Or Me.trd_InReserveCommand = trdReserveCommand.StepMax Or Me.trd_InReserveCommand = trdReserveCommand.StepMin Then
                Else
                    ' The recorded max only grows and the recorded min only shrinks. For example,
                    ' with a recorded max of 120, a g_TesMax of 150 sets it to 150, but a g_TesMax
                    ' of 100 leaves it at 120. The values restart from zero in Disp_ButtonStep's
                    ' Step1_Kidou case.
                    lblNow_Text = g_TesMotor
                    If lblMax_Text < g_TesMax Then
                        lblMax_Text = g_TesMax
                    End If
                    If lblMin_Text > g_TesMin Then
                        lblMin_Text = g_TesMin
                    End If
                    RenewSliderBitmap()
                    ' If the current value lies outside the recorded range, the On button's click
                    ' handler runs with a Nothing sender, and the rest of this state's handling is
                    ' skipped for this tick.
                    If (lblMax_Text < lblNow_Text) OrElse (lblMin_Text > lblNow_Text) Then
                        Call CmdOn_Click(Nothing, New System.EventArgs())
                    Else
                        ' All status-based handling below runs only while bit &H8 of trd_OutErrByt
                        ' is clear.
                        If (trd_OutErrByt And &H8) = 0 Then
                            'サーボロック中かつ移動中（エラーの為停止)の場合
                            If (Me.m_StatusSenni = StatusSenni.Step2_JogCcw Or m_StatusSenni = StatusSenni.Step2_JogCw Or _
                                m_StatusSenni = StatusSenni.Step3_StepMax Or m_StatusSenni = StatusSenni.Step3_StepMin) Then
                                ' The thread has stopped moving while the form still shows a jog
                                ' or step state, so the buttons go back to servo lock and the
                                ' press flags 0 to 3 are cleared.
                                Me.Disp_ButtonStep(StatusSenni.Step2_SrvLock) 'ボタン状態設定
                                MouseDownFlg(0) = False
                                MouseDownFlg(1) = False
                                MouseDownFlg(2) = False
                                MouseDownFlg(3) = False
                                ' With False, ChkSelretiaAreaOver only shows the range message if
                                ' the motor is at the limit, and leaves the buttons unchanged.
                                ChkSelretiaAreaOver(False)
                            ElseIf Me.m_StatusSenni = StatusSenni.StepEx_Inertia Then
                                ChkSelretiaAreaOver(False)
                            ElseIf Me.m_StatusSenni = StatusSenni.Step3_Pause Then
                                ' Here the start boxes and Reset buttons are enabled again after a
                                ' pause. Disp_ButtonStep's Step3_Pause case does not change these
                                ' controls.
                                chkStart_Enabled = True
                                btnReset_Enabled = True
                                MouseDownFlg(4) = False
                            ElseIf Me.m_StatusSenni = StatusSenni.Step2_SrvLock Then
                                If Me.trd_InReserveCommand = trdReserveCommand.SrvOn Then
                                    ' Without a pending auto-start, servo-lock buttons are applied
                                    ' again on each tick. Exit Select skips only the auto-start,
                                    ' so the real-time receive check and the timer re-enable still
                                    ' run.
                                    If GetArea_Start = False Then
                                        Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                                        MouseDownFlg(0) = False
                                        MouseDownFlg(1) = False
                                        MouseDownFlg(2) = False
                                        MouseDownFlg(3) = False
                                        MouseDownFlg(4) = False
                                        Exit Select
                                    End If
                                    ' This countdown loses 100 per tick while it is still at zero
                                    ' or above. Starting from 300, the counter goes 300, 200, 100,
                                    ' 0, then -100, so the fifth tick is the first to reach the
                                    ' auto-start below.
                                    If GetArea_StartCount >= 0 Then
                                        GetArea_StartCount -= 100
                                        Exit Select
                                    End If
                                    ' Only the current step's start box is checked. Step 2 first
                                    ' calls chk_MouseDownSub, just as a user press does, and this
                                    ' path does not run CheckMoveVal.
                                    Select Case GLB_FG_StepCondition
                                        Case FG_StepCondition.Step2
                                            chk_MouseDownSub(Me.chkStep2_Start)
                                            Me.chkStep2_Start.Checked = True
                                        Case FG_StepCondition.Step3
                                            Me.chkStep3_Start.Checked = True
                                        Case FG_StepCondition.Step4
                                            Me.chkStep4_Start.Checked = True
                                        Case FG_StepCondition.Step5
                                            Me.chkStep5_Start.Checked = True
                                    End Select
                                    MouseDownFlg(0) = False
                                    MouseDownFlg(1) = False
                                    MouseDownFlg(2) = False
                                    MouseDownFlg(3) = False
                                    MouseDownFlg(4) = False
                                    chkStart_Enabled = True
                                    ' Clearing GetArea_Start stops further auto-starts until other
                                    ' code sets it again. The countdown is reloaded so the next
                                    ' auto-start waits the full interval.
                                    GetArea_Start = False
                                    GetArea_StartCount = GLB_AutoTuningCommandInterval
                                End If
                            End If

                        End If
                    End If

                End If

            ' Wait refreshes the display in the same way as SrvOn, then switches to SrvOn once bit
            ' &H8 is clear.
            Case ReserveCommand.Wait
                lblNow_Text = g_TesMotor
                If lblMax_Text < g_TesMax Then
                    lblMax_Text = g_TesMax
                End If
                If lblMin_Text > g_TesMin Then
                    lblMin_Text = g_TesMin
                End If
                RenewSliderBitmap()
                If (lblMax_Text < lblNow_Text) OrElse (lblMin_Text > lblNow_Text) Then
                    Call CmdOn_Click(Nothing, New System.EventArgs())
                Else
                    If (trd_OutErrByt And &H8) = 0 Then
                        If chkStep2_Start.Checked OrElse Me.chkStep3_Start.Checked _
                            OrElse Me.chkStep4_Start.Checked OrElse Me.chkStep5_Start.Checked Then
                            Select Case m_StatusSenni
                                Case StatusSenni.StepEx_Inertia
                                    ' m_ReverseWaitCount drops by 100 while it is positive.
                                    ' Starting from 250, the first three ticks take it to 150, 50
                                    ' and -50, and the fourth tick goes on. At that point
                                    ' real-time reception runs in this same tick, the state
                                    ' becomes SrvOn, and the range check runs with measure True.
                                    If m_ReverseWaitCount > 0 Then
                                        m_ReverseWaitCount -= 100
                                    Else
                                        RealtimeRecvFlg = True
                                        Me.m_ReserveCommand = ReserveCommand.SrvOn
                                        ChkSelretiaAreaOver(True)
                                    End If
                                Case Else
                                    Me.m_ReserveCommand = ReserveCommand.SrvOn
                            End Select
                        Else
                            ' When no start box is checked, returnflg is set and the state moves
                            ' straight to SrvOn.
                            returnflg = True
                            Me.m_ReserveCommand = ReserveCommand.SrvOn
                        End If
                    End If
                End If

        End Select
        ' This flag is not cleared here, so once it is set, RealtimeRecvFitGain runs on every
        ' later tick until other code resets it.
        If RealtimeRecvFlg = True Then
            RealtimeRecvFitGain()
        End If

        If Me.Visible = True Then
            SelretiaTimer1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The limit counts only when the absolute motor value equals g_MaxMoveValue exactly, with
    ''' either sign. With measure True, the buttons first go back to servo lock, but an early Exit
    ''' Sub based on the step's move direction skips both the button reset and the message.
    ''' </summary>
    Private Sub ChkSelretiaAreaOver(measure As Boolean)
        If Math.Abs(g_TesMotor) = g_MaxMoveValue Then
            If measure = True Then
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2, FG_StepCondition.Step3
                        ' Steps 2 and 3 go on only when Step2Move is Negative or higher. Lower
                        ' values return without showing the message.
                        If Step2Move >= PosiNegType.Negative Then
                        Else
                            Exit Sub
                        End If

                    ' Steps 4 and 5 use Step4Move in the same way. Step conditions not listed here
                    ' fall through to the button reset.
                    Case FG_StepCondition.Step4, FG_StepCondition.Step5
                        If Step4Move < PosiNegType.Negative Then
                            Exit Sub
                        End If

                End Select
                Disp_ButtonStep(StatusSenni.Step2_SrvLock)
            End If
            MsgBox(rm.GetString("FrmFitGain2_Movement_Range_Over_Msg"), MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_CheckRange_NG_Title"))
        End If
    End Sub



    Private Sub SelretiaTimer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelretiaTimer2.Tick
        ' Same pattern as SelretiaTimer1. Off while running, so a modal dialog cannot stack up
        ' repeats, and re-enabled only while visible.
        SelretiaTimer2.Enabled = False
        If Me.Visible = True Then

            'データ再表示  
            If RedispFlg = True Then
                Call ReDispFitGain()
            End If

            ' m_Disp_Err is set by other code. Bit &H4 of m_ErrByt picks the first message text.
            ' Because MessageBox.Show blocks and the flag is cleared afterwards, each error is
            ' shown once.
            If m_Disp_Err = True Then
                If (m_ErrByt And &H4) = &H4 Then
                    MessageBox.Show(rm.GetString("FrmFitGain2_ErrorDialog_Text_OtherSrvON"), rm.GetString("FrmFitGain2_ErrorDialog_Title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(rm.GetString("FrmFitGain2_ErrorDialog_Text"), rm.GetString("FrmFitGain2_ErrorDialog_Title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                m_Disp_Err = False
                If Me.BtnStepBack.Enabled = False Then
                    ' This is the same step-back rule as the Step1_Kidou state: in Step 4, going
                    ' back is allowed only when Step4ActSelect is Outside.
                    If GLB_FG_StepCondition <> Glb0.FG_StepCondition.Step4 OrElse Me.Step4ActSelect = Step4ActSelectType.Outside Then
                        Me.BtnStepBack.Enabled = True
                    End If
                    chkStart_Checked = False
                End If
            End If
            If m_Disp_ErrDialog = True Then
                ' The buttons are set to servo lock before the blocking dialog, so the form
                ' already shows the stopped state while the message is open.
                Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                MsgBox(rm.GetString("FrmSelretia_FrmSelretia_StepPattern_ErrMsg", culture))
                m_Disp_ErrDialog = False
            End If

            ' In both Step 1 states the On buttons follow PVT_NoErr on every tick, so they become
            ' usable as soon as the error clears, without any state change.
            If (m_StatusSenni = StatusSenni.Step1_Kidou OrElse m_StatusSenni = StatusSenni.Step1_SrvOff) Then
                btnON_Enabled = PVT_NoErr
            End If

            SelretiaTimer2.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' States not handled below change no controls and are only stored. The final assignment means
    ''' m_StatusSenni always holds the last state requested here.
    ''' </summary>
    Private Sub Disp_ButtonStep(ByVal p_StatusSennni As StatusSenni)
        Select Case p_StatusSennni
            Case StatusSenni.Step1_Kidou
                btnON_Enabled = PVT_NoErr
                btnOFF_Enabled = False
                chkJogCcw_Enabled = False
                chkJogCw_Enabled = False
                chkJogCcw_Checked = False
                chkJogCw_Checked = False
                chkStart_Enabled = False
                btnReset_Enabled = False
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2
                        ' CBool of a Tag that is Nothing gives False, so a start box whose Tag was
                        ' never set is left as it is.
                        If CBool(chkStep2_Start.Tag) Then
                            chkStep2_Start.Tag = False
                            chkStep2_Start.Checked = False
                        End If
                    Case FG_StepCondition.Step3
                        If CBool(chkStep3_Start.Tag) Then
                            chkStep3_Start.Tag = False
                            chkStep3_Start.Checked = False
                        End If
                    Case FG_StepCondition.Step4
                        If CBool(chkStep4_Start.Tag) Then
                            chkStep4_Start.Tag = False
                            chkStep4_Start.Checked = False
                        End If
                    Case FG_StepCondition.Step5
                        If CBool(chkStep5_Start.Tag) Then
                            chkStep5_Start.Tag = False
                            chkStep5_Start.Checked = False
                        End If
                End Select
                chkStart_ImageIndex = CheckImage.Down
                btnStop_Enabled = False
                ' Zeroing the display values and the global readings restarts the max/min tracking
                ' in SelretiaTimer1_Tick from zero.
                lblNow_Text = 0
                lblMax_Text = 0
                lblMin_Text = 0
                g_TesMotor = 0
                g_TesMax = 0
                g_TesMin = 0
                If GLB_FG_StepCondition <> Glb0.FG_StepCondition.Step4 OrElse Me.Step4ActSelect = Step4ActSelectType.Outside Then
                    Me.BtnStepBack.Enabled = True
                End If
                btnStep5_Save.Enabled = Step2EndFlg
            ' This is the same as Step1_Kidou, except that the start box is unchecked whatever its
            ' Tag holds, and the readings and the step-back button are left unchanged.
            Case StatusSenni.Step1_SrvOff
                btnON_Enabled = PVT_NoErr
                btnOFF_Enabled = False
                chkJogCcw_Enabled = False
                chkJogCw_Enabled = False
                chkJogCcw_Checked = False
                chkJogCw_Checked = False
                chkStart_Enabled = False
                btnReset_Enabled = False
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2
                        chkStep2_Start.Checked = False
                    Case FG_StepCondition.Step3
                        chkStep3_Start.Checked = False
                    Case FG_StepCondition.Step4
                        chkStep4_Start.Checked = False
                    Case FG_StepCondition.Step5
                        chkStep5_Start.Checked = False
                End Select
                chkStart_ImageIndex = CheckImage.Down
                btnStop_Enabled = False
                btnStep5_Save.Enabled = Step2EndFlg
            Case StatusSenni.Step2_SrvLock
                ' temp is False while an auto-start is pending. This locks On/Off, jog and the
                ' step's settings so the user cannot act during the countdown, while the Stop
                ' buttons stay enabled.
                Dim temp As Boolean = Not GetArea_Start
                btnON_Enabled = temp
                btnOFF_Enabled = temp
                chkJogCcw_Enabled = temp
                chkJogCw_Enabled = temp
                chkJogCcw_Checked = False
                chkJogCw_Checked = False
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2
                        tlpStep2_Setting.Enabled = temp
                        tlpStep2_Measure.Enabled = temp
                        chkStep2_Start.Checked = False
                        chkStep2_Start.Enabled = temp
                        btnStep2_Stop.Enabled = True
                        btnStep2_Stop.BackColor = m_ButtonEnableColor
                        ' Reset needs either the step's end flag or a truthy start-box Tag, and it
                        ' also needs no pending auto-start.
                        btnStep2_Reset.Enabled = (Step2EndFlg Or chkStep2_Start.Tag) And temp
                    Case FG_StepCondition.Step3
                        tlpStep3_Count.Enabled = temp
                        ' Each later step can be started and stopped only after the previous
                        ' step's end flag is set. The Stop colour follows that flag, because the
                        ' colour is not tied to Enabled.
                        chkStep3_Start.Enabled = Step2EndFlg And temp
                        btnStep3_Stop.Enabled = Step2EndFlg
                        If Step2EndFlg Then
                            btnStep3_Stop.BackColor = m_ButtonEnableColor
                        Else
                            btnStep3_Stop.BackColor = m_ButtonDisableColor
                        End If
                        btnStep3_Reset.Enabled = (Step3EndFlg Or chkStep3_Start.Tag) And temp
                    Case FG_StepCondition.Step4
                        gbxStep4_SelectCommand.Enabled = temp
                        tlpStep4_Setting.Enabled = temp
                        tlpStep4_Count.Enabled = temp
                        chkStep4_Start.Enabled = Step3EndFlg And temp
                        btnStep4_Stop.Enabled = Step3EndFlg
                        nudStep4_EndRigidity.Enabled = Step3EndFlg And temp
                        If Step3EndFlg Then
                            btnStep4_Stop.BackColor = m_ButtonEnableColor
                        Else
                            btnStep4_Stop.BackColor = m_ButtonDisableColor
                        End If
                        btnStep4_Reset.Enabled = (Step4EndFlg Or chkStep4_Start.Tag) And temp
                    Case FG_StepCondition.Step5
                        chkStep5_Start.Enabled = Step4EndFlg And temp
                        btnStep5_Stop.Enabled = Step4EndFlg
                        If Step4EndFlg Then
                            btnStep5_Stop.BackColor = m_ButtonEnableColor
                        Else
                            btnStep5_Stop.BackColor = m_ButtonDisableColor
                        End If
                End Select
                chkStart_ImageIndex = CheckImage.Down
                btnStep5_Save.Enabled = Step2EndFlg And temp
            ' During a jog, temp is False, so only the active direction's box stays enabled and
            ' checked and can be released. During a step move, temp is True, both jog boxes are
            ' off, and the settings panels stay usable.
            Case StatusSenni.Step2_JogCcw, StatusSenni.Step2_JogCw, StatusSenni.Step3_StepMax, StatusSenni.Step3_StepMin
                btnON_Enabled = True
                btnOFF_Enabled = True
                Dim temp As Boolean
                If p_StatusSennni = StatusSenni.Step2_JogCcw Or p_StatusSennni = StatusSenni.Step2_JogCw Then
                    temp = False
                Else
                    temp = True
                End If
                If temp = False Then
                    chkJogCcw_Enabled = IIf(p_StatusSennni = StatusSenni.Step2_JogCcw, True, False)
                    chkJogCw_Enabled = IIf(p_StatusSennni = StatusSenni.Step2_JogCw, True, False)
                    chkJogCcw_Checked = IIf(p_StatusSennni = StatusSenni.Step2_JogCcw, True, False)
                    chkJogCw_Checked = IIf(p_StatusSennni = StatusSenni.Step2_JogCw, True, False)
                Else
                    chkJogCcw_Enabled = False
                    chkJogCw_Enabled = False
                    chkJogCcw_Checked = False
                    chkJogCw_Checked = False
                End If
                chkStart_Enabled = False
                btnReset_Enabled = False
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2
                        tlpStep2_Setting.Enabled = temp
                        tlpStep2_Measure.Enabled = temp
                        chkStep2_Start.Checked = False
                        btnStep2_Stop.Enabled = True
                        btnStep2_Stop.BackColor = m_ButtonEnableColor
                    Case FG_StepCondition.Step3
                        tlpStep3_Count.Enabled = temp
                        btnStep3_Stop.Enabled = True
                        btnStep3_Stop.BackColor = m_ButtonEnableColor
                    Case FG_StepCondition.Step4
                        gbxStep4_SelectCommand.Enabled = temp
                        tlpStep4_Setting.Enabled = temp
                        btnStep4_Stop.Enabled = True
                        btnStep4_Stop.BackColor = m_ButtonEnableColor
                    Case FG_StepCondition.Step5
                        btnStep5_Stop.Enabled = True
                        btnStep5_Stop.BackColor = m_ButtonEnableColor
                End Select
                chkStart_ImageIndex = CheckImage.Down
                btnStep5_Save.Enabled = temp And Step2EndFlg
            ' Only On/Off, the jog boxes and the start image are set here. The start boxes and
            ' Reset buttons are enabled again by the SrvOn branch of SelretiaTimer1_Tick.
            Case StatusSenni.Step3_Pause
                btnON_Enabled = True
                btnOFF_Enabled = True
                chkJogCcw_Enabled = False
                chkJogCw_Enabled = False
                chkJogCcw_Checked = False
                chkJogCw_Checked = False
                chkStart_ImageIndex = CheckImage.Up
                btnStep5_Save.Enabled = Step2EndFlg
            ' In this state Off is the only enabled motion button, and the settings, Reset and
            ' Save are all locked.
            Case StatusSenni.StepEx_Inertia
                btnON_Enabled = False
                btnOFF_Enabled = True
                chkJogCcw_Enabled = False
                chkJogCw_Enabled = False
                chkJogCcw_Checked = False
                chkJogCw_Checked = False
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2
                        tlpStep2_Setting.Enabled = False
                        tlpStep2_Measure.Enabled = False
                        btnStep2_Reset.Enabled = False
                    Case FG_StepCondition.Step3
                        tlpStep3_Count.Enabled = False
                        btnStep3_Reset.Enabled = False
                    Case FG_StepCondition.Step4
                        gbxStep4_SelectCommand.Enabled = False
                        tlpStep4_Setting.Enabled = False
                        tlpStep4_Count.Enabled = False
                        btnStep4_Reset.Enabled = False
                    Case FG_StepCondition.Step5
                End Select
                chkStart_ImageIndex = CheckImage.Up
                btnStep5_Save.Enabled = False
        End Select
        m_StatusSenni = p_StatusSennni
    End Sub

    ''' <summary>
    ''' Step 5 has no On button, so only steps 2 to 4 are set.
    ''' </summary>
    Private WriteOnly Property btnON_Enabled As Boolean
        Set(value As Boolean)
            btnStep2_On.Enabled = value
            btnStep3_ON.Enabled = value
            btnStep4_On.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The back colour is set together with Enabled so that the three Off buttons always look the
    ''' same as their enabled state.
    ''' </summary>
    Private WriteOnly Property btnOFF_Enabled As Boolean
        Set(value As Boolean)
            btnStep2_OFF.Enabled = value
            btnStep3_OFF.Enabled = value
            btnStep4_OFF.Enabled = value
            If value Then
                btnOFF_BackColor = m_ButtonEnableColor
            Else
                btnOFF_BackColor = m_ButtonDisableColor
            End If
        End Set
    End Property


    Private WriteOnly Property btnOFF_BackColor As Color
        Set(value As Color)
            btnStep2_OFF.BackColor = value
            btnStep3_OFF.BackColor = value
            btnStep4_OFF.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Jog boxes exist only on the Step 2 and Step 4 pages, so each jog property sets exactly those
    ''' two boxes.
    ''' </summary>
    Private WriteOnly Property chkJogCcw_Enabled As Boolean
        Set(value As Boolean)
            Me.chkStep2_JogCcw.Enabled = value
            Me.chkStep4_JogCcw.Enabled = value
        End Set
    End Property

    Private WriteOnly Property chkJogCcw_Checked As Boolean
        Set(value As Boolean)
            Me.chkStep2_JogCcw.Checked = value
            Me.chkStep4_JogCcw.Checked = value
        End Set
    End Property

    Private WriteOnly Property chkJogCw_Enabled As Boolean
        Set(value As Boolean)
            Me.chkStep2_JogCw.Enabled = value
            Me.chkStep4_JogCw.Enabled = value
        End Set
    End Property

    Private WriteOnly Property chkJogCw_Checked As Boolean
        Set(value As Boolean)
            Me.chkStep2_JogCw.Checked = value
            Me.chkStep4_JogCw.Checked = value
        End Set
    End Property

    Private WriteOnly Property chkStart_Enabled As Boolean
        Set(value As Boolean)
            Me.chkStep2_Start.Enabled = value
            Me.chkStep3_Start.Enabled = value
            Me.chkStep4_Start.Enabled = value
            Me.chkStep5_Start.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike chkStart_Enabled, which sets all four start boxes, this property checks or unchecks
    ''' only the current step's box. Any other step condition has no effect.
    ''' </summary>
    Private WriteOnly Property chkStart_Checked As Boolean
        Set(value As Boolean)
            Select Case GLB_FG_StepCondition
                Case FG_StepCondition.Step2
                    Me.chkStep2_Start.Checked = value
                Case FG_StepCondition.Step3
                    Me.chkStep3_Start.Checked = value
                Case FG_StepCondition.Step4
                    Me.chkStep4_Start.Checked = value
                Case FG_StepCondition.Step5
                    Me.chkStep5_Start.Checked = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Down gives chkStop2 on steps 2 to 4 and chkStop3 on step 5. Any other value gives chkStop1
    ''' on all four start boxes.
    ''' </summary>
    Private WriteOnly Property chkStart_ImageIndex As CheckImage
        Set(value As CheckImage)
            If value = CheckImage.Down Then
                Me.chkStep2_Start.Image = My.Resources.chkStop2
                Me.chkStep3_Start.Image = My.Resources.chkStop2
                Me.chkStep4_Start.Image = My.Resources.chkStop2
                Me.chkStep5_Start.Image = My.Resources.chkStop3
            Else
                Me.chkStep2_Start.Image = My.Resources.chkStop1
                Me.chkStep3_Start.Image = My.Resources.chkStop1
                Me.chkStep4_Start.Image = My.Resources.chkStop1
                Me.chkStep5_Start.Image = My.Resources.chkStop1
            End If
        End Set
    End Property

    Private WriteOnly Property btnReset_Enabled As Boolean
        Set(value As Boolean)
            Me.btnStep2_Reset.Enabled = value
            Me.btnStep3_Reset.Enabled = value
            Me.btnStep4_Reset.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Stop has the same enable and colour pairing as Off, but it covers all four steps.
    ''' </summary>
    Private WriteOnly Property btnStop_Enabled As Boolean
        Set(value As Boolean)
            Me.btnStep2_Stop.Enabled = value
            Me.btnStep3_Stop.Enabled = value
            Me.btnStep4_Stop.Enabled = value
            Me.btnStep5_Stop.Enabled = value
            If value = True Then
                btnStop_BackColor = m_ButtonEnableColor
            Else
                btnStop_BackColor = m_ButtonDisableColor
            End If
        End Set
    End Property

    Private WriteOnly Property btnStop_BackColor As Color
        Set(value As Color)
            Me.btnStep2_Stop.BackColor = value
            Me.btnStep3_Stop.BackColor = value
            Me.btnStep4_Stop.BackColor = value
            Me.btnStep5_Stop.BackColor = value
        End Set
    End Property


    ''' <summary>
    ''' The move amount is computed as Fix(Step2Rotary / CalcEGear * EncPpr) and rejected when it is
    ''' above 2147483647, the Int32 maximum. For example, Step2Rotary 10, CalcEGear 1 and EncPpr
    ''' 8388608 give 83886080, which passes. Only the upper bound is tested.
    ''' </summary>
    Private Function CheckMoveVal() As Boolean
        Dim resFlg As Boolean = False
        If (Fix(Me.Step2Rotary / Me.CalcEGear * Me.EncPpr)) > 2147483647.0 Then
            MsgBox(rm.GetString("FrmFitGain2_Panaterm_Err_Occur").ToString(), , Me.Text)
        Else
            resFlg = True
        End If
        Return resFlg
    End Function


    Private Sub chk_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _
        chkStep2_JogCcw.MouseDown,
        chkStep2_JogCw.MouseDown,
        chkStep2_Start.MouseDown,
        chkStep4_JogCcw.MouseDown,
        chkStep4_JogCw.MouseDown
        ' Only the left mouse button acts. The control is found by its Name through a late-bound
        ' call, and only the Step 2 start box is checked against the move limit.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If sender.name = "chkStep2_Start" Then
                If CheckMoveVal() = False Then
                    Exit Sub
                End If
            End If
            chk_MouseDownSub(sender)
        End If
    End Sub

    Private Sub chk_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _
        chkStep2_JogCcw.KeyDown,
        chkStep2_JogCw.KeyDown,
        chkStep2_Start.KeyDown,
        chkStep4_JogCcw.KeyDown,
        chkStep4_JogCw.KeyDown
        ' KeyCode 32 is Keys.Space. It counts only when Shift, Alt and Control are all up, so it
        ' goes through the same path as a left-button press.
        Dim scan_code As Short = CType(e.KeyCode, Short)

        If e.Shift = False AndAlso e.Alt = False AndAlso e.Control = False Then
            If scan_code = 32 Then
                If sender.name = "chkStep2_Start" Then
                    If CheckMoveVal() = False Then
                        Exit Sub
                    End If
                End If
                chk_MouseDownSub(sender)
            End If
        End If
    End Sub

End Class
End Namespace

' Handles the jog, step-to-limit and start/stop check buttons of the gain-fitting form by turning
' presses and releases into reserved commands in trd_InReserveCommand. It also checks that a
' planned Step2 move fits the measured travel range, works out the electronic gear ratio and the
' Step2 move profile, and chooses the auto-depth setting byte. A press goes through
' chk_MouseDownSub, which sets a MouseDownFlg slot and reserves a command from the state in
' m_StatusSenni. A release goes through chk_MouseUpSub or chkStop_MouseUpSub, which wait for that
' command to be taken, then cancel it and clear the flag. CheckRangeOk calls CheckRangeErr, which
' can reserve a StepMax or StepMin return move itself.
Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits Form

    ''' <summary>
    ''' Works out to 32767 × 10000 = 327,670,000. CalcInputValue compares each computed acceleration
    ''' against it and sets fOverAcc when it is exceeded.
    ''' </summary>
    Private Const Limit_Acc_MAX As Double = 32767 * 10000.0   '//ツール上の加速度の実行速度の上限    rpm/s

    ''' =========================================================================
    ''' <summary>
    '''     等速移動およびステップ最大最小移動
    ''' </summary>
    ''' <param name="sender">呼び出し元オブジェクト</param>
    ''' <remarks>各コマンド要求を予約</remarks>
    ''' =========================================================================
    Private Sub chk_MouseDownSub(ByVal sender As CheckBox)

        Dim preCommand As String

        ' Each button group owns one MouseDownFlg slot: 0 for CCW jog, 1 for CW jog, 2 for
        ' StepMax, 3 for StepMin and 4 for all four start buttons. Any other name leaves
        ' preCommand empty and sets no flag.
        Select Case sender.Name

            Case "chkStep2_JogCcw", "chkStep4_JogCcw"

                ' A set flag means this press was already handled and has not been released, so a
                ' repeated press does nothing. The flag is set before the error and reservation
                ' checks below, so it stays set until the matching release clears it.
                If MouseDownFlg(0) = True Then Exit Sub
                MouseDownFlg(0) = True
                preCommand = "chkJogCcw"

            Case "chkStep2_JogCw", "chkStep4_JogCw"

                If MouseDownFlg(1) = True Then Exit Sub
                MouseDownFlg(1) = True
                preCommand = "chkJogCw"

            Case "chkStepMax"

                If MouseDownFlg(2) = True Then Exit Sub
                MouseDownFlg(2) = True
                preCommand = "chkStepMax"

            Case "chkStepMin"

                If MouseDownFlg(3) = True Then Exit Sub
                MouseDownFlg(3) = True
                preCommand = "chkStepMin"

            Case "chkStep2_Start", "chkStep3_Start", "chkStep4_Start", "chkStep5_Start"

                If MouseDownFlg(4) = True Then Exit Sub
                MouseDownFlg(4) = True
                preCommand = "chkStart"
            Case Else
                preCommand = ""
        End Select

        ' Tests bit value 8 of trd_OutErrByt. While it is set, no command is reserved, but the
        ' flag set above stays raised.
        If (trd_OutErrByt And 8) <> 0 Then Exit Sub

        ' Refuses a new command while an error fetch, jog or step command is still reserved and
        ' not yet taken.
        If _
        trd_InReserveCommand = trdReserveCommand.ErrGet Or _
        trd_InReserveCommand = trdReserveCommand.StepMax Or _
        trd_InReserveCommand = trdReserveCommand.StepMin Or _
        trd_InReserveCommand = trdReserveCommand.JogCcw Or _
        trd_InReserveCommand = trdReserveCommand.JogCw Then Exit Sub

        ' From servo lock or pause a press starts or resumes a move. During a move only the start
        ' button acts, as a pause. In the inertia state the start button returns to servo lock.
        If m_StatusSenni = StatusSenni.Step2_SrvLock Or m_StatusSenni = StatusSenni.Step3_Pause Then

            If m_StatusSenni = StatusSenni.Step3_Pause Then

                ' On resume, the paused move in m_StatusPause replaces whatever button was
                ' pressed, so any handled button restarts that move. For StepMax, StepMin and
                ' inertia the state is also restored here.
                Select Case m_StatusPause

                    Case StatusSenni.Step2_JogCcw : preCommand = "chkJogCcw"
                    Case StatusSenni.Step2_JogCw : preCommand = "chkJogCw"
                    Case StatusSenni.Step3_StepMax : preCommand = "chkStepMax" : m_StatusSenni = StatusSenni.Step3_StepMax
                    Case StatusSenni.Step3_StepMin : preCommand = "chkStepMin" : m_StatusSenni = StatusSenni.Step3_StepMin
                    Case StatusSenni.StepEx_Inertia : preCommand = "ChkStart" : m_StatusSenni = StatusSenni.StepEx_Inertia
                End Select

            Else
                ' A fresh start from servo lock drops any remembered pause before m_CalcKioku
                ' runs.
                m_StatusPause = StatusSenni.None
                Call m_CalcKioku()
            End If


            Select Case preCommand

                Case "chkJogCcw"

                    ' The timer is stopped while the state and reservation change, and it is
                    ' re-enabled on both the early exit and the normal path.
                    SelretiaTimer1.Enabled = False
                    ' A zero in m_MoveValue slots 4 to 7 (CCW jog, CW jog, StepMax, StepMin) means
                    ' there is no move to make. The state is forced back to servo lock and nothing
                    ' is reserved.
                    If m_MoveValue(4) = 0 Then
                        m_StatusSenni = StatusSenni.Step2_SrvLock
                        SelretiaTimer1.Enabled = True
                        Exit Sub
                    End If
                    Call Disp_ButtonStep(StatusSenni.Step2_JogCcw)
                    m_ReserveCommand = ReserveCommand.None
                    SelretiaTimer1.Enabled = True
                    ' The reservation is written last, after the display and m_ReserveCommand are
                    ' updated.
                    trd_InReserveCommand = trdReserveCommand.JogCcw
                Case "chkJogCw"

                    SelretiaTimer1.Enabled = False
                    If m_MoveValue(5) = 0 Then
                        m_StatusSenni = StatusSenni.Step2_SrvLock
                        SelretiaTimer1.Enabled = True
                        Exit Sub
                    End If
                    Call Disp_ButtonStep(StatusSenni.Step2_JogCw)
                    m_ReserveCommand = ReserveCommand.None
                    SelretiaTimer1.Enabled = True
                    trd_InReserveCommand = trdReserveCommand.JogCw

                Case "chkStepMax"

                    SelretiaTimer1.Enabled = False
                    If m_MoveValue(6) = 0 Then
                        m_StatusSenni = StatusSenni.Step2_SrvLock
                        SelretiaTimer1.Enabled = True
                        Exit Sub
                    End If
                    Call Disp_ButtonStep(StatusSenni.Step3_StepMax)
                    m_ReserveCommand = ReserveCommand.None
                    SelretiaTimer1.Enabled = True
                    trd_InReserveCommand = trdReserveCommand.StepMax

                Case "chkStepMin"

                    SelretiaTimer1.Enabled = False
                    If m_MoveValue(7) = 0 Then
                        m_StatusSenni = StatusSenni.Step2_SrvLock
                        SelretiaTimer1.Enabled = True
                        Exit Sub
                    End If
                    Call Disp_ButtonStep(StatusSenni.Step3_StepMin)
                    m_ReserveCommand = ReserveCommand.None
                    SelretiaTimer1.Enabled = True
                    trd_InReserveCommand = trdReserveCommand.StepMin

                Case "chkStart"

                    ' The start button enters the inertia state directly and stays checked. No trd
                    ' command is reserved here.
                    Call Disp_ButtonStep(StatusSenni.StepEx_Inertia)
                    m_ReserveCommand = ReserveCommand.None
                    sender.Checked = True

            End Select

        ElseIf m_StatusSenni = StatusSenni.Step2_JogCcw Or m_StatusSenni = StatusSenni.Step2_JogCw Or m_StatusSenni = StatusSenni.Step3_StepMax Or m_StatusSenni = StatusSenni.Step3_StepMin Then


            ' Pressing start during a jog or step pauses it. The running state is saved in
            ' m_StatusPause so that the next press from Step3_Pause can resume it.
            If preCommand = "chkStart" Then

                m_StatusPause = m_StatusSenni

                Call Disp_ButtonStep(StatusSenni.Step3_Pause)
                m_ReserveCommand = ReserveCommand.None

                ' Reserving SrvOn replaces the running move command, and the start button is
                ' unchecked to show the pause.
                trd_InReserveCommand = trdReserveCommand.SrvOn
                sender.Checked = False

            End If


        ElseIf m_StatusSenni = StatusSenni.StepEx_Inertia Then

            ' In the inertia state a second press on start only switches the display back to servo
            ' lock.
            If preCommand = "chkStart" Then

                Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Only the left mouse button ends a jog. Other buttons leave the press flag and the
    ''' reservation unchanged.
    ''' </summary>
    Private Sub chk_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _
    chkStep2_JogCcw.MouseUp, _
    chkStep2_JogCw.MouseUp, _
    chkStep4_JogCcw.MouseUp, _
    chkStep4_JogCw.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            chk_MouseUpSub(sender)
        End If
    End Sub
    ''' =========================================================================
    ''' <summary>
    '''     等速移動およびステップ最大最小移動・キーボードキーのUP専用Event
    ''' </summary>
    ''' <param name="sender">呼び出し元オブジェクト</param>
    ''' <param name="e">キーイベント引数</param>
    ''' <remarks>等速移動およびステップ最大最小移動</remarks>
    ''' =========================================================================
    Private Sub chk_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _
    chkStep2_JogCcw.KeyUp, _
    chkStep2_JogCw.KeyUp, _
    chkStep4_JogCcw.KeyUp, _
    chkStep4_JogCw.KeyUp
        ' The key code is narrowed to Short to compare with VK_SPACE. Only the space key counts as
        ' a release.
        Select Case CShort(e.KeyCode)
            Case VK_SPACE
                chk_MouseUpSub(sender)
        End Select
    End Sub
    ''' =========================================================================
    ''' <summary>
    '''     等速移動およびステップ最大最小移動の遷移コマンドの取消を予約
    ''' </summary>
    ''' <param name="sender">呼び出し元オブジェクト</param>
    ''' <remarks>各コマンドの取消を予約</remarks>
    ''' =========================================================================
    Private Sub chk_MouseUpSub(ByVal sender As Object)

        ' Busy-waits, pumping window messages, until the reserved jog or step command has been
        ' taken and replaced by another value. A release therefore cannot cancel a command before
        ' it has started.
        Do While _
        trd_InReserveCommand = trdReserveCommand.JogCcw Or _
        trd_InReserveCommand = trdReserveCommand.JogCw Or _
        trd_InReserveCommand = trdReserveCommand.StepMax Or _
        trd_InReserveCommand = trdReserveCommand.StepMin
            Application.DoEvents()
        Loop

        ' After the wait only ErrGet can normally still match. In that case, or if a jog or step
        ' command was reserved again during DoEvents, the reservation is overwritten with SrvOn to
        ' stop the motion.
        If trd_InReserveCommand = trdReserveCommand.JogCcw Or _
           trd_InReserveCommand = trdReserveCommand.JogCw Or _
           trd_InReserveCommand = trdReserveCommand.StepMax Or _
           trd_InReserveCommand = trdReserveCommand.StepMin Or _
           trd_InReserveCommand = trdReserveCommand.ErrGet Then

            m_ReserveCommand = ReserveCommand.None
            trd_InReserveCommand = trdReserveCommand.SrvOn

        End If

        ' Clears the press flag taken in chk_MouseDownSub so that the next press is accepted. The
        ' start buttons' slot 4 is not cleared here.
        Select Case sender.Name

            Case "chkStep2_JogCcw", "chkStep4_JogCcw"
                MouseDownFlg(0) = False
            Case "chkStep2_JogCw", "chkStep4_JogCw"
                MouseDownFlg(1) = False

            Case "chkStepMax"
                MouseDownFlg(2) = False
            Case "chkStepMin"
                MouseDownFlg(3) = False
        End Select

    End Sub
    ''' =========================================================================
    ''' <summary>
    '''     Stop処理ボタンのマウスアップイベント
    ''' </summary>
    ''' <remarks>Stop処理ボタンのマウスアップイベントの一本化</remarks>
    ''' =========================================================================
    Private Sub ChkStop_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _
                chkStep2_Start.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            chkStop_MouseUpSub(sender)
        End If

    End Sub
    ''' =========================================================================
    ''' <summary>
    '''     Stop処理ボタン・キーボードキーのUP専用Event
    ''' </summary>
    ''' <param name="sender">呼び出し元オブジェクト</param>
    ''' <param name="e">キーイベント引数</param>
    ''' =========================================================================
    Private Sub chkStop_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _
    chkStep2_Start.KeyUp

        Select Case CShort(e.KeyCode)

            Case VK_SPACE
                chkStop_MouseUpSub(sender)
        End Select

    End Sub
    ''' =========================================================================
    ''' <summary>
    '''     Stop処理ボタンのマウスアップイベントの一本化
    ''' </summary>
    ''' <param name="sender">呼び出し元オブジェクト</param>
    ''' <remarks>Stop処理の予約</remarks>
    ''' =========================================================================
    Private Sub chkStop_MouseUpSub(ByVal sender As Object)

        ' Uses the same wait as chk_MouseUpSub, but releasing a start button only frees slot 4 and
        ' does not change the reservation.
        Do While _
        trd_InReserveCommand = trdReserveCommand.JogCcw Or _
        trd_InReserveCommand = trdReserveCommand.JogCw Or _
        trd_InReserveCommand = trdReserveCommand.StepMax Or _
        trd_InReserveCommand = trdReserveCommand.StepMin
            Application.DoEvents()
        Loop

        ' Slot 4 is shared by all four start buttons, so this re-enables presses on any of them.
        MouseDownFlg(4) = False

    End Sub

    ''' <summary>
    ''' Enables or disables the end-rigidity input and both step navigation buttons together.
    ''' </summary>
    Private Sub ControlPnlSelect(ByVal E_set As Boolean)

        nudStep4_EndRigidity.Enabled = E_set
        BtnStepNext.Enabled = E_set
        BtnStepBack.Enabled = E_set

    End Sub

    Private Sub ToolTipSetChange(ByVal E_set As Boolean)

        ' Only the start button of the current step gets a new tooltip. False shows that step's
        ' measure text and True shows stop text. Step5 has its own stop text, and any other step
        ' condition changes nothing.
        Select Case GLB_FG_StepCondition

            Case FG_StepCondition.Step2

                If E_set = False Then

                    ToolTip1.SetToolTip(chkStep2_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step2_Text"))

                Else

                    ToolTip1.SetToolTip(chkStep2_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Stop_Text"))

                End If

            Case FG_StepCondition.Step3

                If E_set = False Then

                    ToolTip1.SetToolTip(chkStep3_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step3_Text"))

                Else

                    ToolTip1.SetToolTip(chkStep3_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Stop_Text"))

                End If

            Case FG_StepCondition.Step4

                If E_set = False Then

                    ToolTip1.SetToolTip(chkStep4_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step4_Text"))

                Else

                    ToolTip1.SetToolTip(chkStep4_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Stop_Text"))

                End If

            Case FG_StepCondition.Step5

                If E_set = False Then

                    ToolTip1.SetToolTip(chkStep5_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step5_Text"))

                Else

                    ToolTip1.SetToolTip(chkStep5_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Stop_Step5_Text"))

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Returns True when the measurement may start. On each rejected result it resets the buttons
    ''' to servo lock as needed and frees start slot 4.
    ''' </summary>
    Private Function CheckRangeOk(ByVal initf As Boolean) As Boolean
        Dim isOK As Boolean = False        '//測定可能か否か
        ' The range check runs only when Step4ActSelect is 0. Any other selection is accepted
        ' without checking.
        If Step4ActSelect = 0 Then             '//Kp測定選択時の可動域オーバーチェック
            Dim electric_angle As Integer      '//電気角[pulse]
            If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then   '//Linear
                ' Converts one electrical period into pulses, rounded up. For rotary, EncPpr =
                ' 1,048,576, Pole_pair = 5 and CalcEGear = 1 give 209,715.2, which becomes
                ' 209,716.
                electric_angle = Math.Ceiling((Pole_pich / ScaleNmpP) * (10 ^ 4) / CalcEGear) '//[0.1um]
            Else                                                        '//Rotary
                electric_angle = Math.Ceiling(((EncPpr / Pole_pair) / CalcEGear))
            End If
            ' Results: 0 fits, 1 return move reserved, 2 the range is too short, 3 the CCW move is
            ' below one electrical period, 4 a position sum is out of Integer range.
            Select Case CheckRangeErr(electric_angle, initf)
                Case 1  '===稼働範囲オーバーで「警告」
                    ' Result 1 still returns False. CheckRangeErr has already reserved the StepMax
                    ' or StepMin return move, and GetArea_Start records that it was started.
                    GetArea_Start = True
                    Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                    Call DispChangeButton(False)
                    MouseDownFlg(4) = False
                Case 2  '===稼働範囲オーバーで「戻る」
                    MsgBox(rm.GetString("FrmFitGain2_CheckRange_NG_Text"), MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_CheckRange_NG_Title"))
                    ' For results 2 and 3 the buttons are reset only when the step condition is
                    ' nonzero. Otherwise only the message is shown.
                    If GLB_FG_StepCondition <> 0 Then
                        Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                        MouseDownFlg(4) = False
                    End If

                Case 3
                    ' The electrical period in pulses is put into the message in place of
                    ' %MOVEMENTRANGE%.
                    MsgBox(Replace(rm.GetString("FrmFitGain2_CheckMovement_NG_Text").ToString, "%MOVEMENTRANGE%", electric_angle), MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_CheckRange_NG_Title"))
                    If GLB_FG_StepCondition <> 0 Then
                        Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                        MouseDownFlg(4) = False
                    End If

                Case 4  '値の異常
                    MsgBox(rm.GetString("FrmFitGain2_Panaterm_Err_Occur"), MsgBoxStyle.OkOnly, Me.Text)
                    Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                    MouseDownFlg(4) = False

                Case Else
                    isOK = True
            End Select
        Else
            isOK = True
        End If
        Return isOK
    End Function
    ''' <summary>
    ''' Decides whether the next Step2 move fits between g_TesMin and g_TesMax and returns the
    ''' result code read by CheckRangeOk. For result 1 it also sets returnflg and m_StatusSenni and
    ''' reserves the return move.
    ''' </summary>
    Private Function CheckRangeErr(ByVal electric_angle As Integer, ByVal initf As Boolean) As Integer
        Dim moveFrag As Integer
        ' The direction comes from Step2Move for Step2 and Step3 and from Step4Move for Step4 and
        ' Step5. Any other step keeps 0 and is treated as CW.
        Select Case GLB_FG_StepCondition
            Case FG_StepCondition.Step2, FG_StepCondition.Step3
                moveFrag = Step2Move
            Case FG_StepCondition.Step4, FG_StepCondition.Step5
                moveFrag = Step4Move
        End Select

        '初期値を取る
        Dim basePos As Integer
        '初回測定のみg_TesMotorを初期値とする
        'ゲインセットのときは２回目のstartPosの座標を初期値とする
        If initf Then
            basePos = g_TesMotor
        Else
            basePos = startPos
        End If

        ' 0 moves toward g_TesMax by M_Val and 1 toward g_TesMin. Any other value falls through to
        ' result 0.
        Select Case moveFrag
            Case 0 'CW
                '１回目時に可動範囲オーバーを計算する
                If CDbl(basePos) + CDbl(NowInput.M_Val) > Integer.MaxValue OrElse CDbl(basePos) + CDbl(NowInput.M_Val) < Integer.MinValue Then
                    ' The sum is formed in Double first, so a target outside the Integer range
                    ' gives result 4 instead of an overflow in the Integer comparison below.
                    Return 4
                End If
                ' Example: g_TesMin = 0, g_TesMax = 10,000, basePos = 8,000 and M_Val = 5,000 give
                ' a target of 13,000, past the maximum. A span of 10,000 still holds 5,000, so
                ' StepMin is reserved and 1 is returned. M_Val = 12,000 would return 2.
                If g_TesMax < (basePos + NowInput.M_Val) Then
                    '可動範囲内を超えるようだったら、CCWの終了位置を設定する
                    If CDbl(g_TesMax) - CDbl(g_TesMin) > Integer.MaxValue OrElse CDbl(g_TesMax) - CDbl(g_TesMin) < Integer.MinValue Then
                        Return 4
                    End If
                    ' The move is longer than the whole measured span, so no start point inside
                    ' the range can hold it.
                    If NowInput.M_Val > (g_TesMax - g_TesMin) Then
                        'かつ、測定範囲内おきゲインスイープはできないため、チェックを入れる
                        Return 2
                    End If

                    '戻りのフラグに「CCW方向から」を設定する
                    returnflg = False
                    m_StatusSenni = StatusSenni.Step3_StepMin
                    trd_InReserveCommand = trdReserveCommand.StepMin
                    Return 1
                ElseIf GLB_FG_StepCondition = FG_StepCondition.Step2 AndAlso Step2Rotary < 0 AndAlso (NowInput.M_Val < electric_angle) Then
                    Return 3
                ElseIf g_TesMotor < basePos Then
                    returnflg = True
                    m_StatusSenni = StatusSenni.Step3_StepMax
                    trd_InReserveCommand = trdReserveCommand.StepMax
                    Return 1
                ElseIf g_TesMotor > basePos Then
                    returnflg = True
                    m_StatusSenni = StatusSenni.Step3_StepMin
                    trd_InReserveCommand = trdReserveCommand.StepMin
                    Return 1
                Else
                    Return 0
                End If

            ' Mirror of the CW case. The target is basePos − M_Val, and going below g_TesMin
            ' reserves StepMax so that the move starts from the CW end.
            Case 1 'CCW
                '１回目時に可動範囲オーバーを計算する
                If CDbl(basePos) - CDbl(NowInput.M_Val) > Integer.MaxValue OrElse CDbl(basePos) - CDbl(NowInput.M_Val) < Integer.MinValue Then
                    Return 4
                End If
                If g_TesMin > (basePos - NowInput.M_Val) Then
                    '可動範囲内を超えるようだったら、CWの終了位置を設定する
                    If CDbl(g_TesMax) - CDbl(g_TesMin) > Integer.MaxValue OrElse CDbl(g_TesMax) - CDbl(g_TesMin) < Integer.MinValue Then
                        Return 4
                    End If
                    If NowInput.M_Val > (g_TesMax - g_TesMin) Then
                        'かつ、測定範囲内おきゲインスイープはできないため、チェックを入れる
                        Return 2
                    End If

                    '戻りのフラグに「CW方向から」を設定する
                    returnflg = False
                    m_StatusSenni = StatusSenni.Step3_StepMax
                    trd_InReserveCommand = trdReserveCommand.StepMax
                    Return 1
                ElseIf GLB_FG_StepCondition = FG_StepCondition.Step2 AndAlso Step2Rotary < 0 AndAlso (NowInput.M_Val < electric_angle) Then
                    Return 3
                ElseIf g_TesMotor < basePos Then
                    returnflg = True
                    m_StatusSenni = StatusSenni.Step3_StepMax
                    trd_InReserveCommand = trdReserveCommand.StepMax
                    Return 1
                ElseIf g_TesMotor > basePos Then
                    returnflg = True
                    m_StatusSenni = StatusSenni.Step3_StepMin
                    trd_InReserveCommand = trdReserveCommand.StepMin
                    Return 1
                Else
                    Return 0
                End If
        End Select
        Return 0
    End Function
    ''' =========================================================================
    ''' <summary>
    '''     電子ギヤー比算出
    ''' </summary>
    ''' <returns>電子ギヤー比</returns>
    ''' =========================================================================
    Private Function ElectricGear() As Double
        ' Gives the electronic gear ratio as a Double. It comes from the object data when
        ' GLB_FG2_UseObjEGear is set, otherwise from GLB_user_data row 0 by motor type.
        Dim eGear As Double
        If GLB_FG2_UseObjEGear Then
            'オブジェクトから電子ギヤーを計算する
            Dim M3Bunshi As Double = GLB_user_data(34, 55)   '2219に対するデータ
            Dim M3Bunbo As Double = GLB_user_data(34, 56)    '221bに対するデータ
            Dim M4Bunshi As Double = GLB_user_data(34, 61)   '2220に対するデータ
            Dim M4Bunbo As Double = GLB_user_data(34, 62)    '221cに対するデータ
            Dim GBunshi As Double = GLB_user_data(34, 64)   '221aに対するデータ
            Dim GBunbo As Double = GLB_user_data(34, 65)    '221fに対するデータ
            Dim pow32 As Double = 2.0 ^ 32
            ' A negative value is read back as an unsigned 32-bit number. For example, −1 becomes
            ' 4,294,967,295.
            If M3Bunshi < 0 Then M3Bunshi = pow32 + M3Bunshi
            If M3Bunbo < 0 Then M3Bunbo = pow32 + M3Bunbo
            If M4Bunshi < 0 Then M4Bunshi = pow32 + M4Bunshi
            If M4Bunbo < 0 Then M4Bunbo = pow32 + M4Bunbo
            If GBunshi < 0 Then GBunshi = pow32 + GBunshi
            If GBunbo < 0 Then GBunbo = pow32 + GBunbo
            ' The ratio is the first fraction times the second, divided by the third.
            eGear = M3Bunshi / M3Bunbo * (M4Bunshi / M4Bunbo) / (GBunshi / GBunbo)
        ElseIf GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then
            'ボールねじ(オブジェクト未使用時)
            If GLB_user_data(0, 9) = 0 Then
                eGear = 1
            Else
                ' For linear motors, field 9 divided by field 10 is used. A zero in field 9 means
                ' a ratio of 1.
                eGear = GLB_user_data(0, 9) / GLB_user_data(0, 10)
            End If
        Else
            ' For rotary motors, a nonzero field 8 gives EncPpr divided by field 8. For example,
            ' EncPpr = 1,048,576 and field 8 = 10,000 give 104.8576. Otherwise field 9 over field
            ' 10 is used, with EncPpr replacing field 9 when it is zero.
            If GLB_user_data(0, 8) = 0 Then
                If GLB_user_data(0, 9) = 0 Then
                    eGear = EncPpr / GLB_user_data(0, 10)
                Else
                    eGear = GLB_user_data(0, 9) / GLB_user_data(0, 10)
                End If
            Else
                eGear = (EncPpr / GLB_user_data(0, 8))
            End If
        End If
        Return eGear
    End Function
    ''' =========================================================================
    ''' <summary>
    '''   【チューニング】Step2測定の入力値（移動量・加速度・時間）を算出する
    ''' </summary>
    ''' =========================================================================
    Private Sub CalcInputValue()
        ' The counter goes up before use, so the first call works with 1. Each call doubles the
        ' rotary acceleration, and the linear one is raised to the next power of the configured
        ' base.
        RT_Seq_Count += 1          '//サーチのステップ回数

        With NowInput
            .M_Mod = 1
            '移動量  速度  加減速時間
            If Step2Rotary < 0 Then   'Ccw方向の場合
                ' For CCW the move starts as the whole measured span and is then capped by motor
                ' type.
                .M_Val = Math.Abs(g_TesMax - g_TesMin)
                If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then  'Linear
                    'リニアの場合

                    Dim disTance As Double = CDbl(Math.Abs(g_TesMax - g_TesMin)) * ScaleNmpP * CalcEGear * (10 ^ -6) '[mm]

                    Dim Step2linear As Double = GLB_FG2_Step2Linear(1).Value
                    ' The distance divided by 0.01 × pole pitch is the move as a percentage of one
                    ' pole pitch. Example: pitch 30 mm, distance 45 mm gives 150. With a limit of
                    ' 100 the distance becomes 30 mm, and M_Val is recomputed in pulses.
                    If disTance / Pole_pich / (10 ^ -2) > Step2linear Then
                        disTance = Step2linear * Pole_pich * (10 ^ -2)    '[mm]
                        .M_Val = CInt(Fix(disTance / CalcEGear / ScaleNmpP / (10 ^ -6)))
                    End If
                    If .M_Val < 1 Then
                        .M_Val = 1
                    End If

                    '************************************************************************************
                    '加速度
                    .Acc = CInt(Fix(1000 * (Math.Pow((GLB_FG2_Step2Linear(0).Value), RT_Seq_Count))))
                    ' T_Acc = sqrt(distance / Acc) in ms fits a profile that accelerates for T_Acc
                    ' and decelerates for T_Acc, covering Acc·T². V_max is the speed reached at
                    ' the end of the acceleration.
                    .T_Acc = CInt(Fix((Math.Sqrt(disTance / .Acc)) * 1000))
                    .V_max = CInt(Fix((.Acc * .T_Acc) / 1000))

                    If .V_max < 1 Then
                        .V_max = 1
                    End If

                    ' A distance under 1 uses a fixed filter time of 10. Otherwise the filter time
                    ' is 200 / Acc × 10000 and shrinks as the acceleration grows.
                    If disTance < 1 Then
                        .T_FIR = 10
                    Else
                        .T_FIR = CInt(Fix(200 / .Acc * 10000))
                    End If
                    '************************************************************************************

                    If ((.V_max / ScaleNmpP * (10 ^ 6) / CalcEGear) / (.T_Acc * (10 ^ -3))) > Limit_Acc_MAX Then
                        ' The peak speed is converted to pulses per second, divided by T_Acc in
                        ' seconds and compared with Limit_Acc_MAX. fOverAcc is only set here,
                        ' never cleared.
                        fOverAcc = True
                    End If

                Else            'Rotary
                    'ロータリーの場合

                    Dim encoderCnt As Double = Math.Abs(g_TesMax - g_TesMin) / (EncPpr / CalcEGear)           '[rev]

                    ' For a positive pole-pair count this is the same as more than 4 revolutions.
                    ' The move is capped at 4 revolutions, converted back to pulses.
                    If encoderCnt * Pole_pair > (4 * Pole_pair) Then
                        encoderCnt = (4 * Pole_pair) / Pole_pair
                        .M_Val = CInt(Fix((encoderCnt / CalcEGear) * EncPpr))
                    End If
                    If .M_Val < 1 Then
                        .M_Val = 1
                    End If

                    '************************************************************************************
                    '加速度
                    .Acc = 1000 * (1 << RT_Seq_Count)
                    ' Example: the first call gives Acc = 2000, so with 4 revolutions T_Acc =
                    ' sqrt(4 / 33.33) × 1000 = 346 and V_max = 692. T_FIR = 1000, which makes
                    ' T_Com 792 and T_ALL 1584.
                    .T_Acc = CInt(Fix((Math.Sqrt(encoderCnt / (.Acc / 60))) * 1000))
                    If .T_Acc < 1 Then
                        .T_Acc = 1
                    End If
                    .V_max = CInt(Fix((.Acc * .T_Acc) / 1000))
                    If .V_max < 1 Then
                        .V_max = 1
                    End If

                    If encoderCnt < 1 Then
                        .T_FIR = 10
                    Else
                        .T_FIR = CInt(Fix(200 / .Acc * 10000))
                    End If
                    '************************************************************************************

                    If ((.V_max / 60 * EncPpr / CalcEGear) / (.T_Acc * (10 ^ -3))) > Limit_Acc_MAX Then
                        fOverAcc = True
                    End If

                End If
            Else    '//Cw
                ' For CW, Step2Rotary is a revolution count converted to pulses through EncPpr and
                ' the gear ratio. It is used without a range cap.
                .M_Val = CInt(Fix(Step2Rotary / CalcEGear * EncPpr))

                If .M_Val < 1 Then
                    .M_Val = 1
                End If

                '************************************************************************************
                '加速度
                .Acc = CInt(Math.Truncate(CDec(1000 * (1 << RT_Seq_Count))))

                ' This uses the same triangular-profile formula as the rotary CCW case, with
                ' Step2Rotary revolutions and Acc divided by 60.
                .T_Acc = CInt(Fix((Math.Sqrt(Step2Rotary / .Acc * 60)) * 1000))
                If .T_Acc < 1 Then
                    .T_Acc = 1
                End If
                .V_max = CInt(Fix((.Acc * .T_Acc) / 1000))
                If .V_max < 1 Then
                    .V_max = 1
                End If

                .T_FIR = CInt(Fix(200 / .Acc * 10000))
                '************************************************************************************

                If ((.V_max / 60 * EncPpr / CalcEGear) / (.T_Acc * (10 ^ -3))) > Limit_Acc_MAX Then
                    fOverAcc = True
                End If

            End If

            ' The analysis time is both ramps plus a tenth of the filter time. The total time
            ' doubles it.
            .T_Com = CInt(Fix(2 * .T_Acc + .T_FIR / 10))       '//解析時間
            .T_ALL = 2 * .T_Com

            Limit_Vel_MAX = Limit_Vel_Harf          '// [rpm]

            MesFinish = Step2Count

            ' OverSPD is only set here, when the peak speed passes the half-speed limit just
            ' assigned, and never cleared.
            If NowInput.V_max > Limit_Vel_MAX Then
                OverSPD = True
            End If
        End With

    End Sub

    ''' ------------------------------------------------------------------------------------------------------------'
    ''' <summary>
    '''     自動デプス機能の設定(discom_epfromc.c関数より移植)
    ''' </summary>
    ''' <param name="disable"></param>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------------------------------------'
    Private Function GetATCustom(Optional ByVal disable As Boolean = False) As Byte

        ' Returns the auto-depth byte: 1 when disabled or when the step condition matches no case.
        Select Case disable

            Case True
                GetATCustom = &H1

            Case Else

                Select Case GLB_FG_StepCondition

                    Case FG_StepCondition.Step3
                        Dim ret As Byte        '//計算結果
                        ' Friction identification uses 0x33 in Step3. Both bases leave the top two
                        ' bits clear, so adding the depth value below works like a bitwise OR.
                        If Step4Search = Step4SearchMode.Friction Then
                            ret = &H33        '//摩擦力同定時の場合は 0x33
                        Else
                            ret = &H13        '//通常の設定    &H13
                        End If

                        Dim depthMode As Integer
                        ' The depth mode comes from the setting for the first or second Step3
                        ' measurement. Any other Step3Select value leaves 0, which adds nothing.
                        Select Case Step3Select
                            Case Step3Measure.First : depthMode = Step3DepthMode(0)
                            Case Step3Measure.Second : depthMode = Step3DepthMode(1)
                        End Select

                        ' Adds the mode into the top two bits. For example, 0x13 with mode 2 gives
                        ' 0x93, and 0x33 with mode 3 gives 0xF3.
                        Select Case depthMode

                            Case 1 : ret += &H40 '4倍モード    //(B5-6) 設定なし 設定1(4倍) 設定2(8倍) 設定3(16倍)
                            Case 2 : ret += &H80 '8倍モード
                            Case 3 : ret += &HC0 '16倍モード
                        End Select

                        Return ret

                    Case FG_StepCondition.Step4
                        If Step4Search = Step4SearchMode.Friction Then
                            Return &H37        '//摩擦力同定時の場合は 0x37
                        Else
                            Return &H13        '//通常の設定    &H13
                        End If

                    Case FG_StepCondition.Step5
                        ' Step5 always uses 0x37, whatever the search mode.
                        Return &H37        '//Step5は 0x37
                End Select

                Return &H1    'デフォルト値
        End Select

    End Function

End Class
End Namespace

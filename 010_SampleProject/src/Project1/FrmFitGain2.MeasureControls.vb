' Handles the operator controls for measurement steps 2 to 5 of a gain-fitting form. Spin-box
' edits update the stored step parameters and recompute the command timing held in NowInput, and
' check buttons start, pause, resume or finish each run. Each start handler sets StopFlg while it
' works and hands the send decision to a matching _Sub function. On failure it unchecks itself and
' raises the static first flag, so the stop pass it triggers skips the end message; on success it
' resets the runtime flags and calls Start_AT_Selretia. A start button whose Tag is True marks a
' step that was started and not finished, and edits made then are kept only if
' ChangeDuringInterruption allows them.
Imports Gantry

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ' ##########################################################################################
    ' ///// Step2 イベント /////
    ' ##########################################################################################

    Private Sub nudStep2_Count_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep2_Count.ValueChanged
        ' Equal values mean the box already holds the stored count, which also happens when this
        ' handler writes a value back below, so the re-entered call stops here instead of looping.
        If Step2Count = nudStep2_Count.Value Then Exit Sub

        ' Once Step 2 has been started (Tag True), an edit refused by ChangeDuringInterruption is
        ' undone by writing the stored count back; that write re-enters the handler and ends at
        ' the equality check above.
        If chkStep2_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep2_Count.Value = Step2Count
            Exit Sub
        End If

        'インクリメントの倍数のみ設定可能
        Dim neValue As Decimal = Math.Ceiling(nudStep2_Count.Value / nudStep2_Count.Increment) * nudStep2_Count.Increment

        ' Counts are rounded up to a multiple of Increment: with Increment 5 a typed 12 gives
        ' Ceiling(2.4) * 5 = 15. Only a value that is already a multiple is stored; otherwise the
        ' rounded value is written to the box, which raises ValueChanged again, and that second
        ' pass stores it.
        If neValue = nudStep2_Count.Value Then
            Step2Count = neValue
        ElseIf neValue <= nudStep2_Count.Maximum Then
            nudStep2_Count.Value = neValue
        Else
            ' When rounding up would pass the limit the box is set to Maximum instead, e.g.
            ' Increment 10, Maximum 95 and value 93 round to 100, so 95 is written.
            nudStep2_Count.Value = nudStep2_Count.Maximum
        End If
    End Sub


    ''' <summary>
    ''' Writes the initial inertia and initial rigidity parameters (entries 12 and 3 of
    ''' GLB_FitGain2Step1) with the response parameter (entry 4) changed around them and restored
    ''' afterwards. Returns False only when the stored inertia differs from InitInertia after its
    ''' write; the rigidity write is not checked.
    ''' </summary>
    Private Function SendStep2_InitInertia() As Boolean

        ' Assigning the function name sets the default result, which the later Return hands back
        ' unless the inertia check clears it.
        SendStep2_InitInertia = True            ' 送信結果

        '-----------------------------------------------------------------------
        '   イナーシャ推定時のレスポンスは50固定にする
        '-----------------------------------------------------------------------
        Dim org_Response As Double = GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no)

        ' The response value saved in org_Response above is put back at the end of this function.
        ' SelectMode is re-read from the stored response after each response write so it follows
        ' the parameter.
        CngPmtVal(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no, 0, GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no))
        SelectMode = GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no)

        '-----------------------------------------------------------------------
        '   イナーシャのチェック
        '-----------------------------------------------------------------------
        CngPmtVal(GLB_FitGain2Step1(12).assortment, GLB_FitGain2Step1(12).no, InitInertia, GLB_user_data(GLB_FitGain2Step1(12).assortment, GLB_FitGain2Step1(12).no))

        ' The stored value is compared after CngPmtVal runs, so an inertia write that did not take
        ' hold is reported. For example, InitInertia 300 with a stored 250 gives False.
        If InitInertia <> CInt(GLB_user_data(GLB_FitGain2Step1(12).assortment, GLB_FitGain2Step1(12).no)) Then
            SendStep2_InitInertia = False
        End If

        '-----------------------------------------------------------------------
        '   初期剛性のチェック
        '-----------------------------------------------------------------------
        CngPmtVal(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no, InitRigidity, GLB_user_data(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no))

        '-----------------------------------------------------------------------
        '   レスポンスを元の値に戻す
        '-----------------------------------------------------------------------
        CngPmtVal(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no, org_Response, GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no))
        ' The restore runs even when the inertia check failed, so the response parameter is put
        ' back on both outcomes.
        SelectMode = GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no)

        Return SendStep2_InitInertia
    End Function


    ' ##########################################################################################
    ' ///// Step3 イベント /////
    ' ##########################################################################################

    '--------------------------------------------------------------------------------
    '   Step3 剛性テスト開始ボタン制御関数
    '   機能説明
    '       [開始]：制御開始後 "停止中"にする
    '       [停止中]：制御停止後 "開始"にする
    '   戻り値
    '       なし
    '   機能
    '       なし
    '--------------------------------------------------------------------------------
    Private Sub chkStep3_Start_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles chkStep3_Start.CheckedChanged
        ' Static, so it keeps its value between events. It is set just before a failed start
        ' unchecks the box; the stop pass that follows then skips the end message and result
        ' selection and clears it again.
        Static first As Boolean = False

        ' While StopFlg is True, the FIR-time and Step 4 value handlers return at once, so control
        ' changes made during this handler do not recompute timing.
        StopFlg = True                  ' イベント多重起動防止用

        If chkStep3_Start.Checked Then
            '------------------------------------------------------------
            '   停止中 -> 開始でホールド中や再開中の場合
            '------------------------------------------------------------
            ControlPnlSelect(False)
            ' CheckImage.Up marks the running state; the stop branch sets Down.
            chkStart_ImageIndex = CheckImage.Up

            ' 送信処理 停止中 -> 開始で再開する場合と、Step3開始の両方を使うため
            Dim sendResult As Boolean = chkStep3_Start_Sub()
            '------------------------------------------------------------
            '   中断でコマンド送信できない
            '------------------------------------------------------------
            If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                ' An interruption has ended the sequence, so nothing more is sent or shown.
                Exit Sub
            End If
            ' Setting Checked to False raises CheckedChanged again, and the handler runs its stop
            ' branch inside this call, with first keeping the end message out.
            If sendResult = False Then
                first = True
                chkStep3_Start.Checked = False
            Else
                '------------------------------------------------------------
                '   トルク指令値の回転方向と、実際の回転方向が異なった場合の処理
                '------------------------------------------------------------
                chk_MouseDownSub(sender)

                ' Runtime counters and error flags are cleared before every new or resumed run, so
                ' results from the last run do not carry over.
                RT_Mes_Count = 0
                TurnDir = True
                OverSPD = False
                fOverAcc = False
                fInertiaErr = False

                Dim sendSts As New FG.Status

                ' The reverse-wait counter starts from the total command time T_ALL of the current
                ' conditions.
                m_ReverseWaitCount = NowInput.T_ALL

                ' Step 3 runs in the movement direction chosen as Step2Move, with a fresh status
                ' object.
                Start_AT_Selretia(Step2Move, sendSts)
                ' Starting Step 3 again marks Step 4 as not finished, since its result was based
                ' on the earlier Step 3 outcome.
                Step4EndFlg = False
            End If
        Else
            '------------------------------------------------------------
            '   開始 -> 無し or 停止中の場合
            '------------------------------------------------------------
            fg_result.Suspend()

            ' Shown as stopped whether the run finished, was paused, or failed to start.
            chkStart_ImageIndex = CheckImage.Down

            ' ExeFlg still holds the running state from before this event, so the finish time is
            ' logged only when a run was really executing.
            If ExeFlg Then MeasuringTime_Log(MeasuringTimeMode.Finish)

            ' The end message and result display happen only for a normal finish: not the stop
            ' pass of a failed start (first), Step 3 marked done, and the Tag cleared, which a
            ' pause leaves True.
            If first = False AndAlso Step3EndFlg AndAlso chkStep3_Start.Tag = False Then
                CmdFitGain_EndMsg(Step2Move)
                If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                    Exit Sub                        ' 中断でコマンド送信できない
                End If

                '------------------------------------------------------------
                '   Step3 測定正常完了で値を表示
                '------------------------------------------------------------
                Step3Select = Step3SelectResult
                ' The result chosen by Step3SelectResult decides which saved result, first or
                ' second stage, becomes the active fg_result.
                If Step3Select = Step3Measure.First Then
                    fg_result = fg_result_1st
                Else
                    fg_result = fg_result_2nd
                End If
            End If
            ' Every stop path returns the button layout to the servo-lock state and re-enables the
            ' control panel.
            Disp_ButtonStep(StatusSenni.Step2_SrvLock)
            MouseDownFlg(4) = False
            ControlPnlSelect(True)

            ' Cleared so the next stop is handled as a normal one.
            first = False
        End If

        ' ExeFlg records whether a run is now active; the next stop event reads it to decide on
        ' the finish log.
        ExeFlg = chkStep3_Start.Checked
        ' During area acquisition the start button and change buttons are locked; after a finished
        ' Step 3 the execution-result variant of the buttons is shown; otherwise buttons are
        ' enabled only while idle.
        If GetArea_Start Then
            chkStep3_Start.Enabled = False
            DispChangeButton(False)
        ElseIf Step3EndFlg Then
            DispChangeButton_Exe(Not ExeFlg)
        Else
            DispChangeButton(Not ExeFlg)
        End If
        ToolTipSetChange(chkStep3_Start.Checked)

        StopFlg = False
    End Sub

    ''' <summary>
    ''' Decides whether a Step 3 start may go ahead and prepares state for it. It covers three
    ''' cases: resuming a paused run, re-measuring after a finish or after RgUnderFlg, and a first
    ''' start. It returns True only when the caller should send the start.
    ''' </summary>
    Private Function chkStep3_Start_Sub() As Boolean

        chkStep3_Start_Sub = False                  ' 初期値 (2014.8.27)
        ' Tag True means Step 3 was started and then paused.
        If chkStep3_Start.Tag Then
            '----------------------------------------------------------------------------
            '   Step3 停止中の場合　開始押下
            '   "開始"する際に形状確認を行う (CheckRangeOk)
            '----------------------------------------------------------------------------
            If CheckRangeOk(False) Then
                ' A paused run resumes only when CheckRangeOk(False) passes; otherwise the result
                ' stays False and the caller unchecks the button.
                fg_result.Resumed()
                chkStep3_Start_Sub = True           ' 送信成功
                MeasuringTime_Log(MeasuringTimeMode.Restart)
            End If
        ElseIf Step3EndFlg OrElse RgUnderFlg Then
            '----------------------------------------------------------------------------
            '   Step3測定済の場合   開始押下 機能を使って再測定
            '                       ２段目へ移ったときも同じ処理
            '                       上記以外なら、新規測定とみなして下記クリア
            '----------------------------------------------------------------------------
            chkStep3_Start.Tag = True

            '　2段目から１段目に戻る場合　YESすると２段目が"クリア" NOすると１段目のまま停止する
            Dim yn As Boolean
            ' During area acquisition the re-measure is accepted without asking the operator.
            If GetArea_Start Then
                yn = True
            Else
                yn = UTY.UTY_Sure(GLB15.rm.GetString("FrmFitGain_CmdFitGain_Restart_Msg"), "よろしいですか？")
            End If
            ' Checked after the confirmation dialog returns, so an interruption that ended the
            ' sequence stops the restart before anything is sent.
            If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                Exit Function                                               ' 中断でコマンドを送信できない
            ElseIf yn AndAlso CheckSelretiaSequence_Step3() Then
                ' Before re-measuring, rigidity, mode and response go back to the values stored in
                ' the current result, and the chosen data, friction choice and end flags are
                ' cleared.
                SetRigidityAndMode(fg_result.at_rigidity, fg_result.at_mode, fg_result.at_response)
                fg_choice = New List(Of fgdata)
                fricChoice = Nothing
                Step3EndFlg = False
                RgUnderFlg = False
                chkStep3_Start_Sub = True           ' 送信成功
                MeasuringTime_Log(MeasuringTimeMode.Start)
            Else
                ' Declining, or a failed sequence check, resets the Tag so the step is not treated
                ' as paused.
                chkStep3_Start.Tag = False
            End If
        ElseIf CheckSelretiaSequence_Step3() Then
            '----------------------------------------------------------------------------
            '   通常時最初に開始押下
            '----------------------------------------------------------------------------
            chkStep3_Start.Tag = True
            ' First start: the Tag marks the step as started so a later stop counts as a pause
            ' until the run ends.
            chkStep3_Start_Sub = True               ' 送信成功 
            MeasuringTime_Log(MeasuringTimeMode.Start)
        End If
    End Function

    Private Sub nudStep3_Count_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep3_Count.ValueChanged
        ' Same rounding rule as the Step 2 count: re-entered writes stop here, and only multiples
        ' of Increment are stored.
        If Step3Count = nudStep3_Count.Value Then Exit Sub

        ' An edit refused while Step 3 is started is undone, and the write-back re-enters and
        ' exits at the check above.
        If chkStep3_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep3_Count.Value = Step3Count
            Exit Sub
        End If

        'インクリメントの倍数のみ設定可能
        Dim neValue As Decimal = Math.Ceiling(nudStep3_Count.Value / nudStep3_Count.Increment) * nudStep3_Count.Increment

        If neValue = nudStep3_Count.Value Then
            Step3Count = neValue
        ElseIf neValue <= nudStep3_Count.Maximum Then
            nudStep3_Count.Value = neValue
        Else
            nudStep3_Count.Value = nudStep3_Count.Maximum
        End If
    End Sub

    Private Sub nudStep3_FirTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep3_FirTime.ValueChanged
        ' Ignored while a start handler is changing controls.
        If StopFlg Then Exit Sub
        If Step3Fir = nudStep3_FirTime.Value Then Exit Sub

        ' An edit refused during a started Step 3 restores the stored FIR time.
        If chkStep3_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep3_FirTime.Value = Step3Fir
            Exit Sub
        End If

        ' The saved value keeps the filter time as it was, fractional part included.
        Dim old_Step3Fir = Step3Fir                ' 前の値を退避

        ' NowInput is copied out before any change, so the catch block can put the previous timing
        ' back if the recalculation fails.
        Dim NowInputTmp As Comp_Value
        NowInput.Copy(NowInputTmp)

        Try
            ' The scale of parameter entry 9 converts the FIR time into the units stored in T_FIR.
            Dim scale = GetScale(GLB_FitGain2Step1(9).assortment, GLB_FitGain2Step1(9).no)
            Step3Fir = CDbl(nudStep3_FirTime.Value)

            '------------------------------------------------
            ' FiR変更の場合、指令条件を再計算
            '------------------------------------------------
            With NowInput
                ' sa keeps the dwell part of the old cycle (T_ALL minus T_Com). The new cycle is
                ' T_Com plus the larger of sa and the new T_Com. For example, T_ALL 1000 and T_Com
                ' 300 give sa 700; with T_Acc 100 and FIR 50 the new T_Com is 250 and T_ALL
                ' becomes 950, while T_Acc 400 gives T_Com 850 and T_ALL 1700.
                Dim sa As Integer = .T_ALL - .T_Com
                ' Fix drops the fraction toward zero, so FIR 12 with scale 5 gives 2.4 and stores
                ' 2.
                .T_FIR = CInt(Fix(Step3Fir / scale))
                .T_Com = CInt(Fix((2 * .T_Acc) + Step3Fir))
                If .T_Com > sa Then
                    sa = .T_Com
                End If
                .T_ALL = .T_Com + sa
            End With
            '------------------------------------------------
            NowInput.Copy(Step3Input)
            ' Any finished Step 3 result no longer matches the new conditions, so Step 3 is marked
            ' not done.
            Step3EndFlg = False
        Catch ex As Exception               'エラーが発生した場合
            ' On any failure the timing, the stored FIR time and the box go back to their old
            ' values. A scale of 0 is one such case: the division yields Infinity and CInt raises
            ' OverflowException. The box write re-enters the handler and ends at the equality
            ' check.
            NowInputTmp.Copy(NowInput)
            Step3Fir = old_Step3Fir
            nudStep3_FirTime.Value = old_Step3Fir
        End Try
    End Sub


    ' ##########################################################################################
    ' ///// Step4 イベント /////
    ' ##########################################################################################

    Private Sub rbStep4_Inside_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles rbStep4_Inside.CheckedChanged
        ' CheckedChanged fires for both the cleared and the newly checked button; only the newly
        ' checked one is handled.
        If sender.checked = False Then Exit Sub

        ' Returning inside while the outside run is paused abandons it. Unchecking with Tag
        ' already False lets the Step 4 handler take its stop branch without treating it as a
        ' pause.
        If chkStep4_Start.Tag Then                  ' 停止中に領域外から領域内に戻った場合
            chkStep4_Start.Tag = False
            chkStep4_Start.Checked = False
        End If

        '------------------------------------------------------------------------------------
        '   領域内スイッチ使用時、領域外での再開を選択後、一時停止＆領域外へ移動の際、
        '   開始をかけると、領域外スイッチが押されているにもかかわらず、
        '   指令を送り"開始"してしまう対策（一度領域外関連のボタンを押せない様にする）
        '------------------------------------------------------------------------------------
        chkStep4_Start.Enabled = False
        ' 領域内から領域外へ移動の一時停止からの再開、領域内に戻る
        chkStep5_Start.Enabled = False

        ' Switching to Inside disables both outside start buttons until Outside is chosen again.
        Step4ActSelect = Step4ActSelectType.Inside

        ' trd_EndReq True means the trace thread was stopped, so it is restarted and the buttons
        ' are reset to the Step 1 startup and servo-off states.
        If trd_EndReq = True Then                   ' スレッド停止確認
            Call SetTrdStart()
            Disp_ButtonStep(StatusSenni.Step1_Kidou)
            Disp_ButtonStep(StatusSenni.Step1_SrvOff)
        End If

        '----------------------------------------------------------------------------------
        '   領域設定時にディスプレイする物
        '----------------------------------------------------------------------------------
        gbxStep4_AreaSetting.Visible = True             ' 領域設定用パラメータ
        ' Inside mode shows the area-setting parameters and hides the caution label; Outside does
        ' the reverse.
        lblStep4_Caution.Visible = False                ' 領域設定時不要
    End Sub

    ' 設定したモードの押下
    Private Sub rbStep4_Outside_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles rbStep4_Outside.CheckedChanged
        If sender.checked = False Then Exit Sub

        '------------------------------------------------------------------------------------
        '   剛性の共振検出から、領域外押下により、剛性変更へ移るとき一度確認する 2009-12-09
        '============== 2009-12-15 ModeOutsideでは確認しない =====================
        If CInt(m_StatusSenni) > CInt(StatusSenni.Step1_Kidou) Then
            ' Beyond Step1_Kidou, moving outside needs operator confirmation before rigidity
            ' detection is abandoned.
            Dim yn = UTY.UTY_Sure(GLB15.rm.GetString("FrmFitGain2_rbStep4_Outside_Checked"), "よろしいですか？")
            ' Checked after the dialog, so an interruption ends the handler before any state
            ' changes.
            If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                Exit Sub
            ElseIf Not yn Then
                ' Declining re-checks Inside, which runs its own handler and disables the outside
                ' buttons again.
                rbStep4_Inside.Checked = True
                Exit Sub
            Else
                System.Windows.Forms.MessageBox.Show(GLB15.rm.GetString("FrmFitGain2_rbStep4_Outside_CheckedChanged_Msg"), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' After the warning, the resonance detection items are made unavailable before
                ' Outside mode is set.
                Chk_Off_Click_Sub()                             ' 共振検出項目を押せないようにする
            End If
        End If

        Step4ActSelect = Step4ActSelectType.Outside

        ' Suppresses the end message box once the area is switched to outside.
        m_Disp_MsgBox = False           ' 領域外にした時に終了メッセージを無効化させる
        '------------------------------------------------------------------------------------
        '   トレース変更スレッドへのリクエスト(停止要求)
        '------------------------------------------------------------------------------------
        Call SetReserveTrdEnd()
        ' Asks the trace thread to stop, then enables the outside start buttons for Steps 4 and 5.
        chkStep4_Start.Enabled = True
        ' 領域内から領域外へ移動の一時停止からの再開、領域内に戻る
        chkStep5_Start.Enabled = True
        '----------------------------------------------------------------------------------
        '   領域設定時にディスプレイする物
        '----------------------------------------------------------------------------------
        gbxStep4_AreaSetting.Visible = False           ' ポジション設定用パラメータ
        lblStep4_Caution.Visible = True                ' 設定値では、√４を何倍すれば良いか

        ' Outside is one-way: Inside and the step-back button are disabled, so the operator cannot
        ' return from here.
        rbStep4_Inside.Enabled = False                  ' Step4_Outside のみで実行
        ' Reset is offered only when Step 4 has finished or is paused.
        btnStep4_Reset.Enabled = Step4EndFlg Or chkStep4_Start.Tag
        BtnStepBack.Enabled = False                     ' Step4_Outside に移動したら戻れないようにする

    End Sub

    Private Sub chkStep4_Start_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles chkStep4_Start.CheckedChanged
        ' Same role as in the Step 3 handler: it keeps the stop pass of a failed start from
        ' sending the end message.
        Static first As Boolean = False

        StopFlg = True                  ' イベント多重起動防止用

        If chkStep4_Start.Checked Then
            '------------------------------------------------------------
            '   停止中 -> 開始でホールド中や再開中の場合
            '------------------------------------------------------------
            ControlPnlSelect(False)
            chkStart_ImageIndex = CheckImage.Up

            '   送信処理(新規の場合、再開の場合)
            Dim sendResult As Boolean = chkStep4_Start_Sub()
            '------------------------------------------------------------
            '   中断でコマンド送信できない
            '------------------------------------------------------------
            If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                ' An interruption has ended the sequence; nothing more is sent or redrawn.
                Exit Sub                                                ' 中断でコマンドを送信できない
            End If
            ' Unchecking re-enters this handler, whose stop branch runs with first set and clears
            ' it.
            If sendResult = False Then
                first = True
                chkStep4_Start.Checked = False
            Else
                '------------------------------------------------------------
                '   トルク指令値の回転方向と、実際の回転方向が異なった場合の処理
                '------------------------------------------------------------
                chk_MouseDownSub(sender)

                RT_Mes_Count = 0
                TurnDir = True
                OverSPD = False
                fOverAcc = False
                fInertiaErr = False

                '---------------------------------------------------------------------------
                '   移動方向を判別
                '---------------------------------------------------------------------------
                If Step4ActSelect = Step4ActSelectType.Inside Then
                    ' Only inside-area runs load the reverse-wait counter from the total command
                    ' time.
                    m_ReverseWaitCount = NowInput.T_ALL
                End If

                Dim sendSts As New FG.Status

                ' A new Step 4 run marks Step 5 as not done and resets its selected condition
                ' index to 0.
                Start_AT_Selretia(Step4Move, sendSts)
                Step5EndFlg = False

                Step5SelIndex = 0
            End If
        Else
            '------------------------------------------------------------
            '   開始 -> 無し or 停止中の場合
            '------------------------------------------------------------
            If Step4Select = Step4Measure.Friction Then
                ' Pauses whichever result object matches the chosen Step 4 measurement, friction
                ' or the other kind.
                fg_result_fric.Suspend()
            Else
                fg_result_md.Suspend()
            End If

            chkStart_ImageIndex = CheckImage.Down

            If ExeFlg Then MeasuringTime_Log(MeasuringTimeMode.Finish)

            ' The end message goes out only for a normal finish: not a failed start, Step 4 marked
            ' done, and not paused.
            If first = False AndAlso Step4EndFlg AndAlso chkStep4_Start.Tag = False Then
                '-----------------------------------------------------------------------
                '   実行コマンド送信（終了メール）
                '-----------------------------------------------------------------------
                CmdFitGain_EndMsg(Step4Move)
                '-----------------------------------------------------------------------
                '   Step5からStep4に戻った場合のみ（手動実行テーブルをクリア）
                '-----------------------------------------------------------------------
                If Step5ToStep4Flg Then
                    ' When arriving back from Step 5, the manual table selection is cleared and
                    ' manIX and manIY are set to -1 so no cell is selected.
                    dgvStep5_Manual.CurrentCell = Nothing
                    manIX = -1
                    manIY = -1
                End If
                ' Checked after the end message; an interruption stops the handler before the
                ' display is updated.
                If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                    Exit Sub                                               ' 中断でコマンドを送信できない
                End If
            End If

            ' Inside runs return to the servo-lock layout; outside runs keep their layout and only
            ' refresh the image and reset button.
            If Step4ActSelect = Step4ActSelectType.Inside Then
                Disp_ButtonStep(StatusSenni.Step2_SrvLock)
            Else
                chkStart_ImageIndex = CheckImage.Down

                btnStep4_Reset.Enabled = Step4EndFlg Or chkStep4_Start.Tag
            End If

            MouseDownFlg(4) = False
            first = False
        End If
        ' Unlike Steps 3 and 5, the final display update, including clearing StopFlg, is skipped
        ' when an interruption has ended the sequence.
        If GLB_FG_StepCondition <> FG.SystemStep.Finish Then                     ' スレッドの終了状態が中断"以外"なら実行
            ExeFlg = chkStep4_Start.Checked
            If GetArea_Start Then
                chkStep4_Start.Enabled = False
                DispChangeButton(False)
            ElseIf Step4EndFlg Then
                DispChangeButton_Exe(Not ExeFlg)
            Else
                DispChangeButton(Not ExeFlg)
            End If
            ToolTipSetChange(chkStep4_Start.Checked)

            StopFlg = False
        End If
    End Sub

    ''' <summary>
    ''' Step 4 counterpart of chkStep3_Start_Sub. The result object used for resume or restart is
    ''' chosen by Step4Select before the three cases are checked.
    ''' </summary>
    Private Function chkStep4_Start_Sub() As Boolean
        chkStep4_Start_Sub = False          ' 初期値（送信失敗）　2014.8.27

        Dim FriResult As FitGainExe2
        If Step4Select = Step4Measure.Friction Then
            FriResult = fg_result_fric
        Else
            FriResult = fg_result_md
        End If

        If chkStep4_Start.Tag Then
            '----------------------------------------------------------------------------
            '   Step4 停止中の場合　開始押下
            '   "開始"する際に形状確認を行う (CheckRangeOk)
            '----------------------------------------------------------------------------
            If CheckRangeOk(False) Then
                FriResult.Resumed()
                ' On resume, the notch data is sent for the rigidity held in the result.
                Send_NotchData(FriResult.at_rigidity)                       ' 摩擦同定の場合、外側の場合、設定した剛性に戻す

                chkStep4_Start_Sub = True               ' 送信成功
                MeasuringTime_Log(MeasuringTimeMode.Restart)
            End If
        ElseIf Step4EndFlg Then
            '----------------------------------------------------------------------------
            '   Step4測定済の場合   開始押下 機能を使って再測定
            '                       上記以外なら、新規測定とみなして下記クリア
            '----------------------------------------------------------------------------
            chkStep4_Start.Tag = True

            '　2段目から１段目に戻る場合　YESすると２段目が"クリア" NOすると１段目のまま停止する
            Dim yn As Boolean
            ' During area acquisition the re-measure is accepted without a dialog.
            If GetArea_Start Then
                yn = True
            Else
                yn = UTY.UTY_Sure(GLB15.rm.GetString("FrmFitGain_CmdFitGain_Restart_Msg"), "よろしいですか？")
            End If
            ' Checked after the dialog returns, so an interruption prevents the restart.
            If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                Exit Function                                       ' 中断でコマンドを送信できない
            ElseIf yn AndAlso CheckSelretiaSequence_Step4() Then
                ' Restart restores rigidity, mode and response from the result, empties the chosen
                ' data, resets OptionData and redraws Step 4.
                SetRigidityAndMode(FriResult.at_rigidity, FriResult.at_mode, FriResult.at_response)
                fg_choice_md = New List(Of fgdata)
                OptionData.Initialize()
                ReDispFitGain_Step4(True)
                chkStep4_Start_Sub = True           ' 送信成功
                MeasuringTime_Log(MeasuringTimeMode.Start)
            Else
                ' Declining or a failed sequence check clears the Tag so the step is not treated
                ' as paused.
                chkStep4_Start.Tag = False
            End If
        ElseIf CheckSelretiaSequence_Step4() Then
            '----------------------------------------------------------------------------
            '   通常時最初に開始押下
            '----------------------------------------------------------------------------
            chkStep4_Start.Tag = True
            chkStep4_Start_Sub = True               ' 送信成功 
            MeasuringTime_Log(MeasuringTimeMode.Start)
        End If
    End Function

    Private Sub nudStep4_Wait_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep4_Wait.ValueChanged
        If StopFlg Then Exit Sub
        If Step4Wait = nudStep4_Wait.Value Then Exit Sub

        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep4_Wait.Value = Step4Wait
            Exit Sub
        End If

        ' nudStep4_ValueChanged reads all four Step 4 boxes together. If it fails, only the value
        ' being edited is restored here, both the field and the box.
        Dim old_Step4Wait = Step4Wait               ' 前の値を退避
        If Not nudStep4_ValueChanged() Then
            Step4Wait = old_Step4Wait
            nudStep4_Wait.Value = old_Step4Wait
        End If
    End Sub

    Private Sub nudStep4_Velocity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep4_Velocity.ValueChanged
        If StopFlg Then Exit Sub
        If Step4Vel = nudStep4_Velocity.Value Then Exit Sub

        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep4_Velocity.Value = Step4Vel
            Exit Sub
        End If

        ' Same rollback pattern as the wait time.
        Dim old_Step4Vel = Step4Vel                 ' 前の値を退避
        If Not nudStep4_ValueChanged() Then
            Step4Vel = old_Step4Vel
            nudStep4_Velocity.Value = old_Step4Vel
        End If
    End Sub

    Private Sub nudStep4_AccTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep4_AccTime.ValueChanged
        If StopFlg Then Exit Sub
        If Step4Acc = nudStep4_AccTime.Value Then Exit Sub

        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep4_AccTime.Value = Step4Acc
            Exit Sub
        End If

        ' A zero acceleration time makes the shared recalculation fail, so the old value is
        ' restored.
        Dim old_Step4Acc = Step4Acc                 ' 前の値を退避
        If Not nudStep4_ValueChanged() Then
            Step4Acc = old_Step4Acc
            nudStep4_AccTime.Value = old_Step4Acc
        End If
    End Sub

    Private Sub nudStep4_Rotary_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep4_Rotary.ValueChanged
        If StopFlg Then Exit Sub
        If Step4Rotary = nudStep4_Rotary.Value Then Exit Sub

        ' After Step 4 has finished, changing the rotation amount must first be allowed by
        ' ChangeMeasurementEnd, or the box is reverted.
        If Step4EndFlg Then                         ' 終了後以降か
            If Not ChangeMeasurementEnd() Then      ' 領域外から再度測定しようとした場合
                nudStep4_Rotary.Value = Step4Rotary
                Exit Sub
            End If
        End If
        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep4_Rotary.Value = Step4Rotary
            Exit Sub
        End If

        Dim old_Step4Rotary = Step4Rotary                 ' 前の値を退避
        If Not nudStep4_ValueChanged() Then
            Step4Rotary = old_Step4Rotary
            nudStep4_Rotary.Value = old_Step4Rotary
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds NowInput from the four Step 4 boxes: wait, rotation amount, acceleration time and
    ''' velocity. It then copies the result into Step4Input and marks Step 5 not done. It returns
    ''' False and restores NowInput if any conversion fails.
    ''' </summary>
    Private Function nudStep4_ValueChanged() As Boolean
        nudStep4_ValueChanged = False                       '戻り値 失敗

        Dim NowInputTmp As Comp_Value
        NowInput.Copy(NowInputTmp)

        Try
            Dim scale = GetScale(GLB_FitGain2Step1(9).assortment, GLB_FitGain2Step1(9).no)

            Step4Wait = CDbl(nudStep4_Wait.Value)
            ' The wait time is scaled by 1000 for the dwell comparison: a wait of 0.5 gives 500.
            Dim tmp = CInt(Step4Wait * 1000)
            Step4Rotary = CDbl(nudStep4_Rotary.Value)
            Step4Acc = CDbl(nudStep4_AccTime.Value)
            Step4Vel = CDbl(nudStep4_Velocity.Value)

            With NowInput
                ' CInt rounds to the nearest integer and sends halves to even, so 2.5 becomes 2
                ' and 3.5 becomes 4.
                .M_Val = CInt(Step4Rotary)
                .T_Acc = CInt(Step4Acc)

                '------------------------------------------------
                ' Acc変更の場合、指令条件を再計算
                '------------------------------------------------
                .T_Com = CInt(Fix((2 * Step4Acc) + (.T_FIR * scale)))
                ' The dwell is at least T_Com. With T_Acc 100, T_FIR 10 and scale 1, T_Com is 210;
                ' a wait of 0.1 gives tmp 100, which is raised to 210, so T_ALL is 420.
                If .T_Com > tmp Then
                    tmp = .T_Com
                End If
                .T_ALL = .T_Com + tmp
                '------------------------------------------------

                .V_max = CInt(Step4Vel)
                ' Acceleration is velocity times 1000 divided by the acceleration time: velocity
                ' 3000 over 100 gives 30000. A time of 0 gives Infinity, and CInt then throws,
                ' which sends control to the catch block.
                .Acc = CInt(Fix(Step4Vel * 1000 / Step4Acc))
            End With

            ' Step4Input receives the new conditions, and Step 5, which depends on them, is marked
            ' not done.
            NowInput.Copy(Step4Input)
            Step5EndFlg = False
            nudStep4_ValueChanged = True
        Catch ex As Exception               'エラーが発生した場合
            ' The fields set from the boxes above are not reset here; the calling handler restores
            ' the one being edited.
            NowInputTmp.Copy(NowInput)
        End Try
    End Function

    Private Sub cobStep4_Move_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles cobStep4_Move.SelectedIndexChanged
        ' An unchanged selection, including a re-entered write-back below, exits at once.
        If Step4Move = cobStep4_Move.SelectedValue Then Exit Sub

        ' After Step 4 has finished, a new direction needs ChangeMeasurementEnd to allow it.
        If Step4EndFlg Then                         ' 終了後以降か
            If Not ChangeMeasurementEnd() Then      ' 領域外から再度測定しようとした場合
                cobStep4_Move.SelectedValue = Step4Move
                Exit Sub
            End If
        End If
        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            cobStep4_Move.SelectedValue = Step4Move
            Exit Sub
        End If

        Step4Move = CInt(cobStep4_Move.SelectedValue)
        ' Values of 2 or more trigger a one-way notice after the selection is stored.
        If 2 <= Step4Move Then
            MsgBox(GLB15.rm.GetString("FrmFitGain2_cobStep2_Move_OneWay_Select"))
        End If
    End Sub

    Private Sub nudStep4_Count_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep4_Count.ValueChanged
        ' Same multiple-of-Increment rule as the other count boxes.
        If Step4Count = nudStep4_Count.Value Then Exit Sub

        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep4_Count.Value = Step4Count
            Exit Sub
        End If

        'インクリメントの倍数のみ設定可能
        Dim neValue As Decimal = Math.Ceiling(nudStep4_Count.Value / nudStep4_Count.Increment) * nudStep4_Count.Increment

        If neValue = nudStep4_Count.Value Then
            Step4Count = neValue
        ElseIf neValue <= nudStep4_Count.Maximum Then
            nudStep4_Count.Value = neValue
        Else
            nudStep4_Count.Value = nudStep4_Count.Maximum
        End If
    End Sub

    Private Sub nudStep4_EndRigidity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles nudStep4_EndRigidity.ValueChanged

        ' End rigidity is accepted whenever the pause check allows it, with no
        ' finished-measurement check.
        If Step4EndRig = nudStep4_EndRigidity.Value Then Exit Sub

        If chkStep4_Start.Tag = True AndAlso Not ChangeDuringInterruption() Then    ' 停止中かのチェック
            nudStep4_EndRigidity.Value = Step4EndRig
            Exit Sub
        End If

        Step4EndRig = CInt(nudStep4_EndRigidity.Value)
    End Sub


    ' ##########################################################################################
    ' ///// Step5 イベント /////
    ' ##########################################################################################

    Private Sub dgvStep5_Index_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
            Handles dgvStep5_Index.CellValueChanged
        '----------------------------------------------------------------------------------
        '   値に変更があった場合
        '----------------------------------------------------------------------------------
        If StopFlg OrElse e.ColumnIndex <> 1 Then Exit Sub

        ' Each of the GLB_FitGain2Step5Count condition sets has four conditions. Each entry's
        ' RestVal is recomputed from its LimVal, and the updated entry is stored back into the
        ' list.
        For ix = 0 To GLB_FitGain2Step5Count - 1
            For iy = 0 To 3
                Dim extcond = fg_choice_ExtCond(ix).Datalist(iy)
                extcond.RestVal = SetExtCondRestVal(fg_choice_ExtCond(ix).Datalist(iy), GLB_FitGain2Step5(ix).Condition(iy).LimVal)
                fg_choice_ExtCond(ix).Datalist(iy) = extcond
            Next
        Next
        ' The normalized data for all conditions is rebuilt once, after every RestVal is updated.
        Make_All_ExtData()                              ' 判定条件正規化データ<すべて>作成

        ' The condition GUI is redrawn for the currently selected index, so the edit shows at
        ' once.
        cobStep5_Condition_SelectedIndexChanged(Step5SelIndex)          '判定条件設定GUIを更新

    End Sub

    ''' <summary>
    ''' Returns the limit for one condition. A LimVal that parses as an integer is returned
    ''' directly: "120" gives 120. Otherwise the header key of the condition picks a grid row: key 1
    ''' uses row 0, key 23 uses row 1, and the command-format count uses row 4. Each of these also
    ''' updates the matching Step5 field. Any other key keeps the existing RestVal.
    ''' </summary>
    Private Function SetExtCondRestVal(ByVal extcond As Glb0.Load_FG_EXTCOND, ByVal LimVal As String) As Integer
        Dim ret As Integer
        If Integer.TryParse(LimVal, ret) = False Then       ' <標準>
            Dim ConIndex As Integer = dgvStep5_Index_Header(extcond.Index).Key
            If ConIndex = 1 Then
                Step5Stabilization = CInt(dgvStep5_Index.Rows(0).Cells(1).Value)
                ret = Step5Stabilization
            ElseIf ConIndex = 23 Then
                Step5Overshoot = CInt(dgvStep5_Index.Rows(1).Cells(1).Value)
                ret = Step5Overshoot
            ElseIf ConIndex = Glb0.GLB_RealtimeAutoTuningCommandFormatCount Then
                Step5ComLevel = CInt(dgvStep5_Index.Rows(4).Cells(1).Value)
                ret = Step5ComLevel
            Else
                ret = extcond.RestVal
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Step 5 start/stop handler, following the same pattern as Steps 3 and 4 with its own first
    ''' flag.
    ''' </summary>
    Private Sub chkStep5_Start_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles chkStep5_Start.CheckedChanged
        Static first As Boolean = False

        StopFlg = True                  ' イベント多重起動防止用

        If chkStep5_Start.Checked Then
            '------------------------------------------------------------
            '   停止中 -> 開始でホールド中や再開中の場合
            '------------------------------------------------------------
            ControlPnlSelect(False)
            chkStart_ImageIndex = CheckImage.Up

            ' Unlike Steps 3 and 4, the start time is logged here after a successful send, not
            ' inside the _Sub function.
            Dim sendResult As Boolean = chkStep5_Start_Sub()
            '------------------------------------------------------------
            '   中断でコマンド送信できない
            '------------------------------------------------------------
            If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                Exit Sub
            End If
            ' A failed start unchecks the button, and the stop pass then runs inside this call
            ' without sending the end message.
            If sendResult = False Then
                first = True
                chkStep5_Start.Checked = False
            Else
                '------------------------------------------------------------
                '   トルク指令値の回転方向と、実際の回転方向が異なった場合の処理
                '------------------------------------------------------------
                If Step4ActSelect = Step4ActSelectType.Inside Then
                    ' Inside runs use the mouse-down routine and reverse-wait counter; outside
                    ' runs set the mouse-down flag directly and lock the index grid during the
                    ' run.
                    chk_MouseDownSub(sender)

                    m_ReverseWaitCount = NowInput.T_ALL
                Else
                    MouseDownFlg(4) = True
                    chkStart_ImageIndex = CheckImage.Up
                    dgvStep5_Index.Enabled = False
                End If

                RT_Mes_Count = 0
                TurnDir = True
                OverSPD = False
                fOverAcc = False
                fInertiaErr = False

                MeasuringTime_Log(MeasuringTimeMode.Start)

                Dim sendSts As New FG.Status
                Start_AT_Selretia(Step4Move, sendSts)
            End If
        Else
            '------------------------------------------------------------
            '   開始 -> 無し or 停止中の場合
            '------------------------------------------------------------
            fg_result_chk.Suspend()
            chkStart_ImageIndex = CheckImage.Down

            If ExeFlg Then MeasuringTime_Log(MeasuringTimeMode.Finish)

            ' The end message is sent only for a normal finish: not a failed start, Step 5 marked
            ' done, and not paused.
            If first = False AndAlso Step5EndFlg AndAlso chkStep5_Start.Tag = False Then
                CmdFitGain_EndMsg(Step4Move)
                If GLB_FG_StepCondition = FG.SystemStep.Finish Then
                    Exit Sub                                        ' 中断でコマンドを送信できない
                End If
            End If

            ' Inside runs return to the servo-lock layout; outside runs only reset the image.
            If Step4ActSelect = Step4ActSelectType.Inside Then
                Disp_ButtonStep(StatusSenni.Step2_SrvLock)
            Else
                chkStart_ImageIndex = CheckImage.Down
            End If

            MouseDownFlg(4) = False
            ControlPnlSelect(True)
            first = False
        End If

        ExeFlg = chkStep5_Start.Checked
        ' Same button-state rules as the other steps, using Step5EndFlg to choose the
        ' execution-result variant.
        If GetArea_Start Then
            chkStep5_Start.Enabled = False
            DispChangeButton(False)
        ElseIf Step5EndFlg Then
            DispChangeButton_Exe(Not ExeFlg)
        Else
            DispChangeButton(Not ExeFlg)
        End If
        ToolTipSetChange(chkStep5_Start.Checked)

        StopFlg = False
    End Sub

    ''' <summary>
    ''' Marks Step 5 as started, then sends the condition data through Step5_Send_Click_Sub. It
    ''' returns True only when the send and the sequence check both succeed. The Tag stays True on
    ''' both outcomes.
    ''' </summary>
    Private Function chkStep5_Start_Sub() As Boolean
        chkStep5_Start_Sub = False                              ' 初期値 送信失敗　2014.8.27
        chkStep5_Start.Tag = True
        If Step5_Send_Click_Sub(False) = False Then Exit Function
        If CheckSelretiaSequence_Step5() Then
            ' After a successful sequence check the Step 5 check display is redrawn and the step
            ' is marked not done before the run starts.
            ReDispFitGain_Step5Check(True)
            Step5EndFlg = False
            chkStep5_Start_Sub = True               ' 送信成功
        End If
    End Function

End Class
End Namespace

' Runs the measurement steps of a multi-step gain-fitting sequence for a servo drive, and handles
' the servo on, off, stop, reset and save buttons that drive it. Each CheckSelretiaSequence_StepN
' first calls InitSelretiaSequence to load that step's inputs into NowInput and test the limits.
' It then builds the FitGainExe2 object that Start_AT_Selretia will later run for that step. Each
' measured cycle is added as one row to MesInertiaResult by DataSaveFunc, and AverageTrq and
' SetInputListStep2 read that row by fixed column index. Button handlers do not act on the drive
' directly: they set trd_InReserveCommand, and the background loop trd_TaskLoop picks it up
' through Send_Command.
Option Strict Off
Option Explicit On
Imports System.Globalization
Imports System.Threading
Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits Form

#Region "フィットゲインⅡステップ"
    '----------------------------------------------------------------------------------------------
    '           Step3条件のチェック
    '   ret     true:開始可, false:開始不可
    '----------------------------------------------------------------------------------------------
    Private Function CheckSelretiaSequence_Step3() As Boolean
        ' Start is refused while the panel is still at Step 1, before any input is loaded.
        Dim ret As Boolean = False

        If m_StatusStepPnl = StatusStep.Step1 Then Return ret

        ' The result of InitSelretiaSequence is kept in initOk and checked only after the result
        ' objects are built, so the objects are replaced even when the start is refused.
        Dim initOk As Boolean = InitSelretiaSequence(Step3Input, False)
        ' The LowAndLow and HighAndLow modes measure twice, once with Step3Adaptive(0) and once
        ' with Step3Adaptive(1). Step3Select is set to Second only while the second object is
        ' built. Every other mode leaves fg_result_2nd empty.
        If Step3AdaptiveType = Glb0.Step3AdaptiveMode.LowAndLow OrElse Step3AdaptiveType = Glb0.Step3AdaptiveMode.HighAndLow Then
            Step3Select = Step3Measure.First
            fg_result_1st = New FitGainExe2(Step1INP, Step3Count, move_pattern.at_rigidity, Step1Level, InitMode, Step3Adaptive(0), NowInput.T_ALL, GetATCustom(False), True)
            Step3Select = Step3Measure.Second
            fg_result_2nd = New FitGainExe2(Step1INP, Step3Count, move_pattern.at_rigidity, Step1Level, InitMode, Step3Adaptive(1), NowInput.T_ALL, GetATCustom(False), True)
            If Step4Search = Glb0.Step4SearchMode.HighRes Then
                fg_result_1st.at_HighRes = True
                fg_result_2nd.at_HighRes = True
            End If
        Else
            Step3Select = Step3Measure.First
            fg_result_1st = New FitGainExe2(Step1INP, Step3Count, move_pattern.at_rigidity, Step1Level, InitMode, Step3Adaptive(0), NowInput.T_ALL, GetATCustom(False), True)
            fg_result_2nd = Nothing
            If Step4Search = Glb0.Step4SearchMode.HighRes Then
                fg_result_1st.at_HighRes = True
            End If
        End If

        ' Both branches end with the first result active, so a Step 3 run always starts from
        ' fg_result_1st.
        Step3Select = Step3Measure.First
        fg_result = fg_result_1st

        Step3SelectResult = Step3Measure.First
        ' The inertia and friction parameters are written to the drive by SendStep2Result between
        ' StartRigidity and StartRigidityParameter, so the second call sees the updated load
        ' values.
        If initOk Then
            fg_result.StartRigidity(Step3Search)
            SendStep2Result()
            fg_result.StartRigidityParameter()
            ret = True
        Else
            chkStep3_Start.Tag = False
        End If
        Return ret
    End Function
    '----------------------------------------------------------------------------------------------
    '           慣性モーメントを更新する
    '----------------------------------------------------------------------------------------------
    Private Sub SendStep2Result()
        ' Copies the inertia and friction values held in the LS_ fields into GLB_user_data. It
        ' collects their parameter addresses, sends them all to the drive in one batch, and then
        ' reads the same addresses back.
        Dim setno As New List(Of Glb0.Para)
        Dim noWrite As Para = Nothing

        '負荷慣性モーメント
        With LS_inertia
            ' The same noWrite variable is filled again for each parameter before it is added to
            ' setno.
            noWrite.assortment = .Assortment
            noWrite.no = .No
            setno.Add(noWrite)
            GLB_user_data(.Assortment, .No) = .Value
        End With
        'クーロン摩擦トルク正
        With LS_ulTrq
            noWrite.assortment = .Assortment
            noWrite.no = .No
            setno.Add(noWrite)
            GLB_user_data(.Assortment, .No) = .Value
        End With
        '定格速度における動摩擦トルク正
        With LS_dfTrqP
            noWrite.assortment = .Assortment
            noWrite.no = .No
            setno.Add(noWrite)
            GLB_user_data(.Assortment, .No) = .Value
        End With

        '定格速度における動摩擦トルク負
        With LS_dfTrqN
            noWrite.assortment = .Assortment
            noWrite.no = .No
            setno.Add(noWrite)
            GLB_user_data(.Assortment, .No) = .Value
        End With

        ' Viscous friction is sent only when a friction choice has been made, so the batch holds
        ' four or five parameters.
        If fricChoice IsNot Nothing Then
            '粘性摩擦トルク正
            With LS_vfTrq
                noWrite.assortment = .Assortment
                noWrite.no = .No
                setno.Add(noWrite)
                GLB_user_data(.Assortment, .No) = .Value
            End With
        End If

        ' The read-back uses the same address list, so GLB_user_data ends up holding the values
        ' the drive actually accepted.
        MSDA_cmd.MSDA_SendUserPara(setno.ToArray)
        MSDA_cmd.MSDA_RecvUserPara(setno.ToArray, True)
    End Sub
    '----------------------------------------------------------------------------------------------
    '           Step4条件のチェック
    '   ret     true:開始可, false:開始不可
    '----------------------------------------------------------------------------------------------
    Private Function CheckSelretiaSequence_Step4() As Boolean
        Dim ret As Boolean = False

        If m_StatusStepPnl = StatusStep.Step1 Then Return ret

        ' Passes True to InitSelretiaSequence here, unlike Steps 3 and 5, so CheckRangeOk runs in
        ' its initial-check mode for Step 4.
        Dim initOk As Boolean = InitSelretiaSequence(Step4Input, True)
        If Step4Search = Glb0.Step4SearchMode.HighRes Then
            ' In HighRes mode the response object is built with 0 where the other modes pass 1,
            ' and it is flagged at_HighRes.
            fg_result_md = New FitGainExe2(Step1INP, Step4Count, Step4EndRig, Step1Level, 0, 0, NowInput.T_ALL, GetATCustom(False), True)
            fg_result_md.at_HighRes = True
        Else
            fg_result_md = New FitGainExe2(Step1INP, Step4Count, Step4EndRig, Step1Level, 1, 0, NowInput.T_ALL, GetATCustom(False), True)
        End If

        If initOk Then
            mdList = New List(Of FG.SelPara2)
            Dim idx As Integer
            ' Walks down through the rigidities from one below Step 3's maximum to Step4EndRig,
            ' both ends included. A rigidity is kept when Step 3 has no entry for it or its entry
            ' ended OK or VIVRATION. For example, at_max_rigidity 20 and Step4EndRig 15 give the
            ' candidates 19, 18, 17, 16 and 15.
            For d_rg = fg_result.at_max_rigidity - 1 To Step4EndRig Step -1
                idx = fg_result.at_list.FindIndex(AddressOf eql_rigidity)
                If idx < 0 OrElse fg_result.at_list.Item(idx).GetStatus = FG.Status.OK OrElse
                    fg_result.at_list.Item(idx).GetStatus = FG.Status.VIVRATION Then
                    If Step4Search = Glb0.Step4SearchMode.HighRes Then
                        mdList.Add(New FG.SelPara2(d_rg, 0, -1))
                    Else
                        mdList.Add(New FG.SelPara2(d_rg, 1, 1))
                    End If
                End If
            Next
            ' When no rigidity qualifies, the start is refused and chkStep4_Start.Tag is cleared.
            If mdList.Count > 0 Then
                ' After sorting with SortSelData, mdList(0) holds the lowest rigidity and the last
                ' entry holds the highest, because all entries built in one call share the same
                ' mode.
                mdList.Sort(AddressOf SortSelData)
                'Step5 の手動調整を初期化
                ReDispFitGain_Step5Manual_Initialize()
                ' Friction mode returns straight away. It does not call StartResponse or
                ' SendStep2Result. Instead it runs a friction measurement with a separate object,
                ' spanning from the lowest to the highest candidate rigidity.
                If Step4Search = Glb0.Step4SearchMode.Friction Then
                    ' The progress bar counts the friction points plus one response pass per
                    ' rigidity for each pattern after the first. For example, 3 friction points,
                    ' rigidities 20 to 15 and 4 patterns give 3 + 5 × 3 = 18 steps.
                    pgbStep4_Status.Maximum = fricList.Count + (fg_result.at_max_rigidity - Step4EndRig) * (GLB_FitGainResponsePatternNoCount - 1)
                    pgbStep4_Status.Value = 0
                    Step4Select = Step4Measure.Friction
                    fg_result_fric = New FitGainExe2(Step1INP, 2, mdList(0).rigidity, Step1Level, 1, 0, NowInput.T_ALL, GetATCustom(False), True)
                    fg_result_fric.StartFriction(mdList(mdList.Count - 1).rigidity, txtGousei_Value, fricList)
                    ' Shows the Coulomb friction parameter's LS_ value next to the value currently
                    ' held in GLB_user_data.
                    CngPmtVal(LS_ulTrq.Assortment, LS_ulTrq.No, LS_ulTrq.Value, GLB_user_data(LS_ulTrq.Assortment, LS_ulTrq.No))
                    ret = True
                    Return ret
                End If
                If fg_result_md.StartResponse(mdList, txtGousei_Value) Then
                    fg_result_md.StartResponseParameter(True)
                    If Step4Search = Glb0.Step4SearchMode.HighRes Then
                        ' HighRes counts one step per rigidity, for example 20 − 15 = 5 steps. The
                        ' other modes multiply that count by the number of response patterns minus
                        ' one.
                        pgbStep4_Status.Maximum = fg_result.at_max_rigidity - Step4EndRig
                    Else
                        pgbStep4_Status.Maximum = (fg_result.at_max_rigidity - Step4EndRig) * (GLB_FitGainResponsePatternNoCount - 1)
                    End If
                    pgbStep4_Status.Value = 0
                    SendStep2Result()
                    ret = True
                Else
                    chkStep4_Start.Tag = False
                End If
            Else
                chkStep4_Start.Tag = False
            End If
        Else
            chkStep4_Start.Tag = False
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Orders candidates by mode ascending, then by rigidity ascending, and returns 0 only when
    ''' both are equal. For example, (rigidity 19, mode 1) sorts after (rigidity 15, mode 1), and
    ''' any mode-0 entry sorts before any mode-1 entry.
    ''' </summary>
    Private Function SortSelData(ByVal x As FG.SelPara2, ByVal y As FG.SelPara2) As Integer
        If y.mode < x.mode Then
            Return 1
        ElseIf y.mode > x.mode Then
            Return -1
        Else
            If y.rigidity < x.rigidity Then
                Return 1
            ElseIf y.rigidity > x.rigidity Then
                Return -1
            End If
        End If
        Return 0
    End Function
    '----------------------------------------------------------------------------------------------
    '           Step5条件のチェック
    '   ret     true:開始可，false:開始不可
    '----------------------------------------------------------------------------------------------
    Private Function CheckSelretiaSequence_Step5() As Boolean
        Dim ret As Boolean = False

        If m_StatusStepPnl = StatusStep.Step1 Then Return ret

        Dim initOk As Boolean = InitSelretiaSequence(Step5Input, False)
        ' Step 5 checks the gain chosen in txtGousei_Value, not a range of rigidities. The check
        ' object is built before initOk is tested, so it is replaced even when the start is
        ' refused.
        fg_result_chk = New FitGainExe2(Step1INP, Step5Count, txtGousei_Value, Step1Level, 0, 0, NowInput.T_ALL, GetATCustom(False), True)
        If initOk Then
            fg_result_chk.Measure(FGValue(FG.Step1.Response))
            ret = True
        Else
            chkStep5_Start.Tag = False
        End If
        Return ret
    End Function
    '----------------------------------------------------------------------------------------------
    '           測定開始条件のチェック
    '   StepInput   ステップ入力値
    '   ret     true:開始可, false:開始不可
    '----------------------------------------------------------------------------------------------
    Private Function InitSelretiaSequence(ByRef StepInput As Comp_Value, initf As Boolean) As Boolean
        ' Backs up NowInput and loads StepInput into it. When the load fails with an exception, it
        ' restores NowInput from the backup.
        Dim bak As New Comp_Value
        Dim ret As Boolean = False
        Try
            NowInput.Copy(bak)
            StepInput.Copy(NowInput)
            ' Real-time data reception is switched on only when the action runs on the Outside
            ' side.
            RealtimeRecvFlg = False
            If Step4ActSelect = Step4ActSelectType.Outside Then
                RealtimeRecvFlg = True
            End If
            ' Start is allowed only when V_max is at or below Limit_Vel_5div6 and CheckRangeOk
            ' passes. If either check fails without an exception, NowInput keeps the step's inputs
            ' and the function returns False.
            If NowInput.V_max <= Limit_Vel_5div6 Then
                If CheckRangeOk(initf) Then ret = True        'パラメータの制限内
            End If
        Catch ex As Exception
            MsgBox(rm.GetString("FrmFitGain2_DataSetErr_Text"), , rm.GetString("FrmFitGain2_DataSetErr_Title"))
            ' Recovery after an exception applies only past Step 1. It re-shows the servo-lock
            ' buttons in Inside mode, restores the previous inputs and releases mouse flag 4.
            If GLB_FG_StepCondition <> FG_StepCondition.Step1 Then
                If Step4ActSelect = Step4ActSelectType.Inside Then
                    Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                End If
                bak.Copy(NowInput)
                MouseDownFlg(4) = False
            End If
        End Try
        Return ret
    End Function
    '----------------------------------------------------------------------------------------------
    '           自動パラメータ初期化処理
    '----------------------------------------------------------------------------------------------
    Private Sub InitATSequence(initf As Boolean)
        ' Builds the Step 2 motion object with 255 as its count argument, the initial rigidity and
        ' response pattern 0. In HighRes mode it also configures the two-stage torque filter, then
        ' executes once to apply the settings.
        move_pattern = New FitGainChk2(Step1INP, 255, InitRigidity, Step1Level, InitMode, 0, NowInput.T_ALL, GetATCustom(False), initf)
        move_pattern.SetResponsePattern(0, InitRigidity)
        If Step4Search = Glb0.Step4SearchMode.HighRes Then
            move_pattern.SetTwpStageTorqueFilter(InitRigidity)
        End If
        move_pattern.Execute()
    End Sub
    '----------------------------------------------------------------------------------------------
    '           自動パラメータ算出処理
    '   StepMove    移動パターン
    '----------------------------------------------------------------------------------------------
    Private Sub Start_AT_Selretia(ByVal StepMove As Integer, ByRef state As FG.Status)
        ' Nothing is executed after an overspeed, not even the filter write.
        If OverSPD = True Then Exit Sub

        ' The FIR filter parameter is written to the drive before each run of a step.
        SetFirFilter()

        ' Maps the move pattern to the two direction flags: 0 → (0,1), 1 → (1,0), 2 → (0,0), 3 →
        ' (1,1). Any other value leaves DirPattern as it was.
        Select Case StepMove
            Case 0
                DirPattern(0) = 0
                DirPattern(1) = 1
            Case 1
                DirPattern(0) = 1
                DirPattern(1) = 0
            Case 2
                DirPattern(0) = 0
                DirPattern(1) = 0
            Case 3
                DirPattern(0) = 1
                DirPattern(1) = 1
        End Select

        ' Dispatches to the object built by the matching CheckSelretiaSequence_StepN, or to
        ' move_pattern for Step 2. That object reports its result through the ByRef state.
        Select Case GLB_FG_StepCondition
            Case FG_StepCondition.Step2
                move_pattern.Execute()
            Case FG_StepCondition.Step3
                fg_result.Execute(state)
            Case FG_StepCondition.Step4
                If Step4Select = Step4Measure.Friction Then
                    fg_result_fric.Execute(state)
                Else
                    fg_result_md.Execute(state)
                End If
            Case FG_StepCondition.Step5
                fg_result_chk.Execute(state)
        End Select
        ' Any new run marks the Step 5 save as stale.
        Step5Saved = False

        '初期位置の設定
        startPos = g_TesMotor

        ' In Inside mode, a DOWN result makes the thread wait 3000 counts and skips the inertia
        ' measurement. Every other result queues MesInertia for the worker thread.
        If Step4ActSelect = Step4ActSelectType.Inside Then
            If state = FG.Status.DOWN Then
                m_ReverseWaitCount = 3000
                m_ReserveCommand = ReserveCommand.Wait
                Exit Sub
            End If
            trd_InReserveCommand = trdReserveCommand.MesInertia
        End If

    End Sub
    '----------------------------------------------------------------------------------------------
    '           ローパスフィルタの設定
    '----------------------------------------------------------------------------------------------
    Private Sub SetFirFilter()
        Dim assortment As Integer
        Dim no As Integer
        ' Uses the address from entry 9 of the Step 1 parameter table when that table has at least
        ' ten entries. Otherwise it falls back to assortment 2, number 23.
        If Glb0.GLB_FitGain2Step1Count > 9 Then
            assortment = Glb0.GLB_FitGain2Step1(9).assortment
            no = Glb0.GLB_FitGain2Step1(9).no
        Else
            assortment = 2
            no = 23
        End If
        ' Clamps T_FIR into the parameter's menu range. For example, with limits 0 to 100, an
        ' input of 150 is stored as 100 and an input of −5 is stored as 0.
        If NowInput.T_FIR < Glb0.GLB_ParaMenu(assortment, no).min_data Then
            Glb0.GLB_user_data(assortment, no) = Glb0.GLB_ParaMenu(assortment, no).min_data
        ElseIf NowInput.T_FIR > Glb0.GLB_ParaMenu(assortment, no).max_data Then
            Glb0.GLB_user_data(assortment, no) = Glb0.GLB_ParaMenu(assortment, no).max_data
        Else
            Glb0.GLB_user_data(assortment, no) = NowInput.T_FIR
        End If
        MSDA_cmd.MSDA_SendOnePara(assortment, no)
    End Sub
    '----------------------------------------------------------------------------------------------
    '           トルク平均値計算
    '[]      計測回数で割ったトルク平均値
    '----------------------------------------------------------------------------------------------
    Private Function AverageTrq() As Integer
        ' Averages column 4 (torque) over the last m_MesFinish rows, counting back from index
        ' MesResultCount. Int rounds toward negative infinity. For example, 10, 11 and 13 give
        ' Int(34 / 3) = 11. With zero rows the loop does not run and the result is 0.
        Dim sum As Double = 0
        Dim i As Integer
        For i = 0 To m_MesFinish - 1
            sum += MesInertiaResult(MesResultCount - i)(4)      'トルク
        Next
        If m_MesFinish > 0 Then
            Return Int(sum / m_MesFinish)
        Else
            Return Int(sum)
        End If
    End Function
    '----------------------------------------------------------------------------------------------
    '           入力データリストに結果セット
    '----------------------------------------------------------------------------------------------
    Private Sub SetInputListStep2()
        'Step3条件へデータセット
        NowInput.Inertia = MesInertiaResult(MesResultCount)(16)     '慣性
        ' Columns 16 to 19 of the newest row are the inertia, offset load, Coulomb friction and
        ' viscous friction values that DataSaveFunc placed first in the row.
        NowInput.OffsetLoad = MesInertiaResult(MesResultCount)(17)      '偏心負荷トルク
        NowInput.DynamicFriction = MesInertiaResult(MesResultCount)(18)     'クーロン摩擦
        NowInput.ViscousFriction = MesInertiaResult(MesResultCount)(19) '粘性摩擦
        InputListStep2.Add(NowInput)
    End Sub
    ''' <summary>
    ''' Turns one raw real-time packet into a row of MesInertiaResult. The row holds the scaled
    ''' command fields, then the notch frequencies, the last master-parameter set, the detection
    ''' state, status, level, measure time and acceleration. AverageTrq and SetInputListStep2 read
    ''' columns 4 and 16 to 19, so the front of the row must keep this layout.
    ''' </summary>
    Private Function DataSaveFunc(ByVal autotune_data() As Integer) As Boolean
        Dim value As New List(Of Double)
        Dim Data As Double
        Dim no As Integer
        Dim idx As Integer
        Dim ret As Boolean = False
        ' Each field is multiplied by its format scale, and fields missing from a short packet
        ' become 0. For example, a raw value of 1234 with scale 0.1 gives 123.4.
        For no = 0 To GLB_RealtimeAutoTuningCommandFormatCount - 1
            If autotune_data.Length > no Then
                Data = autotune_data(no) * GLB_RealtimeAutoTuningCommandFormat(no).Scale
            Else
                Data = 0
            End If
            value.Add(Data)
        Next

        '慣性モーメントが範囲外
        If value(16) < GLB_ParaMenu(LS_inertia.Assortment, LS_inertia.No).min_data Or
           value(16) > GLB_ParaMenu(LS_inertia.Assortment, LS_inertia.No).max_data Then
            ' A row whose inertia is outside the parameter's menu range is dropped. The error flag
            ' is set, False is returned, and MesResultCount does not change. The check needs at
            ' least 17 format fields.
            fInertiaErr = True  'エラー有無フラグON
            Return ret
        End If

        'Notch周波数
        For no = 0 To move_pattern.dataNotch.notch.Length - 1
            value.Add(move_pattern.dataNotch.notch(no))
        Next
        'マスタパラメータ
        idx = move_pattern.dataNotch.para.Count - 1
        ' Only the newest entry of dataNotch.para is stored, GLB_FG_UpdateParaCount values of it.
        For no = 0 To GLB_FG_UpdateParaCount - 1
            Data = move_pattern.dataNotch.para(idx)(no)
            value.Add(Data)
        Next
        value.Add(move_pattern.dataNotch.detection)     '検出状態
        value.Add(move_pattern.GetStatus)
        value.Add(move_pattern.dataNotch.level)
        value.Add(move_pattern.dataNotch.measuretime)

        'リアルチューニング選択データ追加
        If RT_Mes_Count = 0 Then
            value.Add(NowInput.Acc)
        Else
            value.Add(m_Accel)
        End If
        MesInertiaResult.Add(value)
        MesResultCount += 1
        Return True
    End Function
    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStep5_Save.Click
        ' After Step 4 has finished, the extended data is built before saving, so the file
        ' includes it.
        If Step4EndFlg = True Then
            Make_All_ExtData()
        End If

        Save_Click_Sub()
    End Sub
    '----------------------------------------------------------------------------------------------
    '           保存クリック
    '----------------------------------------------------------------------------------------------
    Private Sub Save_Click_Sub()
        ' With no measured rows there is nothing to save, and no dialog is shown.
        If MesInertiaResult.Count = 0 Then Exit Sub
        '自動パラメータデータセーブ
        RecvParameter()

        Dim fn As String
        Dim Mtx As Mutex
        Try
            ' An empty file name, a declined overwrite or any exception during file selection ends
            ' the save without a message.
            fn = Fil.FIL_SelectFile("fit", "write", Fil.F_FILTER_FIT)
            If fn = "" Then Exit Sub

            '上書き確認
            If DefFil.FIL_SaveYame(fn) Then Exit Sub
        Catch oExcept As Exception
            Exit Sub
        End Try

        ' A named mutex based on the product name serializes writes across processes. When it
        ' cannot be taken within one second, the save is dropped silently.
        Mtx = New Mutex(False, Application.ProductName & "USerFGC")
        Dim locked As Boolean = False
        Try
            locked = Mtx.WaitOne(1000, False)
            If locked = False Then
                Exit Sub
            End If
            '書き込み
            If (rm.GetString("EncordName").ToString() <> "UTF-16") Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                Step5Saved = FIL_FGDataSaveFunction(fn, "FitGain2Data", True)
                Thread.CurrentThread.CurrentUICulture = culture
            Else
                Step5Saved = FIL_FGDataSaveFunction(fn, "FitGain2Data", False)
            End If
        Finally
            ' The mutex is released only when this call acquired it, and its handle is closed in
            ' every case.
            If locked Then Mtx.ReleaseMutex()
            Mtx.Close()
        End Try
    End Sub
    Private Sub btnStep2_OFF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStep2_OFF.Click,
        btnStep3_OFF.Click,
        btnStep4_OFF.Click
        ' The Static flag blocks re-entry from the three OFF buttons while one of them is already
        ' inside Chk_Off_Click_Sub.
        Static bRecursion As Boolean = False
        If bRecursion Then Exit Sub
        bRecursion = True
        Chk_Off_Click_Sub()
        bRecursion = False
    End Sub
    Private Sub btnStop_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnStep5_Stop.Click,
        btnStep2_Stop.Click,
        btnStep3_Stop.Click,
        btnStep4_Stop.Click
        Chk_Off_Click_Sub()
    End Sub
    Private Sub Chk_Off_Click_Sub()
        ' From Step 2 onward, the position readouts and slider limits are zeroed and a servo-off
        ' is queued for the worker thread. At Step 1 only the buttons are reset.
        If m_StatusStepPnl >= StatusStep.Step2 Then
            lblMax_Text = 0
            lblMin_Text = 0
            lblNow_Text = 0
            'スライダをクリア
            g_TesMotor = 0
            g_TesMax = 0
            g_TesMin = 0
            'スライダーバーを再描画
            RenewSliderBitmap()
            trd_InReserveCommand = trdReserveCommand.SrvOff
        End If
        '----------------------------------------
        'サーボＯＦＦ
        '----------------------------------------
        Disp_ButtonStep(StatusSenni.Step1_Kidou)
        Disp_ButtonStep(StatusSenni.Step1_SrvOff)
        GetArea_Start = False
        ' Area acquisition stops, and its counter is reloaded with the command interval for the
        ' next start.
        GetArea_StartCount = GLB_AutoTuningCommandInterval
    End Sub
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStep2_Reset.Click, btnStep3_Reset.Click, btnStep4_Reset.Click
        btnReset_Click_Sub(False)
    End Sub
    Private Sub btnReset_Click_Sub(ClrFlg As Boolean)
        If ClrFlg = False Then
            ' Passing ClrFlg True skips the confirmation prompt, as CmdOn_Click does when it
            ' resets.
            If uty.UTY_Sure(rm.GetString("FrmFitGain2_BtnReset_Click_Msg"), "よろしいですか？") = False Then Exit Sub
        End If

        Select Case GLB_FG_StepCondition
            ' Discards the Step 2 results and rebuilds the motion object as InitATSequence does,
            ' but with 1000 in place of NowInput.T_ALL. It then executes the object and refreshes
            ' the inertia display.
            Case FG_StepCondition.Step2
                Step2EndFlg = False
                chkStep2_Start.Tag = False
                InputListStep2.Clear()
                move_pattern = New FitGainChk2(Step1INP, 255, InitRigidity, Step1Level, InitMode, 0, 1000, GetATCustom(False), True)
                move_pattern.SetResponsePattern(0, InitRigidity)
                If Step4Search = Glb0.Step4SearchMode.HighRes Then
                    move_pattern.SetTwpStageTorqueFilter(InitRigidity)
                End If
                move_pattern.Execute()
                DispInertiaUpdate(True)
                btnStep2_Reset.Enabled = False
                BtnStepNext.Enabled = False

            Case FG_StepCondition.Step3
                Step3EndFlg = False
                chkStep3_Start.Tag = False
                Step3Select = Step3Measure.First
                ' Reset keeps only one Step 3 result; CheckSelretiaSequence_Step3 rebuilds both from
                ' the adaptive mode on the next start.
                fg_result_1st = New FitGainExe2(Step1INP, Step3Count, move_pattern.at_rigidity, Step1Level, InitMode, Step3Adaptive(0), Step3Input.T_ALL, GetATCustom(False), True)
                fg_result_2nd = Nothing
                If Step4Search = Glb0.Step4SearchMode.HighRes Then
                    fg_result_1st.at_HighRes = True
                End If
                fg_result = fg_result_1st
                ' The acceleration limit returns to this step's input value.
                Limit_TAcc_Max = Step3Input.T_Acc
                fg_choice = New List(Of fgdata)
                btnStep3_Reset.Enabled = False
                BtnStepNext.Enabled = False

            Case FG_StepCondition.Step4
                Step4EndFlg = False
                chkStep4_Start.Tag = False
                ' Step 4 returns to the equal-rigidity mode, and the friction object, friction
                ' choice, candidate list and progress display are cleared.
                NowMesMode = MesModes.EqRig
                Step4Select = Step4Measure.First
                fg_result_fric = Nothing
                If Step4Search = Glb0.Step4SearchMode.HighRes Then
                    ' CheckSelretiaSequence_Step4 rebuilds fg_result_md on every start, so these
                    ' arguments hold only until then.
                    fg_result_md = New FitGainExe2(Step1INP, Step4Count, Step4EndRig, Step1Level, 0, 0, Step4Input.T_ALL, GetATCustom(False), True)
                    fg_result_md.at_HighRes = True
                Else
                    fg_result_md = New FitGainExe2(Step1INP, Step4Count, Step4EndRig, Step1Level, InitMode, 0, Step4Input.T_ALL, GetATCustom(False), True)
                End If
                Limit_TAcc_Max = Step4Input.T_Acc
                fg_choice_md = New List(Of fgdata)
                OptionData.Initialize()
                fricChoice = Nothing
                mdList = Nothing
                pgbStep4_Status.Value = 0
                lblStep4_Status.Text = "0%"
                lblStep4_VibHz_Value.Text = "-"
                btnStep4_Reset.Enabled = False
                BtnStepNext.Enabled = False

        End Select
    End Sub
    Private Sub CmdOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStep2_On.Click, btnStep4_On.Click, btnStep3_ON.Click
        ' A press while the servo is already locked is ignored.
        If m_StatusSenni = StatusSenni.Step2_SrvLock Then Exit Sub

        If m_StatusSenni = StatusSenni.Step1_SrvOff Then
            ' Only Step 2's On button shows the caution dialog, sends the initial inertia and
            ' silently resets Step 2 before servo-on. The Step 3 and Step 4 On buttons go straight
            ' to servo-on.
            If sender.Name = "btnStep2_On" Then
                Dim bRtn As Boolean
                Dim ChkCaution As New FrmFitGain2Caution
                bRtn = ChkCaution.Exec
                If bRtn = False Then Exit Sub
                If m_ErrByt Then Exit Sub

                ' When the initial inertia cannot be sent, the servo is not turned on.
                If SendStep2_InitInertia() = False Then
                    MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_16BitFailed"), , rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                    Exit Sub
                End If

                Me.SuspendLayout()

                btnReset_Click_Sub(True)

                Me.ResumeLayout()

            End If

            ' The electronic-gear values are read again before every servo-on.
            RcvElectricGearInfo()
            trd_InReserveCommand = trdReserveCommand.SrvOn
            Disp_ButtonStep(StatusSenni.Step2_SrvLock)

        ElseIf (m_StatusSenni = StatusSenni.Step2_JogCcw) Or
               (m_StatusSenni = StatusSenni.Step2_JogCw) Or
               (m_StatusSenni = StatusSenni.Step3_StepMax) Or
               (m_StatusSenni = StatusSenni.Step3_StepMin) Or
               (m_StatusSenni = StatusSenni.Step3_Pause) Then
            '停止
            trd_InReserveCommand = trdReserveCommand.SrvStop
            Disp_ButtonStep(StatusSenni.Step2_SrvLock)
        End If

        ' All five mouse-hold flags are cleared on every path that gets past the early exits.
        MouseDownFlg(0) = False
        MouseDownFlg(1) = False
        MouseDownFlg(2) = False
        MouseDownFlg(3) = False
        MouseDownFlg(4) = False
    End Sub
    Private Sub RcvElectricGearInfo()
        If GLB_FG2_UseObjEGear Then
            ' CalcEGear is recalculated only when the read succeeds, so a failed read keeps the
            ' previous ratio.
            If MSDA_cmd.MSDA_RecvUserPara(ParasEGear.ToArray, True) Then
                CalcEGear = ElectricGear()
            End If
        End If
    End Sub
    '----------------------------------------------------------------------------------------------
    '           非アクティブ化処理にて必要な処理
    '----------------------------------------------------------------------------------------------
    Public Sub DeactivateSub()
        'エラーダイアログが表示されて非アクティブになる時の事前対応
        If chkStep2_JogCcw.Checked = True Then
            ' Only the first checked jog button in this order is released.
            chk_MouseUpSub(chkStep2_JogCcw)
        ElseIf chkStep2_JogCw.Checked = True Then
            chk_MouseUpSub(chkStep2_JogCw)
        ElseIf chkStep4_JogCcw.Checked = True Then
            chk_MouseUpSub(chkStep4_JogCcw)
        ElseIf chkStep4_JogCw.Checked = True Then
            chk_MouseUpSub(chkStep4_JogCw)
        End If
    End Sub
    Private Sub trd_TaskLoop()
        Do
            ' The end request is checked before the sleep. A request that arrives during the sleep
            ' therefore still lets one more Send_Command run.
            If trd_EndReq = True Then
                If trd_SrvOff_BeforeTrdEnd = True Then
                    ' When a servo-off before ending was requested and it fails, the state machine
                    ' is set to None.
                    If msd_cmd.MSD_Selretia_SrvOff(True, rm.GetString("FrmSelretia_FrmSelretia_Srvoff_Faild"), rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_FitGainExclusionError")) = False Then
                        m_StatusSenni = StatusSenni.None
                    End If
                    trd_SrvOff_BeforeTrdEnd = False
                End If
                Exit Do
            ElseIf LoadFlg <> True Then
                Exit Do
            End If

            ' One command is sent every trd_Interval, through Send_Command.
            Thread.Sleep(trd_Interval)
            Send_Command()
        Loop
        ' trd_Running is cleared on both exit paths, after the loop ends.
        trd_Running = False
    End Sub

    Private ReadOnly Property m_MoveValue As Double()
        Get

            Dim MoveValueAddress = 0
            Dim setID = GLB_TesJogSetting(MoveValueAddress)
            ' Returns ten values, of which only entries 4, 5, 6, 7 and 9 are filled; the rest stay
            ' 0.
            Dim ret(9) As Double
            Dim no As Integer

            ' In Step 2 both travel limits are the fixed g_MaxMoveValue. In later steps they are
            ' the distance left to the slider maximum (entry 4) and to the slider minimum (entry
            ' 5).
            no = 4
            Select Case GLB_FG_StepCondition
                Case FG_StepCondition.Step2
                    ret(no) = g_MaxMoveValue
                Case Else
                    ret(no) = g_TesMax - g_TesMotor
            End Select

            no = 5
            Select Case GLB_FG_StepCondition
                Case FG_StepCondition.Step2
                    ret(no) = g_MaxMoveValue
                Case Else
                    ret(no) = g_TesMotor - g_TesMin
            End Select

            no = 6
            ' In return mode, entries 6 and 7 are the distance back to startPos, which
            ' Start_AT_Selretia records. Otherwise entry 6 is the distance to one amplitude above
            ' the minimum. For example, minimum 0, amplitude 500 and position 200 give |0 + 500 −
            ' 200| = 300.
            If returnflg = True Then
                ret(no) = Math.Abs(startPos - g_TesMotor)
            Else
                ret(no) = Math.Abs(g_TesMin + NowInput.M_Val - g_TesMotor)
            End If

            no = 7
            If returnflg = True Then
                ret(no) = Math.Abs(g_TesMotor - startPos)
            Else
                ' Entry 7 mirrors entry 6 from the maximum. For example, maximum 1000, amplitude
                ' 500 and position 200 give |1000 − 500 − 200| = 300.
                ret(no) = Math.Abs(g_TesMax - NowInput.M_Val - g_TesMotor)
            End If

            '振幅
            no = 9
            ret(no) = NowInput.M_Val
            Return ret
        End Get
    End Property

    Private Sub m_CalcKioku()

        Dim MoveValueAddress = 0
        Dim setID = GLB_TesJogSetting(MoveValueAddress)
        Dim buf(8) As Integer
        Dim no As Integer

        '上限
        no = 4
        ' Limits are recalculated only when not paused, so a pause keeps the stored values. For
        ' example, position 5000 and maximum travel 2000 give 7000 and 3000.
        If m_StatusPause = StatusSenni.None Then
            m_kioku(no) = g_TesMotor + g_MaxMoveValue
        End If


        '下限
        no = 5
        If m_StatusPause = StatusSenni.None Then
            m_kioku(no) = g_TesMotor - g_MaxMoveValue
        End If


        no = 6
        If m_StatusPause = StatusSenni.None Then
            ' Entries 6 and 7 are set 10000 above and below the current position. For example,
            ' position 5000 gives 15000 and −5000.
            m_kioku(no) = g_TesMotor + 10000
        End If


        no = 7
        If m_StatusPause = StatusSenni.None Then
            m_kioku(no) = g_TesMotor - 10000
        End If

    End Sub

#End Region


End Class

End Namespace

' Turns each realtime reply from the drive into the next action of the gain-fitting wizard, and
' works out load settings from the measurements it has gathered. RealtimeRecvFitGain clears
' RealtimeRecvFlg, runs the handler for the step in GLB_FG_StepCondition and raises RedispFlg. The
' Step2 handler drives move_pattern through repeated inertia measurements, and the Step3 handler
' drives fg_result through one or two rigidity passes. A handler asks for another cycle by setting
' trd_InReserveCommand and m_ReverseWaitCount, and ends a run by restoring the panels and clearing
' returnflg. When Step2 finishes, InputActionCheck calls SetStep3_ActSet and then
' SetLoadCharacteristic over the MesInertiaResult rows up to MesResultCount, while
' SetFitGainResultData writes measured results as comma-separated lines.
Option Strict Off
Option Explicit On
Imports Minas6ToolComm

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    '再表示要求フラグ


    '初期剛性値(STEP1左画面から取得)

    '測定回数

    Private Sub SetFitGainResultData(ByRef sw As StreamWriterEx, ByVal p_ItemCount As Integer, ByRef result As List(Of FitGainChk2))
        ' One builder is reused for every output line; its Length is reset to 0 before each line
        ' is built.
        Dim sbStr As New System.Text.StringBuilder
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim paramNo As Integer
        Dim dataNo As Integer
        Dim lastRigidity As Integer
        Dim lastMode As Integer
        Dim mesResult As FitGainChk2
        Dim temp As String

        lastRigidity = 0
        lastMode = 0
        ' These hold the rigidity, mode and response pattern of the last header written. The
        ' pattern starts at -1, so the first result gets a header unless it has rigidity 0, mode 0
        ' and pattern -1.
        Dim lastResponsePattern As Integer = -1
        temp = ""

        Try
            ' Any exception outside the per-field guards ends the writing silently, and lines
            ' already printed stay in sw.
            For Each mesResult In result
                ' A FITGAIN SETTING header with rigidity, mode, response and input vibration is
                ' written only when rigidity, mode or response pattern changes, so consecutive
                ' results with the same setting share one header. The response value itself is not
                ' compared.
                If lastRigidity <> mesResult.at_rigidity OrElse lastMode <> mesResult.at_mode OrElse lastResponsePattern <> mesResult.at_res_pattern Then
                    sbStr.Length = 0
                    sbStr.Append("FITGAIN SETTING")
                    sbStr.Append(",")
                    sbStr.Append(mesResult.at_rigidity)
                    sbStr.Append(",")
                    sbStr.Append(mesResult.at_mode)
                    sbStr.Append(",")
                    sbStr.Append(mesResult.at_response)
                    sbStr.Append(",")
                    temp = mesResult.at_input_vibration.ToString("g", JPNCulture)
                    sbStr.Append(temp)
                    sw.PrintLine(sbStr.ToString)
                    lastRigidity = mesResult.at_rigidity
                    lastMode = mesResult.at_mode
                    lastResponsePattern = mesResult.at_res_pattern
                End If

                ' Writes one line per entry of dataNotch.para: every data column for that index,
                ' all notch values, the update parameters, then detection, status, level and
                ' measuring time.
                For paramNo = 0 To mesResult.dataNotch.para.Count - 1
                    sbStr.Length = 0
                    ' k counts the fields written on this line so that the line can be padded to
                    ' p_ItemCount fields.
                    k = 0
                    For dataNo = 0 To Glb0.GLB_RealtimeAutoTuningCommandFormatCount - 1
                        ' The comma and the count sit in Finally, so a missing or failing value
                        ' still leaves an empty field and later columns stay aligned.
                        Try
                            Try
                                temp = mesResult.data(dataNo)(paramNo).ToString("g", JPNCulture)
                                sbStr.Append(temp)
                            Catch ex As Exception

                            End Try
                        Finally
                            sbStr.Append(",")
                            k += 1
                        End Try
                    Next dataNo
                    For j = 0 To mesResult.dataNotch.notch.Length - 1
                        Try
                            Try
                                sbStr.Append(mesResult.dataNotch.notch(j))
                            Catch ex As Exception

                            End Try
                        Finally
                            sbStr.Append(",")
                            k += 1
                        End Try
                    Next j
                    For i = 0 To Glb0.GLB_FG_UpdateParaCount - 1
                        Try
                            Try
                                sbStr.Append(mesResult.dataNotch.para(paramNo)(i))
                            Catch ex As Exception

                            End Try
                        Finally
                            sbStr.Append(",")
                            k += 1
                        End Try
                    Next i
                    sbStr.Append(mesResult.dataNotch.detection)
                    sbStr.Append(",")
                    k += 1
                    ' The status enum is written as its integer value.
                    sbStr.Append(CInt(mesResult.GetStatus))
                    sbStr.Append(",")
                    k += 1
                    sbStr.Append(mesResult.dataNotch.level)
                    sbStr.Append(",")
                    k += 1
                    ' The last field has no trailing comma, so k fields use k-1 commas.
                    sbStr.Append(mesResult.dataNotch.measuretime)
                    k += 1
                    ' Pads with commas up to p_ItemCount fields. With 12 fields written and
                    ' p_ItemCount 15, k becomes 3 and three commas add three empty fields. A line
                    ' already longer than p_ItemCount is left as it is.
                    k = p_ItemCount - k
                    If (0 <= k) Then
                        sbStr.Append("".PadRight(k, ","c))
                    End If
                    sw.PrintLine(sbStr.ToString)

                Next paramNo
            Next mesResult
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CmdInfomation_Click()
        Dim infofile As String
        ' The info file name for the FitGain entry gets ini\def\ in front and is resolved by
        ' UTY_AppDataFullPath before the Panaterm form shows it with dsp_pdf.
        infofile = "ini\def\" + GLB_GetInfoFilePath(Glb0.InfoFile.FitGain, True)
        Dim pdfFilePath As String
        pdfFilePath = UTY_AppDataFullPath(infofile)
        My.Forms.Panaterm.dsp_pdf(pdfFilePath)
    End Sub

    Private Sub RealtimeRecvFitGain()
        ' This flag is cleared on every call. Step3 sets it back to True when it stops measuring,
        ' and the Step2 handler leaves it False. Steps other than 2 to 5 only clear it and do not
        ' request a redisplay.
        RealtimeRecvFlg = False
        Select Case GLB_FG_StepCondition
            Case FG_StepCondition.Step2
                RealtimeRecvFitGain_Step2()
                RedispFlg = True
            Case FG_StepCondition.Step3
                RealtimeRecvFitGain_Step3()
                RedispFlg = True
            Case FG_StepCondition.Step4
                RealtimeRecvFitGain_Step4()
                RedispFlg = True
            Case FG_StepCondition.Step5
                RealtimeRecvFitGain_Step5()
                RedispFlg = True
        End Select
    End Sub

    Private Sub RealtimeRecvFitGain_Step2()
        Dim status As FG.Status
        Dim msg As String
        msg = ""
        '再測定の値を返す
        status = move_pattern.Execute
        ' Each branch below does one of three things: it schedules another cycle through
        ' trd_InReserveCommand, restarts the sequence, or ends Step2 and restores the panels.
        Select Case status
            Case FG.Status.ERR_TACK
                ' ERR_TACK restarts the whole measurement. Total time is set to 2000, RT_Mes_Count
                ' goes back to 0 and m_MesFinish is reloaded from MesFinish before
                ' Start_AT_Selretia starts again.
                NowInput.T_ALL = 2000
                'エラーが発生
                InitATSequence(False)
                m_MesFinish = MesFinish
                RT_Mes_Count = 0
                Call Start_AT_Selretia(Step2Move, status)
            ' at_data(0) is compared with RT_Mes_Count to see whether a new sample arrived. If
            ' none did, this call neither saves nor schedules anything.
            Case FG.Status.DOING, FG.Status.OK
                'テスト継続
                If (move_pattern.at_data(0) > RT_Mes_Count) Then
                    'データを書き込む
                    If Not DataSaveFunc(move_pattern.at_data) Then
                        '測定継続不可能
                        move_pattern.Suspend()
                        ' When DataSaveFunc rejects the sample, the measurement is suspended and
                        ' Step2 ends with Next disabled. The mass or inertia message is chosen by
                        ' motor type and shown only when fInertiaErr is set.
                        MeasuringTime_Log(MeasuringTimeMode.Finish)
                        chkStep2_Start.Tag = False
                        DoStartReturn(Step2Move)
                        ControlPnlSelect(True)
                        Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                        BtnStepNext.Enabled = False
                        If fInertiaErr Then
                            If Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then
                                MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_MeasureMass_Err_Msg"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_MeasureInertia_Err_Msg"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        End If
                        ' returnflg is cleared only while a step condition is active.
                        If (GLB_FG_StepCondition <> FG_StepCondition.None) Then
                            returnflg = False
                        End If
                    Else
                        'データ成功
                        RT_Mes_Count += 1
                        ' Ends Step2 early once the newest row (MesResultCount) reaches
                        ' Limit_Trq_Effective in load inertia or the Step1 torque value in total
                        ' torque. SetInputListStep2 runs first, then the panels are restored and
                        ' InputActionCheck picks the Step3 setting.
                        If MesInertiaResult(MesResultCount)(Glb0.Gainchk_list.gc_LoadInertia) >= Limit_Trq_Effective OrElse
                           MesInertiaResult(MesResultCount)(Glb0.Gainchk_list.gc_Total_TRQ) >= FGValue(FG.Step1.Torque) Then
                            '最大速度引きもどし
                            SetInputListStep2()

                            Step2EndFlg = True
                            MeasuringTime_Log(MeasuringTimeMode.Finish)
                            chkStep2_Start.Tag = False
                            DoStartReturn(Step2Move)
                            ControlPnlSelect(True)
                            Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                            DispInertiaUpdate(False)
                            ' The finish message, with the chosen acceleration and speed appended,
                            ' appears only if InputActionCheck succeeded. Otherwise Next stays
                            ' disabled and a failure message appears.
                            If InputActionCheck(msg) Then
                                msg = rm.GetString("FrmFitGain2_chkStep2_Start_Finish_Msg") + vbCrLf + msg
                                MsgBox(msg, MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_chkStart_End_Title"))

                            Else
                                BtnStepNext.Enabled = False
                                MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_Start_Failure_Msg"), rm.GetString("FrmFitGain2_chkStart_Err_Title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                            If fOverAcc = True Then
                                MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_Limit_Acc_Msg"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ' fOverAcc is cleared after the warning so that the next run
                                ' starts without it.
                                fOverAcc = False
                            End If
                            If (GLB_FG_StepCondition <> FG_StepCondition.None) Then
                                returnflg = False
                                btnStep5_Save.Enabled = True
                            End If
                        Else
                            ' Until m_MesFinish samples are collected at this setting, another
                            ' measurement cycle is reserved and the handler returns. For example,
                            ' with m_MesFinish 3, the second successful sample reserves a third.
                            If (RT_Mes_Count < m_MesFinish) Then
                                trd_InReserveCommand = trdReserveCommand.MesInertia
                                Exit Sub
                            End If
                            SetInputListStep2()


                            ' CalcInputValue prepares the next input. When it sets OverSPD, Step2
                            ' ends the same way as in the torque-limit case, but with the
                            ' over-speed message.
                            Call CalcInputValue()
                            If OverSPD Then


                                Step2EndFlg = True
                                MeasuringTime_Log(MeasuringTimeMode.Finish)
                                chkStep2_Start.Tag = False
                                DoStartReturn(Step2Move)
                                ControlPnlSelect(True)
                                Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                                If InputActionCheck(msg) Then
                                    msg = rm.GetString("FrmFitGain2_chkStep2_Start_OverSPD_Msg") + vbCrLf + msg
                                    MsgBox(msg, MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_chkStart_End_Title"))

                                Else
                                    BtnStepNext.Enabled = False
                                    MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_Start_Failure_Msg"), rm.GetString("FrmFitGain2_chkStart_Err_Title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                                If fOverAcc = True Then
                                    MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_Limit_Acc_Msg"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    fOverAcc = False
                                End If
                                If (GLB_FG_StepCondition <> FG_StepCondition.None) Then
                                    returnflg = False
                                    btnStep5_Save.Enabled = True
                                End If
                            Else
                                '測定継続
                                InitATSequence(False)
                                ' Otherwise a new sequence with the next input starts from a zero
                                ' count.
                                m_MesFinish = MesFinish
                                RT_Mes_Count = 0
                                Call Start_AT_Selretia(Step2Move, status)
                            End If

                        End If
                    End If
                End If
            ' DOWN takes the last rigidity reported by move_pattern as the initial rigidity and
            ' applies it with InitMode and the pattern's response. It then ends Step2 with the
            ' cancel message, after btnStep3_ON has been clicked.
            Case FG.Status.DOWN
                btnStep3_ON.PerformClick()
                InitRigidity = move_pattern.at_rigidity_last
                txtGousei_Value = InitRigidity
                SetRigidityAndMode(InitRigidity, InitMode, move_pattern.at_response)
                MeasuringTime_Log(MeasuringTimeMode.Finish)
                chkStep2_Start.Tag = False
                MouseDownFlg(4) = False
                ControlPnlSelect(True)
                Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                DispInertiaUpdate(False)
                'キャンセルされました
                MsgBox(rm.GetString("FrmFitGain2_chkStep2_Start_Down_Msg"), MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_chkStart_End_Title"))
                If (GLB_FG_StepCondition <> FG_StepCondition.None) Then
                    returnflg = False
                    btnStep5_Save.Enabled = True
                End If
            ' No result yet: another cycle is reserved and the handler returns without touching
            ' the panels.
            Case FG.Status.NONE
                '測定継続
                trd_InReserveCommand = trdReserveCommand.MesInertia
                Exit Sub
            ' Any other status ends Step2 with the failure message and keeps Next as it was.
            Case Else
                'でーた保存失敗
                MeasuringTime_Log(MeasuringTimeMode.Finish)
                chkStep2_Start.Tag = False
                MouseDownFlg(4) = False
                ControlPnlSelect(True)
                Call Disp_ButtonStep(StatusSenni.Step2_SrvLock)
                DispInertiaUpdate(False)
                MessageBox.Show(rm.GetString("FrmFitGain2_chkStep2_Start_Failure_Msg"), rm.GetString("FrmFitGain2_chkStart_Err_Title"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If (GLB_FG_StepCondition <> FG_StepCondition.None) Then
                    returnflg = False
                End If
        End Select
    End Sub

    Private Function InputActionCheck(ByRef result As String) As Boolean
        Dim status As Boolean
        Dim ret As Boolean

        ret = False
        ' The search starts from the last input setting, and SetStep3_ActSet may lower this index.
        ' An empty InputListStep2 gives -1, so the function returns False and leaves result
        ' unchanged.
        Step3_ActSet = InputListStep2.Count - 1
        If (Step3_ActSet >= 0) Then
            ' Both helpers run whenever the list is not empty. The chosen input is copied and the
            ' message built whenever SetLoadCharacteristic succeeds, but True comes back only if
            ' SetStep3_ActSet also accepted a setting.
            status = SetStep3_ActSet()
            If SetLoadCharacteristic() Then
                InputListStep2(Step3_ActSet).Copy(Step3Input)
                result = rm.GetString("FrmFitGain2_chkStep2_Start_InputActionCheck_Result")
                ' The localized template gets acceleration, acceleration time and maximum speed
                ' from Step3Input, and its units from the first jog setting.
                result = Replace(result, "%ACC%", Step3Input.Acc.ToString)
                ' The acceleration unit is the jog unit with ^2 for a linear motor and with /s
                ' otherwise.
                If (Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear) Then
                    result = Replace(result, "%ACC_UNIT%", GLB_TesJogSetting(0).Unit & "^2")
                Else
                    result = Replace(result, "%ACC_UNIT%", GLB_TesJogSetting(0).Unit & "/s")
                End If
                result = Replace(result, "%TIME%", Step3Input.T_Acc.ToString)
                result = Replace(result, "%VEL%", Step3Input.V_max.ToString)
                result = Replace(result, "%VEL_UNIT%", GLB_TesJogSetting(0).Unit)
                If status Then
                    ret = True
                End If
            End If
        End If
        Return ret
    End Function

    Private Function SetStep3_ActSet() As Boolean
        Dim Ret As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim settingNo As Integer
        Dim meascnt As Integer
        Dim accelleration As Integer
        Dim TrqSum As Double
        Dim Inertia As Double
        Dim VibValue As Double
        Dim DFrq As Double
        Dim ActionVel As Double
        Dim FricDynamic As Double
        Dim FricZeroSpd As Double
        Dim Data As Integer
        Dim flg As Boolean
        Dim ParaList As New List(Of Glb0.WizardPara)
        Dim WkWizardPara As Glb0.WizardPara
        WkWizardPara = Nothing

        j = 0
        ' ParaList collects the LC-kind parameters in table order. Their position decides which
        ' averaged value each one is checked against: 0 dynamic friction, 1 DFrq, 2 zero-speed
        ' friction, 3 ActionVel. Entries beyond the fourth are skipped.
        For i = 0 To Glb0.GLB_RealtimeAutoTuningParameterCount - 1
            If (Glb0.GLB_RealtimeAutoTuningParameter(i).Kind = "LC") Then
                WkWizardPara.assortment = Glb0.GLB_RealtimeAutoTuningParameter(i).Assortment
                WkWizardPara.no = Glb0.GLB_RealtimeAutoTuningParameter(i).No
                ParaList.Add(WkWizardPara)
                j += 1
            End If
        Next i

        '面倒なので下から検証する
        For settingNo = Step3_ActSet To 0 Step -1
            ' Settings are tried from Step3_ActSet downward, and all accumulators are reset for
            ' each setting.
            meascnt = 0
            TrqSum = 0.0
            Inertia = 0.0
            FricDynamic = 0.0
            FricZeroSpd = 0.0
            DFrq = 0.0
            VibValue = 0.0
            accelleration = InputListStep2(settingNo).Acc

            '測定回反対 (大きな加速度から)
            j = MesResultCount
            ' Rows are scanned from the newest back. Rows with the same acceleration as the
            ' setting are summed, and the scan stops at the first row whose acceleration is
            ' smaller than the setting's.
            While (0 <= j)
                '測定時のアクセル　比較
                Data = CInt(MesInertiaResult(j)(MesResultAccNo))
                If (accelleration > Data) Then
                    '大きかったら終了
                    Exit While
                ElseIf (accelleration = Data) Then
                    FricDynamic += MesInertiaResult(j)(Glb0.Gainchk_list.gc_FricDynamic)
                    FricZeroSpd += MesInertiaResult(j)(Glb0.Gainchk_list.gc_FricSpd0)
                    DFrq += MesInertiaResult(j)(Glb0.Gainchk_list.gc_DFrq)
                    VibValue += MesInertiaResult(j)(Glb0.Gainchk_list.gc_Vibration)
                    meascnt += 1
                End If
                j -= 1
            End While
            ' A setting with no matching row is skipped. For a rotary motor, Acc*2π/60 is scaled
            ' by (100+FricDynamic)/100, by JT*10^-6 and by 100; for example, Acc 1000, FricDynamic
            ' 0 and JT 10 give about 0.105.
            If (0 <> meascnt) Then
                FricDynamic /= meascnt
                FricZeroSpd /= meascnt
                DFrq /= meascnt
                VibValue /= meascnt
                '大きな加速設定からもとめる
                If Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then
                    ' The linear form divides Acc by 1000 and uses MF*10^-4 in place of the rotary
                    ' conversion.
                    Inertia = InputListStep2(settingNo).Acc / 1000 * (100.0 + FricDynamic) / 100.0 * (MF * 10 ^ (-4)) * 100
                Else
                    Inertia = InputListStep2(settingNo).Acc * 2 * Math.PI / 60 * (100.0 + FricDynamic) / 100.0 *
                              (JT * 10 ^ (-6)) * 100
                End If
                ' ActionVel is VibValue*V_max/10000. For example, VibValue 50 and V_max 2000 give
                ' 10.
                ActionVel = VibValue * InputListStep2(settingNo).V_max / 10000
                TrqSum = Math.Abs(Inertia) + Math.Abs(FricZeroSpd) + Math.Abs(ActionVel) + Math.Abs(DFrq)

                ' A setting whose dynamic friction, zero-speed friction or ActionVel averages to
                ' exactly 0 is never accepted.
                If Not (FricDynamic = 0.0 OrElse FricZeroSpd = 0.0 OrElse ActionVel = 0.0) Then
                    flg = False
                    ' Each averaged value is converted with GetScale and GetTruthValue, floored,
                    ' and checked against its parameter's min_data..max_data. One value out of
                    ' range rejects this setting.
                    For j = ParaList.Count - 1 To 0 Step -1
                        Select Case j
                            Case 0
                                Data = CInt(Math.Floor(GetTruthValue(FricDynamic, GetScale(ParaList(j).assortment, ParaList(j).no))))
                            Case 1
                                Data = CInt(Math.Floor(GetTruthValue(DFrq, GetScale(ParaList(j).assortment, ParaList(j).no))))
                            Case 2
                                Data = CInt(Math.Floor(GetTruthValue(FricZeroSpd, GetScale(ParaList(j).assortment, ParaList(j).no))))
                            Case 3
                                Data = CInt(Math.Floor(GetTruthValue(ActionVel, GetScale(ParaList(j).assortment, ParaList(j).no))))
                            Case Else
                                Continue For
                        End Select

                        If Glb0.GLB_ParaMenu(ParaList(j).assortment, ParaList(j).no).min_data <= Data AndAlso Glb0.GLB_ParaMenu(ParaList(j).assortment, ParaList(j).no).max_data >= Data Then
                            '範囲内
                        Else
                            '範囲外
                            flg = True
                            Exit For
                        End If
                    Next j

                    If Not flg Then

                        ' A setting is accepted when the torque sum stays within Limit_Trq_Max.
                        ' Over the limit, an acceleration below 1000 with a higher setting
                        ' available picks the next higher index; otherwise the search moves to the
                        ' lower setting.
                        If TrqSum <= Limit_Trq_Max Then
                            'OK
                            Step3_ActSet = settingNo
                            Exit For
                        Else
                            If InputListStep2(settingNo).Acc < 1000 AndAlso settingNo < InputListStep2.Count - 1 Then
                                Step3_ActSet = settingNo + 1
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If

        Next

        ' LS_inertia is always set from the chosen setting's inertia, scaled, floored and clamped.
        ' This happens even when no setting was accepted and Step3_ActSet kept its starting index.
        LS_inertia.Value = CInt(Math.Floor(GetTruthValue(InputListStep2(Step3_ActSet).Inertia,
                                                         GetScale(LS_inertia.Assortment, LS_inertia.No))))

        LS_inertia.Value = RangeInsideParaValue(LS_inertia.Assortment, LS_inertia.No,
                                                    LS_inertia.Value)

        ' settingNo is -1 only when the loop ran out without Exit For, that is, when no setting
        ' was accepted.
        If (settingNo < 0) Then
            Ret = False
        Else
            Ret = True
        End If

        Return Ret
    End Function

    Private Function SetLoadCharacteristic() As Boolean
        Dim Ret As Boolean
        Dim i As Integer
        Dim MesCnt As Integer
        Dim ListCnt As Integer
        Dim Accelleration As Integer
        Dim VibValue As Double
        Dim FricStatic As Double = 0.0
        Dim MinFricDynamic As Double = 0.0

        Dim FricStaticList As New List(Of Double)
        Dim FricDynamicList As New List(Of Double)
        Dim VibValueList As New List(Of Double)

        Dim f As Double = 0

        Ret = False
        MesCnt = 0

        ' Rows are read newest first. A row is taken only if its acceleration differs from the
        ' last taken row's and its dynamic friction, zero-speed friction and vibration fields are
        ' all nonzero. MesCnt starts at 0, so rows with acceleration 0 are never taken.
        For ListCnt = MesResultCount To 0 Step -1
            Accelleration = CInt(MesInertiaResult(ListCnt).Item(MesResultAccNo))
            If (MesCnt <> Accelleration) Then
                If (MesInertiaResult(ListCnt).Item(Glb0.Gainchk_list.gc_FricDynamic) <> 0.0 AndAlso
                    MesInertiaResult(ListCnt).Item(Glb0.Gainchk_list.gc_FricSpd0) <> 0.0 AndAlso
                    MesInertiaResult(ListCnt).Item(Glb0.Gainchk_list.gc_Vibration) <> 0.0) Then
                    ' The three lists grow together and always have the same count: the zero-speed
                    ' friction, vibration and DFrq fields of each taken row.
                    FricStaticList.Add(MesInertiaResult(ListCnt).Item(Glb0.Gainchk_list.gc_FricSpd0))
                    FricDynamicList.Add(MesInertiaResult(ListCnt).Item(Glb0.Gainchk_list.gc_Vibration))
                    VibValueList.Add(MesInertiaResult(ListCnt).Item(Glb0.Gainchk_list.gc_DFrq))
                    MesCnt = Accelleration
                End If
            End If
        Next
        FricStaticList.Sort(AddressOf SortDobleData)

        ' After sorting, index 1 is used when two or more rows were taken, and the only element
        ' when one was. With no rows the function returns False and no LS value changes.
        If FricStaticList.Count >= 2 Then
            f = FricStaticList(1)
        ElseIf FricStaticList.Count = 1 Then
            f = FricStaticList(0)
        Else
            Exit Function
        End If




        ' f becomes a third of that value, rounded half away from zero: 10 gives 3, and 4.5 gives
        ' 2. LS_dfTrqP gets +f and LS_dfTrqN gets -f, each scaled and clamped into its parameter
        ' range.
        f = Math.Round(f * 1 / 3.0, MidpointRounding.AwayFromZero)
        LS_dfTrqP.Value = CInt(Math.Round(GetTruthValue(f, GetScale(LS_dfTrqP.Assortment, LS_dfTrqP.No))))
        LS_dfTrqP.Value = RangeInsideParaValue(LS_dfTrqP.Assortment, LS_dfTrqP.No,
                                                   LS_dfTrqP.Value)

        LS_dfTrqN.Value = CInt(Math.Round(GetTruthValue(-f, GetScale(LS_dfTrqN.Assortment, LS_dfTrqN.No))))
        LS_dfTrqN.Value = RangeInsideParaValue(LS_dfTrqN.Assortment, LS_dfTrqN.No,
                                                   LS_dfTrqN.Value)

        FricDynamicList.Sort(AddressOf SortDobleData)

        ' From the second sorted list, index 1 gives the lower bound and index Count-2 the upper.
        ' With exactly two entries these are index 1 and index 0.
        If FricDynamicList.Count >= 2 Then
            FricStatic = FricDynamicList(1)
            MinFricDynamic = FricDynamicList(FricDynamicList.Count - 2)
        ElseIf FricStaticList.Count = 1 Then
            FricStatic = FricDynamicList(0)
            MinFricDynamic = FricDynamicList(0)
        Else
            Exit Function
        End If


        ' The lower bound is halved and the upper bound doubled, then both are scaled and clamped
        ' into LS_vfTrq's range.
        FricStatic /= 2.0
        FricStatic = GetTruthValue(FricStatic, GetScale(LS_vfTrq.Assortment, LS_vfTrq.No))

        FricStatic = RangeInsideParaValue(LS_vfTrq.Assortment, LS_vfTrq.No, FricStatic)
        MinFricDynamic *= 2.0
        MinFricDynamic = GetTruthValue(MinFricDynamic, GetScale(LS_vfTrq.Assortment, LS_vfTrq.No))
        MinFricDynamic = RangeInsideParaValue(LS_vfTrq.Assortment, LS_vfTrq.No,
                                                   MinFricDynamic)

        ' The step between entries is worked out before both bounds are snapped to multiples of
        ' 10/scale.
        Dim FricDistance As Double = (MinFricDynamic - FricStatic) / Glb0.GLB_FrictionCount
        Dim FricPlusTickValue As Double = 10.0 / GetScale(LS_vfTrq.Assortment, LS_vfTrq.No)
        FricStatic = (System.Math.Round(FricStatic / FricPlusTickValue, MidpointRounding.AwayFromZero)) * FricPlusTickValue
        MinFricDynamic = (System.Math.Round(MinFricDynamic / FricPlusTickValue, MidpointRounding.AwayFromZero)) * FricPlusTickValue


        fricList = New List(Of Integer)
        ' fricList gets GLB_FrictionCount+1 entries rising from the lower bound. Entries below the
        ' upper bound are snapped to the tick, and the rest become the upper bound. Example:
        ' bounds 20 and 100, count 4 and tick 10 give 20, 40, 60, 80, 100.
        For i = 0 To Glb0.GLB_FrictionCount
            Dim tempFric As Integer = CInt((FricStatic + (FricDistance * i)))
            If (tempFric < MinFricDynamic) Then
                fricList.Add((System.Math.Round(tempFric / FricPlusTickValue, MidpointRounding.AwayFromZero)) * FricPlusTickValue)
            Else
                fricList.Add(CInt(MinFricDynamic))
            End If

        Next

        ' LS_vfTrq itself is set to 0, and the candidate values are kept in fricList.
        LS_vfTrq.Value = 0
        ' VibValueList is not empty here because it grows with FricStaticList. Its mean, rounded
        ' half away from zero, is scaled and clamped into LS_ulTrq.
        VibValue = VibValueList(0)

        For i = 1 To VibValueList.Count - 1
            VibValue = VibValue + VibValueList(i)
        Next i
        VibValue = Math.Round(VibValue / VibValueList.Count, MidpointRounding.AwayFromZero)
        VibValue = GetTruthValue(VibValue, GetScale(LS_ulTrq.Assortment, LS_ulTrq.No))

        LS_ulTrq.Value = RangeInsideParaValue(LS_ulTrq.Assortment, LS_ulTrq.No,
                                                   VibValue)
        Ret = True
Finish:
        Return Ret
    End Function

#Region "Step3"
    Private Sub RealtimeRecvFitGain_Step3()
        Dim status As FG.Status

        ' FirstWait is reached after a first pass reported DOWN and waited 3000. This branch
        ' starts the next pass: it copies the input into Step3Input and prepares the rigidity
        ' parameters and FIR filter. If the range check passes, the first Execute runs and another
        ' cycle is reserved after T_ALL.
        If (Step3Select = Step3Measure.FirstWait) Then
            Step3Select = Step3Measure.Second
            Step3Input.Copy(NowInput)

            Call fg_result.StartRigidityParameter()
            Call SetFirFilter()

            If ExeFlg = True Then
                MeasuringTime_Log(MeasuringTimeMode.Start)

                If (CheckRangeOk(False) = True) Then
                    SetRigidityAndMode(fg_result.at_rigidity, fg_result.at_mode, fg_result.at_response)
                    Call fg_result.Execute(status)
                    Me.m_ReverseWaitCount = Me.NowInput.T_ALL
                    Me.trd_InReserveCommand = trdReserveCommand.MesInertia
                    Exit Sub
                Else
                    ' When the range check fails, the start box is unchecked. RealtimeRecvFlg is
                    ' raised only when GetArea_Start is False.
                    chkStep3_Start.Checked = False
                    If (GetArea_Start = True) Then
                        Exit Sub
                    End If
                    RealtimeRecvFlg = True
                    Exit Sub
                End If
            End If
        End If

        ' With ExeFlg False, the branch above falls through to Holding below.
        If ExeFlg = True Then
            ' Execute returns True once the current pass has finished, and status then holds its
            ' outcome.
            If (fg_result.Execute(status) = True) Then
                '測定完了した
                '再測定？
                '一回異常を発生している場合はここでSTEP3終了
                If (Step3Select = Step3Measure.First AndAlso (Not fg_result_2nd Is Nothing)) Then

                    ' After the first pass, if a second result object exists, fg_result switches
                    ' to it and it is started with Step3Search. A DOWN outcome waits 3000 and goes
                    ' through FirstWait, and any other outcome starts the second pass at once.
                    MeasuringTime_Log(MeasuringTimeMode.Finish)
                    '2つ目に移る
                    fg_result_2nd.StartRigidity(Step3Search)
                    fg_result = fg_result_2nd
                    If (status = FG.Status.DOWN) Then
                        ''剛性設定 に収まるデータがない場合は引き上げる
                        Step3Select = Step3Measure.FirstWait
                        m_ReverseWaitCount = 3000
                        m_ReserveCommand = ReserveCommand.Wait
                    Else
                        Step3Select = Step3Measure.Second
                        Step3Input.Copy(NowInput)

                        Call fg_result.StartRigidityParameter()
                        Call SetFirFilter()
                        MeasuringTime_Log(MeasuringTimeMode.Start)

                        If (CheckRangeOk(False) = True) Then
                            SetRigidityAndMode(fg_result.at_rigidity, fg_result.at_mode, fg_result.at_response)
                            Call fg_result.Execute(status)
                            Me.m_ReverseWaitCount = Me.NowInput.T_ALL
                            Me.trd_InReserveCommand = trdReserveCommand.MesInertia
                        Else
                            chkStep3_Start.Checked = False

                            If Not GetArea_Start Then
                                RealtimeRecvFlg = True
                            End If
                        End If
                    End If
                Else

                    ' After the second pass, the pass with the higher at_max_rigidity wins, and a
                    ' tie keeps the first pass.
                    If (Step3Select = Step3Measure.Second) Then
                        '最大剛性から判断する
                        If (fg_result_1st.at_max_rigidity >= fg_result_2nd.at_max_rigidity) Then
                            '1回目
                            Step3SelectResult = Step3Measure.First
                            fg_result = fg_result_1st
                        Else
                            Step3SelectResult = Step3Measure.Second
                            fg_result = fg_result_2nd
                        End If

                    End If

                    ' Step3 ends here. ExeFlg is cleared so later calls only hold the result, and
                    ' RealtimeRecvFlg is raised.
                    Step3EndFlg = True
                    MeasuringTime_Log(MeasuringTimeMode.Finish)
                    ExeFlg = False
                    RealtimeRecvFlg = True
                End If
            Else
                '測定中
                NowInput.T_ALL = fg_result.next_mestime
                m_ReverseWaitCount = Me.NowInput.T_ALL
                trd_InReserveCommand = trdReserveCommand.MesInertia
            End If
        Else
            '測定していない
            Call fg_result.Holding()
            ' With no active measurement, the result object is told to hold and the flag is
            ' raised.
            RealtimeRecvFlg = True
        End If
    End Sub

#End Region

End Class
End Namespace

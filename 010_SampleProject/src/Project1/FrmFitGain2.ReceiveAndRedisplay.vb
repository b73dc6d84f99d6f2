' Drives the fit-gain tuning form's per-step measurement cycle and its redisplay. The realtime
' receive handlers for step 4 and step 5 advance the friction and response searches. After each
' result they either schedule the next measurement, wait, or end reception by setting
' RealtimeRecvFlg. The ReDisp routines then read the same result objects (fg_result,
' fg_result_fric, fg_result_md, fg_result_chk) and refresh grids, labels, progress and status
' text. Shared fields such as Step4Select, ExeFlg, NowInput, m_ReverseWaitCount and the choice
' lists carry state between these handlers, so a handler's effect depends on what earlier calls
' left in them.
Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Math
Imports Gantry
Imports MotorAutoSetup
Imports Talrorio.BlockEditor
Imports MotorAutoSetup.MTR_SET.STEPCHECK

Namespace Project1

Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Step 4 state machine for one received result. FricWait restarts the response search at
    ''' First. Friction runs fg_result_fric until it finishes and then switches to the response
    ''' search; any other state runs fg_result_md and collects ranked candidates. Each path ends in
    ''' exactly one outcome: a wait (m_ReserveCommand = Wait), a scheduled measurement
    ''' (m_ReverseWaitCount plus trd_InReserveCommand = MesInertia), or RealtimeRecvFlg = True.
    ''' </summary>
    Private Sub RealtimeRecvFitGain_Step4()
        Dim ret As FG.Status

        ' A FricWait state is left by a DOWN result on the Inside path below, so the response
        ' search starts here on the next received result instead of in the friction branch.
        If Step4Select = Step4Measure.FricWait Then
            Step4Select = Step4Measure.First

            ' Snapshot of the current input taken before the response parameters are started and
            ' sent, so step 4 keeps the input it began with.
            Step4Input.Copy(NowInput)

            fg_result_md.StartResponseParameter(True)
            SendStep2Result()
            SetFirFilter()

            If ExeFlg = True Then
                MeasuringTime_Log(MeasuringTimeMode.Start)
                ' When the range check fails, the start checkbox is cleared and reception ends,
                ' unless GetArea_Start is set, in which case the handler returns without setting
                ' RealtimeRecvFlg.
                If CheckRangeOk(False) = True Then
                    SetRigidityAndMode(fg_result_md.at_rigidity, fg_result_md.at_mode, fg_result_md.at_response)
                    fg_result_md.Execute(ret)
                    ' The wait count is the total measurement time of the current input, so the
                    ' next MesInertia command fires after one full measurement period.
                    m_ReverseWaitCount = NowInput.T_ALL
                    trd_InReserveCommand = trdReserveCommand.MesInertia
                    Exit Sub
                Else
                    chkStep4_Start.Checked = False
                    If GetArea_Start = True Then Exit Sub
                    RealtimeRecvFlg = True
                    Exit Sub
                End If
            End If
        End If
        ' With ExeFlg cleared, the md search is only held (else branch) and reception ends.
        If ExeFlg = True Then
            Select Case (Step4Select)
                Case Step4Measure.Friction
                    ' Execute returning True means the friction search is complete. Its results
                    ' are then turned into the vfTrq setting before the response search starts.
                    If fg_result_fric.Execute(ret) = True Then
                        SetLoadCharacteristic_vfTrq()
                        MeasuringTime_Log(MeasuringTimeMode.Finish)
                        fg_result_md.StartResponse(mdList, txtGousei_Value)

                        ' On the Inside path a DOWN status delays the switch: the state becomes
                        ' FricWait and a wait of 3000 counts is queued. The block at the top of
                        ' this method then performs the switch on a later call.
                        If Step4ActSelect = Step4ActSelectType.Inside Then
                            If ret = FG.Status.DOWN Then
                                Step4Select = Step4Measure.FricWait
                                m_ReverseWaitCount = 3000
                                m_ReserveCommand = ReserveCommand.Wait
                                Exit Sub
                            End If
                        End If

                        ' Same start sequence as the FricWait block above, except the Inside/other
                        ' choice decides whether a measurement is scheduled or reception ends.
                        Step4Select = Step4Measure.First
                        Step4Input.Copy(NowInput)
                        fg_result_md.StartResponseParameter(True)
                        SendStep2Result()
                        SetFirFilter()

                        MeasuringTime_Log(MeasuringTimeMode.Start)

                        If CheckRangeOk(False) = True Then
                            SetRigidityAndMode(fg_result_md.at_rigidity, fg_result_md.at_mode, fg_result_md.at_response)
                            fg_result_md.Execute(ret)
                            If Step4ActSelect = Step4ActSelectType.Inside Then
                                m_ReverseWaitCount = NowInput.T_ALL
                                trd_InReserveCommand = trdReserveCommand.MesInertia
                                Exit Sub
                            Else
                                RealtimeRecvFlg = True
                                Exit Sub
                            End If
                        Else
                            chkStep4_Start.Checked = False
                            If GetArea_Start = True Then Exit Sub
                            RealtimeRecvFlg = True
                            Exit Sub
                        End If
                    Else
                        ' Friction search not finished. Inside: a DOWN waits 3000 counts,
                        ' otherwise the next measurement time is taken from fg_result_fric and
                        ' scheduled. Other paths: a DOWN result is executed once more before
                        ' reception ends.
                        If Step4ActSelect = Step4ActSelectType.Inside Then
                            If ret = FG.Status.DOWN Then
                                m_ReverseWaitCount = 3000
                                m_ReserveCommand = ReserveCommand.Wait
                                Exit Sub
                            Else
                                ' next_mestime overwrites NowInput.T_ALL, so later code that reads
                                ' T_ALL sees the friction search's requested time, not the
                                ' original input's.
                                NowInput.T_ALL = fg_result_fric.next_mestime
                                m_ReverseWaitCount = NowInput.T_ALL
                                trd_InReserveCommand = trdReserveCommand.MesInertia
                                Exit Sub
                            End If
                        Else
                            If ret = FG.Status.DOWN Then
                                fg_result_fric.Execute(ret)
                            End If
                            RealtimeRecvFlg = True
                            Exit Sub
                        End If
                    End If
                Case Else
                    Dim ret_bln As Boolean
                    ret_bln = fg_result_md.Execute(ret)

                    Dim recomm_data As New List(Of Double)

                    ' d_sel is reset to 0 and passed as the selection index, the same argument
                    ' position the step 5 rebuild fills with Step5SelIndex.
                    d_sel = 0
                    ' Each md result that yields recommendation data becomes a candidate.
                    ' fg_choice_md is re-sorted after every addition, so its order is always by
                    ' SortRecommData.
                    If SetRecommData(fg_result_md.at_data, recomm_data, Nothing, d_sel) = True Then
                        fg_choice_md.Add(New fgdata(fg_result_md.at_data.at_rigidity, _
                            fg_result_md.at_data.at_mode, fg_result_md.at_res_pattern, fg_result_md.at_response, recomm_data))
                        fg_choice_md.Sort(AddressOf SortRecommData)
                    End If

                    ' The search ends either because Execute reports completion, or because the
                    ' end mode is HasChoice and at least one candidate exists. In the second case
                    ' fg_result_md.Finish is called first. Step4EndFlg = False in that test makes
                    ' the HasChoice stop happen at most once.
                    If ret_bln = True Then
                        Step4EndFlg = True
                        MeasuringTime_Log(MeasuringTimeMode.Finish)
                        ExeFlg = False
                        RealtimeRecvFlg = True
                        Exit Sub

                    ElseIf Step4EndCondition = Glb0.Step4EndMode.HasChoice AndAlso _
                        Step4EndFlg = False AndAlso fg_choice_md.Count > 0 Then
                        fg_result_md.Finish()
                        Step4EndFlg = True
                        MeasuringTime_Log(MeasuringTimeMode.Finish)
                        ExeFlg = False
                        RealtimeRecvFlg = True
                        Exit Sub
                    End If

                    ' Not finished: same wait/schedule/end pattern as the friction branch, using
                    ' fg_result_md's next measurement time.
                    If Step4ActSelect = Step4ActSelectType.Inside Then
                        If ret = FG.Status.DOWN Then
                            m_ReverseWaitCount = 3000
                            m_ReserveCommand = ReserveCommand.Wait
                            Exit Sub
                        Else
                            NowInput.T_ALL = fg_result_md.next_mestime
                            m_ReverseWaitCount = NowInput.T_ALL
                            trd_InReserveCommand = trdReserveCommand.MesInertia
                            Exit Sub
                        End If
                    Else
                        If ret = FG.Status.DOWN Then
                            fg_result_md.Execute(ret)
                        End If
                        RealtimeRecvFlg = True
                        Exit Sub
                    End If
            End Select
        Else
            fg_result_md.Holding()
            RealtimeRecvFlg = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the notch parameter list for one rigidity, applies the depth margin to depth entries,
    ''' and borrows unchanged notch triples from rigidity + 1. It then writes the values into
    ''' GLB_user_data and sends them. With fg_result Nothing, nothing is sent.
    ''' </summary>
    Public Sub Send_NotchData(ByVal rigidity As Integer)

        Dim notch_para As New Glb0.Para
        Dim set_para As New List(Of Glb0.Para)

        If fg_result Is Nothing = True Then
        Else
            Dim notch_data() As Integer
            ' The notch array is cloned so the margin and substitution edits below do not change
            ' the array GetNotch returned.
            notch_data = DirectCast(fg_result.GetNotch(rigidity).Clone, Integer())

            ' Only parameters flagged recv are listed, and the order in set_para gives the
            ' position in notch_data read for each one: entry k gets notch_data(k).
            For i As Integer = 0 To Glb0.GLB_FitGain2ParameterCount - 1
                If Glb0.GLB_FitGain2Parameter(i).recv = True Then
                    Select Case (Glb0.GLB_FitGain2Parameter(i).Kind)
                        Case "NF", "NW"
                            notch_para.assortment = Glb0.GLB_FitGain2Parameter(i).assortment
                            notch_para.no = Glb0.GLB_FitGain2Parameter(i).no
                            set_para.Add(notch_para)
                        Case "ND"
                            notch_para.assortment = Glb0.GLB_FitGain2Parameter(i).assortment
                            notch_para.no = Glb0.GLB_FitGain2Parameter(i).no
                            set_para.Add(notch_para)

                            ' d_index is the notch_data position of the ND entry just added.
                            Dim d_index As Integer = set_para.Count - 1

                            ' Zero and negative depths are left as they are, because Log10 needs a
                            ' positive argument.
                            If notch_data(d_index) > 0 Then

                                ' The depth is converted to dB (value/100), the margin is
                                ' subtracted in dB, and it is converted back and floored. Example:
                                ' 50 gives 20*log10(0.5) = -6.02 dB; with a margin of 3 that is
                                ' -9.02 dB, then 0.3548*100 = 35.48, floored to 35. Step 5 uses
                                ' Step5DepthMargin, the other steps GLB_FitGainDepthMargin.
                                If Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.Step5 Then
                                    notch_data(d_index) = _
                                     Math.Floor((10 ^ ((20 * Math.Log10((notch_data(d_index) / 100)) - _
                                     Step5DepthMargin) / 20)) * 100)
                                Else
                                    notch_data(d_index) = _
                                        Math.Floor((10 ^ ((20 * Math.Log10((notch_data(d_index) / 100)) - _
                                        Glb0.GLB_FitGainDepthMargin) / 20)) * 100)
                                End If

                            End If
                    End Select
                End If
            Next

            ' notch_data is walked as triples. A triple identical to the one from GetNotch(-1) is
            ' replaced by the rigidity + 1 triple, but only when that triple differs from the -1
            ' one. The comparison uses the values after the margin edits above.
            Dim pre_notch_data() As Integer = fg_result.GetNotch(-1)
            Dim next_notch_data() As Integer = fg_result.GetNotch(rigidity + 1)

            For i As Integer = 0 To notch_data.Length \ 3 - 1
                Dim index As Integer = i * 3
                If notch_data(index) = pre_notch_data(index) AndAlso _
                      notch_data(index + 1) = pre_notch_data(index + 1) AndAlso _
                      notch_data(index + 2) = pre_notch_data(index + 2) Then
                    If next_notch_data(index) <> pre_notch_data(index) OrElse _
                       next_notch_data(index + 1) <> pre_notch_data(index + 1) OrElse _
                       next_notch_data(index + 2) <> pre_notch_data(index + 2) Then
                        notch_data(index) = next_notch_data(index)
                        notch_data(index + 1) = next_notch_data(index + 1)
                        notch_data(index + 2) = next_notch_data(index + 2)
                    End If
                End If
            Next

            ' Each assignment is tried separately, so a failing entry is skipped and the rest are
            ' still stored. The whole list is sent even when some stores failed.
            For i As Integer = 0 To set_para.Count - 1
                Try
                    Glb0.GLB_user_data(set_para(i).assortment, set_para(i).no) = notch_data(i)
                Catch ex As Exception
                End Try
            Next
            MSDA_cmd.MSDA_SendUserPara(set_para.ToArray)
        End If
    End Sub

    ''' <summary>
    ''' Turns finished friction results into the vfTrq load-characteristic setting. at_list(i) is
    ''' paired with fricList(i) by index. Results accepted by GetRecommData are sorted, and the best
    ''' one's vfTrq is looked up in fricList.
    ''' </summary>
    Private Sub SetLoadCharacteristic_vfTrq()
        Dim dattmp As Double
        Dim delta As Double
        Try
            fricChoice = New List(Of fricdata)

            For i As Integer = 0 To fg_result_fric.at_list.Count - 1
                If GetRecommData(fg_result_fric.at_list(i), STEP45_3_ERROR.VfTrq, dattmp, 0) = True Then
                    fricChoice.Add(New fricdata(fricList(i), dattmp))
                End If
            Next

            ' No accepted result leaves fricChoice Nothing and LS_vfTrq unchanged. Any exception
            ' also leaves fricChoice Nothing.
            If fricChoice.Count <= 0 Then
                fricChoice = Nothing
            Else
                fricChoice.Sort(AddressOf SortFricData)

                delta = fricChoice(0).vfTrq

                Dim beforeVal As Integer = 0
                ' The search runs from the end down to index 1 and takes the entry before the
                ' match. Example: fricList {0,10,20,30} with best vfTrq 20 matches j = 2, so
                ' LS_vfTrq gets 10. No match, or a match only at index 0, keeps beforeVal 0 and
                ' uses fricList(0).
                For j As Integer = fricList.Count - 1 To 1 Step -1
                    If fricList(j) = delta Then
                        beforeVal = j - 1
                        Exit For
                    End If
                Next
                LS_vfTrq.Value = fricList(beforeVal)
            End If
        Catch ex As Exception
            fricChoice = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Step 5 check cycle: fg_result_chk runs until Execute reports completion, then the step ends.
    ''' Otherwise the Inside path schedules the next measurement from next_mestime and other paths
    ''' end reception. With ExeFlg cleared, the check is held with GetATCustom(True).
    ''' </summary>
    Private Sub RealtimeRecvFitGain_Step5()
        Dim ret As FG.Status

        If ExeFlg = True Then
            If fg_result_chk.Execute(ret) = True Then
                Step5EndFlg = True
                MeasuringTime_Log(MeasuringTimeMode.Finish)
                ExeFlg = False
                RealtimeRecvFlg = True
                Exit Sub
            Else
                If Step4ActSelect = Step4ActSelectType.Inside Then
                    NowInput.T_ALL = fg_result_chk.next_mestime
                    m_ReverseWaitCount = NowInput.T_ALL
                    trd_InReserveCommand = trdReserveCommand.MesInertia
                    Exit Sub
                Else
                    RealtimeRecvFlg = True
                    Exit Sub
                End If
            End If
        Else
            fg_result_chk.Holding(GetATCustom(True))
            RealtimeRecvFlg = True
        End If
    End Sub

    ''' <summary>
    ''' StopFlg guards against re-entry: a call made while a redisplay is running does nothing.
    ''' RedispFlg stays False during the update and is set True afterwards for every step except
    ''' Step2.
    ''' </summary>
    Private Sub ReDispFitGain()
        If StopFlg = False Then
            StopFlg = True
            RedispFlg = False
            Select Case (Glb0.GLB_FG_StepCondition)
                Case Glb0.FG_StepCondition.Step2
                    DispInertiaUpdate()

                Case Glb0.FG_StepCondition.Step3
                    If ExeFlg = True Then
                        ReDispFitGain_Step3()
                    Else
                        ' After execution stops, a still-checked start box gets one final
                        ' redisplay and is then unchecked. Tag is set to False before Checked
                        ' changes.
                        If chkStep3_Start.Checked = True Then
                            ReDispFitGain_Step3()
                            chkStep3_Start.Tag = False
                            chkStep3_Start.Checked = False
                        End If
                    End If

                Case Glb0.FG_StepCondition.Step4
                    If ExeFlg = True Then
                        ReDispFitGain_Step4(False)
                    Else
                        If chkStep4_Start.Checked = True Then
                            ReDispFitGain_Step4(False)
                            chkStep4_Start.Tag = False
                            chkStep4_Start.Checked = False
                        End If
                    End If

                Case Glb0.FG_StepCondition.Step5
                    If ExeFlg = True Then
                        ReDispFitGain_Step5Check(False)
                    Else
                        If chkStep5_Start.Checked = True Then
                            ReDispFitGain_Step5Check(False)
                            chkStep5_Start.Tag = False
                            chkStep5_Start.Checked = False
                        End If
                    End If
            End Select
            If Glb0.GLB_FG_StepCondition <> Glb0.FG_StepCondition.Step2 Then
                RedispFlg = True
            End If
            StopFlg = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the status line for a result and passes it to working. Static ez keeps the last built
    ''' text across calls, so an empty status with trial_times above 0 repeats the previous message.
    ''' </summary>
    Private Sub ReDispFitGain_Status(ByVal state As FG.Status, ByRef fgdata As FitGainChk2)
        Static ez As String = ""
        ' at_data(0) is read as the trial count. A negative count shows nothing at all.
        Dim trial_times As Integer = fgdata.at_data(0)
        Dim scl As Double
        scl = GetScale(Glb0.GLB_FitGain2Step1(8).assortment, Glb0.GLB_FitGain2Step1(8).no)

        '----------------------------------------------------

        Dim sb As New StringBuilder
        sb.Length = 0
        Select Case state
            Case FG.Status.NONE
                ' NONE shows the ready text only before the first trial; for later trials sb stays
                ' empty and the stored ez is reused.
                If trial_times = 0 Then
                    sb.Append(rm.GetString("FrmFitGain_Working_Ready"))
                End If
            Case FG.Status.OK, FG.Status.UP
                sb.Append(rm.GetString("FrmFitGain2_chkStart_End_Title"))
            Case FG.Status.DOWN
                sb.Append(rm.GetString("FrmFitGain_dgvFitGainMap_DOWN"))
            Case FG.Status.DOING
                sb.Append(Glb0.GLB_FitGainStep2(state).Status)
                sb.Append(trial_times)
            Case Else
                ' Other states index GLB_FitGainStep2 directly when within its count, and fall
                ' back to the error string otherwise.
                If Glb0.GLB_FitGainStep2Count > state Then
                    sb.Append(Glb0.GLB_FitGainStep2(state).Status)
                Else
                    sb.Append(rm.GetString("StrError"))
                End If
        End Select
        If trial_times >= 0 Then
            If sb.Length > 0 Then
                ' The friction search shows rigidity and progress as measured/total, for example
                ' "=5,3/10". The other searches show rigidity and the response scaled by the index
                ' 8 Step1 parameter's scale.
                If Step4Select = Step4Measure.Friction Then
                    sb.Append(" (")
                    sb.Append(rm.GetString("FrmFitGain_Chart1_AxisX_Title"))
                    sb.Append("=")
                    sb.Append(fgdata.at_rigidity)
                    sb.Append(",")
                    sb.Append(fg_result_fric.at_list.Count)
                    sb.Append("/")
                    sb.Append(fricList.Count)
                    sb.Append(")")
                Else
                    sb.Append(" (")
                    sb.Append(rm.GetString("FrmFitGain_Chart1_AxisX_Title"))
                    sb.Append("=")
                    sb.Append(fgdata.at_rigidity)
                    sb.Append(",")
                    sb.Append(rm.GetString("FrmFitGain2_dgvStep5_4_Name"))
                    sb.Append("=")
                    sb.Append(fgdata.at_response * scl)
                    sb.Append(")")

                End If
                ez = sb.ToString
                working(ez, False)
            ElseIf trial_times > 0 Then
                working(ez, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows step 2 inertia results. With init, or when MesResultCount is -1, the grid and labels
    ''' are cleared and the first five "LC" realtime parameters are bound, in order, to inertia,
    ''' ulTrq, dfTrqP, vfTrq and dfTrqN. Otherwise the latest measured result row is shown.
    ''' </summary>
    Private Sub DispInertiaUpdate(Optional ByVal init As Boolean = False)
        If init = True OrElse MesResultCount = -1 Then
            For i As Integer = 0 To Me.dgvStep2_Index.RowCount - 1
                Me.dgvStep2_Index.Rows(i).Cells(1).Value = ""
            Next
            lblStep2_Trq.Text = "-"
            lblStep2_Acc.Text = "1000"
            Dim index As Integer = 0
            For i As Integer = 0 To Glb0.GLB_RealtimeAutoTuningParameterCount - 1
                If Glb0.GLB_RealtimeAutoTuningParameter(i).Kind = "LC" Then
                    Select Case (index)
                        Case 0
                            LS_inertia.Assortment = Glb0.GLB_RealtimeAutoTuningParameter(i).Assortment
                            LS_inertia.No = Glb0.GLB_RealtimeAutoTuningParameter(i).No
                        Case 1
                            LS_ulTrq.Assortment = Glb0.GLB_RealtimeAutoTuningParameter(i).Assortment
                            LS_ulTrq.No = Glb0.GLB_RealtimeAutoTuningParameter(i).No
                        Case 2
                            LS_dfTrqP.Assortment = Glb0.GLB_RealtimeAutoTuningParameter(i).Assortment
                            LS_dfTrqP.No = Glb0.GLB_RealtimeAutoTuningParameter(i).No
                        Case 3
                            LS_vfTrq.Assortment = Glb0.GLB_RealtimeAutoTuningParameter(i).Assortment
                            LS_vfTrq.No = Glb0.GLB_RealtimeAutoTuningParameter(i).No
                        Case 4
                            LS_dfTrqN.Assortment = Glb0.GLB_RealtimeAutoTuningParameter(i).Assortment
                            LS_dfTrqN.No = Glb0.GLB_RealtimeAutoTuningParameter(i).No
                        ' Once five LC entries are bound, index stays at 5, so every later LC
                        ' entry is skipped.
                        Case Else
                            Continue For
                    End Select
                    index = index + 1
                End If
            Next
        Else
            ' Column 3 of each grid row holds the index into the result row and column 4 holds its
            ' format string.
            For i As Integer = 0 To Me.dgvStep2_Index.RowCount - 1
                Me.dgvStep2_Index.Rows(i).Cells(1).Value = _
                    Format(MesInertiaResult(MesResultCount)(CInt(Me.dgvStep2_Index.Rows(i).Cells(3).Value)), _
                    CStr(Me.dgvStep2_Index.Rows(i).Cells(4).Value))
            Next

            ' The torque label shows the larger magnitude of result elements 12 and 13, each with
            ' its own format. When they are equal, element 13 is shown.
            Dim trq_pls As Double = Math.Abs(MesInertiaResult(MesResultCount)(12))
            Dim trq_pls_f As String = Glb0.GLB_RealtimeAutoTuningCommandFormat(12).Format
            Dim trq_mns As Double = Math.Abs(MesInertiaResult(MesResultCount)(13))
            Dim trq_mns_f As String = Glb0.GLB_RealtimeAutoTuningCommandFormat(13).Format

            If trq_pls > trq_mns Then
                lblStep2_Trq.Text = Format(trq_pls, trq_pls_f)
            Else
                lblStep2_Trq.Text = Format(trq_mns, trq_mns_f)
            End If

            ' On later measurements the label shows m_Accel, which is only updated at the end of
            ' this method. So it shows the acceleration stored on the previous non-init call, not
            ' the current one.
            If RT_Mes_Count = 0 Then
                lblStep2_Acc.Text = NowInput.Acc
            Else
                lblStep2_Acc.Text = m_Accel
            End If

        End If

        If init = False Then
            m_Accel = NowInput.Acc
        End If

    End Sub

    ''' <summary>
    ''' Redisplays step 3: the rigidity/mode controls, the 2x3 adaptive notch grid, and either the
    ''' status line or the rigidity check that can end step 3.
    ''' </summary>
    Private Sub ReDispFitGain_Step3()
        Dim trial_times, rigidity_max As Integer
        Dim ret As FitGainChk2
        ret = fg_result.GetStatus(trial_times, rigidity_max)
        If ret Is Nothing = False Then
            txtGousei_Maximum = rigidity_max

            SetRigidityAndMode(fg_result.at_rigidity, fg_result.at_mode, fg_result.at_response)

            ' Row i, column j shows notch(i*3 + j - 1): row 0 shows elements 0 to 2 and row 1
            ' shows elements 3 to 5. The old cell value is compared before being overwritten, so
            ' changed cells get m_GouseiChangeStyle while executing. All styles are reset when not
            ' executing.
            For i As Integer = 0 To 1
                For j As Integer = 1 To 3
                    If ExeFlg = False OrElse dgvStep3_Adaptive.Rows(i).Cells(j).Value = ret.dataNotch.notch(i * 3 + j - 1) Then
                        dgvStep3_Adaptive.Rows(i).Cells(j).Style = Nothing
                    Else
                        dgvStep3_Adaptive.Rows(i).Cells(j).Style = m_GouseiChangeStyle
                    End If
                    dgvStep3_Adaptive.Rows(i).Cells(j).Value = ret.dataNotch.notch(i * 3 + j - 1)
                Next
            Next

            ' A trial value of 3 skips the status line and instead checks rigidity_max once while
            ' step 3 is not yet ended. Example: rigidity_max 10 and move_pattern rigidity 9 gives
            ' 8 < 9, so step 3 is ended, marked RgUnderFlg, unchecked, and a message is shown.
            If trial_times = 3 Then
                Dim flg As Boolean = False

                If Step3EndFlg = False Then
                    If (rigidity_max - 2) < move_pattern.at_rigidity Then
                        flg = True
                    End If
                End If

                If flg = True Then
                    RgUnderFlg = True
                    Step3EndFlg = True
                    chkStep3_Start.Tag = False
                    chkStep3_Start.Checked = False
                    MsgBox(rm.GetString("FrmFitGain_CmdFitGain_Reset_Msg"))
                End If
            Else
                ReDispFitGain_Status(CType(trial_times, FG.Status), ret)
            End If
        End If
    End Sub

    ''' <summary>
    ''' initf clears the step 4 grid and Step4EndFlg. Otherwise the display is read from the
    ''' friction or md executor, chosen by Step4Select.
    ''' </summary>
    Private Sub ReDispFitGain_Step4(ByVal initf As Boolean)
        If initf = True Then
            For i As Integer = 0 To Me.dgvStep4_Index.RowCount - 1
                Me.dgvStep4_Index.Rows(i).Cells(1).Value = ""
            Next
            Step4EndFlg = False
        Else
            Dim trial_times, rigidity As Integer
            Dim ret As FitGainChk2
            Dim rchk As FitGainExe2

            If Step4Select = Step4Measure.Friction Then
                rchk = fg_result_fric
            Else
                rchk = fg_result_md
            End If

            ret = rchk.GetStatus(trial_times, rigidity)

            If ret Is Nothing = False Then
                SetRigidityAndMode(rchk.at_rigidity, rchk.at_mode, rchk.at_response)

                ' Grid values are filled only after at least one trial. Column 3 is the at_data
                ' index, column 5 the scale and column 4 the format.
                If ret.at_data(0) > 0 Then
                    For i As Integer = 0 To Me.dgvStep4_Index.RowCount - 1
                        Me.dgvStep4_Index.Rows(i).Cells(1).Value = _
                    Format(GetScalingValue(ret.at_data(CInt(Me.dgvStep4_Index.Rows(i).Cells(3).Value)), _
                    CDbl(Me.dgvStep4_Index.Rows(i).Cells(5).Value)), CStr(Me.dgvStep4_Index.Rows(i).Cells(4).Value))
                    Next
                End If

                ReDispFitGain_Status(CType(trial_times, FG.Status), ret)
                ReDispFitGain_StatusBar(ret)
                lblStep4_VibHz_Value.Text = Format(GetScalingValue(ret.at_data(21), _
                                    Glb0.GLB_RealtimeAutoTuningCommandFormat(21).Scale), Glb0.GLB_RealtimeAutoTuningCommandFormat(21).Format)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the step 4 progress bar from the count of finished results. In Friction search mode the
    ''' md progress also counts the friction results.
    ''' </summary>
    Private Sub ReDispFitGain_StatusBar(ByRef fgdata As FitGainChk2)
        Dim val As Integer
        ' The Maximum > 0 test keeps the percentage's divisor non-zero.
        If fgdata.at_data(0) >= 0 AndAlso _
            Me.pgbStep4_Status.Maximum > 0 Then
            If Step4Select = Step4Measure.Friction Then
                val = fg_result_fric.at_list.Count
            Else
                If Step4Search = Glb0.Step4SearchMode.Friction Then
                    val = fg_result_md.at_list.Count + fg_result_fric.at_list.Count
                Else
                    val = fg_result_md.at_list.Count
                End If
            End If
            If val > Me.pgbStep4_Status.Maximum Then
                val = Me.pgbStep4_Status.Maximum
            End If
            ' While executing, one is subtracted and then clamped at 0. Example: 8 results,
            ' Maximum 20, running gives 7, shown as Truncate(35.0) = "35%".
            If ExeFlg = True Then
                val = val - 1
            End If
            If val < 0 Then
                val = 0
            End If
            Me.pgbStep4_Status.Value = val
            lblStep4_Status.Text = CInt(Math.Truncate((CDbl(val) / CDbl(Me.pgbStep4_Status.Maximum)) * 100)).ToString & "%"
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the candidate list for the last step 5 slot when it is selected, then redraws
    ''' dgvStep5. It keeps at most one selected row, selects a row if none is, and enables or
    ''' disables the next/option buttons. With sendf the selection is also sent.
    ''' </summary>
    Private Sub ReDispFitGain_Step5(ByVal sendf As Boolean)


        If fg_result_md Is Nothing = False Then

            Dim scl As Double

            Dim selectnow As Integer = -1
            scl = GetScale(Glb0.GLB_FitGain2Step1(8).assortment, Glb0.GLB_FitGain2Step1(8).no)
            Try
                Select Case Me.Step5SelIndex ' select now data
                    ' Only the last slot is recomputed. When the list is full, that slot's entry
                    ' and its condition are removed first. The new entries are then appended, so
                    ' they land back at the same position.
                    Case Glb0.GLB_FitGain2Step5Count - 1
                        Dim recomm_data As New List(Of Double)
                        Dim regain_data As New List(Of Double)
                        Dim select_t As New List(Of fgdata)

                        If fg_choice_md_List.Count = Glb0.GLB_FitGain2Step5Count Then
                            fg_choice_md_List.RemoveAt(Step5SelIndex)
                            fg_choice_ExtCond.RemoveAt(Step5SelIndex)
                        End If

                        fg_choice_ExtCond.Add(SetExtCondition)

                        ' Every md result is scored for this slot. A result whose scoring throws
                        ' is skipped. The two work lists are cleared after each result, whether it
                        ' was accepted or not.
                        For Each fgtmp As FitGainChk2 In fg_result_md.at_list
                            Try
                                If SetRecommData(fgtmp, recomm_data, regain_data, Step5SelIndex) = True Then
                                    select_t.Add(New fgdata(fgtmp.at_rigidity, fgtmp.at_mode, fgtmp.at_res_pattern, fgtmp.at_response, recomm_data, regain_data))
                                End If
                            Catch ex As Exception
                            Finally
                                recomm_data.Clear()
                                regain_data.Clear()
                            End Try
                        Next
                        d_sel = Me.Step5SelIndex
                        select_t.Sort(AddressOf SortRecommData)
                        fg_choice_md_List.Add(select_t)
                End Select
                Dim newheaderstyle As New DataGridViewCellStyle
                newheaderstyle.BackColor = SystemColors.Control
                newheaderstyle.ForeColor = SystemColors.ControlText
                newheaderstyle.SelectionBackColor = SystemColors.Control
                newheaderstyle.SelectionForeColor = SystemColors.ControlText
                newheaderstyle.Font = Me.m_HeaderFont

                With Me.dgvStep5
                    .ColumnHeadersDefaultCellStyle = newheaderstyle

                    Dim fromindex As Integer = .Columns("dgvCIndex1").Index
                    Dim toindex As Integer = .ColumnCount - 1
                    Dim roflg As Boolean

                    ' selectnow is set in Finally from the first checked row. From then on every
                    ' later row is unchecked and made editable, so at most one selection survives.
                    For i As Integer = 0 To .RowCount - 1
                        Try
                            If selectnow >= 0 Then
                                .Rows(i).Cells("dgvCSelect").Value = False
                                roflg = False
                            Else
                                ' A checked row becomes read-only, so the current choice cannot be
                                ' unchecked directly in the grid.
                                roflg = CBool(.Rows(i).Cells("dgvCSelect").Value)
                            End If
                            .Rows(i).Cells("dgvCSelect").ReadOnly = roflg
                            ' Rows with a candidate list show that list's top entry (index 0).
                            ' Rows beyond the lists are filled by Step5ManualSettingDisp.
                            If i < fg_choice_md_List.Count Then

                                .Rows(i).Cells("dgvCRigidity").Value = fg_choice_md_List(i)(0).Rigidity
                                .Rows(i).Cells("dgvCMode").Value = fg_choice_md_List(i)(0).Mode
                                .Rows(i).Cells("dgvCPattern").Value = fg_choice_md_List(i)(0).Response * scl
                                For j As Integer = fromindex To toindex
                                    Try
                                        ' NaN values and values that fail to format are shown
                                        ' blank. The column offset from dgvCIndex1 indexes both
                                        ' Data2 and dgvStep5_Index_format.
                                        If Double.IsNaN(fg_choice_md_List(i)(0).Data2(j - fromindex)) Then
                                            .Rows(i).Cells(j).Value = ""
                                        Else
                                            .Rows(i).Cells(j).Value = _
                                                Format(fg_choice_md_List(i)(0).Data2(j - fromindex), dgvStep5_Index_format(j - fromindex))
                                        End If
                                    Catch ex As Exception
                                        .Rows(i).Cells(j).Value = ""
                                    End Try
                                Next
                            Else
                                Step5ManualSettingDisp(i)
                            End If

                        Catch ex As Exception
                            ' Any failure for a row, such as an empty candidate list, blanks it
                            ' from the rigidity column on and makes it unselectable.
                            .Rows(i).Cells("dgvCSelect").Value = False
                            .Rows(i).Cells("dgvCSelect").ReadOnly = True
                            For j As Integer = .Columns("dgvCRigidity").Index To toindex
                                .Rows(i).Cells(j).Value = ""
                            Next
                        Finally
                            If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                                selectnow = i
                            End If
                        End Try
                    Next
                End With

                Me.ReDispFitGain_Step5Check(True)
                SetText_TrialSetting()


            Catch ex As Exception
            Finally


                ' When no row is selected, the first row whose checkbox is editable is checked and
                ' locked. The IsDisposed test can leave it checked but editable.
                If selectnow < 0 Then ' select now
                    For i As Integer = 0 To Me.dgvStep5.RowCount - 1
                        If Me.dgvStep5.Rows(i).Cells("dgvCSelect").ReadOnly = False Then
                            Me.dgvStep5.Rows(i).Cells("dgvCSelect").Value = True
                            If Me.IsDisposed Then
                                Exit For
                            End If
                            Me.dgvStep5.Rows(i).Cells("dgvCSelect").ReadOnly = True
                            selectnow = i
                            Exit For
                        End If
                    Next
                End If

                ' The choice is only usable when a row is selected and step 4 has ended. Otherwise
                ' the option button is disabled, and in Step5 the next button is too.
                If selectnow < 0 Or Step4EndFlg = False Then ' next set.
                    Me.btnStep5_Option.Enabled = False

                    If Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.Step5 Then
                        Me.BtnStepNext.Enabled = False
                    End If
                Else

                    If sendf = True Then
                        Me.Step5_Send_Click_Sub(True) ' send now.
                    End If

                    If Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.Step5 Then
                        Me.BtnStepNext.Enabled = True
                    End If
                End If


            End Try

        End If
    End Sub

End Class

End Namespace

' Runs the step-by-step gain-fitting wizard. The Back and Next handlers move GLB_FG_StepCondition
' between Step1 and Step5 through Disp_Button. Going forward, they build each next step's
' measurement objects and input record, but only while that step's end flag is False. The Step1
' combo handlers load presets into shared fields that later steps read: counts, torque limits,
' filter times, initial inertia and rigidity, and adaptive codes. The Step2 check box starts,
' resumes and stops the oscillation runs that fill InputListStep2. SetStep3ActSettings,
' SetStep4ActSettings and SetStep5ActSettings form a chain: each copies the previous step's input
' record into NowInput, adjusts it and stores it, so they must run in step order.
Imports Lorvolin.MSDA

Namespace Project1
Partial Friend Class FrmFitGain2
	Inherits System.Windows.Forms.Form

#Region "共通メソッド"

#Region "コントロールの有効・無効切替"
	''' <summary>
	''' Turns all step panels, grids and Step5 buttons on or off together. The navigation buttons
	''' are gated further: in Step3 and Step4, Next is enabled only when that step's end flag is
	''' set. In Step4, Back is enabled only for the inside action; with the outside action it stays
	''' disabled even when state is True.
	''' </summary>
	Private Sub DispChangeButton(ByVal state As Boolean)

		tlpStep2_Setting.Enabled = state
		tlpStep2_Measure.Enabled = state
		tlpStep3_Count.Enabled = state
		gbxStep4_SelectCommand.Enabled = state
		tlpStep4_Setting.Enabled = state
		tlpStep4_Count.Enabled = state
		dgvStep5.Enabled = state
		dgvStep5_Manual.Enabled = state
		dgvStep5_Index.Enabled = state
		btnStep5_Save.Enabled = state
		btnStep5_Send.Enabled = state
		btnStep5_Option.Enabled = state
		tlpStep5_Count.Enabled = state

		Select Case GLB_FG_StepCondition
			Case FG_StepCondition.Step3
				BtnStepBack.Enabled = state
				BtnStepNext.Enabled = state And Step3EndFlg
			Case FG_StepCondition.Step4
				If Step4ActSelect = Step4ActSelectType.Inside Then
					BtnStepBack.Enabled = state
				Else
					BtnStepBack.Enabled = False
				End If
				BtnStepNext.Enabled = state And Step4EndFlg
			Case Else
				BtnStepBack.Enabled = state
				BtnStepNext.Enabled = state
		End Select

	End Sub
#End Region

#Region "次に戻るボタン"
	Private Sub BtnStepBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStepBack.Click

		Dim strTitle As String
		Dim FitMsg As String

		' StopFlg stays True while the handler runs and is cleared on every exit path, including
		' each cancel branch.
		StopFlg = True
		RedispFlg = False

		Step5ToStep4Flg = False

		FitMsg = rm.GetString("FrmFitGain_BtnStepBack_Caution")
		' The current step enum is turned into text here, so the message shows the step's numeric
		' value.
		FitMsg = Replace(FitMsg, "%STEPNO%", GLB_FG_StepCondition, , , CompareMethod.Binary)

		Select Case GLB_FG_StepCondition
			Case FG_StepCondition.Step2
				strTitle = "よろしいですか？"

				' Because Or is used, the dialog is always shown and the step condition is tested
				' after it closes. A step reset to None while the dialog was open also cancels.
				If UTY_Sure(FitMsg, strTitle) = False Or GLB_FG_StepCondition = FG_StepCondition.None Then StopFlg = False : Exit Sub

				chkStep2_Start.Tag = False

			Case FG_StepCondition.Step3

				strTitle = "よろしいですか？"
				If UTY_Sure(FitMsg, strTitle) = False Or GLB_FG_StepCondition = FG_StepCondition.None Then StopFlg = False : Exit Sub

				' Going back from Step3 first restores the initial rigidity, mode and response.
				SetRigidityAndMode(InitRigidity, InitMode, SelectResponse)

				chkStep3_Start.Tag = False
				RealtimeRecvFlg = False

				' If a Step2 measurement was ever started (its Tag marks this), NowInput goes back
				' to the last recorded Step2 input, and Step3 settings are later rebuilt from it.
				If chkStep2_Start.Tag = True AndAlso InputListStep2.Count > 0 Then
					NowInput = InputListStep2(InputListStep2.Count - 1)
				End If

			Case FG_StepCondition.Step4
				strTitle = "よろしいですか？"
				If UTY_Sure(FitMsg, strTitle) = False Or GLB_FG_StepCondition = FG_StepCondition.None Then StopFlg = False : Exit Sub

				' On leaving Step4, the action selection is forced back to inside.
				If Step4ActSelect = Step4ActSelectType.Outside Then
					rbStep4_Inside.Checked = True
				End If
				chkStep4_Start.Tag = False
				RealtimeRecvFlg = True

			' Step5 goes back without a confirmation dialog. Step5ToStep4Flg, which is cleared at
			' entry, is set only on this path.
			Case FG_StepCondition.Step5
				RecvParameter()
				chkStep5_Start.Tag = False
				RealtimeRecvFlg = True
				Step5ToStep4Flg = True
		End Select
		' Step1 matches no Case, so from Step1 the handler goes straight here with the value one
		' below Step1.
		Disp_Button(GLB_FG_StepCondition - 1)

		StopFlg = False

	End Sub
#End Region

#Region "次へ進むボタン"
	''' <summary>
	''' For the current step, finishes it and prepares the next one. Rebuilding is skipped when the
	''' next step's end flag is already True, so results from a completed step survive when it is
	''' revisited. Leaving Step5 closes the form.
	''' </summary>
	Private Sub BtnStepNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStepNext.Click

		Dim strMessage As String
		Dim strTitle As String

		Dim stmp As String

		Dim i As Integer

		StopFlg = True
		RedispFlg = False

		Dim NowStep As FG_StepCondition = GLB_FG_StepCondition

		Select Case NowStep
			Case FG_StepCondition.Step1
				RealtimeRecvFlg = False
				' The Step5 communication level starts from the Step1 level. Rows 2 and 4 of the
				' index grid show both values.
				Step5ComLevel = Step1Level
				dgvStep5_Index.Rows(2).Cells(1).Value = Step1Level
				dgvStep5_Index.Rows(4).Cells(1).Value = Step5ComLevel

				Step2EndFlg = False

				' Builds the oscillation pattern from the Step1 INP and level plus the initial
				' rigidity and mode, then applies response pattern 0. The two-stage torque filter
				' is added only for HighRes search, and the pattern runs at once.
				move_pattern = New FitGainChk2(Step1INP, 255, InitRigidity, Step1Level, InitMode, 0, 1000, GetATCustom(False), True)
				move_pattern.SetResponsePattern(0, InitRigidity)

				If (Step4Search = Step4SearchMode.HighRes) Then
					move_pattern.SetTwpStageTorqueFilter(InitRigidity)
				End If
				move_pattern.Execute()

				DispInertiaUpdate(True)

				ControlPnlSelect(True)
				' The trial-setting comment joins the three Step1 combo texts, adding the
				' suppression label only when that box is enabled and checked. It is stored in
				' GLB_Comment(5, 0), and slots 1 to 19 are then cleared.
				stmp = rm.GetString("FrmFitGain2_SetTextTrialSetting_Title") & ":" & cobStep1_Search.SelectedItem.ToString()
				stmp = stmp & ", " & cobStep1_Mode.SelectedItem.ToString()
				stmp = stmp & ", " & cobStep1_Mach.SelectedItem.ToString()

				If cbxStep1_Suppresion.Enabled = True Then
					If cbxStep1_Suppresion.Checked = True Then
						stmp = stmp & ", " & cbxStep1_Suppresion.Text
						' While the suppression box is enabled, parameter (6, 10) is written
						' either way, with the 0x4000 bit set or cleared. Nothing is written when
						' the box is disabled.
						CngPmtVal(6, 10, Step1_Opt_Suppresion(True), GLB_user_data(6, 10))
					Else
						CngPmtVal(6, 10, Step1_Opt_Suppresion(False), GLB_user_data(6, 10))
					End If
				End If

				GLB_Comment(5, 0) = stmp
				For i = 1 To 19
					GLB_Comment(5, i) = ""
				Next

			Case FG_StepCondition.Step2
				' The first exit from Step2 asks for confirmation, showing Step3Input's
				' acceleration, time and velocity with units. The acceleration unit is the jog
				' unit followed by "/s]". Setting Step2EndFlg means later passes skip the dialog.
				If Step2EndFlg = False Then
					Dim FitMsg As String
					Dim FitTitle As String

					FitMsg = rm.GetString("FrmFitGain2_chkStep2_Start_InputActionCheck_Result")
					FitMsg = Replace(FitMsg, "%ACC%", Step3Input.Acc.ToString(), , , CompareMethod.Binary)
					FitMsg = Replace(FitMsg, "%ACC_UNIT%", GLB_TesJogSetting(0).Unit & "/s]", , , CompareMethod.Binary)
					FitMsg = Replace(FitMsg, "%TIME%", Step3Input.T_Acc.ToString(), , , CompareMethod.Binary)
					FitMsg = Replace(FitMsg, "%VEL%", Step3Input.V_max.ToString(), , , CompareMethod.Binary)
					FitMsg = Replace(FitMsg, "%VEL_UNIT%", GLB_TesJogSetting(0).Unit, , , CompareMethod.Binary)
					FitTitle = "よろしいですか？"
					If UTY_Sure(FitMsg, FitTitle) = False Or GLB_FG_StepCondition = FG_StepCondition.None Then StopFlg = False : Exit Sub

					Step2EndFlg = True

				End If

				' Real-time receiving is paused while the next step's objects are rebuilt and is
				' turned back on afterwards. Step3 and Step4 follow the same pattern.
				RealtimeRecvFlg = False
				If Step3EndFlg = False Then
					' Must run before the FitGainExe2 constructor, because it sets Step3Count and
					' Step3Input.T_ALL. The first-pass result takes its rigidity from the pattern
					' built in Step1.
					SetStep3ActSettings()
					Step3Select = Step3Measure.First
					fg_result_1st = New FitGainExe2(Step1INP, Step3Count, _
					move_pattern.at_rigidity, Step1Level, InitMode, Step3Adaptive(0), Step3Input.T_ALL, GetATCustom(False), True)
					fg_result_2nd = Nothing
					If (Step4Search = Step4SearchMode.HighRes) Then
						fg_result_1st.at_HighRes = True
					End If
					fg_result = fg_result_1st

					Limit_TAcc_Max = Step3Input.T_Acc

					fg_choice = New List(Of fgdata)
					fricChoice = Nothing
				End If
				RealtimeRecvFlg = True

			Case FG_StepCondition.Step3
				' Leaving an unfinished Step3 needs confirmation. Step4 reuses the same skip
				' message.
				If Step3EndFlg = False Then
					stmp = rm.GetString("FrmFitGain_BtnStepNext_Step3_SkipMsg").ToString
					strMessage = "よろしいですか？"

					If UTY_Sure(stmp, strMessage) = False Or GLB_FG_StepCondition = FG_StepCondition.None Then StopFlg = False : Exit Sub
				End If
				RealtimeRecvFlg = False
				If Step4EndFlg = False Then
					NowMesMode = FrmFitGain2.MesModes.EqRig

					' Reads fg_result.at_max_rigidity, so it depends on fg_result having been set
					' when Step3 was entered.
					SetStep4ActSettings()
					Step4Select = Step4Measure.First
					fg_result_fric = Nothing
					If (Step4Search = Step4SearchMode.HighRes) Then
						' In HighRes search, the mode argument is 0 instead of InitMode.
						fg_result_md = New FitGainExe2(Step1INP, Step4Count, Step4EndRig, Step1Level, 0, 0, _
										 Step4Input.T_ALL, GetATCustom(False), True)
						fg_result_md.at_HighRes = True
					Else
						fg_result_md = New FitGainExe2(Step1INP, Step4Count, Step4EndRig, Step1Level, InitMode, 0, _
										 Step4Input.T_ALL, GetATCustom(False), True)
					End If
					Limit_TAcc_Max = Step4Input.T_Acc

					fg_choice_md = New List(Of fgdata)
					OptionData.Initialize()

					pgbStep4_Status.Value = 0
					lblStep4_Status.Text = "0%"
					lblStep4_VibHz_Value.Text = "-"
				End If
				RealtimeRecvFlg = True

			Case FG_StepCondition.Step4
				If Step4EndFlg = False Then
					stmp = rm.GetString("FrmFitGain_BtnStepNext_Step3_SkipMsg")
					strMessage = "よろしいですか？"

					If UTY_Sure(stmp, strMessage) = False Or GLB_FG_StepCondition = FG_StepCondition.None Then StopFlg = False : Exit Sub
				End If
				RealtimeRecvFlg = False
				If Step5EndFlg = False Then
					SetStep5ActSettings()
					Make_All_ExtData()
					' The check run uses txtGousei_Value as its rigidity and the Step4 timing.
					fg_result_chk = New FitGainExe2(Step1INP, Step5Count, txtGousei_Value, Step1Level, 0, 0, Step4Input.T_ALL, GetATCustom(False), True)
				End If
				' Runs on every entry to Step5, even when Step5 is already finished, so the
				' display follows the stored condition index.
				cobStep5_Condition_SelectedIndexChanged(Step5SelIndex)

				RealtimeRecvFlg = True

			Case FG_StepCondition.Step5
				StopFlg = False
				Me.Close()
				Exit Sub
		End Select

		' When the increment reaches StepMax, the Step1 display is shown instead.
		NowStep = NowStep + 1
		If NowStep = FG_StepCondition.StepMax Then
			Disp_Button(FG_StepCondition.Step1)
		Else
			Disp_Button(NowStep)
		End If

		StopFlg = False

	End Sub
#End Region

	''' <summary>
	''' Does nothing until Step2 has recorded an input. Otherwise it copies
	''' InputListStep2(Step3_ActSet) into NowInput and recomputes the timing. Example: T_Acc 100 and
	''' Step3Fir 2 give T_Com = 202. That is below 500, so T_ALL = 702; a T_Com of 600 would give
	''' T_ALL = 1200.
	''' </summary>
	Private Sub SetStep3ActSettings()

		If InputListStep2.Count = 0 Then
			Exit Sub
		End If

		Step3Count = Step2Count
		nudStep3_Count.Value = Step3Count

		Dim mmt As Double
		Dim cpt As Comp_Value = InputListStep2(Step3_ActSet)

		cpt.Copy(NowInput)

		With GLB_FitGain2Step1(FG.Step1.Rigidity)
			mmt = GetScale(.assortment, .no)
		End With

		With NowInput
			.M_Mod = 1
			' Only T_FIR is divided by the scale of the Step1 rigidity entry. T_Com uses the raw
			' Step3Fir, and Fix truncates both values.
			.T_FIR = CInt(Fix(Step3Fir / mmt))
			.T_Com = CInt(Fix(.T_Acc * 2 + Step3Fir))
			Dim t As Integer = 500
			If .T_Com > t Then
				t = .T_Com
			End If
			.T_ALL = .T_Com + t
			' Example: Acc 5000 with T_Acc 100 gives V_max 500.
			.V_max = CInt(Fix(.Acc * .T_Acc / 1000))
		End With
		MesFinish = Step3Count
		NowInput.Copy(Step3Input)

	End Sub

	''' <summary>
	''' Sets the Step4 end rigidity to the maximum found in Step3 minus 1 for the InitRigidity end
	''' mode, otherwise minus 6. For a maximum of 20, that is 19 or 14.
	''' </summary>
	Private Sub SetStep4ActSettings()

		Step4Count = Step3Count
		nudStep4_Count.Value = Step4Count

		nudStep4_EndRigidity.Maximum = fg_result.at_max_rigidity - 1
		If Step4EndCondition = Step4EndMode.InitRigidity Then
			Step4EndRig = fg_result.at_max_rigidity - 1
		Else
			Step4EndRig = fg_result.at_max_rigidity - 6
		End If
		nudStep4_EndRigidity.Value = Step4EndRig

		Step3Input.Copy(NowInput)
		Step4Move = Step2Move

		Dim mmt As Double
		With GLB_FitGain2Step1(FG.Step1.Rigidity)
			mmt = GetScale(.assortment, .no)
		End With
		With NowInput
			' Keeps the Step3 wait time. Example: T_ALL 702 and T_Com 202 give a wait of 500. With
			' Step4Fir 3, T_Com becomes 203 and T_ALL becomes 703, and the wait shows as 0.5.
			Dim WaitTime As Integer = .T_ALL - .T_Com

			MesFinish = Step4Count

			.T_FIR = CInt(Fix(Step4Fir / mmt))
			.T_Com = CInt(Fix(.T_Acc * 2 + Step4Fir))
			.T_ALL = .T_Com + WaitTime
			.V_max = CInt(Fix(.Acc * .T_Acc / 1000))

			Dim idx As Integer
			idx = SetComboData(GLB_FitGain2Step2(0).input, Step4Move)
			cobStep4_Move.SelectedIndex = idx

			Step4Rotary = .M_Val
			nudStep4_Rotary.Value = Step4Rotary

			Step4Wait = WaitTime / 1000
			nudStep4_Wait.Value = Step4Wait

			Step4Vel = .V_max
			nudStep4_Velocity.Value = Step4Vel

			Step4Acc = .T_Acc
			nudStep4_AccTime.Value = Step4Acc

			NowInput.Copy(Step4Input)
		End With

	End Sub

	''' <summary>
	''' Step5 reuses the Step4 input unchanged; only the count and MesFinish are taken over.
	''' </summary>
	Private Sub SetStep5ActSettings()

		Step5Count = Step4Count
		nudStep5_Count.Value = Step5Count

		Step4Input.Copy(NowInput)

		With NowInput
			MesFinish = Step5Count
		End With
		NowInput.Copy(Step5Input)

	End Sub

#Region "NumericUpDown上でFocusがはずれた時に'%'だった場合の処理"
	''' <summary>
	''' Late-bound across all listed NumericUpDowns. When the box text is left empty, it is refilled
	''' from the control's current value.
	''' </summary>
	Private Sub nud_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
			Handles nudStep1_INP.Leave,
							nudStep1_Level.Leave,
							nudStep2_AccTime.Leave,
							nudStep2_Velocity.Leave,
							nudStep3_FirTime.Leave,
							nudStep4_AccTime.Leave,
							nudStep4_Velocity.Leave,
							nudStep4_Wait.Leave,
							nudStep4_Rotary.Leave,
							nudStep4_EndRigidity.Leave,
							nudStep5_LimVal1.Leave,
							nudStep5_LimVal2.Leave,
							nudStep5_LimVal3.Leave,
							nudStep5_LimVal4.Leave

		If sender.text = "" Then
			sender.text = sender.value
		End If

	End Sub
#End Region

#End Region

#Region "①Step1設定関連"
    Private Sub cobStep1_Search_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobStep1_Search.SelectedIndexChanged

        Dim idx As Integer

        idx = cobStep1_Search.SelectedIndex
        ' An index outside 0 to GLB_FitGain2SolutionCount falls back to fixed defaults. Step5Count
        ' takes the solution's Step4Count, and nudStep5_Count is not updated here.
        If idx < 0 Or idx > GLB_FitGain2SolutionCount Then
            lblStep1_Search.Text = ""
            Step2Count = 4
            Step3Count = 4
            Step4Count = 4
            Step5Count = 4
            Step4EndCondition = Step4EndMode.InitRigidity
            Step5Rechoice = Step5RechoiceMode.Disp3
        Else
            lblStep1_Search.Text = GLB_FitGain2Solution(idx).Step1Message
            Step2Count = GLB_FitGain2Solution(idx).Step2Count
            Step3Count = GLB_FitGain2Solution(idx).Step3Count
            Step4Count = GLB_FitGain2Solution(idx).Step4Count
            Step5Count = GLB_FitGain2Solution(idx).Step4Count
            Step4EndCondition = GLB_FitGain2Solution(idx).Step4EndCondition
            Step5Rechoice = GLB_FitGain2Solution(idx).Step5ReChoice

        End If
        nudStep2_Count.Value = Step2Count
        nudStep3_Count.Value = Step3Count
        nudStep4_Count.Value = Step4Count

    End Sub

	Private Sub cobStep1_Mode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobStep1_Mode.SelectedIndexChanged

		Dim idx As Integer

		idx = cobStep1_Mode.SelectedIndex
		' The preset torque limit is capped first by Limit_Trq_Harf and then by
		' FGValue(FG.Step1.Torque), and the effective limit is half of the result. Example: 300
		' capped to 200, then to 150, gives an effective limit of 75.
		If idx < 0 Or idx > GLB_FitGain2ModeCount Then
			lblStep1_Mode.Text = ""
			Limit_Trq_Max = 100
			Step4Search = Step4SearchMode.Standard
			Step3Fir = 2.0
			Step4Fir = 2.0
		Else
			lblStep1_Mode.Text = GLB_FitGain2Mode(idx).Step1Message
			Limit_Trq_Max = GLB_FitGain2Mode(idx).Step2Torque
			If Limit_Trq_Max > Limit_Trq_Harf Then
				Limit_Trq_Max = Limit_Trq_Harf
			End If
			Step4Search = GLB_FitGain2Mode(idx).Step4Search
			Step3Fir = GLB_FitGain2Mode(idx).Step3Fir
			Step4Fir = GLB_FitGain2Mode(idx).Step4Fir
		End If
		nudStep3_FirTime.Value = Step3Fir

		SetAdaptiveMode()

		If Step4Search = Step4SearchMode.HighRes Then
			' HighRes search uses one manual row; otherwise the grid gets the response pattern
			' count minus one.
			dgvStep5_Manual.RowCount = 1
		Else
			dgvStep5_Manual.RowCount = GLB_FitGainResponsePatternNoCount - 1
		End If

		If Limit_Trq_Max > FGValue(FG.Step1.Torque) Then
			Limit_Trq_Max = FGValue(FG.Step1.Torque)
		End If
		Limit_Trq_Effective = Limit_Trq_Max / 2.0

	End Sub

	Private Sub cobStep1_Mach_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobStep1_Mach.SelectedIndexChanged

		Dim idx As Integer
		Dim jt As Integer

		idx = cobStep1_Mach.SelectedIndex
		' A linear motor compares MF against the band limits, and any other motor compares JT.
		If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then
			jt = MF
		Else
			jt = JT
		End If

		If idx < 0 Or idx > GLB_FitGain2MachCount Then
			lblStep1_Mach.Text = ""
			' Default bands: at most 50, at most 200, and above 200.
			If jt <= 50 Then
				InitInertia = 450
				InitRigidity = m_FitGainExtractionDataDateCount
			ElseIf jt <= 200 Then
				InitInertia = 300
				InitRigidity = m_FitGainExtractionDataDateCount
			Else
				InitInertia = 200
				InitRigidity = 8
			End If

			nudStep1_Level.Value = 10
			Step3Search = Step3SearchMode.ResonanceFreq
			Step3DepthMode(0) = 3
			Step3DepthMode(1) = 2

		Else
			lblStep1_Mach.Text = GLB_FitGain2Mach(idx).Step1Message
			If jt <= GLB_FitGain2Mach(idx).Step2JTMaxSmall Then
				InitInertia = GLB_FitGain2Mach(idx).Step2InertiaSmall
				InitRigidity = GLB_FitGain2Mach(idx).Step2RigiditySmall
			ElseIf jt <= GLB_FitGain2Mach(idx).Step2JTMaxMiddle Then
				InitInertia = GLB_FitGain2Mach(idx).Step2InertiaMiddle
				InitRigidity = GLB_FitGain2Mach(idx).Step2RigidityMiddle
			Else
				InitInertia = GLB_FitGain2Mach(idx).Step2InertiaLarge
				InitRigidity = GLB_FitGain2Mach(idx).Step2RigidityLarge
			End If

			nudStep1_Level.Value = GLB_FitGain2Mach(idx).Step2VibrationLevel
			Step3Search = GLB_FitGain2Mach(idx).Step3MaxRigidityMode
			Step3DepthMode(0) = GLB_FitGain2Mach(idx).Step3DepthMode1
			Step3DepthMode(1) = GLB_FitGain2Mach(idx).Step3DepthMode2
		End If

		' The synthesized rigidity starts at InitRigidity; Step5 later uses it for the check run.
		txtGousei_Value = InitRigidity

		' Called after the depth modes are set here, so a mode preset with an adaptive value can
		' override them with 3 and 2.
		SetAdaptiveMode()

	End Sub

	''' <summary>
	''' A mode preset with a non-negative Step3Adaptive wins and becomes type Other with codes
	''' (value, 0). Otherwise the machine preset's type is used, or HighAndLow as the default.
	''' OrElse binds after Or, so an out-of-range index never reaches the array access.
	''' </summary>
	Private Sub SetAdaptiveMode()

		Dim idx As Integer

		idx = cobStep1_Mode.SelectedIndex
		If idx < 0 Or idx > GLB_FitGain2ModeCount OrElse GLB_FitGain2Mode(idx).Step3Adaptive < 0 Then
			idx = cobStep1_Mach.SelectedIndex
			If idx < 0 OrElse idx > GLB_FitGain2MachCount Then
				Step3AdaptiveType = Step3AdaptiveMode.HighAndLow
			Else
				Step3AdaptiveType = GLB_FitGain2Mach(idx).Step3AdaptiveType
			End If
		Else
			Step3AdaptiveType = Step3AdaptiveMode.Other
			Step3Adaptive(0) = GLB_FitGain2Mode(idx).Step3Adaptive
			Step3Adaptive(1) = 0
			Step3DepthMode(0) = 3
			Step3DepthMode(1) = 2
		End If

		ConversionAdaptiveSet()

	End Sub

	Private Sub ConversionAdaptiveSet()

		' Type Other matches no Case, so the codes set in SetAdaptiveMode stay as they are. Every
		' path restarts Step3 at its first measurement.
		Select Case Step3AdaptiveType
			Case Step3AdaptiveMode.High
				Step3Adaptive(0) = 5
				Step3Adaptive(1) = 0
			Case Step3AdaptiveMode.LowAndLow
				Step3Adaptive(0) = 6
				Step3Adaptive(1) = 6
			Case Step3AdaptiveMode.HighAndLow
				Step3Adaptive(0) = 5
				Step3Adaptive(1) = 6
		End Select
		Step3Select = Step3Measure.First

	End Sub

	Private Sub nudStep1_INP_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudStep1_INP.ValueChanged

		' Updates the field only when the value differs.
		If Step1INP <> nudStep1_INP.Value Then
			Step1INP = nudStep1_INP.Value
		End If

	End Sub

	Private Sub nudStep1_Level_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudStep1_Level.ValueChanged

		If Step1Level <> nudStep1_Level.Value Then
			Step1Level = nudStep1_Level.Value
		End If

	End Sub

	''' <summary>
	''' Replays the three Step1 handlers in the order search, mode, machine. The machine handler
	''' runs last, so its SetAdaptiveMode call decides the final adaptive settings.
	''' </summary>
	Private Sub SetSolution()

		cobStep1_Search_SelectedIndexChanged(Nothing, Nothing)
		cobStep1_Mode_SelectedIndexChanged(Nothing, Nothing)
		cobStep1_Mach_SelectedIndexChanged(Nothing, Nothing)

	End Sub

	''' <summary>
	''' The result comes from GLB_user_data(6, 10) with the 0x4000 bit set or cleared. Example:
	''' &amp;H1234 becomes &amp;H5234 when BitOn is True, and &amp;H5234 becomes &amp;H1234 when it
	''' is False.
	''' </summary>
	Private Function Step1_Opt_Suppresion(ByVal BitOn As Boolean) As Integer

		If MSDA_cmd.MSDA_RecvOnePara(6, 10) = False Then
			Step1_Opt_Suppresion = GLB_user_data(6, 10)

		End If
		If BitOn = True Then
			Step1_Opt_Suppresion = CInt(GLB_user_data(6, 10) Or &H4000)
		Else
			Step1_Opt_Suppresion = CInt(GLB_user_data(6, 10) And &HFFFFBFFF)
		End If

	End Function

#End Region

#Region "②Oscillation Pattern RUN関連"
	Private Sub chkStep2_Start_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStep2_Start.CheckedChanged

		Dim RunState As FG.Status

		Dim bret As Boolean

		StopFlg = True

		If chkStep2_Start.Checked Then

			RunState = FG.Status.NONE

			' A True Tag means a measurement was already started, so this path resumes. It checks
			' the range without a reset and drops earlier results at the current acceleration. It
			' then restarts the sequence and logs a Restart.
			If chkStep2_Start.Tag Then
				If CheckRangeOk(False) Then
					ExeFlg = True
					Step2EndFlg = False
					ControlPnlSelect(False)
					chkStep2_Start_sub()
					InitATSequence(False)
					m_MesFinish = MesFinish

					RT_Mes_Count = 0
					TurnDir = True

					MeasuringTime_Log(MeasuringTimeMode.Restart)
					Start_AT_Selretia(Step2Move, RunState)

					MouseDownFlg(MoveCommand.Dir) = False
				End If
			Else
				' Fresh start: on success, Tag becomes True so the next check takes the resume
				' path, and Step3 is marked unfinished.
				bret = Step2_Mes_Start()
				If bret = True Then
					ExeFlg = True
					TurnDir = True

					ControlPnlSelect(False)

					MeasuringTime_Log(MeasuringTimeMode.Start)
					Start_AT_Selretia(Step2Move, RunState)

					Step3EndFlg = False

					RgUnderFlg = False

					chkStep2_Start.Tag = True
					MouseDownFlg(MoveCommand.Dir) = False
				End If
			End If
		Else
			' On stop, the pattern is suspended. If Step2 is not yet confirmed, the input is added
			' to InputListStep2 only when InputActionCheck passes, and Next is enabled only in
			' that case.
			If chkStep2_Start.Tag = True Then
				move_pattern.Suspend()
				If ExeFlg Then
					MeasuringTime_Log(MeasuringTimeMode.Finish)
				End If
				ControlPnlSelect(True)
				If Step2EndFlg = False Then
					Dim stmp As String = ""
					bret = InputActionCheck(stmp)
					If bret = True Then
						SetInputListStep2()
						BtnStepNext.Enabled = True
					Else
						BtnStepNext.Enabled = False
					End If
				End If
			End If

			ExeFlg = False
		End If

		ToolTipSetChange(chkStep2_Start.Checked)

		StopFlg = False

	End Sub

	''' <summary>
	''' Walks MesInertiaResult from the end, removing entries whose acceleration equals
	''' NowInput.Acc, and stops at the first entry that differs. It then removes every
	''' InputListStep2 entry with that acceleration. Example: accelerations [1000, 2000, 2000] and a
	''' current 2000 leave [1000] with MesResultCount 0.
	''' </summary>
	Private Sub chkStep2_Start_sub()
		Dim i As Integer
		For i = MesResultCount To 0 Step -1
			If CInt(MesInertiaResult(i)(MesResultAccNo)) <> NowInput.Acc Then Exit For
			MesInertiaResult.RemoveAt(i)
		Next
		MesResultCount = MesInertiaResult.Count - 1

		For i = InputListStep2.Count - 1 To 0 Step -1
			If NowInput.Acc = InputListStep2(i).Acc Then
				InputListStep2.RemoveAt(i)
			End If
		Next
	End Sub

	''' <summary>
	''' Clears the flags and lists, then recomputes the input, which may raise OverSPD. It returns
	''' True only when there is no overspeed and the range check passes.
	''' </summary>
	Private Function Step2_Mes_Start() As Boolean

		Dim bret As Boolean = False

		OverSPD = False

		fOverAcc = False
		fInertiaErr = False

		RT_Seq_Count = -1
		RT_Mes_Count = 0

		Step2EndFlg = False
		InputListStep2.Clear()
		MesInertiaResult.Clear()
		MesResultCount = -1
		CalcInputValue()

		If OverSPD Then
			MsgBox(rm.GetString("FrmFitGain2_ChkStart_StartErr_Msg"), MsgBoxStyle.OkOnly, rm.GetString("FrmFitGain2_ChkStart_StartErr_Title"))
		Else
			If CheckRangeOk(True) Then
				ControlPnlSelect(False)
				m_MesFinish = MesFinish
				DispInertiaUpdate(False)
				InitATSequence(True)
				bret = True   '測定開始成功=True
			End If
		End If
		Step2_Mes_Start = bret
	End Function

#End Region

#Region "③Gain Calculation関連"

	''' <summary>
	''' Mirrors the value into the jog setting, as the accel-time handler below does.
	''' </summary>
	Private Sub nudStep2_Velocity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudStep2_Velocity.ValueChanged

		dvgJogSetting_Value.actSpeed = nudStep2_Velocity.Value

	End Sub

	Private Sub nudStep2_AccTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudStep2_AccTime.ValueChanged

		dvgJogSetting_Value.accTime = nudStep2_AccTime.Value

	End Sub

	Private Sub cobStep2_Move_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobStep2_Move.SelectedIndexChanged

		' Exits when the value is unchanged. This also ends the re-entry caused by the reverting
		' assignments below.
		If Step2Move = cobStep2_Move.SelectedIndex Then
			Exit Sub
		End If
		If Step2EndFlg = True Then
			If ChangeMeasurementEnd() = False Then
				cobStep2_Move.SelectedIndex = Step2Move
				Exit Sub
			End If
		End If

		If chkStep2_Start.Tag = True Then
			If ChangeDuringInterruption() = False Then
				cobStep2_Move.SelectedIndex = Step2Move
				Exit Sub
			End If
		End If

		' Indexes 0 and 1 are accepted directly. Indexes 2 and 3 need a non-negative Step2Rotary.
		' In Step1, a refused choice stays visible in the combo while Step2Move keeps its old
		' value.
		If cobStep2_Move.SelectedIndex < 2 Then  'ROT/LIN        0:回転、1:直線軸を選択
			Step2Move = cobStep2_Move.SelectedIndex
		Else         'AREA/BOTH       2:外部　3:自軸+外部
			If Step2Rotary < 0 Then
				MsgBox(rm.GetString("FrmFitGain2_cobStep2_Rotary_ByArea_Select"))
				If GLB_FG_StepCondition <> FG_StepCondition.Step1 Then
					cobStep2_Move.SelectedIndex = Step2Move
					Exit Sub
				End If
			Else
				Step2Move = cobStep2_Move.SelectedIndex
				MsgBox(rm.GetString("FrmFitGain2_cobStep2_Move_OneWay_Select"))
			End If
		End If

	End Sub

	Private Sub cobStep2_Rotary_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobStep2_Rotary.SelectedIndexChanged

		If Step2Rotary = cobStep2_Rotary.SelectedValue Then
			Exit Sub
		End If
		If Step2EndFlg = True Then
			If ChangeMeasurementEnd() = False Then
				cobStep2_Rotary.SelectedValue = Step2Rotary
				Exit Sub
			End If
		End If

		If chkStep2_Start.Tag = True Then
			If ChangeDuringInterruption() = False Then
				cobStep2_Rotary.SelectedValue = Step2Rotary
				Exit Sub
			End If
		End If

		' A negative rotary value is accepted only together with move index 0 or 1, matching the
		' rule in the move handler.
		If cobStep2_Rotary.SelectedValue < 0 Then      'Rotary
			If Step2Move < 2 Then  'ROT/LIN        0:回転、1:直線軸を選択
				Step2Rotary = cobStep2_Rotary.SelectedValue
			Else         'AREA/BOTH       2:外部　3:自軸+外部
				MsgBox(rm.GetString("FrmFitGain2_cobStep2_Rotary_ByArea_Select"))
				If GLB_FG_StepCondition <> FG_StepCondition.Step1 Then
					cobStep2_Rotary.SelectedValue = Step2Rotary
					Exit Sub
				End If
			End If
		Else        'Inside or Outside
			Step2Rotary = cobStep2_Rotary.SelectedValue
		End If

    End Sub

#End Region

End Class
End Namespace

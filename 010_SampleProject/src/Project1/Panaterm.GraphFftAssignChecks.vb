' Each routine decides whether a display function chosen from the main form's menu may be opened
' now: the waveform graph, FFT, communication assignment, troubleshooting, trial run and auto
' adjustment screens. A routine checks which other forms are loaded, whether the needed definition
' file reads, and the communication mode, shows a message box when something blocks, and returns
' True only when the caller may go ahead. Each one stores False as its result at entry, so every
' Exit Function returns False. Some also read drive parameters through MSDA_cmd/MSDA6_cmd into
' GLB0 globals before returning. CheckActivateAtCom reads one user parameter and, if the user
' agrees, sets bit 0 and writes it back.
Option Strict Off
Option Explicit On
Imports System
Imports Project1.CerrMSDA
Imports Minas6ToolComm.CerrM6Comm
Imports Project1.CerrComTypeA
Imports Project1.CerrMsd
Imports Project1.CerrPmt
Imports Project1.Ctrl4
Imports Project1.Glb0
Imports Project1.Glb10
Imports Project1.Glb12
Imports Project1.Glb13
Imports Project1.Glb15
Imports Project1.Glb2
Imports Project1.Glb3
Imports Project1.Glb33
Imports Project1.Glb6
Imports Project1.Glb7
Imports Project1.Glb9
Imports Project1.MSD_common
Imports Project1.MSDA6_cmd
Imports Project1.msd_cmd
Imports Project1.pmt_Renamed
Imports Project1.uty
Imports System.Collections.Generic
Imports gantry
Imports ModMotorAutoSetup
Imports BlockEditor2

Namespace Project1
Partial Friend Class Panaterm
	Inherits System.Windows.Forms.Form



	''' <summary>
	''' Builds one request list of gain tuning parameters followed by realtime auto tuning
	''' parameters, reads them in a single call, and marks them as in use in the PMT package only
	''' when that read succeeds; otherwise the result stays False.
	''' </summary>
	Private Function RcvGadjPara() As Boolean
		'ゲイン調整パラメータ取得指令
		Dim RtnCod As Boolean = False

		' The result is preset to False so that a failed read returns False.
		RcvGadjPara = RtnCod

		Dim parameterList() As Glb0.Para = Nothing
		' The array size is the sum of both counts, so the upper bound is count minus one; two
		' zero counts give ReDim(-1), an empty array.
		ReDim parameterList(GLB0.GLB_GainTuningParameterCount + GLB0.GLB_RealtimeAutoTuningParameterCount - 1)

		' cnt carries on across both loops, so the realtime entries follow the gain entries: with
		' 3 gain and 2 realtime parameters, slots 0-2 and then 3-4 are filled.
		Dim cnt As Integer = 0
		Dim idx As Integer
		For idx = 0 To GLB0.GLB_GainTuningParameterCount - 1
			With GLB0.GLB_GainTuningParameter(idx)
				parameterList(cnt).assortment = .Assortment
				parameterList(cnt).no = .No
				cnt += 1
			End With
		Next
		For idx = 0 To GLB0.GLB_RealtimeAutoTuningParameterCount - 1
			With GLB0.GLB_RealtimeAutoTuningParameter(idx)
				parameterList(cnt).assortment = .Assortment
				parameterList(cnt).no = .No
				cnt += 1
			End With
		Next

		'ゲイン調整群パラメータ取得
		If MSDA_cmd.MSDA_RecvUserPara(parameterList, True) = True Then
			' Runs only after a successful read, so the PMT package never marks parameters that
			' were not received.
			pmt_Renamed.PMT_SetUserUse(parameterList, True)
			RcvGadjPara = True
		End If
	End Function

	''' <summary>
	''' Checks whether the waveform graph may open. The sampling settings are refreshed before the
	''' baud-rate branch is chosen, so they are current whichever path follows.
	''' </summary>
	Private Function MnuHyouji_Click_Graph_DispChk() As Boolean
		Dim RtnCod As Boolean = False

		MnuHyouji_Click_Graph_DispChk = RtnCod


		' A graph that is already open returns True at once; the definition file and exclusion
		' checks are skipped.
		If uty.UTY_IsLoad("FrmGraph") = True Then
			'2004/12/27 追加開始
			'すでにグラフが開かれている場合
			RtnCod = True
		Else
			'2004/12/27 追加終了
			RtnCod = False


			' strMsg2 is appended to every refusal message in this routine.
			Dim strTitle As String
			strTitle = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Graph")
			Dim strMsg2 As String
			strMsg2 = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_GraphExclusionError")

			' With no waveform graph definition file loaded, only the error is shown and the
			' result stays False.
			If CsvFil.CSVFILEWaveGraphLoaded = False Then
				'波形ｸﾞﾗﾌ定義ファイル読込に失敗
				MsgBox(Replace(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.WaveFormGraphic, True)) _
					   & ControlChars.CrLf & strMsg2, vbOKOnly, strTitle)
			Else

				'ﾌｧｰﾑｳｪｱが未接続の場合は、以下のデフォルト値を設定
				RcvWGDSettings()

				' In high-speed mode the routine refuses when a conflicting form is open. In
				' low-speed mode it refuses while FormCheck reports other forms and offers to
				' close them instead.
				If com.GLB_Baud_High = True Then
					'ボーレートフラグが高速の場合

					'********** チェック処理-2 開始 **********

					' 情報機能※通信割付時(エラー)
					If uty.UTY_IsLoad("FrmAssign") = True Then
						MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
					ElseIf uty.UTY_IsLoad("FrmRtexCom") = True Then
						'RTEX通信モニタロード中(エラー)
						MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
					ElseIf uty.UTY_IsLoad("FrmWizard") = True Then
						'ウィザードロード中(エラー)
						MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString() & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

					ElseIf ModMotorAutoSetup.IsWindowVisible = True Then
						'モータ自動セットアップロード中(エラー)
						MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

					Else
						'FFT通信時(エラー) ※中止したため通過となる処理として生かしておく

						If GLB0.GLB_ComEnable = Glb0.EnumComEnable.UseRs232C Then
							' The FFT conflict is checked only in RS232C mode; Exit Function here
							' returns the False stored at entry.
							If uty.UTY_IsLoad("FrmFft") = True Then
								MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
								Exit Function
							End If
						End If

						' The result is True only when none of the exclusion tests above matched.
						RtnCod = True
					End If
				Else
					'ボーレートフラグが低速の場合

					'ファームウェア使用中
					If FormCheck() = True Then
						' Any answer except No calls AllClose(&H40). RtnCod stays False either
						' way, so the graph does not open on this click even after everything has
						' been closed.
						If (MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Graph_Confirm").ToString(), MsgBoxStyle.YesNo, strTitle) <> MsgBoxResult.No) Then
							'全てをクリアする。
							Call AllClose(&H40S) 'ｸﾞﾗﾌ
						End If
					Else
						RtnCod = True
					End If

				End If
			End If
		End If

		MnuHyouji_Click_Graph_DispChk = RtnCod
	End Function
	''' <summary>
	''' Fills GLB_SampleUnit, GLB_SampleLimit and GLB_TrigAverageDisp, reading from the drive when
	''' com.PTM is nonzero and using the GLB0 defaults otherwise.
	''' </summary>
	Private Sub RcvWGDSettings()

		Dim RcvPara As Integer
		' Every value read from the drive has a fallback, so a failed or zero reply still leaves
		' valid globals.
		If com.PTM <> 0.0# Then
			If MSDA6_cmd.MSDA6_GetSamplingCycle(RcvPara) = True Then
				If RcvPara > 0 Then
					' The cycle is divided by 1e9, so a reply of 62500 becomes 0.0000625; zero, a
					' negative reply or a failed read uses GLB_SampleCyclDef.
					GLB0.GLB_SampleUnit = RcvPara / 1000000000.0#
				Else
					GLB0.GLB_SampleUnit = GLB0.GLB_SampleCyclDef
				End If
			Else
				GLB0.GLB_SampleUnit = GLB0.GLB_SampleCyclDef
			End If

			If MSDA6_cmd.MSDA6_GetSamplingLimit(RcvPara) = True Then
				If RcvPara > 0 Then
					' A reply larger than GLB_SampleLimitDef is clamped down to it; a positive
					' reply at or below the default is used as is.
					If GLB0.GLB_SampleLimitDef < RcvPara Then
						GLB0.GLB_SampleLimit = GLB0.GLB_SampleLimitDef
					Else
						GLB0.GLB_SampleLimit = RcvPara
					End If
				Else
					' Zero or negative replies and failed reads both fall back to 255, not to
					' GLB_SampleLimitDef.
					GLB0.GLB_SampleLimit = 255
				End If
			Else
				GLB0.GLB_SampleLimit = 255
			End If

			' 追加：サンプリングフィルタステータス取得
			If MSDA6_cmd.MSDA6_GetSamplingFilter(RcvPara) = True Then
				' The trigger average display needs both filter status 1 and a non-empty comment
				' in combo entry (6,0); any other status or a failed read turns it off.
				If (RcvPara = 1) AndAlso (Glb2.GLB_HakeiCmb(6, 0).Cmnt <> "") Then
					Glb0.GLB_TrigAverageDisp = True
				Else
					Glb0.GLB_TrigAverageDisp = False
				End If
			Else
				Glb0.GLB_TrigAverageDisp = False
			End If

		Else
			' Without a drive value both defaults are used, and the display flag depends only on
			' the combo entry's comment.
			GLB0.GLB_SampleUnit = GLB0.GLB_SampleCyclDef
			GLB0.GLB_SampleLimit = GLB0.GLB_SampleLimitDef
			If Glb2.GLB_HakeiCmb(6, 0).Cmnt <> "" Then
				Glb0.GLB_TrigAverageDisp = True
			Else
				Glb0.GLB_TrigAverageDisp = False
			End If
		End If
	End Sub
	''' <summary>
	''' Checks whether the FFT screen may open. The exclusion tests apply when the communication
	''' mode is not RS232C; in RS232C mode only FormCheck and its confirmation apply.
	''' </summary>
	Private Function MnuHyouji_Click_FFT_DispChk() As Boolean
		Dim RtnCod As Boolean = False

		MnuHyouji_Click_FFT_DispChk = RtnCod


		' An FFT form that is already loaded returns True with no further checks.
		If uty.UTY_IsLoad("FrmFft") = True Then
			'2004/12/27 追加開始
			'すでにグラフが開かれている場合
			RtnCod = True
		Else
			RtnCod = False

			Dim strMsg2 As String
			Dim strTitle As String
			strTitle = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FFT").ToString
			'FFTを使用した機能は基板との通信が確立されていないと
			If GLB0.GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then
				strMsg2 = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FFTExclusionError").ToString

				''情報機能※通信割付中
				If uty.UTY_IsLoad("FrmAssign") = True Then
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
				ElseIf uty.UTY_IsLoad("FrmRtexCom") = True Then
					''情報※RTEX通信モニタロード中(エラー)
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
				ElseIf (uty.UTY_IsLoad("FrmFitGain") = True OrElse uty.UTY_IsLoad("FrmFitGain2") = True OrElse uty.UTY_IsLoad("FrmFitGain2Load") = True) AndAlso GLB0.GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then
					'''ｹｲﾝ調整※ｹｲﾝ調整２時(エラー)
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

				ElseIf uty.UTY_IsLoad("FrmWizard") = True Then
					'ｳｨｻﾞｰﾄﾞ-中(エラー)
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString() & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

				ElseIf ModMotorAutoSetup.IsWindowVisible = True Then
					'モータ自動セットアップ-中(エラー)
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
				Else
					' Reached only when no exclusion test matched.
					RtnCod = True
				End If
			Else
				'ファームウェア使用中
				If FormCheck() = True Then
					' Any answer except No closes all forms through AllClose(&H60); the result
					' stays False, so FFT is not opened on this call.
					If (MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_FFT_Confirm").ToString(), MsgBoxStyle.YesNo, strTitle) <> MsgBoxResult.No) Then
						'全てをクリアする。
						Call AllClose(&H60S) 'FFT
					End If
				Else
					RtnCod = True
				End If
			End If
		End If

		MnuHyouji_Click_FFT_DispChk = RtnCod
	End Function
	''' <summary>
	''' Checks whether the communication assignment screen may open. The pin definition file is read
	''' on every call, even when the form is already open, and a read failure refuses.
	''' </summary>
	Private Function MnuHyouji_Click_Assign_DispChk() As Boolean
		Dim RtnCod As Boolean = False

		MnuHyouji_Click_Assign_DispChk = RtnCod


		Dim strMsg2 As String
		Dim strTitle As String
		strTitle = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Assign")
		strMsg2 = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_AssignExclusionError")

		If (CsvFil.CSV_GetPinData() = False) Then
			'通信割付定義ファイル読込に失敗
			MsgBox(Replace(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError").ToString, "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.PinAssign, True)) & ControlChars.CrLf _
				   & strMsg2, vbOKOnly, strTitle)
		Else
			' 情報機能※通信割付



			If uty.UTY_IsLoad("FrmAssign") = False Then
				'起動していない場合

				'ファームウェア使用中
				If FormCheck() = True Then
					' Any answer except No calls AllClose(&HA0) while the result stays False, so
					' the assignment form is not shown on this click.
					If (MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Assign_Confirm").ToString(), MsgBoxStyle.YesNo, GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Assign").ToString()) <> MsgBoxResult.No) Then
						'全てをクリアする。
						Call AllClose(&HA0S) 'COM割当
					End If
				Else
					RtnCod = True
				End If
			Else
				' An assignment form that is already loaded is allowed without the FormCheck
				' confirmation.
				RtnCod = True
			End If
		End If

		MnuHyouji_Click_Assign_DispChk = RtnCod
	End Function
	''' <summary>
	''' Checks whether the troubleshooting screen may open and, on success, reads the RTEX
	''' communication error information for it.
	''' </summary>
	Private Function MnuHyouji_Click_Trbl_DispChk() As Boolean
		Dim RtnCod As Boolean = False

		MnuHyouji_Click_Trbl_DispChk = RtnCod


		' An already loaded form returns True and also skips the RTEX error read below, because
		' that read sits inside the Else branch.
		If (uty.UTY_IsLoad("FrmTrbl") = True) Then
			RtnCod = True

		Else
			RtnCod = False

			Dim strMsg2 As String
			Dim strTitle As String
			strMsg2 = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_TrblExclusionError")
			strTitle = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Trbl")

			''⇒トラブルシューティング定義ファイル読込
			If (CsvFil.CSV_GetTroubleShootingData(Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.TroubleShooting, True)) = False) Then
				'トラブルシューティング定義ファイル読込に失敗
				MsgBox(Replace(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError"), "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.TroubleShooting, True)) & ControlChars.CrLf _
					   & strMsg2, vbOKOnly, strTitle)
			Else

				' 情報機能※通信割付中
				If uty.UTY_IsLoad("FrmAssign") = True Then
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
				ElseIf uty.UTY_IsLoad("FrmRtexCom") = True Then
					''情報※RTEX通信モニタロード中(エラー)
					MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
				Else
					If uty.UTY_IsLoad("FrmWizard") = True Then
						'ウィザードロード中(エラー)
						MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString() & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
					Else
						' The object monitor and both block editor checks apply only when com.PTM
						' is zero; with a nonzero value the screen is allowed once the earlier
						' checks pass.
						If com.PTM = 0.0# Then
							If (uty.UTY_IsLoad("FrmObjectMonitor") = True) Then
								'オブジェクトモニタロード中(エラー)
								MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
							ElseIf (uty.UTY_IsLoad("FrmBlockEditor") = True) Then
								'ブロック線図エディタ起動中(エラー)
								MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
							ElseIf BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible = True Then
								'ブロック線図エディタ起動中(エラー)
								MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
							Else
								'トラブル画面起動
								RtnCod = True
							End If
						Else
							RtnCod = True
						End If
					End If
				End If
			End If

			' The RTEX error read runs only after the screen has been allowed, only when
			' GLB_RtexComErrInfoCount is at least 0 and only when com.PTM is nonzero.
			If RtnCod = True Then
				'RTEX通信エラー情報有りの場合リモートコマンド実行
				If Glb0.GLB_RtexComErrInfoCount > -1 AndAlso com.PTM <> 0.0# Then
					' FrmTrbl.fCompRTEXComErr records whether the read succeeded, so the
					' troubleshooting form can tell fetched data from missing data.
					If msd_cmd.MSDA_RecvRtexComErrorInfo() = True Then
						FrmTrbl.fCompRTEXComErr = True
					ElseIf com.PTM <> 0.0# Then
						FrmTrbl.fCompRTEXComErr = False
					End If
				End If
			End If
		End If

		MnuHyouji_Click_Trbl_DispChk = RtnCod
	End Function
	''' <summary>
	''' Checks whether the trial run screen may open. The first matching exclusion shows its
	''' message, and the trial run definition file is read only after all form exclusions pass.
	''' </summary>
	Private Function MnuHyouji_Click_Selretia_DispChk() As Boolean
		Dim RtnCod As Boolean = False

		MnuHyouji_Click_Selretia_DispChk = RtnCod


		Dim strMsg2 As String
		Dim strTitle As String
		strMsg2 = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_SelretiaExclusionError").ToString
		strTitle = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Selretia").ToString

		' 情報機能※通信割付時(エラー)
		If uty.UTY_IsLoad("FrmAssign") = True Then
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		ElseIf uty.UTY_IsLoad("FrmRtexCom") = True Then
			''情報※RTEX通信モニタロード中(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		ElseIf uty.UTY_IsLoad("FrmFitGain2") = True OrElse uty.UTY_IsLoad("FrmFitGain2Load") = True Then
			'''ｹｲﾝ調整※ｹｲﾝ調整２時(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		ElseIf uty.UTY_IsLoad("FrmSpsr") = True Then
			'保守管理中
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSpsr").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		ElseIf uty.UTY_IsLoad("FrmWizard") = True Then
			'ウィザードロード中(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

		ElseIf uty.UTY_IsLoad("FrmMppeCopy") = True Then
			'MPPEインフォ　コピー中
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

		ElseIf ModMotorAutoSetup.IsWindowVisible = True Then
			'モータ自動セットアップロード中(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

		ElseIf (Not CsvFil.CSV_GetTrialRunData) Then
			'⇒試運転定義ファイル読込に失敗
			MsgBox(Replace(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError").ToString, "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.TrialRun, True)) & ControlChars.CrLf _
				   & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		Else
			' When IsValidBlockOpeFunc is True, trial run is refused outright and no parameters
			' are read.
			If IsValidBlockOpeFunc() = True Then
				MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_TrialRunDisableError"), MsgBoxStyle.OkOnly, strTitle)
			Else
				' The protect parameters are read first so that the attribute checks below test
				' the state after the read.
				Call RcvSelretiaData()

				'追加 2008/04/30 試運転保護パラメータセットチェック
				'試運転保護パラメータ▼より上書きしないパラメータが取得出来ていない場合は復帰させない。
				Dim ctn As Integer
				' If PMT_ChkAtr reports attribute &H180 for any entry of the first protect list,
				' the routine shows the update failure message and returns False.
				For ctn = 0 To GLB0.GLB_TesProtectSettingCount - 1
					If (pmt_Renamed.PMT_ChkAtr(GLB0.GLB_TesProtectSetting(ctn).Bunrui, GLB0.GLB_TesProtectSetting(ctn).No, CType(&H180, Short)) = True) Then
						MsgBox(GLB15.rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title"))
						Exit Function '強制終了
					End If
				Next

				'追加 2008/04/30 試運転保護パラメータセットチェック
				'試運転保護パラメータ▼より上書きされるパラメータが取得出来ていない場合は復帰させない。
				For ctn = 0 To GLB0.GLB_TeuProtectSettingCount - 1
					If (pmt_Renamed.PMT_ChkAtr(GLB0.GLB_TeuProtectSetting(ctn).Bunrui, GLB0.GLB_TeuProtectSetting(ctn).No, CType(&H180, Short)) = True) Then
						MsgBox(GLB15.rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title"))
						Exit Function '強制終了
					End If
				Next

				'試運転呼び出し
				RtnCod = True
			End If
		End If

		MnuHyouji_Click_Selretia_DispChk = RtnCod
	End Function
	''' <summary>
	''' Reads the drive values for both trial run protect lists. Each entry goes to the user group
	''' when Bunrui is 15 or less and to the system group otherwise (Bunrui 16 is system), and the
	''' matching receive call is made for each group.
	''' </summary>
	Private Sub RcvSelretiaData()

		'2008/04/30 「試運転保護パラ▼」の内容は試運転時に取得し、自動復帰しない
		'           「試運転保護パラ▼より上書きされるパラメータ▼」は取得し
		'           PMTパッケージ、通信機能は自動復帰する
		'           「試運転保護パラ▼より上書きしないパラメータ▼」は自動復帰しない

		Dim rcvParameterList() As Glb0.Para = Nothing
		' The final contents of these arrays come from ToArray below, so each array's length
		' equals the number of entries in its group.
		ReDim rcvParameterList(UBound(GLB0.GLB_TesProtectSetting))
		Dim rcvParameterList2() As Glb0.Para = Nothing
		ReDim rcvParameterList2(UBound(GLB0.GLB_TeuProtectSetting))

		Dim rcvSystemParameterList() As Glb0.Para = Nothing
		ReDim rcvSystemParameterList(UBound(GLB0.GLB_TesProtectSetting))
		Dim rcvSystemParameterList2() As Glb0.Para = Nothing
		ReDim rcvSystemParameterList2(UBound(GLB0.GLB_TeuProtectSetting))

		Dim rcvUsrParameters As New List(Of Glb0.Para)
		Dim rcvUsrParameters2 As New List(Of Glb0.Para)
		Dim rcvSysParameters As New List(Of Glb0.Para)
		Dim rcvSysParameters2 As New List(Of Glb0.Para)

		For ctn As Short = LBound(GLB0.GLB_TesProtectSetting) To CShort(UBound(GLB0.GLB_TesProtectSetting))
			Dim usrPara As Glb0.Para = Nothing
			' 15 is the boundary: Bunrui values 0-15 are requested as user parameters and larger
			' values as system parameters.
			If (GLB0.GLB_TesProtectSetting(ctn).Bunrui > 15) Then
				'システムグループ
				usrPara.assortment = CStr(GLB0.GLB_TesProtectSetting(ctn).Bunrui)
				usrPara.no = CStr(GLB0.GLB_TesProtectSetting(ctn).No)
				rcvSysParameters.Add(usrPara)
			Else
				'ユーザーグループ
				usrPara.assortment = CStr(GLB0.GLB_TesProtectSetting(ctn).Bunrui)
				usrPara.no = CStr(GLB0.GLB_TesProtectSetting(ctn).No)
				rcvUsrParameters.Add(usrPara)
			End If
		Next

		rcvParameterList = rcvUsrParameters.ToArray
		' The Tes system entries go into rcvSystemParameterList2, while the Teu system entries
		' below go into rcvSystemParameterList.
		rcvSystemParameterList2 = rcvSysParameters.ToArray

		'ユーザーパラメータデータ取得
		If rcvParameterList.Length > 0 Then
			' The receive result is not checked here; the caller tests each entry with PMT_ChkAtr
			' afterwards.
			Call MSDA_cmd.MSDA_RecvUserPara(rcvParameterList, True)
		End If
		'システムパラメータデータ取得
		If rcvSystemParameterList2.Length > 0 Then
			Call MSDA_cmd.MSDA_RecvSystemPara(rcvSystemParameterList2, True)
		End If

		' The second list is split in the same way, and its reads follow those of the first list.
		For ctn As Short = LBound(GLB0.GLB_TeuProtectSetting) To CShort(UBound(GLB0.GLB_TeuProtectSetting))
			Dim usrPara As Glb0.Para = Nothing
			If (GLB0.GLB_TeuProtectSetting(ctn).Bunrui > 15) Then
				'システムグループ
				usrPara.assortment = CStr(GLB0.GLB_TeuProtectSetting(ctn).Bunrui)
				usrPara.no = CStr(GLB0.GLB_TeuProtectSetting(ctn).No)
				rcvSysParameters2.Add(usrPara)
			Else
				'ユーザーグループ
				usrPara.assortment = CStr(GLB0.GLB_TeuProtectSetting(ctn).Bunrui)
				usrPara.no = CStr(GLB0.GLB_TeuProtectSetting(ctn).No)
				rcvUsrParameters2.Add(usrPara)
			End If
		Next
		rcvParameterList2 = rcvUsrParameters2.ToArray
		rcvSystemParameterList = rcvSysParameters2.ToArray

		'ユーザーパラメータデータ取得
		If rcvParameterList2.Length > 0 Then
			Call MSDA_cmd.MSDA_RecvUserPara(rcvParameterList2, True)
		End If
		'システムパラメータデータ取得
		If rcvSystemParameterList.Length > 0 Then
			Call MSDA_cmd.MSDA_RecvSystemPara(rcvSystemParameterList, True)
		End If

	End Sub

    ''' <summary>
    ''' Offers to set bit 0 of user parameter group 7 number 99 on the drive before the function
    ''' named in strFunc runs. It does nothing when com.PTM is zero, when GLB_ChkActiveAtCom is off,
    ''' when the parameter is flagged, when it cannot be read or when the bit is already set.
    ''' </summary>
    Public Sub CheckActivateAtCom(strFunc As String)
        Const PrmB_INH_ACT_AT_COM As Integer = 7
        Const PrmNo_INH_ACT_AT_COM As Integer = 99
        Const PrmB_Activate As Integer = 1 'ビット0
        Dim regVal As Integer = 0

        ' Or does not short-circuit, so both conditions are always evaluated.
        If com.PTM = 0.0# Or Not GLB0.GLB_ChkActiveAtCom Then
            Return
        End If
        ' An entry that PMT_ChkAtr reports with attribute &H180 is left alone without reading the
        ' drive.
        If pmt_Renamed.PMT_ChkAtr(CType(PrmB_INH_ACT_AT_COM, Short), CType(PrmNo_INH_ACT_AT_COM, Short), CType(&H180, Short)) Then
            Return
        End If
        ' The read refreshes GLB_user_data for this parameter, so the bit test below sees the
        ' drive's current value.
        If MSDA_cmd.MSDA_RecvOneGpPara(CType(PrmB_INH_ACT_AT_COM, Short), CType(PrmNo_INH_ACT_AT_COM, Short), False) = False Then
            Return
        End If
        ' Bit 0 decides the case: a value of 4 gives 4 And 1 = 0 and continues to the prompt,
        ' while 5 gives 1 and returns.
        If (CLng(GLB_user_data(PrmB_INH_ACT_AT_COM, PrmNo_INH_ACT_AT_COM)) And PrmB_Activate) <> 0 Then
            Return
        End If

        'メッセージ表示
        If MsgBox(Replace(GLB15.rm.GetString("Panaterm_Activate_AtNetworkCom_Check_Msg"), "%FUNC%", strFunc), vbYesNo, GLB15.rm.GetString("Panaterm_Activate_AtNetworkCom_Check")) <> MsgBoxResult.Yes Then
            Return
        End If
        ' The old value is kept so that the local copy can be restored if the write fails.
        regVal = CInt(GLB_user_data(PrmB_INH_ACT_AT_COM, PrmNo_INH_ACT_AT_COM))
        '有効設定に変更
        GLB_user_data(PrmB_INH_ACT_AT_COM, PrmNo_INH_ACT_AT_COM) = regVal Or PrmB_Activate
        '設定書き込み
        If MSDA_cmd.MSDA_SendOneGpPara(CType(PrmB_INH_ACT_AT_COM, Short), CType(PrmNo_INH_ACT_AT_COM, Short), False) Then
            MSDA_cmd.MSDA_RecvOneGpPara(CType(PrmB_INH_ACT_AT_COM, Short), CType(PrmNo_INH_ACT_AT_COM, Short), False)
            Return
        End If
        ' On a failed write, the cached value is returned to what was read, so the local copy does
        ' not claim the bit was set.
        GLB_user_data(PrmB_INH_ACT_AT_COM, PrmNo_INH_ACT_AT_COM) = regVal
    End Sub

	''' <summary>
	''' Checks whether the auto adjustment screen may open. It only tests the exclusions in order
	''' and reads no files or parameters.
	''' </summary>
	Private Function MnuHyouji_Click_Aadj_DispChk() As Boolean
		Dim RtnCod As Boolean = False

		MnuHyouji_Click_Aadj_DispChk = RtnCod


		Dim strMsg2 As String
		Dim strTitle As String
		strMsg2 = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_AadjExclusionError").ToString
		strTitle = GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Aadj").ToString

		If uty.UTY_IsLoad("FrmAssign") = True Then
			Call MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		ElseIf uty.UTY_IsLoad("FrmRtexCom") = True Then
			''情報※RTEX通信モニタロード中(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)
		ElseIf uty.UTY_IsLoad("FrmWizard") = True Then
			'ウィザードロード中(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard").ToString & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

		ElseIf uty.UTY_IsLoad("FrmMppeCopy") = True Then
			'MPPEインフォ　コピー中
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

		ElseIf ModMotorAutoSetup.IsWindowVisible = True Then
			'モータ自動セットアップロード中(エラー)
			MsgBox(GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup") & ControlChars.CrLf & strMsg2, MsgBoxStyle.OkOnly, strTitle)

		Else
			' True only when none of the five exclusion tests matched.
			RtnCod = True
		End If

		MnuHyouji_Click_Aadj_DispChk = RtnCod
	End Function
End Class
End Namespace

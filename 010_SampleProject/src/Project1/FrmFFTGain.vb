' Runs a frequency-response tuning analysis on the measured buffer in RD and lets the user write
' the resulting gains back as drive parameters. Pressing CmdZiKkou sets fKaisekiChuu and starts
' two timers. TimExecPol fires once and calls MakeKaiseki, which fills an FFTTuning object through
' SetFFTTUNING, executes it, copies the curves into the reference plot data through GetFFTTUNING
' and fills the two result grids. TimDatPol blinks the status label until fKaisekiChuu is cleared
' and then reveals the results. CmdTekiyou sends the initialization list and the grid values
' through CngPmtVal, and SendAll then calls MSD_eeprom for each kind of parameter that changed.
' Exec shows the form modally and returns ReturnCode as "cancel", "failure" or "success".
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmFFTGain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Set by ConnectError while an analysis is running, so that TimDatPol_Tick closes the form
	''' once the analysis ends instead of closing it mid-run.
	''' </summary>
	Private fClose As Boolean
	''' <summary>
	''' Set at the end of Load; Exec checks it and runs the Load setup itself when the form has not
	''' been loaded yet.
	''' </summary>
	Private FrmFFTGainActive As Boolean
	''' <summary>
	''' Last accepted TxtInarsha text, captured on Enter. It is restored on Escape and when the box
	''' is left holding non-numeric text, and SetFFTTUNING uses it when the box holds non-numeric
	''' text.
	''' </summary>
	Private TxtInarshaBuf As String
    ''' <summary>
    ''' ChkAuto state captured on Enter so that Escape can restore it.
    ''' </summary>
    Private ChkAutoBuf As Short
	''' <summary>
	''' Holds "cancel", "failure" or "success"; Exec returns it after the dialog closes.
	''' </summary>
	Private ReturnCode As String
	''' <summary>
	''' True from CmdZiKkou until MakeKaiseki returns by any path; TimDatPol keeps re-arming itself
	''' while it is True.
	''' </summary>
	Private fKaisekiChuu As Boolean = False
	''' <summary>
	''' True only after MakeKaiseki completes every step; it decides whether TimDatPol shows the
	''' results and reports "success".
	''' </summary>
	Private fKaisekiResult As Boolean = False
	''' <summary>
	''' Counts the parameters CngPmtVal actually sent, one counter for user parameters and one for
	''' system parameters; SendAll resets both and writes EEPROM only for a kind whose count is
	''' nonzero.
	''' </summary>
	Private UserParamUpdateCnt As Integer = 0
    Private SystemParamUpdateCnt As Integer = 0

	Private Sub FrmFFTGain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        
		'icon定義
		Me.Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
		
		fClose = False
		
		'FFTゲイン編集の条件設定
		FramOutput.Enabled = False
		OutputParam.Visible = False
		Outputfpfz.Visible = False
		CmdTekiyou.Enabled = False

		'初期表示デフォルトフィルタ選択
		Select Case GLB_FftTuningDefaultFilterNum
			Case 1
				RadioFilter1.Checked = True
			Case 2
				RadioFilter2.Checked = True
			Case Else
				RadioFilter0.Checked = True
		End Select
		
		'初期表示デフォルトイナーシャ比設定
		ChkAuto.Checked = GLB_FftTuningDefaultAuto
		' The frame title comes from output parameter index 6, so it is set only when at least
		' seven parameters exist; DispOutputParam shows Rout in that same row.
		If GLB_FftTuningOutputParameterCount >= 7 Then
			FramInarsha.Text = GLB_ParaMenu(GLB_FftTuningOutputParameter(6).Bunrui, GLB_FftTuningOutputParameter(6).No).Name
		End If
        ' For example, a default of 1.5 shows as "1.50".
        TxtInarsha.Text = Format(GLB_FftTuningDefaultInarsha, "0.00")

		FrmFFTGainActive = True
	End Sub
	
	Public Function Exec() As String

        ' Calls the Load setup directly when the flag shows it has not run yet.
        If FrmFFTGainActive = False Then
            FrmFFTGain_Load(Nothing, Nothing)
        End If

		FrmLog.log("Status", 1)
		' Preset so that closing the dialog without running an analysis returns "cancel".
		ReturnCode = "cancel"
        ' Blocks until the form closes; the handlers may overwrite ReturnCode in the meantime.
        Me.ShowDialog()
		Exec = ReturnCode
	End Function

    Private Sub FrmFFTGain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        'モーダル表示時の初期フォーカス制御
        TxtInarsha.Focus()
    End Sub
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' Runs on the UI thread from TimExecPol. Every exit path clears fKaisekiChuu so that TimDatPol
    ''' stops polling, and fKaisekiResult becomes True only when set, execute, copy and display all
    ''' finish.
    ''' </summary>
    Private Sub MakeKaiseki()
        FrmLog.log(GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_MakeKaiseki_Send").ToString(), 1)
        '---パラメータセット
        Dim tf As New FFTTuning.FFTTuning(4096, 16)
        ' A False result means a drive read failed, so the not-connected message is shown.
        If SetFFTTUNING(tf) = False Then
            fKaisekiChuu = False
            MsgBox(GLB15.rm.GetString("FrmVersion_FrmVersion_FrmVersion_Shown_NotConnect").ToString(), MsgBoxStyle.OkOnly, GLB15.rm.GetString("KaisekiError").ToString())
            Exit Sub
        End If

        '---解析実行
        Dim lReturn As Integer
        Try
            ' A nonzero lReturn is treated as a failure and shown appended to the error text.
            lReturn = tf.Exec()
        Catch ex As Exception
            fKaisekiChuu = False
            MsgBox(GLB15.rm.GetString("FrmSokuTei_FrmSokuTei_KaisekiYouKyu_Error").ToString() & lReturn, MsgBoxStyle.OkOnly, GLB15.rm.GetString("KaisekiError").ToString())
            Exit Sub
        End Try
        If lReturn <> 0 Then
            fKaisekiChuu = False
            MsgBox(GLB15.rm.GetString("FrmSokuTei_FrmSokuTei_KaisekiYouKyu_Error").ToString() & lReturn, MsgBoxStyle.OkOnly, GLB15.rm.GetString("KaisekiError").ToString())
            Exit Sub
        End If

        '---パラメータゲット
        GetFFTTUNING(tf)

        '---結果表示
        DispOutputParam(tf)
        DispOutputfpfz(tf)
        fKaisekiResult = True
        GLB_FftDrawReq_ForAutoGain = True
        fKaisekiChuu = False
    End Sub
 
    ''' <summary>
    ''' Builds one read-only row per output parameter. Indexes 0 to 6 map to best_kp, best_kvp,
    ''' best_ti, best_tf, the two notch values and Rout; any row past index 6 shows 0. Each value is
    ''' multiplied by that parameter's Scaling, so best_kp 12.5 with Scaling 10 shows 125, and
    ''' SendAll later rounds that cell and sends it.
    ''' </summary>
    Private Sub DispOutputParam(ByRef lpBuffer As FFTTuning.FFTTuning)
        With OutputParam
            ' The grid is disabled while it is rebuilt and enabled again at the end.
            .Enabled = False
            .Visible = True
            .ColumnCount = 1
            .RowCount = GLB_FftTuningOutputParameterCount
            .ColumnHeadersVisible = False
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            ' The row header takes 72% of the grid width and the value column 20%.
            .RowHeadersWidth = .Width * 0.72
            .RowHeadersVisible = True
            .Columns(0).Width = .Width * 0.2
            .Columns(0).ReadOnly = True
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
            Dim f As Double
            For i As Integer = 0 To GLB_FftTuningOutputParameterCount - 1
                .Rows(i).HeaderCell.Value = GLB_FftTuningOutputParameter(i).Comment
                f = 0.0#
                Select Case i
                    Case 0
                        f = lpBuffer.best_kp
                    Case 1
                        f = lpBuffer.best_kvp
                    Case 2
                        f = lpBuffer.best_ti
                    Case 3
                        f = lpBuffer.best_tf
                    Case 4
                        f = lpBuffer.best_notch_f1
                    Case 5
                        f = lpBuffer.best_notch_f2
                    Case 6
                        f = lpBuffer.Rout
                End Select
                .Rows(i).Cells(0).Value = f * GLB_FftTuningOutputParameter(i).Scaling
            Next
            .Enabled = True
        End With
    End Sub

    ''' <summary>
    ''' Builds one row per fz/fp pair. fz_num(i) and fp_num(i) are indexes into Freq, not
    ''' frequencies themselves, so each cell looks up Freq at that index.
    ''' </summary>
    Private Sub DispOutputfpfz(ByRef lpBuffer As FFTTuning.FFTTuning)
        With Outputfpfz
            .Enabled = False
            .Visible = True
            .ColumnCount = 2
            .RowCount = lpBuffer.dim_fpfz
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 0.3
            .Columns(0).Name = GLB15.rm.GetString("FrmFFT_FrmFFT_HanKyou").ToString()
            .Columns(0).Width = .Width * 0.31
            .Columns(0).ReadOnly = True
            .Columns(1).Name = GLB15.rm.GetString("FrmFFT_FrmFFT_Kyou").ToString()
            .Columns(1).Width = .Width * 0.31
            .Columns(1).ReadOnly = True
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            Dim k As Integer
            For i As Integer = 0 To lpBuffer.dim_fpfz - 1
                ' & binds more loosely than +, so i + 1 is computed first; row 0 gets a header
                ' ending in "1".
                .Rows(i).HeaderCell.Value = GLB15.rm.GetString("FrmFFT_FrmFFT_No").ToString() & i + 1

                k = lpBuffer.fz_num(i)
                ' Rounding to 0 digits rounds halves to even, so 152.5 shows as 152.
                .Rows(i).Cells(0).Value = Math.Round(lpBuffer.Freq(k), 0)

                k = lpBuffer.fp_num(i)
                .Rows(i).Cells(1).Value = Math.Round(lpBuffer.Freq(k), 0)
            Next
            .Enabled = True
        End With
    End Sub

	''' <summary>
	''' Returns False as soon as the communication check or any drive read fails, leaving lpBuffer
	''' partly filled. The reads run in order: motor constants 0 and 1 into jm0 and Trq0, then
	''' AbsoMon, whose GLB_AbsoUse result selects the encoder.
	''' </summary>
	Private Function SetFFTTUNING(ByRef lpBuffer As FFTTuning.FFTTuning) As Boolean
		
		SetFFTTUNING = False
		
		'---通信チェック
        Dim JikuKaiten As Double
        If msd_cmd.MSD_check(False, "通信エラー") = False Then Exit Function
        If MSDA_cmd.MSDA_RecvMotorConstant(0, JikuKaiten) = 0 Then Exit Function
        lpBuffer.jm0 = JikuKaiten

        Dim Ttable As Double
        If MSDA_cmd.MSDA_RecvMotorConstant(1, Ttable) = 0 Then Exit Function
        lpBuffer.Trq0 = Ttable

		'---エンコーダ分解能取得
		Dim uEncoder As Glb0.TypeDefEncoder

		'---手動イナーシャ比の確認
		If MSDA_cmd.MSDA_AbsoMon(GLB_AbsoUse, GLB_AbsoStat, GLB_AbsoPosS, GLB_AbsoPosM) = 0 Then Exit Function
		' The lookup depends on the GLB_AbsoUse value that AbsoMon has just returned, so AbsoMon
		' must succeed first.
		uEncoder = uty.UTY_SearchEncoder(GLB_AbsoUse)
		
        ' In auto mode Rin is 0; otherwise it is the typed value, or the saved TxtInarshaBuf when
        ' the text is not numeric.
        If ChkAuto.Checked Then
            lpBuffer.Rin = 0.0#
        Else
            If IsNumeric(Me.TxtInarsha.Text) Then
                lpBuffer.Rin = CDbl(Me.TxtInarsha.Text)
            Else
                Me.TxtInarsha.Text = TxtInarshaBuf
                lpBuffer.Rin = CDbl(TxtInarshaBuf)
            End If
        End If

		' T_tf0 is the current user-parameter value times its Scaling; for example, 20 with
		' Scaling 0.1 gives 2.
		lpBuffer.T_tf0 = GLB_user_data(GLB_FftTuningInputParameter.Bunrui, GLB_FftTuningInputParameter.No) * GLB_FftTuningInputParameter.Scaling
        lpBuffer.Td0 = CType(GLB_FftTuningInformation(0).Value, Double)
        lpBuffer.Td = CType(GLB_FftTuningInformation(1).Value, Double)
        lpBuffer.ctrl_mode = CType(GLB_FftTuningInformation(2).Value, Integer)

		'---パラメータセット
        lpBuffer.Ts = RD.TSmp   'サンプリング時間Ts
        ' Length and the loop below both use GLB_PointsOfDriver.
        lpBuffer.Length = GLB_PointsOfDriver   'バッファ長

       
		'---データ加工
		Dim inDat As Short
		Dim outDat As Integer
		
        lpBuffer.EnP = uEncoder.Ppr

		'---各値を求める
        For i As Short = 0 To GLB_PointsOfDriver - 1
            inDat = RD.RBuf(i) And &H1S
            outDat = RD.RBuf(i)
            ' Subtracting 1 below 2 turns the truncating \ into floor division. For example, -3
            ' becomes -4 \ 2 = -2 instead of -3 \ 2 = -1, while 0 and 1 give 0 either way.
            If outDat < 2 Then
                outDat = outDat - 1
            End If
            outDat = outDat \ 2

            lpBuffer.Input(i) = CalcInDat(inDat, lpBuffer.Trq0)
            lpBuffer.Output(i) = CalcOutDat(outDat)
        Next

		'---フィルタ選択
		If RadioFilter1.Checked Then
			lpBuffer.sel_num = 1
		ElseIf RadioFilter2.Checked Then 
			lpBuffer.sel_num = 2
		Else
			lpBuffer.sel_num = 0
		End If
		
		SetFFTTUNING = True
	End Function
	
	''' <summary>
	''' inDat * 2 - 1 maps bit 0 to -1 and bit 1 to +1. That sign times RD.Trq, plus RD.Off, is then
	''' scaled by Trq0 / 100. For example, bit 1 with Trq 30, Off 2 and Trq0 5 gives 32 * 5 / 100 =
	''' 1.6.
	''' </summary>
	Private Function CalcInDat(ByVal inDat As Short, ByVal Trq0 As Double) As Double
		
		Dim outDat As Double

        outDat = ((((inDat * 2 - 1) * RD.Trq) + RD.Off)) * Trq0 / 100

		CalcInDat = outDat

	End Function


	''' <summary>
	''' Scales by 2π/60; for example, 30 gives π ≈ 3.1416 and -60 gives -2π.
	''' </summary>
	Private Function CalcOutDat(ByVal OutDat As Integer) As Double

		Dim s As Double

		s = ((OutDat * 2) * System.Math.PI) / 60

		CalcOutDat = s

	End Function

	Private Sub GetFFTTUNING(ByRef lpBuffer As FFTTuning.FFTTuning)
		
		'---測定データ転送
		'---前回測定データをRD.RBuf、IBuf、OBufに転送中...
		
		If RD.DataReady Then
            ' RefRD is assigned from RD and re-initialized, then each of the three buffers is
            ' copied element by element for indexes 0 to 4106.
            RefRD = RD
            RefRD.Initialize()

            Dim ii As Integer
            For ii = 0 To 4106
                RefRD.RBuf(ii) = RD.RBuf(ii)
                RefRD.IBuf(ii) = RD.IBuf(ii)
                RefRD.OBuf(ii) = RD.OBuf(ii)
            Next


            Dim para(1) As Glb0.Para
            '*** 通信許可
            If com.GLB_Port <> 0 Then
                para(0).assortment = "0"    ''0Bh	マニュアルゲイン設定モード制御 4
                para(0).no = "4"
                para(1).assortment = "1"    ''01h	制御モード設定 3
                para(1).no = "1"
                MSDA_cmd.MSDA_RecvUserPara(para, True)
                pmt_Renamed.PMT_SetUserUse(para, True)
            End If


            Dim dbv As Double

            ' dbv is a decibel offset, 20·log10 of the constant divided by a product of Trq0 and
            ' three user parameters. It is subtracted from every gain point, so a ratio of 100
            ' gives dbv 40 and turns a gain of 10 into -30.
            dbv = 20 * uty.UTY_Log10(104719755.1 / (lpBuffer.Trq0 * 0.657973626# * GLB_user_data(1, 1) * (100 + GLB_user_data(0, 4)) * GLB_user_data(16, 12)))

            RefGGD = GGD
            RefGGD.Initialize()
            ' The X axis stores log10 of frequency, so 1000 becomes 3; 4096 points (0 to 4095) are
            ' read from Freq, Gain and Phase.
            For ii = 0 To 4095
                RefGGD.XBuf(ii) = uty.UTY_Log10(lpBuffer.Freq(ii))
                RefGGD.YBuf(ii) = lpBuffer.Gain(ii) - dbv
            Next

            ' The fp/fz index lists are copied so that the reference plots mark the same points as
            ' the grid.
            RefGGD.dim_fpfz = lpBuffer.dim_fpfz

            For ii = 0 To lpBuffer.dim_fpfz - 1
                RefGGD.fp_num(ii) = lpBuffer.fp_num(ii)
                RefGGD.fz_num(ii) = lpBuffer.fz_num(ii)
            Next

            ' The 20 comment entries are taken from the current GGD; the same is done for PGD
            ' below.
            For ii = 0 To 19
                RefGGD.comment(ii) = GGD.comment(ii)
            Next

            RefPGD = PGD
            RefPGD.Initialize()

            For ii = 0 To 4095
                RefPGD.XBuf(ii) = uty.UTY_Log10(lpBuffer.Freq(ii))
                RefPGD.YBuf(ii) = lpBuffer.Phase(ii)
            Next

            RefPGD.dim_fpfz = lpBuffer.dim_fpfz

            For ii = 0 To lpBuffer.dim_fpfz - 1
                RefPGD.fp_num(ii) = lpBuffer.fp_num(ii)
                RefPGD.fz_num(ii) = lpBuffer.fz_num(ii)
            Next

            For ii = 0 To 19
                RefPGD.comment(ii) = PGD.comment(ii)
            Next

            'FFT結果画面更新
            FrmFft.ReflectDataReady()

            RefGGD.PlotCol = RGB(255, 127, 127)
            RefPGD.PlotCol = RGB(255, 127, 127)
        End If
		
	End Sub
	
	''' <summary>
	''' Fills lpBuffer with randomized values built from the current GGD and PGD plot data, and only
	''' when RD.DataReady is set. dim_fpfz is 1 to 15 and each fp/fz index is 1 to 4095.
	''' </summary>
	Private Sub MakeDummyFFTTUNING(ByRef lpBuffer As FFTTuning.FFTTuning)
		
		Dim cnt As Integer
		Dim d As Integer
		
		If RD.DataReady Then
			
			Randomize()
			lpBuffer.dim_fpfz = Int(15 * Rnd() + 1)
			
			For cnt = 0 To lpBuffer.dim_fpfz - 1
				Randomize()
				lpBuffer.fp_num(cnt) = Int(4095 * Rnd() + 1)
				Randomize()
				lpBuffer.fz_num(cnt) = Int(4095 * Rnd() + 1)
			Next 
			
			
			For cnt = 0 To 4095
				' Exp(x · ln 10) is 10^x, the inverse of the log10 that GetFFTTUNING stores in
				' XBuf.
				lpBuffer.Freq(cnt) = System.Math.Exp(GGD.XBuf(cnt) * System.Math.Log(10))
				
				Randomize()
				' d is 1 to 10 and odd values are negated, so the gain offset is one of -9, -7,
				' -5, -3, -1, 2, 4, 6, 8 or 10; phase uses the same rule with 1 to 50.
				d = Int(10 * Rnd() + 1)
				If d Mod 2 = 1 Then
					d = 0 - d
				End If
				lpBuffer.Gain(cnt) = GGD.YBuf(cnt) + d
				
				Randomize()
				d = Int(50 * Rnd() + 1)
				If d Mod 2 = 1 Then
					d = 0 - d
				End If
				lpBuffer.Phase(cnt) = PGD.YBuf(cnt) + d
			Next 
		End If
	End Sub

    ''' <summary>
    ''' With SW True it shows the start text and disables the run and cancel buttons. With False it
    ''' shows the completion text, re-enables them and focuses OutputParam.
    ''' </summary>
    Private Sub KaisekiCyuu(ByRef SW As Boolean)
        If SW Then
            LblResult.Text = GLB15.rm.GetString("StartKaiseki").ToString()
        Else
            LblResult.Text = GLB15.rm.GetString("CMPKaiseki").ToString()
        End If
        CmdZiKkou.Enabled = Not SW
        CmdCancel.Enabled = Not SW

        If SW = False Then
            OutputParam.Focus()
        End If
    End Sub

    Private Sub CmdZiKkou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdZiKkou.Click
        ' ReturnCode is set to "failure" below, so closing the form mid-run reports failure rather
        ' than cancel.
        ReturnCode = "cancel"

        FrmLog.log("Start", 1)

        '---前回結果クリア
        FramOutput.Enabled = False
        OutputParam.Visible = False
        Outputfpfz.Visible = False
        CmdTekiyou.Enabled = False

        FrmLog.log(GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_CmdZiKkou_Click_Start").ToString(), 1)

        '---処理開始文字表示
        KaisekiCyuu(True)
        fKaisekiChuu = True
        fKaisekiResult = False

        ' TimExecPol starts MakeKaiseki on its next tick, so this handler returns first. The
        ' direct TimDatPol_Tick call runs the first poll at once; it sees fKaisekiChuu True and
        ' re-arms TimDatPol.
        TimExecPol.Enabled = True
        ReturnCode = "failure"
        TimDatPol_Tick(TimDatPol, New System.EventArgs())
    End Sub

    Private Sub CmdTekiyou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTekiyou.Click

        ' Disabled before sending so it cannot be pressed twice; it stays disabled until the next
        ' successful analysis.
        CmdTekiyou.Enabled = False

        Call SendAll()

    End Sub

    Private Sub TimExecPol_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimExecPol.Tick
        ' A one-shot timer: it is disabled before the long MakeKaiseki call so that no further
        ' tick starts it again.
        TimExecPol.Enabled = False
        MakeKaiseki()
    End Sub

    Private Sub TimDatPol_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimDatPol.Tick
        ' A one-shot timer that re-arms itself at the end while fKaisekiChuu is still True.
        TimDatPol.Enabled = False

        FrmLog.log(GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_Start").ToString(), 1)

        FrmLog.log(GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_request").ToString(), 1)

        '---ゲイン周波数応答
        If (LblResult.Text = GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_SIROKaiseki").ToString()) Then
            LblResult.Text = GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_KUROKaiseki").ToString()
            LblResult.Refresh()
        Else
            LblResult.Text = GLB15.rm.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_SIROKaiseki").ToString()
            LblResult.Refresh()
        End If

        '---解析中判定
        If fKaisekiChuu = False Then
            LblResult.Text = ""
            LblResult.Refresh()
            If fKaisekiResult Then
                FramOutput.Enabled = True
                OutputParam.Visible = True
                Outputfpfz.Visible = True
                If (com.GLB_Port <> 0) Then
                    CmdTekiyou.Enabled = True
                End If
                ReturnCode = "success"
            Else
                ReturnCode = "failure"
            End If
            CmdZiKkou.Enabled = True
            CmdCancel.Enabled = True

            '---通信エラーにてキャンセルボタン押下していた？
            If fClose Then Call CmdCancel_Click(CmdCancel, Nothing)

        Else
            TimDatPol.Enabled = True
        End If
    End Sub

    Private Sub TxtInarsha_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtInarsha.Enter
        With CType(eventSender, System.Windows.Forms.TextBox)
            ' Selects all the text so that typing replaces it.
            .Select(0, .Text.Length)
            .Select()
        End With
        TxtInarshaBuf = TxtInarsha.Text
    End Sub

    Private Sub TxtInarsha_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtInarsha.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        '押された文字の確認

        If KeyAscii = System.Windows.Forms.Keys.Return Then CmdZiKkou.Focus()

        If KeyAscii = 27 Then TxtInarsha.Text = TxtInarshaBuf

        ' KeyChar is written back unchanged; the key is marked handled only for code 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TxtInarsha_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtInarsha.Leave
        ' Non-numeric text reverts to the saved value. A value of 0 or less becomes "0.00", and
        ' anything else is formatted to two decimals: "1.234" becomes "1.23", "-3" becomes "0.00",
        ' and "abc" with a saved value of "2.5" becomes "2.50".
        If Not IsNumeric(TxtInarsha.Text) Then

            TxtInarsha.Text = TxtInarshaBuf

        End If

        If Val(TxtInarsha.Text) <= 0.0# Then
            TxtInarsha.Text = "0.00"
        Else
            Dim decValueInarsha As Decimal = TxtInarsha.Text
            TxtInarsha.Text = Format(decValueInarsha, "0.00")
        End If
    End Sub

    Private Sub ChkAuto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkAuto.Enter
        ChkAutoBuf = ChkAuto.CheckState
    End Sub

    Private Sub ChkAuto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ChkAuto.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        '押された文字の確認
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If CmdZiKkou.Enabled Then CmdZiKkou.Focus()
        End If
        If KeyAscii = 27 Then
            ChkAuto.CheckState = ChkAutoBuf
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ChkAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAuto.CheckedChanged
        ' The typed value is editable only in manual mode, because auto mode sends Rin 0.
        If ChkAuto.Checked Then
            TxtInarsha.Enabled = False
        Else
            TxtInarsha.Enabled = True
        End If
    End Sub

    Private Sub RadioFilter_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RadioFilter2.KeyPress, RadioFilter1.KeyPress, RadioFilter0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        '押された文字の確認

        If KeyAscii = System.Windows.Forms.Keys.Return Then
            ' Enter on any of the filter radio buttons moves focus to ChkAuto.
            If ChkAuto.Enabled Then ChkAuto.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' The tooltip is suppressed for disabled controls; a failed cast is caught and the
            ' popup is then left as is.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' データを送る
    Private Sub SendAll()
        Dim n As Integer
        ' Runs only when the communication check passes. The counters are reset so that they
        ' reflect only this send, and CngPmtVal increments them on each successful write.
        If msd_cmd.MSD_check(False, "通信エラー") = True Then

            UserParamUpdateCnt = 0
            SystemParamUpdateCnt = 0

            ' The initialization list is written first, then column 0 of each grid row in index
            ' order; row n must match GLB_FftTuningOutputParameter(n), which holds because
            ' DispOutputParam built the rows in that order.
            For i As Integer = 0 To GLB_FftTuningInitializeCount - 1
                With GLB_FftTuningInitialize(i)
                    CngPmtVal(.Bunrui, .No, .Value)
                End With
            Next i

            For n = 0 To GLB_FftTuningOutputParameterCount - 1
                With GLB_FftTuningOutputParameter(n)
                    ' The cell value, already scaled, is rounded to an integer with Math.Round, which
                    ' rounds halves to even. For example, 125 gives 125, and 2.5 gives
                    ' 2.
                    CngPmtVal(.Bunrui, .No, Math.Round(OutputParam.Rows(n).Cells(0).Value, 0))
                End With
            Next

            '--- EEPROM書込
            If UserParamUpdateCnt > 0 Or SystemParamUpdateCnt > 0 Then
                ' The lock is held across both EEPROM writes. System parameters (1) are written
                ' before user parameters (0), and a failure shows a message, releases the lock and
                ' returns, so the user write is skipped when the system write fails.
                Call com.COM_Lock(16)
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPSU").ToString())
                If SystemParamUpdateCnt > 0 Then
                    If msd_cmd.MSD_eeprom(1) = False Then
                        MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                        Call com.COM_UnLock(16)
                        Exit Sub
                    End If
                End If
                If UserParamUpdateCnt > 0 Then
                    If msd_cmd.MSD_eeprom(0) = False Then
                        MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                        Call com.COM_UnLock(16)
                        Exit Sub
                    End If
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPSU").ToString())
                Call com.COM_UnLock(16)
            End If

        End If
    End Sub

    ' パラメータデータを送る
    Private Sub CngPmtVal(ByRef pag As Object, ByRef Cur As Object, ByRef V As Object)

        Dim U As Integer        ' ユーザーパラメータ用
        '   解析表示更新用
        Dim i As Integer
        Dim msg As String
        Dim SW As Boolean

        ' U packs group and number: pag 1 with Cur 4 gives 260, and U \ 256 and U Mod 256 recover
        ' 1 and 4 to index GLB_user_data.
        U = pag * 256 + Cur

        ' V is clamped to the Int32 range, so 3000000000 becomes 2147483647.
        If (V > Int32.MaxValue) Then
            V = Int32.MaxValue
        End If
        If (V < -2147483648) Then
            V = -2147483648
        End If


        ' 全パラメータアクセス対応
        If PMT_ChkAtr(U, 8) Then
            If msdZ_cmd.MSDZ_RecvOneSysPara(U) = False Then
                msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString() ' WELVAREX通信中エラー
                SW = False
                working(msg, SW)
                Exit Sub
            End If
        Else
            If msdZ_cmd.MSDZ_RecvOnePara(U) = False Then
                msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString()
                SW = False
                working(msg, SW)
                Exit Sub
            End If
        End If

        ' 現在値が変更値と異なっている対処
        If (GLB_user_data(U \ 256, U Mod 256) = V) Then Exit Sub

        ' The old value is kept so that GLB_user_data can be restored when the send fails.
        i = CInt(GLB_user_data(U \ 256, U Mod 256))

        ''書き込み
        If PMT_ChkAtr(U, 128) = False And PMT_ChkAtr(U, 256) = False Then
            If PMT_ChkAtr(U, 8) Then
                ' System parameters are written only at GLB_UserLevel 2 or above; lower levels
                ' skip them without a message.
                If (GLB_UserLevel >= 2) Then
                    Void = PMT_SetValue(U, CDbl(V))
                    ' The value goes to the drive only when the source is the driver and the port
                    ' is nonzero; after a successful send it is read back and counted. A
                    ' non-driver source only clears GLB_ParaSyncSys.
                    If (GLB_ParaSource = EnumParaSource.psdriver) Then
                        If (com.GLB_Port <> 0) Then
                            msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString()
                            SW = True
                            working(msg, SW)
                            SW = True
                            msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString()
                            If msd_cmd.MSD_check(SW, msg) Then
                                If msdZ_cmd.MSDZ_SendOneSysPara(U) Then
                                    SystemParamUpdateCnt = SystemParamUpdateCnt + 1
                                    msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString()
                                    SW = True
                                    working(msg, SW)
                                    msdZ_cmd.MSDZ_RecvOneSysPara(U)
                                    msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString()
                                    SW = False
                                    working(msg, SW)
                                Else
                                    GLB_user_data(U \ 256, U Mod 256) = i
                                    msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString()
                                    SW = False
                                    working(msg, SW)
                                    Exit Sub
                                End If ' ユーザーパラメータ設定
                            Else
                                GLB_user_data(U \ 256, U Mod 256) = i
                                msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString()
                                SW = False
                                working(msg, SW)
                                Exit Sub
                            End If
                        End If
                    Else ''' PROfessionalレベルなのにドライバ側保存 やらない
                        GLB_ParaSyncSys = False
                    End If
                End If
            Else    ''通常パラメータアクセス
                ' Normal parameters follow the same set, send, count and read-back order, but use
                ' the one-parameter calls and the user counter; a non-driver source clears
                ' GLB_ParaSync instead.
                Void = PMT_SetValue(U, CDbl(V))      ' パラメータの設定 <= V
                If (GLB_ParaSource = EnumParaSource.psdriver) Then
                    If (com.GLB_Port <> 0) Then
                        msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString()
                        SW = True
                        working(msg, SW)
                        SW = True
                        msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString()
                        If msd_cmd.MSD_check(SW, msg) Then
                            If msdZ_cmd.MSDZ_SendOnePara(U) Then
                                UserParamUpdateCnt = UserParamUpdateCnt + 1
                                msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString()
                                SW = True
                                working(msg, SW)
                                msdZ_cmd.MSDZ_RecvOnePara(U)
                                msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString()
                                SW = False
                                working(msg, SW)
                            Else
                                GLB_user_data(U \ 256, U Mod 256) = i
                                msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString()
                                SW = False
                                working(msg, SW)
                                Exit Sub
                            End If ' ユーザーパラメータ設定
                        Else
                            GLB_user_data(U \ 256, U Mod 256) = i
                            msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString()
                            SW = False
                            working(msg, SW)
                            Exit Sub
                        End If
                    End If
                Else

                    GLB_ParaSync = False

                End If

            End If
        End If

    End Sub

    ''
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)

        ' An empty msg leaves the status text unchanged; SW chooses between the wait cursor and
        ' the default cursor.
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If

        If SW Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    Public Sub ConnectError()
        ' A disabled cancel button means an analysis is running, so closing is deferred through
        ' fClose until TimDatPol_Tick sees the analysis end; otherwise the form closes at once.
        If CmdCancel.Enabled = False Then
            fClose = True
        Else
            CmdCancel_Click(CmdCancel, Nothing)
        End If
    End Sub
End Class
End Namespace

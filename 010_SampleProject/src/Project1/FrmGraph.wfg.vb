' Loads wave-graphic files and applies what was loaded to this form, and also limits the
' measurement-item check boxes, keeps the sampling slider and NumericUpDown in step, and
' dispatches the toolbar buttons. LoadGraph passes an extension filter and a title to
' BanNouYomiKomi and treats any result containing "cancel" as an aborted load. OmakaseYomiKomi
' loads a file by its extension and reports "cond" on success; that tag is what BanNouHanEi and
' UpdZyouKen test with InStr. The GLB_DEFFIL_* skip flags, the WGD globals and the CsvRead*
' sampling values are shared state between these steps.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace Project1
Partial Friend Class FrmGraph
	Inherits System.Windows.Forms.Form

	'画面をモーダレス表示可/不可



	Private Function OmakaseYomiKomi(ByRef FileName As String) As String
		Dim WaveMC_temp As WGD.MesCond
		Dim WaveMCRef_temp() As WGD.MesCond
		Dim GrpMsrItm_temp() As Glb0.TypeGrpMsrItm
		Dim WGDAT_temp() As WGD.WavGrpDat
		Dim WGDATRef_temp(,) As WGD.WavGrpDat
		Dim ExitStat As Short
		Dim Extentions As String
		Dim UDPSPARAF As Boolean

		'読み込みのキャンセルの場合のため、現在の設定を保留
		WaveMC_temp = New WGD.MesCond
		WaveMCRef_temp = WGD.GLB_WaveMCRef.Clone
		GrpMsrItm_temp = Glb0.GLB_GrpMsrItm.Clone
		WGDAT_temp = WGD.WGDAT.Clone
		WGDATRef_temp = CType(WGD.WGDATRef.Clone, WGD.WavGrpDat(,))
		With WaveMC_temp
			WaveMC_temp = WGD.GLB_WaveMC
		End With
		' The default result is "cancel", so every path that does not reach the final assignment
		' reports cancel, including a file that Dir cannot find.
		OmakaseYomiKomi = "cancel"

		If Dir(FileName) <> "" Then
			' Success always reports "cond", whichever of the three loaders ran, so the caller
			' takes the condition-update path for data and parameter files too.
			Extentions = "cond"

			' These skip flags are set only for this load; after the Select block they are all
			' cleared, along with SkipWavCnd and WavRefLoading, whatever the outcome.
			GLB_DEFFIL_SkipWavDat = True
			GLB_DEFFIL_SkipPrm = True
			GLB_DEFFIL_SkipWavRefDat = True

			' The frame-match flag is remembered here so that a failed load can put it back
			' through SetMatchFrameType.
			Dim wfgMatchFrame As Boolean = GLB_MatchFrameType.WFG


			DiffReadSmpl.Initialize()

			' The file goes through DefFil.FIL_LoadWaveData before the extension-specific loader
			' below runs. ChkMatchFrameType is called only when GLB_KiSyuMei2 is set.
			DefFil.FIL_LoadWaveData(FileName)

			'　アスタ対応によって波形グラフィックのフレームのミスマッチが発生する為、チェックしたほうがよい
			If GLB_KiSyuMei2 IsNot Nothing Then
				DefFil.ChkMatchFrameType(GLB_KiSyuMei2, Glb0.MatchFrameCtrl.WaveFormGraphics)
			End If

			' Right(FileName, 5) takes the last five characters, for example ".wgd6" from
			' "C:\a\x.wgd6". The match is case-sensitive, so ".WGD6" falls to Case Else.
			Select Case VB.Right(FileName, 5)

        Case ".wgc5", ".wgc6"
          ExitStat = FIL_LoadWaveCond(FileName)

        Case ".wgd5", ".wgd6"
          ExitStat = FIL_LoadWaveData(FileName)

        Case ".wgp5", ".wgp6"
          ExitStat = FIL_LoadWaveDataPara(FileName, UDPSPARAF)

        Case Else
          ' An unknown extension only shows a message. ExitStat stays 0, so the frame flag is
          ' restored and the result stays "cancel".
          MsgBox(rm.GetString("FrmFFT_FrmFFT_ReadData_different").ToString, , rm.GetString("ReadWaveGraphicFile").ToString)

      End Select

			GLB_DEFFIL_SkipWavCnd = False
			GLB_DEFFIL_SkipWavDat = False
			GLB_DEFFIL_SkipWavRefDat = False
			GLB_DEFFIL_SkipPrm = False
			GLB_DEFFIL_WavRefLoading = False

			'読込失敗時は以前の設定を復帰
      If Not ExitStat Then
        ' Not on a Short is bitwise: 0 becomes -1 and takes this branch, while a loader result of
        ' -1 becomes 0 and goes to Else. Only the frame flag is restored here, not the data
        ' snapshots.
        Call DefFil.SetMatchFrameType(Glb0.MatchFrameCtrl.WaveFormGraphics, wfgMatchFrame)
      Else
        ' When CheckDiff reports a difference, the snapshots taken above are put back and ExitStat
        ' is cleared. The function then returns "cancel".
        If FileName.Contains("\Sumple_") Then
          ' CheckDiff is consulted only for paths containing "\Sumple_". Other files skip the
          ' sampling check entirely.
          If DiffReadSmpl.CheckDiff() Then
            '選択サンプリングに読めるデータがない
            DiffReadSmpl.Initialize()

            With WaveMC_temp
              WGD.GLB_WaveMC = WaveMC_temp
            End With
            WGD.GLB_WaveMCRef = WaveMCRef_temp
            Glb0.GLB_GrpMsrItm = GrpMsrItm_temp
            WGD.WGDAT = WGDAT_temp
            WGD.WGDATRef = WGDATRef_temp
            MsgBox(rm.GetString("FrmFFT_FrmFFT_ReadData_FailRead") + vbCrLf + rm.GetString("FrmFFT_FrmFFT_ReadData_FailSampling"), , rm.GetString("ReadWaveGraphicFile"))
            ExitStat = 0
          End If
        End If

        If ExitStat <> 0 Then OmakaseYomiKomi = Extentions

      End If
    End If

	End Function
	'---------------------------------------------------------------------------------------
	' Procedure	: ChkItem_CheckStateChanged
	' Purpose	: 項目のビジブルの変更によって呼び出される
	'			: ルーチンは、グループ選択されている項目の数を計算し
	'			: 選択数が上限に達した時は、選択されていない項目を無効に
	'			: する
	'---------------------------------------------------------------------------------------
	Private Sub ChkItem_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    ' Counts the boxes that are both checked and visible among items 1 to 6. Index 0 is never
    ' counted, and a checked but hidden item does not add to the count.
    Dim i, bCnt As Short

    bCnt = 0
      For i = 1 To 6
        If Glb0.GLB_GrpMsrItm(i).Visible Then
          If ChkItem(i).CheckState = System.Windows.Forms.CheckState.Checked Then
            bCnt = bCnt + 1
          End If
        End If
      Next i

    ' Once the limit is reached, every unchecked box is disabled, hidden ones included. For
    ' example, with a limit of 3 and items 1, 2 and 4 checked, only those three stay enabled;
    ' unchecking 4 drops the count to 2 and re-enables all boxes.
    If bCnt >= Glb0.GLB_GraphMeasureItemCount Then
      For Each Term As System.Windows.Forms.CheckBox In ChkItem
        Term.Enabled = Term.CheckState = CheckState.Checked
      Next
    Else
      '--- 有効、無効を全てリセットする
      For Each Term As System.Windows.Forms.CheckBox In ChkItem
        Term.Enabled = True
      Next
    End If

  End Sub

	Private Sub UpdZyouKen(ByRef LoadItem As String)

		' Acts only for tags containing "cond". In non-A6 mode only the slider maximum changes,
		' while A6 mode reconfigures the NumericUpDown; in both modes the CsvRead* values are
		' copied into GLB_WaveMC.
		If InStr(LoadItem, "cond") <> 0 Then
			If Not ModeA6Extention Then
				SldSmp.Maximum = CsvReadSldSmpMax
			Else
				UpdNudSamplingSet(CsvReadSmpUnit, CsvReadSldSmpMax, CsvReadSldValue)
			End If

			WGD.GLB_WaveMC.sample_time = CsvReadSldValue
			WGD.GLB_WaveMC.sample_unit = CsvReadSmpUnit
			WGD.GLB_WaveMC.sample_limit = CsvReadSldSmpMax

      '******** 2009/02/20　軸ロード変更に対して
      Dim i_Temp As Single
      ' MultX is captured before the grid routines run and later passed to SetXRange. CShort
      ' rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
      i_Temp = WGD.WGDAT(0).MultX

      '波形グラフィックのグリッド上の値を更新する
      DispGrid()

      '測定の波形グラフィックのグリッド上の値を更新する
      DispTrgGrid()

			'******** 2009/02/20　軸ロード変更に対して
			'設定読み込み時の波形ルート
			Call DispSubGrid()

			'	設定を読み込んだら、項目をロードする
      LoadCmbGrpMsrItm(SelectObject, 1, 1,
        1, Glb0.GrpMsrItmSyurui.AnalogSignal)

      With SelectObject
        ' SetXRange runs only when the item list is not empty. An empty list leaves the X range
        ' unchanged.
        If .Items.Count > 0 Then
          .SelectedIndex = 0
          SetXRange(CShort(i_Temp))
        End If
      End With

    End If

	End Sub

	Private Sub BanNouHanEi(ByRef LoadItem As String, ByRef FileName As String, Optional ByVal ConvertFlg As Boolean = False)
		Dim smpSaveCnvFlg As Boolean

		Dim cnvFlg_Save As Boolean

		' The flag is saved before ConvertMesItm runs. ConvWGDAT then runs only if GLB_CngVerFlg
		' differs afterward.
		cnvFlg_Save = GLB_CngVerFlg	'[FEATURE]プロファイルを検索して読む対応 

		'==> [FEATURE]プロファイルを検索して読む対応
		If InStr(LoadItem, "toref") <> 0 Then
			smpSaveCnvFlg = GLB_CngVerFlg
		ElseIf InStr(LoadItem, "param") <> 0 Then
			smpSaveCnvFlg = ConvertFlg	' True O:ToForm()　次の関数で値を書き換わっている
		ElseIf InStr(LoadItem, "result") <> 0 Then
			smpSaveCnvFlg = False
		ElseIf InStr(LoadItem, "cond") <> 0 Then
			smpSaveCnvFlg = PVT_CngVerType.Convertf
		Else
			smpSaveCnvFlg = GLB_CngVerFlg
		End If
		'<==

		Call ConvertMesItm(smpSaveCnvFlg)

		'********* ダイナミックレンジ変更に伴う修正　2005/07/04　*********
		'データが古いVersionならば換算データを更新。TOFORMは換算を行っているので更新を行わない。
    If GLB_CngVerFlg <> cnvFlg_Save Then
      Call ConvWGDAT()
    End If

    If InStr(LoadItem, "cond") <> 0 Then
			UpdZyouKen(LoadItem)
		End If

		If InStr(LoadItem, "result") <> 0 Then
			PVT_FileDataLoaded = True
		End If

    If InStr(LoadItem, "param") <> 0 Then
      GLB_RecvByAxis = False
      GLB_RecvByPage = False
      Try
        Dim isParaLoaded As Boolean = uty.UTY_IsLoad("FrmPara")
        If Not isParaLoaded Then
          ' When the tree data cannot be read, the message names the parameter-tree file, and Exit
          ' Try skips the rest of the block. The graph is still redrawn below.
          If Not CsvFil.CSV_GetTreeData(Not LoadF.ParameterTree) Then
            MsgBox(rm.GetString("FrmPara_FrmPara_Load_CsvFile").ToString().Replace("%FILE%", GLB_GetDefFileName(DefFilePrm.ParameterTree, True)), , rm.GetString("ReadParameter").ToString())
            Exit Try
          End If
        End If
        ' On a communication resume, Exit Sub returns before the redraw at the end of this method.
        If ComResume Then
          If GLB_CommType = EnumCommType.usewifi Then
            '[WiFi]
            MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
          Else
            MsgBox(rm.GetString("CommunicationResumeError"))
          End If
          Exit Sub
        End If

        ' If FrmPara is not loaded, the status is set before the form is shown. If it is already
        ' loaded, SetModeAndStat receives the file name instead.
        If Not isParaLoaded Then
          pmt_Renamed.PMT_SetStat(EnumParaSource.PSfile, "", FileName)
          FrmPara.Show()
        Else
          FrmPara.SetModeAndStat(FileName)
        End If
                Catch ex As Exception
                End Try
    End If

    ' The Catch block is empty, so an exception in the parameter step still reaches this redraw.
    ' The redraw happens only while the form is visible.
    If Me.Visible Then
      Call ResrveDrawGraph(False, True)
    End If

  End Sub

	Private Sub LoadGraph(ByRef Extentions As String, ByRef TypeName_Renamed As String)
		Dim result As String

		Dim CloseStat As Boolean
		Dim ActiveStat As Boolean

		' Drag and drop and the working state are switched on before loading and switched back
		' only on a cancel. Any other result leaves them as set here.
		fDragAndDropDisabled = True

		ActiveStat = True
		CloseStat = True

		Call working(ActiveStat, CloseStat)

		result = BanNouYomiKomi(Extentions, TypeName_Renamed)
		If InStr(result, "cancel") <> 0 Then

			' 修正 2005.02.13 復帰パタンの修正
			'復帰の場合は読込中の場合である　状態を元に戻す
			CloseStat = False
			ActiveStat = False
			Call working(CloseStat, ActiveStat)

			fDragAndDropDisabled = False
			' 修正 2005.02.13 復帰パタンの修正

			Exit Sub
		End If

	End Sub

	Private Sub BtnYomiDashi()
		' The toolbar load passes all three extension tokens at once, while each menu handler
		' below passes a single one.
		LoadGraph("wgdwgcwgp", rm.GetString("FrmGraph_FrmGraph_BtnYomiDashi_Title").ToString())
	End Sub

  Public Sub MnuZyouKenYomiDashi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZyouKenYomiDashi.Click
    Call LoadGraph("wgc", rm.GetString("FrmGraph_FrmGraph_MnuZyouKenYomiDashi_Click_Title").ToString)
  End Sub

	Public Sub MnuKeKKaYomiDashi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuKeKKaYomiDashi.Click
		Call LoadGraph("wgd", rm.GetString("WaveFormGraphic").ToString)
	End Sub

	Public Sub MnuKeKKaPrmYomiDashi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuKeKKaPrmYomiDashi.Click
		Call LoadGraph("wgp", rm.GetString("FrmGraph_FrmGraph_MnuKeKKaPrmYomiDashi_Click_Title").ToString)
	End Sub

	'---------------------------------------------------------------------------------------
	' Procedure	: GetSamplingSettings
	' Purpose	: 横軸のサンプリング設定を読み込む
	'---------------------------------------------------------------------------------------
	Private Sub GetSamplingSettings()
		CsvReadSldSmpMax = Glb0.GLB_SampleLimit
		CsvReadSldValue = 1
		CsvReadSmpUnit = Glb0.GLB_SampleUnit
    '[FEATURE]スキャンA6の実装
		If Glb0.GLB_SampleLimit > 255 Or Glb0.GLB_TrigAverageDisp Then
			ModeA6Extention = True
			UpdNudSamplingSet(Glb0.GLB_SampleUnit, CsvReadSldSmpMax, CsvReadSldValue)
		Else
			ModeA6Extention = False
			SldSmp.Maximum = Glb0.GLB_SampleLimit
		End If
	End Sub

	Private Sub SldSmp_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SldSmp.ValueChanged
		If HScr(0) Is Nothing Then Exit Sub ' Mono raises ValueChanged while InitializeComponent sets Minimum, before the scroll bars exist
    ' Refreshes the interval and time labels before resetting the X range.
    SldSmp_Scroll(SldSmp, New EventArgs)
		SetXRange(1)

	End Sub

	''' <summary>
	''' The slider is inverted: the step count is Maximum + Minimum - Value. For example, with a
	''' range of 1 to 10, a value of 8 and a sample_unit of 0.001, the step count is 3, the interval
	''' label shows 3.000 and the time label shows 3072, which is 1024 times the interval.
	''' </summary>
	Private Sub SldSmp_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles SldSmp.Scroll
    '##### 2011/09/02 #####
    '---------------------リボン導入工程
    'サンプリング間隔を示す部分を旧と新で別来処理するよう変更
    'スキャンA6と非スキャンA6の処理を分離させる為、旧グラフ画面から持ってくる

    LblSmpInt.Text = rm.GetString("Cycle").ToString & ((SldSmp.Maximum + SldSmp.Minimum - SldSmp.Value) * WGD.GLB_WaveMC.sample_unit * 1000).ToString("0.000") & rm.GetString("FrmGraph_FrmGraph_LblSmpInt_Unit").ToString()
    LblSmpTim.Text = rm.GetString("MeasuringTime").ToString & ((SldSmp.Maximum + SldSmp.Minimum - SldSmp.Value) * WGD.GLB_WaveMC.sample_unit * 1000 * 1024).ToString("0") & rm.GetString("FrmGraph_FrmGraph_LblSmpTim_Unit").ToString()
  End Sub

	'---------------------------------------------------------------------------------------
	' Procedure	: InitNumericUpDown
	' Purpose	: サンプリングNumericUpDownコントロールの初期化
	'---------------------------------------------------------------------------------------
	Private Sub InitNumericUpDown()
		With WGD.GLB_WaveMC
			lblSmpIntA6.Text = rm.GetString("Cycle").ToString
      LblSmpTimHdA6.Text = rm.GetString("MeasuringTime").ToString
			' Configures the control from GLB_WaveMC, then normalizes the value and fills the time
			' label.
			UpdNudSamplingSet(.sample_unit, .sample_limit, .sample_time)
			UpdNudSamplingVal()
		End With

	End Sub

	Private Sub nudSampling_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudSampling.ValueChanged
		' UpdNudSamplingVal can set Value itself, which raises this event again. The static flag
		' stops that re-entry, and nothing runs while FrmGraphActive is False.
		Static sync As Boolean = False
		If FrmGraphActive AndAlso sync = False Then
			sync = True
			Call UpdNudSamplingVal()
			SetXRange(1)
			sync = False
		End If
	End Sub

	'---------------------------------------------------------------------------------------
	' Procedure	: UpdNudSamplingSet
	' Purpose	: サンプリング間隔・時間のNumericUpDownコントロールの設定値を更新する
	'---------------------------------------------------------------------------------------
	Public Sub UpdNudSamplingSet(ByVal unit As Double, ByVal limit As Short, ByVal time As Short)
		' One step equals unit * 1000, and the minimum is one step. For example, unit 0.0005,
		' limit 2000 and time 4 give an increment of 0.5, a maximum of 1000 and a value of 2.
		' NumericUpDown throws when Value falls outside Minimum to Maximum, so time must lie
		' within 1 to limit.
		Dim delta As Double
		delta = unit * 1000

		With nudSampling
			.Increment = CDec(delta)
			.Minimum = .Increment
			.Maximum = CDec(delta * limit)
			.Value = CDec(delta * time)
		End With
	End Sub

	'---------------------------------------------------------------------------------------
	' Procedure	: UpdNudSamplingVal
	' Purpose	: サンプリング時間を更新してテキストを書き換える
	'---------------------------------------------------------------------------------------
	Private Sub UpdNudSamplingVal()
		Dim minimum As Double = nudSampling.Minimum
		If minimum <= 0 Then
			' 得られた値が0だった場合の処理
			LblSmpTimA6.Text = "0" & rm.GetString("FrmGraph_FrmGraph_LblSmpTim_Unit")
		Else
			Dim amari As Double
			' Snaps the value down to a whole number of steps. For example, with a minimum of 0.5,
			' a value of 1.7 leaves a remainder of 0.2 and becomes 1.5, Tag becomes 3 and the time
			' label shows 1536.
			amari = CDbl(nudSampling.Value Mod nudSampling.Minimum)
			If nudSampling.Value < nudSampling.Minimum Then
				nudSampling.Value = nudSampling.Minimum
			ElseIf amari <> 0.0 Then
				nudSampling.Value -= amari
			End If
			nudSampling.Tag = CShort(CDbl(nudSampling.Value) / minimum)
      LblSmpTimA6.Text = (nudSampling.Value * 1024).ToString("0") + rm.GetString("FrmGraph_FrmGraph_LblSmpTim_Unit").ToString
    End If
  End Sub

  Private Function IsLevelHaveFocus() As Boolean

    ' Any error while reading the active control is swallowed and cleared. The result is True only
    ' when the active control's Name is "level".
    On Error Resume Next
    Dim rtn As Boolean = False
    If Me.ActiveControl IsNot Nothing AndAlso Me.ActiveControl.Name = "level" Then
      rtn = True
    End If
    Call Err.Clear()
    Return rtn

  End Function


  Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles FileLoad.Click,
    Save.Click, Print.Click, Escape.Click, Mesure.Click,
    Off.Click, Comment.Click, ToRef.Click, DelRef.Click,
    TrigerSet.Click, TrigerGet.Click, MesureGet.Click, ScreenCap.Click


    ' Dispatches on the sender's Name through late binding. A name not listed here does nothing.
    Select Case sender.Name
      Case "FileLoad" : BtnYomiDashi()
      Case "Save" : BtnHoZon()
      Case "Print" : g_print_Click(g_print, New EventArgs)
      Case "Escape" : Me.Close()
      Case "Mesure"	: SokuTei()
      Case "Off" : CmdMesCancel_Click()
      Case "Comment" : MnuHenSyuComment_Click(MnuHenSyuComment, New EventArgs)
      Case "ToRef" : SanSyouTenSou_Click(SanSyouTenSou, New EventArgs)
      Case "DelRef" : DelRefData()
      Case "TrigerSet" : SetTriger()
      Case "TrigerGet" : GetTriger()
      Case "MesureGet" : GetMeasure()
      ' The capture runs on a later timer tick rather than inside this click handler.
      Case "ScreenCap" : TimScrCap.Enabled = True

    End Select

	End Sub

  Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
    ' The timer disables itself first, so each ScreenCap click produces one capture. Y is passed
    ' before X.
    TimScrCap.Enabled = False
    GetScreen(Size, Location.Y, Location.X, WindowState)

  End Sub

End Class
End Namespace

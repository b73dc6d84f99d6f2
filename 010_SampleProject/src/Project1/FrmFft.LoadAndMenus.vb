' Sets up and runs an FFT measurement screen. On load, the form wires the track bars into arrays
' and resets the shared measurement records and graph layouts. It enables measurement controls
' only when a port is configured, then loads or creates the user condition file under a named
' mutex. Menu handlers run modal dialogs (measurement, analysis, comment, print) and afterwards
' refresh the condition display and graphs. A successful measurement marks data ready, writes a
' temp .idt file, runs DoFFT and redraws. Closing saves the condition file under the same mutex
' and disposes the drawing bitmaps, so those bitmaps must not be used after ConditionSaveFunc.
#Region "Option"
#End Region

Imports System.IO
Imports System.Threading
Imports System.Drawing.Printing

Namespace Project1
Partial Friend Class FrmFft
	Inherits System.Windows.Forms.Form

	'	// 測定条件が有効かどうかを保持する

#Region "Windows フォーム デザイナーで生成されたコード "
  ''' <summary>
  ''' These four vertical and two horizontal bars are copied into the VScr and HScr arrays in
  ''' FrmFft_Load, so one handler per event serves every bar.
  ''' </summary>
  Public WithEvents _VScr_0 As System.Windows.Forms.TrackBar
  Public WithEvents _VScr_1 As System.Windows.Forms.TrackBar
  Public WithEvents _VScr_2 As System.Windows.Forms.TrackBar
  Public WithEvents _VScr_3 As System.Windows.Forms.TrackBar
  Public WithEvents _HScr_0 As System.Windows.Forms.TrackBar
  Public WithEvents _HScr_1 As System.Windows.Forms.TrackBar
  Public WithEvents ImageList1 As System.Windows.Forms.ImageList
  ''' <summary>
  ''' Stopped in ConditionSaveFunc before the condition file is saved and the bitmaps it may draw on
  ''' are disposed.
  ''' </summary>
  Public WithEvents TimRefreshGraph As System.Windows.Forms.Timer
  Public WithEvents FramMode As System.Windows.Forms.GroupBox
  Public WithEvents MnuKaiseki As System.Windows.Forms.ToolStripMenuItem
#End Region

	''' <summary>
	''' Returns a boxed True only when the name is non-empty, ends in ".idt" and Fil.FIL_LoadFile
	''' reports success into Glb1.RD. An empty name returns False with no message; a wrong extension
	''' or failed load shows a message and returns False.
	''' </summary>
	Private Function ReadData(ByRef ReadFile As String) As Object
		Dim ret As Object = False
		If ReadFile <> "" Then
			' LCase makes the check case-insensitive: "DATA.IDT" passes, while "a.idt2" fails.
			If LCase(Strings.Right(ReadFile, 4)) <> ".idt" Then
				MsgBox(GLB15.rm.GetString("FrmFFT_FrmFFT_ReadData_different").ToString(), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmFFT_FrmFFT_ReadData_Read").ToString())
			Else
				Glb1.Void = Fil.FIL_LoadFile(Glb1.RD, ReadFile)
				If Glb1.Void = False Then
					MsgBox(GLB15.rm.GetString("FrmFFT_FrmFFT_ReadData_FailRead").ToString(), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmFFT_FrmFFT_ReadData_Read").ToString())
				Else
					RefreshCondition(True)
					' The model code is shown in hex, so a KisyuCode of 255 displays as "FF".
					LblBui.Text = CStr(Glb1.RD.BuI)
					LblKsy.Text = Hex(Glb1.RD.KisyuCode)
					ret = True
				End If
			End If
		End If
		Return ret
	End Function

	''' <summary>
	''' Same pattern as ReadData without the extension check: an empty name returns False silently,
	''' and a failed save shows a message and returns False.
	''' </summary>
	Private Function WriteData(ByRef file As String) As Object
		Dim ret As Object = False
		If file <> "" Then
			Glb1.Void = Fil.FIL_SaveFile(Glb1.RD, file)
			If Glb1.Void = False Then
				MsgBox(GLB15.rm.GetString("FrmFFT_FrmFFT_WriteData_FailWrite").ToString(), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmFFT_FrmFFT_WriteData_save").ToString())
			Else
				ret = True
			End If
		End If
		Return ret
	End Function

	Private Sub FrmFft_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The main window's toolbar stays disabled for the whole setup and is re-enabled at the
		' end of this handler.
		My.Forms.Panaterm.ToolStrip1.Enabled = False
		StartPosition = FormStartPosition.Manual
		Location = New Point(0, 0)
		Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
		FileLoad.Image = ImageList1.Images(0)
		Save.Image = ImageList1.Images(0)
		Comment.Image = ImageList1.Images(1)
		Print.Image = ImageList1.Images(2)
		ToReference.Image = ImageList1.Images(3)
		EnaRef.Image = ImageList1.Images(4)
		Escape.Image = ImageList1.Images(5)
		SokuTei.Image = ImageList1.Images(6)
		Kaiseki.Image = ImageList1.Images(7)
		callHelp.Image = ImageList1.Images(8)
		ScreenCap.Image = ImageList1.Images(9)
		MesureGet.Image = ImageList1.Images(4)
		AddHandler MnuHoZon.DropDown.Opening, AddressOf DropDown_Opening

		Dim portEnabled As Boolean
		Dim helpFile As String
		Dim idx As Integer
		Dim mtx As Mutex

		' Gain data is read before anything else because GainFlg is passed to every measurement
		' dialog.
		Me.GainFlg = CSV_GetGainData(m_GainFileName)

		' The help PDF name is prefixed by a language resource; if that file is missing, F1 help
		' is switched off for this form.
		helpFile = uty.UTY_AppFullPath("help\" & GLB15.rm.GetString("defFileLanguage").ToString() & "FftTuning.pdf")
		If File.Exists(helpFile) Then
			HelpProvider1.HelpNamespace = helpFile
			HelpProvider1.SetShowHelp(Me, True)
		Else
			HelpProvider1.HelpNamespace = ""
			HelpProvider1.SetShowHelp(Me, False)
		End If

		' The same two handlers are attached to every bar, so the handlers must tell the bars
		' apart from the sender.
		VScr(0) = _VScr_0
		VScr(1) = _VScr_1
		VScr(2) = _VScr_2
		VScr(3) = _VScr_3
		For idx = 0 To 3
			AddHandler VScr(idx).Scroll, AddressOf VScr_Scroll
			AddHandler VScr(idx).ValueChanged, AddressOf VScr_Change
		Next
		HScr(0) = _HScr_0
		HScr(1) = _HScr_1
		For idx = 0 To 1
			AddHandler HScr(idx).Scroll, AddressOf HScr_Scroll
			AddHandler HScr(idx).ValueChanged, AddressOf HScr_Change
		Next
		VScrool.Value = 0

		Glb8.FileRD.Initialize()
		GlbFft.FileRefRD.Initialize()
		Glb9.RefRD.Initialize()

		' All three bitmaps are sized to PicGrp once at load and are disposed in
		' ConditionSaveFunc.
		Picture1Bitmap = New Bitmap(PicGrp.Width, PicGrp.Height)
		Picture1Bitmap_bak = New Bitmap(PicGrp.Width, PicGrp.Height)
		Picture1Bitmap_boxback = New Bitmap(PicGrp.Width, PicGrp.Height)
		' Screen scale is the picture size over the base size; pdoc_PrintPage overwrites these
		' values, and fPrintGraph recomputes them with this same formula.
		Grp.GrpScale_x = CSng(PicGrp.Width / BASESCALE_X)
		Grp.GrpScale_y = CSng(PicGrp.Height / BASESCALE_Y)

		' Measurement and reference data both start not ready, so ReflectDataReady shows that
		' nothing is loaded.
		Glb1.RD.Initialize()
		Glb1.RD.DataReady = False
		Glb9.RefRD.DataReady = False
		ReflectDataReady()
		ConditionIsReady = False

		' A port number of zero disables every measurement control, including the mode radio
		' buttons.
		portEnabled = (com.GLB_Port <> 0)
		SokuTei.Enabled = portEnabled
		MnuSokuTei.Enabled = portEnabled
		FramMode.Enabled = portEnabled
		RadioMode0.Enabled = portEnabled
		RadioMode1.Enabled = portEnabled
		RadioMode2.Enabled = portEnabled
		RadioMode3.Enabled = portEnabled

		' With communication disabled, the analysis button is hidden, its menu item is disposed
		' and MnuInSatu's MergeIndex is set to 4.
		If Glb0.GLB_ComEnable = 0 Then
			Kaiseki.Visible = False
			MnuKaiseki.Dispose()
			MnuInSatu.MergeIndex = 4
		End If

		' The count is checked before indexing, so a shorter information list cannot index past
		' its end; even when shown, MesureGet is enabled only if a port exists.
		If Glb0.GLB_FftTuningInformationCount >= 8 AndAlso Glb0.GLB_FftTuningInformation(7).Value = "1" Then
			MesureGet.Visible = True
			MesureGet.Enabled = portEnabled
		Else
			MesureGet.Visible = False
			MesureGet.Enabled = False
		End If

		' The frame is 135 high with the fourth mode and 107 without it, leaving room for one more
		' radio button.
		If Glb0.GLB_FftTuningInformationCount >= 9 AndAlso Glb0.GLB_FftTuningInformation(8).Value = "1" Then
			RadioMode3.Visible = True
			FramMode.Height = 135
		Else
			RadioMode3.Visible = False
			FramMode.Height = 107
		End If

		Glb1.RD.Smp = Glb1.GLB_FftSmpValue
		Glb1.RD.Amp = Glb1.GLB_FftAmpValue
		Glb1.RD.Trq = Glb1.GLB_FftTrqValue
		Glb1.RD.Off = Glb1.GLB_FftOffValue
		Glb1.RD.Pnt = Glb1.GLB_Points
		Glb1.RD.Mode = Glb1.GLB_FftModeValue
		' The model code is zeroed here and only becomes non-zero after a file is read or a
		' measurement succeeds.
		Glb1.RD.KisyuCode = 0
		Glb1.RD.FceEnabled = Glb1.GLB_FftFceEnabled
		Glb1.RD.Fce = Glb1.GLB_FftFceValue

		Glb2.GGD.Initialize()
		Glb2.GGD.DataReady = False
		Glb5.PGD.Initialize()
		Glb5.PGD.DataReady = False

		' The two graphs share left, width, height and X scaling; GGD sits at Top 500 and PGD at
		' 3100. Owari is half the point count, for example 1024 points give 512.
		Glb2.GGD.XTitle = GLB15.rm.GetString("FrmFFT_FrmFFT_GGD_XTitle").ToString()
		Glb2.GGD.Ytitle1 = GLB15.rm.GetString("FrmFFT_FrmFFT_GGD_Ytitle1").ToString()
		Glb2.GGD.Ytitle2 = GLB15.rm.GetString("FrmFFT_FrmFFT_GGD_Ytitle2").ToString()
		Glb2.GGD.LEFT_Renamed = 900
		Glb2.GGD.Top = 500
		Glb2.GGD.Width = 5000
		Glb2.GGD.Height = 2000
		Glb2.GGD.XOff = 0
		Glb2.GGD.YOff = 1000
		Glb2.GGD.XMag = 1600
		Glb2.GGD.YMag = 20
		Glb2.GGD.MeMori = 20
		Glb2.GGD.Col = RGB(0, 0, 0)
		Glb2.GGD.MeMoriCol = RGB(0, 0, 0)
		Glb2.GGD.Cur_Col = RGB(0, 150, 0)
		Glb2.GGD.MarkCol = RGB(150, 0, 0)
		Glb2.GGD.PlotCol = RGB(0, 0, 255)
		Glb2.GGD.CurPos = 1
		Glb2.GGD.Hajime = 1
		Glb2.GGD.Owari = CShort(Glb1.GLB_Points / 2)
		Glb2.GGD.Title = ""
		Glb2.GGD.XLimH = uty.UTY_Log10(Glb1.GLB_FFTMaxFreq)
		Glb2.GGD.ShowComment = False
		Glb2.GGD.FontName = AppFonts.MiddleFont(False).Name

		' Cursor range in thousandths of a decade: a max frequency of 1000 gives log10 = 3, so the
		' maximum is 2999.
		HScrCsr.Maximum = CInt(uty.UTY_Log10(Glb1.GLB_FFTMaxFreq) * 1000 - 1)

		Glb5.PGD.XTitle = GLB15.rm.GetString("FrmFFT_FrmFFT_PGD_XTitle").ToString()
		Glb5.PGD.Ytitle1 = GLB15.rm.GetString("FrmFFT_FrmFFT_PGD_Ytitle1").ToString()
		Glb5.PGD.Ytitle2 = GLB15.rm.GetString("FrmFFT_FrmFFT_PGD_Ytitle2").ToString()
		Glb5.PGD.LEFT_Renamed = 900
		Glb5.PGD.Top = 3100
		Glb5.PGD.Width = 5000
		Glb5.PGD.Height = 2000
		Glb5.PGD.XOff = 0
		Glb5.PGD.YOff = 1000
		Glb5.PGD.XMag = 1600
		Glb5.PGD.YMag = 5
		Glb5.PGD.MeMori = 90
		Glb5.PGD.Col = RGB(0, 0, 0)
		Glb5.PGD.MeMoriCol = RGB(0, 0, 0)
		Glb5.PGD.Cur_Col = RGB(0, 150, 0)
		Glb5.PGD.MarkCol = RGB(150, 0, 0)
		Glb5.PGD.PlotCol = RGB(0, 0, 255)
		Glb5.PGD.CurPos = 1
		Glb5.PGD.Hajime = 1
		Glb5.PGD.Owari = CShort(Glb1.GLB_Points / 2)
		Glb5.PGD.Title = ""
		Glb5.PGD.XLimH = uty.UTY_Log10(Glb1.GLB_FFTMaxFreq)
		Glb5.PGD.ShowComment = True
		Glb5.PGD.FontName = AppFonts.MiddleFont(False).Name

		Glb12.RefGGD = Glb2.GGD
		Glb12.RefGGD.Initialize()
		Glb13.RefPGD = Glb5.PGD
		Glb13.RefPGD.Initialize()

		' Scroll bars, condition display and layout are refreshed only after all records and graph
		' settings are in place.
		VScrUpd()
		HScrUpd()
		RefreshCondition(True)
		FrmFft_ResizeSub()

		' Load and ConditionSaveFunc share this named mutex to serialize access to the user
		' condition file. If it is not acquired within one second, the file is neither loaded nor
		' created and the defaults above remain.
		mtx = New Mutex(False, Application.ProductName & "USerFCS")
		Try
			If mtx.WaitOne(1000, False) Then
				Try
					Dim userCondFile As String = m_UserCondFile
					If Not My.Computer.FileSystem.FileExists(userCondFile) Then
						' A missing condition file is created from the current settings instead of
						' being loaded.
						Fil_SaveFile_FCS(True)
					Else
						Fil_LoadFile_FCS(userCondFile)
					End If
				Finally
					' Released only on the path that acquired it; Close in the outer Finally
					' always runs.
					mtx.ReleaseMutex()
				End Try
			End If
		Finally
			mtx.Close()
		End Try

		CmbWindow.Value = PVT_Smoothing
		Me.AllowDrop = True
		TimScrCap.Enabled = False
		MyBase.Show()
		FrmFftActive = True
		My.Forms.Panaterm.ToolStrip1.Enabled = True
		MenuScreen.Dispose()
	End Sub

	Private Sub TimMeasurement_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimMeasurement.Tick
		' Acts as a one-shot: the timer turns itself off and then starts a measurement exactly as
		' the menu item would.
		sender.Enabled = False
		MnuSokuTei_Click(MnuSokuTei, New System.EventArgs())
	End Sub

	Private Sub FrmFft_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		ConditionSaveFunc()
	End Sub

	''' <summary>
	''' Both timers are stopped before saving so no tick runs against the bitmaps that are disposed
	''' at the end. The save is skipped if the mutex is not obtained within one second.
	''' </summary>
	Public Sub ConditionSaveFunc()
		If TimRefreshGraph.Enabled Then
			TimRefreshGraph.Enabled = False
		End If
		If TimScrCap.Enabled Then
			TimScrCap.Enabled = False
		End If
		Dim mtx As Mutex = New Mutex(False, Application.ProductName & "USerFCS")
		Try
			If mtx.WaitOne(1000, False) Then
				Try
					Fil_SaveFile_FCS(False)
				Finally
					mtx.ReleaseMutex()
				End Try
			End If
		Finally
			mtx.Close()
		End Try
		Me.Visible = False
		Picture1Bitmap.Dispose()
		Picture1Bitmap_bak.Dispose()
		Picture1Bitmap_boxback.Dispose()
	End Sub

	Public Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _MnuFil_1.DropDownOpening
		My.Forms.Panaterm.MnuFilEnable(Me)
	End Sub

	Public Sub MnuSokuTei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSokuTei.Click
		Dim result As String
		' The old mode is kept so a failed or cancelled measurement leaves RD.Mode unchanged. The
		' first checked radio wins, and none checked means mode 0.
		Dim oldMode As Short = Glb1.RD.Mode

		If RadioMode0.Checked Then
			Glb1.RD.Mode = 0
		ElseIf RadioMode1.Checked Then
			Glb1.RD.Mode = 1
		ElseIf RadioMode2.Checked Then
			Glb1.RD.Mode = 2
		ElseIf RadioMode3.Checked Then
			Glb1.RD.Mode = 3
		Else
			Glb1.RD.Mode = 0
		End If

		' A new dialog is created for each run and disposed as soon as Exec returns its result
		' string.
		Me.FrmSokuTei = New FrmSokuTei()
		result = Me.FrmSokuTei.Exec(GainFlg, False)
		If Me.FrmSokuTei IsNot Nothing Then
			Me.FrmSokuTei.Dispose()
			Me.FrmSokuTei = Nothing
		End If
		Me.BringToFront()
		RefreshCondition(False)

		' Only the literal "failure" clears DataReady; "cancel" keeps the previous data, and any
		' other string counts as success.
		If result = "failure" Then
			Glb1.RD.Mode = oldMode
			Glb1.RD.DataReady = False
			ReflectDataReady()
			RefreshGraph()
			RefreshCondition(False)
		ElseIf result = "cancel" Then
			Glb1.RD.Mode = oldMode
			RefreshGraph()
			RefreshCondition(False)
		Else
			' On success, the data is marked ready and saved to ini\temp.idt before the FFT runs.
			' A failed save only shows a message; DoFFT and the redraw still happen.
			RefreshCondition(True)
			LblBui.Text = CStr(Glb1.RD.BuI)
			LblKsy.Text = Hex(Glb1.RD.KisyuCode)
			Glb1.RD.DataReady = True
			ReflectDataReady()
			Dim tempFile As String
			tempFile = uty.UTY_AppDataFullPath("ini\temp.idt")
			Glb1.Void = WriteData(tempFile)
			DoFFT(True)
			RefreshGraph()
		End If
	End Sub

	''' <summary>
	''' Identical to MnuSokuTei_Click except that Exec receives True as its second argument.
	''' </summary>
	Public Sub GetMeasure()
		Dim result As String
		Dim oldMode As Short = Glb1.RD.Mode

		If RadioMode0.Checked Then
			Glb1.RD.Mode = 0
		ElseIf RadioMode1.Checked Then
			Glb1.RD.Mode = 1
		ElseIf RadioMode2.Checked Then
			Glb1.RD.Mode = 2
		ElseIf RadioMode3.Checked Then
			Glb1.RD.Mode = 3
		Else
			Glb1.RD.Mode = 0
		End If

		Me.FrmSokuTei = New FrmSokuTei()
		result = Me.FrmSokuTei.Exec(GainFlg, True)
		If Me.FrmSokuTei IsNot Nothing Then
			Me.FrmSokuTei.Dispose()
			Me.FrmSokuTei = Nothing
		End If
		Me.BringToFront()
		RefreshCondition(False)

		If result = "failure" Then
			Glb1.RD.Mode = oldMode
			Glb1.RD.DataReady = False
			ReflectDataReady()
			RefreshGraph()
			RefreshCondition(False)
		ElseIf result = "cancel" Then
			Glb1.RD.Mode = oldMode
			RefreshGraph()
			RefreshCondition(False)
		Else
			RefreshCondition(True)
			LblBui.Text = CStr(Glb1.RD.BuI)
			LblKsy.Text = Hex(Glb1.RD.KisyuCode)
			Glb1.RD.DataReady = True
			ReflectDataReady()
			Dim tempFile As String
			tempFile = uty.UTY_AppDataFullPath("ini\temp.idt")
			Glb1.Void = WriteData(tempFile)
			DoFFT(True)
			RefreshGraph()
		End If
	End Sub

	Public Sub MnuKaiseki_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuKaiseki.Click
		' TimGain runs only while the analysis dialog is open.
		TimGain.Enabled = True
		FrmKaiSeki = New FrmFFTGain()
		FrmKaiSeki.Exec()
		If FrmKaiSeki IsNot Nothing Then
			FrmKaiSeki.Dispose()
			FrmKaiSeki = Nothing
		End If
		TimGain.Enabled = False
		Me.BringToFront()
		RefreshGraph()
	End Sub

	Public Sub MnuInSatu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuInSatu.Click
		Dim landscape As Short
		Dim printItems As String
		Dim dlgResult As System.Windows.Forms.DialogResult
		Dim frmItem As New FrmPrnItem()

		printItems = frmItem.Exec(GLB15.rm.GetString("FrmFFT_FrmFFT_MnuInSatu_Click_Print").ToString())
		' The item dialog returns a string that is searched for substrings, so "cancel", "graph"
		' and "parameter" are tested independently.
		If InStr(printItems, "cancel") <> 0 Then
			Exit Sub
		End If
		If Not PRD.PRD_PrinterReady() Then
			Exit Sub
		End If

		' From here on, errors do not stop the routine; one message is shown at the end if
		' Err.Number was set anywhere.
		On Error Resume Next

		If uty.UTY_ResourceIsShortForFileDialog() Then
			Exit Sub
		End If
		PrintDialogPrint.Document = PRD.pdoc
		dlgResult = PrintDialogPrint.ShowDialog()
		If dlgResult = System.Windows.Forms.DialogResult.Cancel Then
			Exit Sub
		End If

		If InStr(printItems, "graph") <> 0 Then
			' Orientation is saved as a Short (True becomes -1) and restored with CBool, so the
			' user's setting survives the forced portrait graph print.
			landscape = CShort(PRD.pdoc.DefaultPageSettings.Landscape)
			PRD.pdoc.DefaultPageSettings.Landscape = False
			Glb2.GGD.Top = 500
			Glb5.PGD.Top = 3100
			fPrintGraph()
			PRD.pdoc.DefaultPageSettings.Landscape = CBool(landscape)
		End If
		If InStr(printItems, "parameter") <> 0 Then
			pmt_Renamed.PMT_PrintParam00()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
			MsgBox(GLB15.rm.GetString("PrintError").ToString(), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmFFT_FrmFFT_MnuInSatu_Click_Print").ToString())
		End If
	End Sub

	Private Sub fPrintGraph()
		Try
			' The page handler is attached only for this one print; the Finally block detaches it
			' and restores the screen scale, even if Print throws.
			AddHandler PRD.pdoc.PrintPage, AddressOf pdoc_PrintPage
			PRD.pdoc.Print()
		Catch ex As Exception
			MessageBox.Show(ex.Message)
		Finally
			RemoveHandler PRD.pdoc.PrintPage, AddressOf pdoc_PrintPage
			Grp.GrpScale_x = CSng(PicGrp.Width / BASESCALE_X)
			Grp.GrpScale_y = CSng(PicGrp.Height / BASESCALE_Y)
		End Try
	End Sub

	Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)
		' Scale is taken from the printable area: in portrait, a width of 800 gives x = 800/6800 ≈
		' 0.118 and y = 800/5600 ≈ 0.143. Landscape uses the height instead.
		If ev.PageSettings.Landscape Then
			Grp.GrpScale_x = ev.PageSettings.PrintableArea.Height / 5600.0F
			Grp.GrpScale_y = ev.PageSettings.PrintableArea.Height / 6800.0F
		Else
			Grp.GrpScale_x = ev.PageSettings.PrintableArea.Width / 6800.0F
			Grp.GrpScale_y = ev.PageSettings.PrintableArea.Width / 5600.0F
		End If
		With ev.Graphics
			DrawGraph(ev, Picture1Bitmap_bak)
			ev.HasMorePages = False
		End With
	End Sub

	Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
		TimScrCap.Enabled = True
	End Sub

	Public Sub MnuHenSyuComment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHenSyuComment.Click
		Dim frmComment As New FrmRem()
		frmComment.Exec(CShort(2), GLB15.rm.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_Comment").ToString(), GLB15.rm.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_save").ToString())
		frmComment.Dispose()
		RefreshGraph()
	End Sub

	Public Sub MnuCov_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuCov.Click
		MnuCov.Checked = Not MnuCov.Checked
		' CShort(True) is -1, so multiplying by -1 gives 1 (Checked); False gives 0 (Unchecked).
		ChkCov.CheckState = CShort(MnuCov.Checked) * -1
	End Sub

	Public Sub MnuDspRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuDspRef.Click
		MnuDspRef.Checked = Not MnuDspRef.Checked
		' True And 1 evaluates as -1 And 1 = 1, which converts back to True; False gives 0, so
		' EnaRef mirrors the menu check.
		EnaRef.Checked = MnuDspRef.Checked And 1
		RefreshGraph()
	End Sub
End Class
End Namespace

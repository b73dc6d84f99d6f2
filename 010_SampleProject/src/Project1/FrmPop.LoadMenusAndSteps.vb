' Shows positioning steps and 16-bit and 32-bit positioning parameters on three stacked panels,
' switched by a tab strip whose page names drive every page-dependent handler. Loading rebuilds
' the tabs, fills the step combo boxes from GLB_PopCmb, sizes the scroll bars from the global
' counts and shows the step page. Display refresh is deferred: DispDataSource only enables
' TimDispDataSource, whose tick updates the caption and command availability and repaints. Each of
' the eight visible step rows maps to GLB_PopStep(VScrStep.Value + row). SendOneStp stores that
' row through GetScrStep and, for a driver source with an open port, writes it to the controller
' and reads it back, restoring the previous step on failure.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace Project1
Partial Friend Class FrmPop
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Order matters here: the tab pages and their names must exist before any handler switches on
	''' SelectedTab.Name, and the combo boxes are filled before the scroll-change calls and the
	''' deferred display, because SetCmbAsItmDat can only select values already loaded as item data.
	''' </summary>
	Private Sub FrmPop_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		ComError = False
		
		Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")
		
		Dim a As System.Windows.Forms.ComboBox
		Dim f As System.Windows.Forms.Panel
		Dim Index As Short
		Dim idx As Short
		Dim P As System.Windows.Forms.Label
		Dim TABS32 As System.Windows.Forms.TabPage
		Dim TABS16 As System.Windows.Forms.TabPage
		Dim TABStep As System.Windows.Forms.TabPage
		
		
		If AutoScrolEnable(Me.Name, Me.GetType()) Then
			Me.AutoScroll = True
		End If
		
		' Every page panel is placed at the same offset from TabStrip1 and hidden, so the panels
		' overlap and only the one made visible afterwards is seen.
		For	Each f In FraPage
			f.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
			
			f.Left = TabStrip1.Left + 15
			f.Top = TabStrip1.Top + 30
			f.Visible = False
		Next f
		
		FraPage.Item(0).Visible = True
		
		For	Each P In LblMsgWrite
			P.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
		Next P
		
		FraPCtl.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
		FraPCtl32.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
		FraSctl.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
		
		' Pages are removed from the last index down so the remaining indices stay valid. Removing
		' upward would skip every other page.
		For Index = TabStrip1.TabCount - 1 To 0 Step -1
			TabStrip1.TabPages.RemoveAt(Index)
		Next 
		
		
		' The three pages are added in fixed order: index 0 is Step, 1 is PosPrm16 and the last is
		' PosPrm32. Their Name values are the keys that TabStrip1_Click, bit_value_Click and
		' TimReShow_Tick compare against.
		TABStep = New System.Windows.Forms.TabPage
		TabStrip1.TabPages.Add(TABStep)
		TabStrip1.TabPages(0).Text = rm.GetString("pop_pop_FrmPop_Load_Step").ToString
		TabStrip1.TabPages(0).Name = "Step"
		TabStrip1.TabPages(0).ToolTipText = rm.GetString("pop_pop_FrmPop_Load_DispStep").ToString
		
		
		TABS16 = New System.Windows.Forms.TabPage
		TabStrip1.TabPages.Add(TABS16)
		TabStrip1.TabPages(1).Text = rm.GetString("pop_pop_FrmPop_Load_16posParam").ToString
		TabStrip1.TabPages(1).Name = "PosPrm16"
		TabStrip1.TabPages(1).ToolTipText = rm.GetString("pop_pop_FrmPop_Load_Disp16posParam").ToString
		
		TABS32 = New System.Windows.Forms.TabPage
		TabStrip1.TabPages.Add(TABS32)
		TabStrip1.TabPages(TabStrip1.TabCount - 1).Text = rm.GetString("pop_pop_FrmPop_Load_32posParam").ToString
		TabStrip1.TabPages(TabStrip1.TabCount - 1).Name = "PosPrm32"
		TabStrip1.TabPages(TabStrip1.TabCount - 1).ToolTipText = rm.GetString("pop_pop_FrmPop_Load_Disp32posParam").ToString
		
		For	Each a In CmbVel
			LoadCmb(a, POPCMB_VEL)
		Next a
		
		For	Each a In CmbAcc
			LoadCmb(a, POPCMB_ACC)
		Next a
		
		For	Each a In CmbDec
			LoadCmb(a, POPCMB_DEC)
		Next a
		
		For	Each a In CmbBlk
			LoadCmb(a, POPCMB_BLK)
		Next a
		
		For	Each a In CmbMod
			LoadCmb(a, POPCMB_MOD)
		Next a
		
		PVT_PrevPages = ""
		PVT_PrevPages32 = ""
		PVT_PrevPagesStep = ""
		
		' The IIf yields True whenever com.GLB_Port is non-zero, and that becomes the UseCom
		' argument.
		SetLevel(GLB_UserLevel, IIf(com.GLB_Port = 0, False, True), GLB_PopSource)
		
		' Eight rows are visible at once. Since a scroll bar's reachable Value is Maximum -
		' LargeChange + 1, this Maximum lets the top row reach count - 8. Example: 64 steps gives
		' Idx 56, so the last top position shows steps 56 to 63. Fewer than eight entries clamp
		' the range to 0.
		Idx = GLB_PopStepCount - 8
		
		If Idx < 0 Then
			VScrStep.Maximum = 0 + VScrStep.LargeChange - 1
		Else
			VScrStep.Maximum = Idx + VScrStep.LargeChange - 1
		End If
		
		VScrStep_Change(0)
		
		Idx = GLB_PopParam16Count - 8
		
		If Idx < 0 Then
			VScrPrm.Maximum = 0 + VScrPrm.LargeChange - 1
		Else
			VScrPrm.Maximum = Idx + VScrPrm.LargeChange - 1
		End If
		
		VScrPrm_Change(0)
		
		Idx = GLB_PopParam32Count - 8
		
		If Idx < 0 Then
			VScrPrm32.Maximum = 0 + VScrPrm32.LargeChange - 1
		Else
			VScrPrm32.Maximum = Idx + VScrPrm32.LargeChange - 1
		End If
		
		VScrPrm32_Change(0)
		
		LblMsgWrite.Item(0).Text = auto_msg(32)
		LblMsgWrite.Item(1).Text = auto_msg(32)
		LblMsgWrite.Item(2).Text = auto_msg(32)
		
		' Only the timer is started here, so the caption and data refresh happen on a later tick,
		' after Me.Show.
		DispDataSource()
		Me.Show()
		
		FraPage(0).Visible = True
		' Focus is set after Me.Show because a control on a hidden form cannot take focus.
		SetLastFocusdStpCtl(0)
		SelectAStep(0, True, StpColumnMod)
		CmbMod.Item(0).Focus()
		
		FrmPopActive = True
	End Sub
	
	Private Sub FrmPop_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		' The timers are stopped first so that no pending tick runs while the form is closing.
		TimReShow.Enabled = False
		TimMsgParaNotSend.Enabled = False
		TimLockOff.Enabled = False
		TimDispDataSource.Enabled = False
		TimShowValidAfterBoot.Enabled = False
		TimSldRefresh.Enabled = False
		
		' While GLB_PopSync is True, FrmPopEEP.Exec is called before the form is hidden.
		' SendOneStp clears this flag for non-driver sources.
		If GLB_PopSync = True Then
			Dim FEEP As FrmEEP
			FEEP = New FrmEEP
			Call FrmPopEEP.Exec("/USER/暗黙的に書込")
			Call FEEP.Dispose()
		End If
		
		Me.Visible = False
		
	End Sub
	
	Public Sub MnuTojiru_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuTojiru.Click
		Me.Close()
	End Sub
	
	
	''' <summary>
	''' Communication commands are first enabled only when UseCom is True. The data source then
	''' overrides receive and read. Default and file sources disable receive even with a port. A
	''' driver source enables receive and disables read and default values even without one.
	''' Example: an open port with PSfile leaves Send and EEP on, Recv off and Read on.
	''' </summary>
	Private Sub SetLevel(ByRef level As Short, ByRef UseCom As Boolean, ByRef DataSource As EnumParaSource)
		Dim A As Boolean
		A = (level >= 2)
		
		If UseCom Then
			MnuPrmZyuShin.Enabled = True
			MnuPrmSouShin.Enabled = True
			MnuEepromKakiKomi.Enabled = True
			Toolbar1.Buttons.Item("EEP").Enabled = True
			Toolbar1.Buttons.Item("Send").Enabled = True
			Toolbar1.Buttons.Item("Recv").Enabled = True
		Else
			MnuPrmZyuShin.Enabled = False
			MnuPrmSouShin.Enabled = False
			MnuEepromKakiKomi.Enabled = False
			Toolbar1.Buttons.Item("EEP").Enabled = False
			Toolbar1.Buttons.Item("Send").Enabled = False
			Toolbar1.Buttons.Item("Recv").Enabled = False
		End If
		
		Select Case DataSource
			Case EnumParaSource.PSdefault
				Toolbar1.Buttons("Recv").Enabled = False
				MnuPrmZyuShin.Enabled = False
				Toolbar1.Buttons.Item("Read").Enabled = True
				MnuPrmYomiDashi.Enabled = True
				MnuPrmKiTeiChi.Enabled = True
			Case EnumParaSource.PSfile
				Toolbar1.Buttons("Recv").Enabled = False
				MnuPrmZyuShin.Enabled = False
				Toolbar1.Buttons.Item("Read").Enabled = True
				MnuPrmYomiDashi.Enabled = True
				MnuPrmKiTeiChi.Enabled = True
			Case EnumParaSource.psdriver
				Toolbar1.Buttons("Recv").Enabled = True
				MnuPrmZyuShin.Enabled = True
				Toolbar1.Buttons.Item("Read").Enabled = False
				MnuPrmYomiDashi.Enabled = False
				MnuPrmKiTeiChi.Enabled = False
		End Select
		
	End Sub
	
	
	' 選択中のパラメータファイル名、またはステータスを内容とするフォームのキャプションの更新
	Public Sub UpdCaption(ByRef UDS As String)
		' Example: with UDS "X", the caption becomes the resource text followed by "(X)".
		Me.Text = rm.GetString("PositioningParameter").ToString & "(" & UDS & ")"
	End Sub
	
	Private Sub TimMsgParaNotSend_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimMsgParaNotSend.Tick
		' The timer is one-shot and disables itself first. The warning appears only when the data
		' is not in sync and com.PTM is non-zero. It is armed by each deferred refresh in
		' TimDispDataSource_Tick.
		TimMsgParaNotSend.Enabled = False
		If GLB_PopSync = False And com.PTM <> 0.0# Then
			MsgBox(rm.GetString("pop_pop_TimMsgParaNotSend_Tick_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("pop_pop_TimMsgParaNotSend_Tick_Title").ToString)
		End If
	End Sub
	
	Private Sub TimDispDataSource_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimDispDataSource.Tick
		' One-shot deferred refresh. The steps are repainted from the current scroll position, and
		' TimMsgParaNotSend is armed for the unsent-data check.
		TimDispDataSource.Enabled = False
		
		UpdCaption(GLB_PopStatus)
		SetLevel(GLB_UserLevel, IIf(com.GLB_Port = 0, False, True), GLB_PopSource)
		TimMsgParaNotSend.Enabled = True
		
		DispStepData(VScrStep.Value)
		DispPrmData()
		
	End Sub
	
	Public Sub DispDataSource()
		TimDispDataSource.Enabled = True
	End Sub
	
	Public Sub bit_value_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles bit_value.Click
		
		Dim param_num As Integer
		Dim BitValue As Integer
		Dim hexBit As FrmHexBit
		
		' The step tab does nothing. The parameter number is the scroll top plus the focused row,
		' so scroll 8 with row 3 gives parameter 11. The 16-bit result goes through UTY_LimShort,
		' while the 32-bit result is stored as is. In both cases the value is written to the text
		' box later, by TimReShow.
		Select Case TabStrip1.SelectedTab.Name
			Case ("Step")
				
			Case ("PosPrm16")
				
				param_num = VScrPrm.Value + LastIndexedPrm
				hexBit = New FrmHexBit
				BitValue = hexBit.Exec(param_num, TabStrip1.SelectedTab.Name)
				hexBit.Dispose()
				PVT_HexBitValue = uty.UTY_LimShort(BitValue)
				TimReShow.Enabled = True
				
				
			Case ("PosPrm32")
				
				param_num = VScrPrm32.Value + LastIndexedPrm32
				hexBit = New FrmHexBit
				BitValue = hexBit.Exec(param_num, TabStrip1.SelectedTab.Name)
				hexBit.Dispose()
				PVT_HexBitValue = BitValue
				TimReShow.Enabled = True
				
				
		End Select
		
	End Sub
	
	Private Sub TimReShow_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReShow.Tick
		TimReShow.Enabled = False
		' The 32-bit page is checked first and returns. Any other tab falls through to the 16-bit
		' box. The value is passed through uty.fRound with the focused box's own Minimum and
		' Maximum before it is assigned, and the row then regains focus.
		If TabStrip1.SelectedTab.Name = "PosPrm32" Then
			TxtPVal32(LastIndexedPrm32).Value = uty.fRound(PVT_HexBitValue, CInt(TxtPVal32(LastIndexedPrm32).Minimum), CInt(TxtPVal32(LastIndexedPrm32).Maximum))
			PrmFocus32(LastIndexedPrm32)
			Exit Sub
		End If
		TxtPVal(LastIndexedPrm).Value = uty.fRound(PVT_HexBitValue, CInt(TxtPVal(LastIndexedPrm).Minimum), CInt(TxtPVal(LastIndexedPrm).Maximum))
		PrmFocus(LastIndexedPrm)
		
	End Sub
	
	
	' 関 数 名 : Working
	' 機能説明  : 処理中表示をします。
	' 返    値 : なし
	' 引    数 : msg      処理中表示の文字列
	'           : SW       処理中表示の処理を行う場合=TRUE
	'           :          処理中表示を元に戻す場合=FALSE
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	
	Private Sub working(ByRef msg As String, ByRef SW As Boolean)
		
		' An empty msg leaves the status text untouched. SW only chooses between the wait cursor
		' and the default cursor.
		If msg <> "" Then
			Call Panaterm.UpdStat(msg)
		End If
		
		If SW Then
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Else
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End If
		
	End Sub
	
	Private Sub TabStrip1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabStrip1.Click
		Dim f As System.Windows.Forms.Panel
		' All panels are hidden before the selected one is shown, so exactly one page is visible.
		' MnuInput is enabled only on the 16-bit parameter page.
		For	Each f In FraPage
			f.Visible = False
		Next f
		
		Select Case TabStrip1.SelectedTab.Name
			Case ("Step")
				
				FraPage.Item(0).Visible = True
				
				SelectAStep(0, True, StpColumnMod)
				CmbMod.Item(0).Focus()
				MnuInput.Enabled = False
				
			Case ("PosPrm16")
				
				FraPage.Item(1).Visible = True
				PrmFocus(0)
				MnuInput.Enabled = True
				
			Case ("PosPrm32")
				
				FraPage.Item(2).Visible = True
				PrmFocus32(0)
				MnuInput.Enabled = False
				
		End Select
	End Sub
	
	Public Sub MnuHenSyuComment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHenSyuComment.Click
		
		Dim a As FrmRem
		a = New FrmRem
		a.Exec(CShort(3), rm.GetString("pop_pop_MnuHenSyuComment_Click_Mess").ToString, rm.GetString("pop_pop_MnuHenSyuComment_Click_Title").ToString)
		a.Dispose()
		
	End Sub
	
	
	Private Sub TimShowValidAfterBoot_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimShowValidAfterBoot.Tick
		
		' The timer disables itself first, so the message appears once for each time it is
		' enabled.
		TimShowValidAfterBoot.Enabled = False
		MsgBox(rm.GetString("pop_pop_TimShowValidAfterBoot_Tick_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("pop_pop_TimShowValidAfterBoot_Tick_Title").ToString)
	End Sub
	
	
	Private Sub Toolbar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Toolbar1.ButtonClick
		' Toolbar buttons are forwarded by Name to the matching menu handlers, so both routes
		' share one code path. tbExit returns before Invalidate because the form is closing.
		' Unknown names do nothing except trigger the redraw.
		Select Case e.Button.Name
			Case ("Save")
				MnuPrmHoZon_Click(MnuPrmHoZon, New System.EventArgs)
				
			Case ("Read")
				MnuPrmYomiDashi_Click(MnuPrmYomiDashi, New System.EventArgs)
				
			Case ("Cmnt")
				Call MnuHenSyuComment_Click(MnuHenSyuComment, New System.EventArgs)
				
			Case ("Recv")
				Call MnuPrmZyuShin_Click(MnuPrmZyuShin, New System.EventArgs)
				
			Case ("Send")
				Call MnuPrmSouShin_Click(MnuPrmSouShin, New System.EventArgs)
				
			Case ("Prnt")
				MnuInSatu_Click(MnuInSatu, New System.EventArgs)
				
			Case ("tbExit")
				Me.Close()
				Exit Sub
				
			Case ("EEP")
				MnuEepromKakiKomi_Click(MnuEepromKakiKomi, New System.EventArgs)
			Case "ScreenCap"
				Call GetScreen(Size, Location.Y, Location.X, WindowState)
				
		End Select
		
		Call Toolbar1.Invalidate()
	End Sub
	
	' プリンタ設定反映
	Public Sub MnuInSatu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuInSatu.Click
		'ポジショニングパラメータをプリントする
		
		Dim FromNo As Short
		Dim tm As Short
		Dim buf As String
		Dim Sts As System.Windows.Forms.DialogResult
		
		
		' The print range runs from step 0 to the last visible step. Example: a top row of 16
		' gives steps 0 to 23.
		FromNo = 0
		tm = VScrStep.Value + 7
		
		Dim FPrn As FrmPopPrn
		FPrn = New FrmPopPrn
		buf = FPrn.Exec(FromNo, tm)
		Call FPrn.Dispose()
		
		' A result containing "cancel" from the range dialog aborts. Like every exit below, this
		' still goes through EDP.
		If InStr(buf, "cancel") Then GoTo EDP
		
		If PRD_PrinterReady = False Then GoTo EDP
		
		' From here on, errors do not throw. They are read from Err.Number after POP_PrintParam. A
		' cancelled print dialog clears Err so that nothing stale is reported.
		On Error Resume Next
		If UTY_ResourceIsShortForFileDialog Then GoTo EDP
		
		'文字が切れて印刷される事象の不具合修正
		printDialog1Print.PrinterSettings.Collate = False
		Sts = printDialog1Print.ShowDialog
		If Sts = Windows.Forms.DialogResult.Cancel Then
			Err.Clear()
			GoTo EDP
		End If
		
		Call working(rm.GetString("InPrinting"), True)
		Call POP_PrintParam(buf, FromNo, tm)
		
		If Err.Number <> 0 Then
			Err.Clear()
			Call MsgBox(rm.GetString("PrintError").ToString & ErrorToString(), MsgBoxStyle.OkOnly, rm.GetString("pop_pop_MnuInSatu_Click_Title").ToString) ' 印刷エラーメッセージ
		End If
		
EDP: 
		' Every path ends here: the cursor is restored and PrintCompleted is shown, even after a
		' cancel.
		Call working(rm.GetString("PrintCompleted"), False)
	End Sub
	Public Sub MnuSyuuRyou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSyuuRyou.Click
		Panaterm.MnuSyuuRyou_Click(Nothing, New System.EventArgs())
	End Sub
	
	''' <summary>
	''' This is wired to DropDownOpening, so the File menu's enabled states are recomputed each time
	''' it opens.
	''' </summary>
	Public Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening
		
		Call Panaterm.MnuFilEnable(Me)
		
	End Sub
	
	Public Sub MnuSeTtei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSeTtei.Click
		Dim Index As Short = MnuSeTtei.GetIndex(eventSender)
		Call Panaterm.MnuSeTtei_Click(eventSender, New System.EventArgs())
	End Sub
	
	
	''' <summary>
	''' Linear search for the first item whose ItemData equals Value. With duplicate data the
	''' earliest item wins. When nothing matches, SelectedIndex is -1, which shows a blank.
	''' </summary>
	Public Sub SetCmbAsItmDat(ByRef Cmb As System.Windows.Forms.ComboBox, ByVal Value As Integer)
		
		Dim j As Short
		For J = 0 To Cmb.Items.Count - 1
			If Value = VB6.GetItemData(Cmb, J) Then
				Cmb.SelectedIndex = J
				Exit Sub
			End If
		Next J
		Cmb.SelectedIndex = -1
	End Sub
	
	
	
	''' <summary>
	''' Reads GLB_PopCmb(Typ, 0 to 100) until the first empty Name, so at most 101 entries are
	''' loaded. Each item's ItemData holds its Data value, which SetCmbAsItmDat and GetCmbVal use to
	''' map between selections and step values. Items are appended without clearing, and the shown
	''' code calls this once per box during load.
	''' </summary>
	Private Sub LoadCmb(ByRef Cmb As System.Windows.Forms.ComboBox, ByRef Typ As Short)
		Dim I As Short
		
		For I = 0 To 100
			If GLB_PopCmb(Typ, I).Name = "" Then Exit For
			Cmb.Items.Add(GLB_PopCmb(Typ, I).Name)
			VB6.SetItemData(Cmb, Cmb.Items.Count - 1, GLB_PopCmb(Typ, I).Data)
		Next I
	End Sub
	
	Private Sub PutScrStep(ByRef Index As Short)
		' Row Index shows step VScrStep.Value + Index, numbered through uty.UTY_Hex2. TxtStpCmt is
		' a single shared box, so each row overwrites it; DispStepData sets it again for the
		' focused row afterwards.
		LblSNo.Item(Index).Text = uty.UTY_Hex2((VScrStep.Value + Index))
		Call SetCmbAsItmDat(CmbMod.Item(Index), GLB_PopStep(VScrStep.Value + Index).PosMod)
		TxtPos.Item(Index).Text = CStr(GLB_PopStep(VScrStep.Value + Index).Pos)
		Call SetCmbAsItmDat(CmbVel.Item(Index), GLB_PopStep(VScrStep.Value + Index).Vel)
		Call SetCmbAsItmDat(CmbAcc.Item(Index), GLB_PopStep(VScrStep.Value + Index).Acc)
		Call SetCmbAsItmDat(CmbDec.Item(Index), GLB_PopStep(VScrStep.Value + Index).Dec)
		Call SetCmbAsItmDat(CmbBlk.Item(Index), GLB_PopStep(VScrStep.Value + Index).Blk)
		TxtStpCmt.Text = GLB_PopStep(VScrStep.Value + Index).Cmt
		LblSNo.Item(Index).Refresh()
	End Sub
	
	Private Sub DispStepData(ByRef Top_Renamed As Short)
		Dim I As Short
		
		' All eight rows are always rewritten from VScrStep.Value. The comment box and the
		' highlight then follow LastIndexedStp.
		For I = 0 To 7
			PutScrStep(I)
		Next I
		
		TxtStpCmt.Text = GLB_PopStep(VScrStep.Value + LastIndexedStp).Cmt
		HightLigltCrntStep()
	End Sub
	
	
	Private Function GetScrStep(ByRef ScrStep As TypPopStep, ByRef idx As Short, ByRef PrvStep As TypPopStep) As Boolean
		Dim a As Short
		Dim pos As Object
		
		' Non-numeric position text keeps the previous step's Pos. The value is clamped to
		' GLB_PositionMin through GLB_PositionMax and written back, so a maximum of 1000 with 1500
		' typed shows 1000. An unselected combo keeps the previous field value.
		GetScrStep = False
		a = VScrStep.Value + idx
		
		If IsNumeric(TxtPos(idx).Text) = True Then
			pos = CDec(TxtPos(idx).Text)
		Else
			' When the text is not numeric, the step's previous Pos is kept.
			pos = PrvStep.Pos
		End If
		
		If pos > CDec(GLB_PositionMax) Then
			pos = CDec(GLB_PositionMax)
		End If
		If pos < CDec(GLB_PositionMin) Then
			pos = CDec(GLB_PositionMin)
		End If
		
		
		ScrStep.Pos = CLng(pos)
		TxtPos(idx).Text = CStr(pos)
		
		ScrStep.Vel = GetCmbVal(CmbVel(idx), PrvStep.Vel)
		ScrStep.Acc = GetCmbVal(CmbAcc(idx), PrvStep.Acc)
		ScrStep.Dec = GetCmbVal(CmbDec(idx), PrvStep.Dec)
		ScrStep.Blk = GetCmbVal(CmbBlk(idx), PrvStep.Blk)
		ScrStep.PosMod = GetCmbVal(CmbMod(idx), PrvStep.PosMod)
		ScrStep.Cmt = TxtStpCmt.Text
		' The function reaches True at the end once all fields are filled. No path in this code
		' sets False.
		GetScrStep = True
		
	End Function
	
	Private Function GetCmbVal(ByRef Cmb As System.Windows.Forms.ComboBox, ByRef DefaultVal As Short) As Object
		
		' SelectedIndex -1 means no matching or chosen item, so the caller's default is returned
		' instead of item data.
		If Cmb.SelectedIndex = -1 Then
			GetCmbVal = DefaultVal
		Else
			GetCmbVal = VB6.GetItemData(Cmb, Cmb.SelectedIndex)
		End If
		
	End Function
	
	Private Sub SendOneStp(ByRef idx As Short)
		
		Dim a As Short
		Dim Prv As TypPopStep
		Dim Scr As TypPopStep
		
		' Scr starts cleared. Prv is a snapshot of the stored step, used both as GetScrStep's
		' fallback values and for rollback.
		Scr.Acc = 0
		Scr.Blk = 0
		Scr.Cmt = ""
		Scr.Dec = 0
		Scr.Pos = 0
		Scr.PosMod = 0
		Scr.Vel = 0
		
		a = VScrStep.Value + idx
		Prv = GLB_PopStep(a)
		
		If GetScrStep(Scr, idx, Prv) = False Then
			Exit Sub
		End If
		
		' The edited step is stored before communicating because MSDA_SendOneStep sends
		' GLB_PopStep(a). If the check or the send fails, Prv is put back. After a successful
		' send, the step is read back from the controller so the display shows the controller's
		' value.
		GLB_PopStep(a) = Scr
		
		' With a driver source and port 0, nothing is sent and GLB_PopSync is unchanged. Other
		' sources only mark the data as unsynced, which enables the unsent warning in
		' TimMsgParaNotSend_Tick.
		If GLB_PopSource = EnumParaSource.psdriver Then
			
			If com.GLB_Port <> 0 Then
				Call working(rm.GetString("pop_pop_SendOneStp_InWriting").ToString, True) ' ポジショニング書込処理中表示
				
				If msd_cmd.MSD_check(True, rm.GetString("pop_pop_SendOneStp_Write").ToString) = True Then ' P18PmfWr
					
					If MSDA_cmd.MSDA_SendOneStep(a, GLB_PopStep(a)) = True Then ' コントローラへ１ステップ書込
						
						Call working(rm.GetString("pop_pop_SendOneStp_InReading").ToString, True) ' ポジショニング読込処理中表示
						
						Void = MSDA_cmd.MSDA_RecvOneStep(GLB_PopStep(a), a)
						Call working(rm.GetString("pop_pop_SendOneStp_CMPChange").ToString, False) ' 変更完了表示
						
					Else
						GLB_PopStep(a) = Prv
						Call working(rm.GetString("pop_pop_SendOneStp_FailChange").ToString, False) ' 変更失敗表示
					End If
					
				Else
					GLB_PopStep(a) = Prv
					Call working(rm.GetString("pop_pop_SendOneStp_FailChange").ToString, False) ' 変更失敗表示
				End If
				
			End If
		Else
			GLB_PopSync = False
		End If
		
		' 表示を再設定する（数値にあわせるため）
		Call VScrStep_Change(0)
		
	End Sub
	
	Private Sub CmdStpUpdVal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdStpUpdVal.Click
		' Applies the row that last had focus, then returns focus to it after the repaint done by
		' SendOneStp.
		SendOneStp(LastIndexedStp)
		FocusToLastFocusedStp()
	End Sub
	
	
	
End Class
End Namespace

' Builds a menu form of numbered command buttons and gates them by bit flags. The constructor
' copies the designer buttons into the CmdGo array, fills the unused slots with spare buttons and
' wires one shared click handler that forwards to the Panaterm frame form. SetEnable reads flags
' from GLB_GetFuncActive to enable buttons, while SetVisibleCom and SetVisibleRS232 take a
' caller's flag word to show or hide them. CultureChange reloads every caption and tooltip for
' GLB15.culture.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmMenu
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Indexed by button number, 0 to 25. Slots 0, 7, 8 and 17 have no designer button.
	''' </summary>
	Public CmdGo(25) As System.Windows.Forms.Button
	'**************************************************************************************
	'機能        :コマンドボタン配列への一括登録
	'**************************************************************************************
	Public Sub New()
		MyBase.New()
		'この呼び出しはWindows フォーム デザイナで必要です。
		InitializeComponent()
		' Each index matches the designer name's suffix, so CmdGo(n) is _CmdGo_n. Other methods
		' rely on this.
		CmdGo(1) = _CmdGo_1
		CmdGo(2) = _CmdGo_2
		CmdGo(3) = _CmdGo_3
		CmdGo(4) = _CmdGo_4
		CmdGo(5) = _CmdGo_5
		CmdGo(6) = _CmdGo_6
		CmdGo(9) = _CmdGo_9
		CmdGo(10) = _CmdGo_10
		CmdGo(11) = _CmdGo_11
		CmdGo(12) = _CmdGo_12
		CmdGo(13) = _CmdGo_13
		CmdGo(14) = _CmdGo_14
		CmdGo(15) = _CmdGo_15
		CmdGo(16) = _CmdGo_16
		CmdGo(18) = _CmdGo_18
		CmdGo(19) = _CmdGo_19
		CmdGo(20) = _CmdGo_20
		CmdGo(21) = _CmdGo_21
		CmdGo(22) = _CmdGo_22
		CmdGo(23) = _CmdGo_23
		CmdGo(24) = _CmdGo_24
		CmdGo(25) = _CmdGo_25

		Dim i As Integer
		' Spare Button objects fill the empty slots so that CultureChange's loop over every index
		' never meets Nothing. Only real buttons get the shared Click handler.
		For i = 0 To CmdGo.Length - 1
			If CmdGo(i) Is Nothing Then
				CmdGo(i) = New System.Windows.Forms.Button
			Else
				AddHandler CmdGo(i).Click, AddressOf CmdGo_Click
			End If
		Next
		' Only buttons 19, 21 and 25 get this font. The rest keep their designer font.
		Dim mFont As Font
		mFont = AppFonts.SelectFont(9.75, False)
		_CmdGo_19.Font = mFont
		_CmdGo_21.Font = mFont
		_CmdGo_25.Font = mFont

		' Welvarex has to be an MDI container, or setting MdiParent throws.
		Me.MdiParent = Panaterm
		' The form is made a child of Panaterm before Panaterm is shown.
		Panaterm.Show()
	End Sub
	'**************************************************************************************
	Private Sub CmdAxis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAxis.Click
		'フレームフォームの共通処理実行
		Panaterm.MnuSeTtei_Click(eventSender, New System.EventArgs())
	End Sub

	Private Sub CmdModel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdModel.Click
		'フレームフォームの共通処理実行
		Panaterm.MnuSeTtei_Click(eventSender, New System.EventArgs())
	End Sub

	Private Sub CmdSetuZoku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetuZoku.Click
		'フレームフォームの共通処理実行
		Panaterm.MnuSeTtei_Click(eventSender, New System.EventArgs())
	End Sub

	'**************************************************************************************
	Private Sub CmdGo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		'フレームフォームの共通処理実行
		Panaterm.MnuHyouji_Click(eventSender, New System.EventArgs)
	End Sub

	''' <summary>
	''' Each button is enabled when its own bit in the flag word is set. For example, FncActive = 6
	''' (2 + 4) enables CmdGo(3) and CmdGo(1) and disables every other gated button.
	''' </summary>
	Public Sub SetEnable()
		Dim FncActive As Integer
		FncActive = GLB_GetFuncActive()
		' Button 2 is enabled without any flag.
		CmdGo(2).Enabled = True
		CmdGo(3).Enabled = (FncActive And 2) <> 0
		CmdGo(1).Enabled = (FncActive And 4) <> 0
		CmdGo(15).Enabled = (FncActive And 2097152) <> 0
		CmdGo(5).Enabled = (FncActive And 8) <> 0
		CmdGo(4).Enabled = (FncActive And 16) <> 0
		CmdGo(6).Enabled = (FncActive And 32) <> 0
		CmdGo(10).Enabled = (FncActive And 65536) <> 0
		CmdGo(11).Enabled = (FncActive And 131072) <> 0
		CmdGo(12).Enabled = (FncActive And 262144) <> 0
		CmdGo(13).Enabled = (FncActive And 524288) <> 0
		CmdGo(14).Enabled = (FncActive And 1048576) <> 0
		CmdGo(16).Enabled = (FncActive And 4194304) <> 0
		CmdGo(18).Enabled = (FncActive And 8388608) <> 0
		CmdGo(19).Enabled = (FncActive And 16777216) <> 0
		CmdGo(20).Enabled = (FncActive And 33554432) <> 0
		CmdGo(21).Enabled = (FncActive And 67108864) <> 0
		CmdGo(22).Enabled = (FncActive And 134217728) <> 0
		CmdGo(23).Enabled = (FncActive And 268435456) <> 0
		CmdGo(24).Enabled = (FncActive And 536870912) <> 0
		CmdGo(25).Enabled = (FncActive And 1073741824) <> 0

		' Bits 256 and 1024 change visibility here, not the enabled state. Button CmdSetuZoku is
		' always enabled.
		CmdModel.Visible = (FncActive And 256) <> 0
		CmdAxis.Visible = (FncActive And 1024) <> 0
		CmdSetuZoku.Enabled = True
	End Sub

	'**************************************************************************************
	Public Sub SetVisibleCom(ByVal FncVisible As Integer)
		' Uses the same bit for each button as SetEnable, and bit 1 shows button 2. For example,
		' FncVisible = 5 (1 + 4) shows buttons 2 and 1 and hides the rest.
		CmdGo(1).Visible = (FncVisible And 4) <> 0
		CmdGo(2).Visible = (FncVisible And 1) <> 0
		CmdGo(3).Visible = (FncVisible And 2) <> 0
		CmdGo(5).Visible = (FncVisible And 8) <> 0
		CmdGo(4).Visible = (FncVisible And 16) <> 0
		CmdGo(12).Visible = (FncVisible And 262144) <> 0
		CmdGo(15).Visible = (FncVisible And 2097152) <> 0
		CmdGo(6).Visible = (FncVisible And 32) <> 0
		CmdGo(10).Visible = (FncVisible And 65536) <> 0
		CmdGo(11).Visible = (FncVisible And 131072) <> 0
		CmdGo(13).Visible = (FncVisible And 524288) <> 0
		CmdGo(14).Visible = (FncVisible And 1048576) <> 0
		CmdGo(16).Visible = (FncVisible And 4194304) <> 0
		CmdGo(18).Visible = (FncVisible And 8388608) <> 0
		CmdGo(22).Visible = (FncVisible And 134217728) <> 0
		CmdGo(19).Visible = (FncVisible And 16777216) <> 0
		CmdGo(20).Visible = (FncVisible And 33554432) <> 0
		CmdGo(21).Visible = (FncVisible And 67108864) <> 0
		CmdGo(23).Visible = (FncVisible And 268435456) <> 0
		CmdGo(24).Visible = (FncVisible And 536870912) <> 0
		CmdGo(25).Visible = (FncVisible And 1073741824) <> 0
	End Sub
	''' <summary>
	''' Only buttons 1, 2, 3, 4, 6 and 10 follow the flag word. Every other button is hidden
	''' whatever its bit holds.
	''' </summary>
	Public Sub SetVisibleRS232(ByVal FncVisible As Integer)
		CmdGo(1).Visible = (FncVisible And 4) <> 0
		CmdGo(2).Visible = (FncVisible And 1) <> 0
		CmdGo(3).Visible = (FncVisible And 2) <> 0
		CmdGo(5).Visible = False
		CmdGo(4).Visible = (FncVisible And 16) <> 0
		CmdGo(12).Visible = False
		CmdGo(15).Visible = False
		CmdGo(6).Visible = (FncVisible And 32) <> 0
		CmdGo(10).Visible = (FncVisible And 65536) <> 0
		CmdGo(11).Visible = False
		CmdGo(13).Visible = False
		CmdGo(14).Visible = False
		CmdGo(16).Visible = False
		CmdGo(18).Visible = False
		CmdGo(22).Visible = False
		CmdGo(19).Visible = False
		CmdGo(20).Visible = False
		CmdGo(21).Visible = False
		CmdGo(23).Visible = False
		CmdGo(24).Visible = False
		CmdGo(25).Visible = False
	End Sub

	'**************************************************************************************
	Private Sub FrmMenu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Places the form at the top-left of its parent's client area. Manual start position is
		' needed, or Location is ignored.
		StartPosition = FormStartPosition.Manual
		Location = New Point(0, 0)

		Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
		' AutoScroll is only turned on here, never off.
		If AutoScrolEnable(Me.Name, Me.GetType) = True Then
			Me.AutoScroll = True
		End If

		' Sets the enabled state from the current flags each time the form loads.
		SetEnable()
	End Sub
	'**************************************************************************************
	Private Sub FrmMenu_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		'画面表示をオフにする
		Me.Visible = False
	End Sub

	''' <summary>
	''' Suppresses tooltips on disabled buttons.
	''' </summary>
	Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
		Try
			' Casting a window that is not a Control throws. The empty Catch lets that tooltip
			' show.
			If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then e.Cancel = True
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' ConnectError and ConnectResume both just recompute the enabled state from the current flags.
	''' </summary>
	Public Sub ConnectError()
		SetEnable()
	End Sub
	Public Sub ConnectResume()
		SetEnable()
	End Sub
	'**************************************************************************************
	'機能        :リソースを変更する
	'**************************************************************************************
	Public Sub CultureChange()
		Dim rm As System.Resources.ResourceManager
		' The resource base name is Namespace.FormName, which must match the embedded .resources
		' name for lookups to work.
		Dim stBaseName As String = Me.GetType().Namespace & "." & Me.Name
		rm = New System.Resources.ResourceManager(stBaseName, Me.GetType().Assembly)

		Me.Text = rm.GetString("$this.Text", GLB15.culture)
		Dim ctlName As String = Frame1.Name
		Frame1.Text = rm.GetString(ctlName & ".Text", GLB15.culture)
		ToolTip1.SetToolTip(Frame1, rm.GetString(ctlName & ".ToolTip", GLB15.culture))
		Dim ii As Integer
		' Covers the spare buttons too. Each lookup uses the control's Name plus ".Text" or
		' ".ToolTip".
		For ii = 0 To CmdGo.Length - 1
			ctlName = CmdGo(ii).Name
			CmdGo(ii).Text = rm.GetString(ctlName & ".Text", GLB15.culture)
			ToolTip1.SetToolTip(CmdGo(ii), rm.GetString(ctlName & ".ToolTip", GLB15.culture))
		Next
		ctlName = Frame2.Name
		Frame2.Text = rm.GetString(ctlName & ".Text", GLB15.culture)
		ToolTip1.SetToolTip(Frame2, rm.GetString(ctlName & ".ToolTip", GLB15.culture))
		ctlName = CmdAxis.Name
		CmdAxis.Text = rm.GetString(ctlName & ".Text", GLB15.culture)
		ToolTip1.SetToolTip(CmdAxis, rm.GetString(ctlName & ".ToolTip", GLB15.culture))
		ctlName = CmdModel.Name
		CmdModel.Text = rm.GetString(ctlName & ".Text", GLB15.culture)
		ToolTip1.SetToolTip(CmdModel, rm.GetString(ctlName & ".ToolTip", GLB15.culture))
		ctlName = CmdSetuZoku.Name
		CmdSetuZoku.Text = rm.GetString(ctlName & ".Text", GLB15.culture)
		ToolTip1.SetToolTip(CmdSetuZoku, rm.GetString(ctlName & ".ToolTip", GLB15.culture))
	End Sub

End Class
End Namespace

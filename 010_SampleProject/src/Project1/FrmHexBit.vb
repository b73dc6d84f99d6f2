' A modal dialog that edits one integer parameter bit by bit, showing the same value in decimal
' and hexadecimal. Exec loads the value, its limits and its bit width into the private fields,
' paints the bit buttons, blocks in ShowDialog and then returns the stored value. The captions of
' the 32 bit buttons ("0" or "1") are the shared state: bit clicks, hex entry and OK all read or
' rewrite them. In 16-bit mode, buttons 16–31 are disabled and mirror bit 15, so the value stays
' sign-extended.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Class FrmHexBit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to the starting value before the dialog opens and overwritten only by OK, so Cancel
    ''' returns the starting value.
    ''' </summary>
    Private PVT_ReturnValue As Integer
    Private PVT_MinValue As Integer
    Private PVT_MaxValue As Integer
    Private PVT_BitSize As Integer
    ''' <summary>
    ''' Hex text saved on entering T_16 and written back on Escape, on Leave or when a typed value
    ''' fails to parse.
    ''' </summary>
    Private PVT_BufT_16 As String

    ''' <summary>
    ''' The index is the bit position, with 0 as the least significant bit.
    ''' </summary>
    Public CmdBits(31) As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
		' This must follow InitializeComponent, because the designer creates the buttons, and the
		' loop below needs all 32 slots filled.
		CmdBits(0) = _CmdBits_0
		CmdBits(1) = _CmdBits_1
		CmdBits(2) = _CmdBits_2
		CmdBits(3) = _CmdBits_3
		CmdBits(4) = _CmdBits_4
		CmdBits(5) = _CmdBits_5
		CmdBits(6) = _CmdBits_6
		CmdBits(7) = _CmdBits_7
		CmdBits(8) = _CmdBits_8
		CmdBits(9) = _CmdBits_9
		CmdBits(10) = _CmdBits_10
		CmdBits(11) = _CmdBits_11
		CmdBits(12) = _CmdBits_12
		CmdBits(13) = _CmdBits_13
		CmdBits(14) = _CmdBits_14
		CmdBits(15) = _CmdBits_15
		CmdBits(16) = _CmdBits_16
		CmdBits(17) = _CmdBits_17
		CmdBits(18) = _CmdBits_18
		CmdBits(19) = _CmdBits_19
		CmdBits(20) = _CmdBits_20
		CmdBits(21) = _CmdBits_21
		CmdBits(22) = _CmdBits_22
		CmdBits(23) = _CmdBits_23
		CmdBits(24) = _CmdBits_24
		CmdBits(25) = _CmdBits_25
		CmdBits(26) = _CmdBits_26
		CmdBits(27) = _CmdBits_27
		CmdBits(28) = _CmdBits_28
		CmdBits(29) = _CmdBits_29
		CmdBits(30) = _CmdBits_30
		CmdBits(31) = _CmdBits_31
		'---- 以下、フォントの設定処理　(98.03.10) ----
		Dim myFont As Font = AppFonts.MiddleFont(True)
		Me.Font = AppFonts.MiddleFont(False)
		For i As Integer = 0 To CmdBits.Length - 1
			CmdBits(i).Font = myFont
			' All buttons share one handler, which finds the clicked bit with Array.IndexOf.
			AddHandler CmdBits(i).Click, AddressOf CmdBits_Click
		Next
		T_10.Font = myFont
		T_16.Font = myFont
	End Sub

	Public Function Exec(ByRef Assortment As Integer, ByRef No As Integer) As Integer
		Dim tmpcode As Integer

		PVT_ReturnValue = GLB_user_data(Assortment, No)
		PVT_MinValue = GLB_ParaMenu(Assortment, No).min_data
		PVT_MaxValue = GLB_ParaMenu(Assortment, No).max_data
		' All 32 bits stay editable only when PMT_ChkAtr returns true for this entry with -32768;
		' otherwise the upper 16 buttons are disabled.
		If PMT_ChkAtr(Assortment, No, -32768) Then
			PVT_BitSize = 32
		Else
			PVT_BitSize = 16
			For i As Integer = 16 To 31
				CmdBits(i).Enabled = False
			Next
		End If

		tmpcode = PVT_ReturnValue

		' bit_data rewrites tmpcode through ByRef to the sign-extension of its low PVT_BitSize
		' bits. In 16-bit mode, 0x18000 becomes -32768 before it is displayed.
		bit_data(tmpcode)
		dsp_data(tmpcode)
		T_16.Text = cal_hex(tmpcode)

		msg.Text = GLB_ParaMenu(Assortment, No).Name

		Me.ShowDialog()

		tmpcode = PVT_ReturnValue

		' Disposing here means each instance can be shown only once.
		Me.Dispose()
		Return tmpcode

	End Function

	''' <summary>
	''' An unknown tab key keeps the defaults: value 0, the full Integer range, 32 bits and an empty
	''' name.
	''' </summary>
	Public Overridable Function Exec(ByRef No As Integer, ByVal pTabStripSelectedItemKey As String) As Integer
		Dim nRet As Integer
		Dim nValue As Integer = 0
		Dim nMin As Integer = Integer.MinValue
		Dim nMax As Integer = Integer.MaxValue
		Dim nBitSize As Integer = 32
		Dim sName As String = ""

		Select Case pTabStripSelectedItemKey
			Case "PosPrm16"
				nValue = GLB_PopParam16(No).Value
				sName = GLB_PopParam16(No).Name
				nMin = GLB_PopParam16(No).Lower
				nMax = GLB_PopParam16(No).Upper
				nBitSize = 16
			Case "PosPrm32"
				nValue = GLB_PopParam32(No).Value
				sName = GLB_PopParam32(No).Name
				nMin = GLB_PopParam32(No).Lower
				nMax = GLB_PopParam32(No).Upper
				nBitSize = 32
		End Select

		PVT_ReturnValue = nValue
		PVT_MinValue = nMin
		PVT_MaxValue = nMax
		PVT_BitSize = nBitSize
		' With 32 bits this loop runs zero times.
		For i As Integer = nBitSize To 31
			CmdBits(i).Enabled = False
		Next

		bit_data(nValue)
		dsp_data(nValue)
		T_16.Text = cal_hex(nValue)

		msg.Text = sName

		Me.ShowDialog()

		nRet = PVT_ReturnValue
		Me.Dispose()

		Return nRet
	End Function

	Private Sub CmdBits_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Cmd As Short = Array.IndexOf(Me.CmdBits, eventSender)
		Dim i As Integer
		Dim tmpcode As Integer

		If CmdBits(Cmd).Text = "0" Then
			CmdBits(Cmd).Text = "1"
		Else
			CmdBits(Cmd).Text = "0"
		End If

		' Toggling the top active bit copies it into the disabled upper buttons. In 16-bit mode,
		' setting only bit 15 then yields -32768, not 32768.
		If Cmd = PVT_BitSize - 1 Then
			For i = PVT_BitSize To 31
				CmdBits(i).Text = CmdBits(Cmd).Text
			Next
		End If

		tmpcode = cal_data()
		dsp_data(tmpcode)
		T_16.Text = cal_hex(tmpcode)

	End Sub

	Private Sub FrmHexBit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim wDummy As Double

		' Centres the dialog over Panaterm.
		wDummy = (Panaterm.Width - Me.Width) / 2
		Me.Left = CInt(Panaterm.Left + wDummy)
		wDummy = (Panaterm.Height - Me.Height) / 2
		Me.Top = CInt(Panaterm.Top + wDummy)
		Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")
		If GLB15.AutoScrolEnable(Me.Name, Me.GetType) Then
			Me.AutoScroll = True
		End If
	End Sub

	Private Sub T_16_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T_16.Enter

		PVT_BufT_16 = T_16.Text

	End Sub

	Private Sub T_16_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles T_16.KeyDown

		Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000

		Select Case KeyCode
			Case System.Windows.Forms.Keys.Escape
				T_16.Text = PVT_BufT_16
				Exit Sub

			Case System.Windows.Forms.Keys.Return
				Try
					' The zero prefix makes an empty box parse as 0. A parse error is swallowed,
					' and Finally restores the saved text.
					Dim tmpcode As Integer = Integer.Parse("00000000" & T_16.Text, Globalization.NumberStyles.HexNumber)

					tmpcode = UTY_LimInt(tmpcode)

					bit_data(tmpcode)
					dsp_data(tmpcode)
					' Only a successful parse updates the buffer, so Finally shows the normalised
					' hex.
					PVT_BufT_16 = cal_hex(tmpcode)
				Catch ex As Exception

				Finally
					T_16.Text = PVT_BufT_16
				End Try

				Exit Sub

			Case Else
				Exit Sub
		End Select

	End Sub

	Private Sub T_16_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles T_16.Leave
		' Typed hex that was not confirmed with Return is discarded.
		T_16.Text = PVT_BufT_16
	End Sub

	Private Sub ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ok.Click
		' The result is rebuilt from the button captions, not from the text boxes.
		PVT_ReturnValue = cal_data()
		Me.Close()
	End Sub

	Private Sub cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Adds 2^i for each button showing "1", using Long to avoid overflow, then wraps the sum into
	''' signed 32-bit. If all 32 bits are set, 0xFFFFFFFF becomes -1.
	''' </summary>
	Private Function cal_data() As Integer
		Dim i As Short
		Dim Sum As Long
		Dim NextVal As Long

		NextVal = 1
		Sum = 0

		For i = 0 To 31
			Dim bit As Integer
			If CmdBits(i).Text = "1" Then bit = 1 Else bit = 0
			Sum = Sum + NextVal * bit
			NextVal = NextVal * 2
		Next 

		If Sum >= &H80000000L Then Sum = Sum - &H100000000

		Return CInt(Sum)

	End Function

	Private Sub bit_data(ByRef No As Integer)

		Dim i As Short
		Dim DumDate As Long
		Dim Sum As Long
		Dim NextVal As Long
		Dim bit As Long
		' Maps a negative value to its unsigned 32-bit form so the And masks work, so -1 becomes
		' 0xFFFFFFFF.
		If No < 0 Then DumDate = &H100000000 + No Else DumDate = No

		NextVal = 1
		Sum = 0
		For i = 0 To 31
			If i < PVT_BitSize Then
				bit = DumDate And NextVal
				If bit = 0 Then
					CmdBits(i).Text = "0"
				Else
					CmdBits(i).Text = "1"
				End If
			Else
				CmdBits(i).Text = CmdBits(PVT_BitSize - 1).Text
				' Keeps doubling the last bit's weight, so the upper positions add to Sum only
				' when the top active bit was set.
				bit = bit * 2
			End If
			Sum = Sum + bit
			NextVal = NextVal * 2
		Next 

		If Sum >= &H80000000L Then Sum = Sum - &H100000000
		No = CInt(Sum)

	End Sub

	Private Sub dsp_data(ByRef D As Integer)
		T_10.Text = D.ToString

		' Out-of-range values are still shown, and the label shows the violated bound in
		' parentheses.
		If D > PVT_MaxValue Then
			lblOverValue.Text = "(" & PVT_MaxValue.ToString & ")"
			lblOverValue.Visible = True
		ElseIf D < PVT_MinValue Then
			lblOverValue.Text = "(" & PVT_MinValue.ToString & ")"
			lblOverValue.Visible = True
		Else
			If lblOverValue.Visible Then lblOverValue.Visible = False
		End If
	End Sub

	Private Function cal_hex(ByRef D As Integer) As String
		If PVT_BitSize < 32 Then
			' CShort gives four hex digits for a sign-extended 16-bit value, so -32768 shows as
			' 8000.
			Return Hex(CShort(D)).ToString
		Else
			Return Hex(D)
		End If
	End Function

	Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
		Try
			' Hides tooltips for disabled controls, and any cast failure is ignored.
			If CType(e.AssociatedWindow, System.Windows.Forms.Control).enabled = False Then
				e.Cancel = True
			End If
		Catch ex As Exception

		End Try
	End Sub
End Class
End Namespace

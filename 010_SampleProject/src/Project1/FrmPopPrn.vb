' Shows a modal print-options dialog that returns the chosen options as one space-separated string
' and the chosen step range as hexadecimal-entered numbers. Exec seeds the range boxes, shows the
' form, then copies back the range and result that CmdOk_Click stored in the private fields.
' CmdOk_Click checks a specified range with StepNoIsOk, which corrects the boxes and keeps the
' dialog open until the values pass. The option buttons and the step checkbox together decide
' whether the range boxes can be edited.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmPopPrn
    Inherits System.Windows.Forms.Form
    Private FrmPopPrnActive As Boolean
    ''' <summary>
    ''' Holds the value Exec returns: "cancel" unless OK finishes with at least one checkbox ticked.
    ''' </summary>
    Dim PVT_RetStr As String
    ''' <summary>
    ''' Indexes into the OptStep control array.
    ''' </summary>
    Const OPTID_ALL As Short = 0
    Const OPTID_CURRENT As Short = 1
    Const OPTID_SPECIFY As Short = 2
    ''' <summary>
    ''' Text each range box held when it got focus, restored when Escape is pressed.
    ''' </summary>
    Dim PVT_TxtNoTo As String
    Dim PVT_TxtNoFrom As String
    Dim PVT_StepNoFrom As Short
    Dim PVT_StepNoTo As Short

    ''' <summary>
    ''' Seeds From with 0 and To with the last step in hex. With 16 steps, To shows "F". StepTo
    ''' passes through unchanged on cancel or "current". PVT_StepNoFrom is not reset, so on cancel
    ''' StepFrom gets the value from the previous run, or 0 on the first.
    ''' </summary>
    Public Function Exec(ByRef StepFrom As Short, ByRef StepTo As Short) As String

        PVT_RetStr = "cancel"
        TxtNoFrom.Text = CStr(0)
        TxtNoTo.Text = Hex(GLB_PopStepCount - 1)
        PVT_StepNoTo = StepTo
        Me.ShowDialog()
        StepFrom = PVT_StepNoFrom
        StepTo = PVT_StepNoTo
        Exec = PVT_RetStr
        ' Set only after the dialog closes, so ChkStep_CheckStateChanged does nothing during the
        ' first showing.
        FrmPopPrnActive = True
    End Function


    Private Sub OptStep_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptStep.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Short = OptStep.GetIndex(eventSender)
            ' The range boxes are editable only when steps are ticked and "specify" is selected.
            If ChkStep.CheckState = System.Windows.Forms.CheckState.Checked Then
                TxtNoFrom.Enabled = OptStep(OPTID_SPECIFY).Checked
                TxtNoTo.Enabled = OptStep(OPTID_SPECIFY).Checked
            Else
                TxtNoFrom.Enabled = False
                TxtNoTo.Enabled = False
            End If
        End If
    End Sub

    Private Sub ChkStep_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ChkStep.CheckStateChanged
        Dim Yes_ As Boolean
        If FrmPopPrnActive = False Then Exit Sub
        Yes_ = ChkStep.CheckState = System.Windows.Forms.CheckState.Checked
        FraRange.Enabled = Yes_
        OptStep(OPTID_ALL).Enabled = Yes_
        OptStep(OPTID_CURRENT).Enabled = Yes_
        OptStep(OPTID_SPECIFY).Enabled = Yes_
        ' Refreshes the range boxes through the option handler. That handler acts only if its
        ' sender is checked, so this has an effect only while "all" is selected.
        Call OptStep_CheckedChanged(OptStep(OPTID_ALL), New System.EventArgs())

    End Sub

	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		Dim Param As String
        Param = ""
		' With nothing ticked, the dialog closes and the result stays "cancel".
		If ChkStep.CheckState = System.Windows.Forms.CheckState.Unchecked And ChkPop16.CheckState = System.Windows.Forms.CheckState.Unchecked And ChkPop32.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			Me.Close()
			Exit Sub
		End If
		If ChkStep.CheckState = System.Windows.Forms.CheckState.Checked Then
			If OptStep(OPTID_ALL).Checked = True Then
                ' Each option adds a leading space, so "all" plus 32 gives " step_all pop32".
                Param = Param & " step_all"
                PVT_StepNoFrom = 0
                PVT_StepNoTo = GLB_PopStepCount - 1
			End If
			If OptStep(OPTID_CURRENT).Checked = True Then
                Param = Param & " step_current"
                ' The To value is left as Exec received it.
                PVT_StepNoFrom = 0
			End If
			If OptStep(OPTID_SPECIFY).Checked = True Then
                Param = Param & " step_specify"
				' A failed check leaves the corrected values in the boxes and keeps the dialog
				' open for another OK.
				If StepNoIsOk = False Then
                    MsgBox(rm.GetString("FrmPopPrn_FrmPopPrn_CmdOk_Click_adjusted") & vbCrLf & rm.GetString("FrmPopPrn_FrmPopPrn_CmdOk_Click_Again"), , rm.GetString("FrmPopPrn_FrmPopPrn_CmdOk_Click_Print"))
					Exit Sub
				End If
                ' Reads the box as hex, so "1A" gives 26.
                PVT_StepNoFrom = CShort(Val("&H" & TxtNoFrom.Text))
                PVT_StepNoTo = CShort(Val("&H" & TxtNoTo.Text))
			End If
		End If
		If ChkPop16.CheckState = System.Windows.Forms.CheckState.Checked Then
            Param = Param & " pop16"
		End If
		If ChkPop32.CheckState = System.Windows.Forms.CheckState.Checked Then
            Param = Param & " pop32"
		End If
		PVT_RetStr = Param
		Me.Close()
	End Sub

	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

	''' <summary>
	''' Returns False whenever it changes a box, so the user sees the correction before it is used.
	''' </summary>
	Private Function StepNoIsOk() As Boolean
		Dim FromNo As Integer
		Dim ToNo As Integer
        Dim TxtFromNo As String
        Dim TxtToNo As String
		Dim WkStr As String
		StepNoIsOk = True
        TxtFromNo = UCase(TxtNoFrom.Text)
        TxtToNo = UCase(TxtNoTo.Text)
        ' Accepts only text that Hex reproduces exactly after upper-casing. "1a" passes, while
        ' "01", "", or "G" fail and reset From to 0.
        If Hex(Val("&h" & TxtNoFrom.Text)) <> TxtFromNo Then
            StepNoIsOk = False
            TxtNoFrom.Text = CStr(0)
        End If
		If Hex(Val("&h" & TxtNoTo.Text)) <> TxtToNo Then
			StepNoIsOk = False
			TxtNoTo.Text = Hex(GLB_PopStepCount - 1)
		End If
		' The range checks run only when both boxes parsed.
		If StepNoIsOk = False Then
		Else
            FromNo = CInt(Val("&h" & TxtNoFrom.Text))
            ToNo = CInt(Val("&h" & TxtNoTo.Text))
            If FromNo < 0 Then
                TxtNoFrom.Text = "0"
                StepNoIsOk = False
            End If
            ' Clamps to the last step. With 16 steps, From "20" becomes "F".
            If FromNo > GLB_PopStepCount - 1 Then
                TxtNoFrom.Text = Hex(GLB_PopStepCount - 1)
                StepNoIsOk = False
            End If
            If ToNo < 0 Then
                TxtNoTo.Text = "0"
                StepNoIsOk = False
            End If
            If ToNo > GLB_PopStepCount - 1 Then
                TxtNoTo.Text = Hex(GLB_PopStepCount - 1)
                StepNoIsOk = False
            End If
            ' The comparison uses the parsed values, but the swap exchanges the texts, which may
            ' already have been clamped. For example, From "5" and To "2" become "2" and "5".
            If FromNo > ToNo Then
                WkStr = TxtNoFrom.Text
                TxtNoFrom.Text = TxtNoTo.Text
                TxtNoTo.Text = WkStr
                StepNoIsOk = False
            End If
		End If
	End Function
    Private Sub TxtNoFrom_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtNoFrom.Enter
        PVT_TxtNoFrom = TxtNoFrom.Text
    End Sub
    Private Sub TxtNoTo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtNoTo.Enter
        PVT_TxtNoTo = TxtNoTo.Text
    End Sub

	Private Sub TxtNoTo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtNoTo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Escape (27) restores the text saved on Enter.
		If KeyAscii = 27 Then
			TxtNoTo.Text = PVT_TxtNoTo
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub TxtNofrom_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtNoFrom.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 27 Then
			TxtNoFrom.Text = PVT_TxtNoFrom
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            Dim wnd As Object = e.AssociatedWindow
            ' Late-bound under Option Strict Off. Tooltips are suppressed for disabled controls,
            ' and any failure is ignored.
            If wnd.enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FrmPopPrn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
    End Sub
End Class
End Namespace

' Shows a modal dialog with two check boxes and returns a string naming the checked ones. Exec
' sets the default "cancel", shows the form, and returns what CmdOk_Click left in PVT_RetStr, so
' closing by any other route returns "cancel".
Namespace Project1
Friend Class FrmParaPrn
	Inherits System.Windows.Forms.Form
'********************************************************************************
'	モジュール名	: FrmParaPrn.frm
'********************************************************************************


Dim PVT_RetStr As String

	Public Function Exec() As String
	
	    PVT_RetStr = "cancel"
	    Call Me.ShowDialog
	    Exec = PVT_RetStr
	    ' The form is disposed after the result is read, so each instance serves one Exec call.
	    Call Me.Dispose
	
	End Function
	

	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
	    Dim Buf As String
	
	Buf = ""

        ' With nothing checked the dialog closes and Exec still returns "cancel".
        If (ChkPara16.CheckState = CheckState.Unchecked And ChkPara32.CheckState = CheckState.Unchecked) Then
            Call Me.Close()
            Exit Sub
        End If
	    
	    
        ' Each checked box appends a space-led word, so both checked gives " para16 para32".
        If (ChkPara16.CheckState = CheckState.Checked) Then
            Buf = Buf & " para16"
        End If

        If (ChkPara32.CheckState = CheckState.Checked) Then
            Buf = Buf & " para32"
        End If

        PVT_RetStr = Buf
        Call Me.Close()

	End Sub
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
	    Call Me.Close()
	End Sub
	
    Private Sub FrmParaPrn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = rm.GetObject("IcoWELVAREX")
    End Sub
End Class
End Namespace

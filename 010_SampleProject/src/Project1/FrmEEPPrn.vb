' Modal dialog that asks whether to print all parameters or only selected ones, stores the choice
' in GLB_OPT and returns "OK" or "cancel" from Exec.
Namespace Project1
Friend Class FrmEEPPrn
	Inherits System.Windows.Forms.Form

	Private PVT_RetStr As String
	
	Function Exec() As String
		' Preset so that closing by Cancel or the window's close box returns cancel.
		PVT_RetStr = "cancel"
		Me.ShowDialog()
		Exec = PVT_RetStr
		Me.Dispose()
	End Function
	
	Private Sub FrmParaPrn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
		Me.Font = AppFonts.MiddleFont(False)
		Me.rdbAllParam.Checked = True
		Me.rdbSelectParam.Checked = False
	End Sub
	
	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		' GLB_OPT is left unchanged if neither option is checked.
		If rdbAllParam.Checked Then
			GLB_OPT = 1
		ElseIf rdbSelectParam.Checked Then
			GLB_OPT = 2 'SELECT PARAM
		End If
		
		PVT_RetStr = "OK"
		Me.Close()
	End Sub
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		Me.Close()
	End Sub
End Class
End Namespace

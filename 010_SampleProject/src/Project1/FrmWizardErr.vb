' Shows an error title and message in a modal dialog, then polls the amplifier until that error
' condition clears. Exec fills the form, stores the error, resets both flags, and blocks in
' ShowDialog. While the dialog is open, the timer re-reads monitor data on each tick. Closing
' happens when the masked amplifier value no longer matches, when the read fails, or when Exit is
' pressed.
Option Strict Off
Option Explicit On 
Namespace Project1
Public Class FrmWizardErr
	Inherits System.Windows.Forms.Form
	
    Dim PVT_WizardError As WizardError
	Dim ComFlg As Boolean
	Dim EndFlg As Boolean
	
	

    ''' <summary>
    ''' Returns False only when a monitor read failed. endf comes back True only when the user
    ''' pressed Exit.
    ''' </summary>
    Friend Function Exec(ByRef WizError As WizardError, ByRef endf As Boolean) As Boolean

        Me.Enabled = True
        Me.Text = WizError.err_name
        Me.lblMessage.Text = WizError.err_message

        PVT_WizardError = WizError
        ComFlg = True
        EndFlg = False
        Me.ShowDialog()
        Exec = ComFlg
        endf = EndFlg
    End Function
	
	Private Sub FrmWizardErr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' フォームの起動位置を指定
        If Panaterm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            ' Centres the dialog over Panaterm unless that window is minimized.
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If
		
		Icon = rm.GetObject("IcoWELVAREX")
		Me.Font = AppFonts.MiddleFont(False)
		
		TimMonitor.Enabled = True
		
		Me.Activate()
		
	End Sub
	
	Private Sub TimMonitor_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimMonitor.Tick
	    Dim RcvCtl(2) As Short
	    ' Disabling the timer first stops ticks from overlapping a slow read. It is re-enabled
	    ' only while the error persists.
	    TimMonitor.Enabled = False
	    If MSDA_Monitor(RcvCtl, True) Then
	        ' For example, with err_bit 4 and err_val 4, the dialog closes once bit 4 of the value
	        ' clears.
	        If (GLB_Amplifier(PVT_WizardError.mon_no).Value And PVT_WizardError.err_bit) <> PVT_WizardError.err_val Then
	            Me.Close()
	        Else
	            TimMonitor.Enabled = True
	        End If
	    Else
	        ComFlg = False
	        Me.Close()
	    End If
	End Sub
	
	Private Sub CmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExit.Click
		EndFlg = True
		' Stopping the timer keeps a pending tick from running after the close.
		TimMonitor.Enabled = False
		Me.Close()
	End Sub


End Class
End Namespace

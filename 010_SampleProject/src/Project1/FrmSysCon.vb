' Settings form whose handlers each pass one user action to shared routines: the ChkComLog log
' switch, FrmLog's visibility, COM_Test, MSDA_init and two saves labelled "Debug control". Both
' save handlers read the EncordName resource; when it is not "UTF-16" they save with a True flag
' under the en-US UI culture, then set the UI culture back to the shared culture value, otherwise
' they save with False and leave the culture alone. Any exception in a save also sets the culture
' back to culture and shows the exception text in a message box. Closing the form writes an unload
' entry to FrmLog.
Namespace Project1
Friend Class FrmSysCon
	Inherits System.Windows.Forms.Form

    '****************************************************************************
    '*   Name:     FORM Load
    '*----------------------------------------------------------------------------
    '*   Parameters: None
    '*   Returns:    None
    '****************************************************************************
    Public Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Runs after InitializeComponent, so this 9.75-point font replaces whatever font the
        ' designer code set.
        Me.Font = AppFonts.SelectFont(9.75!, False)
    End Sub

	'****************************************************************************
	'*   Name:     COMMON Command Button Click
	'*----------------------------------------------------------------------------
	'*   Parameters: None
	'*   Returns:    None
	'****************************************************************************
    Private Sub ChkComLog_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkComLog.CheckStateChanged
        ' The CheckState value goes through unchanged, so PTM_LogOn can receive Unchecked (0),
        ' Checked (1) or Indeterminate (2).
        PTM_LogOn(ChkComLog.CheckState)
    End Sub
    '****************************************************************************
    '*   Name:     COMMON Command Button Click
    '*----------------------------------------------------------------------------
    '*   Parameters: None
    '*   Returns:    None
    '****************************************************************************
    Private Sub ChkLogWin_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkLogWin.CheckStateChanged
        ' CheckState converts to Boolean as zero or nonzero: Unchecked (0) hides the log window,
        ' while Checked (1) and Indeterminate (2) both show it.
        FrmLog.Visible = ChkLogWin.CheckState
    End Sub

	'****************************************************************************
	'*   Name:     COMMON Command Button Click
	'*----------------------------------------------------------------------------
	'*   Parameters: None
	'*   Returns:    None
	'****************************************************************************
    Private Sub CmdComTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdComTest.Click
        COM_Test()
    End Sub

    '****************************************************************************
    '*   Name:     COMMON Command Button Click
    '*----------------------------------------------------------------------------
    '*   Parameters: None
    '*   Returns:    None
    '****************************************************************************
    Private Sub CmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSave.Click
		Try
			' The save runs under en-US with a True flag for any encoding name other than exactly
			' "UTF-16"; "UTF-16" saves with False under the current culture.
			If rm.GetString("EncordName").ToString <> "UTF-16" Then
				System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
				Void = FIL_SaveName("SaveTest.txt", "Debug control", True)
				' Puts the UI culture back only when the save returns normally; the Catch below
				' does the same if it throws.
				System.Threading.Thread.CurrentThread.CurrentUICulture = culture
			Else
				Void = FIL_SaveName("SaveTest.txt", "Debug control", False)
			End If
		Catch ex As Exception
			' Set back here as well, so a failure between the switch and the normal restore does
			' not leave the thread in en-US.
			System.Threading.Thread.CurrentThread.CurrentUICulture = culture
			MsgBox(ex.ToString)
		End Try
	End Sub

    '****************************************************************************
    '*   Name:     COMMON Command Button Click
    '*----------------------------------------------------------------------------
    '*   Parameters: None
    '*   Returns:    None
    '****************************************************************************
    Private Sub CmdSavePmt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSavePmt.Click
		Try
			' Same encoding test as the SaveTest.txt handler.
			If rm.GetString("EncordName").ToString <> "UTF-16" Then
				System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
				' The file-name resource is read after the switch to en-US, so a lookup that
				' depends on the current UI culture resolves under en-US here, but under the
				' current culture in the Else branch.
				PMT_Save(rm.GetString("FrmSysCon_FrmSysCon_CmdSavePmt_Click_Para").ToString, GLB_Model, "Debug control", True)
				System.Threading.Thread.CurrentThread.CurrentUICulture = culture
			Else
				PMT_Save(rm.GetString("FrmSysCon_FrmSysCon_CmdSavePmt_Click_Para").ToString, GLB_Model, "Debug control", False)
			End If
		Catch ex As Exception
			System.Threading.Thread.CurrentThread.CurrentUICulture = culture
			MsgBox(ex.ToString)
		End Try
	End Sub

	'****************************************************************************
	'*   Name:     COMMON Command Button Click
	'*----------------------------------------------------------------------------
	'*   Parameters: None
	'*   Returns:    None
	'****************************************************************************
    Private Sub CmdSetkiSyuMei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetkiSyuMei.Click
        MSDA_init()
    End Sub

    '****************************************************************************
    '*   Name:     FORM Unload
    '*----------------------------------------------------------------------------
    '*   Parameters: None
    '*   Returns:    None
    '****************************************************************************
    Private Sub FrmSysCon_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs after the form has closed, so the entry is logged however the window was shut.
        FrmLog.log("syscon unload", 1)
    End Sub
End Class
End Namespace

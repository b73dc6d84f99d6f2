Namespace Project1
Friend Class FrmOpen
	Inherits System.Windows.Forms.Form

    Private Sub FrmOpen_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Any key press closes the form early by running the tick handler directly; Timer1 is
        ' passed as sender because Timer1_Tick casts its sender to a Timer.
        Timer1_Tick(Timer1, New System.EventArgs())
        eventArgs.KeyChar = Chr(KeyAscii)
        ' KeyAscii is not changed after the call, so the key is marked handled only when its
        ' character code was already 0.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub FrmOpen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The form takes Image1's size and is then centred on the primary screen.
        Me.Height = Image1.Height
        Me.Width = Image1.Width
        Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
        Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2

        Me.Font = AppFonts.SelectFont(8.75!, True)

        LblMinas.Font = AppFonts.SelectFont(11.25!, True)
        LblSeries.Font = AppFonts.SelectFont(9.75!, True)
        LblServo.Font = AppFonts.SelectFont(9.75!, True)

        LblVer.Text = "Ver." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
        LblCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer first stops a later tick from closing the form again.
        CType(eventSender, System.Windows.Forms.Timer).Enabled = False

        Me.Visible = False
        Me.Close()

    End Sub

    Public Sub ConnectError()

    End Sub
End Class
End Namespace

' Shows a modal wait dialog during a drive reset, with a sliding block as its progress bar. Load
' centres the dialog over the main window, sets up two rectangles and starts the timer. Each tick
' moves the block and repaints PBar, whose Paint handler fills both rectangles. DrvResetOK closes
' the dialog with OK; Abort closes it without setting a result.
Namespace Project1
Public Class FrmDrvReset
    Private PbarPoints() As RectangleF

    Public Sub DrvResetOK()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmDrvReset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), Icon)
        Font = AppFonts.MiddleFont(False)
        ' Index 0 is the 30-pixel block. Index 1 is the part that wraps to the left edge, and it
        ' starts at zero width.
        ReDim PbarPoints(1)
        PbarPoints(0) = New RectangleF(0, 0, 30, PBar.Height)
        PbarPoints(1) = New RectangleF(0, 0, 0, PBar.Height)
        Timer1.Enabled = True
        If GLB_CommType = EnumCommType.useusb Then
            Label1.Text = rm.GetString("DrvResetUSB").ToString '"USBで、"
        ElseIf GLB_CommType = EnumCommType.usewifi Then
            Label1.Text = rm.GetString("DrvResetWifi").ToString '"WiFi 優先接続先で、"
        End If
        Me.Activate()
    End Sub

    Private Sub BtnAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAbort.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim iOffset As Integer = CInt(PbarPoints(0).X)
        iOffset += 10
        If iOffset < PBar.Width Then
            PbarPoints(0).X = iOffset
            ' With PBar 100 wide, offset 80 gives leftover 10, so a 10-pixel piece is drawn at the
            ' left. At offset 100 both rectangles reset.
            Dim leftover As Integer = iOffset + 30 - PBar.Width
            If leftover > 0 Then
                PbarPoints(1).Width = leftover
            End If
        Else
            PbarPoints(0).X = 0
            PbarPoints(1).Width = 0
        End If
        PBar.Invalidate()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        ' Any exception from the late-bound read of enabled is ignored, and the tooltip still
        ' shows.
        Try
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PBar.Paint
        e.Graphics.FillRectangles(Brushes.Blue, PbarPoints)
    End Sub
End Class
End Namespace

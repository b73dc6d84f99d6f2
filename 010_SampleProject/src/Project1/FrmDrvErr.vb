' Shows a modal error dialog for a nonzero response byte read through COM_GetErr. DspErr fills the
' message and code labels, logs the response, lists one name per set bit via SetErrList, then
' shows and disposes the form. The cursor is saved before showing and restored on exit.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmDrvErr
	Inherits System.Windows.Forms.Form

    Private PVT_PrevPointer As Cursor

    Private Sub SetErrList(ByRef errtype As Short, ByRef er As Byte)

        Dim mask As Short
        Dim idx As Short

        LstErr.Items.Clear()
        ' The mask starts at bit 7 and halves each pass, so names come out highest bit first; for
        ' example, er = &H05 adds the names for bits 2 and then 0.
        mask = &H80S
        For idx = 7 To 0 Step -1
            If (er And mask) Then
                LstErr.Items.Add((GLB_BitName(errtype, idx)))
            End If
            mask = mask / 2
        Next
    End Sub

    Sub DspErr(ByRef msg As String, Optional ByRef errtype As Short = 0)

        Dim errcode As Byte

        PVT_PrevPointer = Cursor.Current
        Cursor.Current = Cursors.Default
        errcode = COM_GetErr(0)

        ' A zero response means no error, so nothing is logged or shown.
        If errcode Then

            LblMsg.Text = msg
            LblErrCod.Text = "Response:" & Hex(errcode)
            Call UTY_Log("ChkRes:" & msg & ":" & Hex(errcode), 1)
            SetErrList(errtype, errcode)
            ' ShowDialog blocks until CmdExit closes the form.
            Me.ShowDialog()
            Me.Dispose()
        End If
    End Sub

    Private Sub CmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExit.Click
        Cursor.Current = PVT_PrevPointer
        Me.Close()
    End Sub

    Private Sub FrmDrvErr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' This compares the window state with Minimized and then compares that result with False,
        ' so the form is centred only when Panaterm is not minimized.
        If My.Forms.Panaterm.WindowState = FormWindowState.Minimized = False Then
            Me.Left = CInt(My.Forms.Panaterm.Left + (My.Forms.Panaterm.Width - Me.Width) / 2)
            Me.Top = CInt(My.Forms.Panaterm.Top + (My.Forms.Panaterm.Height - Me.Height) / 2)
        End If

        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        Me.Font = AppFonts.MiddleFont(False)

        ' Users below level 2 never see Panel1, and the form shrinks by its height.
        If GLB_UserLevel < 2 Then
            Me.Height = Me.Height - Panel1.Height
            Panel1.Visible = False
        End If
        Me.Activate()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' The tooltip is cancelled for disabled controls, and an error here leaves it shown.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch tplException As Exception
        End Try

    End Sub

End Class
End Namespace

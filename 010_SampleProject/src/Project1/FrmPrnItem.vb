' A modal dialog that asks which items to print and returns the choice as text. Exec sets the
' title, presets the result to "cancel" and shows the form modally. An OK click overwrites that
' result from the two check boxes before the form closes.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmPrnItem
    Inherits System.Windows.Forms.Form
    Dim PrintItem As String
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        ' The result is "" with nothing checked, and "graph", "parameter" or "graphparameter"
        ' depending on the boxes checked. Cancel and closing the window leave the "cancel" preset
        ' from Exec.
        PrintItem = ""
        If ChkGraph.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            PrintItem = PrintItem & "graph"
        End If
        If ChkParam.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            PrintItem = PrintItem & "parameter"
        End If
        Me.Close()
    End Sub

    Public Function Exec(ByRef Title As String) As String
        Me.Text = Title

        ' This preset survives unless CmdOk_Click runs, so any close other than OK reports
        ' "cancel".
        PrintItem = "cancel"
        Me.ShowDialog()
        Exec = PrintItem

        ' The form is disposed once the result has been read, so each instance serves a single
        ' Exec call.
        MyBase.Dispose()
    End Function
    Private Sub FrmPrnItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = rm.GetObject("IcoWELVAREX")
        Me.Font = AppFonts.MiddleFont(False)
    End Sub
End Class
End Namespace

' Modal dialog that returns the user's choice as a string from Exec: "exit", "step1" or "cancel".
Namespace Project1
Friend Class FrmFitGainEnd
    Inherits System.Windows.Forms.Form
    Dim PVT_Item As String

Function Exec() As String
    ' This is reset before each showing, so closing by Cancel or by the window frame returns
    ' "cancel".
    PVT_Item = "cancel"
    ShowDialog()
    Return PVT_Item
End Function
Private Sub FrmFitGainEnd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
    Me.Font = AppFonts.MiddleFont(False)
End Sub
Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
    ' If neither option is checked, "cancel" is kept.
    If OptExit.Checked = True Then PVT_Item = "exit"
    If OptFitGain.Checked = True Then PVT_Item = "step1"
    Me.Close()
End Sub

Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
    Me.Close()
End Sub
End Class
End Namespace

' Modal dialog that asks what to save and returns "result", "condition", "parameter" or "cancel".
' Exec resets the choice to "cancel", may disable the first option, and blocks on ShowDialog.
' CmdOk_Click then stores the checked option before closing.
Namespace Project1
Friend Class FrmFrqSav
    Inherits System.Windows.Forms.Form

    Private PVT_SaveItem As String = "parameter"        'Save Item

    Private Sub FrmFrqSav_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = DirectCast(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)

    End Sub

    '******************************************************************
    '   機能      : Form表示（モーダル)
    Public Function Exec(ByVal RDmode As Integer) As String

        ' Without this reset, closing through Command1 or the window box would return the previous
        ' choice rather than "cancel".
        PVT_SaveItem = "cancel"

        If RDmode > 0 Then _OptSaveMode_0.Enabled = False

        Me.ShowDialog()

        Exec = PVT_SaveItem


    End Function
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        ' If none is checked, "cancel" stays.
        If _OptSaveMode_0.Checked Then PVT_SaveItem = "result"
        If _OptSaveMode_1.Checked Then PVT_SaveItem = "condition"
        If _OptSaveMode_2.Checked Then PVT_SaveItem = "parameter"

        Me.Close()

    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

End Class
End Namespace

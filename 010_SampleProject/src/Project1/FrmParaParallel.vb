' Shows a modal choice between taking parallel parameters from a file or through rdbAmpl and
' reports the outcome to the caller. Exec returns "OK" only when CmdOk finishes, and passes the
' choice back through GLB_ParallelFile, which holds the selected path or is cleared for rdbAmpl.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Friend Class FrmParaParallel
	Inherits System.Windows.Forms.Form
    Private PVT_RetStr As String

    Public Function Exec() As String
        ' Preset so that closing the dialog any other way returns cancel.
        PVT_RetStr = "cancel"
        Me.ShowDialog()
        Exec = PVT_RetStr
    End Function

    '--------------------------------------------------------------------------------
    '       機能：画面のロード
    '       引数：なし
    '       戻値：なし
    '       備考：
    '--------------------------------------------------------------------------------

    Private Sub FrmParaPrn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' アイコン追加
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
        Me.rdbFile.Checked = True
        Me.rdbAmpl.Checked = False
        ' With PTM equal to 0, rdbAmpl is disabled, leaving only the file choice.
        If PTM = 0 Then
            Me.rdbAmpl.Enabled = False
        Else
            Me.rdbAmpl.Enabled = True
        End If
    End Sub


    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        If rdbFile.Checked Then
            On Error Resume Next
            Dim PrmFileName As String
            Dim PrmSelForm As New FrmPrmSel
            PrmFileName = PrmSelForm.Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
            PrmSelForm.Dispose()

            ' An empty name from the file picker is treated like Cancel, so Exec still returns
            ' cancel.
            If PrmFileName = "" Then
                Call CmdCancel_Click(eventSender, eventArgs)
                Exit Sub
            Else
                GLB_ParallelFile = PrmFileName
            End If
        ElseIf rdbAmpl.Checked Then
            GLB_ParallelFile = ""
        End If
        PVT_RetStr = "OK"
        Me.Close()
    End Sub


    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

End Class
End Namespace

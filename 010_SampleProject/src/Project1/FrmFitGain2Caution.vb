' A modal confirmation dialog whose Exec method shows it and returns True only when it closes with
' an OK result; it also hides tooltips over disabled controls.
Namespace Project1
Friend Class FrmFitGain2Caution

    Public Sub New()
        Call InitializeComponent()

        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    Public Function Exec() As Boolean
        ShowDialog()
        ' Any other result, including closing from the title bar, makes Exec return False.
        If System.Windows.Forms.DialogResult.OK = DialogResult Then
            Exec = True
        Else
            Exec = False
        End If
    End Function

    '----------------------------------------------------------------------------------------------------
    '　機能：ボタン押下処理
    '　引数：sender　：イベント発生元
    '　　　：e       ：イベント
    '　備考：
    '----------------------------------------------------------------------------------------------------
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click, CmdCancel.Click
        ' The OK and Cancel buttons share this handler, so Exec relies on DialogResult rather than
        ' on which button was clicked.
        Me.Close()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' CObj makes the Enabled lookup late-bound; if it fails, the exception is ignored and
            ' the tooltip still shows.
            If CObj(e.AssociatedWindow).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
            '無視
        End Try
    End Sub
End Class
End Namespace

' A grid that declines to handle Enter at the command-key, dialog-key and grid-key stages, so the
' grid's own Enter handling is skipped; every other key goes to the base class.
Namespace Project1
Public Class DataGridViewEx
    Inherits DataGridView
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        ' Masking with Keys.KeyCode drops the modifier bits, so Shift+Enter or Ctrl+Enter also
        ' returns False.
        If (keyData And Keys.KeyCode) = Keys.Enter Then

            Return False

        Else

            Return MyBase.ProcessCmdKey(msg, keyData)

        End If

    End Function

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean

        If (keyData And Keys.KeyCode) = Keys.Enter Then

            Return False

        Else

            Return MyBase.ProcessDialogKey(keyData)

        End If

    End Function

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean

        If e.KeyCode = Keys.Enter Then

            Return False

        Else

            Return MyBase.ProcessDataGridViewKey(e)

        End If

    End Function

End Class
End Namespace

' Gives the form a NumericUpDown that raises ParaUpdate on Enter and keeps the key from the
' parent, plus a Short-based enum of six colors.
Imports DataGridViewNumericUpDownElements
Imports FFTTuning
Imports System.Windows.Forms.DataVisualization.Charting
Imports BoxPlot
Namespace Project1
Partial Class FrmDtrDiag
    Inherits Form

    Private Class NumericUpDownEx2
        Inherits NumericUpDown

        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean

            ' Masking with KeyCode drops modifier bits, so Shift+Enter also matches.
            If (keyData And Keys.KeyCode) = Keys.Return Then

                ' Leaving Enter unhandled here sends it on to ProcessDialogKey.
                Return False
            End If

            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Function ProcessDialogKey(keyData As System.Windows.Forms.Keys) As Boolean

            If (keyData And Keys.KeyCode) = Keys.Return Then

                RaiseEvent ParaUpdate(Me)

                ' Skipping the base call keeps Enter from the parent's dialog-key handling.
                Return False
            End If

            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Public Event ParaUpdate(ByVal sender As Object)

    End Class

    ''' <summary>
    ''' Members default to 0 through 5 in declared order.
    ''' </summary>
    Private Enum E_Col As Short

        Black

        LightGray

        LightBlue

        Red

        Yellow

        Green
    End Enum

End Class
End Namespace

' A grid that keeps the Enter key from moving to the next cell. On the grid named dgvData, Enter
' instead writes the text being edited in the dgvCValue column into that cell and raises CmdUpd so
' that the form can send the new value.
Namespace Project1
Public Class DataGridViewEx3
    Inherits DataGridView

    Private EditBuf As String

    '****************************************************************
    '*  [機能]  コンストラクタ
    '*  [戻値]  なし
    '****************************************************************
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Raised only after the edited text has been written into the dgvCValue cell of the current
    ''' row.
    ''' </summary>
    Public Event CmdUpd()

    '****************************************************************
    '*  [機能]  VK_Returnキー入力をさせない
    '*  [戻値]  なし
    '*  [備考]
    '****************************************************************
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' 何もせず
        If ((keyData And Keys.KeyCode) = Keys.Enter) Then
            Return False
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' The name check limits the commit to the dgvData grid. Other instances get the base
        ' handling for Enter.
        If ((keyData And Keys.KeyCode) = Keys.Enter) And Me.Name = "dgvData" Then
            If Me.RowCount <> 0 Then
                ' 編集中のテキストをセルにコピーして更新する
                If Me.CurrentCell.ColumnIndex = Me.Columns("dgvCValue").Index Then
                    If CurrentCell.ReadOnly = True Then
                    Else
                        Me.Rows(Me.CurrentRow.Index).Cells("dgvCValue").Value = EditingControl.Text
                        RaiseEvent CmdUpd()     'パラメータ更新イベントを実行
                    End If
                End If
            End If
            ' Returns False whether or not anything was committed, so the grid takes no further
            ' Enter action.
            Return False
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        ' Returning False here keeps the grid's own Enter handling, which moves to the next row,
        ' from running.
        If e.KeyCode = Keys.Enter Then
            Return False
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function

End Class
End Namespace

''' <summary>
''' Lets the user pick a definition by name from the .def files in the def folder next to the
''' application. Exec lists the file names without extensions, selects automatically when there is
''' exactly one, and otherwise shows itself modally. The chosen name goes to FrmMain.def_name, set
''' either by Exec or by CmdOK_Click.
''' </summary>
Public Class FrmType

    Public Function Exec() As Boolean
        Dim rtn_ret As Boolean = False
        List1.Items.Clear()

        Dim path As String = My.Application.Info.DirectoryPath & "\def\"
        Dim filename As String
        Dim extension As String = "*.def"

        Me.Font = AppFonts.MiddleFont(False)
        ' A missing def folder raises an exception here, and it is not caught in this method.
        For Each filename In IO.Directory.GetFiles(path, extension)
            filename = IO.Path.GetFileNameWithoutExtension(filename)
            List1.Items.Add(filename)
        Next

        ' With no files, the dialog is never shown and Exec returns False.
        If List1.Items.Count > 0 Then
            CmdOK.Enabled = True
            List1.SelectedIndex = 0
            ' With one file, it is stored and accepted without showing the dialog.
            If List1.Items.Count = 1 Then
                FrmMain.def_name = List1.SelectedItem.ToString
                rtn_ret = True
                Me.Close()
            Else
                ' Returns True only for an OK result. CmdOK_Click stores the name only while an
                ' item is selected.
                If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
                    rtn_ret = True
                End If
            End If

        End If

        Return rtn_ret
    End Function

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles CmdOK.Click
        If List1.SelectedIndex <> -1 Then
            FrmMain.def_name = List1.SelectedItem.ToString
        End If
    End Sub
End Class

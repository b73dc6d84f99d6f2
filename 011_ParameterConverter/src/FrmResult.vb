''' <summary>
''' Shows parameter definitions grouped by class. On load it lists each class from 0 to 15 that has
''' at least one entry in the shared definition file. Selecting a class clears the grid and passes
''' the class number to set_classification to refill DgvPara. Resizing keeps Panel1 docked at the
''' bottom and lets the grid fill the space above it.
''' </summary>
Public Class FrmResult
    Private Sub FrmResult_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CmbClass.Items.Clear()
        For i As Integer = 0 To 15
            If My.Application.m_a5_param_file.get_classification_para_nomax(i) <> -1 Then

                CmbClass.Items.Add(My.Resources.Header_Class & " " & i)
            End If
        Next
        ' An empty placeholder keeps SelectedIndex 0 valid, and its text fails the two-part check,
        ' so nothing is loaded.
        If CmbClass.Items.Count <= 0 Then
            CmbClass.Items.Add("")
        End If
        ' Setting the index raises SelectedIndexChanged, which fills the grid for the first class.
        CmbClass.SelectedIndex = 0
        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    Private Sub CmbClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbClass.SelectedIndexChanged
        DgvPara.RowCount = 0
        Dim txts As String() = Split(CmbClass.SelectedItem.ToString, " ")
        ' The item text must split into exactly two parts, so Header_Class must not contain a
        ' space.
        If txts.Length = 2 AndAlso IsNumeric(txts(1)) Then
            My.Application.m_a5_param_file.set_classification(CInt(txts(1)), Me.DgvPara)
        End If

    End Sub

    Private Sub FrmResult_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Grid height is the client height minus the grid top and the panel height, and its width
        ' leaves a 20-pixel margin.
        Me.DgvPara.Size = New Size(Me.ClientSize.Width - 20, (Me.ClientSize.Height - DgvPara.Location.Y) - Me.Panel1.Size.Height)
        Me.Panel1.Size = New Size(Me.ClientSize.Width, Me.Panel1.Size.Height)
        Me.Panel1.Location = New Point(Me.Panel1.Location.X, (Me.ClientSize.Height - Me.Panel1.Size.Height))
    End Sub
End Class

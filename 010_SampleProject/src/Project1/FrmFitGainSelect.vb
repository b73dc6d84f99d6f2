' Modal dialog that edits a level and two codes passed by reference, taking its limits and choice
' lists from GLB_FitGainStep1 entries 2 to 4. Exec fills the controls and shows the dialog, then
' writes the values back only on an OK result. SetComboData maps each incoming code to its list
' index and adds an entry when the code is absent.
Namespace Project1
Public Class FrmFitGainSelect
    
Public Overloads Sub Exec(ByRef level As Integer, ByRef rigidity As Integer, ByRef mode As Integer)

    Dim Ret As Integer

    nudStep1_Level.Maximum = GLB_FitGainStep1(2).max
    nudStep1_Level.Minimum = GLB_FitGainStep1(2).min
    ' The value must lie within the limits set just above, or NumericUpDown throws.
    nudStep1_Level.Value = level

    ' Combo is passed ByRef, so any added entry stays in the shared array that is bound below.
    Ret = SetComboData(GLB_FitGainStep1(3).Input, rigidity)
    cobStep1_Rigidity.DisplayMember = "Value"
    cobStep1_Rigidity.ValueMember = "Key"
    cobStep1_Rigidity.DataSource = GLB_FitGainStep1(3).Input
    cobStep1_Rigidity.SelectedIndex = Ret

    Ret = SetComboData(GLB_FitGainStep1(4).Input, mode)
    cobStep1_Mode.DisplayMember = "Value"
    cobStep1_Mode.ValueMember = "Key"
    cobStep1_Mode.DataSource = GLB_FitGainStep1(4).Input
    cobStep1_Mode.SelectedIndex = Ret

    Me.ShowDialog()

    If (Me.DialogResult = System.Windows.Forms.DialogResult.OK) Then

        level = nudStep1_Level.Value
        rigidity = cobStep1_Rigidity.SelectedValue
        mode = cobStep1_Mode.SelectedValue

    End If

End Sub

Private Function SetComboData(ByRef Combo As FitGainCombo(), ByVal def As Integer) As Integer
    Dim i As Integer
    Dim idx As Integer = -1
    Try
        For i = 0 To Combo.Length - 1
            ' There is no early exit, so with duplicate codes the last match wins.
            If (Combo(i).No = def) Then
                idx = i
            End If
        Next
        ' For example, three entries without def grow to four, and def gets index 3 with its
        ' number as its name.
        If (idx < 0) Then
            idx = Combo.Length
            ReDim Preserve Combo(idx)
            Combo(idx).No = def
            Combo(idx).Name = def.ToString
        End If
    Catch ex As System.NullReferenceException
        ' A list that is Nothing becomes a one-entry list holding def.
        ReDim Combo(0)
        Combo(0).No = def
        Combo(0).Name = def.ToString
        idx = 0
    End Try
    Return idx
End Function

    Private Sub FrmFitGainSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs) Handles CmdOK.Click, CmdCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace

Imports System
Imports System.Windows.Forms
Imports Xunit

' Block editor (item 19): the custom enable dialog's choice from its bound list, as the user picks it.
<Collection("drive")>
Public Class BlockDialogJobTests
    <Fact>
    Public Sub TheCustomEnableChoiceCommitsItsValue()
        LoadStrings()
        UseSeriesDefinition()
        Assert.True(CBool(App.Call("CsvFil", "CSV_GetBlockEditorData", "")))
        Using f As Form = CType(Activator.CreateInstance(App.Type("FrmBlockCSetIN")), Form)
            f.Show()
            Dim g As DataGridView = CType(f.Controls.Find("dgvCustom", True)(0), DataGridView)
            g.CurrentCell = g(2, 0)
            g.BeginEdit(True)
            CType(g.EditingControl, ComboBox).SelectedIndex = 1
            g.EndEdit()
            Assert.Equal(1, CInt(g(2, 0).Value))
            Assert.Equal("Enable", CStr(g(2, 0).FormattedValue))
        End Using
    End Sub
End Class

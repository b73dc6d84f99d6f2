' Lets the user edit one 16-bit custom setting as a set of bit fields, one grid row per field with
' a combo box for its value. On load it finds the stored value for the "CS" parameter and unpacks
' it into sBit as "0"/"1" strings, least significant bit first. It then fills the grid from the
' bit definition table, selecting each row's item by that field's current value. Picking an item
' rewrites that field's bits and repacks the whole array into lblCustom, and OK copies the label
' text to the global custom value.
Namespace Project1
Friend Class FrmGadjSelect
    Inherits System.Windows.Forms.Form
    Dim Loading As Boolean
    Dim Hyouji As Boolean
    Const m_CustomKind As String = "CS"
    ''' <summary>
    ''' One entry per bit, with index 0 as the least significant bit; sized at load from the last
    ''' bit definition.
    ''' </summary>
    Dim sBit() As String

#Region " カスタム "
    Private Sub FrmGadjSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Short
        Dim Assortment As Integer
        Dim No As Integer

        Loading = True
        Me.Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), Icon)
        Me.Font = AppFonts.MiddleFont(False)

        'FlexGrid の表示位置と大きさを設定
        With Me.Custom_List
            .ColumnCount = 3
            .RowCount = 1
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = Me.Custom_List.Width * 0.05
            .RowHeadersVisible = False
            .Columns(0).Name = GLB15.rm.GetString("FrmGadjSelect_FrmGadjSelect_bit").ToString
            .Columns(0).Width = Me.Custom_List.Width * 0.4
            .Columns(0).Visible = False
            .Columns(1).Name = GLB15.rm.GetString("FrmGadjSelect_FrmGadjSelect_Imi").ToString
            .Columns(1).Width = Me.Custom_List.Width * 0.4
            .Columns(1).ReadOnly = True
            .Columns(2).Name = GLB15.rm.GetString("FrmGadjSelect_FrmGadjSelect_Setting").ToString
            .Columns(2).Width = Me.Custom_List.Width * 0.53
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        '********************
        'カスタムのインデックス
        '********************
        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' If several entries have Kind "CS" the last one wins; if none match, Assortment and
            ' No stay 0.
            If GLB_RealtimeAutoTuningParameter(i).Kind = m_CustomKind Then
                Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                No = GLB_RealtimeAutoTuningParameter(i).No
            End If
        Next
        ' Sizes the array from the last definition, e.g. BitNo 12 with BitNumber 4 gives ReDim
        ' sBit(15), i.e. 16 bits. This assumes the last entry holds the highest bits.
        i = UBound(GLB_RealtimeAutoTuningCustomBitDef)
        ReDim sBit(GLB_RealtimeAutoTuningCustomBitDef(i).BitNo + GLB_RealtimeAutoTuningCustomBitDef(i).BitNumber - 1)


        '============================================
        Me.bit_data(GLB_user_data(Assortment, No))
        lblCustom.Text = cal_data()
        DispGrid()
        Loading = False
    End Sub

    '------------------------------
    ' cal_data()
    '    ２進数→１０進数へ変更
    '------------------------------
    Private Function cal_data() As Short
        Dim i As Short
        Dim bit As Short
        Dim data As Integer
        Dim column_no As Integer

        column_no = 1

        data = 0
        For i = LBound(sBit) To UBound(sBit)
            If (sBit(i) = "1") Then
                bit = 1
            Else
                bit = 0
            End If
            data = data + column_no * bit
            column_no = column_no * 2
        Next

        If (data >= 32768) Then
            data = data - 65536
        End If
        cal_data = data
    End Function

    '------------------------------
    ' cal_data_sub()
    '    ２進数→１０進数へ変更
    '------------------------------
    Private Function cal_data_sub(ByVal bitNo As Short, ByVal bitNumber As Short) As Short
        Dim i As Short
        Dim bit As Short
        Dim data As Integer
        Dim column_no As Integer
        Dim bitend As Short

        column_no = 1

        data = 0
        bitend = bitNo + bitNumber - 1
        For i = bitNo To bitend
            If (sBit(i) = "1") Then
                bit = 1
            Else
                bit = 0
            End If
            data = data + column_no * bit
            column_no = column_no * 2
        Next
        cal_data_sub = data
    End Function

    '------------------------------
    ' bit_data()
    '    １０進数→２進数へ変更
    '------------------------------
    Private Sub bit_data(ByRef No)
        Dim i As Short
        Dim iNo
        Dim bit As Integer

        If No < 0 Then
            iNo = 65536 + No
        Else
            iNo = No
        End If

        bit = 1
        For i = LBound(sBit) To UBound(sBit)
            If iNo And bit Then
                sBit(i) = "1"
            Else
                sBit(i) = "0"
            End If
            bit = bit * 2
        Next
    End Sub

    ''' <summary>
    ''' Writes the low bitNumber bits of No into sBit starting at bitNo and leaves the other bits
    ''' alone; e.g. No 2, bitNo 4, bitNumber 2 sets sBit(4)="0" and sBit(5)="1". Unlike bit_data, it
    ''' makes no adjustment for negative input.
    ''' </summary>
    Private Sub bit_data_sub(ByRef No As Object, ByVal bitNo As Short, ByVal bitNumber As Short)
        Dim i As Short
        Dim iNo
        Dim bit As Integer
        Dim bitend As Short

        iNo = No
        bit = 1
        bitend = bitNo + bitNumber - 1
        For i = bitNo To bitend
            If iNo And bit Then
                sBit(i) = "1"
            Else
                sBit(i) = "0"
            End If
            bit = bit * 2
        Next
    End Sub

    ''' <summary>
    ''' Builds one row per bit definition, keeping the hidden column 0 for the bit position and
    ''' giving each row its own combo cell with that field's items.
    ''' </summary>
    Private Sub DispGrid()
        Hyouji = True
        Me.Custom_List.ClearSelection()
        Me.Custom_List.Enabled = False
        Me.Custom_List.RowCount = UBound(GLB_RealtimeAutoTuningCustomBitDef) + 1
        For i As Integer = LBound(GLB_RealtimeAutoTuningCustomBitDef) To UBound(GLB_RealtimeAutoTuningCustomBitDef)
            Me.Custom_List.Rows(i).Cells(0).Value = GLB_RealtimeAutoTuningCustomBitDef(i).BitNo
            Me.Custom_List.Rows(i).Cells(1).Value = GLB_RealtimeAutoTuningCustomBitDef(i).Name
            Dim combocell = New DataGridViewComboBoxCell
            combocell.FlatStyle = FlatStyle.Flat
            Me.LoadCmb(combocell, GLB_RealtimeAutoTuningCustomBitDef(i).ComboItems)
            Me.Custom_List.Rows(i).Cells(2) = combocell
            If Me.Custom_List.Rows(i).Cells.Count > Me.Custom_List.ColumnCount Then Me.Custom_List.Rows(i).Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
            Me.Custom_List.Rows(i).Cells(2).ReadOnly = False
            ' If the field's value has no matching item (e.g. value 3 with only two items), the
            ' row shows the first item, the field's bits are reset to 0 and the label is
            ' recomputed. OK then returns a value that differs from the stored one.
            Dim idx As Integer = cal_data_sub(GLB_RealtimeAutoTuningCustomBitDef(i).BitNo, GLB_RealtimeAutoTuningCustomBitDef(i).BitNumber)
            If combocell.Items.Count > idx Then
                Me.Custom_List.Rows(i).Cells(2).Value = GLB_RealtimeAutoTuningCustomBitDef(i).ComboItems(idx)
            Else
                Me.Custom_List.Rows(i).Cells(2).Value = GLB_RealtimeAutoTuningCustomBitDef(i).ComboItems(0)
                bit_data_sub(0, GLB_RealtimeAutoTuningCustomBitDef(i).BitNo, GLB_RealtimeAutoTuningCustomBitDef(i).BitNumber)
                lblCustom.Text = cal_data()
            End If
        Next
        ' The grid height covers every row plus the header, and the buttons and form height are
        ' then placed below it.
        Me.Custom_List.Height = Me.Custom_List.Rows(0).Height * (Me.Custom_List.RowCount + 1) + 1 + 5
        Me.CmdOK.Top = Me.Custom_List.Top + Me.Custom_List.Height + 18
        Me.CmdCancel.Top = CmdOK.Top
        Me.Height = Me.CmdOK.Top + Me.CmdOK.Height + 47
        Me.Custom_List.BindingContext = BindingContext ' Mono: a binding context made when a combo cell starts editing ends that edit (as uty.UTY_BoundComboCells)
        Me.Custom_List.Enabled = True
        Hyouji = False
    End Sub

    ''' <summary>
    ''' Stops at the first empty string, so later items are never added. Item positions therefore
    ''' run 0, 1, 2… and match field values.
    ''' </summary>
    Private Sub LoadCmb(ByRef Cmb As Object, ByVal Item() As String)
        Dim i As Short
        For i = LBound(Item) To UBound(Item)
            If Item(i) = "" Then
                Exit For
            End If
            Cmb.Items.Add(Item(i))
        Next i
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Stores the label text, i.e. the signed decimal from cal_data, without recomputing it.
        GLB_RealtimeAutoTuningCustomValue = lblCustom.Text

        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private CustomListSettingComboBox As DataGridViewComboBoxEditingControl = Nothing
    ''' <summary>
    ''' The handler is attached each time a Setting combo editor appears and detached in
    ''' CellEndEdit, so a reused editing control does not pile up handlers. The column is recognised
    ''' by its localised header name.
    ''' </summary>
    Private Sub Custom_List_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles Custom_List.EditingControlShowing
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            If CType(sender, DataGridView).CurrentCell.OwningColumn.Name = GLB15.rm.GetString("FrmGadjSelect_FrmGadjSelect_Setting").ToString Then
                CustomListSettingComboBox = CType(e.Control, DataGridViewComboBoxEditingControl)
                AddHandler CustomListSettingComboBox.SelectedIndexChanged, AddressOf CustomListSettingComboBox_SelectedIndexChanged
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Custom_List.CellEndEdit
        If Not CustomListSettingComboBox Is Nothing Then
            RemoveHandler CustomListSettingComboBox.SelectedIndexChanged, AddressOf CustomListSettingComboBox_SelectedIndexChanged
            CustomListSettingComboBox = Nothing
        End If
    End Sub
    Private Sub CustomListSettingComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ComboBox As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
        Console.WriteLine(ComboBox.SelectedItem)
        ' The selected index is used directly as the field value, which holds because LoadCmb
        ' added the items in order.
        Me.UpdateBit(ComboBox.SelectedIndex)
        lblCustom.Text = cal_data()
    End Sub

    Private Sub UpdateBit(ByVal SelectedIndex As Integer)
        ' The current row index equals the bit definition index, because DispGrid fills rows in
        ' table order.
        Dim row As Integer = Custom_List.CurrentRow.Index
        bit_data_sub(SelectedIndex, GLB_RealtimeAutoTuningCustomBitDef(row).BitNo, GLB_RealtimeAutoTuningCustomBitDef(row).BitNumber)
    End Sub
#End Region

    ''' <summary>
    ''' Closes the form as if Cancel were pressed, so the global custom value is left unchanged.
    ''' </summary>
    Public Sub ConnectError()
        CmdCancel_Click(Me.CmdCancel, Nothing)
    End Sub

End Class
End Namespace

' Lets the user tick reference waveform sets for deletion. On load the grid gets a checkbox
' column, a name column and a hidden column holding each set's array index, and DispGrid lists
' only sets whose SokuteiNum is positive. OK clears each ticked set's count, channel validity and
' measurement requests in the global tables and returns GLB_OK = -1. Cancel returns 0, the same
' value set on load, so a close by any other route also reads as 0.
Namespace Project1
Partial Friend Class FrmGraphDelete

    Private Const STARTROWINDEX As Integer = 0
    Private Const STARTCOLINDEX As Integer = 1

    ''' <summary>
    ''' Number of listed reference sets, recounted by each DispGrid call.
    ''' </summary>
    Private PVT_DataCnt1 As Short
    Private oldListRowIndex As Integer = 0
    Private oldListColIndex As Integer = 1
    Private oldSelectRowIndex As Integer = 0
    Private oldSelectColIndex As Integer = 1
    Private notSelectstyle As New DataGridViewCellStyle
    Private normalStyle As New DataGridViewCellStyle
    ''' <summary>
    ''' Loading is set during the form load and Hyouji while DispGrid fills the grid.
    ''' </summary>
    Private Loading As Boolean
    Private Hyouji As Boolean

    Private Sub FrmGraphDelete_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
        Loading = True
        GLB_OK = 0

        With Ref_List
            .ColumnCount = 3
            ' Initial row count only; DispGrid replaces it with the number of non-empty reference
            ' sets.
            .RowCount = GLB_GrpMsrItmCount
            .EditMode = DataGridViewEditMode.EditOnEnter
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            ' Widths are fractions of the grid width, and the visible parts add up to 5% + 38% +
            ' 45% = 88%.
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = True

            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(0).Name = GLB15.rm.GetString("FrmGraphDelete_FrmGraphDelete_Delete").ToString()
            .Columns(0).Width = CInt(.Width * 0.38)
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(1).Name = GLB15.rm.GetString("FrmGraphDelete_FrmGraphDelete_Name").ToString()
            .Columns(1).Width = CInt(.Width * 0.45)
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(2).Name = GLB15.rm.GetString("FrmGraphDelete_FrmGraphDelete_Index").ToString()
            .Columns(2).Width = CInt(.Width * 0.28)
            ' Column 2 holds the GLB_WaveMCRef index that CmdOk_Click reads, so it stays hidden
            ' but must stay at index 2.
            .Columns(2).Visible = False

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False

            ' 削除列をチェックボックス列に置き換える
            Dim colName As String = GLB15.rm.GetString("FrmGraphDelete_FrmGraphDelete_Delete").ToString()
            ' The checkbox column is inserted at the text column's index and the text column is
            ' then removed, so the new column ends at index 0 and takes over the name; its width
            ' is set again after that.
            Dim chkColumn As New DataGridViewCheckBoxColumn
            chkColumn.DataPropertyName = colName
            .Columns.Insert(.Columns(colName).Index, chkColumn)
            .Columns.Remove(colName)
            chkColumn.Name = colName
            .Columns(colName).Width = CInt(.Width * 0.38)
            ' Only the tick column is edited; the names stay read-only.
            .Columns(colName).ReadOnly = False
            .Columns(1).ReadOnly = True
        End With

        With notSelectstyle
            .SelectionBackColor = Color.WhiteSmoke
            .SelectionForeColor = Color.Black
            .BackColor = Color.WhiteSmoke
            .ForeColor = Color.Black
        End With

        With normalStyle
            .SelectionBackColor = Color.Empty
            .SelectionForeColor = Color.Empty
            .BackColor = Color.Empty
            .ForeColor = Color.Empty
        End With

        ' The layout must be complete before DispGrid writes cells by column index.
        DispGrid()
        Loading = False
    End Sub

    ''' <summary>
    ''' 登録済みのRefデータを一覧に表示する。
    ''' </summary>
    Private Sub DispGrid()
        ' Resets the remembered cell positions and disables the grid while rows are rebuilt.
        Hyouji = True
        oldListRowIndex = 0
        oldListColIndex = 1
        oldSelectRowIndex = 0
        oldSelectColIndex = 1
        Ref_List.ClearSelection()
        Ref_List.Enabled = False
        Ref_List.RowCount = PVT_DataCnt1
        PVT_DataCnt1 = 0

        Dim i As Integer
        Dim row As Integer
        Dim lb As Integer
        Dim ub As Integer

        ' The first pass counts non-empty sets so RowCount is set before any cell is written.
        For i = LBound(GLB_WaveMCRef) To UBound(GLB_WaveMCRef)
            If GLB_WaveMCRef(i).SokuteiNum > 0 Then
                PVT_DataCnt1 = PVT_DataCnt1 + 1
            End If
        Next i
        Ref_List.RowCount = PVT_DataCnt1

        row = 0
        lb = LBound(GLB_WaveMCRef)
        ub = UBound(GLB_WaveMCRef)
        If PVT_DataCnt1 > 0 Then
            For i = lb To ub
                If GLB_WaveMCRef(i).SokuteiNum > 0 Then
                    ' Example: if only sets 0 and 2 hold data, two unticked rows show the Ref
                    ' label with 1 and 3, and their hidden indices are 0 and 2.
                    Ref_List.Rows(row).Cells(0).Value = 0
                    Ref_List.Rows(row).Cells(0).ReadOnly = False
                    Ref_List.Rows(row).Cells(1).Value = GLB15.rm.GetString("FrmGraphSelect_FrmGraph_Ref").ToString() & (i + 1)
                    Ref_List.Rows(row).Cells(2).Value = i
                    row = row + 1
                End If
            Next i
        End If
        Ref_List.Enabled = True
        Hyouji = False
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        For rowIdx As Integer = 0 To Ref_List.RowCount - 1
            ' Any non-zero cell value counts as ticked; hidden column 2 picks the reference set to
            ' clear.
            If Ref_List.Rows(rowIdx).Cells(0).Value <> 0 Then
                ' A zero SokuteiNum also keeps the set out of the next DispGrid listing.
                GLB_WaveMCRef(Ref_List.Rows(rowIdx).Cells(2).Value).SokuteiNum = 0
                ' Every channel of the set is marked invalid and every measurement request flag is
                ' cleared.
                For k As Short = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                    WGDATRef(Ref_List.Rows(rowIdx).Cells(2).Value, k).DataValid = False
                Next k
                For m As Short = LBound(GLB_WaveMCRef(Ref_List.Rows(rowIdx).Cells(2).Value).MesReq) To UBound(GLB_WaveMCRef(Ref_List.Rows(rowIdx).Cells(2).Value).MesReq)
                    GLB_WaveMCRef(Ref_List.Rows(rowIdx).Cells(2).Value).MesReq(m) = False
                Next m
            End If
        Next rowIdx
        ' -1 tells the caller that OK was pressed.
        GLB_OK = -1
        Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        GLB_OK = 0
        Close()
    End Sub

End Class
End Namespace

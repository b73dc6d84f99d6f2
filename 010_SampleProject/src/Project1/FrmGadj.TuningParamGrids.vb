' Builds the rows of the real-time auto-tuning parameter grids on the gain adjustment form.
' GetdvgParam first gathers parameter-table entries and command-format entries into
' GridDataFordvgParam, a two-dimensional store indexed by kind and by row within that kind, taking
' limits, steps and units from GLB_ParaMenu. It then rebuilds the grid on the selected Tabstrip1
' page: kinds 0 and 1 go to dvgParam_0, kinds 2 to 4 to dvgParam_1, kinds 5 to 8 to dvgParam_2,
' and kind 9 to dvgParam_3. A grid is rebuilt only while its command mode status reads 0;
' otherwise only the stored entries are refreshed, and the Scale each entry already holds is kept.
Imports System.IO.Ports

Imports Project1.GLB
Imports Project1.GLBDEF
Imports Project1.GLBEnum
Imports Project1.GLBDataType1
Imports Project1.GLBDataType2
Imports Project1.GLBDataType3
Imports Project1.FuncNum
Imports System.Text
Imports System.Management


Namespace Project1
Partial Class FrmGadj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in two phases: collect every entry into GridDataFordvgParam, then turn the entries of
    ''' the selected tab's grid into cells. The second phase reads rows by index, so it depends on
    ''' the row counts that the first phase sets.
    ''' </summary>
    Private Sub GetdvgParam()
        Dim paraAssort As Integer
        Dim paraNo As Integer
        ' Holds one running counter per m_DvgKind slot; each counter gives the row index of the
        ' next entry of that kind.
        Dim kindCount(UBound(m_DvgKind)) As Integer

        For kind As Integer = LBound(m_DvgKind) To UBound(m_DvgKind)
            kindCount(kind) = 0
        Next

        ' Holds one flag per grid: index 0 for dvgParam_0, 1 for dvgParam_1, 2 for dvgParam_2, 3
        ' for dvgParam_3. A flag is True when GetCmdModeStatus returns 0 for the matching CmdMode.
        ' A True flag lets the grid be resized and rebuilt; a False flag keeps the Scale already
        ' stored.
        Dim isInit(3) As Boolean
        For i As Integer = 0 To 3
            If GetCmdModeStatus(CmdMode(i)) = 0 Then
                isInit(i) = True
            Else
                isInit(i) = False
            End If
        Next

        ' Entries are grouped by matching each parameter's Kind against m_DvgKind. Within a kind,
        ' rows follow the order of GLB_RealtimeAutoTuningParameter.
        For paraIdx As Integer = LBound(Glb0.GLB_RealtimeAutoTuningParameter) To UBound(Glb0.GLB_RealtimeAutoTuningParameter)
            For kind As Integer = LBound(m_DvgKind) To UBound(m_DvgKind)
                ' Slot 1 is skipped here; its rows come from the command-format table in the
                ' second loop below.
                If kind <> 1 AndAlso Glb0.GLB_RealtimeAutoTuningParameter(paraIdx).Kind = m_DvgKind(kind) Then
                    paraAssort = Glb0.GLB_RealtimeAutoTuningParameter(paraIdx).Assortment
                    paraNo = Glb0.GLB_RealtimeAutoTuningParameter(paraIdx).No
                    kindCount(kind) += 1
                    Dim para As New GridPara
                    ' IndexNo is zero-based. For example, the third parameter of kind 5 gets
                    ' kindCount(5) = 3 and IndexNo 2, and is stored at GridDataFordvgParam(5, 2).
                    para.IndexNo = kindCount(kind) - 1
                    para.assortment = CStr(paraAssort)
                    para.no = CStr(paraNo)
                    para.Name = Glb0.GLB_RealtimeAutoTuningParameter(paraIdx).DispName
                    para.max_data = Glb0.GLB_ParaMenu(paraAssort, paraNo).max_data
                    para.min_data = Glb0.GLB_ParaMenu(paraAssort, paraNo).min_data
                    ' The shown value is the user's data when GLB_user_use is set for this
                    ' assortment and number; otherwise it is the menu default.
                    para.Value = CInt(Glb0.GLB_user_data(paraAssort, paraNo))
                    If Not Glb0.GLB_user_use(paraAssort, paraNo) Then
                        para.Value = Glb0.GLB_ParaMenu(paraAssort, paraNo).default_date
                    End If
                    para.Message = Glb0.GLB_ParaMenu(paraAssort, paraNo).Message
                    para.Attrib = Glb0.GLB_ParaMenu(paraAssort, paraNo).Attrib
                    para.Type = Glb0.GLB_ParaMenu(paraAssort, paraNo).Type
                    ' Combo parameters are shown as whole-number spinners that step by 1, with no
                    ' decimals, instead of as a list.
                    If Glb0.GLB_ParaMenu(paraAssort, paraNo).InputType = Glb0.Para_InputType.Combo Then
                        para.InputType = ParaInputType.Spin
                        para.IncreaseValue = CStr(1)
                        para.DecimalPlaces = CStr(0)
                    Else
                        para.InputType = Glb0.GLB_ParaMenu(paraAssort, paraNo).InputType
                        para.IncreaseValue = Glb0.GLB_ParaMenu(paraAssort, paraNo).IncreaseValue
                        para.DecimalPlaces = Glb0.GLB_ParaMenu(paraAssort, paraNo).DecimalPlaces
                    End If
                    para.Unit = Glb0.GLB_ParaMenu(paraAssort, paraNo).Unit
                    ' Each case checks the flag of the grid that shows that kind. When the flag is
                    ' False, the new entry takes the Scale of the entry it replaces, so an earlier
                    ' scale is not lost.
                    Select Case kind
                        Case 0
                            If Not isInit(0) Then
                                para.Scale = GridDataFordvgParam(kind, kindCount(kind) - 1).Scale
                            Else
                                ' This assignment runs once per kind-0 entry, so it ends equal to
                                ' the total number of kind-0 entries.
                                dvgParam_0.RowCount = kindCount(kind)
                            End If
                        ' Kinds 2, 3 and 4 share dvgParam_1, so that grid only grows. It ends with
                        ' as many rows as the largest of the three kinds. The count is not the
                        ' sum, because each kind fills its own column of the same rows.
                        Case 2, 3, 4
                            If Not isInit(1) Then
                                para.Scale = GridDataFordvgParam(kind, kindCount(kind) - 1).Scale
                            ElseIf dvgParam_1.RowCount < kindCount(kind) Then
                                dvgParam_1.RowCount = kindCount(kind)
                            End If
                        ' Kinds 5 to 8 share dvgParam_2 in the same way, and that grid takes the
                        ' largest count among them.
                        Case 5, 6, 7, 8
                            If Not isInit(2) Then
                                para.Scale = GridDataFordvgParam(kind, kindCount(kind) - 1).Scale
                            ElseIf dvgParam_2.RowCount < kindCount(kind) Then
                                dvgParam_2.RowCount = kindCount(kind)
                            End If
                        Case 9
                            If Not isInit(3) Then
                                para.Scale = GridDataFordvgParam(kind, kindCount(kind) - 1).Scale
                            Else
                                dvgParam_3.RowCount = kindCount(kind)
                            End If
                    End Select
                    ' Writing the entry here replaces any entry left at the same position by an
                    ' earlier call.
                    GridDataFordvgParam(kind, kindCount(kind) - 1) = para
                End If
            Next
        Next

        ' Slot 1 was skipped above, so its counter is still 0 here. The counter restarts for the
        ' command-format rows.
        kindCount(1) = 0
        For cmdIdx As Integer = LBound(Glb0.GLB_RealtimeAutoTuningCommandFormat) To UBound(Glb0.GLB_RealtimeAutoTuningCommandFormat)
            Dim cmdKind As Integer = 1
            ' Only command-format entries whose Kind equals m_CmdFormatKind(1) are used; all of
            ' them go into slot 1.
            If Glb0.GLB_RealtimeAutoTuningCommandFormat(cmdIdx).Kind = m_CmdFormatKind(cmdKind) Then
                kindCount(cmdKind) += 1
                Dim cmdPara As New GridPara
                cmdPara.IndexNo = kindCount(cmdKind) - 1
                ' Assortment and number are set to -1 because these rows are not looked up in
                ' GLB_ParaMenu. They carry their own format, scale and unit.
                cmdPara.assortment = CStr(-1)
                cmdPara.no = CStr(-1)
                cmdPara.InputType = ParaInputType.Text
                cmdPara.Name = Glb0.GLB_RealtimeAutoTuningCommandFormat(cmdIdx).DispName
                ' GLB_autotune_data is read with the same index as the command-format table, so
                ' the two arrays must stay aligned entry by entry.
                cmdPara.Value = Glb0.GLB_autotune_data(cmdIdx)
                cmdPara.Format = Glb0.GLB_RealtimeAutoTuningCommandFormat(cmdIdx).Format
                cmdPara.Scale = Glb0.GLB_RealtimeAutoTuningCommandFormat(cmdIdx).Scale
                cmdPara.Unit = Glb0.GLB_RealtimeAutoTuningCommandFormat(cmdIdx).Unit
                ' Slot 1 is shown in dvgParam_0, so its Scale follows flag 0, the same flag that
                ' governs kind 0.
                If Not isInit(0) Then
                    cmdPara.Scale = GridDataFordvgParam(1, kindCount(cmdKind) - 1).Scale
                End If
                GridDataFordvgParam(1, kindCount(cmdKind) - 1) = cmdPara
            End If
        Next

        ' Only the grid or grids on the selected page are rebuilt; grids on other pages keep their
        ' cells until this runs again with their page selected.
        If Tabstrip1.SelectedIndex = 0 Then
            If isInit(0) Then
                With dvgParam_0
                    ' The grid is disabled while its cells are replaced and re-enabled once every
                    ' row is filled.
                    .Enabled = False
                    For row As Integer = 0 To .RowCount - 1
                        .Rows(row).Cells(0).Value = GridDataFordvgParam(0, row).Name
                        ' Column 0 of the stored data is kind 0 and column 1 is the command-format
                        ' slot. m_DvgKindColumnNo maps each kind to its grid column.
                        For col As Integer = 0 To 1
                            ' Spin entries get a numeric up-down cell. Text entries, such as the
                            ' command-format rows, get a formatted string.
                            If GridDataFordvgParam(col, row).InputType = ParaInputType.Spin Then
                                Dim numCell As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                                Dim fmt As String = "#0"
                                ' Scale is reset to 1 and then worked out again from IncreaseValue
                                ' below. The result is written back into GridDataFordvgParam,
                                ' replacing whatever Scale the first phase stored.
                                GridDataFordvgParam(col, row).Scale = 1
                                ' A numeric DecimalPlaces wins. For "3", the format "#0." is
                                ' padded with zeros to 6 characters, giving "#0.000" and 3
                                ' decimals.
                                If IsNumeric(GridDataFordvgParam(col, row).DecimalPlaces) Then
                                    numCell.DecimalPlaces = CInt(GridDataFordvgParam(col, row).DecimalPlaces)
                                    fmt &= "."
                                    fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                                ElseIf InStr(GridDataFordvgParam(col, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                    numCell.DecimalPlaces = GridDataFordvgParam(col, row).IncreaseValue.Length - InStr(GridDataFordvgParam(col, row).IncreaseValue, GLB15.DecimalSeparator)
                                    fmt &= "."
                                    fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                                Else
                                    numCell.DecimalPlaces = 0
                                End If
                                ' Scale becomes the numeric step when IncreaseValue has one, for
                                ' example 0.05; otherwise it stays 1. The same Scale is then
                                ' passed to GetScalingValue for the minimum, the maximum and the
                                ' value, so all three share one scaling.
                                If InStr(GridDataFordvgParam(col, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                    GridDataFordvgParam(col, row).Scale = CDbl(GridDataFordvgParam(col, row).IncreaseValue)
                                ElseIf IsNumeric(GridDataFordvgParam(col, row).IncreaseValue) Then
                                    GridDataFordvgParam(col, row).Scale = CDbl(GridDataFordvgParam(col, row).IncreaseValue)
                                Else
                                    GridDataFordvgParam(col, row).Scale = 1
                                End If
                                numCell.Style.Format = fmt
                                ' A step that is not numeric falls back to an increment of 1.
                                If IsNumeric(GridDataFordvgParam(col, row).IncreaseValue) Then
                                    numCell.Increment = CDbl(GridDataFordvgParam(col, row).IncreaseValue)
                                Else
                                    numCell.Increment = 1
                                End If
                                ' When min_data is not numeric, the lower limit falls back to the
                                ' smallest Integer value. The upper limit below falls back to the
                                ' largest Integer value in the same way.
                                Dim minVal As Integer = IIf(IsNumeric(GridDataFordvgParam(col, row).min_data), GridDataFordvgParam(col, row).min_data, -2147483648)
                                If minVal < -2147483648 Then
                                    minVal = -2147483648
                                End If
                                numCell.Minimum = GetScalingValue(minVal, GridDataFordvgParam(col, row).Scale)
                                Dim maxVal As Integer = IIf(IsNumeric(GridDataFordvgParam(col, row).max_data), GridDataFordvgParam(col, row).max_data, 2147483647)
                                If maxVal > 2147483647 Then
                                    maxVal = 2147483647
                                End If
                                numCell.Maximum = GetScalingValue(maxVal, GridDataFordvgParam(col, row).Scale)
                                ' The plain cell is replaced by the up-down cell first. ReadOnly,
                                ' the value and the alignment are then set on the new cell,
                                ' because settings made on the old cell would be discarded with
                                ' it.
                                .Rows(row).Cells(m_DvgKindColumnNo(col)) = numCell
                                .Rows(row).Cells(m_DvgKindColumnNo(col)).ReadOnly = False
                                .Rows(row).Cells(m_DvgKindColumnNo(col)).Value = GetScalingValue(GridDataFordvgParam(col, row).Value, GridDataFordvgParam(col, row).Scale)
                                .Rows(row).Cells(m_DvgKindColumnNo(col)).Style.Alignment = DataGridViewContentAlignment.TopRight
                            ElseIf GridDataFordvgParam(col, row).InputType = ParaInputType.Text Then
                                ' Text entries are scaled with their own Scale and then formatted
                                ' with the entry's Format pattern through the Visual Basic Format
                                ' function.
                                .Rows(row).Cells(m_DvgKindColumnNo(col)).Value = Format(GetScalingValue(GridDataFordvgParam(col, row).Value, GridDataFordvgParam(col, row).Scale), GridDataFordvgParam(col, row).Format)
                            End If
                            ' Column 3 shows the unit of the kind-0 parameter on this row, or
                            ' "---" when the unit is blank.
                            If col = 0 Then
                                If GridDataFordvgParam(col, row).Unit.Trim() = "" Then
                                    .Rows(row).Cells(3).Value = StrDup(3, "-")
                                Else
                                    .Rows(row).Cells(3).Value = GridDataFordvgParam(col, row).Unit
                                End If
                            End If
                        Next
                        ' The whole row is marked read-only after its cells were set, which comes
                        ' after the per-cell ReadOnly = False above.
                        .Rows(row).ReadOnly = True
                    Next
                    .Enabled = True
                End With
            End If
        ElseIf Tabstrip1.SelectedIndex = 1 Then
            ' The second page holds two grids, so each is rebuilt under its own flag: dvgParam_1
            ' under flag 1 and dvgParam_2 under flag 2.
            If isInit(1) Then
                With dvgParam_1
                    .Enabled = False
                    For row As Integer = 0 To .RowCount - 1
                        ' Only the first five rows get a caption from the resource keys
                        ' "FrmGadj_dvgParam_No1" to "No5"; any further rows get an empty caption.
                        If row <= 4 Then
                            .Rows(row).Cells(0).Value = GLB15.rm.GetString("FrmGadj_dvgParam_No" & (row + 1)).ToString()
                        Else
                            .Rows(row).Cells(0).Value = ""
                        End If
                        ' Columns 1 and 2 become button cells. They are given the same colours
                        ' when selected as when not selected, so selecting them does not change
                        ' how they look.
                        Dim btnCell1 As New DataGridViewButtonCell
                        .Rows(row).Cells(1) = btnCell1
                        Dim btnCell2 As New DataGridViewButtonCell
                        .Rows(row).Cells(2) = btnCell2
                        For col As Integer = 1 To 2
                            .Rows(row).Cells(col).Style.ForeColor = Color.Black
                            .Rows(row).Cells(col).Style.BackColor = Color.LightGray
                            .Rows(row).Cells(col).Style.SelectionForeColor = Color.Black
                            .Rows(row).Cells(col).Style.SelectionBackColor = Color.LightGray
                        Next
                        ' Each of kinds 2 to 4 fills its own column of the same row. The scale,
                        ' format, increment and limits are worked out exactly as on the first
                        ' page.
                        For kind As Integer = 2 To 4
                            Dim numCell As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                            Dim fmt As String = "#0"
                            GridDataFordvgParam(kind, row).Scale = 1
                            If IsNumeric(GridDataFordvgParam(kind, row).DecimalPlaces) Then
                                numCell.DecimalPlaces = CInt(GridDataFordvgParam(kind, row).DecimalPlaces)
                                fmt &= "."
                                fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                            ElseIf InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                numCell.DecimalPlaces = GridDataFordvgParam(kind, row).IncreaseValue.Length - InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator)
                                fmt &= "."
                                fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                            Else
                                numCell.DecimalPlaces = 0
                            End If
                            If InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                GridDataFordvgParam(kind, row).Scale = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            ElseIf IsNumeric(GridDataFordvgParam(kind, row).IncreaseValue) Then
                                GridDataFordvgParam(kind, row).Scale = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            Else
                                GridDataFordvgParam(kind, row).Scale = 1
                            End If
                            numCell.Style.Format = fmt
                            If IsNumeric(GridDataFordvgParam(kind, row).IncreaseValue) Then
                                numCell.Increment = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            Else
                                numCell.Increment = 1
                            End If
                            Dim minVal As Integer = IIf(IsNumeric(GridDataFordvgParam(kind, row).min_data), GridDataFordvgParam(kind, row).min_data, -2147483648)
                            If minVal < -2147483648 Then
                                minVal = -2147483648
                            End If
                            numCell.Minimum = GetScalingValue(minVal, GridDataFordvgParam(kind, row).Scale)
                            Dim maxVal As Integer = IIf(IsNumeric(GridDataFordvgParam(kind, row).max_data), GridDataFordvgParam(kind, row).max_data, 2147483647)
                            If maxVal > 2147483647 Then
                                maxVal = 2147483647
                            End If
                            numCell.Maximum = GetScalingValue(maxVal, GridDataFordvgParam(kind, row).Scale)
                            ' Each kind's column gets its own up-down cell, whose limits and value
                            ' use the Scale just stored for that kind and row.
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)) = numCell
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).ReadOnly = False
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).Value = GetScalingValue(GridDataFordvgParam(kind, row).Value, GridDataFordvgParam(kind, row).Scale)
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).Style.Alignment = DataGridViewContentAlignment.TopRight
                        Next
                    Next
                    .Enabled = True
                End With
            End If
            If isInit(2) Then
                With dvgParam_2
                    .Enabled = False
                    For row As Integer = 0 To .RowCount - 1
                        ' In dvgParam_2 only the first four rows get a caption, from the keys
                        ' "No1" to "No4".
                        If row <= 3 Then
                            .Rows(row).Cells(0).Value = GLB15.rm.GetString("FrmGadj_dvgParam_No" & (row + 1)).ToString()
                        Else
                            .Rows(row).Cells(0).Value = ""
                        End If
                        Dim btnCell1 As New DataGridViewButtonCell
                        .Rows(row).Cells(1) = btnCell1
                        Dim btnCell2 As New DataGridViewButtonCell
                        .Rows(row).Cells(2) = btnCell2
                        For col As Integer = 1 To 2
                            .Rows(row).Cells(col).Style.ForeColor = Color.Black
                            .Rows(row).Cells(col).Style.BackColor = Color.LightGray
                            .Rows(row).Cells(col).Style.SelectionForeColor = Color.Black
                            .Rows(row).Cells(col).Style.SelectionBackColor = Color.LightGray
                        Next
                        ' Kinds 5 to 8 each fill their own column, with the same scale and limit
                        ' rules as above.
                        For kind As Integer = 5 To 8
                            Dim numCell As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                            Dim fmt As String = "#0"
                            GridDataFordvgParam(kind, row).Scale = 1
                            If IsNumeric(GridDataFordvgParam(kind, row).DecimalPlaces) Then
                                numCell.DecimalPlaces = CInt(GridDataFordvgParam(kind, row).DecimalPlaces)
                                fmt &= "."
                                fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                            ElseIf InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                numCell.DecimalPlaces = GridDataFordvgParam(kind, row).IncreaseValue.Length - InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator)
                                fmt &= "."
                                fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                            Else
                                numCell.DecimalPlaces = 0
                            End If
                            If InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                GridDataFordvgParam(kind, row).Scale = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            ElseIf IsNumeric(GridDataFordvgParam(kind, row).IncreaseValue) Then
                                GridDataFordvgParam(kind, row).Scale = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            Else
                                GridDataFordvgParam(kind, row).Scale = 1
                            End If
                            numCell.Style.Format = fmt
                            If IsNumeric(GridDataFordvgParam(kind, row).IncreaseValue) Then
                                numCell.Increment = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            Else
                                numCell.Increment = 1
                            End If
                            Dim minVal As Integer = IIf(IsNumeric(GridDataFordvgParam(kind, row).min_data), GridDataFordvgParam(kind, row).min_data, -2147483648)
                            If minVal < -2147483648 Then
                                minVal = -2147483648
                            End If
                            numCell.Minimum = GetScalingValue(minVal, GridDataFordvgParam(kind, row).Scale)
                            Dim maxVal As Integer = IIf(IsNumeric(GridDataFordvgParam(kind, row).max_data), GridDataFordvgParam(kind, row).max_data, 2147483647)
                            If maxVal > 2147483647 Then
                                maxVal = 2147483647
                            End If
                            numCell.Maximum = GetScalingValue(maxVal, GridDataFordvgParam(kind, row).Scale)
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)) = numCell
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).ReadOnly = False
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).Value = GetScalingValue(GridDataFordvgParam(kind, row).Value, GridDataFordvgParam(kind, row).Scale)
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).Style.Alignment = DataGridViewContentAlignment.TopRight
                        Next
                    Next
                    .Enabled = True
                End With
            End If
        ElseIf Tabstrip1.SelectedIndex = 2 Then
            ' The third page shows kind 9 alone, one parameter per row, with the parameter's
            ' display name in column 0.
            If isInit(3) Then
                With dvgParam_3
                    .Enabled = False
                    For row As Integer = 0 To .RowCount - 1
                        .Rows(row).Cells(0).Value = GridDataFordvgParam(9, row).Name
                        ' The loop covers kind 9 only and applies the same cell setup as the other
                        ' pages.
                        For kind As Integer = 9 To 9
                            Dim numCell As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                            Dim fmt As String = "#0"
                            GridDataFordvgParam(kind, row).Scale = 1
                            If IsNumeric(GridDataFordvgParam(kind, row).DecimalPlaces) Then
                                numCell.DecimalPlaces = CInt(GridDataFordvgParam(kind, row).DecimalPlaces)
                                fmt &= "."
                                fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                            ElseIf InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                numCell.DecimalPlaces = GridDataFordvgParam(kind, row).IncreaseValue.Length - InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator)
                                fmt &= "."
                                fmt = fmt.PadRight(numCell.DecimalPlaces + 3, "0"c)
                            Else
                                numCell.DecimalPlaces = 0
                            End If
                            If InStr(GridDataFordvgParam(kind, row).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                GridDataFordvgParam(kind, row).Scale = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            ElseIf IsNumeric(GridDataFordvgParam(kind, row).IncreaseValue) Then
                                GridDataFordvgParam(kind, row).Scale = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            Else
                                GridDataFordvgParam(kind, row).Scale = 1
                            End If
                            numCell.Style.Format = fmt
                            If IsNumeric(GridDataFordvgParam(kind, row).IncreaseValue) Then
                                numCell.Increment = CDbl(GridDataFordvgParam(kind, row).IncreaseValue)
                            Else
                                numCell.Increment = 1
                            End If
                            Dim minVal As Integer = IIf(IsNumeric(GridDataFordvgParam(kind, row).min_data), GridDataFordvgParam(kind, row).min_data, -2147483648)
                            If minVal < -2147483648 Then
                                minVal = -2147483648
                            End If
                            numCell.Minimum = GetScalingValue(minVal, GridDataFordvgParam(kind, row).Scale)
                            Dim maxVal As Integer = IIf(IsNumeric(GridDataFordvgParam(kind, row).max_data), GridDataFordvgParam(kind, row).max_data, 2147483647)
                            If maxVal > 2147483647 Then
                                maxVal = 2147483647
                            End If
                            numCell.Maximum = GetScalingValue(maxVal, GridDataFordvgParam(kind, row).Scale)
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)) = numCell
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).ReadOnly = False
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).Value = GetScalingValue(GridDataFordvgParam(kind, row).Value, GridDataFordvgParam(kind, row).Scale)
                            .Rows(row).Cells(m_DvgKindColumnNo(kind)).Style.Alignment = DataGridViewContentAlignment.TopRight
                            ' In this grid the unit goes in column 2, not column 3 as in
                            ' dvgParam_0, and "---" is shown when the unit is blank.
                            If kind = 9 Then
                                If GridDataFordvgParam(kind, row).Unit.Trim() = "" Then
                                    .Rows(row).Cells(2).Value = StrDup(3, "-")
                                Else
                                    .Rows(row).Cells(2).Value = GridDataFordvgParam(kind, row).Unit
                                End If
                            End If
                        Next
                    Next
                    .Enabled = True
                End With
            End If
        End If
    End Sub
End Class
End Namespace

' Builds this form's parameter grid from the shared gain-tuning parameter list and later sends the
' grid's values back. GetGridData copies each listed parameter's range, value, attribute and input
' choices from the global menu and user tables into the GridData array. Along the way it rewrites
' some GLB_ParaMenu entries. It then fills one grid row for each entry that is not hidden,
' level-restricted or filtered out by the extract checkbox, and picks a read-only text cell, a
' numeric up-down cell or a combo cell for the value. Send walks the rows afterwards, telling spin
' rows from combo rows by whether the scale column holds a number, and hands each value with
' GridPoolData to CngPmtVal.
Imports Project1.Glb0
Imports Project1.FrmGadj

Namespace Project1
Partial Friend Class FrmGadj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds GridData and the grid rows from GLB_GainTuningParameter. p_SelectRow is a grid row
    ''' index, not a GridData index, and decides which row's raw value lands in GridPoolData; -1
    ''' means the first shown row. The result is always False, so callers get nothing from it.
    ''' </summary>
    Private Function GetGridData(Optional ByVal p_SelectRow As Integer = -1) As Boolean
        ' Stays -1 when the parameter list is empty, in which case the whole fill is skipped and
        ' the grid is left disabled.
        Dim RowsStartIndex As Integer = -1
        ' The fill writes the extract cells: the handler that takes the user's ticks is off meanwhile.
        RemoveHandler dvgData.CellValueChanged, AddressOf dvgData_CellValueChanged
        '
        dvgData.EditMode = DataGridViewEditMode.EditOnEnter
        ' Disabled during the fill and turned back on only once there is data to show.
        dvgData.Enabled = False
        '
        If GLB_GainTuningParameter.Length > 0 Then
            ' GridData's first entry and the grid's first row both use this index.
            RowsStartIndex = 0
            '
            dvgData.RowCount = 1
            ' Leaves one blank placeholder row so the grid has a row to select before the real row
            ' count is set further down.
            dvgData.Rows(RowsStartIndex).Cells("dvgCExtract").Value = False
            dvgData.Rows(RowsStartIndex).Cells("dvgCAssortment").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCNo").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCName").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCMin_Max").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCMax").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCKigou").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCMin").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCUnit").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCIndexNo").Value = ""
            dvgData.Rows(RowsStartIndex).Cells("dvgCScale").Value = ""
            ' Select the placeholder row first; the real rows replace it once RowCount is set.
            dvgData.Rows(0).Selected = True
            '
            ReDim GridData(0 To GLB_GainTuningParameter.Length - 1)
            ' GridData gets one entry per listed parameter, in list order, whether or not it ends
            ' up shown.
            Dim l_tmpNo As Integer
            Dim l_tmpAssortment As Integer
            '
            For m As Integer = 0 To GLB_GainTuningParameter.Length - 1
                ' Each parameter is keyed by its (assortment, no) pair, which indexes both
                ' GLB_ParaMenu and the user tables. IndexNo keeps the list position m, so it still
                ' identifies the entry after hidden rows are skipped.
                l_tmpAssortment = GLB_GainTuningParameter(m).Assortment
                l_tmpNo = GLB_GainTuningParameter(m).No
                '
                GridData(m).IndexNo = m
                GridData(m).assortment = l_tmpAssortment
                GridData(m).no = l_tmpNo
                GridData(m).Name = GLB_GainTuningParameter(m).Name
                ' Range and message come from the menu; the current value comes from
                ' GLB_user_data.
                GridData(m).max_data = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).max_data
                GridData(m).min_data = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).min_data
                GridData(m).Value = GLB_user_data(l_tmpAssortment, l_tmpNo)
                GridData(m).Message = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Message
                '
                '隠蔽処理 PMT_Type
                If GLB_user_use(l_tmpAssortment, l_tmpNo) = False Then
                    ' An Attrib of -1 marks a parameter the user may not use; both grid loops skip
                    ' such entries. Its shared menu entry is also forced to a plain integer spin
                    ' with step 1 and no decimals.
                    GridData(m).Attrib = -1
                    GLB_ParaMenu(l_tmpAssortment, l_tmpNo).InputType = Para_InputType.Spin
                    GLB_ParaMenu(l_tmpAssortment, l_tmpNo).IncreaseValue = CStr(1)
                    GLB_ParaMenu(l_tmpAssortment, l_tmpNo).DecimalPlaces = CStr(0)
                Else
                    ' Parameters with attribute 128 get their own attribute code, with 8 added for
                    ' assortments 16 and above. ChkAttrib(.Attrib, 8) is tested later to hide rows
                    ' from users below level 2.
                    If PMT_ChkAtr(l_tmpAssortment, l_tmpNo, 128) Then
                        GridData(m).Attrib = &H8000S
                        If l_tmpAssortment >= 16 Then GridData(m).Attrib += 8

                        ' These parameters take the full Integer range, which is also written back
                        ' into the shared menu entry along with the new attribute and a step-1,
                        ' zero-decimal spin input.
                        GridData(m).max_data = Integer.MaxValue
                        GridData(m).min_data = Integer.MinValue
                        GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Attrib = GridData(m).Attrib
                        GLB_ParaMenu(l_tmpAssortment, l_tmpNo).max_data = GridData(m).max_data
                        GLB_ParaMenu(l_tmpAssortment, l_tmpNo).min_data = GridData(m).min_data
                        GLB_ParaMenu(l_tmpAssortment, l_tmpNo).InputType = Para_InputType.Spin
                        GLB_ParaMenu(l_tmpAssortment, l_tmpNo).IncreaseValue = CStr(1)
                        GLB_ParaMenu(l_tmpAssortment, l_tmpNo).DecimalPlaces = CStr(0)
                    Else
                        ' Any other usable parameter keeps the menu's attribute unchanged.
                        GridData(m).Attrib = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Attrib
                    End If
                End If
                GridData(m).Type = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Type
                ' A combo is kept only when its choices line up exactly with the value range; any
                ' other case falls back to a spin.
                If GLB_ParaMenu(l_tmpAssortment, l_tmpNo).InputType = Para_InputType.Combo Then
                    Dim ChkL As Long
                    '
                    ChkL = CLng(GLB_ParaMenu(l_tmpAssortment, l_tmpNo).max_data) - CLng(GLB_ParaMenu(l_tmpAssortment, l_tmpNo).min_data)
                    ' The span max - min is computed in Long so a full Integer range cannot
                    ' overflow. A span outside Integer range cannot match a choice list, so the
                    ' parameter becomes a spin.
                    If ChkL > Integer.MaxValue Or ChkL < Integer.MinValue Then
                        GridData(m).InputType = ParaInputType.Spin
                        GridData(m).IncreaseValue = CStr(1)
                        GridData(m).DecimalPlaces = CStr(0)
                    Else
                        Dim ChkInt As Integer

                        ChkInt = CInt(ChkL)
                        ' Example: min 0 and max 3 need Input to run 0..3, which is four texts,
                        ' and the user value must lie in 0..3. Only then does the row stay a
                        ' combo, so that Value - min_data is a valid choice index.
                        If UBound(GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Input) = ChkInt _
                                And GLB_user_data(l_tmpAssortment, l_tmpNo) >= GLB_ParaMenu(l_tmpAssortment, l_tmpNo).min_data _
                                And GLB_user_data(l_tmpAssortment, l_tmpNo) <= GLB_ParaMenu(l_tmpAssortment, l_tmpNo).max_data Then
                            GridData(m).InputType = ParaInputType.Combo
                        Else
                            GridData(m).InputType = ParaInputType.Spin
                            GridData(m).IncreaseValue = CStr(1)
                            GridData(m).DecimalPlaces = CStr(0)
                        End If
                    End If
                Else
                    ' Non-combo menu types are carried over by cast between the two input-type
                    ' enumerations.
                    GridData(m).InputType = CType(GLB_ParaMenu(l_tmpAssortment, l_tmpNo).InputType, ParaInputType)
                End If
                ' For spin rows the step and decimals here come from the menu entry, so they
                ' replace the 1 and 0 set just above.
                If GridData(m).InputType = ParaInputType.Spin Then
                    GridData(m).IncreaseValue = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).IncreaseValue
                    GridData(m).DecimalPlaces = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).DecimalPlaces
                    GridData(m).Unit = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Unit
                    ' Spin rows carry a single empty choice so Input is never left unallocated.
                    ReDim GridData(m).Input(0 To 0)
                    GridData(m).Input(0) = ""
                Else
                    ' Combo rows copy every choice text, keeping the same indexes as the menu
                    ' entry.
                    ReDim GridData(m).Input(0 To UBound(GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Input))
                    '
                    For k As Integer = 0 To UBound(GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Input)
                        GridData(m).Input(k) = GLB_ParaMenu(l_tmpAssortment, l_tmpNo).Input(k)
                    Next
                End If
                ' Extract is True only when this (assortment, no) pair appears in m_Extract_Para.
                GridData(m).Extract = False
                For l As Integer = 0 To m_Extract_Para.Count - 1
                    If l_tmpAssortment = m_Extract_Para(l).Assortment And l_tmpNo = m_Extract_Para(l).No Then
                        GridData(m).Extract = True
                        ' The first match is enough.
                        Exit For    '2015/11/05
                    End If
                Next
            Next

            ' The grid is filled unless every listed field of the first entry is Nothing.
            If Not (IsNothing(GridData(RowsStartIndex).assortment) And IsNothing(GridData(RowsStartIndex).no) And _
                    IsNothing(GridData(RowsStartIndex).Name) And IsNothing(GridData(RowsStartIndex).max_data) And _
                    IsNothing(GridData(RowsStartIndex).min_data) And IsNothing(GridData(RowsStartIndex).Value) And _
                    IsNothing(GridData(RowsStartIndex).IndexNo)) Then
                '
                dvgData.Enabled = True
                Dim Width As Integer
                Width = 0
                '
                Dim Row As Integer
                ' Counts the rows to show by starting from all entries and removing the same three
                ' cases the fill loop skips. Example: 10 entries, 2 hidden and 1 level-restricted
                ' at user level 1 leave 7 rows. This loop and the fill loop must apply the same
                ' filters, or Idx will run past RowCount or leave blank rows.
                Row = GridData.Length
                '
                For i As Integer = 0 To GridData.Length - 1
                    With GridData(i)
                        ' The hidden check comes first, so a hidden entry is subtracted only once
                        ' even if it also fails another test.
                        If .Attrib = -1 Then
                            Row = Row - 1
                        ElseIf ChkAttrib(.Attrib, 8) = True AndAlso GLB_UserLevel < 2 Then
                            Row = Row - 1
                        ElseIf cbxExtract.Checked AndAlso .Extract = False Then
                            Row = Row - 1
                        End If
                    End With
                Next


                '
                Dim cellStyle0 As New System.Windows.Forms.DataGridViewCellStyle

                ' Header cells use control colours, with selection colours equal to the normal
                ' ones, so a header never looks selected.
                cellStyle0.Alignment = DataGridViewContentAlignment.MiddleCenter
                cellStyle0.BackColor = System.Drawing.SystemColors.Control
                cellStyle0.ForeColor = System.Drawing.SystemColors.ControlText
                cellStyle0.SelectionBackColor = System.Drawing.SystemColors.Control
                cellStyle0.SelectionForeColor = System.Drawing.SystemColors.ControlText

                ' Setting RowCount here replaces the placeholder row. The fill loop below then
                ' writes rows 0..Row-1 in order.
                dvgData.RowCount = Row
                dvgData.ColumnHeadersDefaultCellStyle = cellStyle0
                dvgData.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                '
                With dvgCExtract
                    ' Header texts come from the form's resource manager. With the extract filter
                    ' on, the extract column is read-only, so the filtered set cannot be changed
                    ' while it is shown.
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ExtractHeader").ToString
                    .ReadOnly = cbxExtract.Checked
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCAssortment
                    .HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
                    If .Visible = True Then Width = Width + .Width
                End With
                With dvgCNo
                    .HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString
                    If .Visible = True Then Width = Width + .Width
                End With

                With dvgCName
                    .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCMin_Max
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MinMaxHeader").ToString
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCMin
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCKigou
                    .HeaderText = ""
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCMax
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCValue
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' The value column starts read-only. Each row's value cell then gets its own
                    ' ReadOnly setting below.
                    .ReadOnly = True
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCUnit
                    .HeaderText = rm.GetString("FrmPara_FrmPara_UnitHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgCIndexNo
                    .HeaderText = rm.GetString("FrmPara_FrmPara_IndexNoHeader").ToString
                    If .Visible = True Then Width = Width + .Width
                End With
                '
                With dvgC
                    .HeaderText = ""
                    If .Visible = True Then Width = Width + .Width
                End With

                '
                Dim Idx As Integer
                ' Idx is the grid row being written. It advances only for entries that pass every
                ' filter, so it stays in step with the count above.
                Idx = -1
                '

                '
                For i As Integer = 0 To GridData.Length - 1
                    With GridData(i)
                        ' These tests mirror the counting loop: not hidden, passing the extract
                        ' filter, and either not level-restricted or user level 2 or more.
                        If .Attrib <> -1 Then
                            If cbxExtract.Checked = False OrElse .Extract = True Then '2015/10/28
                                ' NormalCellStyle0 is copied before the selection colours change,
                                ' so it keeps the default look for the rest of the row.
                                ' ExtractCellStyle is copied after, so the tick box does not
                                ' highlight when selected.
                                Dim cellStyle As New System.Windows.Forms.DataGridViewCellStyle
                                Dim NormalCellStyle0 As New System.Windows.Forms.DataGridViewCellStyle(cellStyle)
                                '
                                cellStyle.SelectionForeColor = cellStyle.ForeColor
                                cellStyle.SelectionBackColor = cellStyle.BackColor
                                Dim ExtractCellStyle As New System.Windows.Forms.DataGridViewCellStyle(cellStyle)
                                '
                                If ChkAttrib(.Attrib, 8) = False OrElse GLB_UserLevel >= 2 Then
                                    ' Idx becomes the next free row only after the level check
                                    ' passes.
                                    Idx = Idx + 1 '2015/09/18
                                    dvgData.Rows(Idx).Cells("dvgCExtract").Value = .Extract      '2015/10/28
                                    ' Assortment and No are zero-padded for display, for example 3
                                    ' to "03" and 7 to "007". Send turns them back into numbers
                                    ' with CInt.
                                    dvgData.Rows(Idx).Cells("dvgCAssortment").Value = .assortment.PadLeft(2, "0")
                                    dvgData.Rows(Idx).Cells("dvgCNo").Value = .no.PadLeft(3, "0")
                                    dvgData.Rows(Idx).Cells("dvgCName").Value = .Name
                                    ' Plain text range with each bound padded to 11 characters and
                                    ' joined by "-". The branches below overwrite it with scaled
                                    ' or dashed text.
                                    dvgData.Rows(Idx).Cells("dvgCMin_Max").Value = CStr(.min_data).PadLeft(11, Space(1)) & "-" & CStr(.max_data).PadLeft(11, Space(1))
                                    dvgData.Rows(Idx).Cells("dvgCMax").Value = CStr(.max_data)
                                    dvgData.Rows(Idx).Cells("dvgCKigou").Value = "-"
                                    dvgData.Rows(Idx).Cells("dvgCMin").Value = CStr(.min_data)
                                    dvgData.Rows(Idx).Cells("dvgCIndexNo").Value = CStr(.IndexNo)
                                    ' Rows that pass ChkAttrib(.Attrib, 384) are display-only.
                                    ' Their value is shown as text in a plain text box cell and
                                    ' the whole row is locked.
                                    If (ChkAttrib(.Attrib, 384) = True) Then
                                        dvgData.Rows(Idx).Cells("dvgCValue").ReadOnly = True
                                        Dim Cell = New DataGridViewTextBoxCell
                                        Dim DecimalPlaces As Integer
                                        Dim StrFmt As String

                                        ' Swapping in a new cell discards any spin or combo cell
                                        ' left in this row by an earlier fill.
                                        dvgData.Rows(Idx).Cells("dvgCValue") = Cell

                                        If .InputType = ParaInputType.Spin Then
                                            ' The format starts as "#0" and gets one "0" per
                                            ' decimal place after the point. Example:
                                            ' DecimalPlaces 2 gives "#0." padded to 5 characters,
                                            ' which is "#0.00".
                                            StrFmt = "#0"
                                            If IsNumeric(.DecimalPlaces) Then
                                                DecimalPlaces = CInt(.DecimalPlaces)
                                                StrFmt = StrFmt & "."
                                                StrFmt = StrFmt.PadRight(DecimalPlaces + 3, "0")
                                            Else
                                                If InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                                    ' When DecimalPlaces is not a number, the count is
                                                    ' taken from the step text. Example: "0.01" has
                                                    ' length 4 and the separator at position 2, so there
                                                    ' are 2 decimal places.
                                                    DecimalPlaces = .IncreaseValue.Length - InStr(.IncreaseValue, DecimalSeparator)
                                                    StrFmt = StrFmt & "."
                                                    StrFmt = StrFmt.PadRight(DecimalPlaces + 3, "0")
                                                Else
                                                    DecimalPlaces = 0
                                                End If
                                            End If
                                            ' The scale is the step value, such as 0.01, and falls
                                            ' back to 1 when the step is not numeric.
                                            If InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                                .Scale = CDbl(.IncreaseValue)
                                            Else
                                                If IsNumeric(.IncreaseValue) Then
                                                    .Scale = CDbl(.IncreaseValue)
                                                Else
                                                    .Scale = 1
                                                End If
                                            End If
                                            ' The stored value and both bounds are passed through
                                            ' GetScalingValue with this scale before formatting,
                                            ' so the grid shows scaled numbers.
                                            dvgData.Rows(Idx).Cells("dvgCValue").Value = Format(GetScalingValue(.Value, .Scale), StrFmt)
                                            dvgData.Rows(Idx).Cells("dvgCMin_Max").Value = Format(GetScalingValue(.min_data, .Scale), StrFmt).PadLeft(11, Space(1)) & "-" & Format(GetScalingValue(.max_data, .Scale), StrFmt).PadLeft(11, Space(1))
                                            ' A numeric scale in this hidden column is what makes
                                            ' Send treat the row as a spin value.
                                            dvgData.Rows(Idx).Cells("dvgCScale").Value = CStr(.Scale)
                                            ' A blank unit shows as "---".
                                            If .Unit.Trim() = "" Then
                                                dvgData.Rows(Idx).Cells("dvgCUnit").Value = StrDup(3, "-")
                                            Else
                                                dvgData.Rows(Idx).Cells("dvgCUnit").Value = .Unit
                                            End If
                                        Else
                                            ' The choice index is Value - min_data. Example: min 1
                                            ' and value 3 pick Input(2). Out-of-range values show
                                            ' the first choice instead.
                                            If LBound(.Input) <= (.Value - .min_data) And UBound(.Input) >= (.Value - .min_data) Then
                                                dvgData.Rows(Idx).Cells("dvgCValue").Value = .Input(.Value - .min_data)
                                            Else
                                                dvgData.Rows(Idx).Cells("dvgCValue").Value = .Input(0)
                                            End If
                                            cellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                            ' "COMBO" in the scale column is not numeric, so Send
                                            ' maps this row's text back through the combo lookup.
                                            dvgData.Rows(Idx).Cells("dvgCMin_Max").Value = StrDup(23, "-")
                                            dvgData.Rows(Idx).Cells("dvgCScale").Value = "COMBO"
                                            dvgData.Rows(Idx).Cells("dvgCUnit").Value = StrDup(3, "-")
                                        End If
                                        ' Locks the whole row, tick box included.
                                        dvgData.Rows(Idx).ReadOnly = True
                                    Else
                                        ' Editable rows unlock the value cell. The cell is
                                        ' replaced below, so ReadOnly is set again after the swap.
                                        dvgData.Rows(Idx).Cells("dvgCValue").ReadOnly = False

                                        If .InputType = ParaInputType.Spin Then
                                            ' Editable spin rows get a numeric up-down cell whose
                                            ' decimals, step and limits follow the same rules as
                                            ' the read-only case.
                                            Dim Cell = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                                            Dim StrFmt As String


                                            StrFmt = "#0"
                                            ' The scale is reset to 1 and then recomputed from the
                                            ' step text, so a value left over from an earlier fill
                                            ' is not reused.
                                            .Scale = 1

                                            If IsNumeric(.DecimalPlaces) Then
                                                Cell.DecimalPlaces = CInt(.DecimalPlaces)
                                                StrFmt = StrFmt & "."
                                                StrFmt = StrFmt.PadRight(Cell.DecimalPlaces + 3, "0")
                                            Else
                                                If InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                                    Cell.DecimalPlaces = .IncreaseValue.Length - InStr(.IncreaseValue, DecimalSeparator)
                                                    StrFmt = StrFmt & "."
                                                    StrFmt = StrFmt.PadRight(Cell.DecimalPlaces + 3, "0")
                                                Else
                                                    Cell.DecimalPlaces = 0
                                                End If
                                            End If

                                            If InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                                .Scale = CDbl(.IncreaseValue)
                                            Else
                                                If IsNumeric(.IncreaseValue) Then
                                                    .Scale = CDbl(.IncreaseValue)
                                                Else
                                                    .Scale = 1
                                                End If
                                            End If

                                            ' The cell shows its value with the same format string
                                            ' as the range column.
                                            Cell.Style.Format = StrFmt
                                            If IsNumeric(.IncreaseValue) Then
                                                ' The up-down step is the raw step text, such as
                                                ' 0.01. It falls back to 1 when the text is not
                                                ' numeric.
                                                Cell.Increment = CDec(CDbl(.IncreaseValue))
                                            Else
                                                Cell.Increment = 1
                                            End If
                                            Dim Min, Max As Integer

                                            ' The limits are the raw min and max as Integer,
                                            ' scaled the same way as the value, so stepping stays
                                            ' inside the parameter's range.
                                            If IsNumeric(.min_data) Then
                                                Min = CInt(.min_data)
                                                If Min < Integer.MinValue Then Min = Integer.MinValue
                                            Else
                                                Min = Integer.MinValue
                                            End If
                                            Cell.Minimum = CDec(GetScalingValue(Min, .Scale))
                                            If IsNumeric(.max_data) Then
                                                Max = CInt(.max_data)
                                                If Max > Integer.MaxValue Then Max = Integer.MaxValue
                                            Else
                                                Max = Integer.MaxValue
                                            End If
                                            Cell.Maximum = CDec(GetScalingValue(Max, .Scale))

                                            ' The new cell is put into the row before its value is
                                            ' set, so the value goes into the up-down cell and not
                                            ' the cell it replaced.
                                            dvgData.Rows(Idx).Cells("dvgCValue") = Cell
                                            dvgData.Rows(Idx).Cells("dvgCValue").ReadOnly = False
                                            ' Unlike the read-only branch, the value is stored as
                                            ' a scaled number, not as formatted text.
                                            dvgData.Rows(Idx).Cells("dvgCValue").Value = GetScalingValue(.Value, .Scale)
                                            dvgData.Rows(Idx).Cells("dvgCMin_Max").Value = Format(GetScalingValue(.min_data, .Scale), StrFmt).PadLeft(11, Space(1)) & "-" & Format(GetScalingValue(.max_data, .Scale), StrFmt).PadLeft(11, Space(1))
                                            ' The scale is stored as a Double, which Send reads
                                            ' back to undo the scaling.
                                            dvgData.Rows(Idx).Cells("dvgCScale").Value = .Scale
                                            If .Unit.Trim() = "" Then
                                                dvgData.Rows(Idx).Cells("dvgCUnit").Value = StrDup(3, "-")
                                            Else
                                                dvgData.Rows(Idx).Cells("dvgCUnit").Value = .Unit
                                            End If
                                        Else
                                            ' Editable combo rows get a flat drop-down whose items
                                            ' are loaded from this entry's Input texts by LoadCmb.
                                            Dim Cell = New DataGridViewComboBoxCell
                                            Cell.FlatStyle = FlatStyle.Flat
                                            LoadCmb(Cell, .Input)
                                            dvgData.Rows(Idx).Cells("dvgCValue") = Cell
                                            ' Same choice index rule as the read-only combo: Value
                                            ' - min_data, or the first choice when out of range.
                                            If LBound(.Input) <= (.Value - .min_data) And UBound(.Input) >= (.Value - .min_data) Then
                                                dvgData.Rows(Idx).Cells("dvgCValue").Value = .Input(.Value - .min_data)
                                            Else
                                                dvgData.Rows(Idx).Cells("dvgCValue").Value = .Input(0)
                                            End If
                                            '
                                            cellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                            ' Combo ranges show the raw, unscaled bounds.
                                            dvgData.Rows(Idx).Cells("dvgCMin_Max").Value = .min_data.ToString.PadLeft(11, Space(1)) & "-" & .max_data.ToString.PadLeft(11, Space(1))
                                            dvgData.Rows(Idx).Cells("dvgCScale").Value = "COMBO"
                                            dvgData.Rows(Idx).Cells("dvgCUnit").Value = StrDup(3, "-")
                                        End If
                                        ' Clears any row lock left over from an earlier fill.
                                        dvgData.Rows(Idx).ReadOnly = False
                                    End If
                                    ' The tick box gets the no-highlight style, the value cell
                                    ' gets its own style (left-aligned for combos), and the rest
                                    ' of the row uses the default copy.
                                    dvgData.Rows(Idx).Cells("dvgCExtract").Style = ExtractCellStyle
                                    dvgData.Rows(Idx).Cells("dvgCValue").Style = cellStyle
                                    dvgData.Rows(Idx).DefaultCellStyle = NormalCellStyle0
                                    ' Each cell takes its column's tooltip.
                                    dvgData.Rows(Idx).Cells("dvgCExtract").ToolTipText = dvgCExtract.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCAssortment").ToolTipText = dvgCAssortment.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCNo").ToolTipText = dvgCNo.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCName").ToolTipText = dvgCName.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCMin_Max").ToolTipText = dvgCMin_Max.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCMax").ToolTipText = dvgCMax.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCKigou").ToolTipText = dvgCKigou.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCMin").ToolTipText = dvgCMin.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCValue").ToolTipText = dvgCValue.ToolTipText
                                    dvgData.Rows(Idx).Cells("dvgCUnit").ToolTipText = dvgCUnit.ToolTipText

                                    ' GridPoolData holds the raw, unscaled value of the selected
                                    ' row (p_SelectRow) or of the first shown row. Send passes it
                                    ' to CngPmtVal for every row.
                                    If p_SelectRow = -1 Then
                                        If Idx = 0 Then
                                            GridPoolData = .Value
                                        End If
                                    Else
                                        If Idx = p_SelectRow Then
                                            GridPoolData = .Value
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End With
                Next
            End If
        End If

        ' Reattached only after every cell has been written, so the fill itself never triggers the
        ' change handler.
        AddHandler dvgData.CellValueChanged, AddressOf dvgData_CellValueChanged
        ' The return value carries no information.
        Return False
        '
    End Function
    ''' <summary>
    ''' Writes back every grid row, editable or not. Each row's (assortment, no) and value go to
    ''' CngPmtVal together with the GridPoolData recorded by the last GetGridData call.
    ''' </summary>
    Private Sub [Send]()
        For i As Integer = 0 To dvgData.RowCount - 1
            Dim l_Assortment As Integer
            Dim l_No As Integer
            Dim l_val As Double
            ' A numeric scale cell marks a spin row. "COMBO" or an empty scale cell sends the row
            ' down the combo path.
            If IsNumeric(dvgData.Rows(i).Cells("dvgCScale").Value) Then
                ' A spin row whose value cell is not numeric, such as an empty cell, is skipped
                ' and not sent.
                If IsNumeric(dvgData.Rows(i).Cells("dvgCValue").Value) Then '2016/04/26
                    ' The padded display texts ("03", "007") are parsed back into the numeric
                    ' keys.
                    l_Assortment = CInt(dvgData.Rows(i).Cells("dvgCAssortment").Value)
                    l_No = CInt(dvgData.Rows(i).Cells("dvgCNo").Value)
                    ' GetTruthValue takes the shown value and the row's scale, which undoes the
                    ' GetScalingValue step applied when the row was filled.
                    l_val = GetTruthValue(CDbl(dvgData.Rows(i).Cells("dvgCValue").Value), CDbl(dvgData.Rows(i).Cells("dvgCScale").Value))
                    CngPmtVal(l_Assortment, l_No, l_val, GridPoolData)
                End If
            Else
                Dim Val As Integer
                ' Get_GLB_user_dataFromCmbItem turns the chosen combo text back into a stored
                ' value for this (assortment, no) pair.
                Val = Get_GLB_user_dataFromCmbItem(CInt(dvgData.Rows(i).Cells("dvgCAssortment").Value), _
                                         CInt(dvgData.Rows(i).Cells("dvgCNo").Value), _
                                         CStr(dvgData.Rows(i).Cells("dvgCValue").Value))
                l_Assortment = CInt(dvgData.Rows(i).Cells("dvgCAssortment").Value)
                l_No = CInt(dvgData.Rows(i).Cells("dvgCNo").Value)
                l_val = Val
                ' Combo rows are sent through the same call as spin rows, with no scaling applied.
                CngPmtVal(l_Assortment, l_No, l_val, GridPoolData)
                Val = l_val
            End If
        Next
    End Sub
End Class
End Namespace

' Loads parameter records from the GridDataBP, GridDataGP, GridDataTP and GridDataCP arrays into
' their grids, and refreshes single rows when one parameter value changes. The single-row refresh
' methods share a handshake: a field such as SendRowE, SendDataOneBP, SendRowT or SendRowC names
' the row, and the method validates it, copies the current value from Glb0.GLB_GP_Para into both
' the data array and the grid, then sets the field to -1 to mark the request consumed.
' ExchgToBlockSetting decodes a packed block command held in two integers into readable text. It
' uses CalcSignedBitHigh to sign-extend negative fields.
Namespace Project1
Partial Friend Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds whole grids for each enabled section: the BP section fills dvgData, the TC section
    ''' fills dgvData_task and dgvData_custom, and the GP section fills dgvData. Each section is
    ''' independent, so several can run in one call.
    ''' </summary>
    Private Sub DispDgvParameterList()

        If (Enabled_BP = True) Then

            Dim GridRowCnt As Integer
            Dim Gridline As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
            Dim DefaultStyle As DataGridViewCellStyle

            ' Layout is suspended while every row is written and resumed only after the last row,
            ' so the grid is not re-laid out once per cell.
            dvgData.SuspendLayout()
            dvgData.RowCount = 0
            ' Setting RowCount to 0 first discards the old rows and any cells replaced in them, so
            ' every row, including its custom value cell, is built fresh from GridDataBP.
            dvgData.RowCount = GridDataBP.Length

            For GridRowCnt = 0 To GridDataBP.Length - 1

                With GridDataBP(GridRowCnt)
                    dvgData.Rows(GridRowCnt).Cells("dvgCMain").Value = .main_index
                    dvgData.Rows(GridRowCnt).Cells("dvgCSub").Value = .sub_index
                    dvgData.Rows(GridRowCnt).Cells("dvgCAssortment").Value = .assortment.PadLeft(2, "0"c)
                    dvgData.Rows(GridRowCnt).Cells("dvgCNo").Value = .no.PadLeft(3, "0"c)
                    dvgData.Rows(GridRowCnt).Cells("dvgCName").Value = .Name

                    ' Each row gets its own numeric up-down cell, because the allowed range
                    ' differs per parameter and comes from that record's min_data and max_data.
                    Gridline = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                    Gridline.DecimalPlaces = 0
                    Dim strFormat As String = "#0"
                    ' PadRight turns "#0" into "#00", so the value shows at least two digits: 5 is
                    ' shown as "05" and 123 as "123".
                    strFormat = strFormat.PadRight(3, "0"c)
                    Gridline.Style.Format = strFormat
                    Gridline.Increment = 1
                    Dim minimum As Integer = .min_data
                    Dim maximum As Integer = .max_data
                    If (minimum < Integer.MinValue) Then
                        minimum = Integer.MinValue
                    End If
                    If (maximum > Integer.MaxValue) Then
                        minimum = Integer.MaxValue
                    End If
                    Gridline.Minimum = minimum
                    Gridline.Maximum = maximum
                    ' The new cell must be placed in the row before its Value and ReadOnly are
                    ' set; setting them on Gridline alone would not reach the grid.
                    dvgData.Rows(GridRowCnt).Cells("dvgCValue") = Gridline
                    dvgData.Rows(GridRowCnt).Cells("dvgCValue").Value = CInt(.Value)
                    dvgData.Rows(GridRowCnt).Cells("dvgCValue").ReadOnly = False

                    ' Both bounds are right-aligned in 11 characters so the dash lines up in every
                    ' row: min -100 and max 250 give "       -100" & "-" & "        250", 23
                    ' characters in all.
                    dvgData.Rows(GridRowCnt).Cells("dvgCMin_Max").Value = CStr(.min_data).PadLeft(11, CChar(Space(1))) & "-" & CStr(.max_data).PadLeft(11, CChar(Space(1)))
                    dvgData.Rows(GridRowCnt).Cells("dvgCMin").Value = CStr(.min_data)
                    dvgData.Rows(GridRowCnt).Cells("dvgCMax").Value = CStr(.max_data)
                    dvgData.Rows(GridRowCnt).Cells("dvgCUnit").Value = .Unit
                    ' dvgC holds a second integer copy of the value; DispDataOneBP rewrites it
                    ' together with dvgCValue whenever the parameter changes.
                    dvgData.Rows(GridRowCnt).Cells("dvgC").Value = CInt(.Value)

                    ' Attribute bits are tested in a fixed priority, &H100, then &H80, then &H10,
                    ' then &H8, and the first bit that is set picks the colours; a row with none
                    ' of them is white.
                    Dim RowStyle = New DataGridViewCellStyle()
                    If (Para_ChkAttrib(.Index, &H100)) Then
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.Orange
                        ' The row default style is copied before the selection colours are set, so
                        ' the row keeps the grid's normal selection colours and only the styled
                        ' value cell gets the ones below. For yellow, pink and white rows the
                        ' selection colours equal the back colour, so selecting that cell does not
                        ' change its colour.
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = SystemColors.HighlightText
                        RowStyle.SelectionBackColor = SystemColors.Highlight
                    ElseIf (Para_ChkAttrib(.Index, &H80)) Then
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.DarkGray
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = SystemColors.HighlightText
                        RowStyle.SelectionBackColor = SystemColors.Highlight
                    ElseIf (Para_ChkAttrib(.Index, &H10)) Then
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.Yellow
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = Color.Black
                        RowStyle.SelectionBackColor = Color.Yellow
                    ElseIf (Para_ChkAttrib(.Index, &H8)) Then
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.Pink
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = Color.Black
                        RowStyle.SelectionBackColor = Color.Pink
                    Else
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.White
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = Color.Black
                        RowStyle.SelectionBackColor = Color.White
                    End If

                    ' Only the value cell gets RowStyle; the rest of the row takes DefaultStyle.
                    dvgData.Rows(GridRowCnt).Cells("dvgCValue").Style = RowStyle
                    dvgData.Rows(GridRowCnt).DefaultCellStyle = DefaultStyle

                End With

            Next

            ' The unit change runs once after all rows exist, using the values currently stored at
            ' Acc_Index and Dec_Index, and only when Glb0.GLB_UnitChange_Count is not zero.
            If (Glb0.GLB_UnitChange_Count <> 0) Then
                BPUnitChange(CInt(Glb0.GLB_GP_Para(Acc_Index).Value), CInt(Glb0.GLB_GP_Para(Dec_Index).Value))
            End If
            dvgData.ResumeLayout()
            ' EditOnEnter lets the user start typing in a value cell as soon as it is entered,
            ' without a separate edit step.
            dvgData.EditMode = DataGridViewEditMode.EditOnEnter

        End If


        ' The task and custom grids are plain value grids: no per-row editor cell and no attribute
        ' colouring, only a text setting column worked out from the value.
        If (Enabled_TC = True) Then

            Dim GridRowCnt As Integer

            dgvData_task.SuspendLayout()
            dgvData_task.RowCount = 0
            dgvData_task.RowCount = GridDataTP.Length
            Dim TaskRowEnd As Integer = GridDataTP.Length - 1
            ' The list count follows the number of task records; ReDim with that count as the
            ' upper bound gives the array one more element than there are rows.
            P_TaskINListCount = GridDataTP.Length
            ReDim P_TaskINList(P_TaskINListCount)

            For GridRowCnt = 0 To TaskRowEnd

                With GridDataTP(GridRowCnt)
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCMain_task").Value = .main_index
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCSub_task").Value = .sub_index
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCAssortment_task").Value = .assortment.PadLeft(2, "0"c)
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCNo_task").Value = .no.PadLeft(3, "0"c)

                    dgvData_task.Rows(GridRowCnt).Cells("dgvCName_task").Value = .Name

                    dgvData_task.Rows(GridRowCnt).Cells("dgvCValue_task").Value = CInt(.Value)

                    ' The row index is passed along with the value, so the text produced can
                    ' depend on which task row it belongs to.
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCSetting_task").Value = ExchgToTaskSetting(CInt(.Value), GridRowCnt)

                    dgvData_task.Rows(GridRowCnt).Cells("dgvCMin_task").Value = CStr(.min_data)
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCMax_task").Value = CStr(.max_data)
                    dgvData_task.Rows(GridRowCnt).Cells("dgvCIndex_task").Value = .Index
                    dgvData_task.Rows(GridRowCnt).Cells("dgvC_task").Value = CInt(.Value)

                End With
            Next

            dgvData_task.ResumeLayout()

            dgvData_custom.SuspendLayout()
            dgvData_custom.RowCount = 0
            dgvData_custom.RowCount = GridDataCP.Length
            Dim CstmRowEnd As Integer = GridDataCP.Length - 1
            P_CstmINListCount = GridDataCP.Length
            ReDim P_CstmINList(P_CstmINListCount)

            For GridRowCnt = 0 To CstmRowEnd

                With GridDataCP(GridRowCnt)
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCMain_custom").Value = .main_index
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCSub_custom").Value = .sub_index
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCAssortment_custom").Value = .assortment.PadLeft(2, "0"c)
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCNo_custom").Value = .no.PadLeft(3, "0"c)

                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCName_custom").Value = .Name

                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCValue_custom").Value = .Value

                    ' A record whose Kind is "CS" is shown through ExchgToCustomEnable; every
                    ' other kind goes through ExchgToCustomSetting.
                    If (.Kind = "CS") Then
                        dgvData_custom.Rows(GridRowCnt).Cells("dgvCSetting_custom").Value = ExchgToCustomEnable(CInt(.Value), GridRowCnt)
                    Else
                        dgvData_custom.Rows(GridRowCnt).Cells("dgvCSetting_custom").Value = ExchgToCustomSetting(CInt(.Value), GridRowCnt)
                    End If

                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCMin_custom").Value = CStr(.min_data)
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCMax_custom").Value = CStr(.max_data)
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvCIndex_custom").Value = .Index
                    dgvData_custom.Rows(GridRowCnt).Cells("dgvC_custom").Value = CInt(.Value)

                End With
            Next

            dgvData_custom.ResumeLayout()

        End If

        ' Builds dgvData from GridDataGP the same way the BP section builds dvgData, with the same
        ' per-row up-down cell, range text and attribute colours.
        If (Enabled_GP = True) Then

            Dim GridRowCnt As Integer
            Dim Gridline As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
            Dim DefaultStyle As DataGridViewCellStyle

            dgvData.SuspendLayout()
            dgvData.RowCount = 0
            dgvData.RowCount = GridDataGP.Length

            For GridRowCnt = 0 To GridDataGP.Length - 1

                With GridDataGP(GridRowCnt)
                    dgvData.Rows(GridRowCnt).Cells("dgvCMain").Value = .main_index
                    dgvData.Rows(GridRowCnt).Cells("dgvCSub").Value = .sub_index
                    dgvData.Rows(GridRowCnt).Cells("dgvCAssortment").Value = .assortment.PadLeft(2, "0"c)
                    dgvData.Rows(GridRowCnt).Cells("dgvCNo").Value = .no.PadLeft(3, "0"c)

                    dgvData.Rows(GridRowCnt).Cells("dgvCName").Value = .Name

                    Gridline = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                    Gridline.DecimalPlaces = 0
                    Dim strFormat As String = "#0"
                    strFormat = strFormat.PadRight(3, "0"c)
                    Gridline.Style.Format = strFormat
                    Gridline.Increment = 1
                    Dim minimum As Integer = .min_data
                    Dim maximum As Integer = .max_data
                    If (minimum < Integer.MinValue) Then
                        minimum = Integer.MinValue
                    End If
                    If (maximum > Integer.MaxValue) Then
                        minimum = Integer.MaxValue
                    End If
                    Gridline.Minimum = minimum
                    Gridline.Maximum = maximum
                    dgvData.Rows(GridRowCnt).Cells("dgvCValue") = Gridline
                    dgvData.Rows(GridRowCnt).Cells("dgvCValue").Value = CInt(.Value)
                    dgvData.Rows(GridRowCnt).Cells("dgvCValue").ReadOnly = False

                    dgvData.Rows(GridRowCnt).Cells("dgvCMin_Max").Value = CStr(.min_data).PadLeft(11, CChar(Space(1))) & "-" & CStr(.max_data).PadLeft(11, CChar(Space(1)))
                    dgvData.Rows(GridRowCnt).Cells("dgvCMin").Value = CStr(.min_data)
                    dgvData.Rows(GridRowCnt).Cells("dgvCMax").Value = CStr(.max_data)
                    dgvData.Rows(GridRowCnt).Cells("dgvCUnit").Value = .Unit
                    dgvData.Rows(GridRowCnt).Cells("dgvC").Value = CInt(.Value)


                    Dim RowStyle = New DataGridViewCellStyle()
                    If (Para_ChkAttrib(.Index, &H100)) Then
                        'Enable NG
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.Orange
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = SystemColors.HighlightText
                        RowStyle.SelectionBackColor = SystemColors.Highlight
                    ElseIf (Para_ChkAttrib(.Index, &H80)) Then
                        'No Edit
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.DarkGray
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = SystemColors.HighlightText
                        RowStyle.SelectionBackColor = SystemColors.Highlight
                    ElseIf (Para_ChkAttrib(.Index, &H10)) Then
                        'Enable
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.Yellow
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = Color.Black
                        RowStyle.SelectionBackColor = Color.Yellow
                    ElseIf (Para_ChkAttrib(.Index, &H8)) Then
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.Pink
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = Color.Black
                        RowStyle.SelectionBackColor = Color.Pink
                    Else
                        RowStyle.ForeColor = Color.Black
                        RowStyle.BackColor = Color.White
                        DefaultStyle = New DataGridViewCellStyle(RowStyle)
                        RowStyle.SelectionForeColor = Color.Black
                        RowStyle.SelectionBackColor = Color.White
                    End If

                    ' Here the selection-aware RowStyle goes on the unit cell, not on the value
                    ' cell as in the BP section.
                    dgvData.Rows(GridRowCnt).Cells("dgvCUnit").Style = RowStyle
                    dgvData.Rows(GridRowCnt).DefaultCellStyle = DefaultStyle


                End With
            Next
            dgvData.ResumeLayout()
            dgvData.EditMode = DataGridViewEditMode.EditOnEnter
        End If

    End Sub
    ''' <summary>
    ''' Applies an edited block command to one row of dgvBlockEdit. The command takes two
    ''' parameters, at SendEdit(0) and SendEdit(1), and two consecutive GridDataBCE entries starting
    ''' at SendRowE. Returns without change when SendRowE is outside the grid's rows.
    ''' </summary>
    Private Sub DispEditOneBC()

        '’â‰Á 
        If ((SendRowE < 0) Or (SendRowE > dgvBlockEdit.RowCount - 1)) Then Return


        Dim setting As String
        Dim Cod_C As String
        Dim Cod_D As String
        Dim data_tmp1 As Integer
        Dim data_tmp2 As Integer

        ' Each value is read both as text for the raw-code cells and as an integer for decoding;
        ' CInt throws if a stored value is not numeric.
        Cod_C = Glb0.GLB_GP_Para(SendEdit(0)).Value
        Cod_D = Glb0.GLB_GP_Para(SendEdit(1)).Value
        data_tmp1 = CInt(Glb0.GLB_GP_Para(SendEdit(0)).Value)
        data_tmp2 = CInt(Glb0.GLB_GP_Para(SendEdit(1)).Value)

        ' The first word goes to entry SendRowE and the second to SendRowE + 1, so GridDataBCE
        ' needs at least SendRowE + 2 entries.
        GridDataBCE(SendRowE).Value = Glb0.GLB_GP_Para(SendEdit(0)).Value
        GridDataBCE(SendRowE + 1).Value = Glb0.GLB_GP_Para(SendEdit(1)).Value

        With Me.dgvBlockEdit.Rows(SendRowE)

            .Cells(4).Value = Cod_C
            .Cells(8).Value = Cod_D

            ' Cells 4 and 8 show the two raw codes, and cell 1 shows the readable text that
            ' ExchgToBlockSetting decodes from both words together.
            setting = ExchgToBlockSetting(data_tmp1, data_tmp2, SendRowE)
            .Cells(1).Value = setting

        End With

        ' Resetting the indices to -1 and SelectEditor to empty marks the request as handled, so a
        ' repeated call returns at the range check.
        SendEdit(0) = -1
        SendEdit(1) = -1
        SendRowE = -1
        SelectEditor = ""

    End Sub

    ''' <summary>
    ''' Same flow as DispEditOneBC, applied to dgvProgEdit and GridDataPCE and decoded with
    ''' ExchgToProgSetting.
    ''' </summary>
    Private Sub DispEditOnePC()

        '’â‰Á 
        If ((SendRowE < 0) Or (SendRowE > dgvProgEdit.RowCount - 1)) Then Return


        Dim setting As String
        Dim Cod_C As String
        Dim Cod_D As String
        Dim data_tmp1 As Integer
        Dim data_tmp2 As Integer

        Cod_C = Glb0.GLB_GP_Para(SendEdit(0)).Value
        Cod_D = Glb0.GLB_GP_Para(SendEdit(1)).Value
        data_tmp1 = CInt(Glb0.GLB_GP_Para(SendEdit(0)).Value)
        data_tmp2 = CInt(Glb0.GLB_GP_Para(SendEdit(1)).Value)

        ' As in the block editor, the two words take entries SendRowE and SendRowE + 1.
        GridDataPCE(SendRowE).Value = Glb0.GLB_GP_Para(SendEdit(0)).Value
        GridDataPCE(SendRowE + 1).Value = Glb0.GLB_GP_Para(SendEdit(1)).Value

        With Me.dgvProgEdit.Rows(SendRowE)

            .Cells(4).Value = Cod_C
            .Cells(8).Value = Cod_D

            setting = ExchgToProgSetting(data_tmp1, data_tmp2, SendRowE)
            .Cells(1).Value = setting

        End With

        ' Clears the handshake fields so the same edit is not applied twice.
        SendEdit(0) = -1
        SendEdit(1) = -1
        SendRowE = -1
        SelectEditor = ""

    End Sub

    ''' <summary>
    ''' Refreshes one row of dvgData after the parameter behind GridDataBP(SendDataOneBP) changes;
    ''' returns at once if the index is -1 or past the array.
    ''' </summary>
    Private Sub DispDataOneBP()

        If ((SendDataOneBP < 0) Or (SendDataOneBP > GridDataBP.Length - 1)) Then Return

        ' The record's Index is its address in Glb0.GLB_GP_Para, so the fresh value is read from
        ' there rather than from the grid.
        Dim AddrNo As Integer = GridDataBP(SendDataOneBP).Index
        GridDataBP(SendDataOneBP).Value = Glb0.GLB_GP_Para(AddrNo).Value

        Dim statut As Boolean

        ' statut remembers whether the value cell was being edited. Only in that case is the cell
        ' made read-only for the write and editable again afterwards; a cell that was read-only
        ' and not being edited stays read-only.
        With dvgData.Rows(SendDataOneBP)
            If (.Cells("dvgCValue").IsInEditMode) Then
                .Cells("dvgCValue").ReadOnly = True
                statut = True
            Else
                statut = False
            End If
            .Cells("dvgCValue").Value = CInt(Glb0.GLB_GP_Para(AddrNo).Value)
            .Cells("dvgC").Value = CInt(Glb0.GLB_GP_Para(AddrNo).Value)
            If (.Cells("dvgCValue").ReadOnly = True) Then
                If (statut = True) Then
                    .Cells("dvgCValue").ReadOnly = False
                End If
            End If
        End With

        If (Glb0.GLB_UnitChange_Count <> 0) Then
            ' The unit change is redone only for rows whose assortment is 60 and whose number is
            ' 56 to 59. Both fields are parsed with CDbl, so non-numeric text throws here.
            If ((CDbl(GridDataBP(SendDataOneBP).assortment) = 60) And ((CDbl(GridDataBP(SendDataOneBP).no) >= 56) And (CDbl(GridDataBP(SendDataOneBP).no) <= 59))) Then
                BPUnitChange(CInt(Glb0.GLB_GP_Para(Acc_Index).Value), CInt(Glb0.GLB_GP_Para(Dec_Index).Value))
            End If
        End If

        ' Marks the single-row request as consumed.
        SendDataOneBP = -1

    End Sub

    ''' <summary>
    ''' Same refresh as DispDataOneBP for dgvData and GridDataGP, without the unit-change step.
    ''' </summary>
    Private Sub DispDataOneGP()

        If ((SendDataOneGP < 0) Or (SendDataOneGP > GridDataGP.Length - 1)) Then Return

        Dim AddrNo As Integer = GridDataGP(SendDataOneGP).Index
        GridDataGP(SendDataOneGP).Value = Glb0.GLB_GP_Para(AddrNo).Value

        Dim statut As Boolean

        With dgvData.Rows(SendDataOneGP)
            If (.Cells("dgvCValue").IsInEditMode) Then
                .Cells("dgvCValue").ReadOnly = True
                statut = True
            Else
                statut = False
            End If
            .Cells("dgvCValue").Value = CInt(Glb0.GLB_GP_Para(AddrNo).Value)
            .Cells("dgvC").Value = CInt(Glb0.GLB_GP_Para(AddrNo).Value)
            If (.Cells("dgvCValue").ReadOnly = True) Then
                If (statut = True) Then
                    .Cells("dgvCValue").ReadOnly = False
                End If
            End If
        End With

        SendDataOneGP = -1

    End Sub

    ''' <summary>
    ''' Refreshes one task row: stores the fresh parameter value in GridDataTP, then rewrites the
    ''' setting text and both value columns from that one integer.
    ''' </summary>
    Private Sub DispTaskOne()

        If ((SendRowT < 0) Or (SendRowT > dgvData_task.RowCount - 1)) Then Return

        Dim AddrNo As Integer = GridDataTP(SendRowT).Index
        Dim data_tmp As Integer = CInt(Glb0.GLB_GP_Para(AddrNo).Value)

        GridDataTP(SendRowT).Value = Glb0.GLB_GP_Para(AddrNo).Value

        With dgvData_task.Rows(SendRowT)
            ' The setting text is rebuilt from the new value, so the text never lags behind the
            ' number shown beside it.
            .Cells("dgvCSetting_task").Value = ExchgToTaskSetting(data_tmp, SendRowT)
            .Cells("dgvCValue_task").Value = data_tmp
            .Cells("dgvC_task").Value = data_tmp
        End With

        SendRowT = -1

    End Sub

    ''' <summary>
    ''' Refreshes one custom row the way DispTaskOne does, choosing the converter by the record's
    ''' Kind as DispDgvParameterList does.
    ''' </summary>
    Private Sub DispCstmOne()

        If ((SendRowC < 0) Or (SendRowC > dgvData_custom.RowCount - 1)) Then Return

        Dim AddrNo As Integer = GridDataCP(SendRowC).Index
        Dim data_tmp As Integer = CInt(Glb0.GLB_GP_Para(AddrNo).Value)
        Dim kind As String
        kind = GridDataCP(SendRowC).Kind

        GridDataCP(SendRowC).Value = Glb0.GLB_GP_Para(AddrNo).Value

        With dgvData_custom.Rows(SendRowC)
            ' The choice must match the one made when the grid was built, or the setting text
            ' would switch format after an update.
            If (kind = "CS") Then
                .Cells("dgvCSetting_custom").Value = ExchgToCustomEnable(data_tmp, SendRowC)
            Else
                .Cells("dgvCSetting_custom").Value = ExchgToCustomSetting(data_tmp, SendRowC)
            End If
            .Cells("dgvCValue_custom").Value = (data_tmp)
            .Cells("dgvC_custom").Value = (data_tmp)
        End With

        SendRowC = -1

    End Sub

    '’â‰Á
    Private Function ExchgToBlockSetting(ByVal Value_C As Integer, ByVal Value_D As Integer, ByVal indexL As Integer) As String
        ' Decodes a command packed into Value_C and Value_D. The opcode sits in the top .size bits
        ' of Value_C, and each input field follows directly below the previous one, spilling into
        ' Value_D once the running bit count passes BIT_MAX. The decoded values are stored in
        ' P_EditINListBC(indexL) and returned as "name, field:value, ...".
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' This is the result of every early Exit Function: no matching opcode, or a COMBO value
        ' with no listed entry. When both words are zero it is replaced by the not-set text just
        ' below.
        ExchgToBlockSetting = GLB15.rm.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError")

        Dim FuncNo As Integer = -1
        Dim ReBuff As String = ""
        Dim AddBuff As String = ""

        Dim bitsize As Long
        Dim max As Long
        Dim min As Long
        Dim sign_bitlimit As Long

        Dim shiftsize As Integer = 0
        Dim value As Long

        Try
            If (Value_C = 0) Then
                If (Value_D = 0) Then
                    ExchgToBlockSetting = GLB15.rm.GetString("FrmBlockEditor_FrmBlockEditor_NotSet")
                End If
            End If

            P_EditINListBC(indexL).Initialize(63)

            For i = 0 To Glb0.GLB_BlockOpeCommand.Length - 1
                With Glb0.GLB_BlockOpeCommand(i)
                    ' The opcode is the top .size bits: shift Value_C right by BIT_MAX - .size,
                    ' then mask with 2 ^ .size - 1. For example, .size 4 gives mask 15. The first
                    ' table entry whose code matches wins.
                    If CInt((Value_C >> (BIT_MAX - .size)) And CLng(2 ^ .size - 1)) = .code Then
                        shiftsize += .size
                        FuncNo = .no
                        Exit For
                    End If
                End With
            Next i
            ' FuncNo is taken from the matching entry's .no and is then used as a table index, so
            ' each entry's .no must equal its own position.
            If (FuncNo < 0) Then Exit Function

            ReBuff = Glb0.GLB_BlockOpeCommand(FuncNo).name + ", "

            ' shiftsize already counts the opcode bits; each input adds its own width, and the
            ' field is read ending at that bit count.
            For j = 0 To Glb0.GLB_BlockOpeCommand(FuncNo).count - 1
                With Glb0.GLB_BlockOpeCommand(FuncNo).input(j)
                    max = Long.Parse(Glb0.GLB_OperationCombo(.Index).max)
                    min = Long.Parse(Glb0.GLB_OperationCombo(.Index).min)
                    shiftsize += .bitsize
                    ' For .bitsize 4 the mask is 15 and sign_bitlimit is 8, the top bit of the
                    ' field.
                    bitsize = CLng(2 ^ .bitsize - 1)
                    sign_bitlimit = CLng(2 ^ (.bitsize - 1))
                    '‚±‚±‚»
                    If (min < 0) Then
                        If (shiftsize > BIT_MAX) Then
                            ' Once the running width passes BIT_MAX, the field lies in the second
                            ' word. For example, shiftsize of BIT_MAX + 6 shifts Value_D right by
                            ' BIT_MAX - 6.
                            value = (Value_D >> (BIT_MAX - (shiftsize - BIT_MAX))) And bitsize
                            ' Fields whose allowed minimum is negative are two's-complement. With
                            ' .bitsize 4, a raw 12 has bit 8 set and becomes 12 Or -16 = -4.
                            If ((value And sign_bitlimit) <> 0) Then
                                value = CalcSignedBitHigh(.bitsize) Or value
                            End If
                        Else
                            value = (Value_C >> (BIT_MAX - shiftsize)) And bitsize
                            If ((value And sign_bitlimit) <> 0) Then
                                value = CalcSignedBitHigh(.bitsize) Or value
                            End If
                        End If
                    Else
                        If (shiftsize > BIT_MAX) Then
                            value = (Value_D >> (BIT_MAX - (shiftsize - BIT_MAX))) And bitsize
                        Else
                            value = (Value_C >> (BIT_MAX - shiftsize)) And bitsize
                        End If
                    End If
                    '‚±‚±‚Ü
                    If (value > max) Then
                        value = max
                    ElseIf (value < min) Then
                        value = min
                    End If

                    ' Each field value is stored as text in P_EditINListBC at its input position
                    ' j, even if decoding stops later at an unmatched COMBO value.
                    P_EditINListBC(indexL).Item(j) = CStr(value)

                    ' COMBO fields show the name of the entry whose No equals the value; SPIN
                    ' fields show the number; any other kind adds nothing.
                    Select Case Glb0.GLB_OperationCombo(.Index).kind
                        Case "COMBO"
                            For k = 0 To Glb0.GLB_OperationCombo(.Index).input.Length - 1
                                '--‘I‘ð‚³‚ê‚Ä‚¢‚éƒRƒ}ƒ“ƒh‚ÌÝ’uƒf[ƒ^‚ðŽ¦‚·‚Æ‚«‚Íif‚ðŠO‚·
                                If (value = Long.Parse(Glb0.GLB_OperationCombo(.Index).input(k).No)) Then
                                    AddBuff = .Name + ":" + Glb0.GLB_OperationCombo(.Index).input(k).Name + ", "
                                    Exit For
                                End If
                            Next
                            '--‘I‘ð‚³‚ê‚Ä‚¢‚éƒRƒ}ƒ“ƒh‚Ì‚ ‚éÝ’uƒf[ƒ^‚Å‚È‚¢‚Æ‚«
                            If (AddBuff = "") Then Exit Function
                        Case "SPIN"
                            AddBuff = .Name + ":" + CStr(value) + ", "
                        Case Else
                    End Select

                    ReBuff = ReBuff + AddBuff
                    AddBuff = ""

                End With
            Next j

            ' Removes the trailing ", " left by the last field, or by the command name when the
            ' command has no inputs.
            ReBuff = ReBuff.TrimEnd(","c, " "c)
            ExchgToBlockSetting = ReBuff

            ' The selected command and its input count are recorded only when every field decoded,
            ' because early exits leave this step out.
            P_EditINListBC(indexL).Csel = FuncNo
            P_EditINListBC(indexL).Count = Glb0.GLB_BlockOpeCommand(FuncNo).count
        Catch ex As Exception
            ' Any exception while decoding, such as a failed Long.Parse or an index outside a
            ' table, gives the unusual-command text instead.
            ExchgToBlockSetting = GLB15.rm.GetString("FrmBlockEditor_FrmBlockEditor_UnusualCommandError")
        End Try
    End Function

    '’â‰Á
    Private Function CalcSignedBitHigh(ByVal bit_size As Integer) As Long
        ' Returns a Long with every bit at or above bit_size set, for bit_size from 1 to 32.
        ' HighBit covers bits 32 to 63, and the shifted SignBit covers bit_size to 31 and above.
        ' For bit_size 4 the result is -16, which is ORed onto a 4-bit field to sign-extend it.
        Dim HighBit As Long = &HFFFFFFFF00000000    'Œ}”––”ÍÚ“®’lB
        Dim SignBit As Long = (&HFFFFFFFFL) << bit_size  '•‰Œ}”ÍÚ“®’lB
        CalcSignedBitHigh = (HighBit Or SignBit)

    End Function


End Class
End Namespace

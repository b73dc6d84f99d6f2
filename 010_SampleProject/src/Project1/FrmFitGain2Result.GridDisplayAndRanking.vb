' Ranks fit-gain results into recommended conditions and shows them in two grids: dgvStep5, with
' one row per recommendation slot, and dgvManual, a rigidity-by-response matrix.
' ReDispFitGain_Step5 filters each FitGainChk2 in fg_result_md.at_list through SetRecommData,
' which uses GetRecommData and ChkRecommLimit, then sorts with SortRecommData and shows the top
' candidate. Rows past the ranked slots mirror the dgvManual cell through ManualSettingDisp. The
' form fields d_sel, d_rg, d_md and d_rp feed the comparer and the FindIndex predicate, so they
' must be set just before those calls. fOnline, set by the Connect methods, gates sending and
' parameter sync.
Option Explicit On

Imports System
Imports System.Text
Imports System.Threading

Namespace Project1
Partial Public Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form

#Region "データグリッドビュー::表示"

    ''' <summary>
    ''' Refreshes dgvStep5 and keeps at most one row checked: the first row found checked wins and
    ''' later rows are cleared. The candidate list is recomputed from the current condition controls
    ''' only when SelIndex points at the last slot; other slots keep their stored ranking. When
    ''' sendf is True and a row ends up selected, the selection is sent via Step5_Send_Click_Sub.
    ''' </summary>
    Private Sub ReDispFitGain_Step5(ByVal sendf As Boolean)
        Dim i As Integer, j As Integer
        Dim lastCol As Integer
        Dim sel As Integer
        Dim rate As Double
        Dim idx As Integer
        Dim data As List(Of Double), data2 As List(Of Double)
        Dim mdList As List(Of fgdata)

        If fg_result_md IsNot Nothing Then
            sel = -1
            ' rate scales the response value for display; ReDispFitGain_Step5Manual_Initialize
            ' applies the same factor, so dgvStep5 pattern values and dgvManual row headers stay
            ' comparable.
            rate = GetScale(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

            Try
                idx = SelIndex
                If idx = GLB_FitGain2Step5Count - 1 Then
                    data = New List(Of Double)
                    data2 = New List(Of Double)
                    mdList = New List(Of fgdata)

                    ' Replacing the slot keeps fg_choice_md_List and fg_choice_ExtCond
                    ' index-aligned; the new condition must land at position idx before
                    ' SetRecommData reads fg_choice_ExtCond(idx).
                    If fg_choice_md_List.Count = GLB_FitGain2Step5Count Then
                        fg_choice_md_List.RemoveAt(idx)
                        fg_choice_ExtCond.RemoveAt(idx)
                    End If
                    fg_choice_ExtCond.Add(SetExtCondition())

                    ' data and data2 are reused buffers; fgdata's constructor copies them, which
                    ' is why the Finally can clear them for the next candidate. A candidate that
                    ' throws is simply skipped.
                    For Each chk As FitGainChk2 In fg_result_md.at_list
                        Try
                            If SetRecommData(chk, data, data2, idx) = True Then
                                mdList.Add(New fgdata(chk.at_rigidity, chk.at_mode, chk.at_res_pattern, chk.at_response, data, data2))
                            End If
                        Catch ex As Exception
                        Finally
                            data.Clear()
                            data2.Clear()
                        End Try
                    Next

                    ' SortRecommData reads d_sel to find its sort conditions, so it has to be set
                    ' before Sort.
                    d_sel = idx
                    mdList.Sort(AddressOf SortRecommData)
                    fg_choice_md_List.Add(mdList)
                End If

                With dgvStep5
                    Dim chkSel As Boolean
                    Dim firstCol As Integer = .Columns("dgvCIndex1").Index
                    lastCol = .ColumnCount - 1

                    For i = 0 To .RowCount - 1
                        Try
                            ' Once an earlier row is the selection, later rows are forced
                            ' unchecked. A checked row is made read-only so the user cannot
                            ' uncheck the only selection by clicking it.
                            If sel >= 0 Then
                                .Rows(i).Cells("dgvCSelect").Value = False
                                chkSel = False
                            Else
                                chkSel = CBool(.Rows(i).Cells("dgvCSelect").Value)
                            End If
                            .Rows(i).Cells("dgvCSelect").ReadOnly = chkSel

                            ' Each ranked slot shows its best candidate, element 0 after sorting;
                            ' an empty ranking throws here and the Catch below blanks and locks
                            ' the row.
                            If i < fg_choice_md_List.Count Then
                                .Rows(i).Cells("dgvCRigidity").Value = fg_choice_md_List(i)(0).Rigidity
                                .Rows(i).Cells("dgvCMode").Value = fg_choice_md_List(i)(0).Mode
                                ' The pattern column shows the candidate's Response scaled by
                                ' rate, not its Pattern field.
                                .Rows(i).Cells("dgvCPattern").Value = fg_choice_md_List(i)(0).Response * rate
                                For j = firstCol To lastCol
                                    Try
                                        ' A missing Data2 entry or format throws and leaves the
                                        ' cell blank, as does a value that could not be computed.
                                        If Double.IsNaN(fg_choice_md_List(i)(0).Data2(j - firstCol)) Then
                                            .Rows(i).Cells(j).Value = ""
                                        Else
                                            .Rows(i).Cells(j).Value = Format(fg_choice_md_List(i)(0).Data2(j - firstCol), dgv_Index_format(j - firstCol))
                                        End If
                                    Catch ex As Exception
                                        .Rows(i).Cells(j).Value = ""
                                    End Try
                                Next
                            Else
                                ' Rows beyond the ranked slots show the cell currently chosen in
                                ' dgvManual.
                                ManualSettingDisp(i)
                            End If
                        Catch ex As Exception
                            ' Any failure leaves the row unchecked, locked and blank from the
                            ' rigidity column to the end.
                            .Rows(i).Cells("dgvCSelect").Value = False
                            .Rows(i).Cells("dgvCSelect").ReadOnly = True
                            For j = .Columns("dgvCRigidity").Index To lastCol
                                .Rows(i).Cells(j).Value = ""
                            Next
                        Finally
                            ' Runs even after a failure, so sel ends up as the first row left
                            ' checked.
                            If CBool(.Rows(i).Cells("dgvCSelect").Value) Then sel = i
                        End Try
                    Next
                End With
            Catch ex As Exception
            Finally
                '選択行が無い場合は先頭の選択可能行を選択
                If sel < 0 Then
                    ' Fallback when nothing is checked, also reached if an exception cut the loop
                    ' short: the first unlocked row is checked and locked. If every row is
                    ' read-only, sel stays -1 and nothing is sent.
                    For i = 0 To dgvStep5.RowCount - 1
                        If Not dgvStep5.Rows(i).Cells("dgvCSelect").ReadOnly Then
                            dgvStep5.Rows(i).Cells("dgvCSelect").Value = True
                            dgvStep5.Rows(i).Cells("dgvCSelect").ReadOnly = True
                            sel = i
                            Exit For
                        End If
                    Next
                End If

                If fg_choice_md_List IsNot Nothing Then
                    If sendf AndAlso sel >= 0 Then
                        Step5_Send_Click_Sub()
                    End If
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills dgvStep5 row IY from the dgvManual current cell. The column picks the rigidity from
    ''' rgList, since column 0 holds responses, and the row picks the response from rsList; the mode
    ''' comes from SelectMode.
    ''' </summary>
    Private Sub ManualSettingDisp(ByVal IY As Integer)
        Dim i As Integer
        Dim lastCol As Integer = dgvStep5.ColumnCount - 1
        Dim firstCol As Integer

        ' The row is disabled and blanked when no usable cell is current: no cell at all, the
        ' response column, a column past rgList, or a cell whose inherited back colour equals
        ' m_DefStyle's.
        If dgvManual.CurrentCell Is Nothing OrElse dgvManual.CurrentCell.InheritedStyle.BackColor = m_DefStyle.BackColor OrElse dgvManual.CurrentCell.ColumnIndex <= 0 OrElse rgList.Count < dgvManual.CurrentCell.ColumnIndex Then
            dgvStep5.Rows(IY).Cells("dgvCSelect").Value = False
            dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = True
            firstCol = dgvCRigidity.Index
            For i = firstCol To lastCol
                dgvStep5.Rows(IY).Cells(i).Value = ""
            Next
            Exit Sub
        End If

        Dim pos As Integer = -1
        ' d_rg, d_md and d_rp are the match keys read by eql_rigidity_and_mode_and_response, so
        ' they must be assigned before FindIndex.
        d_rg = rgList(dgvManual.CurrentCell.ColumnIndex - 1)
        d_md = SelectMode
        d_rp = rsList(dgvManual.CurrentCell.RowIndex)
        pos = fg_result_md.at_list.FindIndex(AddressOf eql_rigidity_and_mode_and_response)

        Dim data As New List(Of Double)
        Dim dt As Double

        If pos >= 0 Then
            For k As Integer = 0 To GLB_FitGain2Step5DisplayCount - 1
                ' Fixed display values that cannot be computed become NaN so the cell loop below
                ' shows them blank.
                If GetFixedIndexData(fg_result_md.at_list(pos), k, dt) = True Then
                    data.Add(dt)
                Else
                    data.Add(Double.NaN)
                End If
            Next

            ' Only a result with OK status may be chosen; an OK row that is already checked keeps
            ' its read-only lock.
            If fg_result_md.at_list(pos).GetStatus <> FG.Status.OK Then
                dgvStep5.Rows(IY).Cells("dgvCSelect").Value = False
                dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = True
            ElseIf Not CBool(dgvStep5.Rows(IY).Cells("dgvCSelect").Value) Then
                dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = False
            End If
        Else
            dgvStep5.Rows(IY).Cells("dgvCSelect").Value = False
            dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = True
        End If

        dgvStep5.Rows(IY).Cells("dgvCRigidity").Value = d_rg
        dgvStep5.Rows(IY).Cells("dgvCMode").Value = d_md
        ' The pattern value is copied from the manual row header, which already holds the scaled
        ' response.
        dgvStep5.Rows(IY).Cells("dgvCPattern").Value = dgvManual.CurrentRow.Cells("dgvCResponse").Value

        firstCol = dgvCIndex1.Index
        ' When no candidate matched, data is empty and each index throws, so every index cell is
        ' blanked through the Catch.
        For i = firstCol To lastCol
            Try
                If Double.IsNaN(data(i - firstCol)) Then
                    dgvStep5.Rows(IY).Cells(i).Value = ""
                Else
                    dgvStep5.Rows(IY).Cells(i).Value = Format(data(i - firstCol), dgv_Index_format(i - firstCol))
                End If
            Catch ex As Exception
                dgvStep5.Rows(IY).Cells(i).Value = ""
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Snapshots the four condition control sets (index, extraction, sort, limit value and limit
    ''' condition) into a pack labelled with the last Step5 entry's name. GetRecommData,
    ''' ChkRecommLimit and SortRecommData later read it back by slot. nud_LimVal goes through CInt,
    ''' so a fractional limit is rounded to an integer.
    ''' </summary>
    Private Function SetExtCondition() As Glb0.Load_FG_EXTCOND_PACK
        Dim pack As Glb0.Load_FG_EXTCOND_PACK
        Dim cond As Glb0.Load_FG_EXTCOND

        pack.Initialize()
        For i As Integer = 0 To 3
            cond.Initialize()
            cond.No = i
            cond.Index = cob_Index(i).SelectedIndex
            cond.Ext = cob_Ext(i).SelectedIndex
            cond.Sort = cob_Sort(i).SelectedIndex
            cond.RestVal = CInt(nud_LimVal(i).Value)
            cond.RestCond = cob_LimCond(i).SelectedIndex
            pack.Datalist.Add(cond)
        Next
        pack.Header = GLB_FitGain2Step5(GLB_FitGain2Step5Count - 1).Name

        Return pack
    End Function

    ''' <summary>
    ''' Builds txtTrial in two parts. First come the non-empty entries of comment group 5, joined by
    ''' spaces and ended with a line break. Then comes one "name = value unit" line per
    ''' GLB_TeuSetting entry that has a matching GLB_Load_FG_SelectAccel value. For example, with
    ''' three settings and two selected values, only the first two lines appear.
    ''' </summary>
    Private Sub SetText_TrialSetting()
        Dim sb As New StringBuilder

        For i As Integer = 0 To 19
            If GLB_Comment(5, i) <> "" Then
                sb.Append(GLB_Comment(5, i))
                sb.Append(" ")
            End If
        Next
        If sb.Length > 0 Then
            sb.Append(vbCrLf)
        End If

        If GLB_Load_FG_SelectAccel.Count > 0 Then
            Dim cnt As Integer = GLB_Load_FG_SelectAccel.Count
            For i As Integer = 0 To GLB_TeuSettingCount - 1
                With GLB_TeuSetting(i)
                    If i < cnt Then
                        sb.Append(.ItemName)
                        sb.Append(" = ")
                        sb.Append(GLB_Load_FG_SelectAccel(i))
                        sb.Append(" ")
                        sb.Append(.Unit)
                        sb.Append(vbCrLf)
                    End If
                End With
            Next
        End If

        txtTrial.Text = sb.ToString
    End Sub

    ''' <summary>
    ''' Sizes dgvManual as a matrix: column 0 plus one column per rgList rigidity, and one row per
    ''' rsList response whose first cell holds the response times rate. ReDispFitGain_Step5Manual's
    ''' column walk relies on this layout.
    ''' </summary>
    Private Sub ReDispFitGain_Step5Manual_Initialize()
        Dim rate As Double = GetScale(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

        With dgvManual
            .ColumnCount = rgList.Count + 1
            For i As Integer = 0 To rgList.Count - 1
                .Columns(i + 1).HeaderText = GLB15.rm.GetString("FrmFitGain_dgvStep4_2_Name") & rgList(i).ToString
                .Columns(i + 1).FillWeight = 86
                .Columns(i + 1).Resizable = DataGridViewTriState.False
                .Columns(i + 1).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(i + 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Next

            .RowCount = rsList.Count
            For i As Integer = 0 To rsList.Count - 1
                .Rows(i).Cells(0).Value = rsList(i) * rate
            Next
        End With
    End Sub

    ''' <summary>
    ''' Fills the dgvManual matrix with the chosen index for every candidate and colours each cell
    ''' by status. The colour is overridden with the row style of any dgvStep5 row showing the same
    ''' rigidity and response.
    ''' </summary>
    Private Sub ReDispFitGain_Step5Manual()
        Dim item As indexdata
        Dim fmt As String
        Dim i As Integer, col As Integer, row As Integer, j As Integer, lastRow As Integer
        Dim stat As FG.Status
        Dim dt As Double, dt_inp As Double
        Dim resp As Double
        Dim style As DataGridViewCellStyle

        If fg_result_md IsNot Nothing AndAlso rgList IsNot Nothing AndAlso fg_choice_md_List IsNot Nothing Then
            item = CType(cobManual_Index.SelectedItem, indexdata)
            fmt = item.Format
            ' A missing format falls back to "#". For Avg and Std on a regular field, extra
            ' decimals are appended: "0" becomes "0.0#" and "0.0" becomes "0.00#".
            If fmt Is Nothing Then
                fmt = "#"
            ElseIf item.Key < GLB_RealtimeAutoTuningCommandFormatCount Then
                Select Case cobManual_Ext.SelectedIndex
                    Case 2, 4 'Avg, Std
                        If InStr(fmt, ".") <= 0 Then
                            fmt &= ".0#"
                        Else
                            fmt &= "0#"
                        End If
                End Select
            End If

            With dgvManual
                col = 1
                row = 0
                lastRow = dgvStep5.RowCount - 1
                ' The walk assumes at_list is grouped by rigidity in rgList order, with each group
                ' listing responses in rsList order; a rigidity change moves one column right and
                ' back to row 0. Entries beyond the last row of a column are skipped, and reaching
                ' ColumnCount ends the walk.
                For i = 0 To fg_result_md.at_list.Count - 1
                    If rgList(col - 1) <> fg_result_md.at_list(i).at_rigidity Then
                        col += 1
                        row = 0
                    End If
                    If .ColumnCount = col Then Exit For

                    If .RowCount <> row Then
                        resp = CDbl(.Rows(row).Cells("dgvCResponse").Value)

                        If GetManualIndexData(fg_result_md.at_list(i), dt, dt_inp) = True Then
                            stat = fg_result_md.at_list(i).GetStatus
                            .Rows(row).Cells(col).Value = Format(dt, fmt)
                        Else
                            stat = FG.Status.NONE
                            .Rows(row).Cells(col).Value = ""
                        End If

                        'ステータス別の表示色
                        Select Case stat
                            Case FG.Status.DOWN
                                style = m_DownStyle
                            Case FG.Status.VIVRATION
                                style = m_VibStyle
                            Case FG.Status.OK
                                ' An OK result with a positive dt_inp from GetManualIndexData gets
                                ' m_InpStyle instead of m_OkStyle.
                                If dt_inp > 0 Then
                                    style = m_InpStyle
                                Else
                                    style = m_OkStyle
                                End If
                            Case Else
                                style = Nothing
                        End Select

                        '推奨条件に表示中の行は行の色
                        For j = 0 To lastRow
                            ' Matching uses rigidity and scaled response only, not mode. If the
                            ' matching dgvStep5 row has no entry in m_RowStyles, the status style
                            ' is kept.
                            If dgvStep5.Rows(j).Visible AndAlso IsNumeric(dgvStep5.Rows(j).Cells("dgvCRigidity").Value) AndAlso IsNumeric(dgvStep5.Rows(j).Cells("dgvCPattern").Value) AndAlso rgList(col - 1) = dgvStep5.Rows(j).Cells("dgvCRigidity").Value AndAlso resp = dgvStep5.Rows(j).Cells("dgvCPattern").Value Then
                                If j >= m_RowStyles.Count Then Exit For
                                style = m_RowStyles(j)
                                Exit For
                            End If
                        Next

                        .Rows(row).Cells(col).Style = style
                        row += 1
                    End If
                Next
            End With
        End If
    End Sub

#End Region

#Region "コントロールイベント"

    ''' <summary>
    ''' While online, closing the form sends the current selection first.
    ''' </summary>
    Private Sub FrmFitGain2Result_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If fOnline = True Then
            Step5_Send_Click_Sub()
        End If
    End Sub

    ''' <summary>
    ''' Collects every gain-tuning parameter plus each FitGain2 parameter flagged recv, and passes
    ''' the same list to MSDA_RecvUserPara and PMT_SetUserUse. Does nothing while offline.
    ''' </summary>
    Private Sub RecvParameter()
        Dim i As Integer

        If fOnline = True Then
            'パラメーター取得
            Dim plist As New List(Of Glb0.Para)
            Dim para As Glb0.Para

            For i = 0 To GLB_GainTuningParameter.Length - 1
                para.assortment = GLB_GainTuningParameter(i).Assortment
                para.no = GLB_GainTuningParameter(i).No

                plist.Add(para)
            Next
            For i = 0 To GLB_FitGain2Parameter.Length - 1
                If GLB_FitGain2Parameter(i).recv = True Then
                    para.assortment = GLB_FitGain2Parameter(i).assortment
                    para.no = GLB_FitGain2Parameter(i).no

                    plist.Add(para)
                End If
            Next
            Call MSDA_RecvUserPara(plist.ToArray, True)
            Call PMT_SetUserUse(plist.ToArray, True)
        End If
    End Sub

    Private Sub FrmFitGain2Result_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Timers are stopped first so no redisplay or capture tick runs on a closing form.
        If Me.TimReDisp.Enabled = True Then Me.TimReDisp.Enabled = False
        If Me.TimScrCap.Enabled = True Then Me.TimScrCap.Enabled = False

        If fOnline = True Then

            Dim work As String = "FrmFitGainUnload-S"
            UTY_Log(work, 1)

            Dim fRead As FrmEEP = New FrmEEP
            ' Parameter sync through FrmEEP happens only when GLB_ParaSync is set; the log entries
            ' bracket the unload either way.
            If GLB_ParaSync = True Then Call fRead.Exec("/USER/暗黙的に書込", False)

            fRead.Dispose()
            fRead = Nothing

            Me.Visible = False

            work = "FrmFitGainUnload-E"
            UTY_Log(work, 1)
        End If
    End Sub

#End Region

#Region "データグリッドビュー::推奨条件算出"

    ''' <summary>
    ''' Accepts a candidate only if its status is OK, at least one of the four conditions yields a
    ''' value, and every value obtained passes its limit. data then holds the passing values in
    ''' condition order, and data2 holds the fixed display values. Example: conditions 0 and 2 give
    ''' values and 1 and 3 do not, so n is 2. If both pass, data.Count is 2 and the candidate is
    ''' accepted; if one fails its limit, data.Count is 1 and it is rejected.
    ''' </summary>
    Private Function SetRecommData(ByVal fgchk As FitGainChk2, ByRef data As List(Of Double), ByRef data2 As List(Of Double), ByVal sel_no As Integer) As Boolean
        Dim ret As Boolean = False
        Dim g_chk As Boolean
        Dim dt As Double


        Try
            If fgchk.GetStatus = FG.Status.OK Then
                Dim n As Integer = 4
                For i As Integer = 0 To 3
                    g_chk = GetRecommData(fgchk, i, dt, sel_no)
                    If g_chk = True Then
                        If ChkRecommLimit(dt, i, sel_no) = True Then
                            data.Add(dt)
                        End If
                    Else
                        n -= 1
                    End If
                Next

                ' A condition that produces no value lowers n, so it is ignored rather than
                ' rejecting the candidate; a limit failure leaves n unchanged and does reject it.
                If n > 0 AndAlso n = data.Count Then
                    'データ２取得
                    If data2 IsNot Nothing Then
                        For i As Integer = 0 To GLB_FitGain2Step5DisplayCount - 1
                            g_chk = GetFixedIndexData(fgchk, i, dt)
                            ' NaN marks a display value that could not be computed; the grid shows
                            ' it blank.
                            If g_chk = True Then data2.Add(dt) Else data2.Add(Double.NaN)
                        Next
                    End If

                    ret = True
                End If
            End If
        Catch ex As Exception
            ' Any exception rejects the candidate; the caller clears the partly filled lists.
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Computes condition no for a candidate. Slots 0 to 3 take their field, extraction, limit
    ''' condition and value from the saved pack of slot sel_no. Slot 4 is fixed to the Max of field
    ''' 1, with nud_Time as an upper limit. Any other no returns False.
    ''' </summary>
    Private Function GetRecommData(ByVal list As FitGainChk2, ByVal no As Integer, ByRef dt As Double, ByVal sel_no As Integer) As Boolean
        Dim ret As Boolean = False
        Dim fld As Integer
        Dim ext As Integer
        Dim cond As Integer
        Dim val As Integer


        Select Case no
            Case 0 To 3
                ' Index selects an entry of dgv_Index_Header whose Key is the data field number; a
                ' negative field yields False.
                fld = CInt(dgv_Index_Header(fg_choice_ExtCond(sel_no).Datalist(no).Index).Key)
                ext = fg_choice_ExtCond(sel_no).Datalist(no).Ext
                cond = fg_choice_ExtCond(sel_no).Datalist(no).RestCond
                val = fg_choice_ExtCond(sel_no).Datalist(no).RestVal
            Case 4
                fld = 1
                ext = 1
                cond = 2
                val = CInt(nud_Time.Value)
            Case Else
                Exit Function
        End Select

        If fld >= 0 Then
            Try
                ' The field number equal to GLB_RealtimeAutoTuningCommandFormatCount stands for
                ' the input vibration value and ignores the extraction type.
                If fld = GLB_RealtimeAutoTuningCommandFormatCount Then
                    dt = list.at_input_vibration
                Else
                    Select Case ext
                        Case 0 'Min
                            dt = list.min(fld)
                        Case 1 'Max
                            dt = list.max(fld)
                        Case 2 'Avg
                            dt = list.avg(fld)
                        Case 3 'PP
                            dt = list.max(fld) - list.min(fld)
                        Case 4 'Std
                            dt = list.stdv(fld)
                        Case Else
                            Exit Function
                    End Select
                End If

                ' Limit condition 0 turns val into a rounding step: dt becomes the nearest
                ' multiple of val, with halves rounding up. With val 5, 12.4 gives Floor(14.9 / 5)
                ' = 2, so 10, and 12.5 gives 15.
                If cond = 0 AndAlso val <> 0 Then
                    dt = val * Math.Floor((dt + val / 2) / val)
                End If

                ' Exceptions from the statistics calls skip this line and return False, though dt
                ' may already have been overwritten.
                ret = True
            Catch ex As Exception

            End Try
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Limit check paired with GetRecommData. Condition 1 is a lower bound (dt &gt;= val),
    ''' condition 2 an upper bound (dt &lt;= val), and anything else, including rounding condition
    ''' 0, passes. Slot 4 is always the nud_Time upper bound; an unknown no fails.
    ''' </summary>
    Private Function ChkRecommLimit(ByVal dt As Double, ByVal no As Integer, ByVal sel_no As Integer) As Boolean
        Dim ret As Boolean = False
        Dim cond As Integer, val As Integer

        Select Case no
            Case 0 To 3
                cond = fg_choice_ExtCond(sel_no).Datalist(no).RestCond
                val = fg_choice_ExtCond(sel_no).Datalist(no).RestVal
            Case 4
                cond = 2
                val = CInt(nud_Time.Value)
            Case Else
                Exit Function
        End Select

        Select Case cond
            Case 1
                If dt >= val Then ret = True
            Case 2
                If dt <= val Then ret = True
            Case Else
                ret = True
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Value for fixed display column no, configured by GLB_FitGain2Step5Display. Unlike
    ''' GetRecommData, there is no input-vibration field, and rounding applies whenever LimVal is
    ''' non-zero.
    ''' </summary>
    Private Function GetFixedIndexData(ByVal list As FitGainChk2, ByVal no As Integer, ByRef dt As Double) As Boolean
        Dim ret As Boolean = False
        Dim fld As Integer, ext As Integer, val As Integer

        Select Case no
            Case 0 To GLB_FitGain2Step5DisplayCount - 1
                fld = GLB_FitGain2Step5Display(no).NameNo
                ext = GLB_FitGain2Step5Display(no).ExtNo
                val = GLB_FitGain2Step5Display(no).LimVal
            Case Else
                Exit Function
        End Select

        If fld >= 0 Then
            Try
                Select Case ext
                    Case 0 'Min
                        dt = list.min(fld)
                    Case 1 'Max
                        dt = list.max(fld)
                    Case 2 'Avg
                        dt = list.avg(fld)
                    Case 3 'PP
                        dt = list.max(fld) - list.min(fld)
                    Case 4 'Std
                        dt = list.stdv(fld)
                    Case Else
                        Exit Function
                End Select

                If val <> 0 Then
                    dt = val * Math.Floor((dt + val / 2) / val)
                End If

                ret = True
            Catch ex As Exception

            End Try
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Value shown in dgvManual, using the field and extraction chosen in cobManual_Index and
    ''' cobManual_Ext. dt_inp receives the maximum of field 25; ReDispFitGain_Step5Manual switches
    ''' to m_InpStyle when it is positive.
    ''' </summary>
    Private Function GetManualIndexData(ByVal list As FitGainChk2, ByRef dt As Double, ByRef dt_inp As Double) As Boolean
        Dim ret As Boolean = False
        Dim fld As Integer
        Dim ext As Integer

        fld = CInt(cobManual_Index.SelectedValue)
        ext = cobManual_Ext.SelectedIndex

        If fld >= 0 Then
            Try
                If fld = GLB_RealtimeAutoTuningCommandFormatCount Then
                    dt = list.at_input_vibration
                Else
                    Select Case ext
                        Case 0 'Min
                            dt = list.min(fld)
                        Case 1 'Max
                            dt = list.max(fld)
                        Case 2 'Avg
                            dt = list.avg(fld)
                        Case 3 'PP
                            dt = list.max(fld) - list.min(fld)
                        Case 4 'Std
                            dt = list.stdv(fld)
                        Case Else
                            Exit Function
                    End Select
                End If

                dt_inp = list.max(25)

                ret = True
            Catch ex As Exception

            End Try
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Comparer for List.Sort on slot d_sel. Each of the four conditions with Index above 0
    ''' consumes the next Data entry in turn. Sort 1 orders ascending and Sort 2 descending; other
    ''' values leave d at 0, so the next condition decides. Example: with Sort 1, x.Data(0) 3 and
    ''' y.Data(0) 5 give d = -2, so x comes first. Ties fall back to Rigidity ascending, then Mode
    ''' and Pattern descending.
    ''' </summary>
    Private Function SortRecommData(ByVal x As fgdata, ByVal y As fgdata) As Integer
        Dim i As Integer, j As Integer
        Dim d As Double

        d = 0
        i = 0
        For j = 0 To 3
            If fg_choice_ExtCond(d_sel).Datalist(j).Index > 0 Then
                Select Case fg_choice_ExtCond(d_sel).Datalist(j).Sort
                    Case 1
                        d = x.Data(i) - y.Data(i)
                    Case 2
                        d = y.Data(i) - x.Data(i)
                End Select

                If d > 0 Then
                    Return 1
                ElseIf d < 0 Then
                    Return -1
                End If
                i += 1
            End If
        Next

        If y.Rigidity < x.Rigidity Then
            Return 1
        ElseIf y.Rigidity > x.Rigidity Then
            Return -1
        End If
        If y.Mode > x.Mode Then
            Return 1
        ElseIf y.Mode < x.Mode Then
            Return -1
        End If
        If y.Pattern > x.Pattern Then
            Return 1
        ElseIf y.Pattern < x.Pattern Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Predicate for FindIndex in ManualSettingDisp; it reads the d_rg, d_md and d_rp fields
    ''' instead of taking arguments.
    ''' </summary>
    Private Function eql_rigidity_and_mode_and_response(ByVal list As FitGainChk2) As Boolean
        Return (list.at_rigidity = d_rg And list.at_mode = d_md And list.at_response = d_rp)
    End Function

    ''' <summary>
    ''' Shows msg in the status bar and switches to the wait cursor when SW is True, back to the
    ''' default otherwise.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        'ステータスバースレッド呼び出し【MSBUSY解除】
        Panaterm.UpdStat(msg)

        'マウスポインタアニメーション
        If SW = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Clearing fOnline stops sending on close, parameter reception and the unload sync until
    ''' ConnectResume sets it again.
    ''' </summary>
    Public Sub ConnectError()
        fOnline = False
    End Sub

    Public Sub ConnectResume()
        fOnline = True
    End Sub

    ''' <summary>
    ''' Disables the transfer menu and the Send and EEP controls.
    ''' </summary>
    Public Sub ConnectEnd()
        MnuTenSou.Enabled = False

        Me.Send.Enabled = False
        Me.EEP.Enabled = False
    End Sub
#End Region

    ''' <summary>
    ''' Combo-box item: Key is the data field number, Value the display text and Format the number
    ''' format. ReDispFitGain_Step5Manual falls back to "#" when Format is Nothing.
    ''' </summary>
    Private Structure indexdata
        Public _key As Integer
        Public _value As String
        Public _format As String

        Public Sub New(ByVal key As Integer, ByVal value As String, ByVal format As String)
            _key = key
            _value = value
            _format = format
        End Sub

        Public ReadOnly Property Key As Integer
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Value As String
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Format As String
            Get
                Return _format
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' One ranked candidate. Data holds the values that passed the recommendation conditions, read
    ''' by SortRecommData; Data2 holds the fixed display values, NaN where missing.
    ''' </summary>
    Private Structure fgdata
        Public Rigidity As Integer
        Public Mode As Integer
        Public Pattern As Integer
        Public Response As Integer
        Public Data As List(Of Double)
        Public Data2 As List(Of Double)

        Public Sub New(ByVal rg As Integer, ByVal md As Integer, ByVal pt As Integer, ByVal rp As Integer, ByVal dt As List(Of Double), ByVal dt2 As List(Of Double))
            Rigidity = rg
            Mode = md
            Pattern = pt
            Response = rp
            ' Copies are taken because the caller clears and reuses the lists it passes in.
            Data = New List(Of Double)(dt)
            Data2 = New List(Of Double)(dt2)
        End Sub
    End Structure
End Class
End Namespace

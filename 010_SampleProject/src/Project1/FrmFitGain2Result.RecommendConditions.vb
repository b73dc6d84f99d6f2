' Builds and runs the recommended-conditions panel of the fit gain result form. InitIndex first
' builds the index header lists from the easy-monitor entries of
' GLB_RealtimeAutoTuningCommandFormat. ExtCondPacks then turns each Step5 preset's text conditions
' into combo positions, and InitIndexFormat, InitManual and the first
' cobCondition_SelectedIndexChanged call fill the grids and controls. tlpCondition.Enabled also
' works as a re-entry guard: every condition handler returns while it is False, so values loaded
' by code do not start extra redraws. Changing time or overshoot recomputes the rest values,
' rebuilds the filtered result lists and reapplies the current selection.
Namespace Project1
Partial Public Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of steps matters here: InitIndex must fill dgv_Index_Header before the header
    ''' loop, ExtCondPacks and InitIndexFormat read it, and NameNo/ExtNo must be resolved before
    ''' InitIndexFormat uses them.
    ''' </summary>
    Private Sub InitPnlRecommend()
        ' Step1 entry 6 gives the time control its range and label; if anything throws, the
        ' designer values stay.
        Try
            nud_Time.Maximum = GLB_FitGain2Step1(6).max
            nud_Time.Minimum = GLB_FitGain2Step1(6).min
            lbl_Time.Text = GLB_FitGain2Step1(6).name & "[" & GLB_FitGain2Step1(6).unit & "]"
        Catch ex As Exception

        End Try

        ' Step1 entry 10 does the same for the overshoot control.
        Try
            nud_Over.Maximum = GLB_FitGain2Step1(10).max
            nud_Over.Minimum = GLB_FitGain2Step1(10).min
            lbl_Over.Text = GLB_FitGain2Step1(10).name & "[" & GLB_FitGain2Step1(10).unit & "]"
        Catch ex As Exception

        End Try

        InitIndex()
        ' The display columns are placed at offsets from the first index column, so display entry
        ' n goes into column start_x + n.
        Dim start_x As Integer = dgvStep5.Columns("dgvCIndex1").Index
        ' Each of the four condition rows gets the same item arrays. Its Tag starts at the first
        ' item, and the empty-preset branch of cobCondition_SelectedIndexChanged restores that
        ' Tag.
        For nLoop = 0 To 3
            cob_Ext(nLoop).Items.AddRange(GLB_FitGainCombo1)
            cob_Ext(nLoop).Tag = GLB_FitGainCombo1(0)
            cob_Sort(nLoop).Items.AddRange(GLB_FitGainCombo2)
            cob_Sort(nLoop).Tag = GLB_FitGainCombo2(0)
            cob_LimCond(nLoop).Items.AddRange(GLB_FitGainCombo3)
            cob_LimCond(nLoop).Tag = GLB_FitGainCombo3(0)
            ' Zero is the starting rest value that gets restored when no user value has been
            ' stored yet.
            nud_LimVal(nLoop).Tag = 0
        Next nLoop

        cobManual_Ext.Items.AddRange(GLB_FitGainCombo1)

        '---表示書式を設定----------------------------------------------
        Dim sb_disp As New System.Text.StringBuilder
        Dim in_loop_len As Integer
        Dim in_loop_key As Integer
        Dim in_ary_len As Integer
        Dim in_ary_key As Integer
        Dim disp_cnt As Integer

        ' Each bound below is a count minus one, because it is used as the last index of a For
        ' loop.
        in_loop_len = dgv_Index_Header.Count - 1
        in_ary_len = GLB_FitGainCombo1Count - 1
        disp_cnt = GLB_FitGain2Step5DisplayCount - 1
        For nno As Integer = 0 To disp_cnt
            ' Display entries beyond the grid's last column are dropped, so a display count larger
            ' than the column count does no harm.
            If (start_x + nno) >= dgvStep5.ColumnCount Then
                Exit For
            End If

            'Name No.を求める
            For nhead As Integer = 0 To in_loop_len
                ' This is a substring match, and the first header whose text contains the name
                ' wins. For example, a name "Time" would match a header "Time [ms]". With no
                ' match, NameNo keeps the value it had.
                If dgv_Index_Header(nhead).Value.IndexOf(GLB_FitGain2Step5Display(nno).Name) >= 0 Then
                    GLB_FitGain2Step5Display(nno).NameNo = dgv_Index_Header(nhead).Key
                    Exit For
                End If
            Next nhead
            '拡張条件を求める
            For next_key As Integer = 0 To in_ary_len
                ' ExtNo becomes the item's position in GLB_FitGainCombo1, which is also its
                ' position in the extension combos.
                If GLB_FitGainCombo1(next_key) = GLB_FitGain2Step5Display(nno).Ext Then
                    GLB_FitGain2Step5Display(nno).ExtNo = next_key
                    Exit For
                End If
            Next next_key

            ' Setting Length to 0 reuses one builder for every column header.
            sb_disp.Length = 0
            sb_disp.Append(GLB_FitGain2Step5Display(nno).Name)
            ' A negative NameNo means the "#" placeholder entry, so no unit or format is added.
            If GLB_FitGain2Step5Display(nno).NameNo >= 0 Then
                sb_disp.Append("[")
                sb_disp.Append(GLB_RealtimeAutoTuningCommandFormat(GLB_FitGain2Step5Display(nno).NameNo).Unit)
                sb_disp.Append("]")

                dgvStep5.Columns(start_x + nno).DefaultCellStyle.Format = GLB_RealtimeAutoTuningCommandFormat(GLB_FitGain2Step5Display(nno).NameNo).Format
            End If
            dgvStep5.Columns(start_x + nno).HeaderText = sb_disp.ToString
        Next nno
        '---------------------------------------------------------------

        fg_choice_ExtCond = ExtCondPacks(dgv_Index_Header.ConvertAll(Function(h) New KeyValuePair(Of Integer, String)(h.Key, h.Value)))


        'select item=0
        cobCondition_SelectedIndexChanged(0)

        ' Preselects the first display entry in the manual combos. SelectedValue is matched
        ' against the Key member.
        If GLB_FitGain2Step5DisplayCount >= 0 Then
            cobManual_Index.SelectedValue = GLB_FitGain2Step5Display(0).NameNo
            cobManual_Ext.SelectedIndex = GLB_FitGain2Step5Display(0).ExtNo
        End If
        ' Needs the NameNo and ExtNo values resolved above, plus dgvManual_Index from InitIndex.
        InitIndexFormat()
        InitManual()

        ' The settings tab is only kept for user level 2 and above.
        If GLB_UserLevel < 2 Then
            tabRecommend.TabPages.Remove(tpSetting)
        End If

    End Sub

    ''' <summary>
    ''' One pack of four extraction conditions per Step5 preset, each found by name in the index
    ''' headers (key, text). FrmFitGain2's step 5 builds its list with it too.
    ''' </summary>
    Friend Shared Function ExtCondPacks(ByVal dgv_Index_Header As List(Of KeyValuePair(Of Integer, String))) As List(Of Glb0.Load_FG_EXTCOND_PACK)
        ' fg_choice_ExtCond(i) lines up with GLB_FitGain2Step5(i), because one pack is added per
        ' preset in preset order.
        Dim fg_choice_ExtCond As New List(Of Glb0.Load_FG_EXTCOND_PACK)
        Dim in_loop_len, in_ary_len, in_ary_key As Integer
        ' Calling Initialize on a variable set to Nothing shows this is a structure, so each Add
        ' stores a copy of the current values.
        Dim setextcond_pack As Glb0.Load_FG_EXTCOND_PACK = Nothing

        Dim setextcond As Glb0.Load_FG_EXTCOND = Nothing

        ' Each preset produces one pack, even when the preset has no conditions.
        For i_S5 As Integer = 0 To GLB_FitGain2Step5Count - 1

            in_loop_len = dgv_Index_Header.Count - 1
            in_ary_len = GLB_FitGainCombo1Count - 1
            Dim in_ary_len_step_next As Integer = GLB_FitGainCombo2Count - 1
            Dim in_ary_len_step_lim As Integer = GLB_FitGainCombo3Count - 1

            setextcond_pack.Initialize()

            setextcond_pack.Header = GLB_FitGain2Step5(i_S5).Name
            ' Every pack gets exactly four entries, which cobCondition_SelectedIndexChanged reads
            ' as Datalist(0..3). Entries past the preset's condition count keep their Initialize
            ' values.
            For ln_no As Integer = 0 To 3
                setextcond.Initialize()

                setextcond.No = ln_no

                ' Guards against presets that define fewer than four conditions.
                If ln_no < GLB_FitGain2Step5(i_S5).Condition.Length Then
                    'Name,Ext,Sort,LimVal,LimCondの順
                    Dim str_extcon As String = GLB_FitGain2Step5(i_S5).Condition(ln_no).Name
                    For nhead As Integer = 0 To in_loop_len
                        ' Index stores the header's position in the list, not its Key. This
                        ' matches cob_Index.SelectedIndex, because those combos are bound to
                        ' copies of the same list.
                        If dgv_Index_Header(nhead).Value.IndexOf(str_extcon) >= 0 Then
                            setextcond.Index = nhead
                            Exit For
                        End If
                    Next nhead

                    '拡張条件を求める
                    str_extcon = GLB_FitGain2Step5(i_S5).Condition(ln_no).Ext
                    ' Ext, Sort and RestCond hold positions in Combo1, Combo2 and Combo3. The
                    ' combos were filled from those same arrays, so the positions can be used
                    ' directly as SelectedIndex.
                    For next_key As Integer = 0 To in_ary_len
                        If GLB_FitGainCombo1(next_key) = str_extcon Then
                            setextcond.Ext = next_key
                            Exit For
                        End If
                    Next next_key

                    '並び順を求める
                    str_extcon = GLB_FitGain2Step5(i_S5).Condition(ln_no).Sort
                    For next_key As Integer = 0 To in_ary_len_step_next
                        If GLB_FitGainCombo2(next_key) = str_extcon Then
                            setextcond.Sort = next_key
                            Exit For
                        End If
                    Next next_key

                    '残り値
                    If Integer.TryParse(GLB_FitGain2Step5(i_S5).Condition(ln_no).LimVal, in_ary_key) Then
                        ' A numeric LimVal is used as given; "50" gives a rest value of 50.
                        setextcond.RestVal = in_ary_key
                    Else
                        ' Otherwise the default depends on the header key. Key 1 takes the Step1
                        ' entry 6 default and key 23 the entry 10 default. A key equal to the
                        ' format count is the extra last header from InitIndex and takes the entry
                        ' 2 default. Any other key keeps the initialized value.
                        in_ary_key = dgv_Index_Header(setextcond.Index).Key
                        If in_ary_key = 1 Then
                            setextcond.RestVal = GLB_FitGain2Step1(6).def

                        ElseIf in_ary_key = 23 Then
                            setextcond.RestVal = GLB_FitGain2Step1(10).def

                        ElseIf in_ary_key = GLB_RealtimeAutoTuningCommandFormatCount Then
                            setextcond.RestVal = GLB_FitGain2Step1(2).def

                        End If
                    End If

                    'Condを求める
                    str_extcon = GLB_FitGain2Step5(i_S5).Condition(ln_no).LimCond
                    ' The limit condition text is converted to its position in GLB_FitGainCombo3.
                    For next_key As Integer = 0 To in_ary_len_step_lim
                        If GLB_FitGainCombo3(next_key) = str_extcon Then
                            setextcond.RestCond = next_key
                            Exit For
                        End If
                    Next
                End If

                ' The entry is added for every ln_no, including unused slots.
                setextcond_pack.Datalist.Add(setextcond)


            Next ln_no
            fg_choice_ExtCond.Add(setextcond_pack)
        Next i_S5
        Return fg_choice_ExtCond
    End Function


    ''' <summary>
    ''' Rebuilds both index lists and configures the fixed columns and the rows of dgvStep5.
    ''' </summary>
    Private Sub InitIndex()

        'クリア
        dgv_Index_Header = New List(Of indexdata)
        ' Position 0 is a "#" placeholder with key -1. cob_Index_Sub treats a negative
        ' SelectedValue as "no index chosen".
        dgv_Index_Header.Add(New indexdata(-1, "", "#"))
        ' The manual list has no placeholder entry.
        dgvManual_Index = New List(Of indexdata)

        With dgvStep5
            Dim colStyle As DataGridViewCellStyle = New DataGridViewCellStyle

            colStyle.BackColor = SystemColors.Control
            colStyle.ForeColor = SystemColors.ControlText
            colStyle.SelectionBackColor = SystemColors.Control
            colStyle.SelectionForeColor = SystemColors.ControlText
            colStyle.Font = Font
            .ColumnHeadersDefaultCellStyle = colStyle

            .DefaultCellStyle = m_OkStyle '通常はOKStyle

            'Columnは既存のものを利用
            'Rowは増やす。
            .RowCount = GLB_FitGain2Step5Count + 1
            ' The existing designer columns are reused; only their headers and read-only flags are
            ' set here.
            .Columns("dgvCSelect").HeaderText =
                rm.GetString("FrmFitGain_dgvStep4_0_Name")
            .Columns("dgvCSelect").ReadOnly = False

            .Columns("dgvCSuggest").HeaderText =
               rm.GetString("FrmFitGain2_dgvStep5_1_Name")
            .Columns("dgvCSuggest").ReadOnly = True

            ' There is one row per preset plus a final row for manual entry, which is labeled with
            ' tpManual.Text.
            For nloop As Integer = 0 To .RowCount - 1
                .Rows(nloop).Cells("dgvCSelect").Value = False
                ' The select checkboxes start unchecked and read-only.
                .Rows(nloop).Cells("dgvCSelect").ReadOnly = True
                If nloop < GLB_FitGain2Step5Count Then
                    .Rows(nloop).Cells("dgvCSuggest").Value = GLB_FitGain2Step5(nloop).Name
                    ' A preset whose first condition name is empty is hidden.
                    If GLB_FitGain2Step5(nloop).Condition(0).Name = "" Then
                        .Rows(nloop).Visible = False
                    End If
                Else
                    .Rows(nloop).Cells("dgvCSuggest").Value = tpManual.Text
                End If
                ' Rows beyond m_RowStyles get Nothing, so they fall back to the grid default
                ' m_OkStyle.
                If nloop < m_RowStyles.Count Then
                    .Rows(nloop).DefaultCellStyle = m_RowStyles(nloop)
                Else
                    .Rows(nloop).DefaultCellStyle = Nothing '通常はOKStyle
                End If

            Next

            .Columns("dgvCRigidity").HeaderText =
                rm.GetString("FrmFitGain_dgvStep4_2_Name")
            .Columns("dgvCRigidity").ReadOnly = True

            .Columns("dgvCMode").HeaderText =
               rm.GetString("FrmFitGain_dgvStep4_3_Name")
            .Columns("dgvCMode").ReadOnly = True
            .Columns("dgvCMode").Visible = False

            ' The unit comes from the parameter menu entry that Step1 entry 8 points to.
            .Columns("dgvCPattern").HeaderText =
                rm.GetString("FrmFitGain2_dgvStep5_4_Name") _
                & "[" & GLB_ParaMenu(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no).Unit & "]"
            .Columns("dgvCPattern").ReadOnly = True


            .Columns("dgvCIndex1").ReadOnly = True
            .Columns("dgvCIndex2").ReadOnly = True
            .Columns("dgvCIndex3").ReadOnly = True
            .Columns("dgvCIndex4").ReadOnly = True


        End With


        Dim nkey As Integer
        Dim str_format As String

        ' Key 0 is skipped because the loop below starts at 1.
        Dim in_disp_cnt As Integer = GLB_RealtimeAutoTuningCommandFormatCount - 1
        Dim cho_cnt As Integer = GLB_FitGain2Step5DisplayCount - 1
        '---------------------------------------------------------------
        For nkey = 1 To in_disp_cnt
            With GLB_RealtimeAutoTuningCommandFormat(nkey)

                '列
                Dim str_disp As String = .DispName & " [" & .Unit & "]"
                str_format = .Format
                '小数点以下桁数を増やす----------------------
                If .Scale < 1.0! Then
                    str_format &= "0#"
                ElseIf .Scale < 10.0! Then
                    str_format &= ".0#"
                End If
                '---------------------------------------------

                If .Kind = m_CmdFormatKindEasyMonitor Then


                    ' Only entries of the easy-monitor kind get into either list.
                    dgv_Index_Header.Add(New indexdata(nkey, _
                                                        str_disp, _
                                                        str_format))
                    ' Above level 1 the manual list gets every easy-monitor entry; otherwise it
                    ' only gets those named in the Step5 display list.
                    If GLB_UserLevel > 1 Then
                        dgvManual_Index.Add(New indexdata(nkey,
                                                          str_disp,
                                                          .Format))

                    Else

                        For cnt As Integer = 0 To cho_cnt
                            If .DispName = GLB_FitGain2Step5Display(cnt).Name Then
                                dgvManual_Index.Add(New indexdata(nkey,
                                                                  str_disp,
                                                                  .Format))
                                Exit For
                            End If
                        Next

                    End If

                End If

            End With
        Next nkey

        ' When the loop ends, nkey equals GLB_RealtimeAutoTuningCommandFormatCount. That value
        ' becomes the key of this extra entry, and ExtCondPacks and SetExtCondRestVal compare
        ' against it.
        dgv_Index_Header.Add(New indexdata(nkey, rm.GetString("FrmFitGain2_dgvStep5_Index_Header_Add"), m_ComLevelFormat))
        If GLB_UserLevel > 1 Then
            dgvManual_Index.Add(New indexdata(nkey, rm.GetString("FrmFitGain2_dgvStep5_Index_Header_Add"), m_ComLevelFormat))
        End If
        ' Each combo gets its own copy of the list. Combos bound to one shared list would share a
        ' binding position and change together.
        For nloop As Integer = 0 To 3
            cob_Index(nloop).DisplayMember = "Value"
            cob_Index(nloop).ValueMember = "Key"
            cob_Index(nloop).DataSource = New List(Of indexdata)(dgv_Index_Header)
        Next nloop

        cobManual_Index.DisplayMember = "Value"
        cobManual_Index.ValueMember = "Key"
        cobManual_Index.DataSource = New List(Of indexdata)(dgvManual_Index)
    End Sub

    Private Sub InitIndexFormat()
        ' If no entry matches a NameNo, the format of the last match is used; before any match it
        ' is entry 1, so the list needs at least two entries.
        Dim next_data As indexdata = dgvManual_Index(1)
        Dim str_format As String = ""
        ' One format string is stored per display entry, in display order.
        dgv_Index_format = New List(Of String)
        For next_list As Integer = 0 To GLB_FitGain2Step5DisplayCount - 1
            For Each idata As indexdata In dgvManual_Index
                If idata._key = GLB_FitGain2Step5Display(next_list).NameNo Then
                    next_data = idata
                    Exit For
                End If
            Next
            str_format = next_data.Format
            If str_format Is Nothing Then
                ' A missing format falls back to "#".
                str_format = "#"
            ElseIf next_data.Key < GLB_RealtimeAutoTuningCommandFormatCount _
                AndAlso (GLB_FitGain2Step5Display(next_list).ExtNo = 2 _
                         Or GLB_FitGain2Step5Display(next_list).ExtNo = 4) Then

                ' Extension types 2 and 4 get two more decimal places, but the extra last entry
                ' does not. For example, "0" becomes "0.0#" and "0.0" becomes "0.00#".
                If InStr(str_format, ".") <= 0 Then
                    str_format &= ".0#"
                Else
                    str_format &= "0#"
                End If
            End If

            dgv_Index_format.Add(str_format)
        Next next_list

    End Sub

    ''' <summary>
    ''' Sets up the legend row of colored cells with labels and the single-column manual response
    ''' grid.
    ''' </summary>
    Private Sub InitManual()
        ' Both values are reset to -1 each time the panel is built.
        manIX = -1
        manIY = -1
        With dgvManual_Legend
            .DefaultCellStyle = m_DefStyle

            .RowCount = 1
            .ColumnCount = 8

            ' Each even column is a 21-pixel color sample; the odd column next to it holds its
            ' label.
            .Columns(0).Width = 21
            .Rows(0).Cells(0).Style = m_OkStyle
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(1).Value = GLB15.rm.GetString("FrmFitGain2_dgvStep5_Legend_Ok") & "  "

            .Columns(2).Width = 21
            .Rows(0).Cells(2).Style = m_InpStyle
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(3).Value = GLB15.rm.GetString("FrmFitGain2_dgvStep5_Legend_Inp") & "  "

            .Columns(4).Width = 21
            .Rows(0).Cells(4).Style = m_VibStyle
            .Columns(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(5).Value = GLB15.rm.GetString("FrmFitGain2_dgvStep5_Legend_Vibration") & "  "

            .Columns(6).Width = 21
            .Rows(0).Cells(6).Style = m_DownStyle
            .Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(7).Value = GLB15.rm.GetString("FrmFitGain2_dgvStep5_Legend_Down")
        End With

        ' A copy is made so that centering does not change the shared m_DefStyle.
        Dim centerStyle As DataGridViewCellStyle =
                        New DataGridViewCellStyle(m_DefStyle)
        centerStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        With dgvManual
            .ColumnHeadersDefaultCellStyle = centerStyle
            .DefaultCellStyle = centerStyle '通常はOKStyle

            .ColumnCount = 1

            .Columns("dgvCResponse").HeaderText =
               GLB15.rm.GetString("FrmFitGain2_dgvStep5_4_Name") _
           & "[" & GLB_ParaMenu(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no).Unit & "]"
            ' Sorting is turned off so that clicking the header keeps the row order as filled in.
            .Columns("dgvCResponse").SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns("dgvCResponse").Resizable = System.Windows.Forms.DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .Columns("dgvCResponse").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells

            .MultiSelect = False
        End With
    End Sub

    ''' <summary>
    ''' An index at or beyond GLB_FitGain2Step5DisplayCount stands for the manual row, which only
    ''' redraws.
    ''' </summary>
    Private Sub cobCondition_SelectedIndexChanged(index As Integer)
        'まず、組み合わせ情報を表示
        'つぎに、並び替え情報、マニュアルを表示。
        SelIndex = index

        If (index >= GLB_FitGain2Step5DisplayCount) Then
            ReDispFitGain_Step5(True)
        Else
            Dim lim_ary_no As Integer
            ' For a preset with conditions, the panel is disabled first so that each assignment
            ' below raises events that return at once. The panel stays disabled afterwards, so a
            ' preset's conditions cannot be edited.
            If (GLB_FitGain2Step5(index).Condition(0).Name <> "") Then
                'コンボボックス設定中は動かさないように。
                tlpCondition.Enabled = False
                Dim next_col As Integer = dgvStep5.Columns("dgvCIndex1").Index
                For npon_loop As Integer = 0 To 3
                    '設定値
                    cob_Ext(npon_loop).SelectedIndex = fg_choice_ExtCond(index).Datalist(npon_loop).Ext
                    cob_Sort(npon_loop).SelectedIndex = fg_choice_ExtCond(index).Datalist(npon_loop).Sort

                    lim_ary_no = fg_choice_ExtCond(index).Datalist(npon_loop).RestVal
                    ' The range is widened to include the stored value before Value is set,
                    ' because NumericUpDown rejects a value outside Minimum..Maximum.
                    If nud_LimVal(npon_loop).Minimum > lim_ary_no Then
                        nud_LimVal(npon_loop).Minimum = lim_ary_no
                    End If

                    If nud_LimVal(npon_loop).Maximum < lim_ary_no Then
                        nud_LimVal(npon_loop).Maximum = lim_ary_no
                    End If
                    nud_LimVal(npon_loop).Value = lim_ary_no

                    cob_LimCond(npon_loop).SelectedIndex = fg_choice_ExtCond(index).Datalist(npon_loop).RestCond


                    ' Passing False keeps the widened range; only the column header and format are
                    ' updated.
                    cob_Index(npon_loop).SelectedIndex = fg_choice_ExtCond(index).Datalist(npon_loop).Index
                    cob_Index_Sub(npon_loop, False)

                Next npon_loop
                ReDispFitGain_Step5(True)

            Else
                ' A preset without conditions restores the last user choices from the Tags.
                ' Passing True reapplies each row's index range.
                For nloop As Integer = 0 To 3
                    cob_Ext(nloop).SelectedItem = DirectCast(cob_Ext(nloop).Tag, String)
                    cob_Sort(nloop).SelectedItem = DirectCast(cob_Sort(nloop).Tag, String)
                    cob_LimCond(nloop).SelectedItem = DirectCast(cob_LimCond(nloop).Tag, String)
                    ' CDec is needed because the Tag holds the Integer 0 at first and a Decimal
                    ' once a value has been stored.
                    nud_LimVal(nloop).Value = CDec(nud_LimVal(nloop).Tag)
                    cob_Index(nloop).SelectedItem = DirectCast(cob_Index(nloop).Tag, indexdata)

                    cob_Index_Sub(nloop, True)
                Next nloop
                ReDispFitGain_Step5(True)
                tlpCondition.Enabled = True
                ' Switches to tab page 2 so the user can enter conditions.
                tabRecommend.SelectedIndex = 2
            End If

        End If
        ' The manual view is redrawn for every selection, preset or not.
        ReDispFitGain_Step5Manual()
    End Sub


    ''' <summary>
    ''' Produces one filtered and sorted result list per condition pack, so fg_choice_md_List(i)
    ''' lines up with fg_choice_ExtCond(i).
    ''' </summary>
    Private Sub Make_All_ExtData()

        ' When there are no results, fg_choice_md_List is left as it was.
        If fg_result_md Is Nothing = False Then

            Dim pos_x As New List(Of Double)
            Dim pos_y As New List(Of Double)
            Dim fgchoice_ExtCond_Count As Integer
            Dim fg_choice_List As List(Of fgdata)

            fg_choice_md_List = New List(Of List(Of fgdata))
            fgchoice_ExtCond_Count = fg_choice_ExtCond.Count - 1
            For next_extcond = 0 To fgchoice_ExtCond_Count

                fg_choice_List = New List(Of fgdata)

                For Each item As FitGainChk2 In fg_result_md.at_list
                    Try
                        ' SetRecommData decides whether an item passes the pack's conditions and
                        ' fills pos_x and pos_y. An item that throws is skipped.
                        If SetRecommData(item, pos_x, pos_y, next_extcond) Then

                            Dim fgd As New fgdata(item.at_rigidity,
                                                  item.at_mode,
                                                  item.at_res_pattern,
                                                  item.at_response,
                                                  pos_x,
                                                  pos_y)
                            fg_choice_List.Add(fgd)
                        End If
                    Catch ex As Exception
                    Finally
                        ' The two position lists are reused and cleared after every item, whether
                        ' it passed, failed or threw.
                        pos_x.Clear()
                        pos_y.Clear()
                    End Try
                Next

                ' d_sel holds the current pack number while SortRecommData runs.
                d_sel = next_extcond
                fg_choice_List.Sort(AddressOf SortRecommData)
                fg_choice_md_List.Add(fg_choice_List)

            Next next_extcond

        End If


    End Sub
    ''' <summary>
    ''' Row 1 handler for its index, extension, sort and limit-condition combos. The early return is
    ''' what silences changes made by code. The Tag keeps the choice for later restores. Only a
    ''' change of the index combo resets the limit range.
    ''' </summary>
    Private Sub cobIndex1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobIndex1.SelectedIndexChanged, cobExt1.SelectedIndexChanged, cobSort1.SelectedIndexChanged, cobLimCond1.SelectedIndexChanged
        If tlpCondition.Enabled = False Then
            Return
        End If

        tlpCondition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)

        cob.Tag = cob.SelectedItem
        Dim allCol As Boolean = False
        If cob.Name = "cobIndex1" Then
            allCol = True
        End If

        cob_Index_Sub(0, allCol)


        ReDispFitGain_Step5(True)
        tlpCondition.Enabled = True

    End Sub

    ''' <summary>
    ''' Same as the row 1 handler, for row 2.
    ''' </summary>
    Private Sub cobIndex2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobIndex2.SelectedIndexChanged, cobExt2.SelectedIndexChanged, cobSort2.SelectedIndexChanged, cobLimCond2.SelectedIndexChanged
        If tlpCondition.Enabled = False Then
            Return
        End If
        tlpCondition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)

        cob.Tag = cob.SelectedItem
        Dim allCol As Boolean = False
        If cob.Name = "cobIndex2" Then
            allCol = True
        End If
        cob_Index_Sub(1, allCol)


        ReDispFitGain_Step5(True)
        tlpCondition.Enabled = True

    End Sub

    ''' <summary>
    ''' Same as the row 1 handler, for row 3.
    ''' </summary>
    Private Sub cobIndex3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobIndex3.SelectedIndexChanged, cobExt3.SelectedIndexChanged, cobSort3.SelectedIndexChanged, cobLimCond3.SelectedIndexChanged
        If tlpCondition.Enabled = False Then
            Return
        End If
        tlpCondition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)

        cob.Tag = cob.SelectedItem
        Dim allCol As Boolean = False
        If cob.Name = "cobIndex3" Then
            allCol = True
        End If
        cob_Index_Sub(2, allCol)
        ReDispFitGain_Step5(True)
        tlpCondition.Enabled = True


    End Sub

    ''' <summary>
    ''' Same as the row 1 handler, for row 4.
    ''' </summary>
    Private Sub cobIndex4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobIndex4.SelectedIndexChanged, cobExt4.SelectedIndexChanged, cobSort4.SelectedIndexChanged, cobLimCond4.SelectedIndexChanged
        If tlpCondition.Enabled = False Then
            Return
        End If
        tlpCondition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)

        cob.Tag = cob.SelectedItem

        Dim allCol As Boolean = False
        If cob.Name = "cobIndex4" Then
            allCol = True
        End If

        cob_Index_Sub(3, allCol)
        ReDispFitGain_Step5(True)
        tlpCondition.Enabled = True

    End Sub

    ''' <summary>
    ''' Sets the header of index column No to the index text, a line feed, and the extension in
    ''' parentheses. With IndexFlg it also applies the index's limit range and enables the row
    ''' panel. With the placeholder and IndexFlg it clears the column and disables the panel.
    ''' </summary>
    Private Sub cob_Index_Sub(No As Integer, ByVal IndexFlg As Boolean)
        Dim Col As Integer
        ' SelectedValue is the Key of the selected entry, so the "#" placeholder gives -1.
        Dim Index As Integer = cob_Index(No).SelectedValue
        If Index >= 0 Then
            Col = dgvStep5.Columns("dgvCIndex1").Index + No
            dgvStep5.Columns(Col).HeaderText = cob_Index(No).Text & vbLf & "(" & cob_Ext(No).Text & ")"
            dgvStep5.Columns(Col).DefaultCellStyle.Format = cob_Index(No).SelectedItem.Format
            If IndexFlg Then
                GetLimMinAndMax(Index, nud_LimVal(No))
                pnl_Index(No).Enabled = True
            End If
        Else
            If IndexFlg Then
                Col = dgvStep5.Columns("dgvCIndex1").Index + No
                dgvStep5.Columns(Col).HeaderText = ""
                dgvStep5.Columns(Col).DefaultCellStyle.Format = Nothing
                pnl_Index(No).Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' The Tag stores the user's value so it can be restored when an empty preset is chosen.
    ''' </summary>
    Private Sub nudLimVal_ValueChanged(sender As Object, e As EventArgs) Handles nudLimVal1.ValueChanged, nudLimVal2.ValueChanged, nudLimVal3.ValueChanged, nudLimVal4.ValueChanged
        If tlpCondition.Enabled = False Then
            Return
        End If
        tlpCondition.Enabled = False

        Dim nud As System.Windows.Forms.NumericUpDown = DirectCast(sender, System.Windows.Forms.NumericUpDown)

        nud.Tag = nud.Value

        ReDispFitGain_Step5(True)
        tlpCondition.Enabled = True

    End Sub


    ''' <summary>
    ''' index is a command key, not a list position. Setting the new Minimum and Maximum clamps
    ''' Value, so a Tag of 500 with a new range of 0..100 ends as 100. Any exception leaves the
    ''' current range.
    ''' </summary>
    Private Sub GetLimMinAndMax(index As Integer, ByRef nud As System.Windows.Forms.NumericUpDown)
        Try
            With GLB_RealtimeAutoTuningCommandFormat(index)
                nud.Minimum = .LimitFrom
                nud.Maximum = .LimitTo
            End With

            ' The Tag is synced to the clamped value so a later restore stays in range.
            If nud.Value <> CDec(nud.Tag) Then
                nud.Tag = nud.Value
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub nud_Leave(sender As Object, e As EventArgs) Handles nudLimVal1.Leave, nudLimVal2.Leave, nudLimVal3.Leave, nudLimVal4.Leave, nud_Time.Leave
        ' If the user leaves the box empty, the current value is put back as its text.
        If sender.text = "" Then
            sender.text = sender.value
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the rest value of each preset's defined conditions, up to four, then rebuilds
    ''' every result list and reapplies the current selection.
    ''' </summary>
    Private Sub nud_ValueChanged(sender As Object, e As EventArgs) Handles nud_Time.ValueChanged, _
        nud_Over.ValueChanged
        For nS5Loop As Integer = 0 To GLB_FitGain2Step5Count - 1
            For nCLoop As Integer = 0 To Math.Min(3, GLB_FitGain2Step5(nS5Loop).Condition.Length - 1)
                ' Datalist holds structures, so the entry is read as a copy, changed, and written
                ' back by index.
                Dim setExtCond As Glb0.Load_FG_EXTCOND = fg_choice_ExtCond(nS5Loop).Datalist(nCLoop)
                setExtCond.RestVal = SetExtCondRestVal(fg_choice_ExtCond(nS5Loop).Datalist(nCLoop),
                                                       GLB_FitGain2Step5(nS5Loop).Condition(nCLoop).LimVal)
                fg_choice_ExtCond(nS5Loop).Datalist(nCLoop) = setExtCond
            Next nCLoop
        Next nS5Loop

        Make_All_ExtData()
        cobCondition_SelectedIndexChanged(SelIndex)
    End Sub

    ''' <summary>
    ''' A numeric LimVal wins. Otherwise key 1 takes the current time value, key 23 the overshoot
    ''' value, and the extra last key the input level. Any other key keeps the old value. Decimal to
    ''' Integer uses banker's rounding, so 12.5 becomes 12.
    ''' </summary>
    Private Function SetExtCondRestVal(extcond As Glb0.Load_FG_EXTCOND, LimVal As String) As Integer
        Dim RetVal As Integer

        If Integer.TryParse(LimVal, RetVal) = False Then
            Dim key As Integer
            key = dgv_Index_Header(extcond.Index).Key
            If key = 1 Then
                RetVal = nud_Time.Value
            ElseIf key = 23 Then
                RetVal = nud_Over.Value
            ElseIf key = GLB_RealtimeAutoTuningCommandFormatCount Then
                RetVal = GLB_Load_FG_COND.InputLevel
            Else
                RetVal = extcond.RestVal
            End If

        End If
        Return RetVal

    End Function

    ''' <summary>
    ''' Commits a checkbox edit in the select column at once, so the value is stored without leaving
    ''' the cell.
    ''' </summary>
    Private Sub dgvStep5_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvStep5.CurrentCellDirtyStateChanged

        Dim select_colno = dgvStep5.Columns("dgvCSelect").Index
        If dgvStep5.CurrentCellAddress.X = select_colno AndAlso _
            dgvStep5.IsCurrentCellDirty = True Then
            dgvStep5.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If



    End Sub


End Class
End Namespace

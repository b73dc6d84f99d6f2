Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row of the recommend conditions (Datalist of preset 0) that scores each friction run of
    ''' Step 4; SetLoadCharacteristic_vfTrq ranks the runs by it.
    ''' </summary>
    Private Enum STEP45_3_ERROR
        VfTrq = 0
    End Enum

    ''' <summary>
    ''' Step 4 controls: the move combo as in Step 2, velocity and acceleration time from the jog
    ''' settings, the count as in Step 3 and the end rigidity from the rigidity row of Step 1.
    ''' The values themselves are set by SetStep4ActSettings.
    ''' </summary>
    Private Sub InitStep4()

        ' Each block has its own empty Try, so a failure in one leaves the label and limits of
        ' that block unset while the later blocks still run.
        Try
            ' The combo uses the Step 2 move entry. It binds a Clone, and unlike InitStep2 it sets
            ' no SelectedIndex here.
            Me.lblStep4_Move.Text = GLB_FitGain2Step2(0).name
            Me.cobStep4_Move.DisplayMember = "Value"
            Me.cobStep4_Move.ValueMember = "Key"
            Me.cobStep4_Move.DataSource = GLB_FitGain2Step2(0).input.Clone()
        Catch ex As Exception

        End Try

        Try
            Me.lblStep4_Velocity.Text = GLB_TesJogSetting(CMD_NO.Velocity).ItemName
            ' The limits are the raw AreaFrom and AreaTo times Scaling, as in Step 2, so one
            ' Increment is one raw step; for example, AreaFrom 1 and AreaTo 300 with Scaling 10
            ' give 10 to 3000. No Value is set here.
            Me.nudStep4_Velocity.Minimum = GLB_TesJogSetting(CMD_NO.Velocity).AreaFrom * GLB_TesJogSetting(CMD_NO.Velocity).Scaling
            Me.nudStep4_Velocity.Maximum = GLB_TesJogSetting(CMD_NO.Velocity).AreaTo * GLB_TesJogSetting(CMD_NO.Velocity).Scaling
            Me.nudStep4_Velocity.Increment = GLB_TesJogSetting(CMD_NO.Velocity).Scaling
            Me.lblStep4_Velocity_Unit.Text = GLB_TesJogSetting(CMD_NO.Velocity).Unit
        Catch ex As Exception

        End Try

        Try
            Me.lblStep4_AccTime.Text = GLB_TesJogSetting(CMD_NO.AccTime).ItemName
            Me.nudStep4_AccTime.Minimum = GLB_TesJogSetting(CMD_NO.AccTime).AreaFrom * GLB_TesJogSetting(CMD_NO.AccTime).Scaling
            Me.nudStep4_AccTime.Maximum = GLB_TesJogSetting(CMD_NO.AccTime).AreaTo * GLB_TesJogSetting(CMD_NO.AccTime).Scaling
            Me.nudStep4_AccTime.Increment = GLB_TesJogSetting(CMD_NO.AccTime).Scaling
            Me.lblStep4_AccTime_Unit.Text = GLB_TesJogSetting(CMD_NO.AccTime).Unit
        Catch ex As Exception

        End Try

        'Count（InitStep3 の後）
        Try
            ' The label, limits, increment and unit are all copied from the Step 3 count controls,
            ' which in turn come from the scaled Step1 entry 1 bounds.
            Me.lblStep4_Count.Text = lblStep3_Count.Text
            Me.nudStep4_Count.Minimum = nudStep3_Count.Minimum
            Me.nudStep4_Count.Maximum = nudStep3_Count.Maximum
            Me.nudStep4_Count.Increment = nudStep3_Count.Increment
            Me.lblStep4_Count_Unit.Text = lblStep3_Count_Unit.Text
        Catch ex As Exception

        End Try

        '終了剛性
        Try
            ' The label and the lower bound of the end rigidity come from the same Step1 rigidity
            ' entry.
            Me.lblStep4_EndRigidity.Text = GLB_FitGain2Step1(FG.Step1.Rigidity).name
            Me.nudStep4_EndRigidity.Minimum = GLB_FitGain2Step1(FG.Step1.Rigidity).min
        Catch ex As Exception

        End Try

        ' Users below level 2 do not see the count row.
        If GLB_UserLevel < 2 Then   '一般ユーザー、トレーニングモードでパラメータを非表示
            Me.tlpStep4_Count.Visible = False
        End If

        ' The start tooltip uses the Step 3 resource string.
        Me.ToolTip1.SetToolTip(Me.chkStep4_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step3_Text"))
    End Sub

    ''' <summary>
    ''' Step 5 (recommend): the index lists, the result grid rows, the criteria combos and one pack
    ''' of four conditions per preset in fg_choice_ExtCond; it ends by selecting preset 0. The
    ''' same set-up as the result form's recommend panel, on this form's Step 5 controls.
    ''' </summary>
    Private Sub InitStep5()
        Dim nkey As Integer
        Dim str_format As String

        ' The header list starts with a key of -1 that has an empty name, so the first choice in
        ' each index combo is blank; the manual list gets no such entry.
        dgvStep5_Index_Header = New List(Of indexdata)
        dgvStep5_Index_Header.Add(New indexdata(-1, "", "#"))
        dgvStep5_Manual_Index = New List(Of indexdata)

        With dgvStep5
            ' The header style keeps the control colors even when a cell is selected, so selecting
            ' a header cell shows no highlight.
            Dim colStyle As DataGridViewCellStyle = New DataGridViewCellStyle
            colStyle.BackColor = SystemColors.Control
            colStyle.ForeColor = SystemColors.ControlText
            colStyle.SelectionBackColor = SystemColors.Control
            colStyle.SelectionForeColor = SystemColors.ControlText
            colStyle.Font = Font
            .ColumnHeadersDefaultCellStyle = colStyle
            .DefaultCellStyle = m_OkStyle

            ' There is one row per preset plus a last row for manual data; for example, 5 presets
            ' give 6 rows, and row 5 takes its label from tpStep5_Data_Manual.
            .RowCount = GLB_FitGain2Step5Count + 1
            .Columns("dgvCSelect").HeaderText = rm.GetString("FrmFitGain_dgvStep4_0_Name")
            .Columns("dgvCSelect").ReadOnly = False
            .Columns("dgvCSuggest").HeaderText = rm.GetString("FrmFitGain2_dgvStep5_1_Name")
            .Columns("dgvCSuggest").ReadOnly = True
            ' Every Select cell starts unchecked and read-only, even though the column itself is
            ' left editable.
            For nloop As Integer = 0 To .RowCount - 1
                .Rows(nloop).Cells("dgvCSelect").Value = False
                .Rows(nloop).Cells("dgvCSelect").ReadOnly = True
                If nloop < GLB_FitGain2Step5Count Then
                    .Rows(nloop).Cells("dgvCSuggest").Value = GLB_FitGain2Step5(nloop).Name
                    ' A preset whose first condition has no name is hidden but still keeps its
                    ' row, so the row index stays equal to the preset index.
                    If GLB_FitGain2Step5(nloop).Condition(0).Name = "" Then
                        .Rows(nloop).Visible = False
                    End If
                Else
                    .Rows(nloop).Cells("dgvCSuggest").Value = tpStep5_Data_Manual.Text
                End If
                ' Row styles are applied by position. Rows past the end of m_RowStyles get Nothing
                ' and fall back to the grid default, m_OkStyle.
                If nloop < m_RowStyles.Count Then
                    .Rows(nloop).DefaultCellStyle = m_RowStyles(nloop)
                Else
                    .Rows(nloop).DefaultCellStyle = Nothing
                End If
            Next
            .Columns("dgvCRigidity").HeaderText = rm.GetString("FrmFitGain_dgvStep4_2_Name")
            .Columns("dgvCRigidity").ReadOnly = True
            .Columns("dgvCMode").HeaderText = rm.GetString("FrmFitGain_dgvStep4_3_Name")
            .Columns("dgvCMode").ReadOnly = True
            .Columns("dgvCMode").Visible = False
            ' The unit in the pattern header comes from the parameter menu entry addressed by the
            ' assortment and no of Step1 entry 8.
            .Columns("dgvCPattern").HeaderText = rm.GetString("FrmFitGain2_dgvStep5_4_Name") _
                & "[" & GLB_ParaMenu(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no).Unit & "]"
            .Columns("dgvCPattern").ReadOnly = True
            .Columns("dgvCIndex1").ReadOnly = True
            .Columns("dgvCIndex2").ReadOnly = True
            .Columns("dgvCIndex3").ReadOnly = True
            .Columns("dgvCIndex4").ReadOnly = True
        End With

        '---指標の一覧（EasyMonitor の書式と、最後に追加の 1 件）-----------------------
        For nkey = 1 To GLB_RealtimeAutoTuningCommandFormatCount - 1
            With GLB_RealtimeAutoTuningCommandFormat(nkey)
                Dim str_disp As String = .DispName & " [" & .Unit & "]"
                str_format = .Format
                ' The display format is widened by Scale. For example, base "0" with Scale 5 gives
                ' "0.0#", Scale 0.5 gives "00#", and Scale 20 leaves "0" unchanged.
                If .Scale < 1.0! Then
                    str_format &= "0#"
                ElseIf .Scale < 10.0! Then
                    str_format &= ".0#"
                End If
                ' Only entries of the EasyMonitor kind join the lists. The header list gets the
                ' widened format, and the manual list gets the raw Format.
                If .Kind = m_CmdFormatKindEasyMonitor Then
                    dgvStep5_Index_Header.Add(New indexdata(nkey, str_disp, str_format))
                    ' Above level 1 the manual list gets every such entry. Other users get only
                    ' the entries whose name matches a Step 5 display entry.
                    If GLB_UserLevel > 1 Then
                        dgvStep5_Manual_Index.Add(New indexdata(nkey, str_disp, .Format))
                    Else
                        For cnt As Integer = 0 To GLB_FitGain2Step5DisplayCount - 1
                            If .DispName = GLB_FitGain2Step5Display(cnt).Name Then
                                dgvStep5_Manual_Index.Add(New indexdata(nkey, str_disp, .Format))
                                Exit For
                            End If
                        Next
                    End If
                End If
            End With
        Next nkey
        ' When the loop runs, nkey ends at GLB_RealtimeAutoTuningCommandFormatCount, one past the
        ' last index used, so this extra entry gets a key that no format entry holds.
        dgvStep5_Index_Header.Add(New indexdata(nkey, rm.GetString("FrmFitGain2_dgvStep5_Index_Header_Add"), m_ComLevelFormat))
        ' The manual list gets the extra entry only above level 1.
        If GLB_UserLevel > 1 Then
            dgvStep5_Manual_Index.Add(New indexdata(nkey, rm.GetString("FrmFitGain2_dgvStep5_Index_Header_Add"), m_ComLevelFormat))
        End If
        ' There are four criteria slots. Each index combo binds its own List copy, because combos
        ' bound to one list object share its current position and would change selection together.
        For nloop As Integer = 0 To 3
            cobStep5_Index(nloop).DisplayMember = "Value"
            cobStep5_Index(nloop).ValueMember = "Key"
            cobStep5_Index(nloop).DataSource = New List(Of indexdata)(dgvStep5_Index_Header)
            cobStep5_Ext(nloop).Items.AddRange(GLB_FitGainCombo1)
            cobStep5_Ext(nloop).Tag = GLB_FitGainCombo1(0)
            cobStep5_Sort(nloop).Items.AddRange(GLB_FitGainCombo2)
            cobStep5_Sort(nloop).Tag = GLB_FitGainCombo2(0)
            cobStep5_LimCond(nloop).Items.AddRange(GLB_FitGainCombo3)
            cobStep5_LimCond(nloop).Tag = GLB_FitGainCombo3(0)
            nudStep5_LimVal(nloop).Tag = 0
        Next nloop
        cobStep5_Manual_Index.DisplayMember = "Value"
        cobStep5_Manual_Index.ValueMember = "Key"
        ' This is a separate copy for the same reason as the criteria combos.
        cobStep5_Manual_Index.DataSource = New List(Of indexdata)(dgvStep5_Manual_Index)
        cobStep5_Manual_Ext.Items.AddRange(GLB_FitGainCombo1)

        '---表示書式（結果グリッドの指標列）------------------------------------------------
        Dim start_x As Integer = dgvStep5.Columns("dgvCIndex1").Index
        ' Display entries fill consecutive columns from dgvCIndex1, and entries past the last grid
        ' column are dropped.
        For nno As Integer = 0 To GLB_FitGain2Step5DisplayCount - 1
            If (start_x + nno) >= dgvStep5.ColumnCount Then Exit For
            For nhead As Integer = 0 To dgvStep5_Index_Header.Count - 1
                ' A header matches when it contains the display name anywhere in its "name [unit]"
                ' text, and the first match wins; with no match, NameNo keeps its earlier value.
                If dgvStep5_Index_Header(nhead).Value.IndexOf(GLB_FitGain2Step5Display(nno).Name) >= 0 Then
                    GLB_FitGain2Step5Display(nno).NameNo = dgvStep5_Index_Header(nhead).Key
                    Exit For
                End If
            Next nhead
            ' ExtNo is the position of the display entry's Ext text within GLB_FitGainCombo1.
            For next_key As Integer = 0 To GLB_FitGainCombo1Count - 1
                If GLB_FitGainCombo1(next_key) = GLB_FitGain2Step5Display(nno).Ext Then
                    GLB_FitGain2Step5Display(nno).ExtNo = next_key
                    Exit For
                End If
            Next next_key
            Dim sb_disp As New System.Text.StringBuilder(GLB_FitGain2Step5Display(nno).Name)
            ' The unit and the column number format are added only when a header was matched;
            ' otherwise the header shows the bare name.
            If GLB_FitGain2Step5Display(nno).NameNo >= 0 Then
                sb_disp.Append("[" & GLB_RealtimeAutoTuningCommandFormat(GLB_FitGain2Step5Display(nno).NameNo).Unit & "]")
                dgvStep5.Columns(start_x + nno).DefaultCellStyle.Format = GLB_RealtimeAutoTuningCommandFormat(GLB_FitGain2Step5Display(nno).NameNo).Format
            End If
            dgvStep5.Columns(start_x + nno).HeaderText = sb_disp.ToString
        Next nno

        '---プリセットごとの判定条件（4 件ずつ）-------------------------------------------
        fg_choice_ExtCond = FrmFitGain2Result.ExtCondPacks(dgvStep5_Index_Header.ConvertAll(Function(h) New KeyValuePair(Of Integer, String)(h.Key, h.Value)))

        ' Selecting preset 0 fills the criteria controls from fg_choice_ExtCond, so it has to run
        ' after the packs are built.
        cobStep5_Condition_SelectedIndexChanged(0)

        If GLB_FitGain2Step5DisplayCount >= 0 Then
            ' This selects by key, which works because ValueMember was set to Key above.
            cobStep5_Manual_Index.SelectedValue = GLB_FitGain2Step5Display(0).NameNo
            cobStep5_Manual_Ext.SelectedIndex = GLB_FitGain2Step5Display(0).ExtNo
        End If
        ' These run last because they rely on the index lists, combos and grid columns set up
        ' above.
        InitIndexFormat()
        InitStep5Manual()

        ' Users below level 2 lose the settings tab entirely.
        If GLB_UserLevel < 2 Then
            tabStep5_Data.TabPages.Remove(tpStep5_Data_Setting)
        End If
    End Sub

End Class
End Namespace

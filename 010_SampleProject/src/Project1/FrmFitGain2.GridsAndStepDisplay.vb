' Sets up and refreshes the screens of a five-step tuning wizard. It builds the Step 5 legend and
' manual grid, fills the Step 2, 4 and 5 index grids from the realtime auto-tuning command format
' table, and makes numeric up-down cells whose range and step come from step-1 parameter
' definitions. Disp_Button switches steps: it stores the new step in GLB_FG_StepCondition, redraws
' the flow strip through Disp_Flow, then sets labels, tooltips, enabled states and panel
' visibility. The step-end flags, the online flag and the servo status value decide which controls
' can be used. DispBar recolours the stiffness bars against the gain cursor.
Imports System.ComponentModel
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports DataGridViewNumericUpDownElements
Imports FFTTuning

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits Form

#Region "Int"

    ''' <summary>
    ''' Builds a one-row legend of four swatch/label pairs and sets up the single-column manual
    ''' response grid.
    ''' </summary>
    Private Sub InitStep5Manual()
        ' -1 is outside every valid row and column index, so at start no manual cell counts as
        ' chosen.
        manIX = -1
        manIY = -1

        With dgvStep5_Legend
            .DefaultCellStyle = m_DefStyle
            .RowCount = 1
            .ColumnCount = 8

            ' Even columns are 21-pixel colour swatches that take their colour from a shared
            ' style. Odd columns hold the localized label, sized to its text. The two trailing
            ' spaces keep each label apart from the next swatch, so the last label has none.
            .Columns(0).Width = 21
            .Rows(0).Cells(0).Style = m_OkStyle
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(1).Value = rm.GetString("FrmFitGain2_dgvStep5_Legend_Ok") & "  "

            .Columns(2).Width = 21
            .Rows(0).Cells(2).Style = m_InpStyle
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(3).Value = rm.GetString("FrmFitGain2_dgvStep5_Legend_Inp") & "  "

            .Columns(4).Width = 21
            .Rows(0).Cells(4).Style = m_VibStyle
            .Columns(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(5).Value = rm.GetString("FrmFitGain2_dgvStep5_Legend_Vibration") & "  "

            .Columns(6).Width = 21
            .Rows(0).Cells(6).Style = m_DownStyle
            .Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
            .Rows(0).Cells(7).Value = rm.GetString("FrmFitGain2_dgvStep5_Legend_Down")

        End With
        ' The style is built from a copy of m_DefStyle, so centring it and giving it the header
        ' font leaves the shared default style unchanged.
        Dim headerStyle As New DataGridViewCellStyle(m_DefStyle)
        headerStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        headerStyle.Font = m_HeaderFont

        With dgvStep5_Manual
            .ColumnHeadersDefaultCellStyle = headerStyle
            .DefaultCellStyle = headerStyle

            ' Gets one row fewer than GLB_FitGain2ResponsePatternNoCount, so a count of 10 gives 9
            ' rows. The header adds, in brackets, the unit of the parameter that step-1 entry 8
            ' points to.
            .RowCount = GLB_FitGainResponsePatternNoCount - 1
            .ColumnCount = 1
            .Columns("dgvCResponse").HeaderText = rm.GetString("FrmFitGain2_dgvStep5_4_Name") & "[" & GLB_ParaMenu(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no).Unit & "]"
            .Columns("dgvCResponse").SortMode = DataGridViewColumnSortMode.NotSortable
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns("dgvCResponse").Resizable = DataGridViewTriState.[False]
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            .MultiSelect = False


        End With

    End Sub

    ''' <summary>
    ''' Builds one format string per Step 5 display entry, in display order, by finding the index
    ''' record whose _Key equals the entry's NameNo. If no record matches, pIndex keeps the record
    ''' from the previous pass, or dgvStep5_Manual_Index(1) on the first pass.
    ''' </summary>
    Private Sub InitIndexFormat()
        Dim pIndex As indexdata = dgvStep5_Manual_Index(1)
        Dim des As String = ""

        dgvStep5_Index_format = New List(Of String)
        For i As Integer = 0 To GLB_FitGain2Step5DisplayCount - 1
            For Each index As indexdata In dgvStep5_Manual_Index
                If index._Key = GLB_FitGain2Step5Display(i).NameNo Then
                    pIndex = index
                    Exit For
                End If
            Next
            des = pIndex.Format
            ' A record with no format falls back to "#", which shows a whole number.
            If des Is Nothing Then
                des = "#"
            Else
                ' Command-format keys (below GLB_RealtimeAutoTuningCommandFormatCount) with ExtNo
                ' 2 or 4 get one fixed and one optional extra decimal. "0" becomes "0.0#" and
                ' "0.0" becomes "0.00#".
                If pIndex.Key < GLB_RealtimeAutoTuningCommandFormatCount AndAlso (GLB_FitGain2Step5Display(i).ExtNo = 2 Or GLB_FitGain2Step5Display(i).ExtNo = 4) Then
                    If InStr(des, ".") <= 0 Then
                        des &= ".0#"
                    Else
                        des &= "0#"
                    End If
                End If
            End If
            dgvStep5_Index_format.Add(des)
        Next

    End Sub

    ''' <summary>
    ''' The Step 2 grid lists every command-format entry of kind m_CmdFormatKindHukaSuitei. Steps 4
    ''' and 5 get fixed rows for command entries 1, 23, 3 and 25, and Step 5 adds a fifth row built
    ''' from step-1 entry 13.
    ''' </summary>
    Private Sub InitDataGridView()
        Dim StepIndexTbl As New List(Of Integer)
        ' The designer gives these three grids no columns: name, value, unit, key, format (and scale)
        dgvStep2_Index.ColumnCount = 5 : dgvStep4_Index.ColumnCount = 6 : dgvStep5_Index.ColumnCount = 7
        ' Collects the indices of matching entries first, so the Step 2 row count can be set
        ' before any row is filled.
        For i As Integer = 0 To GLB_RealtimeAutoTuningCommandFormatCount - 1
            If GLB_RealtimeAutoTuningCommandFormat(i).Kind = m_CmdFormatKindHukaSuitei Then
                StepIndexTbl.Add(i)
            End If
        Next
        dgvStep2_Index.RowCount = StepIndexTbl.Count
        For i As Integer = 0 To StepIndexTbl.Count - 1
            dgvStep2_Index.Rows(i).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(StepIndexTbl(i)).DispName
            ' The value column starts as the text "0", not a number.
            dgvStep2_Index.Rows(i).Cells(1).Value = "0"
            dgvStep2_Index.Rows(i).Cells(2).Value = GLB_RealtimeAutoTuningCommandFormat(StepIndexTbl(i)).Unit
            dgvStep2_Index.Rows(i).Cells(3).Value = StepIndexTbl(i)
            dgvStep2_Index.Rows(i).Cells(4).Value = GLB_RealtimeAutoTuningCommandFormat(StepIndexTbl(i)).Format
        Next

        Dim cell As DataGridViewNumericUpDownCell
        Dim cell1 As DataGridViewNumericUpDownCell
        Dim cell2 As DataGridViewNumericUpDownCell

        ' Step 4 columns are name, value, unit, key, format, scale. Step 5 has an extra blank
        ' column at 2, which moves unit, key, format and scale one place to the right.
        dgvStep4_Index.RowCount = 4
        dgvStep5_Index.RowCount = 5

        dgvStep4_Index.Rows(0).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(1).DispName
        dgvStep4_Index.Rows(0).Cells(1).Value = ""
        dgvStep4_Index.Rows(0).Cells(2).Value = GLB_RealtimeAutoTuningCommandFormat(1).Unit
        dgvStep4_Index.Rows(0).Cells(3).Value = 1
        dgvStep4_Index.Rows(0).Cells(4).Value = GLB_RealtimeAutoTuningCommandFormat(1).Format
        dgvStep4_Index.Rows(0).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(1).Scale
        dgvStep5_Index.Rows(0).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(1).DispName
        ' The helper also writes the scaled default from step-1 entry 6 into Step5Stabilization by
        ' reference. The cell is swapped in first, so the value assigned next lands in the up-down
        ' cell.
        cell = InitDataGridViewNudCell(Step5Stabilization, GLB_RealtimeAutoTuningCommandFormat(1).Format, GLB_FitGain2Step1(6))
        dgvStep5_Index.Rows(0).Cells(1) = cell
        dgvStep5_Index.Rows(0).Cells(1).Value = Step5Stabilization
        dgvStep5_Index.Rows(0).Cells(1).ReadOnly = False
        dgvStep5_Index.Rows(0).Cells(1).Style = m_RowStyles(2)
        dgvStep5_Index.Rows(0).Cells(2).Value = ""
        dgvStep5_Index.Rows(0).Cells(3).Value = GLB_RealtimeAutoTuningCommandFormat(1).Unit
        dgvStep5_Index.Rows(0).Cells(4).Value = 1
        dgvStep5_Index.Rows(0).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(1).Format
        dgvStep5_Index.Rows(0).Cells(6).Value = GLB_RealtimeAutoTuningCommandFormat(1).Scale

        dgvStep4_Index.Rows(1).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(23).DispName
        dgvStep4_Index.Rows(1).Cells(1).Value = ""
        dgvStep4_Index.Rows(1).Cells(2).Value = GLB_RealtimeAutoTuningCommandFormat(23).Unit
        dgvStep4_Index.Rows(1).Cells(3).Value = 23
        dgvStep4_Index.Rows(1).Cells(4).Value = GLB_RealtimeAutoTuningCommandFormat(23).Format
        dgvStep4_Index.Rows(1).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(23).Scale
        dgvStep5_Index.Rows(1).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(23).DispName
        ' Same pattern as row 0, using step-1 entry 10 for the overshoot default and range, and a
        ' different row style.
        cell1 = InitDataGridViewNudCell(Step5Overshoot, GLB_RealtimeAutoTuningCommandFormat(23).Format, GLB_FitGain2Step1(10))
        dgvStep5_Index.Rows(1).Cells(1) = cell1
        dgvStep5_Index.Rows(1).Cells(1).Value = Step5Overshoot
        dgvStep5_Index.Rows(1).Cells(1).ReadOnly = False
        dgvStep5_Index.Rows(1).Cells(1).Style = m_RowStyles(1)
        dgvStep5_Index.Rows(1).Cells(2).Value = ""
        dgvStep5_Index.Rows(1).Cells(3).Value = GLB_RealtimeAutoTuningCommandFormat(23).Unit
        dgvStep5_Index.Rows(1).Cells(4).Value = 23
        dgvStep5_Index.Rows(1).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(23).Format
        dgvStep5_Index.Rows(1).Cells(6).Value = GLB_RealtimeAutoTuningCommandFormat(23).Scale

        dgvStep4_Index.Rows(2).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(3).DispName
        dgvStep4_Index.Rows(2).Cells(1).Value = ""
        dgvStep4_Index.Rows(2).Cells(2).Value = GLB_RealtimeAutoTuningCommandFormat(3).Unit
        dgvStep4_Index.Rows(2).Cells(3).Value = 3
        dgvStep4_Index.Rows(2).Cells(4).Value = GLB_RealtimeAutoTuningCommandFormat(3).Format
        dgvStep4_Index.Rows(2).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(3).Scale
        dgvStep5_Index.Rows(2).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(3).DispName
        ' This row keeps the grid's own text cell, set to read-only. It shows Step1Level formatted
        ' with command entry 3's format.
        dgvStep5_Index.Rows(2).Cells(1).Style.Format = GLB_RealtimeAutoTuningCommandFormat(3).Format
        dgvStep5_Index.Rows(2).Cells(1).Value = Step1Level
        dgvStep5_Index.Rows(2).Cells(1).ReadOnly = True
        dgvStep5_Index.Rows(2).Cells(2).Value = ""
        dgvStep5_Index.Rows(2).Cells(3).Value = GLB_RealtimeAutoTuningCommandFormat(3).Unit
        dgvStep5_Index.Rows(2).Cells(4).Value = 3
        dgvStep5_Index.Rows(2).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(3).Format
        dgvStep5_Index.Rows(2).Cells(6).Value = GLB_RealtimeAutoTuningCommandFormat(3).Scale

        dgvStep4_Index.Rows(3).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(25).DispName
        dgvStep4_Index.Rows(3).Cells(1).Value = ""
        dgvStep4_Index.Rows(3).Cells(2).Value = GLB_RealtimeAutoTuningCommandFormat(25).Unit
        dgvStep4_Index.Rows(3).Cells(3).Value = 25
        dgvStep4_Index.Rows(3).Cells(4).Value = GLB_RealtimeAutoTuningCommandFormat(25).Format
        dgvStep4_Index.Rows(3).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(25).Scale
        dgvStep5_Index.Rows(3).Cells(0).Value = GLB_RealtimeAutoTuningCommandFormat(25).DispName
        ' Read-only and starts at 0.
        dgvStep5_Index.Rows(3).Cells(1).Value = 0
        dgvStep5_Index.Rows(3).Cells(1).ReadOnly = True
        dgvStep5_Index.Rows(3).Cells(2).Value = ""
        dgvStep5_Index.Rows(3).Cells(3).Value = GLB_RealtimeAutoTuningCommandFormat(25).Unit
        dgvStep5_Index.Rows(3).Cells(4).Value = 25
        dgvStep5_Index.Rows(3).Cells(5).Value = GLB_RealtimeAutoTuningCommandFormat(25).Format
        dgvStep5_Index.Rows(3).Cells(6).Value = GLB_RealtimeAutoTuningCommandFormat(25).Scale

        ' This row does not come from the command table. Its key column holds
        ' GLB_RealtimeAutoTuningCommandFormatCount, one past the last command index, and its
        ' format is m_ComLevelFormat.
        dgvStep5_Index.Rows(4).Cells(0).Value = GLB_FitGain2Step1(13).name
        cell2 = InitDataGridViewNudCell(Step5ComLevel, m_ComLevelFormat, GLB_FitGain2Step1(13))
        dgvStep5_Index.Rows(4).Cells(1) = cell2
        dgvStep5_Index.Rows(4).Cells(1).Value = Step5ComLevel
        dgvStep5_Index.Rows(4).Cells(1).ReadOnly = False
        dgvStep5_Index.Rows(4).Cells(2).Value = ""
        dgvStep5_Index.Rows(4).Cells(3).Value = GLB_FitGain2Step1(13).unit
        dgvStep5_Index.Rows(4).Cells(4).Value = GLB_RealtimeAutoTuningCommandFormatCount
        dgvStep5_Index.Rows(4).Cells(5).Value = m_ComLevelFormat
        dgvStep5_Index.Rows(4).Cells(6).Value = GLB_FitGain2Step1(13).scale

    End Sub

    ''' <summary>
    ''' Makes an up-down cell from a step-1 definition. The default, increment, minimum and maximum
    ''' are each multiplied by def.scale. The scaled default is also returned through Val by
    ''' reference.
    ''' </summary>
    Private Function InitDataGridViewNudCell(ByRef Val As Decimal, pFormat As String, def As Glb0.FitGain2Step1) As DataGridViewNumericUpDownCell
        Dim ScaleStr As String = ""
        Dim cell As New DataGridViewNumericUpDownCell

        Val = def.def * def.scale
        cell.Style.Format = pFormat
        cell.Increment = def.scale
        ScaleStr = def.scale.ToString

        ' The decimal count is the number of characters after the dot, minus one if the format
        ' ends in "#". For "0.0#", the length 4 minus the 1-based dot position 2 gives 2, and the
        ' trailing "#" brings it to 1. For "0.00" it is 2.
        If InStr(pFormat, ".") > 0 Then
            cell.DecimalPlaces = pFormat.Length - InStr(pFormat, ".")
            If Strings.Right(pFormat, 1) = "#" Then
                cell.DecimalPlaces -= 1
            End If
        Else
            cell.DecimalPlaces = 0
        End If
        cell.Minimum = def.min * def.scale
        cell.Maximum = def.max * def.scale

        Return cell

    End Function

    ''' <summary>
    ''' Walks the controls of pnlStep3_Waku1 and reads each bar's position from the number after its
    ''' name prefix. Bars above txtGousei_Maximum turn transparent, bars above the cursor are drawn
    ''' at alpha 64, and the rest get full colour. With cursor 12 and maximum 20, bar 12 is full,
    ''' bar 15 is faded and bar 25 is transparent.
    ''' </summary>
    Private Sub DispBar()

        Dim gaincursor As Integer = txtGousei_Value
        Dim startRotiom As Integer

        For Each c As Control In pnlStep3_Waku1.Controls
            ' The length test makes sure something follows the 13-character prefix before
            ' Substring and CInt run. CInt raises an error if that suffix is not numeric.
            If c.Name.Length > 13 AndAlso c.Name.Substring(0, 13) = "_PnlShitaBar_" Then
                startRotiom = CInt(c.Name.Substring(13))
                If startRotiom > txtGousei_Maximum Then
                    c.BackColor = Color.Transparent
                Else
                    If startRotiom > gaincursor Then
                        c.BackColor = Color.FromArgb(64, PnlShitaBar(startRotiom).Color)
                    Else
                        c.BackColor = PnlShitaBar(startRotiom).Color
                    End If
                End If
            ElseIf c.Name.Length > 10 AndAlso c.Name.Substring(0, 10) = "_PnlUeBar_" Then
                ' Same rule for upper bars, whose prefix is 10 characters long.
                startRotiom = CInt(c.Name.Substring(10))
                If startRotiom > txtGousei_Maximum Then
                    c.BackColor = Color.Transparent
                Else
                    If startRotiom > gaincursor Then
                        c.BackColor = Color.FromArgb(64, PnlUeBar(startRotiom).Color)
                    Else
                        c.BackColor = PnlUeBar(startRotiom).Color
                    End If
                End If
            End If
        Next

        ' The response label is set only when some gain-table entry has RigiditySetting equal to
        ' the cursor. The frequency is read from the entry at index gaincursor, scaled, and
        ' formatted with the speed format.
        For i As Integer = LBound(GLB_RealtimeAutoTuningGainTable) To UBound(GLB_RealtimeAutoTuningGainTable)
            If GLB_RealtimeAutoTuningGainTable(i).RigiditySetting = gaincursor Then
                lblStep3_Outou.Text = Format(GetScalingValue(GLB_RealtimeAutoTuningGainTable(gaincursor).SpeedFrequency, GLB_RealtimeAutoTuningSpeedFormat.Scale), GLB_RealtimeAutoTuningSpeedFormat.Format)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Applies one wizard step to the form. Shared header work comes first, then per-step settings,
    ''' then the step panels are shown or hidden.
    ''' </summary>
    Private Sub Disp_Button(state As Glb0.FG_StepCondition)
        ' f becomes True once the servo status reaches Step2_SrvLock or later, or when Step 4 runs
        ' Outside. The start check boxes for steps 3 to 5 also need it.
        Dim f As Boolean = False

        If m_StatusSenni >= StatusSenni.Step2_SrvLock OrElse Step4ActSelect = Step4ActSelectType.Outside Then
            f = True
        End If

        ' The state must be stored before Disp_Flow, which reads GLB_FG_StepCondition to pick the
        ' strip range and the highlight.
        GLB_FG_StepCondition = state
        Disp_Flow()
        ' The whole wizard panel stays disabled while controls change and is enabled again at the
        ' end.
        pnlFitGain.Enabled = False
        Select Case state
            Case Glb0.FG_StepCondition.Step1
                ' Each step name is read only if the name table is long enough. Otherwise the
                ' label is blank.
                If GLB_FitGain2StepNameCount > 0 Then
                    lblStep.Text = GLB_FitGain2StepName(0).Info
                Else
                    lblStep.Text = ""
                End If
                ' Returning to Step 1 clears the start Tags, so DispChangeButton_Exe controls
                ' those check boxes again. It also disables the resets, clears the collected
                ' inputs and sets the result count back to -1.
                chkStep2_Start.Tag = False
                chkStep3_Start.Tag = False
                chkStep4_Start.Tag = False
                chkStep5_Start.Tag = False
                btnStep2_Reset.Enabled = False
                btnStep3_Reset.Enabled = False
                btnStep4_Reset.Enabled = False
                DispChangeButton_Exe(False)
                BtnStepBack.Visible = False
                InputListStep2.Clear()
                BtnStepNext.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
                btnStep5_Save.Visible = False
                ToolTip1.SetToolTip(BtnStepNext, rm.GetString("FrmFitGain2_BtnStepNext_Step1_ToolTip_Text"))
                RedispFlg = False
                Chk_Off_Click_Sub()
                InputListStep2.Clear()
                MesInertiaResult.Clear()
                MesResultCount = -1
            Case Glb0.FG_StepCondition.Step2
                If GLB_FitGain2StepNameCount > 1 Then
                    lblStep.Text = GLB_FitGain2StepName(1).Info
                Else
                    lblStep.Text = ""
                End If
                BtnStepBack.Visible = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
                ' In steps 2 to 4 the Save button is shown only from user level 2 up. Step 5
                ' always shows it.
                If GLB_UserLevel < 2 Then
                    btnStep5_Save.Visible = False
                Else
                    btnStep5_Save.Visible = True
                End If
                ToolTip1.SetToolTip(BtnStepBack, rm.GetString("FrmFitGain2_BtnStepBack_Step2_ToolTip_Text"))
                ToolTip1.SetToolTip(BtnStepNext, rm.GetString("FrmFitGain2_BtnStepNext_Step2_ToolTip_Text"))
                If fOnline Then
                    pnlStep2.Enabled = True
                    ' Online, the change buttons are enabled only after Step 2 has ended. Back
                    ' stays usable until then.
                    If Step2EndFlg Then
                        DispChangeButton_Exe(True)
                    Else
                        DispChangeButton_Exe(False)
                        BtnStepBack.Enabled = True
                    End If

                    ' Extra button setup runs only while the servo status is still at or before
                    ' Step1_SrvOff.
                    If m_StatusSenni <= StatusSenni.Step1_SrvOff Then
                        Disp_ButtonStep(StatusSenni.Step1_SrvOff)
                    End If
                Else
                    ' Offline, the step panel is locked but Back and Next stay enabled, so the
                    ' steps can still be browsed.
                    pnlStep2.Enabled = False
                    BtnStepBack.Enabled = True
                    BtnStepNext.Enabled = True
                End If
                RedispFlg = True
            Case Glb0.FG_StepCondition.Step3
                If GLB_FitGain2StepNameCount > 2 Then
                    lblStep.Text = GLB_FitGain2StepName(2).Info
                Else
                    lblStep.Text = ""
                End If
                BtnStepBack.Visible = True
                BtnStepBack.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
                If GLB_UserLevel < 2 Then
                    btnStep5_Save.Visible = False
                Else
                    btnStep5_Save.Visible = True
                End If
                ToolTip1.SetToolTip(BtnStepBack, rm.GetString("FrmFitGain2_BtnStepBack_Step3_ToolTip_Text"))
                ToolTip1.SetToolTip(BtnStepNext, rm.GetString("FrmFitGain2_BtnStepNext_Step3_ToolTip_Text"))
                If fOnline Then
                    pnlStep3.Enabled = True
                    ' Each step's start box needs the previous step ended and f set, and Next
                    ' waits for this step's own end flag. The same chain is used in steps 4 and 5.
                    chkStep3_Start.Enabled = Step2EndFlg And f
                    BtnStepNext.Enabled = Step3EndFlg
                Else
                    pnlStep3.Enabled = False
                    BtnStepNext.Enabled = True
                End If
                RedispFlg = True
            Case Glb0.FG_StepCondition.Step4
                If GLB_FitGain2StepNameCount > 3 Then
                    lblStep.Text = GLB_FitGain2StepName(3).Info
                Else
                    lblStep.Text = ""
                End If
                BtnStepBack.Visible = True
                ' In Step 4, Back is enabled only when the Inside action is selected.
                If Step4ActSelect = Step4ActSelectType.Inside Then
                    BtnStepBack.Enabled = True
                Else
                    BtnStepBack.Enabled = False
                End If
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
                If GLB_UserLevel < 2 Then
                    btnStep5_Save.Visible = False
                Else
                    btnStep5_Save.Visible = True
                End If
                ToolTip1.SetToolTip(BtnStepBack, rm.GetString("FrmFitGain2_BtnStepBack_Step4_ToolTip_Text"))
                ToolTip1.SetToolTip(BtnStepNext, rm.GetString("FrmFitGain2_BtnStepNext_Step4_ToolTip_Text"))
                If fOnline Then
                    pnlStep4.Enabled = True
                    chkStep4_Start.Enabled = Step3EndFlg And f
                    BtnStepNext.Enabled = Step4EndFlg
                    nudStep4_EndRigidity.Enabled = Step3EndFlg
                Else
                    pnlStep4.Enabled = False
                    BtnStepNext.Enabled = True
                End If
                RedispFlg = True
            Case Glb0.FG_StepCondition.Step5
                If GLB_FitGain2StepNameCount > 4 Then
                    lblStep.Text = GLB_FitGain2StepName(4).Info
                Else
                    lblStep.Text = ""
                End If
                BtnStepBack.Visible = True
                BtnStepBack.Enabled = True
                ' Next is relabelled as the end action on the last step.
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_End")
                btnStep5_Save.Visible = True
                ToolTip1.SetToolTip(BtnStepBack, rm.GetString("FrmFitGain2_BtnStepBack_Step5_ToolTip_Text"))
                ToolTip1.SetToolTip(BtnStepNext, rm.GetString("FrmFitGain2_BtnStepNext_Step5_ToolTip_Text"))
                BtnStepNext.Enabled = True

                If fOnline Then
                    pnlStep5_Trial.Enabled = Step4EndFlg
                    chkStep5_Start.Enabled = Step4EndFlg And f
                Else
                    btnStep5_Send.Enabled = False
                    pnlStep5_Trial.Enabled = False
                End If

                RedispFlg = True
            ' Any other state shows the end-of-wizard buttons and hides Back.
            Case Else
                lblStep.Text = ""
                BtnStepBack.Visible = False
                BtnStepNext.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_End")
                ToolTip1.SetToolTip(BtnStepNext, rm.GetString("FrmFitGain2_BtnStepNext_Step5_ToolTip_Text"))
                RedispFlg = False
        End Select

        ' pnlStep(i) is shown when the state's numeric value is i+1. A middle panel with the same
        ' Name as the one before it is left as it is, so two steps that share a same-named panel
        ' don't hide it after showing it.
        For i As Integer = 0 To 4
            If state = i + 1 Then
                pnlStep(i).Visible = True
            Else
                If i < 4 And i > 0 Then
                    If Not pnlStep(i).Name = pnlStep(i - 1).Name Then
                        pnlStep(i).Visible = False
                    End If
                Else
                    pnlStep(i).Visible = False
                End If
            End If
        Next

        pnlFitGain.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the five flow labels with step titles from startNo onward, highlights the current
    ''' step, and shows arrows between steps up to Step5.
    ''' </summary>
    Private Sub Disp_Flow()

        Dim startNo As Integer
        Dim curno As Integer
        ' While the current step fits in the label count, the strip starts at Step1. Otherwise it
        ' starts four back, so the current step is last: state 7 starts the strip at 3. PicArrow0
        ' then shows that earlier steps exist.
        If GLB_FG_StepCondition <= lblFlow.Length Then
            startNo = Glb0.FG_StepCondition.Step1
        Else
            startNo = GLB_FG_StepCondition - 4
        End If
        Dim endNo As Glb0.FG_StepCondition = Glb0.FG_StepCondition.Step5
        ' "{0,3} / {1,-3}" right-aligns the current step and left-aligns the total in 3-wide
        ' fields, for example "  3 / 5  ".
        lblStepNo.Text = String.Format("{0,3} / {1,-3}", CInt(GLB_FG_StepCondition), CInt(endNo))
        If startNo <= 1 Then
            PicArrow0.Visible = False
        Else
            PicArrow0.Visible = True
        End If

        Dim name As String = rm.GetString("FrmFitGain_StepTitle")

        curno = startNo
        For i As Integer = 0 To 4

            ' No arrow is drawn after the label for the last step or any later one.
            If curno >= endNo Then
                picArrow(i).Visible = False
            Else
                picArrow(i).Visible = True
            End If

            ' Labels for numbers 6 and up are hidden.
            If curno >= 6 Then
                lblFlow(i).Visible = False
            Else
                ' A number with no name entry gets the generic title plus the number. Otherwise
                ' the label shows StepNo and Title on two lines.
                If curno > GLB_FitGain2StepNameCount Then
                    lblFlow(i).Text = name & curno.ToString
                Else
                    lblFlow(i).Text = name & GLB_FitGain2StepName(curno - 1).StepNo.ToString & vbCrLf & GLB_FitGain2StepName(curno - 1).Title
                End If
                lblFlow(i).Visible = True
                If GLB_FG_StepCondition = curno Then
                    lblFlow(i).BackColor = m_SelectionBackColor
                    lblFlow(i).ForeColor = m_SelectionForeColor
                Else
                    lblFlow(i).BackColor = m_BackColor
                    lblFlow(i).ForeColor = m_ForeColor
                End If
            End If

            curno += 1
        Next
        ' Refresh redraws the flow layout at once, instead of waiting for the next paint.
        tlpFlow.Refresh()
    End Sub

    ''' <summary>
    ''' A check box whose Tag is True keeps its current Enabled setting. The Step 1 reset sets every
    ''' Tag to False, so all of them follow state again.
    ''' </summary>
    Private Sub DispChangeButton_Exe(state As Boolean)

        If Not chkStep3_Start.Tag Then
            chkStep3_Start.Enabled = state
        End If
        If Not chkStep4_Start.Tag Then
            chkStep4_Start.Enabled = state
        End If
        If Not chkStep5_Start.Tag Then
            chkStep5_Start.Enabled = state
        End If

        DispChangeButton(state)

    End Sub

#End Region

End Class
End Namespace

' Builds and runs the step-by-step screens of the gain-fitting form. It fills the Step 2 status
' grid, the Step 3 Y-axis list and the Step 4 index and filter combos from global tables. It
' creates a rigidity chart and a mode chart, each with one area, a horizontal time-line annotation
' and a range/point series pair. It switches the visible step panel, the flow labels and the
' navigation buttons as m_StatusStep changes. Back and Next move the step by one, reset per-step
' state (flags, chart points, move_pattern, fg_result), call Disp_Button and then ReDispFitGain.
' Control Tag values act as flags: a True Tag on a command button freezes its Enabled state, and a
' True Tag on the Y-axis combo defers redraws while its list is open.
Imports System.Windows.Forms.DataVisualization.Charting

Namespace Project1
Partial Class FrmFitGain
    Inherits System.Windows.Forms.Form

#Region " Private Sub "

    ''' <summary>
    ''' Appends one grid row for each GLB_FitGainStep2 entry with non-empty Content, in array order,
    ''' and colours the state cell with the entry's Color. Rows are added to the existing RowCount,
    ''' so a second call would duplicate them.
    ''' </summary>
    Private Sub InitStep2()

        'ボタンの面数表示エリアのフォント
        Dim FT As Font = AppFonts.SmallFont(False)
        lblStep2_AvgLbl.Font = FT
        lblStep2_MaxLbl.Font = FT
        lblStep2_MinLbl.Font = FT
        lblStep2_StaLbl.Font = FT

        Dim DGV As DataGridView = dgvStep2
        ' 折り返し表示を有効化
        DGV.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        Dim i As Integer
        Dim r As Integer
        ' LBound is used, so element 0 is included whenever the array has one.
        For i = LBound(Glb0.GLB_FitGainStep2) To UBound(Glb0.GLB_FitGainStep2)

            If Glb0.GLB_FitGainStep2(i).Content <> "" Then
                Dim CellStyle As New DataGridViewCellStyle
                CellStyle.ForeColor = m_TextDataColor
                CellStyle.BackColor = Glb0.GLB_FitGainStep2(i).Color
                DGV.RowCount += 1
                r = DGV.RowCount - 1
                DGV.Item("dgvCState", r).Value = Glb0.GLB_FitGainStep2(i).Status
                DGV.Item("dgvCContent", r).Value = Glb0.GLB_FitGainStep2(i).Content
                DGV.Item("dgvCState", r).Style = CellStyle
                ' Every added row starts hidden and is shown elsewhere when its state applies.
                DGV.Rows(r).Visible = False
            End If

        Next
        DGV = Nothing

    End Sub

    ''' <summary>
    ''' 表示する指標名変更処理
    ''' </summary>
    Private Sub InitIndex()

        'データインデックス選択用COBに格納するソースのデータ
        Dim ComboSource As New List(Of indexdata)
        ' The header list always starts with the key -1 "#" entry, so position 0 of each header
        ' combo means no header.
        dgvStep4_Index_Header = New List(Of indexdata)
        'ヘッダーなし
        dgvStep4_Index_Header.Add((New indexdata(-1, "", "#")))

        ' Selection colours equal the normal colours, so column headers do not change colour when
        ' selected.
        Dim HeaderStyle As New DataGridViewCellStyle()
        HeaderStyle.BackColor = SystemColors.Control
        HeaderStyle.ForeColor = SystemColors.ControlText
        HeaderStyle.SelectionBackColor = SystemColors.Control
        HeaderStyle.SelectionForeColor = SystemColors.ControlText

        With dgvStep4
            .ColumnHeadersDefaultCellStyle = HeaderStyle
            ' The grid is fixed at four rows. Each row's Select cell starts False and read-only
            ' even though the column itself is editable. The rank cell takes picMap(Ver), so
            ' picMap needs at least four entries.
            .RowCount = 4
            '「選択」
            .Columns.Item("dgvCSelect").HeaderText = rm.GetString("FrmFitGain_dgvStep4_0_Name")
            .Columns.Item("dgvCSelect").ReadOnly = False
            '順位
            .Columns.Item("dgvCRank").HeaderText = rm.GetString("FrmFitGain_dgvStep4_1_Name")
            .Columns.Item("dgvCRank").ReadOnly = True
            For Ver As Integer = 0 To .RowCount - 1
                .Rows(Ver).Cells("dgvCSelect").Value = False
                .Rows(Ver).Cells("dgvCSelect").ReadOnly = True
                .Rows(Ver).Cells("dgvCRank").Value = picMap(Ver)
            Next Ver

            .Columns.Item("dgvCRigidity").HeaderText = rm.GetString("FrmFitGain_dgvStep4_2_Name")
            .Columns.Item("dgvCRigidity").ReadOnly = True
            .Columns.Item("dgvCMode").HeaderText = rm.GetString("FrmFitGain_dgvStep4_3_Name")
            .Columns.Item("dgvCMode").ReadOnly = True
            .Columns.Item("dgvCIndex1").ReadOnly = True
            .Columns.Item("dgvCIndex2").ReadOnly = True
            .Columns.Item("dgvCIndex3").ReadOnly = True
            .Columns.Item("dgvCIndex4").ReadOnly = True
        End With

        'データインデックスをコンボボックスのリストに読込
        Dim Name As String
        Dim Form As String
        ' Starts at 1, so element 0 of the format table is never offered. Sta becomes the Key of
        ' each indexdata, which ties a combo item back to its table position.
        For Sta As Integer = 1 To UBound(Glb0.GLB_RealtimeAutoTuningCommandFormat)
            With Glb0.GLB_RealtimeAutoTuningCommandFormat(Sta)
                'データインデックス名
                Name = .DispName & " [" & .Unit & "]"
                'フォーマット
                Form = .Format

                ' Extends the display format from Scale: Scale 0.5 appends "0#", Scale 2 appends
                ' ".0#", and Scale 10 or more leaves Format unchanged.
                If .Scale < 1.0 Then
                    Form = Form & "0#"
                ElseIf .Scale < 10 Then
                    Form = Form & ".0#"
                End If
                'データインデックスフォーマットの選択対象に含めるか判断
                If .Kind = m_CmdFormatKindEasyMonitor Then
                    ComboSource.Add((New indexdata(Sta, Name, Form)))
                    dgvStep4_Index_Header.Add((New indexdata(Sta, Name, Form)))
                Else
                    If Glb0.GLB_UserLevel >= EnumUserLevel.Maker Then
                        ComboSource.Add((New indexdata(Sta, Name, Form)))
                    End If
                End If
            End With
        Next Sta

        ' The Y-axis combo is bound only when at least one entry qualifies; otherwise its
        ' SelectedIndex stays unset, and that value is what is stored as SelectDataIndex.
        If ComboSource.Count > 0 Then
            With cobStep3_AxisY
                .DisplayMember = "Value"
                .ValueMember = "Key"
                .DataSource = ComboSource
                .SelectedIndex = 0
            End With
        End If
        'ヘッダとして使用する内容を使用可能とする
        For i As Integer = 0 To 3
            With cobStep4_Index(i)
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' Each of the four header combos gets its own copy of the list. Combos bound to
                ' one shared list would share a position, so picking in one would move the others.
                .DataSource = New List(Of indexdata)(dgvStep4_Index_Header)
            End With
        Next
        'ComboBox内の最初の一致項目のインデックス
        SelectDataIndex = cobStep3_AxisY.SelectedIndex

    End Sub

    ''' <summary>
    ''' For each of the four filter rows, fills the three combos from the global arrays and stores
    ''' each array's first element in Tag; the limit spinner's Tag starts at 0. Element (0) is read
    ''' directly, so each array must be non-empty. Then the condition combo is filled with
    ''' GLB_FitGainStep4 names, and the first name is selected and shown.
    ''' </summary>
    Private Sub InitStep4()
        For Sta As Integer = 0 To 3

            cobStep4_Ext(Sta).Items.AddRange(Glb0.GLB_FitGainCombo1)
            cobStep4_Ext(Sta).Tag = Glb0.GLB_FitGainCombo1(0)

            cobStep4_Sort(Sta).Items.AddRange(Glb0.GLB_FitGainCombo2)
            cobStep4_Sort(Sta).Tag = Glb0.GLB_FitGainCombo2(0)

            cobStep4_LimCond(Sta).Items.AddRange(Glb0.GLB_FitGainCombo3)
            cobStep4_LimCond(Sta).Tag = Glb0.GLB_FitGainCombo3(0)

            nudStep4_LimVal(Sta).Tag = 0

        Next

        '気になるケース
        Dim CaseName As New List(Of String)
        For Each St4 In Glb0.GLB_FitGainStep4
            CaseName.Add(St4.Name)
        Next

        ' With no conditions, the combo stays empty and lblStep1_Info keeps its text.
        If CaseName.Count > 0 Then
            cobStep4_Condition.Items.AddRange(CaseName.ToArray)
            cobStep4_Condition.SelectedIndex = 0
            lblStep1_Info.Text = Glb0.GLB_FitGainStep4(0).Name
        End If

    End Sub

#Region " グラフ "

#Region " 初期化 "

    ''' <summary>
    ''' Creates the rigidity chart in column 0 and the mode chart in column 1 of tlpChart, with
    ''' layout suspended until both are complete. Areas are set up first because the annotations
    ''' clip to the area named m_Chart.
    ''' </summary>
    Private Sub InitChart()

        Me.SuspendLayout()

        rg_chart = New Chart()
        ' Controls.Add with a column and row is what places the chart in its table cell.
        rg_chart.Parent = tlpChart
        tlpChart.Controls.Add(rg_chart, 0, 0)

        'アンチエイリアス
        rg_chart.AntiAliasing = AntiAliasingStyles.Graphics

        '枠の色はデフォルトでもいいけど一応
        rg_chart.BorderlineColor = Color.Black

        'グラフの外枠まわり
        rg_chart.BorderSkin.PageColor = Color.Transparent
        rg_chart.BorderSkin.SkinStyle = BorderSkinStyle.Sunken

        'コントロールの拡大にあわせてグラフのサイズも拡大
        rg_chart.Dock = DockStyle.Fill
        rg_chart.Padding = New Padding(0)
        rg_chart.Margin = New Padding(0)

        'Chartエリアの設定
        Me.SetChartArea(ChartNo.Rigidity)

        '右クリックを有効化
        rg_chart.ContextMenuStrip = CmsRgChart

        'モードチャート
        md_chart = New Chart()
        md_chart.Parent = tlpChart
        tlpChart.Controls.Add(md_chart, 1, 0)

        'アンチエイリアス
        md_chart.AntiAliasing = AntiAliasingStyles.Graphics

        '枠の色はデフォルトでもいいけど一応
        md_chart.BorderlineColor = Color.Black

        'グラフの外枠まわり
        md_chart.BorderSkin.PageColor = Color.Transparent
        md_chart.BorderSkin.SkinStyle = BorderSkinStyle.Sunken

        'コントロールの拡大にあわせてグラフのサイズも拡大
        md_chart.Dock = DockStyle.Fill
        md_chart.Padding = New Padding(0)
        md_chart.Margin = New Padding(0)

        'Chartエリアの設定
        Me.SetChartArea(ChartNo.Mode)

        '右クリックを有効化
        md_chart.ContextMenuStrip = CmsMdChart

        ' Annotations and series are added only after both charts have their areas.
        Me.SetChartAnnotation(ChartNo.Rigidity)
        Me.SetChartAnnotation(ChartNo.Mode)

        Me.SetChartSeries(ChartNo.Rigidity)
        Me.SetChartSeries(ChartNo.Mode)

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' チャートのエリアを設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetChartArea(ByVal index As ChartNo)

        ' Both charts get an area with the same name, m_Chart. ClipToChartArea and the
        ' ChartAreas(0) lookups depend on it.
        Dim cha As New ChartArea()
        cha.Name = m_Chart

        'Chartエリア背景のグラデーション
        cha.BackGradientStyle = GradientStyle.DiagonalLeft
        cha.BackSecondaryColor = Color.LightGray

        'Chartエリア枠のスタイル
        cha.BorderDashStyle = ChartDashStyle.Solid

        'Chartエリアの位置　背景要素と余白を除外する % 単位　
        cha.Position.Height = 90
        cha.Position.Width = 90
        cha.Position.X = 5
        cha.Position.Y = 5

        'X軸設定
        cha.AxisX.LabelStyle.Format = "#0"
        cha.AxisX.IsStartedFromZero = False
        cha.AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount


        ' 最後の値ラベル の設定で　True の場合　余白部に　|   が表示されるが　変数などによっては表示されない場合がある。
        '　ｘ軸を　細かくして、 X軸に「　|    あとラベル「の表示　を制御したい 必要がある
        '　これが出来ないとラベルに整合性がとれない
        cha.AxisX.IsMarginVisible = False  ' ラベルの間のマージン

        cha.AxisX.IsMarksNextToAxis = False

        cha.AxisX.LabelStyle.IsEndLabelVisible = False

        '目盛り線の色と線種の指定
        cha.AxisX.MajorGrid.LineColor = Color.Gray
        cha.AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Dash

        'Ｘ軸目散
        cha.AxisX.MajorTickMark.Size = 2
        cha.AxisX.MajorTickMark.TickMarkStyle = TickMarkStyle.AcrossAxis

        cha.AxisX.ScaleView.SmallScrollMinSize = 1
        cha.AxisX.ScrollBar.ButtonStyle = ScrollBarButtonStyles.SmallScroll
        cha.AxisX.ScrollBar.IsPositionedInside = False

        cha.AxisX.TitleFont = AppFonts.ChartFont(False)

        'Y1軸
        cha.AxisY.IsStartedFromZero = False
        cha.AxisY.IntervalAutoMode = IntervalAutoMode.VariableCount
        cha.AxisY.IsMarksNextToAxis = False

        '目盛り線の色と線種の指定
        cha.AxisY.MajorGrid.LineColor = Color.Gray
        cha.AxisY.MajorGrid.LineDashStyle = ChartDashStyle.Dash
        cha.AxisY.MajorTickMark.Size = 2
        cha.AxisY.MajorTickMark.TickMarkStyle = TickMarkStyle.AcrossAxis

        cha.AxisY.MinorTickMark.Enabled = True
        cha.AxisY.MinorTickMark.TickMarkStyle = TickMarkStyle.AcrossAxis
        cha.AxisY.ScrollBar.ButtonStyle = ScrollBarButtonStyles.SmallScroll

        cha.AxisY.ScrollBar.IsPositionedInside = False
        cha.AxisY.TitleFont = AppFonts.ChartFont(False)

        cha.CursorX.IsUserSelectionEnabled = True
        cha.CursorX.SelectionColor = Color.Yellow

        cha.CursorY.IsUserSelectionEnabled = True
        cha.CursorY.SelectionColor = Color.Yellow

        If index = ChartNo.Rigidity Then

            ' The X range is the Step1 entry 3 min/max padded by one on each side. For example,
            ' min 1 and max 31 give an axis of 0 to 32 with a label every 2. The cursor interval
            ' matches, so user selections snap to the same step.
            cha.AxisX.Interval = 2
            cha.AxisX.Minimum = Glb0.GLB_FitGainStep1(3).min - 1
            cha.AxisX.Maximum = Glb0.GLB_FitGainStep1(3).max + 1

            cha.CursorX.Interval = 2

            ' ChartAreas(0) right after Add is this area, because InitChart adds one area per
            ' chart.
            rg_chart.ChartAreas.Add(cha)

            'x軸タイトル設定
            rg_chart.ChartAreas(0).AxisX.Title = rm.GetString("FrmFitGain_Chart1_AxisX_Title")

        ElseIf index = ChartNo.Mode Then

            ' The mode chart uses Step1 entry 4 for its range and steps by 1 instead of 2.
            cha.AxisX.Interval = 1
            cha.AxisX.Minimum = Glb0.GLB_FitGainStep1(4).min - 1
            cha.AxisX.Maximum = Glb0.GLB_FitGainStep1(4).max + 1

            cha.CursorX.Interval = 1

            md_chart.ChartAreas.Add(cha)

            'x軸タイトル設定
            md_chart.ChartAreas(0).AxisX.Title = rm.GetString("FrmFitGain_Chart2_AxisX_Title")
        End If

    End Sub

    ''' <summary>
    ''' 注釈のエリアを設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetChartAnnotation(ByVal index As ChartNo)

        ' A horizontal line across the whole area marks the time value. It is named m_Time so
        ' ClrChartSeriesData can find it by name.
        Dim line_anno As New HorizontalLineAnnotation()
        line_anno.ClipToChartArea = m_Chart
        line_anno.IsInfinitive = True
        line_anno.LineColor = m_TimeColor
        line_anno.Name = m_Time
        line_anno.YAxisName = "ChartArea\rY"
        ' The Y position is read from nudStep1_Time once, at creation.
        line_anno.AnchorY = CType(nudStep1_Time.Value, Double)

        If index = ChartNo.Rigidity Then
            rg_chart.Annotations.Add(line_anno)
        Else
            md_chart.Annotations.Add(line_anno)
        End If

    End Sub

    ''' <summary>
    ''' チャートのシリーズを設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetChartSeries(ByVal index As ChartNo)

        '範囲（棒）
        Dim shuhenrange As New Series()
        shuhenrange.ChartType = SeriesChartType.RangeColumn
        shuhenrange.Name = m_Range
        shuhenrange("DrawingStyle") = "Cylinder" '円柱スタイル
        shuhenrange("MaxPixelPointWidth") = "25" '棒の幅は最大25ピクセル

        '基準（点）
        Dim shuhenpoint As New Series()
        shuhenpoint.ChartType = SeriesChartType.Point
        shuhenpoint.Name = m_Point
        shuhenpoint.MarkerSize = 10
        shuhenpoint.MarkerStyle = MarkerStyle.Circle
        shuhenpoint.MarkerColor = Color.Yellow
        shuhenpoint.MarkerBorderColor = Color.Green

        ' An index other than the two chart values adds nothing, and the new series are dropped.
        If index = ChartNo.Rigidity Then
            rg_chart.Series.Add(shuhenrange)
            rg_chart.Series.Add(shuhenpoint)
        ElseIf index = ChartNo.Mode Then
            md_chart.Series.Add(shuhenrange)
            md_chart.Series.Add(shuhenpoint)
        End If

    End Sub

    ''' <summary>
    ''' チャートのシリーズをクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClrChartSeriesData(ByVal index As ChartNo)

        ' Only points are cleared and the time line hidden; the series and the annotation stay, so
        ' they can be filled again without rebuilding.
        If index = ChartNo.Rigidity Then
            rg_chart.Series(m_Range).Points.Clear()
            rg_chart.Series(m_Point).Points.Clear()
            rg_chart.Annotations(m_Time).Visible = False
        ElseIf index = ChartNo.Mode Then
            md_chart.Series(m_Range).Points.Clear()
            md_chart.Series(m_Point).Points.Clear()
            md_chart.Annotations(m_Time).Visible = False
        End If

    End Sub

#End Region


#End Region

#Region " 表示切替時の処理 "

    ''' <summary>
    ''' m_StatusStep is set before Disp_Flow because Disp_Flow reads it. The panel is disabled while
    ''' controls change and enabled again at the end. Within each case, later assignments override
    ''' those made by DispChangeButton_Exe, so their order matters.
    ''' </summary>
    Private Sub Disp_Button(ByVal state As StatusStep)
        m_StatusStep = state
        Disp_Flow()


        pnlFitGain.Enabled = False

        Select Case state
            Case StatusStep.Step1
                lblStep_Time.Visible = False
                nudStep_Time.Visible = False
                lblStep.Text = Glb0.GLB_FitGainStepName(0).Info

                ' Clearing the Tags first lets the following DispChangeButton_Exe(False) really
                ' disable the three command buttons.
                CmdFitGain.Tag = False
                CmdRetry.Tag = False
                CmdRetryAll.Tag = False
                Me.DispChangeButton_Exe(False)

                BtnStepBack.Visible = False

                ' DispChangeButton_Exe just disabled Next, so it is re-enabled here.
                BtnStepNext.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")

                'ステップ1の選択状態を反映する
                Call Me.SetStep1Option()
            Case StatusStep.Step2
                ' Step 2 carries the Step 1 time value into the shared time spinner.
                Me.nudStep_Time.Value = Me.nudStep1_Time.Value
                lblStep_Time.Visible = False
                nudStep_Time.Visible = False
                ' Step name entries are read only when the count covers them; otherwise the info
                ' text is blank. Steps 3 and 4 use the same guard.
                If Glb0.GLB_FitGainStepNameCount > 1 Then
                    lblStep.Text = Glb0.GLB_FitGainStepName(1).Info
                Else
                    lblStep.Text = ""
                End If

                CmdFitGain.Tag = False
                CmdRetry.Tag = False
                CmdRetryAll.Tag = False
                Me.DispChangeButton_Exe(False)

                BtnStepBack.Visible = True
                BtnStepBack.Enabled = True

                BtnStepNext.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
            Case StatusStep.Step3
                lblStep_Time.Visible = True
                nudStep_Time.Enabled = False
                nudStep_Time.Visible = True
                If Glb0.GLB_FitGainStepNameCount > 2 Then
                    lblStep.Text = Glb0.GLB_FitGainStepName(2).Info
                Else
                    lblStep.Text = ""
                End If

                'Step3（ゲイン調整&データ収集）のステップは終わっているか？
                Me.DispChangeButton_Exe(Step3EndFlg)

                ' The command buttons follow Step3EndFlg, except CmdFitGain, which is then set
                ' from the online state. Tags are not reset in this case, so buttons with a True
                ' Tag keep their state.
                CmdFitGain.Enabled = fOnline

                BtnStepBack.Visible = True
                BtnStepBack.Enabled = True

                BtnStepNext.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
            Case StatusStep.Step4
                lblStep_Time.Visible = True
                nudStep_Time.Enabled = True
                nudStep_Time.Visible = True
                If Glb0.GLB_FitGainStepNameCount > 3 Then
                    lblStep.Text = Glb0.GLB_FitGainStepName(3).Info
                Else
                    lblStep.Text = ""
                End If

                ' On Step 4, Send and Next (now labelled End) are available only if step 3
                ' finished, and EEP always starts disabled.
                BtnStep4_EEP.Enabled = False
                BtnStep4_Send.Enabled = Step3EndFlg

                BtnStepBack.Visible = True
                BtnStepNext.Enabled = Step3EndFlg

                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_End")
            ' Any other state, such as None, hides the time controls and Back and leaves only End
            ' enabled.
            Case Else
                lblStep_Time.Visible = False
                nudStep_Time.Visible = False
                lblStep.Text = ""

                BtnStepBack.Visible = False

                BtnStepNext.Enabled = True
                BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_End")
        End Select

        ' pnlStep(i) is shown only when the state value equals i + 1. For example, a state value
        ' of 1 shows pnlStep(0), and a state outside 1 to 4 hides all four.
        For i As Integer = 0 To 3
            If state = i + 1 Then
                pnlStep(i).Visible = True
            Else
                pnlStep(i).Visible = False
            End If
        Next

        pnlFitGain.Enabled = True

    End Sub

    ''' <summary>
    ''' The four flow labels show a window that starts one step before the current one, but never
    ''' below Step1. For example, a current value of 3 gives a start of 2, so the labels read 2, 3
    ''' and 4, and the fourth (5) is hidden by the i &gt;= 5 test. PicArrow0 shows only when the
    ''' window starts after Step1, marking earlier steps.
    ''' </summary>
    Private Sub Disp_Flow()
        Dim statusstep_temp As StatusStep
        If m_StatusStep <= StatusStep.Step1 Then
            statusstep_temp = StatusStep.Step1
        Else
            statusstep_temp = CType(m_StatusStep - 1, StatusStep)
        End If

        Const SmaxStep As StatusStep = StatusStep.Step4

        If statusstep_temp <= StatusStep.Step1 Then
            PicArrow0.Visible = False
        Else
            PicArrow0.Visible = True
        End If

        'ステップ表示
        Dim strflow As String
        strflow = rm.GetString("FrmFitGain_StepTitle")
        Dim i As Integer
        i = CInt(statusstep_temp)

        For LoopIndex As Integer = 0 To 3
            ' The arrow after a label is hidden once that label's step reaches Step4.
            If i >= CInt(SmaxStep) Then
                picArrow(LoopIndex).Visible = False
            Else
                picArrow(LoopIndex).Visible = True
            End If

            If i >= 5 Then
                lblFlow(LoopIndex).Visible = False
            Else
                ' Steps beyond the named-step count show only the title and the number. Named
                ' steps show StepNo and Title on two lines, read from entry i - 1.
                If i > Glb0.GLB_FitGainStepNameCount Then
                    lblFlow(LoopIndex).Text = strflow & i.ToString
                Else
                    lblFlow(LoopIndex).Text = strflow & Glb0.GLB_FitGainStepName(i - 1).StepNo.ToString & Chr(13) & Chr(10) & Glb0.GLB_FitGainStepName(i - 1).Title
                End If

                lblFlow(LoopIndex).Visible = True

                ' Only the label for the current step gets the selection colours.
                If m_StatusStep = i Then
                    lblFlow(LoopIndex).BackColor = m_SelectionBackColor
                    lblFlow(LoopIndex).ForeColor = m_SelectionForeColor
                Else
                    lblFlow(LoopIndex).BackColor = m_BackColor
                    lblFlow(LoopIndex).ForeColor = m_ForeColor
                End If
            End If
            i += 1
        Next

        ' Refresh repaints the flow area at once instead of waiting for the next paint.
        tlpFlow.Refresh()

    End Sub

    ''' <summary>
    ''' A True Tag on a command button keeps its Enabled state unchanged; a False Tag lets state set
    ''' it. Back, Next and the map grid always follow state through DispChangeButton.
    ''' </summary>
    Private Sub DispChangeButton_Exe(ByVal state As Boolean)
        If Not CmdFitGain.Tag Then
            CmdFitGain.Enabled = state
        End If
        If Not CmdRetry.Tag Then
            CmdRetry.Enabled = state
        End If
        If Not CmdRetryAll.Tag Then
            CmdRetryAll.Enabled = state
        End If
        DispChangeButton(state)
    End Sub

    Private Sub DispChangeButton(ByVal state As Boolean)
        BtnStepBack.Enabled = state
        BtnStepNext.Enabled = state
        dgvFitGainMap.Enabled = state
    End Sub

#End Region

#Region " 戻るNextボタン処理 "

    ''' <summary>
    ''' 各ステップ後退ボタン押下時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnStepBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnStepBack.Click
        ' StopFlg stays True for the whole transition and is reset on every exit path, including a
        ' cancelled confirmation.
        StopFlg = True

        Select Case m_StatusStep
            Case StatusStep.Step3
                Dim txt1 As String = rm.GetString("FrmFitGain_BtnStepBack_STEP3").ToString
                Dim txt2 As String = "よろしいですか？"
                ' Or evaluates both sides, so the dialog is always shown, and the step is checked
                ' again after it returns. Either a No answer or a None step cancels the move.
                If Not uty.UTY_Sure(txt1, txt2) Or m_StatusStep = StatusStep.None Then
                    StopFlg = False
                    Exit Sub
                End If

                'Step3が完了していない場合
                Step3EndFlg = False

                '下限到達済みフラグクリア
                RgUnderFlg = False

                ' Leaving step 3 discards its progress: the flags are cleared, the toggle buttons
                ' unchecked and the chart points removed. Rigidity and mode return to their
                ' initial values, and move_pattern is rebuilt from the Step 1 inputs.
                CmdFitGain.Checked = False
                CmdRetry.Checked = False
                CmdRetryAll.Checked = False

                Me.ClrChartSeriesData(ChartNo.Rigidity)
                Me.ClrChartSeriesData(ChartNo.Mode)

                '初期表示
                '１．剛性の初期化
                '２．レベルの初期化
                Call Me.InitRigidityAndMode()

                ' Built after InitRigidityAndMode so it takes the values just reset.
                move_pattern = New FitGainChk(nudStep1_INP.Value, nudStep1_Count.Value, InitRigidity, InitLevel, InitMode)

        End Select


        '前のステップを表示する
        Call Me.Disp_Button(CInt(m_StatusStep - 1))

        ' Released only after the previous step's screen is shown; ReDispFitGain then redraws for
        ' that step.
        StopFlg = False

        ReDispFitGain()

    End Sub

    ''' <summary>
    '''　各ステップ次ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnStepNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnStepNext.Click

        ' The step is copied first because Disp_Button changes m_StatusStep before the function
        ' ends.
        StopFlg = True

        Dim CurrentStep As StatusStep = m_StatusStep

        Select Case CurrentStep
            Case StatusStep.Step1
                'グラフのX軸タイトルを設定
                rg_chart.ChartAreas(0).AxisX.Title = rm.GetString("FrmFitGain_Chart1_AxisX_Title") & "(" & rm.GetString("FrmFitGain_Chart2_AxisX_Title") & " = " & InitMode.ToString & ")"

                ' Leaving Step 1 builds move_pattern from the Step 1 spinners and the current
                ' initial values. The rigidity axis title gains the mode value, for example
                ' "title(mode title = 3)".
                move_pattern = New FitGainChk(nudStep1_INP.Value, nudStep1_Count.Value, InitRigidity, InitLevel, InitMode)

            Case StatusStep.Step2
                ' Step 2 counts as done only when the status label is Lime; otherwise the user
                ' must confirm skipping it.
                If lblStep2_Sta.BackColor <> Color.Lime Then
                    Dim txt1 As String = rm.GetString("FrmFitGain_BtnStepNext_Step2_SkipMsg")
                    Dim txt2 As String = "よろしいですか？"
                    If Not uty.UTY_Sure(txt1, txt2) Or m_StatusStep = StatusStep.None Then
                        StopFlg = False
                        Exit Sub
                    End If
                End If
                'グラフのインデックス
                sel_rg_index = -1
                sel_md_index = -1
                'ゲイン調整が完了しているかのフラグ
                Step3EndFlg = False

                '下限到達済みフラグクリア
                RgUnderFlg = False

                ' Entering step 3 clears the chart selections and completion flags and resets the
                ' retry-all caption. fg_result is built from move_pattern.at_rigidity, so
                ' move_pattern must already exist from Step 1 or from Back on step 3. The choice
                ' list starts empty and the map ranks are cleared.
                CmdRetryAll.Text = rm.GetString("FrmFitGain_CmdRetryAll_Start")
                fg_result = New FitGainExe(nudStep1_INP.Value, nudStep1_Count.Value, move_pattern.at_rigidity, InitLevel, InitMode)
                fg_choice = New List(Of FrmFitGain.fgdata)
                Call ClrFitGainMapRank()

            Case StatusStep.Step3
                If Step3EndFlg = False Then
                    Dim txt1 As String = rm.GetString("FrmFitGain_BtnStepNext_Step3_SkipMsg")
                    Dim txt2 As String = "よろしいですか？"
                    If Not uty.UTY_Sure(txt1, txt2) Or m_StatusStep = StatusStep.None Then
                        StopFlg = False
                        Exit Sub
                    End If
                End If

                ' Step 4 contents are prepared before the panel switch, with sw passed as False.
                Dim sw As Boolean = False
                Call ReDispFitGain_Step4(sw)

            ' Next on Step 4 closes the form and returns before any display change or redraw.
            Case StatusStep.Step4
                'ステップ4の時、次に進むには終了するだけ
                StopFlg = False
                Me.Close()
                Exit Sub

        End Select

        ' If the next value is StepMax, Step1 is shown instead; otherwise the screen moves one
        ' step forward.
        Dim nextindex As StatusStep = CType(CurrentStep + 1, StatusStep)
        If nextindex = StatusStep.StepMax Then
            Disp_Button(StatusStep.Step1)
        Else
            Disp_Button(nextindex)
        End If

        StopFlg = False

        ReDispFitGain()
    End Sub

    ''' <summary>
    ''' If a spinner's text was cleared when focus leaves, it is refilled from Value. sender is
    ''' accessed late-bound, so the same handler serves all three spinners.
    ''' </summary>
    Private Sub nud_Leave(sender As Object, e As EventArgs) Handles _
        nudStep1_Time.Leave, _
        nudStep1_Count.Leave, _
        nudStep1_INP.Leave

        If sender.text = "" Then
            sender.text = sender.value
        End If

    End Sub

    Private Sub cbxStep1_CheckedChanged(sender As Object, e As EventArgs) Handles _
        cbxStep1_Over.CheckedChanged, _
        cbxStep1_INP.CheckedChanged

        Call Me.cbxStep1_CheckedChanged_Sub()

    End Sub

    ''' <summary>
    ''' Encodes the Step 1 options as bits, INP = 2 and Over = 1; for example, INP checked and Over
    ''' unchecked gives 2. The first condition whose Step1 equals that code sets the info text and
    ''' picStep1(s1), so picStep1 needs four images. The condition combo is changed only while on
    ''' Step 1. With no match, nothing changes.
    ''' </summary>
    Private Sub cbxStep1_CheckedChanged_Sub()

        Dim s1 As Integer = 0

        If cbxStep1_INP.Checked Then
            s1 += 2
        End If
        If cbxStep1_Over.Checked Then
            s1 += 1
        End If

        For i As Integer = 0 To Glb0.GLB_FitGainStep4Count - 1
            If Glb0.GLB_FitGainStep4(i).Step1 = s1 Then
                If Me.m_StatusStep = StatusStep.Step1 Then
                    cobStep4_Condition.SelectedIndex = i
                End If
                lblStep1_Info.Text = Glb0.GLB_FitGainStep4(i).Name
                PicStep1_Info.Image = picStep1(s1)
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Decodes the selected condition's Step1 code back into the check boxes, the reverse of
    ''' cbxStep1_CheckedChanged_Sub. For example, 3 checks both and 1 checks only Over. A code
    ''' outside 0 to 3 leaves the boxes as they are and recomputes from them.
    ''' </summary>
    Private Sub SetStep1Option()

        Dim i As Integer
        i = Me.cobStep4_Condition.SelectedIndex

        If i >= 0 Then
            i = Glb0.GLB_FitGainStep4(i).Step1
            If i >= 0 And i < 4 Then

                Me.cbxStep1_INP.Checked = ((i And 2) <> 0)
                Me.cbxStep1_Over.Checked = ((i And 1) <> 0)

            Else
                Call Me.cbxStep1_CheckedChanged_Sub()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The selection form gets InitLevel, InitRigidity and InitMode through Exec and is disposed
    ''' afterwards. The current rigidity and mode are then applied to the buttons and the map.
    ''' </summary>
    Private Sub btnStep1_Other_Click(sender As Object, e As EventArgs) Handles btnStep1_Other.Click

        'フォームの生成
        FrmFitGainSelect = New FrmFitGainSelect()
        FrmFitGainSelect.Exec(InitLevel, InitRigidity, InitMode)
        FrmFitGainSelect.Dispose()
        FrmFitGainSelect = Nothing

        Call Me.InitRigidityAndMode()

    End Sub

    ''' <summary>
    ''' Sets the rigidity and mode buttons first, then refreshes the Step 1 map from them.
    ''' </summary>
    Private Sub InitRigidityAndMode()

        'レベルに応じてボタン状態をセットする。
        Call Me.SetRigidityAndMode(InitRigidity, InitMode)
        Call Me.SetFitGainMap_Step1()

    End Sub

#End Region

#Region " Step3の縦軸  "

    ''' <summary>
    ''' Tag is True while the list is open, so selection changes during browsing do not redraw. The
    ''' redraw happens once, when the list closes.
    ''' </summary>
    Private Sub cobStep3_AxisY_DropDown(sender As Object, e As EventArgs) Handles cobStep3_AxisY.DropDown
        cobStep3_AxisY.Tag = True
    End Sub

    Private Sub cobStep3_AxisY_DropDownClosed(sender As Object, e As EventArgs) Handles cobStep3_AxisY.DropDownClosed
        cobStep3_AxisY.Tag = False
        Step3_AxisY_Change()
    End Sub

    Private Sub cobStep3_AxisY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep3_AxisY.SelectedIndexChanged
        ' Tag starts as Nothing, and CBool(Nothing) is False, so changes made before any drop-down
        ' redraw immediately.
        If Not CBool(cobStep3_AxisY.Tag) Then
            Step3_AxisY_Change()
        End If
    End Sub

    ''' <summary>
    ''' Step3の縦軸が変化した場合に呼ばれる
    ''' 繰り返し呼ばれる可能性あり
    ''' </summary>
    Private Sub Step3_AxisY_Change()
        ' SelectDataIndex holds the last applied index, so a repeated call with the same selection
        ' does nothing. On a change, both charts' zoom is reset and the rigidity X interval goes
        ' back to the 2 set in SetChartArea before the redraw.
        If SelectDataIndex <> cobStep3_AxisY.SelectedIndex Then
            '選択時の値とComboBox内の一致の最初の選択位置が一致しないなら
            'バックアップ
            SelectDataIndex = cobStep3_AxisY.SelectedIndex
            Call AllZoomReset(rg_chart)
            Call AllZoomReset(md_chart)
            rg_chart.ChartAreas(0).AxisX.Interval = 2

            Me.ReDispFitGain()
        End If

    End Sub

#End Region

#End Region

End Class

End Namespace

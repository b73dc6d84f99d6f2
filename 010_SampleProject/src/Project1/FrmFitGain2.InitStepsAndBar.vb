' Fills the three step pages of the fitting-gain wizard from global configuration tables. It sets
' step 1 combo boxes and numeric limits, step 2 grid layout, motion combos and jog limits, and
' step 3 result grid plus a two-row bar chart. InitStep2 uses SetComboData to find each combo's
' default entry, appending one when it is missing, before binding a copy of the array. InitStep3
' copies its count limits from the step 2 controls, so InitStep2 must run first. InitStep3 calls
' InitBar before placing its grid, because InitBar changes the frame width the grid then takes.
Imports DEF_ITEMS

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

#Region "変数"

#Region "Windowsフォームデザイナで作成された変数"
    ''' <summary>
    ''' These designer controls are used by the initialisers below; pnlStep3_Waku0 and
    ''' pnlStep3_Waku1 are the outer and inner frames that InitBar resizes and fills with bar
    ''' panels.
    ''' </summary>
    Private WithEvents lblStep2_AccMess_Unit As System.Windows.Forms.Label
    Private WithEvents dgvStep2_Index As System.Windows.Forms.DataGridView
    Private WithEvents dgvStep3_Adaptive As System.Windows.Forms.DataGridView
    Private WithEvents pnlStep3_Waku0 As System.Windows.Forms.Panel
    Private WithEvents pnlStep3_Waku1 As System.Windows.Forms.Panel
    Private WithEvents lblStep3_OutouUnit As System.Windows.Forms.Label
    Private WithEvents txtStep3_Gousei As System.Windows.Forms.Label
    Private WithEvents lblStep1_Level As System.Windows.Forms.Label
    Private WithEvents lblStep1_INP As System.Windows.Forms.Label
#End Region

#Region "フィッティングゲインセットアップ"


#Region "Step3部分"

    'ゲイン剛性（MAXとMIN）

#End Region

#End Region

#Region "構造体"
#End Region

#Region "パネル用構造体配列列挙"

#End Region

#Region "Step1 Shoki部分"

#End Region

#Region "Step2の計測用Velocity, AccTime, Count設定値"
#End Region

#End Region

#Region "初期化"
    ''' <summary>
    ''' Fills the search, mode and machine combos from their tables, then sets INP, the suppression
    ''' option and level. The first block swallows its exception and continues; a failure in any
    ''' later Try block returns at once and skips every block after it.
    ''' </summary>
    Private Sub InitStep1()

        'Combo 情報セット
        'Req-QA-058-00, Req-QA-088-00の対策によりプレビューパラメーターかコンボ追加パラメーターか否かの情報に、プレビューパラメータ以外の情報も設定がされているため、表示すべきかどうか再度判定をする必要がある
        'これにより、Def=Trueを探してから、追加をするよう変更

        Try
            '探索次数
            Dim DefCount As Integer = 0
            ' Cnt is the upper bound, so a count of 0 gives -1 and an empty StrArr; setting
            ' SelectedIndex to 0 on the empty combo then throws, and the empty Catch leaves the
            ' combo blank.
            Dim Cnt As Integer = GLB_FitGain2SolutionCount - 1
            Dim PreIndex As Integer = -1
            Dim StrArr(Cnt) As String

            ' If several entries have Def True, the last one wins because DefCount is overwritten;
            ' if none has it, index 0 is selected.
            For i As Integer = 0 To Cnt
                StrArr(i) = GLB_FitGain2Solution(i).Name
                If GLB_FitGain2Solution(i).Def = True Then
                    DefCount = i
                    PreIndex = i
                End If
            Next

            cobStep1_Search.Items.AddRange(StrArr)
            cobStep1_Search.SelectedIndex = DefCount
        Catch ex As Exception
        End Try

        '負荷種別
        Try
            ' Same pattern as the search combo, but an exception here leaves InitStep1 entirely.
            Dim DefCount As Integer = 0
            Dim Cnt As Integer = GLB_FitGain2ModeCount - 1
            Dim PreIndex As Integer = -1
            Dim StrArr(Cnt) As String

            For i As Integer = 0 To Cnt
                StrArr(i) = GLB_FitGain2Mode(i).Name
                If GLB_FitGain2Mode(i).Def = True Then
                    DefCount = i
                    PreIndex = i
                End If
            Next

            cobStep1_Mode.Items.AddRange(StrArr)
            cobStep1_Mode.SelectedIndex = DefCount
        Catch ex As Exception
            Return
        End Try

        '搭載
        Try
            Dim DefCount As Integer = 0
            Dim Cnt As Integer = GLB_FitGain2MachCount - 1
            Dim PreIndex As Integer = -1
            Dim StrArr(Cnt) As String

            For i As Integer = 0 To Cnt
                StrArr(i) = GLB_FitGain2Mach(i).Name
                If GLB_FitGain2Mach(i).Def = True Then
                    DefCount = i
                    PreIndex = i
                End If
            Next

            cobStep1_Mach.Items.AddRange(StrArr)
            cobStep1_Mach.SelectedIndex = DefCount
        Catch ex As Exception
            Return
        End Try


        'INP
        Try
            ' Entry 0 of GLB_FitGain2Step1 holds the INP range and default; entry 1 is used for
            ' the step 2 count and entry 2 for the level. Maximum is set before Minimum, and a
            ' default outside the range makes the Value assignment throw, which returns from the
            ' method.
            nudStep1_INP.Maximum = GLB_FitGain2Step1(0).max
            nudStep1_INP.Minimum = GLB_FitGain2Step1(0).min
            Step1INP = GLB_FitGain2Step1(0).def
            nudStep1_INP.Value = Step1INP
            ' Only for the pulse position unit is the label text replaced from resources;
            ' otherwise the designer text stays.
            If FGValue(FG.Step1.PosUnit) = FG.PosUnit.pulse Then
                Me.lblStep1_INP.Text = rm.GetString("FrmFitGain2_lblStep1_INP_Text")
            End If
        Catch ex As Exception
            Return
        End Try

        'Suppresion
        If (GLB_FitGain2Step1OptionCount > 0) Then
            gbxStep1_Option.Visible = True
            If GLB_FitGain2Step1Option(0).value = 1 Then    'Suppresionのcmdnoは１
                Me.cbxStep1_Suppresion.Visible = True
                Me.cbxStep1_Suppresion.Enabled = True
            Else
                Me.cbxStep1_Suppresion.Visible = False
                Me.cbxStep1_Suppresion.Enabled = False
            End If
            cbxStep1_Suppresion.Checked = False 'xml chkStep1_Suppresion･･･常に FALSE
        Else
            gbxStep1_Option.Visible = False
        End If
        'Level
        Try
            ' Level range and default come from entry 2 and are set even for users who will not
            ' see the controls.
            nudStep1_Level.Maximum = GLB_FitGain2Step1(2).max
            nudStep1_Level.Minimum = GLB_FitGain2Step1(2).min
            Step1Level = GLB_FitGain2Step1(2).def
            nudStep1_Level.Value = Step1Level
        Catch ex As Exception
            Return
        End Try
        ' Below user level 2, the level label and spinner are hidden, but Step1Level still holds
        ' the default.
        If GLB_UserLevel < 2 Then   '一般ユーザ
            lblStep1_Level.Visible = False
            nudStep1_Level.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Lays out the step 2 result grid, binds the move and rotary combos, and sets velocity,
    ''' acceleration-time and count limits; each block swallows its own exception so the remaining
    ''' blocks still run.
    ''' </summary>
    Private Sub InitStep2()

        With Me.dgvStep2_Index

            .ColumnHeadersDefaultCellStyle.Font = m_HeaderFont '列ヘッダーのフォントを変更する
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True


            ' Columns are name, result and unit, plus two hidden helper columns named Index and
            ' Format.
            .ColumnCount = 5

            '列ヘッダースタイルを設定

            '左上の隅のヘッダーのスタイルを設定
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = "" '項目名のセットは表示可能幅が縮小されて表示させる。

            '行ヘッダーの配置と書体を指定
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersDefaultCellStyle.Font = m_HeaderFont
            '行ヘッダーの幅を設定
            .RowHeadersWidth = (.Width * 5) \ 100 'グリッドの幅に対する割合を設定(１００パーセント表示する為に右側にスクロールバーのスペースを含ませる必要あり)

            '行ヘッダーの表示
            .RowHeadersVisible = False

            '列ヘッダーのセルの配置
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft

            '列のヘッダーに表示されるテキスト
            .Columns(0).Name = rm.GetString("FrmGadj_dvgParam_0_Name").ToString
            .Columns(1).Name = rm.GetString("FrmGadj_dvgParam_0_Result").ToString
            .Columns(2).Name = rm.GetString("FrmGadj_dvgParam_0_Unit").ToString
            .Columns(3).Name = "Index"
            .Columns(4).Name = "Format"

            'FillWeight プロパティに基づいて幅が設定されている列に適応され、幅が設定されるとき、すべての列の合計は、DataGridView コントロールの表示領域における幅の合計に等しくなります。
            .Columns(0).FillWeight = 50
            .Columns(1).FillWeight = 30
            .Columns(2).FillWeight = 20
            .Columns(3).FillWeight = 5
            .Columns(4).FillWeight = 5

            .Columns(3).Visible = False
            .Columns(4).Visible = False

            '列ヘッダーはソートされない
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False
            .Columns(3).Resizable = DataGridViewTriState.False
            .Columns(4).Resizable = DataGridViewTriState.False

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' DisplayedCells sizes columns from the content of the rows on screen.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            .MultiSelect = False

        End With

        '動作選択のコンボボックス情報をセット
        Step2Move = GLB_FitGain2Step2(0).def
        ' The defaults of entries 0 and 1 are the No values SetComboData searches for in each
        ' input array.
        Step2Rotary = GLB_FitGain2Step2(1).def


        Try
            Dim Idx As Integer
            Me.lblStep2_Move.Text = GLB_FitGain2Step2(0).name
            ' SetComboData may enlarge the input array ByRef, so the clone bound next already
            ' holds any appended default. DisplayMember and ValueMember are set before DataSource,
            ' and SelectedIndex is set last because the index is valid only once items exist.
            Idx = SetComboData(GLB_FitGain2Step2(0).input, Step2Move)
            Me.cobStep2_Move.DisplayMember = "Value"
            Me.cobStep2_Move.ValueMember = "Key"
            Me.cobStep2_Move.DataSource = GLB_FitGain2Step2(0).input.Clone()
            Me.cobStep2_Move.SelectedIndex = Idx
        Catch ex As Exception

        End Try

        Try
            Dim Idx As Integer
            Me.lblStep2_Rotary.Text = GLB_FitGain2Step2(1).name
            Idx = SetComboData(GLB_FitGain2Step2(1).input, Step2Rotary)
            Me.cobStep2_Rotary.DisplayMember = "Value"
            Me.cobStep2_Rotary.ValueMember = "Key"
            ' The rotary combo follows the same order as the move combo: find or append the
            ' default, then bind a clone, then select.
            Me.cobStep2_Rotary.DataSource = GLB_FitGain2Step2(1).input.Clone()
            Me.cobStep2_Rotary.SelectedIndex = Idx
        Catch ex As Exception

        End Try

        'Velocity
        Try
            ' Limits are AreaFrom and AreaTo multiplied by Scaling. The value is Value*Scaling
            ' rounded by CInt; for example, Value 100 and Scaling 10 give 1000. If that falls
            ' outside the range, the Value assignment throws and the increment and unit label are
            ' skipped.
            Me.lblStep2_Velocity.Text = GLB_TesJogSetting(CMD_NO.Velocity).ItemName

            Me.nudStep2_Velocity.Minimum = GLB_TesJogSetting(CMD_NO.Velocity).AreaFrom * GLB_TesJogSetting(CMD_NO.Velocity).Scaling       'NumericUpDownの最小値をセットします。
            Me.nudStep2_Velocity.Maximum = GLB_TesJogSetting(CMD_NO.Velocity).AreaTo * GLB_TesJogSetting(CMD_NO.Velocity).Scaling         'NumericUpDownの最大値をセットします。

            dvgJogSetting_Value.actSpeed = CInt(GLB_TesJogSetting(CMD_NO.Velocity).Value * GLB_TesJogSetting(CMD_NO.Velocity).Scaling)       '値をセットします。(値セットは最大最小制限あり)
            Me.nudStep2_Velocity.Value = dvgJogSetting_Value.actSpeed

            Me.nudStep2_Velocity.Increment = GLB_TesJogSetting(CMD_NO.Velocity).Scaling                                                'インクリメント量をセットします。

            Me.lblStep2_Velocity_Unit.Text = GLB_TesJogSetting(CMD_NO.Velocity).Unit

        Catch ex As Exception

        End Try

        'AccTime
        Try

            ' Same scaling rule as velocity, storing the scaled value in
            ' dvgJogSetting_Value.accTime.
            Me.lblStep2_AccTime.Text = GLB_TesJogSetting(CMD_NO.AccTime).ItemName

            Me.nudStep2_AccTime.Minimum = GLB_TesJogSetting(CMD_NO.AccTime).AreaFrom * GLB_TesJogSetting(CMD_NO.AccTime).Scaling       'NumericUpDownの最小値をセットします。
            Me.nudStep2_AccTime.Maximum = GLB_TesJogSetting(CMD_NO.AccTime).AreaTo * GLB_TesJogSetting(CMD_NO.AccTime).Scaling         'NumericUpDownの最大値をセットします。

            dvgJogSetting_Value.accTime = CInt(GLB_TesJogSetting(CMD_NO.AccTime).Value * GLB_TesJogSetting(CMD_NO.AccTime).Scaling)       '値をセットします。(値セットは最大最小制限あり)
            Me.nudStep2_AccTime.Value = dvgJogSetting_Value.accTime

            Me.nudStep2_AccTime.Increment = GLB_TesJogSetting(CMD_NO.AccTime).Scaling                                                'インクリメント量をセットします。

            Me.lblStep2_AccTime_Unit.Text = GLB_TesJogSetting(CMD_NO.AccTime).Unit

        Catch ex As Exception

        End Try

        'Count
        Try
            ' Count uses GLB_FitGain2Step1 entry 1; for example, min 1, max 10 and scale 1 give a
            ' range of 1 to 10 with step 1. No Value is set here.
            Me.lblStep2_Count.Text = GLB_FitGain2Step1(1).name
            Me.nudStep2_Count.Minimum = (GLB_FitGain2Step1(1).min * GLB_FitGain2Step1(1).scale)
            Me.nudStep2_Count.Maximum = (GLB_FitGain2Step1(1).max * GLB_FitGain2Step1(1).scale)
            Me.nudStep2_Count.Increment = GLB_FitGain2Step1(1).scale
        Catch ex As Exception

        End Try

        ' Linear motors get a mm/s^2 unit and the thrust message; every other motor type gets
        ' r/min/s and keeps the designer text of the torque label.
        If GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then
            Me.lblStep2_AccMess_Unit.Text = "[mm/s^2]"
            Me.lblStep2_TrqMess.Text = rm.GetString("FrmFitGain2_lblStep2_ThrustMess")
        Else
            Me.lblStep2_AccMess_Unit.Text = "[r/min/s]"
        End If

        Me.ToolTip1.SetToolTip(Me.chkStep2_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step2_Text"))
    End Sub

    ''' <summary>
    ''' Combo型の巡回参照する汎用関数
    ''' </summary>
    Private Function SetComboData(ByRef Combo() As FitGainCombo, def As Integer) As Integer
        ' Returns the index of the last entry whose No equals def. Example: Nos {0,1,2} with def 5
        ' grow the array to four entries, store 5 with Name "5" at index 3, and return 3.
        Dim Idx As Integer = -1

        Try
            ' A null array makes Combo.Length throw NullReferenceException.
            Dim Cnt As Integer = Combo.Length - 1
            For i As Integer = 0 To Cnt
                If Combo(i).No = def Then
                    Idx = i
                End If
            Next
            ' A missing default is added as a new entry named by its number, so the combo can
            ' still show the current value.
            If Idx < 0 Then
                Idx = Cnt + 1
                ' Because Combo is ByRef, the caller's array is replaced by this enlarged one.
                ReDim Preserve Combo(Idx)
                Combo(Idx).No = def
                Combo(Idx).Name = def.ToString
            End If
        Catch ex As NullReferenceException
            ' In the null case the caller gets a one-element array holding def, but Idx stays -1,
            ' so the combo is left with no selection.
            ReDim Combo(0)
            Combo(0).No = def
            Combo(0).Name = def.ToString
        End Try

        Return Idx
    End Function


    ''' <summary>
    ''' Resets both step 3 selections to First, builds the bar chart, then lays out the adaptive
    ''' filter grid and the count and filter-time controls.
    ''' </summary>
    Private Sub InitStep3()

        Step3Select = Step3Measure.First    'Step3ComboBox初期設定
        Step3SelectResult = Step3Measure.First
        Me.txtStep3_Gousei.Font = AppFonts.SelectFont(15.75F, True)


        '自適時
        InitBar()

        ' pnlStep3_Waku0 was just resized by InitBar, so the grid takes its final width here.
        With Me.dgvStep3_Adaptive


            .ColumnHeadersDefaultCellStyle.Font = m_HeaderFont '列ヘッダーのフォントを変更する
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True


            .ColumnCount = 5
            ' The two fixed rows are labelled in column 0 from resources; columns 1 to 3 are
            ' frequency band, width and depth, and column 4 is a hidden index.
            .RowCount = 2

            'ドックがAutoSizeに設定されている場合は幅が設定されない。その為パネルの幅に合わせる。
            .Left = pnlStep3_Waku0.Left
            .Width = pnlStep3_Waku0.Width


            '====================================================
            '列ヘッダースタイルを設定

            '左上の隅のヘッダーのスタイルを設定
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = "" '項目名のセットは表示可能幅が縮小されて表示させる。


            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersDefaultCellStyle.Font = m_HeaderFont
            '行ヘッダーの幅を設定
            .RowHeadersWidth = (.Width * 5) \ 100 'グリッドの幅に対する割合を設定(１００パーセント表示する為に右側にスクロールバーのスペースを含ませる必要あり)

            '行ヘッダーの表示
            .RowHeadersVisible = False

            '列ヘッダーのセルの配置
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft

            '列のヘッダーに表示されるテキスト
            .Columns(0).Name = rm.GetString("FrmFitGain2_dgvStep3_Adaptive_Title")
            .Columns(1).Name = rm.GetString("FrmGadj_dvgParam_1_Shuhasu")       '周波数帯域
            .Columns(2).Name = rm.GetString("FrmGadj_dvgParam_1_Width")         '幅
            .Columns(3).Name = rm.GetString("FrmGadj_dvgParam_1_Hukasa")        '深さ
            .Columns(4).Name = "Index"

            'FillWeight プロパティに基づいて幅が設定されている列に適応され、幅が設定されるとき、すべての列の合計は、DataGridView コントロールの表示領域における幅の合計に等しくなります。
            .Columns(0).FillWeight = 20
            .Columns(1).FillWeight = 25
            .Columns(2).FillWeight = 25
            .Columns(3).FillWeight = 25
            .Columns(4).FillWeight = 5

            .Columns(4).Visible = False
            '列ヘッダーはソートされない
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False
            .Columns(3).Resizable = DataGridViewTriState.False
            .Columns(4).Resizable = DataGridViewTriState.False

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
            '====================================================


            .Rows(0).Cells(0).Value = rm.GetString("FrmGadj_dvgParam_No3")
            .Rows(1).Cells(0).Value = rm.GetString("FrmGadj_dvgParam_No4")

        End With

        'Count
        Try
            ' The count controls copy the step 2 label and limits, so they inherit whatever
            ' InitStep2 set; only the unit text comes from entry 1 directly.
            Me.lblStep3_Count.Text = lblStep2_Count.Text
            Me.nudStep3_Count.Minimum = nudStep2_Count.Minimum
            Me.nudStep3_Count.Maximum = nudStep2_Count.Maximum
            Me.nudStep3_Count.Increment = nudStep2_Count.Increment

            '単位を変更時対応
            Me.lblStep3_Count_Unit.Text = GLB_FitGain2Step1(1).unit
        Catch ex As Exception

        End Try

        Try
            ' Filter time uses GLB_FG_TeuSetting with the same AreaFrom/AreaTo times Scaling rule;
            ' no Value is set here.
            Me.lblStep3_FirTime.Text = GLB_FG_TeuSetting(CMD_NO.FirTime).ItemName
            Me.nudStep3_FirTime.Minimum = GLB_FG_TeuSetting(CMD_NO.FirTime).AreaFrom * GLB_FG_TeuSetting(CMD_NO.FirTime).Scaling       'NumericUpDownの最小値をセットします。
            Me.nudStep3_FirTime.Maximum = GLB_FG_TeuSetting(CMD_NO.FirTime).AreaTo * GLB_FG_TeuSetting(CMD_NO.FirTime).Scaling         'NumericUpDownの最大値をセットします。
            Me.nudStep3_FirTime.Increment = GLB_FG_TeuSetting(CMD_NO.FirTime).Scaling                                                'インクリメント量をセットします。

            '単位を変更時対応
            Me.lblStep3_FirTime_Unit.Text = GLB_FG_TeuSetting(CMD_NO.FirTime).Unit
        Catch ex As Exception

        End Try

        ' Below level 2 the whole count table panel is hidden rather than the single controls.
        If GLB_UserLevel < 2 Then   '一般ユーザー、トレーニングモードでパラメータを非表示
            Me.tlpStep3_Count.Visible = False

        End If

        Me.ToolTip1.SetToolTip(Me.chkStep3_Start, rm.GetString("FrmFitGain2_ChkStart_Measure_Step3_Text"))
    End Sub

#Region "バー初期化"

    Private Sub InitBar()
        '各バー、見直し
        Dim MaxCount As Short
        ' One bar pair per entry in the real-time auto-tuning gain table.
        MaxCount = CShort(UBound(GLB_RealtimeAutoTuningGainTable) + 1)
        ' Integer division trims the frame to an exact multiple of the bar width plus 1. Example:
        ' width 300 and 11 entries give bw 27, Waku1 298 and Waku0 306.
        Dim bw As Integer = Me.pnlStep3_Waku1.Width \ MaxCount  'バーの幅
        'バーの幅に基づき枠幅も調整
        Me.pnlStep3_Waku1.Width = (MaxCount * bw + 1)
        Me.pnlStep3_Waku0.Width = (Me.pnlStep3_Waku1.Width + 8)   'バーの幅に基づき枠幅も調整
        'バー枠の背景色を白色
        Me.pnlStep3_Waku1.BackColor = Color.White
        Me.pnlStep3_Waku0.BackColor = Color.White

        Dim i As Integer
        '下のバー
        For i = 0 To MaxCount - 1
            ' The index suffix in each name is how the later loop maps a child panel back to its
            ' geometry entry; prefixes of 13 and 10 characters are parsed there.
            Dim pnl As New Panel
            pnl.Name = "_PnlShitaBar_" & i
            pnl.BorderStyle = BorderStyle.FixedSingle
            Me.pnlStep3_Waku1.Controls.Add(pnl)
        Next
        '上のバー
        For i = 0 To MaxCount - 1
            Dim pnl As New Panel
            pnl.Name = "_PnlUeBar_" & i
            pnl.BorderStyle = BorderStyle.FixedSingle
            Me.pnlStep3_Waku1.Controls.Add(pnl)
        Next

        'グラフでの座標初期化
        Dim dx As Integer = -1
        ' Lower bars start at 80% of the height and take 20% of it. dw is one pixel less than the
        ' pitch pw, leaving a gap between bars. Example: height 100 and width 298 with 11 bars
        ' give dy 80, dh 20, dw 26, pw 27.
        Dim dy As Integer = Me.pnlStep3_Waku1.Height * 8 \ 10
        Dim dw As Integer = Me.pnlStep3_Waku1.Width \ MaxCount - 1
        Dim dh As Integer = Me.pnlStep3_Waku1.Height \ 5
        Dim pw As Integer = Me.pnlStep3_Waku1.Width \ MaxCount
        Dim r As Integer

        '下のバー
        ReDim Me.PnlShitaBar(MaxCount - 1)
        ' Left positions step by pw from -1, so they are -1, 26, 53 and so on, which hides the
        ' first bar's left border outside the frame.
        For i = 0 To MaxCount - 1
            '座標のセット
            '左上座標=右側座標とする.
            If i = 0 Then
                Me.PnlShitaBar(i).Left = dx
            Else
                Me.PnlShitaBar(i).Left = pw + PnlShitaBar(i - 1).Left
            End If
            Me.PnlShitaBar(i).Top = dy
            Me.PnlShitaBar(i).Width = dw
            Me.PnlShitaBar(i).Height = dh
            ' r rises linearly from 0 to 255 across the bars, giving a green-to-red gradient.
            ' Example with 11 bars: i=5 gives CInt(127.5) = 128, so the colour is (128,127,0). The
            ' two end bars are forced to pure green and pure red.
            r = CInt(255 / (MaxCount - 1) * i)
            '色のセット
            If i = 0 Then
                Me.PnlShitaBar(i).Color = Color.FromArgb(0, 255, 0)
            ElseIf i = MaxCount - 1 Then
                Me.PnlShitaBar(i).Color = Color.FromArgb(255, 0, 0)
            Else
                Me.PnlShitaBar(i).Color = Color.FromArgb(r, 255 - r, 0)
            End If
        Next
        '上のバー
        ReDim Me.PnlUeBar(MaxCount - 1)
        Dim mb As Double
        ' The loop runs from the last bar down because every other height is scaled from the last
        ' bar's height, which must be set first.
        For i = MaxCount - 1 To 0 Step -1
            '座標のセット
            Me.PnlUeBar(i).Left = Me.PnlShitaBar(i).Left
            Me.PnlUeBar(i).Width = Me.PnlShitaBar(i).Width
            '色のセット
            Me.PnlUeBar(i).Color = Me.PnlShitaBar(i).Color
            '値：b/bo を ２０ の 幅で表現する
            mb = CDbl(GLB_RealtimeAutoTuningGainTable(i).SpeedFrequency) / CDbl(GLB_RealtimeAutoTuningGainTable(MaxCount - 1).SpeedFrequency)
            If i = MaxCount - 1 Then
                Me.PnlUeBar(i).Height = (Me.pnlStep3_Waku1.Height - dh)
            Else
                Me.PnlUeBar(i).Height = CInt(Me.PnlUeBar(MaxCount - 1).Height * mb)
            End If
            Me.PnlUeBar(i).Top = (Me.PnlUeBar(MaxCount - 1).Height - PnlUeBar(i).Height - 1)  '上に隙間を作る

        Next
        '見た目の為、上のバーを１ドットずつ大きく
        For i = 0 To MaxCount - 1
            ' After the extra 2 pixels the last bar spans -1 to 81 in the height-100 example,
            ' touching the lower row that starts at 80.
            Me.PnlUeBar(i).Height += 2
        Next

        'グラフテキストコントロールの座標初期化
        Dim n As Integer
        ' Children whose names match neither prefix are left untouched; n comes from the numeric
        ' suffix written when the panels were created.
        For Each c As Control In Me.pnlStep3_Waku1.Controls
            If c.Name.Length > 13 AndAlso c.Name.Substring(0, 13) = "_PnlShitaBar_" Then
                n = CInt(c.Name.Substring(13))
                c.Left = Me.PnlShitaBar(n).Left
                c.Top = Me.PnlShitaBar(n).Top
                c.Height = Me.PnlShitaBar(n).Height
                c.Width = Me.PnlShitaBar(n).Width
            ElseIf c.Name.Length > 10 AndAlso c.Name.Substring(0, 10) = "_PnlUeBar_" Then
                n = CInt(c.Name.Substring(10))
                c.Left = Me.PnlUeBar(n).Left
                c.Top = Me.PnlUeBar(n).Top
                c.Height = Me.PnlUeBar(n).Height
                c.Width = Me.PnlUeBar(n).Width
            End If
        Next

        '剛性
        Me.txtGousei_Minimum = CInt(GLB_RealtimeAutoTuningGainTable(0).RigiditySetting)
        Me.txtGousei_Maximum = CInt(GLB_RealtimeAutoTuningGainTable(MaxCount - 1).RigiditySetting)
        Me.txtGousei_Value = FGValue(FG.Step1.Rigidity)

        'ステップ３　ラベル　単位をグローバルから引き継いで表示する
        Dim s0 As String = Me.lblStep3_OutouUnit.Text
        ' The %UNIT% placeholder in the designer text is replaced once; on a second call the text
        ' no longer contains it and stays unchanged.
        Me.lblStep3_OutouUnit.Text = Replace(s0, "%UNIT%", GLB_RealtimeAutoTuningSpeedFormat.Unit)

    End Sub


#End Region

#End Region

End Class
End Namespace

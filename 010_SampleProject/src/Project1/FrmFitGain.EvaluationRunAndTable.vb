' Drives the fit gain evaluation run and the Step 4 evaluation table of the form. Three toggle
' buttons start, pause and resume the measurement held in fg_result through Suspend, Resumed and
' Measure, and each button's Tag records whether a run of that kind is already under way. Every
' toggle handler sets StopFlg to True on entry and resets it only when m_StatusStep is nonzero,
' with Step3ExeFlg and Step3EndFlg choosing how the other buttons are enabled. The Step 4 handlers
' rebuild the table's index columns from the four condition rows, send the checked rigidity and
' mode as parameters, write EEPROM and save the table to a file. The step time box is copied into
' Step 1 and refreshes the Step 4 table.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Threading

Namespace Project1
Partial Friend Class FrmFitGain
    Inherits System.Windows.Forms.Form


#Region "ボタンイベント"
#Region "評価実行"
    ''' <summary>
    ''' Checking starts or resumes the evaluation and unchecking pauses it. When CmdFitGain_Sub
    ''' refuses, setting Checked to False raises this handler again, so the unchecked branch runs
    ''' fg_result.Suspend and resets the caption before the outer call reaches Exit Sub.
    ''' </summary>
    Private Sub CmdFitGain_CheckedChanged(sender As Object, e As EventArgs) Handles CmdFitGain.CheckedChanged
        StopFlg = True
        If CmdFitGain.Checked Then
            CmdFitGain.BackColor = SystemColors.GradientActiveCaption
            CmdFitGain.Text = rm.GetString("FrmFitGain_CmdFitGain_Stop")
            If Not CmdFitGain_Sub() Then
                CmdFitGain.BackColor = SystemColors.Control
                CmdFitGain.Checked = False
                Exit Sub
            End If
        Else
            CmdFitGain.BackColor = SystemColors.Control
            CmdFitGain.Text = rm.GetString("FrmFitGain_CmdFitGain_Start")
            fg_result.Suspend()
            ' A True CmdRetryAll.Tag means a run covering the whole map was started or has ended,
            ' so pausing here also shows the end message; CmdFitGain_EndMsg shows it only once.
            If CBool(CmdRetryAll.Tag) Then CmdFitGain_EndMsg()
        End If
        If m_StatusStep Then
            Step3ExeFlg = CmdFitGain.Checked '処理実行前の処理へのフラグセット
            ' Once Step 3 has ended, the execution-time button layout is used; otherwise the
            ' pre-execution layout is used and the map stays locked while the run is active.
            If Step3EndFlg Then
                'Step3が終了している場合
                DispChangeButton_Exe(Not Step3ExeFlg)
            Else
                '実行中でない場合
                DispChangeButton(Not Step3ExeFlg)
                dgvFitGainMap.Enabled = False
            End If
            StopFlg = False '処理再開時の後の処理へのフラグセット 
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when the user declines the restart confirmation. A True Tag resumes a
    ''' paused run. After Step 3 has ended or RgUnderFlg is set, a confirmed restart clears both
    ''' charts, restores the map and replaces fg_result. A first click only marks the Tag. When
    ''' m_StatusStep is zero after the dialog, nothing is reset and True is returned.
    ''' </summary>
    Private Function CmdFitGain_Sub() As Boolean
        Dim ret As Boolean = True
        ' CBool of an unset Tag (Nothing) gives False, so a fresh button falls through to the
        ' later branches.
        If CBool(CmdFitGain.Tag) Then
            'フラグがセットされている場合
            fg_result.Resumed()
        ElseIf Step3EndFlg OrElse RgUnderFlg Then
            'Stepを進んでから戻ってして、評価を再度行う場合
            Dim f As Boolean = UTY_Sure(rm.GetString("FrmFitGain_CmdFitGain_Restart_Msg"), "よろしいですか？")
            If m_StatusStep Then
                If f Then
                    ClrChartSeriesData(ChartNo.Rigidity) '剛性評価レベルチャート領域の消去
                    ClrChartSeriesData(ChartNo.Mode) 'モード感度チャート領域の消去
                    SetRigidityAndMode(move_pattern.at_rigidity, move_pattern.at_mode) '退避していた剛性とモードをセット
                    SetFitGainMap_Step1() '前に作ったフィットゲインマップを再配置
                    ' Replaces the previous result object with one built from the Step 1
                    ' in-position and count settings and the saved rigidity, so earlier
                    ' measurements are no longer held by fg_result.
                    fg_result = New FitGainExe(nudStep1_INP.Value,
                                               nudStep1_Count.Value,
                                               move_pattern.at_rigidity, InitLevel, InitMode)
                    fg_choice = New List(Of fgdata) 'フィットゲイン選択のコレクション再構築
                    ClrFitGainMapRank() 'フィットゲイン選択の背景をクリア
                    ' The next check of this button resumes directly. The retry buttons are reset
                    ' so that their next use asks for confirmation again.
                    CmdFitGain.Tag = True
                    CmdRetry.Tag = False
                    CmdRetryAll.Text = rm.GetString("FrmFitGain_CmdRetryAll_Start")
                    CmdRetryAll.Tag = False
                    Step3EndFlg = False
                    RgUnderFlg = False
                Else
                    ret = False
                End If
            End If
        Else
            'はじめてボタンがクリックされた場合
            CmdFitGain.Tag = True
        End If
        Return ret
    End Function

#End Region
#Region "再測定"
    ''' <summary>
    ''' Same toggle pattern as CmdFitGain, but the execution-time button layout is always used
    ''' because a retry only happens on an existing map.
    ''' </summary>
    Private Sub CmdRetry_CheckedChanged(sender As Object, e As EventArgs) Handles CmdRetry.CheckedChanged
        StopFlg = True
        If CmdRetry.Checked Then
            CmdRetry.BackColor = SystemColors.GradientActiveCaption
            CmdRetry.Text = rm.GetString("FrmFitGain_CmdRetry_Stop")
            If Not CmdRetry_Sub() Then
                CmdRetry.BackColor = SystemColors.Control
                CmdRetry.Checked = False
                Exit Sub
            End If
        Else
            CmdRetry.BackColor = SystemColors.Control
            CmdRetry.Text = rm.GetString("FrmFitGain_CmdRetry_Start")
            fg_result.Suspend()
        End If
        If m_StatusStep Then
            Step3ExeFlg = CmdRetry.Checked '処理実行前の処理へのフラグセット
            DispChangeButton_Exe(Not Step3ExeFlg)
            StopFlg = False '処理再開時の後の処理へのフラグセット
        End If
    End Sub
    ''' <summary>
    ''' Remeasures the single map cell at SelectRigidity and SelectMode. Cells coloured as
    ''' over-range or unavailable are rejected with a message. ri and mi stay -1 when the selection
    ''' equals the cell fg_result is currently at, which is the only case where a paused retry is
    ''' resumed instead of started anew.
    ''' </summary>
    Private Function CmdRetry_Sub() As Boolean
        Dim ri As Integer = -1 '現測定データ
        Dim mi As Integer = -1 '前回データ
        Dim ret As Boolean = True
        Dim cIndex As Integer = GetMapIndex_Col(SelectRigidity)
        Dim rIndex As Integer = GetMapIndex_Row(SelectMode)
        Dim dgv As DataGridView = dgvFitGainMap
        ' InheritedStyle includes column and row defaults, so this tests the colour the cell
        ' actually shows.
        If dgv.Rows(rIndex).Cells(cIndex).InheritedStyle.BackColor = m_OverBackColor OrElse _
           dgv.Rows(rIndex).Cells(cIndex).InheritedStyle.BackColor = m_UnavailableBackColor Then
            ret = False
            MsgBox(rm.GetString("FrmFitGain_CmdRetry_Unavailable_Msg"))
            Exit Function
        End If

        If SelectRigidity <> fg_result.at_rigidity OrElse _
           SelectMode <> fg_result.at_mode Then
            ri = GetMapIndex_Col(fg_result.at_rigidity)
            mi = GetMapIndex_Row(fg_result.at_mode)
        End If

        ' Example: a retry at rigidity 12, mode 1 is paused and the button is pressed again with
        ' the same selection, so the run resumes without a dialog; selecting rigidity 13 first
        ' makes ri non-negative and leads to a new confirmation and measurement.
        If CBool(CmdRetry.Tag) AndAlso ri < 0 AndAlso mi < 0 Then
            fg_result.Resumed()
            Return ret
        End If

        Dim f As Boolean
        Dim msg As String = rm.GetString("FrmFitGain_CmdRetry_Msg")
        msg = Replace(msg, "%RIGIDITY%", SelectRigidity)
        msg = Replace(msg, "%MODE%", SelectMode)
        f = UTY_Sure(msg, "よろしいですか？")
        If m_StatusStep Then
            If f Then
                Dim cellStyle As DataGridViewCellStyle
                Dim col As Integer
                Dim row As Integer

                cellStyle = New DataGridViewCellStyle
                cellStyle.BackColor = m_SuspendBackColor
                cellStyle.SelectionBackColor = m_SuspendBackColor
                ' 上書き
                For col = 0 To dgvFitGainMap.ColumnCount - 1
                    For row = 0 To dgvFitGainMap.RowCount - 1
                        If dgvFitGainMap.Rows(row).Cells(col).InheritedStyle.BackColor = m_AvailableBackColor AndAlso _
                           dgvFitGainMap.Rows(row).Cells(col).Value = "" Then dgvFitGainMap.Rows(row).Cells(col).Style = cellStyle
                    Next
                Next

                '測定エリアに＊を表示
                If Not dgvFitGainMap.Rows(rIndex).Cells(cIndex).InheritedStyle.BackColor = m_OverBackColor Then
                    '実行可能な場合
                    dgvFitGainMap.Rows(rIndex).Cells(cIndex).Value = ""
                    ' Removing the cell's own style lets it fall back to the inherited colours;
                    ' HasStyle avoids creating a style object just to discard it.
                    If dgvFitGainMap.Rows(rIndex).Cells(cIndex).HasStyle Then dgvFitGainMap.Rows(rIndex).Cells(cIndex).Style = Nothing
                End If
                ' ErrorText carries the rank marks R0 to R2, so clearing it drops any rank this
                ' cell had.
                dgvFitGainMap.Rows(rIndex).Cells(cIndex).ErrorText = Nothing

                '選択リストを後ろからチェック
                For i As Integer = fg_choice.Count - 1 To 0 Step -1
                    ' The list is walked from the end so RemoveAt does not shift entries not yet
                    ' visited; every entry for this rigidity and mode is removed.
                    If fg_choice(i).Rigidity = SelectRigidity AndAlso fg_choice(i).Mode = SelectMode Then fg_choice.RemoveAt(i) '削除
                Next

                'フィットゲインリストの選択マークを書き換え
                For i As Integer = 0 To 2
                    Try
                        ' Marks the first three remaining choices as R0, R1, R2. With fewer than
                        ' three entries the index goes out of range and the loop stops, so with
                        ' two entries only R0 and R1 are written.
                        dgvFitGainMap.Rows(GetMapIndex_Row(fg_choice(i).Mode)).Cells(GetMapIndex_Col(fg_choice(i).Rigidity)).ErrorText = "R" & i.ToString
                    Catch ex As Exception
                        'エラーの時は抜ける
                        Exit For
                    End Try
                Next

                Dim pCol As New List(Of FG.SelPara)
                pCol.Add(New FG.SelPara(SelectRigidity, SelectMode))
                ' The Boolean returned by Measure is not checked here, unlike in CmdRetryAll_Sub.
                fg_result.Measure(pCol)

                ' CmdFitGain loses its resume state and CmdRetry gains it. CmdRetryAll.Tag becomes
                ' True only when that button is already disabled, which is the finished state it
                ' reports elsewhere.
                CmdFitGain.Tag = False
                CmdRetry.Tag = True
                CmdRetryAll.Tag = Not CmdRetryAll.Enabled
            Else
                ret = False
            End If
        End If
        Return ret

    End Function


#End Region

    '全て再測定
    Private Sub CmdRetryAll_CheckedChanged(sender As Object, e As EventArgs) Handles CmdRetryAll.CheckedChanged
        Dim f As Boolean

        ' StopFlg stays True through this handler and is reset at the end, except on the paths
        ' that exit early.
        StopFlg = True

        If CmdRetryAll.Checked Then
            CmdRetryAll.BackColor = SystemColors.GradientActiveCaption
            CmdRetryAll.Text = rm.GetString("FrmFitGain_CmdRetryAll_Stop")

            ' A False Tag means no run over the whole map exists yet, so confirmation is asked; a
            ' True Tag resumes the paused run.
            If Not CmdRetryAll.Tag Then
                f = UTY_Sure(rm.GetString("FrmFitGain_CmdRetryAll_Msg"), "よろしいですか？")
                ' With m_StatusStep zero the handler returns right after the dialog, so the Step 3
                ' flags are not updated and StopFlg stays True.
                If m_StatusStep = 0 Then Exit Sub
                If f Then
                    CmdRetryAll.Tag = True
                    ' All columns are passed. If Measure refuses, the button is disabled before
                    ' being unchecked, so the re-raised handler takes the ended branch and shows
                    ' the end message.
                    If CmdRetryAll_Sub(dgvFitGainMap.ColumnCount - 1) Then
                        CmdFitGain.Tag = False
                        CmdRetry.Tag = False
                    Else
                        CmdRetryAll.Enabled = False
                        CmdRetryAll.Checked = False
                        CmdRetryAll.BackColor = SystemColors.Control
                        Exit Sub
                    End If
                Else
                    ' Unchecking re-raises this handler while the button is still enabled, so that
                    ' call takes the pause branch and runs fg_result.Suspend.
                    CmdRetryAll.Checked = False
                    CmdRetryAll.BackColor = SystemColors.Control
                    Exit Sub
                End If
            Else
                '一時停止したものを再開する
                fg_result.Resumed()
            End If
        Else
            CmdRetryAll.BackColor = SystemColors.Control
            ' Enabled separates a user pause from the state after the run has been completed and
            ' disabled.
            If CmdRetryAll.Enabled Then
                '一時停止する
                CmdRetryAll.Text = rm.GetString("FrmFitGain_CmdRetryAll_Start")
                fg_result.Suspend()
            Else
                'Step3が終了の場合
                CmdFitGain_EndMsg()
                If m_StatusStep = 0 Then Exit Sub
            End If
        End If
        Step3ExeFlg = CmdRetryAll.Checked '処理実行前の処理へのフラグセット
        DispChangeButton_Exe(Not Step3ExeFlg)
        StopFlg = False '処理再開時の後の処理へのフラグセット
    End Sub
    ''' <summary>
    ''' Collects every map cell still to be measured, clears it and hands the list to
    ''' fg_result.Measure, returning its result. Columns are walked from maxCol down to 0 and rows
    ''' upward, so the list starts with the highest column. A column that already has its own
    ''' DefaultCellStyle is skipped whole.
    ''' </summary>
    Private Function CmdRetryAll_Sub(maxCol As Integer) As Boolean
        Dim col As Integer, row As Integer
        Dim pCol As New List(Of FG.SelPara)

        ' 上書き
        For col = maxCol To 0 Step -1
            If dgvFitGainMap.Columns(col).HasDefaultCellStyle Then Continue For '初期化済み
            For row = 0 To dgvFitGainMap.RowCount - 1
                ' Recommended cells, cells above the range and unavailable cells keep their values
                ' and are not remeasured.
                If dgvFitGainMap.Rows(row).Cells(col).InheritedStyle.BackColor <> m_RecommendBackColor AndAlso _
                   dgvFitGainMap.Rows(row).Cells(col).InheritedStyle.BackColor <> m_OverBackColor AndAlso _
                   dgvFitGainMap.Rows(row).Cells(col).InheritedStyle.BackColor <> m_UnavailableBackColor Then
                    'おすすめとその上は除外
                    dgvFitGainMap.Rows(row).Cells(col).Value = ""
                    ' Clearing value, style and tooltip resets the cell so the new measurement is
                    ' drawn on a blank cell.
                    dgvFitGainMap.Rows(row).Cells(col).Style = Nothing
                    dgvFitGainMap.Rows(row).Cells(col).ToolTipText = String.Empty
                    ' Each queued point pairs the column's rigidity with the row's mode, taken
                    ' from the map's axis mapping.
                    pCol.Add(New FG.SelPara(GetMapRigidity(col), GetMapMode(row)))
                End If
            Next
        Next
        Return fg_result.Measure(pCol) '測定開始

    End Function


    '終了メッセージ
    Private Sub CmdFitGain_EndMsg()
        ' Comparing the caption with the end text makes this idempotent, so the end message box
        ' appears only the first time and the button stays disabled afterwards.
        Dim str As String = rm.GetString("FrmFitGain_CmdRetryAll_End")
        If CmdRetryAll.Text <> str Then
            CmdRetryAll.Text = str
            CmdRetryAll.Enabled = False
            CmdRetryAll.Tag = True
            MsgBox(str, , Me.Text)
        End If
    End Sub
#End Region

#Region "ステップ4評価テーブル　条件値変更"
    Private Sub cobStep4_Condition_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep4_Condition.SelectedIndexChanged
        Dim CondNo As Integer
        Dim DefaultCellStyle_Index As Integer

        ' A condition set with a non-empty first name is a saved set and is shown read-only;
        ' otherwise the four rows are restored from the values kept in each control's Tag.
        CondNo = cobStep4_Condition.SelectedIndex
        If GLB_FitGainStep4(CondNo).Condition(0).Name <> "" Then
            '条件保存値表示（ファイル読込値）の場合
            tlpStep4_Condition.Enabled = False
            '保存データ　表示
            With dgvStep4
                DefaultCellStyle_Index = .Columns("dgvCIndex1").Index '列インデックス
                For i As Integer = 0 To 3
                    cobStep4_Ext(i).SelectedItem = GLB_FitGainStep4(CondNo).Condition(i).Ext
                    cobStep4_Sort(i).SelectedItem = GLB_FitGainStep4(CondNo).Condition(i).Sort
                    ' Minimum and Maximum are widened first because assigning a NumericUpDown
                    ' Value outside its range throws.
                    If nudStep4_LimVal(i).Minimum > GLB_FitGainStep4(CondNo).Condition(i).LimVal Then nudStep4_LimVal(i).Minimum = GLB_FitGainStep4(CondNo).Condition(i).LimVal
                    If nudStep4_LimVal(i).Maximum < GLB_FitGainStep4(CondNo).Condition(i).LimVal Then nudStep4_LimVal(i).Maximum = GLB_FitGainStep4(CondNo).Condition(i).LimVal
                    nudStep4_LimVal(i).Value = GLB_FitGainStep4(CondNo).Condition(i).LimVal
                    cobStep4_LimCond(i).SelectedItem = GLB_FitGainStep4(CondNo).Condition(i).LimCond
                    ' The first header whose text contains the saved name is taken, so one name
                    ' inside another could match the wrong header.
                    For Each InSel As indexdata In dgvStep4_Index_Header
                        '項目を格納している列ヘッダーを検索
                        If InSel.Value.IndexOf(GLB_FitGainStep4(CondNo).Condition(i).Name) >= 0 Then
                            'ゲインは見出しに任意文１行'Index1～があるので参照変更する
                            .Columns(DefaultCellStyle_Index + i).HeaderText = InSel.Value & ControlChars.Lf & "(" & cobStep4_Ext(i).Text & ")"
                            .Columns(DefaultCellStyle_Index + i).DefaultCellStyle.Format = InSel.Format
                            cobStep4_Index(i).SelectedValue = InSel.Key 'dgvStep4上の列番号
                            Exit For
                        End If
                    Next
                Next
            End With
            ReDispFitGain_Step4(False)
            ' Tab 0 shows the saved table; the editable branch below switches to tab 1.
            Tabstrip2.SelectedIndex = 0 '保存テーブル表示
        Else
            '条件変更値表示（保存データ選択）の場合
            For i As Integer = 0 To 3
                'controlから条件整理
                cobStep4_Ext(i).SelectedItem = DirectCast(cobStep4_Ext(i).Tag, String)
                ' Each Tag holds the last user choice, written by the condition change handlers in
                ' this region.
                cobStep4_Sort(i).SelectedItem = DirectCast(cobStep4_Sort(i).Tag, String)
                cobStep4_LimCond(i).SelectedItem = DirectCast(cobStep4_LimCond(i).Tag, String)
                nudStep4_LimVal(i).Value = nudStep4_LimVal(i).Tag
                ' The index column header and format are rebuilt for each row, with IndexFlg True
                ' so limits and panels follow the restored item.
                cobStep4_Index(i).SelectedItem = DirectCast(cobStep4_Index(i).Tag, indexdata)
                '表示項目整理
                cobStep4_Index_Sub(i, True)
            Next
            ReDispFitGain_Step4(False)
            ' The panel is enabled only after all rows are restored; the change handlers act only
            ' while it is enabled.
            tlpStep4_Condition.Enabled = True '更新可能に
            Tabstrip2.SelectedIndex = 1 '評価テーブル表示
        End If
    End Sub
    ''' <summary>
    ''' Handles all four combos of condition row 1. Disabling tlpStep4_Condition acts as a re-entry
    ''' guard, so changes made while rebuilding do not trigger nested redraws. The new selection is
    ''' kept in Tag for cobStep4_Condition to restore. IndexFlg is True only when the item combo
    ''' itself changed.
    ''' </summary>
    Private Sub cobStep4_Index1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep4_Index1.SelectedIndexChanged, cobStep4_Sort1.SelectedIndexChanged, cobStep4_Ext1.SelectedIndexChanged, cobStep4_LimCond1.SelectedIndexChanged
        If tlpStep4_Condition.Enabled Then
            tlpStep4_Condition.Enabled = False '処理が終るまで更新を中止する
            With CType(sender, ComboBox)
                .Tag = .SelectedItem
                cobStep4_Index_Sub(0, (CType(sender, ComboBox).Name = "cobStep4_Index1"))
            End With

            ReDispFitGain_Step4(False)
            tlpStep4_Condition.Enabled = True '解除
        End If
    End Sub
    ''' <summary>
    ''' Same as row 1, for condition row index 1.
    ''' </summary>
    Private Sub cobStep4_Index2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep4_Index2.SelectedIndexChanged, cobStep4_Sort2.SelectedIndexChanged, cobStep4_Ext2.SelectedIndexChanged, cobStep4_LimCond2.SelectedIndexChanged
        If tlpStep4_Condition.Enabled Then
            tlpStep4_Condition.Enabled = False '処理が終るまで更新を中止する
            With CType(sender, ComboBox)
                .Tag = .SelectedItem
                cobStep4_Index_Sub(1, (CType(sender, ComboBox).Name = "cobStep4_Index2"))
            End With
            ReDispFitGain_Step4(False)
            tlpStep4_Condition.Enabled = True '解除
        End If
    End Sub
    ''' <summary>
    ''' Same as row 1, for condition row index 2.
    ''' </summary>
    Private Sub cobStep4_Index3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep4_Index3.SelectedIndexChanged, cobStep4_Sort3.SelectedIndexChanged, cobStep4_Ext3.SelectedIndexChanged, cobStep4_LimCond3.SelectedIndexChanged
        If tlpStep4_Condition.Enabled Then
            tlpStep4_Condition.Enabled = False '処理が終るまで更新を中止する
            With CType(sender, ComboBox)
                .Tag = .SelectedItem
                cobStep4_Index_Sub(2, (CType(sender, ComboBox).Name = "cobStep4_Index3"))
            End With
            ReDispFitGain_Step4(False)
            tlpStep4_Condition.Enabled = True '解除
        End If
    End Sub
    ''' <summary>
    ''' Same as row 1, for condition row index 3.
    ''' </summary>
    Private Sub cobStep4_Index4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep4_Index4.SelectedIndexChanged, cobStep4_Sort4.SelectedIndexChanged, cobStep4_Ext4.SelectedIndexChanged, cobStep4_LimCond4.SelectedIndexChanged
        If tlpStep4_Condition.Enabled Then
            tlpStep4_Condition.Enabled = False '処理が終るまで更新を中止する
            With CType(sender, ComboBox)
                .Tag = .SelectedItem
                cobStep4_Index_Sub(3, (CType(sender, ComboBox).Name = "cobStep4_Index4"))
            End With
            ReDispFitGain_Step4(False)
            tlpStep4_Condition.Enabled = True '解除
        End If
    End Sub
    ''' <summary>
    ''' Updates the table column for condition row No, which is No columns right of dgvCIndex1. For
    ''' example, with dgvCIndex1 at column 5 and No 2, column 7 is used. Selecting None (-1) clears
    ''' that column only when IndexFlg is set. A real item sets the header and format, and with
    ''' IndexFlg also loads its limits and enables the row's panel.
    ''' </summary>
    Private Sub cobStep4_Index_Sub(No As Integer, IndexFlg As Boolean)
        Dim Index As Integer
        Dim ColumnsNo As Integer

        ' SelectedValue is converted late-bound to Integer because Option Strict is off.
        Index = cobStep4_Index(No).SelectedValue
        If Index < 0 Then
            'None　はindex=-1が入る
            If IndexFlg Then
                'Indexをクリアした場合
                With dgvStep4
                    ColumnsNo = .Columns("dgvCIndex1").Index + No
                    .Columns(ColumnsNo).HeaderText = ""
                    .Columns(ColumnsNo).DefaultCellStyle.Format = Nothing
                End With
                pnlStep4_index(No).Enabled = False
            End If
        Else
            '項目を選択した場合
            With dgvStep4
                ColumnsNo = .Columns("dgvCIndex1").Index + No
                .Columns(ColumnsNo).HeaderText = cobStep4_Index(No).Text & ControlChars.Lf & "(" & cobStep4_Ext(No).Text & ")"
                ' Format is read late-bound from the selected indexdata item.
                .Columns(ColumnsNo).DefaultCellStyle.Format = cobStep4_Index(No).SelectedItem.Format
            End With
            If IndexFlg Then
                Call GetLimMinAndMax(Index, nudStep4_LimVal(No)) '上下限の範囲を取得し、ヘッダに設定
                pnlStep4_index(No).Enabled = True
            End If
        End If
    End Sub
    '条件設定
    Private Sub nudStep4_LimVal_ValueChanged(sender As Object, e As EventArgs) Handles nudStep4_LimVal1.ValueChanged, nudStep4_LimVal2.ValueChanged, nudStep4_LimVal3.ValueChanged, nudStep4_LimVal4.ValueChanged
        ' The new limit is stored in Tag for later restore, under the same re-entry guard as the
        ' combo handlers.
        If tlpStep4_Condition.Enabled Then
            tlpStep4_Condition.Enabled = False '処理が終るまで更新を中止する
            With CType(sender, NumericUpDown)
                .Tag = .Value
            End With
            ReDispFitGain_Step4(False)
            tlpStep4_Condition.Enabled = True '解除
        End If
    End Sub

    Private Sub dgvStep4_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvStep4.CurrentCellDirtyStateChanged
        Dim cellNoSelect As Integer

        '選択をクリックすると直ぐにチェックセルイベントが動作するよう、
        '先にcommitする処理が必要
        With dgvStep4
            cellNoSelect = .Columns("dgvCSelect").Index
            ' Only the select checkbox column is committed at once. Other columns keep the normal
            ' commit that happens on leaving the cell.
            If .CurrentCellAddress.X = cellNoSelect Then
                If .IsCurrentCellDirty Then
                    .CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Keeps at most one row checked. Checking a row unchecks the others and makes the checked row
    ''' read-only, so it cannot be cleared by clicking it again. Any exception inside the handler is
    ''' swallowed.
    ''' </summary>
    Private Sub dgvStep4_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStep4.CellValueChanged
        Dim selectFlg As Boolean
        Dim Rigidity As Integer
        Dim Mode As Integer
        Dim cellNoSelect As Integer
        Try
            With dgvStep4
                cellNoSelect = .Columns("dgvCSelect").Index
                '剛性とモードのチェックボックスが選択された場合
                If e.ColumnIndex = cellNoSelect Then
                    If CBool(.Rows(e.RowIndex).Cells("dgvCSelect").Value) Then
                        '１行をチェックしたら他のチェックを外す　＆　チェックした行rowIndexはセル変更不可）
                        For i As Integer = 0 To .RowCount - 1
                            If i <> e.RowIndex Then
                                If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                                    '１度セル読み取り専用を解除しないとセル値を変えられない
                                    .Rows(i).Cells("dgvCSelect").ReadOnly = False
                                    .Rows(i).Cells("dgvCSelect").Value = False
                                End If
                            Else
                                'チェックした行は変更不可にする
                                .Rows(i).Cells("dgvCSelect").ReadOnly = True
                            End If
                        Next
                        If Step3EndFlg Then
                            Rigidity = CInt(.Rows(e.RowIndex).Cells("dgvCRigidity").Value)
                            Mode = CInt(.Rows(e.RowIndex).Cells("dgvCMode").Value)
                            ' Example: the device reports rigidity 14 and mode 0 and the checked
                            ' row is 14/0, so EEPROM writing is enabled and sending is disabled.
                            selectFlg = (FGValue(FG.Step1.Rigidity) = Rigidity And _
                                         FGValue(FG.Step1.Mode) = Mode)
                            BtnStep4_EEP.Enabled = selectFlg
                            BtnStep4_Send.Enabled = Not selectFlg
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            'エラートラップすると例外の時上記のイベント動作
        End Try
    End Sub

#End Region

#Region "ステップ4評価テーブル　ボタンイベント"
    'ファイル読込値を戻した場合
    'FitGainParameterを送信＞EEPROM書き込み＞送信ボタン　不可
    'FitGainParameterを送信＞変更＞送信ボタン　可能
    '変更　＞　送信＞EEPROM書き込み＞送信ボタン　不可
    '変更　＞　送信の状態で戻る＞送信ボタン　元に戻る

    '送信
    Private Sub BtnStep4_Send_Click(sender As Object, e As EventArgs) Handles BtnStep4_Send.Click
        Step4_Send_Click_Sub(True)
    End Sub
    ''' <summary>
    ''' Sends the first checked row's rigidity and mode, which stay -1 when no row is checked. With
    ''' CheckFlg False the confirmation is skipped and yn stays True. The button states are
    ''' recomputed from FGValue at the end whether or not anything was sent.
    ''' </summary>
    Private Sub Step4_Send_Click_Sub(CheckFlg As Boolean)
        Dim yn As Boolean = True
        Dim msg As String
        Dim Rigidity As Integer = -1
        Dim Mode As Integer = -1
        Dim oldValue As Integer
        Dim newValue As Integer
        'dgvStep4からユーザーが選択した剛性とモードを取得
        With dgvStep4
            For i As Integer = 0 To .RowCount - 1
                If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                    Rigidity = CInt(.Rows(i).Cells("dgvCRigidity").Value)
                    Mode = CInt(.Rows(i).Cells("dgvCMode").Value)
                    Exit For
                End If
            Next
        End With
        If Rigidity >= 0 And Mode >= 0 Then
            If CheckFlg Then
                msg = Replace(rm.GetString("FrmFitGain_EEP_Kakunin"), "%RIGIDITY%", Rigidity)
                msg = Replace(msg, "%MODE%", Mode)
                yn = UTY_Sure(msg, "よろしいですか？")
            End If
            ' A zero m_StatusStep after the dialog leaves the send and the button update undone.
            If m_StatusStep = 0 Then Exit Sub
            If yn Then
                'パラメータ送信
                With GLB_FitGainStep1(3)
                    ' The current value is read before the change so CngPmtVal receives both old
                    ' and new; slot 3 of GLB_FitGainStep1 carries rigidity and slot 4 carries
                    ' mode.
                    oldValue = CInt(GLB_user_data(.assortment, .no))
                    newValue = Rigidity
                    Call CngPmtVal(.assortment, .no, newValue, oldValue)
                    '剛性変更してみて実際に読み込まれた値をtxtGouseiに代入
                    '（現在の値を取り出している）
                    txtGousei_Value = CInt(GLB_user_data(.assortment, .no))
                End With
                With GLB_FitGainStep1(4)
                    oldValue = CInt(GLB_user_data(.assortment, .no))
                    newValue = Mode
                    Call CngPmtVal(.assortment, .no, newValue, oldValue)
                End With
            End If
        End If
        ' Compares what FGValue now reports with the selection, so a send that took effect enables
        ' EEPROM writing and disables sending.
        yn = (FGValue(FG.Step1.Rigidity) = Rigidity And _
              FGValue(FG.Step1.Mode) = Mode)
        BtnStep4_EEP.Enabled = yn
        BtnStep4_Send.Enabled = Not yn
    End Sub

    'EEPROM書き込み
    Private Sub BtnStep4_EEP_Click(sender As Object, e As EventArgs) Handles BtnStep4_EEP.Click
        EEP_Click()
    End Sub
    ''' <summary>
    ''' Receives the latest parameters first, then writes EEPROM through FrmEEP only if MSD_check
    ''' agrees, and repaints parameters afterwards. The send button is disabled only when GLB_OK is
    ''' set and the selection equals the device values.
    ''' </summary>
    Private Sub EEP_Click()
        Dim f As Boolean
        Dim EEP As FrmEEP
        '最新情報を受信
        RecvParameter() 'パラメータ取得
        f = True
        If MSD_check(f, rm.GetString("WritingEEPROM").ToString) Then
            'EEPROMに書き込む
            EEP = New FrmEEP
            EEP.Exec("/USER/明示的に書込", False)
            EEP.Dispose()
            'ユーザーパラメータを再取得して各画面に放り込む
            RepaintPA()
            'EEPROMに書き込んだら引数リストが同じ場合、選択できないようにする
            If GLB_OK Then BtnStep4_Send.Enabled = Not EEP_Enabled()
        End If
    End Sub
    ''' <summary>
    ''' True only when a row is checked and both its rigidity and mode equal the current FGValue
    ''' entries.
    ''' </summary>
    Private Function EEP_Enabled() As Boolean
        '送信ボタンがクリックされた後
        Dim ret As Boolean
        Dim Rigidity As Integer = -1
        Dim Mode As Integer = -1

        ret = False
        'dgvStep4からユーザーが選択した剛性とモードを取得
        With dgvStep4
            For i As Integer = 0 To .RowCount - 1
                If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                    Rigidity = CInt(.Rows(i).Cells("dgvCRigidity").Value)
                    Mode = CInt(.Rows(i).Cells("dgvCMode").Value)
                    Exit For
                End If
            Next
        End With
        If Not (Rigidity < 0 Or Mode < 0) AndAlso _
           (FGValue(FG.Step1.Rigidity) = Rigidity And _
           FGValue(FG.Step1.Mode) = Mode) Then
            ret = True
        End If
        Return ret
    End Function

    '保存
    Private Sub BtnStep4_Save_Click(sender As Object, e As EventArgs) Handles BtnStep4_Save.Click
        Step4_Save_Click_Sub()
    End Sub

    ''' <summary>
    ''' Exits quietly on an empty file name, when FIL_SaveYame returns True, or on any exception
    ''' while choosing the file.
    ''' </summary>
    Private Sub Step4_Save_Click_Sub()
        Dim filename As String
        Dim mtxSave As Mutex
        Dim hasLock As Boolean = False

        Try
            filename = FIL_SelectFile("fit", "write", F_FILTER_FIT)
            If filename = "" Then Exit Sub
            '上書き保存確認
            If FIL_SaveYame(filename) Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try

        'Mutexオブジェクトをアプリケーションのプロダクト名で生成
        mtxSave = New Mutex(False, Application.ProductName & "USerFGC")
        Try

            'ミューテックス獲得のリクエストを送信する
            hasLock = mtxSave.WaitOne(1000, False)
            If hasLock Then
                'データファイル書き込み
                Dim f As String
                ' For encodings other than UTF-16 the UI culture is switched to en-US for the
                ' write and then set back to culture, and the last argument is True.
                If rm.GetString("EncordName").ToString <> "UTF-16" Then
                    Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                    f = m_FitGainFileIndex
                    FIL_SaveFitGainDataFile(filename, f, True)
                    Thread.CurrentThread.CurrentUICulture = culture
                Else
                    f = m_FitGainFileIndex
                    FIL_SaveFitGainDataFile(filename, f, False)
                End If
            End If
        Finally
            ' ReleaseMutex is called only when the lock was obtained, since releasing a mutex the
            ' thread does not own throws.
            If hasLock Then mtxSave.ReleaseMutex()
            'ミューテックスを閉じる
            mtxSave.Close()
        End Try

    End Sub
#End Region


#Region "ステップ3 ステップ計算(msec)"
    Private Sub nudStep_Time_Leave(sender As Object, e As EventArgs) Handles nudStep_Time.Leave
        ' While Tag is True, the ValueChanged handler skips its call, so refilling an empty box
        ' does not trigger a second update before the explicit one here.
        nudStep_Time.Tag = True
        ' A NumericUpDown whose text was erased still holds its last Value, so that value is
        ' written back into the box.
        If nudStep_Time.Text = "" Then nudStep_Time.Text = nudStep_Time.Value
        Step_Time_Changed_Sub()
        nudStep_Time.Tag = False
    End Sub
    Private Sub nudStep_Time_ValueChanged(sender As Object, e As EventArgs) Handles nudStep_Time.ValueChanged
        ' Tag is set only during Leave, so ordinary value changes update immediately.
        If Not CBool(nudStep_Time.Tag) Then Step_Time_Changed_Sub()

    End Sub
    Private Sub Step_Time_Changed_Sub()
        ' Nothing is copied until LoadFlg is set. Afterwards the time goes into Step 1, and the
        ' Step 4 table is redrawn only while Step 4 is showing.
        If LoadFlg Then
            nudStep1_Time.Value = nudStep_Time.Value
            If m_StatusStep = StatusStep.Step4 Then
                ReDispFitGain_Step4(False)
            End If
        End If
    End Sub
#End Region

End Class
End Namespace

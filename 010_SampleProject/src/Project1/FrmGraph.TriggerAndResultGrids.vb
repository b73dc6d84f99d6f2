' Fills the graph form's trigger, sub-condition and result grids from shared waveform state:
' GLB_WaveMC, GLB_GrpMsrItm, the reference arrays and the cursor data. DispTrgGrid builds the
' trigger grid and brings the sampling control in line with the stored sample time. DispSubGrid
' swaps three columns of the sub-condition grid for combo or text columns, then fills conditions A
' and B. DispResultGrid only starts a timer; its tick stops the timer and calls
' DispResultGridInfo, which rebuilds the result table for the live data and each stored reference.
' Combo cells get their text from stored indices through lookup helpers, and an empty lookup
' result leaves the cell unset.
Imports System.Math
Imports System.Threading
Imports Project1.FrmGraphSelect

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the trigger grid one row at a time. Column 0 holds a resource label and column 1
    ''' holds a new combo cell filled by LoadCmb from a numbered list. The stored setting is then
    ''' mapped back to that list's display text.
    ''' </summary>
    Private Sub DispTrgGrid()

        Dim crCmb As DataGridViewComboBoxCell

        Trg_Setting.ClearSelection()
        Trg_Setting.Enabled = False

        ' The averaging row only exists when GLB_TrigAverageDisp is set, so rows 0 to 2 are always
        ' built and row 3 is optional.
        If (GLB_TrigAverageDisp) Then
            Trg_Setting.RowCount = 4
        Else
            Trg_Setting.RowCount = 3
        End If

        'サンプリングトラックバーの設定（Ａ形の含む）
        If (ModeA6Extention = False) Then
            'A形以外の機種の場合
            If (SldSmp.Maximum < GLB_WaveMC.sample_time) Then
                ' Clamps the stored sample time to the slider's top so the inverted value below
                ' cannot fall under the slider minimum.
                GLB_WaveMC.sample_time = CShort(SldSmp.Maximum)
            End If
            ' The slider runs backwards: Value = Maximum + Minimum - sample_time. With Minimum 1,
            ' Maximum 10 and sample_time 3, Value is 8, so a longer sample time sits further left.
            SldSmp.Value = SldSmp.Maximum + SldSmp.Minimum - GLB_WaveMC.sample_time
            ' The handler is called directly because setting Value to the value it already holds
            ' raises no ValueChanged event, and the display tied to it must still refresh.
            SldSmp_ValueChanged(SldSmp, New System.EventArgs())
        Else
            'A形の場合
            If (CDbl(nudSampling.Maximum) < GLB_WaveMC.sample_time * GLB_WaveMC.sample_unit * 1000) Then
                If (nudSampling.Minimum > 0) Then
                    ' Sets the sample count to Maximum / Minimum. For example, a maximum of 100
                    ' and a minimum of 0.5 give 200.
                    GLB_WaveMC.sample_time = CShort(nudSampling.Maximum / nudSampling.Minimum)
                Else
                    ' With a zero or negative minimum the division is skipped and the sample time
                    ' falls to 0.
                    GLB_WaveMC.sample_time = 0
                End If
            End If
            ' Writes the millisecond value back into the control, and the next line runs its
            ' handler for the same reason as the slider branch.
            nudSampling.Value = CDec(GLB_WaveMC.sample_time * GLB_WaveMC.sample_unit * 1000)
            nudSampling_ValueChanged(nudSampling, New EventArgs())
        End If

        'グラフ表示先
        '  行
        Trg_Setting.Rows(0).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_triggerPlace").ToString()
        '  列
        Dim crCmbCell As New DataGridViewComboBoxCell
        Dim SetValue As String
        crCmbCell.FlatStyle = FlatStyle.Flat
        LoadCmb(crCmbCell, 0)
        ' Each row gets its own cell object, so every row can carry a different LoadCmb list. List
        ' 0 supplies this row's choices.
        Trg_Setting.Rows(0).Cells(1) = crCmbCell
        ' Mono inserts the new cell before the old one instead of replacing it: the old one goes.
        If Trg_Setting.Rows(0).Cells.Count > Trg_Setting.ColumnCount Then Trg_Setting.Rows(0).Cells.RemoveAt(2)
        ' Unlocks the new cell, since it replaced whatever cell the row held before.
        Trg_Setting.Rows(0).Cells(1).ReadOnly = False

        '電源投入時のみ初期値を設定
        SetValue = GetCmbIndex2Value(0, GLB_WaveMC.triger_position)
        ' GetCmbIndex2Value maps the stored triger_position through list 0. An empty result leaves
        ' the cell without a value instead of selecting a wrong item.
        If (SetValue <> "") Then
            Trg_Setting.Rows(0).Cells(1).Value = SetValue
        End If

        'トリガー設定
        'シングルトリガー
        '  行
        Trg_Setting.Rows(1).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_Singletrigger").ToString()
        '  列
        crCmb = New DataGridViewComboBoxCell
        crCmb.FlatStyle = FlatStyle.Flat
        LoadCmb(crCmb, 1)
        Trg_Setting.Rows(1).Cells(1) = crCmb
        ' Same cell swap and surplus-cell removal as row 0, this time with list 1 for the
        ' single-trigger setting.
        If Trg_Setting.Rows(1).Cells.Count > Trg_Setting.ColumnCount Then Trg_Setting.Rows(1).Cells.RemoveAt(2)
        Trg_Setting.Rows(1).Cells(1).ReadOnly = False

        '電源投入時のみ初期値を設定
        SetValue = GetCmbIndex2Value(1, GLB_WaveMC.single_triger)
        If (SetValue <> "") Then
            Trg_Setting.Rows(1).Cells(1).Value = SetValue
        End If

        'トリガーコンディション
        '  行
        Trg_Setting.Rows(2).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_triggerCondition").ToString()
        '  列
        crCmb = New DataGridViewComboBoxCell
        crCmb.FlatStyle = FlatStyle.Flat
        LoadCmb(crCmb, 2)
        ' Row 2 uses list 2 and is read back from triger_condition in the same way.
        Trg_Setting.Rows(2).Cells(1) = crCmb
        If Trg_Setting.Rows(2).Cells.Count > Trg_Setting.ColumnCount Then Trg_Setting.Rows(2).Cells.RemoveAt(2)
        Trg_Setting.Rows(2).Cells(1).ReadOnly = False

        '電源投入時のみ初期値を設定
        SetValue = GetCmbIndex2Value(2, GLB_WaveMC.triger_condition)
        If (SetValue <> "") Then
            Trg_Setting.Rows(2).Cells(1).Value = SetValue
        End If

        If (GLB_TrigAverageDisp) Then
            'トリガー加算平均
            '  行
            Trg_Setting.Rows(3).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_triggerDataAverage")
            '  列
            crCmb = New DataGridViewComboBoxCell
            crCmb.FlatStyle = FlatStyle.Flat
            ' The averaging choices come from list 6, and the stored value triger_averageing is
            ' mapped through that same list.
            LoadCmb(crCmb, 6)
            Trg_Setting.Rows(3).Cells(1) = crCmb
            If Trg_Setting.Rows(3).Cells.Count > Trg_Setting.ColumnCount Then Trg_Setting.Rows(3).Cells.RemoveAt(2)
            Trg_Setting.Rows(3).Cells(1).ReadOnly = False

            '電源投入時のみ初期値を設定
            SetValue = GetCmbIndex2Value(6, GLB_WaveMC.triger_averageing)
            If (SetValue <> "") Then
                Trg_Setting.Rows(3).Cells(1).Value = SetValue
            End If
        End If
        ' Enabling only after every row is filled lets the user edit only a complete grid.
        Trg_Setting.Enabled = True
    End Sub
    '******************************************************************************
    '   機能　：　副変数グリッド
    '******************************************************************************
    Private Sub DispSubGrid()

        ' Builds the sub-condition grid: row 0 is condition A and row 1 is condition B. Columns
        ' used: 1 item, 2 filter, 3 level, 4 level suffix, 5 slope, 6 delay, 7 delay unit.
        Dim RowIndex As Integer 'グリッドの行インデックス
        Dim SetValue As String
        Dim ZikoMonIndex As Short
        Dim WrkFmt As String

        Sub_Setting.ClearSelection()
        Sub_Setting.Enabled = False

        ' Exactly two rows. Every A/B choice below picks between the _A and _B fields by RowIndex
        ' 0 or 1.
        Sub_Setting.RowCount = 2

        'グリッドヘッダー設定（行）
        Sub_Setting.Rows(0).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_ConditionA").ToString()
        Sub_Setting.Rows(1).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_ConditionB").ToString()

        'グリッドヘッダー設定（列）
        WrkFmt = rm.GetString("FrmGraphSelect_FrmGraph_triggerObject").ToString()
        Dim objCol As New DataGridViewComboBoxColumn
        Dim WrkIndex As Integer
        objCol.FlatStyle = FlatStyle.Flat
        ' Column replacement keeps position and width. The old column's width is read by its
        ' localized name, the new column is inserted at the old index, the old one is removed by
        ' name, and only then does the new column take that name.
        WrkIndex = Sub_Setting.Columns(WrkFmt).Width
        ' The item column's list comes from the measurement item table through LoadCmbGrpMsrItm,
        ' not from a LoadCmb list.
        LoadCmbGrpMsrItm(objCol, 0, 1, -1, CType(-1, GrpMsrItmSyurui))
        objCol.DataPropertyName = WrkFmt
        Sub_Setting.Columns.Insert(Sub_Setting.Columns(WrkFmt).Index, objCol)
        Sub_Setting.Columns.Remove(WrkFmt)
        ' The name is assigned only after the old column is removed, so Columns(WrkFmt) and
        ' Remove(WrkFmt) above never find two columns with the same name.
        objCol.Name = WrkFmt
        objCol.Width = WrkIndex

        WrkFmt = rm.GetString("FrmGraphSelect_FrmGraph_Slope").ToString()
        Dim objCmbCol As New DataGridViewComboBoxColumn
        objCmbCol.FlatStyle = FlatStyle.Flat
        WrkIndex = Sub_Setting.Columns(WrkFmt).Width

        ' The slope column uses list 4, the same list the slope values are read back from near the
        ' end of the loop.
        LoadCmb(objCmbCol, 4)
        objCmbCol.DataPropertyName = WrkFmt
        Sub_Setting.Columns.Insert(Sub_Setting.Columns(WrkFmt).Index, objCmbCol)
        Sub_Setting.Columns.Remove(WrkFmt)
        objCmbCol.Name = WrkFmt
        objCmbCol.Width = WrkIndex

        WrkFmt = rm.GetString("FrmGraphSelect_FrmGraph_Delay").ToString()
        Dim objTextCol As New DataGridViewTextBoxColumn
        WrkIndex = Sub_Setting.Columns(WrkFmt).Width
        objTextCol.DataPropertyName = WrkFmt
        Sub_Setting.Columns.Insert(Sub_Setting.Columns(WrkFmt).Index, objTextCol)
        Sub_Setting.Columns.Remove(WrkFmt)
        objTextCol.Name = WrkFmt
        ' The delay column is hidden but still present, so cell 6 below is written for both rows.
        objTextCol.Visible = False
        objTextCol.Width = WrkIndex


        ' Cell 6 starts at "0" and is overwritten by the stored delay at the end of each pass.
        ' Cell 7 always shows the millisecond label.
        For RowIndex = 0 To Sub_Setting.RowCount - 1
            '項目
            Sub_Setting.Rows(RowIndex).Cells(1).ReadOnly = False
            'スロープ
            Sub_Setting.Rows(RowIndex).Cells(5).ReadOnly = False
            '遅延
            Sub_Setting.Rows(RowIndex).Cells(6).Value = "0"
            Sub_Setting.Rows(RowIndex).Cells(6).ReadOnly = False
            '波形側だけ対応したため。正の場合別メッセージを呼ぶ必要有り
            Sub_Setting.Rows(RowIndex).Cells(7).Value = rm.GetString("FrmGraphSelect_FrmGraph_ms").ToString()

            If (RowIndex = 0) Then
                ' Maps trigger object A to both its display text and its index in GLB_GrpMsrItm.
                ' The index drives the filter and level handling below.
                SetValue = GetCmbGrpMsrItmNo2Value(GLB_WaveMC.triger_object_A)
                ZikoMonIndex = GetCmbGrpMsrItmNo2Index(GLB_WaveMC.triger_object_A)
            Else
                SetValue = GetCmbGrpMsrItmNo2Value(GLB_WaveMC.triger_object_B)
                ZikoMonIndex = GetCmbGrpMsrItmNo2Index(GLB_WaveMC.triger_object_B)
            End If

            '電源投入時のみ初期値を設定
            If (SetValue <> "") Then
                Sub_Setting.Rows(RowIndex).Cells(1).Value = SetValue
                ' DispSubGridRow gets the item index and row number once the item cell holds a
                ' value, before cells 2 and 3 are filled.
                DispSubGridRow(ZikoMonIndex, CShort(RowIndex))

                'マッチフレーム（グリッドにフィルタ列がある時）
                If (GLB_GrpMsrItm(ZikoMonIndex).Filter) Then
                    If (RowIndex = 0) Then
                        SetValue = GetCmbIndex2Value(3, GLB_WaveMC.triger_filter_A)
                    Else
                        SetValue = GetCmbIndex2Value(3, GLB_WaveMC.triger_filter_B)
                    End If

                    '電源投入時のみ初期値を設定
                    If (SetValue <> "") Then
                        Sub_Setting.Rows(RowIndex).Cells(2).Value = SetValue
                    End If
                End If
                'レベル
                Select Case GLB_GrpMsrItm(ZikoMonIndex).TrgLevelKey
                    ' For error-type items the stored level is a code, turned into text by
                    ' GetCmbErrNo2Value. An empty result leaves cell 3 alone.
                    Case "ERROR DATA"
                        If (RowIndex = 0) Then
                            SetValue = GetCmbErrNo2Value(GLB_WaveMC.triger_level_A)
                        Else
                            SetValue = GetCmbErrNo2Value(GLB_WaveMC.triger_level_B)
                        End If

                        If (SetValue <> "") Then
                            Sub_Setting.Rows(RowIndex).Cells(3).Value = SetValue
                        End If
                    ' Warning-type items map their stored level the same way, through
                    ' GetCmbWarningNo2Value.
                    Case "WARNING DATA"
                        If (RowIndex = 0) Then
                            SetValue = GetCmbWarningNo2Value(GLB_WaveMC.triger_level_A)
                        Else
                            SetValue = GetCmbWarningNo2Value(GLB_WaveMC.triger_level_B)
                        End If

                        If (SetValue <> "") Then
                            Sub_Setting.Rows(RowIndex).Cells(3).Value = SetValue
                        End If
                    Case Else
                        'レベル２桁であればレベル２から情報を取得します
                        If (GLB_GrpMsrItm(ZikoMonIndex).ShingouSize = 1) Then
                            ' Items with ShingouSize 1 treat the stored level as an index into
                            ' list 1, not as a number.
                            If (RowIndex = 0) Then
                                SetValue = GetCmbIndex2Value(1, GLB_WaveMC.triger_level_A)
                            Else
                                SetValue = GetCmbIndex2Value(1, GLB_WaveMC.triger_level_B)
                            End If

                            If (SetValue <> "") Then
                                Sub_Setting.Rows(RowIndex).Cells(3).Value = SetValue
                            End If
                        Else

                            ' Otherwise the level is numeric: stored level times Scaling. For
                            ' example, level 25 with Scaling 0.1 shows 2.5.
                            If (RowIndex = 0) Then
                                ' In a WFG match frame, a "[V]" item with Scaling 1 is also
                                ' multiplied by GLB_MatchFrame.scale and rounded away from zero.
                                ' For example, level 5 with scale 0.5 gives 2.5, which shows as 3.
                                If GLB_MatchFrameType.WFG AndAlso GLB_GrpMsrItm(ZikoMonIndex).Unit = "[V]" AndAlso
                                    GLB_GrpMsrItm(ZikoMonIndex).Scaling = 1 Then
                                    'WFG FTE VからPVへの電圧単位変更対応
                                    Sub_Setting.Rows(RowIndex).Cells(3).Value = _
                                        Round(GLB_WaveMC.triger_level_A * GLB_GrpMsrItm(ZikoMonIndex).Scaling * GLB_MatchFrame.scale _
                                              , MidpointRounding.AwayFromZero)
                                Else
                                    ' Without the WFG case the product is shown unrounded.
                                    Sub_Setting.Rows(RowIndex).Cells(3).Value = GLB_WaveMC.triger_level_A * GLB_GrpMsrItm(ZikoMonIndex).Scaling
                                End If
                            Else
                                If GLB_MatchFrameType.WFG AndAlso GLB_GrpMsrItm(ZikoMonIndex).Unit = "[V]" AndAlso
                                    GLB_GrpMsrItm(ZikoMonIndex).Scaling = 1 Then
                                    'WFG FTE VからPVへの電圧単位変更対応
                                    Sub_Setting.Rows(RowIndex).Cells(3).Value = _
                                        Round(GLB_WaveMC.triger_level_B * GLB_GrpMsrItm(ZikoMonIndex).Scaling * GLB_MatchFrame.scale _
                                              , MidpointRounding.AwayFromZero)
                                Else
                                    Sub_Setting.Rows(RowIndex).Cells(3).Value = GLB_WaveMC.triger_level_B * GLB_GrpMsrItm(ZikoMonIndex).Scaling
                                End If
                            End If
                        End If
                End Select

            Else
                ' No item matched the stored trigger object. Cells 2 to 4 become read-only text
                ' cells showing the Hifn3 string and the raw stored level.
                Dim TextCell As New DataGridViewTextBoxCell
                TextCell.Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3")
                Sub_Setting.Rows(RowIndex).Cells(2) = TextCell
                ' The new cell goes in at index 2, and if the old cell survives it sits at index
                ' 3, so index 3 is the one removed.
                If Sub_Setting.Rows(RowIndex).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows(RowIndex).Cells.RemoveAt(3)
                Sub_Setting.Rows(RowIndex).Cells(2).ReadOnly = True

                Dim TextCell2 As New DataGridViewTextBoxCell
                If (RowIndex = 0) Then
                    ' The raw stored level is shown unscaled, because no item is known to supply a
                    ' Scaling value.
                    TextCell2.Value = GLB_WaveMC.triger_level_A
                Else
                    TextCell2.Value = GLB_WaveMC.triger_level_B
                End If
                Sub_Setting.Rows(RowIndex).Cells(3) = TextCell2
                ' The same surplus-cell check, one index further on because the replaced cell was
                ' at index 3.
                If Sub_Setting.Rows(RowIndex).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows(RowIndex).Cells.RemoveAt(4)
                Sub_Setting.Rows(RowIndex).Cells(3).ReadOnly = True
                Sub_Setting.Rows(RowIndex).Cells(4).Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3")
            End If

            'スロープ
            If (RowIndex = 0) Then
                ' The slope is restored from list 4 in both branches, whether or not an item
                ' matched.
                SetValue = GetCmbIndex2Value(4, GLB_WaveMC.triger_slope_A)
            Else
                SetValue = GetCmbIndex2Value(4, GLB_WaveMC.triger_slope_B)
            End If

            '電源投入時のみ初期値を設定
            If (SetValue <> "") Then
                Sub_Setting.Rows(RowIndex).Cells(5).Value = SetValue
            End If

            '遅延
            If (RowIndex = 0) Then
                ' The stored delay replaces the "0" placeholder written at the top of the loop.
                Sub_Setting.Rows(RowIndex).Cells(6).Value = GLB_WaveMC.triger_delay_A
            Else
                Sub_Setting.Rows(RowIndex).Cells(6).Value = GLB_WaveMC.triger_delay_B
            End If
        Next
        ' Re-enabled only after both condition rows are complete.
        Sub_Setting.Enabled = True
    End Sub

    ''' <summary>
    ''' Only starts the timer, so the table is rebuilt on the next tick, not inside the caller.
    ''' Several calls before that tick lead to a single rebuild.
    ''' </summary>
    Private Sub DispResultGrid()
        TimResult.Enabled = True
    End Sub

    Private Sub TimResult_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimResult.Tick

        ' Stopping the timer first makes each start produce one rebuild.
        TimResult.Enabled = False
        DispResultGridInfo()

    End Sub

    ''' <summary>
    ''' Rebuilds the result table. Row 0 holds the cursor times. Then comes one block of
    ''' AnalogSignalNum rows for the live data, followed by one block per stored reference. Each row
    ''' shows cursor values, amplitude, minimum, maximum and maximum position for one analog signal.
    ''' </summary>
    Private Sub DispResultGridInfo()

        Dim sClm As Integer
        Dim sRow As Integer
        Dim AnalogSignalNum As Integer
        Dim RefNum As Short
        Dim RefCnt As Short
        Dim CrsNum As Short
        ' crsRef(1..CrsNum) holds the indices of references that have data. Slot 0 is unused
        ' because RefCnt 0 stands for the live data.
        Dim crsRef(10) As Short
        Dim CrsClm As Integer
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim SignalNum As Short
        Dim DataValid As Boolean
        Dim DataDsp As Boolean
        Dim PointNumWork As String
        Dim Max As Double
        Dim Min As Double
        Dim MaxPos As Double
        Dim Amplitude As Double

        Result_Dsp.ClearSelection()
        Result_Dsp.Enabled = False

        ' Clearing to zero rows first drops every row of the previous build before the new count
        ' is set.
        Result_Dsp.RowCount = 0
        AnalogSignalNum = 0
        For sClm = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If ((GLB_GrpMsrItm(sClm).Visible) And _
                (GLB_GrpMsrItm(sClm).Selected) And _
                (GLB_GrpMsrItm(sClm).Syurui = GrpMsrItmSyurui.AnalogSignal)) Then
                AnalogSignalNum = AnalogSignalNum + 1
            End If
        Next

        CrsNum = 0
        ' Checks references 0 to 9 and keeps those with SokuteiNum > 0. For example, if only
        ' references 2 and 5 have data, CrsNum is 2 and crsRef(1)=2, crsRef(2)=5.
        For RefCnt = 0 To 9
            If (GLB_WaveMCRef(RefCnt).SokuteiNum > 0) Then
                CrsNum = CShort(CrsNum + 1)
                crsRef(CrsNum) = RefCnt
            End If
        Next

        ' Rows = signals * (references + 1) + 1. With 3 signals and 2 references that gives 3 * 3
        ' + 1 = 10 rows, row 0 being the time row.
        Result_Dsp.RowCount = AnalogSignalNum * (CrsNum + 1) + 1

        ' CrsClm is the signal's position within each block, starting at 1 because row 0 is the
        ' time row.
        CrsClm = 1
        StartIndex = LBound(GLB_GrpMsrItm)
        EndIndex = UBound(GLB_GrpMsrItm)
        SignalNum = CShort(AnalogSignalNum)

        'ヘッダー部の設定スキップ（行・列）
        Result_Dsp.Rows(0).HeaderCell.Value = rm.GetString("FrmGraphSelect_FrmGraph_Time").ToString()
        ' The time row shows the Hifn3 text and the millisecond unit in cells 0 and 1.
        Result_Dsp.Rows(0).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
        Result_Dsp.Rows(0).Cells(1).Value = rm.GetString("FrmGraphSelect_FrmGraph_ms").ToString()

        'カーソル表示ONの時カーソル値編集スキップ
        If (ChkCsr.CheckState = CheckState.Checked) Then
            ' Cursor times use one decimal place. Cell 4 is the second cursor time minus the
            ' first, for example 12.5 - 2.0 shows 10.5.
            Result_Dsp.Rows(0).Cells(2).Value = Strings.Format(WGD_CursorTime(0), "0.0")
            Result_Dsp.Rows(0).Cells(3).Value = Strings.Format(WGD_CursorTime(1), "0.0")
            Result_Dsp.Rows(0).Cells(4).Value = Strings.Format(WGD_CursorTime(1) - WGD_CursorTime(0), "0.0")
        Else
            Result_Dsp.Rows(0).Cells(2).Value = ""
            Result_Dsp.Rows(0).Cells(3).Value = ""
            Result_Dsp.Rows(0).Cells(4).Value = ""

        End If
        'PO側(ゼロ)データの表示スキップの為一旦クリアー
        Result_Dsp.Rows(0).Cells(5).Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
        ' Cells 5 to 8 of the time row hold the Hifn3 text, because amplitude and extremes have no
        ' meaning for time.
        Result_Dsp.Rows(0).Cells(6).Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
        Result_Dsp.Rows(0).Cells(7).Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
        Result_Dsp.Rows(0).Cells(8).Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()

        ' With no analog signals, only the time row is built.
        If (SignalNum > 0) Then
            '-----------------------------------------------------------------
            ' 値設定
            '-----------------------------------------------------------------
            For sRow = StartIndex To EndIndex
                ' A signal's rows sit at CrsClm + AnalogSignalNum * RefCnt. With 3 signals, the
                ' second signal in reference block 1 goes to row 2 + 3 * 1 = 5.
                If ((GLB_GrpMsrItm(sRow).Visible) And (GLB_GrpMsrItm(sRow).Selected) And _
                    (GLB_GrpMsrItm(sRow).Syurui = GrpMsrItmSyurui.AnalogSignal)) Then

                    '行数による繰り返し
                    For RefCnt = 0 To CrsNum

                        'ヘッダー部の設定スキップ（行・列）
                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).HeaderCell.Value = GLB_GrpMsrItm(sRow).ShortName

                        ' RefCnt 0 is the live data, read from GLB_WaveMC and WGDAT. Other values
                        ' read reference crsRef(RefCnt) from GLB_WaveMCRef and WGDATRef.
                        If (RefCnt = 0) Then
                            'PO側(ゼロ)データの表示スキップ
                            Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_Obsrv").ToString()
                            DataValid = False
                            DataDsp = False

                            ' Finds the channel slot whose MesNo equals the item's ShingouNo. If
                            ' none matches, DataValid and DataDsp stay False and the row is
                            ' hidden.
                            For RefNum = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)

                                If (GLB_WaveMC.MesNo(RefNum) = GLB_GrpMsrItm(sRow).ShingouNo) Then
                                    DataValid = WGDAT(RefNum).DataValid
                                    DataDsp = (WGDAT(RefNum).ChkDsp <> 0)

                                    If DataValid = False Then
                                        Exit For
                                    End If

                                    ' The number format follows the digits after the decimal
                                    ' separator in Scaling. Integer scalings give "#0".
                                    PointNumWork = "#0"

                                    '少数点以下１衍以上有りの場合設定
                                    If (InStr(CStr(GLB_GrpMsrItm(sRow).Scaling), GLB15.DecimalSeparator) > 0) Then
                                        PointNumWork = PointNumWork & "."
                                        ' Pads to (length - separator position + 3) characters.
                                        ' Scaling 0.01 is "0.01", length 4 with the separator at
                                        ' 2, so 4 - 2 + 3 = 5 gives "#0.00".
                                        PointNumWork = PointNumWork.PadRight(CInt(CStr(GLB_GrpMsrItm(sRow).Scaling).Length - InStr(CStr(GLB_GrpMsrItm(sRow).Scaling), GLB15.DecimalSeparator) + 3), "0"c)
                                    End If

                                    'カーソル表示ONの時カーソル値編集スキップ
                                    If (ChkCsr.CheckState = CheckState.Checked) Then
                                        ' Cursor values use the signal's format, and cell 4 is the
                                        ' value at cursor 1 minus the value at cursor 0.
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(2).Value = WGD_CursorValue(WGDAT(RefNum), 0).ToString(PointNumWork)
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(3).Value = WGD_CursorValue(WGDAT(RefNum), 1).ToString(PointNumWork)
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(4).Value = (WGD_CursorValue(WGDAT(RefNum), 1) - WGD_CursorValue(WGDAT(RefNum), 0)).ToString(PointNumWork)
                                    Else
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(2).Value = ""
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(3).Value = ""
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(4).Value = ""

                                    End If

                                    ' Scan is given this channel's waveform and the four
                                    ' variables, whose values then fill cells 5 to 8 of this row.
                                    Scan(WGDAT(RefNum), Max, Min, MaxPos, Amplitude)
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(5).Value = Amplitude.ToString(PointNumWork)
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(6).Value = Min.ToString(PointNumWork)
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(7).Value = Max.ToString(PointNumWork)

                                    ' The maximum position shows at least one decimal even when
                                    ' the signal's own format has none.
                                    If (PointNumWork = "#0") Then PointNumWork = "#0.0"
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(8).Value = MaxPos.ToString(PointNumWork)
                                    Exit For

                                End If
                            Next
                            ' A row shows only when a matching channel exists, its data is valid
                            ' and its display flag is non-zero.
                            Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Visible = ((DataDsp) And (DataValid))
                        Else
                            'FTT側(非ゼロ)データの表示スキップ
                            Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_Ref").ToString() _
                                                                                         & CStr(crsRef(RefCnt) + 1)
                            DataValid = False
                            DataDsp = False

                            ' The row was labelled with the reference index plus one, so reference
                            ' 0 shows as 1. The search mirrors the live-data branch, using that
                            ' reference's MesNo table and WGDATRef.
                            For RefNum = LBound(WGD.GLB_WaveMCRef(crsRef(RefCnt)).MesNo) To UBound(WGD.GLB_WaveMCRef(crsRef(RefCnt)).MesNo)
                                If (GLB_WaveMCRef(crsRef(RefCnt)).MesNo(RefNum) = GLB_GrpMsrItm(sRow).ShingouNo) Then
                                    DataValid = WGDATRef(crsRef(RefCnt), RefNum).DataValid
                                    DataDsp = (WGDATRef(crsRef(RefCnt), RefNum).ChkDsp <> 0)

                                    If DataValid = False Then
                                        Exit For
                                    End If

                                    PointNumWork = "#0"

                                    '少数点以下１衍以上有りの場合設定
                                    If (InStr(CStr(GLB_GrpMsrItm(sRow).Scaling), GLB15.DecimalSeparator) > 0) Then
                                        PointNumWork = PointNumWork & "."
                                        ' Same decimal-place rule as the live-data branch, for
                                        ' example Scaling 0.5 gives "#0.0".
                                        PointNumWork = PointNumWork.PadRight(CInt(CStr(GLB_GrpMsrItm(sRow).Scaling).Length - InStr(CStr(GLB_GrpMsrItm(sRow).Scaling), GLB15.DecimalSeparator) + 3), "0"c)
                                    End If

                                    'カーソル表示ONの時カーソル値編集スキップ
                                    If (ChkCsr.CheckState = CheckState.Checked) Then
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(2).Value = WGD_CursorValue(WGDATRef(crsRef(RefCnt), RefNum), 0).ToString(PointNumWork)
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(3).Value = WGD_CursorValue(WGDATRef(crsRef(RefCnt), RefNum), 1).ToString(PointNumWork)
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(4).Value = (WGD_CursorValue(WGDATRef(crsRef(RefCnt), RefNum), 1) - WGD_CursorValue(WGDATRef(crsRef(RefCnt), RefNum), 0)).ToString(PointNumWork)
                                    Else
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(2).Value = ""
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(3).Value = ""
                                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(4).Value = ""

                                    End If

                                    ' The statistics come from the matched reference waveform, so
                                    ' each reference block can differ from the live block for the
                                    ' same signal.
                                    Scan(WGDATRef(crsRef(RefCnt), RefNum), Max, Min, MaxPos, Amplitude)
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(5).Value = Amplitude.ToString(PointNumWork)
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(6).Value = Min.ToString(PointNumWork)
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(7).Value = Max.ToString(PointNumWork)

                                    If (PointNumWork = "#0") Then PointNumWork = "#0.0"
                                    Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(8).Value = MaxPos.ToString(PointNumWork)
                                    Exit For
                                End If
                            Next
                            ' Reference rows follow the same visibility rule as live rows.
                            Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Visible = ((DataDsp) And (DataValid))
                        End If
                        ' The unit is written for every row, including hidden ones.
                        Result_Dsp.Rows(CrsClm + (AnalogSignalNum * RefCnt)).Cells(1).Value = GLB_GrpMsrItm(sRow).Unit
                    Next
                    ' Moves to the next signal position, which is shared by every block.
                    CrsClm = CrsClm + 1
                End If
            Next
        End If
        ' The table is enabled only once every block is filled.
        Result_Dsp.Enabled = True

    End Sub

End Class
End Namespace

' Draws each rigidity value's allowed range and recommended value on one chart and, once step 3
' has ended, does the same for the vibration-suppression modes at the selected rigidity on a
' second chart, recoloring the selected point in each. For step 4 it checks every result in
' fg_result.at_list against up to four user-chosen statistics and limits. It sorts the passing
' results, writes the top three into dgvStep4 with a fourth row for the current rigidity and mode,
' and tags their cells in dgvFitGainMap. GetRecommData supplies each statistic, ChkRecommLimit
' filters it and SortRecommData orders fg_choice; the checked grid row then sets the step-4
' buttons, which MnuFil_Click copies onto the menu items. InitFitGain sizes the mode map from the
' configured rigidity and mode ranges before the step initialisers run, and InitForcedChange
' records the current values of configured parameters in m_InitFocedChange before overwriting
' them.
Option Explicit On

Imports System.ComponentModel

Namespace Project1
Partial Friend Class FrmFitGain
    Inherits System.Windows.Forms.Form

#Region "ゲインフィッティング"

#Region "YZX Status"

#Region "SubRoutine"

    ''' <summary>
    ''' Rebinds both charts for the Y-axis item at SelectDataIndex. The rigidity chart is filled
    ''' only when GetRigidity succeeds, and the mode chart only when Step3EndFlg is set; otherwise
    ''' the mode chart is cleared and sel_md_index reset. The selection indices found here pick
    ''' which range points are recolored at the end, after SetFitGainMap_Select.
    ''' </summary>
    Private Sub ReDispFitGain_Select()

        ' The same five lists are reused: emptied and refilled for the mode chart when step 3 has
        ' ended.
        Dim Rigidity As New Generic.List(Of Integer)                            '剛性値
        Dim Mode As New Generic.List(Of Integer)                                '振動抑制モード
        Dim Range_Max As New Generic.List(Of Double)                            '許容範囲MAX
        Dim Range_Min As New Generic.List(Of Double)                            '許容範囲MIN
        Dim Point As New Generic.List(Of Double)                                '推奨値

        ' The key of the chosen Y-axis item tells GetRigidity and GetMode which quantity to
        ' return; only key 1 shows the m_Time annotation.
        Dim axisy As Integer = CInt(cobStep3_AxisY.Items(SelectDataIndex).Key)
        Disp_GraphTitleAndLabel()
        ' On success the range series gets Rigidity as X and two Y values per point, Range_Max
        ' then Range_Min, so each point carries its allowed band.
        If fg_result.GetRigidity(Rigidity, Range_Max, Range_Min, Mode, Point, axisy) Then
            '〔剛性値－設定値 グラフ〕
            '値割り当て
            rg_chart.Series(m_Range).Points.DataBindXY(Rigidity, New Generic.IEnumerable(Of Double)() {Range_Max, Range_Min})
            rg_chart.Series(m_Point).Points.DataBindXY(Mode, Point) '推奨値
            Try
                ' sel_rg_index is SelectRigidity's position among the bound X values, which is
                ' also its point index in the range series; it is -1 when AxisXAreaCheck rejects
                ' the value, when the lookup throws, or when IndexOf does not find it.
                If AxisXAreaCheck("RS", SelectRigidity) Then
                    sel_rg_index = Rigidity.IndexOf(SelectRigidity)
                Else
                    sel_rg_index = -1
                End If

            Catch ex As Exception
                sel_rg_index = -1
            End Try
            '〔振動周波数〕
            If axisy = 1 Then
                ' For axis key 1 the annotation is anchored at the step-1 time value as a Y
                ' reference; for any other key it is hidden.
                rg_chart.Annotations.Item(m_Time).AnchorY = CDbl(nudStep1_Time.Value)
                rg_chart.Annotations.Item(m_Time).Visible = True
            Else
                rg_chart.Annotations.Item(m_Time).Visible = False
            End If
        End If

        ' The lists are emptied first so that values from the rigidity chart are not left in them
        ' when GetMode fills them for SelectRigidity.
        If Step3EndFlg Then
            Rigidity.Clear()            '要素削除
            Range_Max.Clear()           '要素削除
            Range_Min.Clear()           '要素削除
            Mode.Clear()                '要素削除
            Point.Clear()               '要素削除

            '〔振動抑制モード選択値〕
            If fg_result.GetMode(Rigidity, Range_Max, Range_Min, Mode, Point, axisy, SelectRigidity) Then

                '〔剛性値－設定値 グラフ〕
                '値割り当て
                md_chart.Series(m_Range).Points.DataBindXY(Rigidity, New Generic.IEnumerable(Of Double)() {Range_Max, Range_Min})
                md_chart.Series(m_Point).Points.DataBindXY(Mode, Point) '推奨値
                Try
                    If AxisXAreaCheck("MS", SelectMode) Then
                        ' The mode chart's X values come back in the Rigidity list, so SelectMode
                        ' is looked up there.
                        sel_md_index = Rigidity.IndexOf(SelectMode)
                    Else
                        sel_md_index = -1
                    End If
                Catch ex As Exception
                    sel_md_index = -1
                End Try
                '〔振動周波数〕
                If axisy = 1 Then
                    md_chart.Annotations.Item(m_Time).AnchorY = CDbl(nudStep1_Time.Value)
                    md_chart.Annotations.Item(m_Time).Visible = True
                Else
                    md_chart.Annotations.Item(m_Time).Visible = False
                End If
            Else
                ' When GetMode fails, only the annotation is hidden; the mode series keep whatever
                ' was bound before.
                md_chart.Annotations.Item(m_Time).Visible = False
            End If
        Else
            ' Before step 3 ends there is no mode data, so the mode series are cleared and no mode
            ' point is highlighted.
            ClrChartSeriesData(ChartNo.Mode)
            sel_md_index = -1
        End If

        SetFitGainMap_Select()                                                  '選択剛性・モード値反映

        ' A -1 index means the selection is not on the chart, and no point is recolored; indexing
        ' Points with -1 would throw.
        If sel_rg_index >= 0 Then
            rg_chart.Series(m_Range).Points(sel_rg_index).Color = m_SelectionDataColor
        End If
        If sel_md_index >= 0 Then
            md_chart.Series(m_Range).Points(sel_md_index).Color = m_SelectionDataColor
        End If

    End Sub

    ''' <summary>
    ''' Sets both charts' Y-axis title and label format from the selected item. The cursor step is
    ''' ten times the item's Scale and the smallest scroll step is one Scale; for example, Scale 0.1
    ''' gives a cursor step of 1 and a scroll step of 0.1.
    ''' </summary>
    Private Sub Disp_GraphTitleAndLabel()
        Dim Chart2_AxisY_Title As String = CStr(cobStep3_AxisY.Items(SelectDataIndex).Value)

        rg_chart.ChartAreas(0).AxisY.Title = CStr(cobStep3_AxisY.Items(SelectDataIndex).Value)
        md_chart.ChartAreas(0).AxisY.Title = CStr(cobStep3_AxisY.Items(SelectDataIndex).Value)
        rg_chart.ChartAreas(0).AxisY.LabelStyle.Format = CStr(cobStep3_AxisY.Items(SelectDataIndex).Format)
        md_chart.ChartAreas(0).AxisY.LabelStyle.Format = CStr(cobStep3_AxisY.Items(SelectDataIndex).Format)

        With Glb0.GLB_RealtimeAutoTuningCommandFormat(CInt(cobStep3_AxisY.Items(SelectDataIndex).Key))
            rg_chart.ChartAreas(0).CursorY.Interval = .Scale * 10
            rg_chart.ChartAreas(0).AxisY.ScaleView.SmallScrollMinSize = .Scale
            md_chart.ChartAreas(0).CursorY.Interval = .Scale * 10
            md_chart.ChartAreas(0).AxisY.ScaleView.SmallScrollMinSize = .Scale

        End With

    End Sub

#End Region

#End Region

#Region "Status4 Function"

#Region "Display"

    ''' <summary>
    ''' Refreshes the step-4 grid. With selectf False it rebuilds fg_choice from at_list; with True
    ''' it reuses the existing fg_choice and unchecks rows 0-2, so the current-setting row becomes
    ''' the checked one. rowindex holds the index of the checked row and decides the button states
    ''' in Finally.
    ''' </summary>
    Private Sub ReDispFitGain_Step4(Optional ByRef selectf As Boolean = False)
        Dim RecommData As Double
        Dim enbl As Boolean = dgvFitGainMap.Enabled
        Dim rowindex As Integer = -1


        ' The map is disabled while its cells and tags are rewritten; the state saved in enbl is
        ' restored after the Try.
        dgvFitGainMap.Enabled = False

        Try
            ' A scratch buffer. SetRecommData fills it for one result, and Finally clears it
            ' before the next result, whether that result was accepted or not.
            Dim fgchoice As New Generic.List(Of Double)

            ClrFitGainMapRank()                                                     '色付リセット

            '〔推奨データリスト登録〕
            If selectf = False Then
                ' Only results whose configured statistics all pass their limits enter fg_choice;
                ' an exception skips just that result.
                fg_choice = New Generic.List(Of fgdata)
                For Each fg_chk As FitGainChk In fg_result.at_list
                    Try
                        If SetRecommData(fg_chk, fgchoice) Then
                            fg_choice.Add(New fgdata(fg_chk.at_rigidity, fg_chk.at_mode, fgchoice))
                        End If
                    Catch ex As Exception

                    Finally
                        fgchoice.Clear()
                    End Try
                Next fg_chk
                ' Orders the candidates so that the first three rows show the best-ranked ones
                ' (see SortRecommData).
                fg_choice.Sort(AddressOf SortRecommData)                                '推奨値並び替え
            End If

            '〔推奨値表示〕
            Dim row_count As Integer = 2
            ' Statistic columns start at dgvCIndex1, and column col shows Data(col - col_index);
            ' for example, the third statistic column shows Data(2).
            Dim col_index As Integer = dgvStep4.Columns("dgvCIndex1").Index
            Dim col_count As Integer = dgvStep4.ColumnCount - 1
            For row As Integer = 0 To row_count
                Try
                    Dim bl_select As Boolean
                    With dgvStep4

                        ' After one row is checked (rowindex >= 0), or when selectf is set, later
                        ' rows are unchecked so that at most one check remains. Otherwise the row
                        ' keeps its check, and a checked cell is made read-only.
                        If selectf OrElse rowindex >= 0 Then                                 '選択値を選ぶボタン押下/選択済み
                            .Rows(row).Cells("dgvCSelect").Value = False                            'チェックフラグON/OFF
                            bl_select = False                                                                   '変更可能/不可
                        Else
                            bl_select = CBool(.Rows(row).Cells("dgvCSelect").Value)                             'チェックフラグON/OFF
                        End If
                        .Rows(row).Cells("dgvCSelect").ReadOnly = bl_select

                        ' When fg_choice holds fewer than three entries this throws, and the Catch
                        ' blanks the row and locks its check box.
                        .Rows(row).Cells("dgvCRigidity").Value = fg_choice(row).Rigidity
                        .Rows(row).Cells("dgvCMode").Value = fg_choice(row).Mode

                        For col As Integer = col_index To col_count
                            Try
                                .Rows(row).Cells(col).Value = fg_choice(row).Data(col - col_index)
                            Catch ex As Exception
                                ' A Data entry that is missing for this column leaves the cell
                                ' blank.
                                .Rows(row).Cells(col).Value = ""
                            End Try
                        Next col
                        ' Tags the map cell at the entry's mode row and rigidity column with "R0"
                        ' to "R2", matching its grid row.
                        dgvFitGainMap.Rows(GetMapIndex_Row(fg_choice(row).Mode)) _
                             .Cells(GetMapIndex_Col(fg_choice(row).Rigidity)).ErrorText = "R" & row.ToString

                    End With
                Catch ex As Exception
                    'エラーの場合ボタン使用不可とする
                    dgvStep4.Rows(row).Cells("dgvCSelect").Value = False
                    dgvStep4.Rows(row).Cells("dgvCSelect").ReadOnly = True
                    For col As Integer = dgvStep4.Columns("dgvCRigidity").Index To col_count
                        dgvStep4.Rows(row).Cells(col).Value = ""
                    Next col
                Finally
                    ' Finally runs even after an error, so any row that is still checked records
                    ' its index here.
                    If CBool(dgvStep4.Rows(row).Cells("dgvCSelect").Value) Then         'チェックフラグON
                        rowindex = row                                                      'チェックIndex
                    End If
                End Try
            Next row

            '現在の剛性値とモード値を表示
            With dgvStep4
                Dim ckbl As Boolean
                ' Row 3 always shows the current SelectRigidity and SelectMode.
                row_count += 1
                .Rows(row_count).Cells("dgvCRigidity").Value = SelectRigidity
                .Rows(row_count).Cells("dgvCMode").Value = SelectMode
                ' Looks up the at_list result for the current selection; its statistics are shown
                ' only when its status is OK.
                Dim ix As Integer = fg_result.at_list.FindIndex(AddressOf eql_rigidity_and_mode)
                If ix >= 0 AndAlso fg_result.at_list(ix).GetStatus = FG.Status.OK Then      '推奨データ有

                    ' With selectf this row becomes the checked, locked row. When an earlier row
                    ' is checked, this row is unchecked and left editable. Otherwise its existing
                    ' check decides.
                    If selectf Then                                                     '選択値を選ぶボタン押下
                        .Rows(row_count).Cells("dgvCSelect").Value = True               'チェックフラグON
                        ckbl = True                                                     '使用不可
                    Else
                        If rowindex >= 0 Then                                               'チェックフラグON
                            .Rows(row_count).Cells("dgvCSelect").Value = False
                            ckbl = False                                                    '使用可
                        Else
                            ckbl = CBool(.Rows(row_count).Cells("dgvCSelect").Value)        'チェックフラグON/OFF
                        End If
                    End If
                    .Rows(row_count).Cells("dgvCSelect").ReadOnly = ckbl
                    If ckbl Then
                        rowindex = row_count
                    End If
                    For col As Integer = col_index To col_count                         '推奨データ有

                        Try
                            ' These values are not passed through ChkRecommLimit, so the current
                            ' setting is shown even when it fails a limit.
                            If GetRecommData(fg_result.at_list(ix), col - col_index, RecommData) Then
                                .Rows(row_count).Cells(col).Value = RecommData
                            Else
                                .Rows(row_count).Cells(col).Value = ""
                            End If
                        Catch ex As Exception
                            .Rows(row_count).Cells(col).Value = ""
                        End Try
                    Next
                Else
                    ' With no OK result for the current setting, the row cannot be chosen.
                    .Rows(row_count).Cells("dgvCSelect").Value = False                  '推奨データ無
                    .Rows(row_count).Cells("dgvCSelect").ReadOnly = True                '使用不可
                    For col As Integer = col_index To col_count
                        .Rows(row_count).Cells(col).Value = ""
                    Next col
                End If
            End With

        Catch ex As Exception

        Finally                                                                     '選択行無かったら一番上の選択可なところに○入れる

            ' When no row ended checked, the first row whose check box is still editable is
            ' checked and locked. Rows locked by an error or by missing data are skipped.
            If rowindex < 0 Then
                For i As Integer = 0 To dgvStep4.RowCount - 1
                    If dgvStep4.Rows(i).Cells("dgvCSelect").ReadOnly = False Then
                        dgvStep4.Rows(i).Cells("dgvCSelect").Value = True

                        dgvStep4.Rows(i).Cells("dgvCSelect").ReadOnly = True
                        rowindex = i
                        Exit For
                    End If
                Next
            End If
            ' The buttons change only while step 4 is active. With no checked row, or before step
            ' 3 has ended, all three are disabled.
            If m_StatusStep = StatusStep.Step4 Then


                If rowindex < 0 Or Step3EndFlg = False Then
                    BtnStep4_EEP.Enabled = False
                    BtnStep4_Send.Enabled = False
                    BtnStepNext.Enabled = False
                Else
                    ' bl is True when the checked row's rigidity and mode equal the values read
                    ' through the form's indexer for FG.Step1.Rigidity and FG.Step1.Mode. In that
                    ' case the EEPROM button is enabled and Send is disabled; otherwise the
                    ' reverse. Next is enabled either way.
                    Dim bl As Boolean = CBool(Me(FG.Step1.Rigidity) = dgvStep4.Rows(rowindex).Cells("dgvCRigidity").Value _
                     And Me(FG.Step1.Mode) = dgvStep4.Rows(rowindex).Cells("dgvCMode").Value)
                    BtnStep4_EEP.Enabled = bl
                    BtnStep4_Send.Enabled = Not bl
                    BtnStepNext.Enabled = True
                End If
            End If
        End Try

        dgvFitGainMap.Enabled = enbl

    End Sub

    ''' <summary>
    ''' Returns True only for an OK result whose configured statistics (slots 0-3 where
    ''' GetRecommData succeeds) all pass their limits and whose slot-4 value passes the time limit.
    ''' For example, with slots 0 and 2 configured and both passing, iCount 2 equals data.Count 2
    ''' and slot 4 is checked; if one fails, 1 ≠ 2 gives False. With no configured slot, iCount is 0
    ''' and the result is False.
    ''' </summary>
    Private Function SetRecommData(ByVal fgchk As FitGainChk, ByRef data As Generic.List(Of Double)) As Boolean
        Dim RecommData As Double
        Dim rtn As Boolean = False   '戻り値

        Try
            If fgchk.GetStatus = FG.Status.OK Then                              '推奨データ有
                Dim iCount As Integer = 4
                For row As Integer = 0 To 3
                    If GetRecommData(fgchk, row, RecommData) Then
                        If ChkRecommLimit(RecommData, row) Then
                            data.Add(RecommData)
                        End If
                    Else
                        iCount -= 1
                    End If
                Next
                '有効な全データが納まった場合
                If iCount > 0 AndAlso iCount = data.Count AndAlso _
                  GetRecommData(fgchk, 4, RecommData) AndAlso _
                  ChkRecommLimit(RecommData, 4) Then
                    rtn = True
                End If

            End If
        Catch ex As Exception
            rtn = False
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' For slots 0-3 the axis comes from cobStep4_Index(no).SelectedValue and the statistic from
    ''' cobStep4_Ext(no).SelectedIndex: 0 min, 1 max, 2 avg, 3 max minus min, 4 stdv. Slot 4 is
    ''' fixed to the max of axis 1. A negative axis, an unknown statistic, another slot number or an
    ''' exception all return False and leave dt unchanged.
    ''' </summary>
    Private Function GetRecommData(ByVal list As FitGainChk, ByVal no As Integer _
                                  , ByRef dt As Double) As Boolean
        Dim rtn As Boolean = False   '戻り値

        Dim Axis As Integer
        Dim Val As Integer
        Select Case no
            Case 0 To 3
                Axis = CInt(cobStep4_Index(no).SelectedValue)
                Val = cobStep4_Ext(no).SelectedIndex
            Case 4
                Axis = 1
                Val = 1
            Case Else
                Exit Function
        End Select

        If Axis >= 0 Then
            Try
                Select Case Val
                    Case 0
                        dt = list.min(Axis)
                    Case 1
                        dt = list.max(Axis)
                    Case 2
                        dt = list.avg(Axis)
                    Case 3
                        dt = list.max(Axis) - list.min(Axis)
                    Case 4
                        dt = list.stdv(Axis)
                    Case Else
                        Exit Function
                End Select
                rtn = True
            Catch ex As Exception

            End Try
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Condition index 1 requires dt &gt;= limit, index 2 requires dt &lt;= limit, and any other
    ''' index passes. Slot 4 always uses &lt;= against nudStep1_Time: with time 50, 48.3 passes and
    ''' 51 fails. CInt rounds a fractional limit before the comparison.
    ''' </summary>
    Private Function ChkRecommLimit(ByVal dt As Double, ByVal no As Integer) As Boolean
        Dim rtn As Boolean = False   '戻り値

        Dim Cond As Integer
        Dim Val As Integer
        Select Case no
            Case 0 To 3
                Cond = cobStep4_LimCond(no).SelectedIndex
                Val = CInt(nudStep4_LimVal(no).Value)
            Case 4                                                                  '振動周波数固定表示データ
                Cond = 2                                                            '≦固定
                Val = CInt(nudStep1_Time.Value)
            Case Else
                Exit Function
        End Select

        Select Case Cond
            Case 1                                                                  '≧
                If dt >= Val Then rtn = True
            Case 2                                                                  '≦
                If dt <= Val Then rtn = True
            Case Else
                rtn = True
        End Select

        Return rtn
    End Function

    ''' <summary>
    ''' Comparison for List.Sort. Each index line with a selected index above 0 uses the next Data
    ''' element (iRh), so Data positions count only those lines. Sort choice 1 puts smaller values
    ''' first and choice 2 larger values first; the first nonzero difference decides. Ties fall back
    ''' to Rigidity*10+Mode, largest first, so (5,2)=52 comes before (4,9)=49.
    ''' </summary>
    Private Function SortRecommData(ByVal x As fgdata, ByVal y As fgdata) As Integer
        Dim rtn As Integer                                                          '戻り値
        Dim gap As Double = 0.0
        Dim iRh As Integer = 0
        For iline As Integer = 0 To 3
            If cobStep4_Index(iline).SelectedIndex > 0 Then
                Select Case cobStep4_Sort(iline).SelectedIndex
                    Case 1
                        gap = x.Data(iRh) - y.Data(iRh)
                    Case 2
                        gap = y.Data(iRh) - x.Data(iRh)
                End Select
                If gap > 0.0 Then
                    rtn = 1
                    Return rtn
                ElseIf gap < 0.0 Then
                    rtn = -1
                    Return rtn
                End If
                iRh += 1
            End If
        Next

        rtn = ((y.Rigidity * 10 + y.Mode) - (x.Rigidity * 10 + x.Mode))
        Return rtn
    End Function

    ''' <summary>
    ''' FindIndex predicate that matches the result at SelectRigidity and SelectMode.
    ''' </summary>
    Private Function eql_rigidity_and_mode(ByVal list As FitGainChk) As Boolean
        Return (list.at_rigidity = SelectRigidity And list.at_mode = SelectMode)     '剛性・モード値比較
    End Function

#End Region

#End Region

#Region "Form UI"

    ''' <summary>
    ''' Cancels tooltips for disabled controls. The enabled check is late-bound, and any exception
    ''' is ignored, which lets the tooltip show.
    ''' </summary>
    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        Try
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes and disposes the select and end forms when they exist, marks the form offline, resets
    ''' the step, stops both timers and then closes this form.
    ''' </summary>
    Public Sub ConnectError()

        If FrmFitGainSelect IsNot Nothing Then
            FrmFitGainSelect.Close()
            FrmFitGainSelect.Dispose()
        End If
        If FrmFitGainEnd IsNot Nothing Then
            FrmFitGainEnd.Close()
            FrmFitGainEnd.Dispose()
        End If
        fOnline = False
        m_StatusStep = StatusStep.None
        Timer1.Enabled = False
        Timer2.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the step-4 button states onto the menu items so the menu allows exactly what the
    ''' buttons allow; outside step 4 all four items are disabled.
    ''' </summary>
    Public Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If m_StatusStep = StatusStep.Step4 Then
            MnuHoZon.Enabled = BtnStep4_Save.Enabled
            MnuTenSou.Enabled = BtnStepNext.Enabled
            MnuFitGainPrmSouShin.Enabled = BtnStep4_Send.Enabled
            MnuEepromKakiKomi.Enabled = BtnStep4_EEP.Enabled
        Else
            MnuHoZon.Enabled = False
            MnuTenSou.Enabled = False
            MnuFitGainPrmSouShin.Enabled = False
            MnuEepromKakiKomi.Enabled = False
        End If
    End Sub

    Private Sub MnuHoZonDat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuHoZonDat.Click
        Step4_Save_Click_Sub()
    End Sub

    Private Sub MnuFitGainPrmSouShin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFitGainPrmSouShin.Click
        Step4_Send_Click_Sub(True)
    End Sub

    Private Sub MnuEepromKakiKomi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEepromKakiKomi.Click
        EEP_Click()
    End Sub

    Private Sub MenuScreen_Click(sender As Object, e As EventArgs) Handles MenuScreen.Click
        GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
    End Sub

    Private Sub MnuFitGainHelp_Click(sender As Object, e As EventArgs)

        CmdInfomation_Click()
    End Sub

    ''' <summary>
    ''' Keeps a drop-down from opening while its owner item is disabled.
    ''' </summary>
    Private Sub DropDown_Opening(sender As Object, e As CancelEventArgs)
        Dim cms = TryCast(sender, ToolStripDropDown)
        If cms IsNot Nothing AndAlso cms.OwnerItem IsNot Nothing Then
            e.Cancel = Not cms.OwnerItem.Enabled
        End If
    End Sub
#End Region

#Region "Initialize"

    ''' <summary>
    ''' Builds the mode map with one column per rigidity value and one row per mode value over the
    ''' configured inclusive ranges; for example, rigidity min 1 and max 20 gives 20 columns.
    ''' </summary>
    Private Sub InitFitGain()

        InitFlow()                                                              'フロー

        ' Selection starts at the minimums of entries 3 and 4, which also bound the map's columns
        ' and rows.
        SelectRigidity = Glb0.GLB_FitGainStep1(3).min                           '剛性値選択初期値
        SelectMode = Glb0.GLB_FitGainStep1(4).min                               '振動抑制モード選択初期値

        Dim cellstyle = New DataGridViewCellStyle() With _
            {.Alignment = DataGridViewContentAlignment.MiddleCenter,
             .ForeColor = Me.m_TextDataColor, .BackColor = Me.m_AvailableBackColor,
             .SelectionForeColor = Me.m_TextDataColor, .SelectionBackColor = Me.m_AvailableBackColor,
             .WrapMode = DataGridViewTriState.False, .Font = AppFonts.SmallFont(False)}

        '〔振動抑制モードマップ〕
        With dgvFitGainMap
            .DefaultCellStyle = cellstyle                                                           '初期値設定

            .ColumnCount = Glb0.GLB_FitGainStep1(3).max - Glb0.GLB_FitGainStep1(3).min + 1          '列数
            .RowCount = Glb0.GLB_FitGainStep1(4).max - Glb0.GLB_FitGainStep1(4).min + 1             '行数

            '振動抑制マップ行・列ヘッダー設定
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .TopLeftHeaderCell.Value = rm.GetString("FrmFitGain_Chart1_AxisX_Title")                '横軸ラベル名

            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter       '行ヘッダード位置初期値
            .RowHeadersDefaultCellStyle.Font = .DefaultCellStyle.Font                               '行ヘッダーフォント
            Dim rowheadtmp As String = rm.GetString("FrmFitGain_Chart2_AxisX_Title")                '縦軸ラベル名
            For irow As Integer = 0 To .RowCount - 1                                                '行数
                .Rows(irow).HeaderCell.Value = rowheadtmp & GetMapMode(irow).ToString               '行名設定
            Next irow

            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter    '列ヘッダード位置初期値
            .ColumnHeadersDefaultCellStyle.Font = .DefaultCellStyle.Font                            '行ヘッダーフォント
            ' Integer division gives every column the same width, and the grid is then resized to
            ' fit them exactly. For example, width 500, header 60 and 21 columns give 440\21 = 20
            ' px columns and a new width of 480.
            Dim columnWidth As Integer = (.Width - .RowHeadersWidth) \ .ColumnCount                 '列幅設定
            .Width = columnWidth * .ColumnCount + .RowHeadersWidth
            For icell As Integer = 0 To .ColumnCount - 1                                            '列数
                .Columns(icell).HeaderText = GetMapRigidity(icell)                                  '列名設定
                .Columns(icell).MinimumWidth = columnWidth
                .Columns(icell).SortMode = DataGridViewColumnSortMode.NotSortable                   'ソート無効
                .Columns(icell).Resizable = DataGridViewTriState.False                              'サイズ調整無効

            Next icell

        End With

        ' The step initialisers run after the map is built; Disp_Button then shows step 1.
        InitStep1()                                                                             'ステップ1 各コントロール初期化
        InitStep2()                                                                             'ステップ2 各コントロール初期化
        InitChart()                                                                             'チャート初期値設定
        InitIndex()                                                                             'インデックスコンボボックス変更
        InitStep4()

        Disp_Button(StatusStep.Step1)                                                           '表示・ボタン状態設定
    End Sub

    ''' <summary>
    ''' Labels the four flow steps. A step without a configured name gets the title plus inum+1; the
    ''' others get the configured StepNo and Title on two lines.
    ''' </summary>
    Public Sub InitFlow()                                                       'フロー初期化

        '各フローへの名称初期化
        Dim TitleStep As String = rm.GetString("FrmFitGain_StepTitle")
        For inum As Integer = 0 To 3
            If inum >= Glb0.GLB_FitGainStepNameCount Then                       'CSVにステップ名称が登録されていない場合
                lblFlow(inum).Text = TitleStep & CStr(inum + 1).ToString        '自動適応調整ステップX
            Else
                lblFlow(inum).Text = TitleStep & Glb0.GLB_FitGainStepName(inum).StepNo.ToString & vbNewLine & Glb0.GLB_FitGainStepName(inum).Title
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a parameter list from the forced-change table and, when online, passes it to
    ''' MSDA_RecvUserPara and PMT_SetUserUse. It then records each current value in
    ''' m_InitFocedChange in table order and computes the new value: BIT sets (exchg &gt; 0) or
    ''' clears bit .value, VALUE uses .value, and any other type keeps the current value. CngPmtVal
    ''' receives both the new and old values.
    ''' </summary>
    Private Sub InitForcedChange()
        Dim cnt As Integer
        Dim rtn  As Integer
        Dim data As Integer
        Dim send As New System.Collections.Generic.List(Of Glb0.Para)
        Dim param As Glb0.Para = Nothing
        Try
            '' ゲインフィッティング時の強制変更対象一覧を参照し
            ''強制変更対象とその値を取得し、設定値の内容を設定する

            cnt = Glb0.GLB_FitGainForcedChangeCount - 1
            For ix As Integer = 0 To cnt
                With Glb0.GLB_FitGainForcedChange(ix)
                    param.assortment = CStr(.assortment)
                    param.no = CStr(.no)
                    send.Add(param)
                End With
            Next

            '' setting値の設定(available)
            If fOnline Then
                Dim parm() As Glb0.Para = send.ToArray

                MSDA_cmd.MSDA_RecvUserPara(parm, True)
                pmt_Renamed.PMT_SetUserUse(send.ToArray, True)
            End If


            m_InitFocedChange = New Generic.List(Of Integer)

            For ix As Integer = 0 To cnt
                With Glb0.GLB_FitGainForcedChange(ix)
                    data = CInt(Glb0.GLB_user_data(.assortment, .no))
                    m_InitFocedChange.Add(data)
                    If .type = "BIT" Then
                        ' For example, .value 3 gives mask 8: data 5 becomes 13 when exchg > 0,
                        ' and data 13 becomes 5 otherwise.
                        rtn = 1 << .value
                        If .exchg > 0 Then
                            rtn = (data Or rtn)
                        Else
                            rtn = (data And (Not rtn))
                        End If
                    ElseIf .type = "VALUE" Then
                        rtn = .value
                    Else
                        rtn = data
                    End If
                    CngPmtVal(.assortment, .no, rtn, data)
                End With
            Next

        Catch ex As Exception
        End Try

    End Sub

    'ステップ1初期化
    Private Sub InitStep1()
        '最大振幅値nudStep1_INP
        Try
            '保持データ上限・下限設定
            Me.nudStep1_INP.Maximum = CDec(Glb0.GLB_FitGainStep1(0).max)                '上限
            ' Each setting group has its own Try, so a failure in one group, such as a default
            ' Value outside the range just set, still lets the later groups initialise.
            Me.nudStep1_INP.Minimum = CDec(Glb0.GLB_FitGainStep1(0).min)                '下限

            '選択データ初期表示選択値 
            Me.nudStep1_INP.Value = CDec(Glb0.GLB_FitGainStep1(0).def)
            ' The amplitude label text is replaced only when the value read through the form's
            ' indexer for FG.Step1.PosUnit is 1.
            If Me(FG.Step1.PosUnit) = 1 Then
                '最大振幅値 
                Me.lblStep1_INP.Text = rm.GetString("FrmFitGain_lblStep1_INP_Text1")
            End If

        Catch ex As Exception
        End Try

        '状態モニタ振動周波数
        Try
            ' Both time controls get the same range and default from entry 6.
            Me.nudStep1_Time.Maximum = CDec(Glb0.GLB_FitGainStep1(6).max)
            Me.nudStep1_Time.Minimum = CDec(Glb0.GLB_FitGainStep1(6).min)
            Me.nudStep1_Time.Value = CDec(Glb0.GLB_FitGainStep1(6).def)
            Me.nudStep_Time.Maximum = CDec(Glb0.GLB_FitGainStep1(6).max)
            Me.nudStep_Time.Minimum = CDec(Glb0.GLB_FitGainStep1(6).min)
            Me.nudStep_Time.Value = CDec(Glb0.GLB_FitGainStep1(6).def)
        Catch ex As Exception
        End Try

        ' With no step-4 entries configured, the step-1 group is disabled and its info panel is
        ' hidden.
        If Glb0.GLB_FitGainStep4Count = 0 Then
            gbxStep1.Enabled = False
            pnlStep1_Info.Visible = False
        End If

        '欄数設定
        Try
            Me.nudStep1_Count.Maximum = CDec(Glb0.GLB_FitGainStep1(1).max)
            Me.nudStep1_Count.Minimum = CDec(Glb0.GLB_FitGainStep1(1).min)
            Me.nudStep1_Count.Value = CDec(Glb0.GLB_FitGainStep1(1).def)
        Catch ex As Exception

        End Try

        '剛性初期表示値・モード初期表示値
        Try
            ' The default level, rigidity and mode from entries 2, 3 and 4 are set before
            ' InitRigidityAndMode is called.
            InitLevel = Glb0.GLB_FitGainStep1(2).def
            InitRigidity = Glb0.GLB_FitGainStep1(3).def
            InitMode = Glb0.GLB_FitGainStep1(4).def
        Catch ex As Exception
        End Try

        '剛性モード初期化
        InitRigidityAndMode()

    End Sub

#End Region

#End Region

End Class
End Namespace

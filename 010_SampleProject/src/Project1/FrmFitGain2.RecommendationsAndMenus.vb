' Builds the result step of a gain-fitting form: it turns the candidate results in
' fg_result_md.at_list into ranked recommendation lists, a manual selection grid and per-row
' summaries, and it assembles the external-condition pack. It also holds menu handlers,
' connection-loss shutdown and the form's start-up sequence. Candidate lookups go through
' List.FindIndex with the eql_* predicates, which read the shared fields d_rg, d_md and d_rp, so
' callers set those fields just before each search. SortRecommData likewise reads d_sel, which
' Make_All_ExtData sets before each Sort. GetRecommData, GetFixedIndexData and GetManualIndexData
' share one statistic selector: 0 min, 1 max, 2 average, 3 max minus min, 4 stdv.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports MtsCommon
Imports MtsCommon.Runout3RespType
#End Region

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits Form

    '----------------------------------------------------------------------
    '   パラメータ自動設定用パラメータ設定(STEP5表示)
    '----------------------------------------------------------------------
    Private Sub Step5ManualSettingDisp(ByVal IY As Integer)

        Dim j As Integer 'Data Table Index
        ' X is the last column index of dgvStep5; both loops below run up to it inclusive.
        Dim X As Integer = dgvStep5.ColumnCount - 1

        '選択行無の場合
        If dgvStep5_Manual.CurrentCell Is Nothing OrElse
           dgvStep5_Manual.CurrentCell.InheritedStyle.BackColor = m_DefStyle.BackColor OrElse
           dgvStep5_Manual.CurrentCell.ColumnIndex <= 0 OrElse
           mdList.Count < dgvStep5_Manual.CurrentCell.ColumnIndex Then
            ' With nothing usable selected, the row is reset: unchecked, made read-only and
            ' blanked from dgvCRigidity onward. Column 0 of the manual grid holds response labels,
            ' and with three mdList entries only columns 1 to 3 map to a candidate, so a column
            ' index of 4 also lands here.
            dgvStep5.Rows(IY).Cells("dgvCSelect").Value = False
            dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = True

            For j = dgvCRigidity.Index To X
                dgvStep5.Rows(IY).Cells(j).Value = ""
            Next
            Exit Sub
        End If
        '得られたデータをデーターグリッドビューに表示する
        Dim R As Double 'Response
        Dim SelAt As Integer = -1
        ' Manual grid column n shows mdList(n - 1), so the selected column supplies the rigidity
        ' and mode for the search.
        d_rg = mdList(dgvStep5_Manual.CurrentCell.ColumnIndex - 1).rigidity
        d_md = mdList(dgvStep5_Manual.CurrentCell.ColumnIndex - 1).mode
        ' In HighRes mode candidates are matched with res pattern -1. Otherwise grid row r stands
        ' for pattern r + 1, the same mapping ReDispFitGain_Step5Manual uses, so row 0 searches
        ' pattern 1.
        If Step4Search = Glb0.Step4SearchMode.HighRes Then
            d_rp = -1
        Else
            d_rp = dgvStep5_Manual.CurrentCell.RowIndex + 1
        End If
        ' Uses d_rg, d_md and d_rp as set just above; -1 means no candidate matched.
        SelAt = fg_result_md.at_list.FindIndex(AddressOf eql_rigidity_and_mode_and_res_pattern) 'パラメータ決定
        Dim fg_report As New List(Of Double)
        If SelAt >= 0 Then
            ' Values GetFixedIndexData cannot compute are added as NaN, so each value keeps its
            ' display column.
            For i As Integer = 0 To Glb0.GLB_FitGain2Step5DisplayCount - 1 'データを取得する
                If GetFixedIndexData(fg_result_md.at_list(SelAt), i, R) Then
                    fg_report.Add(R)
                Else
                    fg_report.Add(Double.NaN)
                End If
            Next i
            ' A candidate whose status is not OK cannot be selected. For an OK candidate the box
            ' is made editable only when it is unchecked; a checked box keeps its current ReadOnly
            ' state.
            If fg_result_md.at_list(SelAt).GetStatus <> FG.Status.OK Then
                dgvStep5.Rows(IY).Cells("dgvCSelect").Value = False
                dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = True
            ElseIf CBool(dgvStep5.Rows(IY).Cells("dgvCSelect").Value) = False Then
                dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = False
            End If
        Else
            'E3Model対策
            dgvStep5.Rows(IY).Cells("dgvCSelect").Value = False
            dgvStep5.Rows(IY).Cells("dgvCSelect").ReadOnly = True
        End If
        ' Rigidity, mode and pattern are written even when no candidate matched, so the row still
        ' shows what was picked.
        dgvStep5.Rows(IY).Cells("dgvCRigidity").Value = d_rg
        dgvStep5.Rows(IY).Cells("dgvCMode").Value = d_md
        ' dgvCPattern receives the response label of the selected manual row, not the pattern
        ' number; ReDispFitGain_Step5Manual compares against this value.
        dgvStep5.Rows(IY).Cells("dgvCPattern").Value = dgvStep5_Manual.CurrentRow.Cells("dgvCResponse").Value

        'パラメータをグリッドにセットする
        For j = dgvCIndex1.Index To X
            Try
                ' fg_report is indexed by offset from dgvCIndex1, like dgvStep5_Index_format. When
                ' no candidate matched, fg_report is empty, so the index throws and the Catch
                ' blanks the cell. Every index column then ends up empty.
                If Double.IsNaN(fg_report(j - dgvCIndex1.Index)) Then
                    dgvStep5.Rows(IY).Cells(j).Value = ""
                Else
                    dgvStep5.Rows(IY).Cells(j).Value = Format(fg_report(j - dgvCIndex1.Index), dgvStep5_Index_format(j - dgvCIndex1.Index))
                End If
            Catch ex As Exception
                dgvStep5.Rows(IY).Cells(j).Value = ""
            End Try
        Next j

    End Sub

    '----------------------------------------------------------------------
    '   外部条件に合わせた自動セット内容を作成する
    '----------------------------------------------------------------------
    Private Sub Make_All_ExtData()
        ' dt and dt2 are reused for every candidate and emptied in Finally after each one. This
        ' lets the next SetRecommData call start from empty lists, which its count check relies
        ' on.
        Dim dt As List(Of Double) = New List(Of Double)
        Dim dt2 As List(Of Double) = New List(Of Double)

        '固定条件出力
        fg_choice_md_List = New List(Of List(Of FrmFitGain2.fgdata))

        ' One ranked list is produced per condition set in fg_choice_ExtCond, in the same order,
        ' so fg_choice_md_List(ix) belongs to fg_choice_ExtCond(ix).
        For ix As Integer = 0 To fg_choice_ExtCond.Count - 1

            '外部条件での選択
            Dim fg_report As List(Of fgdata) = New List(Of fgdata)
            For Each lst As FitGainChk2 In fg_result_md.at_list
                Try
                    ' Only candidates for which SetRecommData returns True are kept. An exception
                    ' skips that candidate without stopping the loop.
                    If SetRecommData(lst, dt, dt2, ix) Then
                        fg_report.Add(New fgdata(lst.at_rigidity, lst.at_mode, lst.at_res_pattern, lst.at_response, dt, dt2))
                    End If
                Catch ex As Exception
                Finally
                    dt.Clear()
                    dt2.Clear()
                End Try
            Next lst

            ' SortRecommData reads the conditions through d_sel, so d_sel must hold ix before Sort
            ' runs.
            d_sel = ix
            '外部条件に合わせたソートの実行(比較関数を委譲)
            fg_report.Sort(AddressOf SortRecommData)
            fg_choice_md_List.Add(fg_report)
        Next ix
    End Sub

    '----------------------------------------------------------------------
    '   PMTに送信する外部条件設定パック作成
    '----------------------------------------------------------------------
    Private Function SetExtCondition() As Glb0.Load_FG_EXTCOND_PACK
        Dim EXTCOND_PACK As Glb0.Load_FG_EXTCOND_PACK = New Glb0.Load_FG_EXTCOND_PACK
        Dim EXTCOND As Glb0.Load_FG_EXTCOND = New Glb0.Load_FG_EXTCOND

        EXTCOND_PACK.Initialize()
        ' Takes rows 0 to 3 of the condition controls, one entry per row with No equal to the row.
        ' Index, Ext, Sort and RestCond are combo positions, and RestVal is the numeric box value
        ' converted with CInt.
        For i As Integer = 0 To 3
            EXTCOND.Initialize()
            EXTCOND.No = i
            EXTCOND.Index = cobStep5_Index(i).SelectedIndex
            EXTCOND.Ext = cobStep5_Ext(i).SelectedIndex
            EXTCOND.Sort = cobStep5_Sort(i).SelectedIndex
            EXTCOND.RestVal = CInt(nudStep5_LimVal(i).Value)
            EXTCOND.RestCond = cobStep5_LimCond(i).SelectedIndex
            EXTCOND_PACK.Datalist.Add(EXTCOND)
        Next i
        ' The header is the Name of the last GLB_FitGain2Step5 entry.
        EXTCOND_PACK.Header = Glb0.GLB_FitGain2Step5(Glb0.GLB_FitGain2Step5Count - 1).Name

        Return EXTCOND_PACK
    End Function

    '----------------------------------------------------------------------
    '   トライアル設定文字列作成
    '----------------------------------------------------------------------
    Private Sub SetText_TrialSetting()
        ' When Acc is below 1000 the label keeps whatever text it had.
        If NowInput.Acc >= 1000 Then
            Dim sb As New System.Text.StringBuilder
            sb.Append(GLB15.rm.GetString("FrmFitGain2_SetTextTrialSetting_Title")) 'トライアル設定
            sb.Append(":")
            sb.Append(cobStep1_Search.SelectedItem) '探索モード
            sb.Append(", ")
            sb.Append(cobStep1_Mode.SelectedItem) '安定状態
            sb.Append(", ")
            sb.Append(cobStep1_Mach.SelectedItem) '機械種別
            lblStep5_Trial.Text = sb.ToString 'トライアルレスポンス
        End If
    End Sub

    '----------------------------------------------------------------------
    '   STEP5(結果Regist)表示
    '----------------------------------------------------------------------
    Private Sub ReDispFitGain_Step5Check(ByVal initf As Boolean)

        Try
            Dim I As Integer
            Dim R As Double
            Dim St As Integer, Cnt As Integer
            Dim dtgv As DataGridView = dgvStep5_Index

            ' With initf set, column 2 of every row is cleared and Step5EndFlg is reset, so step 5
            ' counts as unfinished again.
            If initf Then
                For I = 0 To dtgv.RowCount - 1
                    dtgv.Rows(I).Cells(2).Value = ""
                Next I
                Step5EndFlg = False
            Else
                ' GetStatus returns the info object and fills St and Cnt; Nothing leaves the grid
                ' untouched.
                Dim fginfo As FitGainChk2 = fg_result_chk.GetStatus(St, Cnt)
                If fginfo IsNot Nothing Then
                    ' Values appear only when at_data(0) is positive. Each row except the last
                    ' names its at_data index in column 4, a scaling argument in column 6 and a
                    ' format string in column 5. The last row shows at_input_vibration
                    ' unformatted.
                    If fginfo.at_data(0) > 0 Then
                        For I = 0 To dtgv.RowCount - 2
                            'データを取得する
                            R = GetScalingValue(fginfo.at_data(dtgv.Rows(I).Cells(4).Value), dtgv.Rows(I).Cells(6).Value)
                            'データを表示する
                            dtgv.Rows(I).Cells(2).Value = Format(R, dtgv.Rows(I).Cells(5).Value)
                        Next
                        dtgv.Rows(dtgv.RowCount - 1).Cells(2).Value = fginfo.at_input_vibration
                    End If
                    ' The status display is refreshed whenever fginfo exists, even if at_data(0)
                    ' was not positive. Any exception in this method is swallowed and can leave
                    ' the grid partly updated.
                    ReDispFitGain_Status(St, fginfo)
                End If
            End If
            dtgv = Nothing
        Catch ex As Exception

        End Try

    End Sub

    '----------------------------------------------------------------------
    '   STEP5 手動入力表示初期設定
    '----------------------------------------------------------------------
    Private Sub ReDispFitGain_Step5Manual_Initialize()

        ' gain scales every response label written into column 0 below.
        Dim gain As Double = GetScale(Glb0.GLB_FitGain2Step1(8).assortment, Glb0.GLB_FitGain2Step1(8).no)
        With dgvStep5_Manual
            ' Column 0 holds the response labels, followed by one column per mdList entry, headed
            ' with that entry's rigidity.
            .ColumnCount = mdList.Count + 1
            For md_no As Integer = 0 To mdList.Count - 1
                .Columns(md_no + 1).HeaderText = GLB15.rm.GetString("FrmFitGain_dgvStep4_2_Name") & mdList(md_no).rigidity.ToString
                .Columns(md_no + 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns(md_no + 1).Resizable = DataGridViewTriState.False
                .Columns(md_no + 1).SortMode = DataGridViewColumnSortMode.NotSortable
            Next md_no
            ' In HighRes mode only row 0 gets a label, which is 0 after scaling.
            If Step4Search = Glb0.Step4SearchMode.HighRes Then
                .Rows(0).Cells(0).Value = 0 * gain
            Else
                ' Row r gets response r + 1 from the pattern table of the last mdList entry's
                ' rigidity, so entry 0 is never shown. The rows must already exist and mdList must
                ' not be empty.
                For row As Integer = 0 To Glb0.GLB_FitGainResponsePatternNoCount - 2
                    .Rows(row).Cells(0).Value = Glb0.GLB_FitGainResponsePattern(mdList(mdList.Count - 1).rigidity).response(row + 1) * gain
                Next row
            End If
        End With

    End Sub

    '----------------------------------------------------------------------
    '   STEP5 手動入力表示
    '----------------------------------------------------------------------
    Private Sub ReDispFitGain_Step5Manual()

        Dim Iy As Integer, Ix As Integer, Ck As Integer, Cc As Integer, Ciy As Integer, Cf As Integer
        Dim R As Double, RIn As Double
        Dim Rsp As Double

        ' Nothing is drawn until step 4 has finished.
        If Step4EndFlg = False Then Exit Sub

        '生成した一覧表の数字をひとつづつ見ていく
        Dim ObjIdx As indexdata = cobStep5_Manual_Index.SelectedItem
        Dim StrForm As String
        StrForm = ObjIdx.Format
        ' A missing format falls back to "#". Ext 2 and 4 are average and standard deviation in
        ' GetManualIndexData, so two decimals are appended: "0" becomes "0.0#" and "0.0" becomes
        ' "0.00#". Keys at or above GLB_RealtimeAutoTuningCommandFormatCount, such as input
        ' vibration, keep their own format.
        If StrForm Is Nothing Then
            StrForm = "#"
        ElseIf ObjIdx.Key < Glb0.GLB_RealtimeAutoTuningCommandFormatCount Then
            Select Case cobStep5_Manual_Ext.SelectedIndex
                Case 2, 4
                    If InStr(StrForm, ".") <= 0 Then
                        StrForm = StrForm & ".0#"
                    Else
                        StrForm = StrForm & "0#"
                    End If
            End Select
        End If

        With dgvStep5_Manual
            Ck = .ColumnCount - 1
            Cc = .RowCount - 1
            Ciy = dgvStep5.RowCount - 1
            For Ix = 1 To Ck
                ' For each candidate column, rigidity and mode are fixed here; d_rp is then set
                ' per row before FindIndex, in the same way as Step5ManualSettingDisp.
                d_rg = mdList(Ix - 1).rigidity
                d_md = mdList(Ix - 1).mode
                For Iy = 0 To Cc
                    If Step4Search = Glb0.Step4SearchMode.HighRes Then
                        d_rp = -1
                    Else
                        d_rp = Iy + 1
                    End If
                    ' Rsp is the row's response label, used below to find dgvStep5 rows picked
                    ' from this grid.
                    Rsp = .Rows(Iy).Cells("dgvCResponse").Value
                    Cf = fg_result_md.at_list.FindIndex(AddressOf eql_rigidity_and_mode_and_res_pattern)
                    Dim sts As FG.Status
                    If Cf >= 0 Then
                        ' A missing candidate or an unreadable value gives status NONE, a blank
                        ' cell and no colour.
                        If GetManualIndexData(fg_result_md.at_list(Cf), R, RIn) Then
                            sts = fg_result_md.at_list(Cf).GetStatus
                            .Rows(Iy).Cells(Ix).Value = Format(R, StrForm)
                        Else
                            sts = FG.Status.NONE
                            .Rows(Iy).Cells(Ix).Value = ""
                        End If
                    Else
                        sts = FG.Status.NONE
                        .Rows(Iy).Cells(Ix).Value = ""
                    End If

                    '色を判定する
                    Dim rowstyle As DataGridViewCellStyle
                    Select Case sts
                        Case FG.Status.DOWN         '、制振不足(VibDet\VibGth)OverLoaded
                            rowstyle = m_DownStyle
                        Case FG.Status.VIVRATION    '実振動(Result\InputVibration)
                            rowstyle = m_VibStyle
                        Case FG.Status.OK           '実振動
                            ' An OK candidate with a positive RIn gets m_InpStyle instead of
                            ' m_OkStyle.
                            If RIn > 0 Then
                                rowstyle = m_InpStyle
                            Else
                                rowstyle = m_OkStyle
                            End If
                        Case Else
                            rowstyle = Nothing
                    End Select

                    'パラメータリストにダブりがあれば合わせる
                    For cy As Integer = 0 To Ciy
                        ' A visible dgvStep5 row with the same rigidity and pattern value replaces
                        ' the status colour with that row's style, so picked cells match their
                        ' row. Mode is not compared, and the first matching row is used. A
                        ' matching row index past the end of m_RowStyles stops the search and
                        ' keeps the status colour.
                        If dgvStep5.Rows(cy).Visible AndAlso _
                           IsNumeric(dgvStep5.Rows(cy).Cells("dgvCRigidity").Value) AndAlso _
                           IsNumeric(dgvStep5.Rows(cy).Cells("dgvCPattern").Value) AndAlso _
                           d_rg = dgvStep5.Rows(cy).Cells("dgvCRigidity").Value AndAlso _
                           Rsp = dgvStep5.Rows(cy).Cells("dgvCPattern").Value Then
                            If cy >= m_RowStyles.Count Then Exit For
                            rowstyle = m_RowStyles(cy)
                            Exit For
                        End If
                    Next cy
                    .Rows(Iy).Cells(Ix).Style = rowstyle

                Next Iy
            Next Ix
        End With

    End Sub

    '----------------------------------------------------------------------
    '   剛性/Mode/Responceを設定しなおす
    '----------------------------------------------------------------------
    Private Sub SetRigidityAndMode(ByVal rigidity As Integer, _
                                   ByVal mode As Integer, ByVal response As Integer)
        ' chkf records whether any of the three values changed; one change is enough to redraw
        ' step 5.
        Dim chkf As Boolean = False

        If txtGousei_Value <> rigidity Then
            txtGousei_Value = rigidity
            chkf = True
        End If

        ' This colouring runs before mode and response are compared, so red reflects only a
        ' rigidity change while ExeFlg is set.
        If Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.Step3 Then
            If ExeFlg Then
                If chkf Then
                    txtStep3_Gousei.ForeColor = Color.Red
                Else
                    txtStep3_Gousei.ForeColor = Color.Black
                End If
            Else
                txtStep3_Gousei.ForeColor = Color.Black
            End If
        End If
        If SelectMode <> mode Then
            SelectMode = mode
            chkf = True
        End If
        If SelectResponse <> response Then
            SelectResponse = response
            chkf = True
        End If

        If chkf Then
            ' The redraw happens only in step 5; in other steps the new values are just stored.
            If Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.Step5 Then
                ReDispFitGain_Step5(True)
            End If
        End If
    End Sub

    '----------------------------------------------------------------------
    '   初期値を取得する
    '----------------------------------------------------------------------
    '
    ' data:外部条件入力(未入力の場合は、-1を返す
    '                  必ず４個(GLB_FitGain2Step5Count分の配列が必要)
    '
    Private Function SetRecommData(ByVal fgchk As FitGainChk2, ByRef data As List(Of Double), ByRef data2 As List(Of Double), ByVal sel_no As Integer) As Boolean
        ' data must be empty on entry, because success compares data.Count with the number of
        ' conditions read.
        SetRecommData = False

        Dim R As Double

        Try
            '結果判定
            If fgchk.GetStatus = FG.Status.OK Then
                'データが取得できなかったものがあるか
                Dim cnt As Integer = 4
                For i As Integer = 0 To 3
                    If GetRecommData(fgchk, i, R, sel_no) Then
                        If ChkRecommLimit(R, i, sel_no) Then
                            data.Add(R)
                        End If
                    Else
                        cnt -= 1
                    End If
                Next
                ' Example: one unset condition gives cnt 3. If the three read values all pass
                ' their limits, data.Count is 3 and the candidate is accepted; if one fails,
                ' data.Count is 2 and it is rejected. If no condition can be read, cnt is 0 and
                ' the candidate is rejected.
                If cnt > 0 AndAlso cnt = data.Count Then
                    ' data2 is optional and receives one value per fixed display column, with NaN
                    ' where GetFixedIndexData fails, keeping positions aligned.
                    If data2 IsNot Nothing Then
                        For i As Integer = 0 To Glb0.GLB_FitGain2Step5DisplayCount - 1
                            If GetFixedIndexData(fgchk, i, R) Then
                                data2.Add(R)
                            Else
                                data2.Add(Double.NaN)
                            End If
                        Next
                    End If
                    SetRecommData = True
                End If
            End If
        Catch ex As Exception
            SetRecommData = False
        End Try

        Return SetRecommData
    End Function

    '----------------------------------------------------------------------
    '   Index取得関数
    '   Index番号で、ステップ5表示内容の場合は、Index番号を返す
    '----------------------------------------------------------------------
    '
    ' no:選択No
    '
    Private Function GetRecommData(ByVal list As FitGainChk2, ByVal no As Integer, ByRef dt As Double, ByVal sel_no As Integer) As Boolean
        GetRecommData = False
        Dim Name_No As Integer, Ext_No As Integer, Rst_Cond As Integer, Rst_val As Integer

        ' Numbers 0 to 3 read the matching condition of set sel_no. Number 4 is fixed to input
        ' vibration with no rounding or limit. Any other number returns False.
        Select Case no
            Case 0 To 3
                ' The Index combo position selects an entry of dgvStep5_Index_Header, whose Key is
                ' the at_data column to read.
                Name_No = dgvStep5_Index_Header(fg_choice_ExtCond(sel_no).Datalist(no).Index).Key
                Ext_No = fg_choice_ExtCond(sel_no).Datalist(no).Ext
                Rst_Cond = fg_choice_ExtCond(sel_no).Datalist(no).RestCond
                Rst_val = fg_choice_ExtCond(sel_no).Datalist(no).RestVal

            Case 4
                Name_No = Glb0.GLB_RealtimeAutoTuningCommandFormatCount 'inputVibration
                Ext_No = 2                                              'Avarage
                Rst_Cond = 0
                Rst_val = 0
            Case Else
                Exit Function
        End Select

        ' A negative key reads nothing and returns False, which SetRecommData counts as a
        ' condition that was not set.
        If Name_No >= 0 Then
            Try 'データを取得する
                If Name_No = Glb0.GLB_RealtimeAutoTuningCommandFormatCount Then
                    dt = list.at_input_vibration
                Else
                    Select Case Ext_No
                        Case 0
                            dt = list.min(Name_No)
                        Case 1
                            dt = list.max(Name_No)
                        Case 2
                            dt = list.avg(Name_No)
                        Case 3
                            dt = list.max(Name_No) - list.min(Name_No)
                        Case 4
                            dt = list.stdv(Name_No)
                        Case Else
                            Exit Function
                    End Select
                End If

                ' With no limit condition (RestCond 0), RestVal acts as a rounding step. Example:
                ' dt 37.2 and step 5 give Floor(39.7) = 39, 39 \ 5 = 7, so dt becomes 35; dt 38
                ' gives Floor(40.5) = 40, so it becomes 40.
                If Rst_Cond = 0 AndAlso Rst_val <> 0 Then
                    dt = Rst_val * (Math.Floor(dt + Rst_val / 2.0#) \ Rst_val)
                End If

                GetRecommData = True
            Catch ex As Exception
            End Try
        End If
    End Function

    '----------------------------------------------------------------------
    '   Index取算関数初期値制限
    '   no:選択No
    '   戻り値:選択後の値
    '----------------------------------------------------------------------
    '
    ' dt:制限値
    '
    Private Function ChkRecommLimit(ByVal dt As Double, ByVal no As Integer, ByVal sel_no As Integer) As Boolean
        ChkRecommLimit = False
        Dim Rst_Cond As Integer, Rst_val As Integer

        Select Case no
            Case 0 To 3
                Rst_Cond = fg_choice_ExtCond(sel_no).Datalist(no).RestCond
                Rst_val = fg_choice_ExtCond(sel_no).Datalist(no).RestVal
            Case 4
                Rst_Cond = 0
                Rst_val = 0
            Case Else
                Exit Function
        End Select

        ' 1 keeps values at or above RestVal and 2 keeps values at or below it; any other
        ' condition keeps everything. Example: with RestVal 100, a value of 120 passes condition 1
        ' and fails condition 2.
        Select Case Rst_Cond
            Case 1 '常に大きい
                If dt >= Rst_val Then
                    ChkRecommLimit = True
                End If
            Case 2 '常に小さい
                If dt <= Rst_val Then
                    ChkRecommLimit = True
                End If
            Case Else
                ChkRecommLimit = True
        End Select

    End Function

    '----------------------------------------------------------------------
    '   Index取算関数固定表示項目用
    '----------------------------------------------------------------------
    '
    ' no:選択No
    '
    Private Function GetFixedIndexData(ByVal list As FitGainChk2, ByVal no As Integer, ByRef dt As Double) As Boolean
        GetFixedIndexData = False
        Dim Name_No As Integer, Ext_No As Integer, Rst_val As Integer

        ' Name, statistic and rounding step come from GLB_FitGain2Step5Display entry no; numbers
        ' outside that table return False.
        Select Case no
            Case 0 To Glb0.GLB_FitGain2Step5DisplayCount - 1
                Name_No = Glb0.GLB_FitGain2Step5Display(no).NameNo
                Ext_No = Glb0.GLB_FitGain2Step5Display(no).ExtNo
                Rst_val = Glb0.GLB_FitGain2Step5Display(no).LimVal
            Case Else
                Exit Function
        End Select

        If Name_No >= 0 Then
            Try 'データを取得する
                Select Case Ext_No
                    Case 0
                        dt = list.min(Name_No)
                    Case 1
                        dt = list.max(Name_No)
                    Case 2
                        dt = list.avg(Name_No)
                    Case 3
                        dt = list.max(Name_No) - list.min(Name_No)
                    Case 4
                        dt = list.stdv(Name_No)
                    Case Else
                        Exit Function
                End Select

                ' Unlike GetRecommData, any nonzero LimVal rounds to the nearest multiple; for
                ' example, 12.4 with step 5 gives Floor(14.9) = 14, 14 \ 5 = 2, so 10.
                If Rst_val <> 0 Then
                    dt = Rst_val * (Math.Floor(dt + Rst_val / 2.0#) \ Rst_val)
                End If

                GetFixedIndexData = True

            Catch ex As Exception
            End Try
        End If

    End Function

    '----------------------------------------------------------------------
    '   Index取算関数手動入力用
    '----------------------------------------------------------------------
    Private Function GetManualIndexData(ByVal list As FitGainChk2, ByRef dt As Double, ByRef dt_inp As Double) As Boolean
        GetManualIndexData = False
        ' N is the selected item's value, used as the at_data column, while E is the statistic
        ' position.
        Dim N As Integer = cobStep5_Manual_Index.SelectedValue
        Dim E As Integer = cobStep5_Manual_Ext.SelectedIndex

        If N >= 0 Then
            Try 'データを取得する
                ' Input vibration ignores the statistic selector.
                If N = Glb0.GLB_RealtimeAutoTuningCommandFormatCount Then
                    dt = list.at_input_vibration
                Else
                    Select Case E
                        Case 0
                            dt = list.min(N)
                        Case 1
                            dt = list.max(N)
                        Case 2
                            dt = list.avg(N)
                        Case 3
                            dt = list.max(N) - list.min(N)
                        Case 4
                            dt = list.stdv(N)
                        Case Else
                            Exit Function
                    End Select
                End If
                ' dt_inp is read from max at a fixed index whatever the selection. The caller uses
                ' it only to choose m_InpStyle for OK cells.
                dt_inp = list.max(25)
                GetManualIndexData = True
            Catch ex As Exception
            End Try
        End If

    End Function

    '----------------------------------------------------------------------
    '   外部条件によってソートする関数
    '----------------------------------------------------------------------
    Private Function SortRecommData(ByVal x As fgdata, ByVal y As fgdata) As Integer

        ' j walks the Data values only for conditions whose Index is above 0, so the first such
        ' condition compares Data(0), the next Data(1), and so on.
        Dim z As Double = 0
        Dim j As Integer = 0

        For i As Integer = 0 To 3
            If fg_choice_ExtCond(d_sel).Datalist(i).Index > 0 Then
                ' Sort 1 orders that value ascending and Sort 2 descending. The first condition
                ' that differs decides the order.
                Select Case fg_choice_ExtCond(d_sel).Datalist(i).Sort
                    Case 1 '優先:小さい順
                        z = x.Data.Item(j) - y.Data.Item(j)
                    Case 2 '優先:大きい順
                        z = y.Data.Item(j) - x.Data.Item(j)
                End Select
                If z > 0 Then
                    Return 1
                ElseIf z < 0 Then
                    Return -1
                End If
                j += 1
            End If
        Next
        ' Ties fall back to rigidity ascending, then mode descending, then response descending.
        If y.Rigidity < x.Rigidity Then
            Return 1
        ElseIf y.Rigidity > x.Rigidity Then
            Return -1
        ElseIf y.Mode > x.Mode Then
            Return 1
        ElseIf y.Mode < x.Mode Then
            Return -1
        ElseIf y.Response > x.Response Then
            Return 1
        ElseIf y.Response < x.Response Then
            Return -1
        Else
            Return 0
        End If

    End Function

    '--< 一致関数 >--------------------------------------------------------------------------------------------------------------'
    'd_rg、d_md、d_rp を検索変数として設定しておくこと 
    '----------------------------------------------------------------------
    '   存在するか検索する関数(rg のみ)
    '----------------------------------------------------------------------
    Private Function eql_rigidity(ByVal list As FitGainChk2) As Boolean
        ' All eql_* predicates are passed to List.FindIndex and compare against the shared search
        ' fields.
        Return (list.at_rigidity = d_rg)
    End Function

    '----------------------------------------------------------------------
    '   存在するか検索する関数(rg,md,rp)
    '----------------------------------------------------------------------
    Private Function eql_rigidity_and_mode_and_response(ByVal list As FitGainChk2) As Boolean
        ' Matches on at_response; the variant below matches on at_res_pattern. Both use And, so
        ' every comparison is evaluated.
        Return (list.at_rigidity = d_rg) And (list.at_mode = d_md) And (list.at_response = d_rp)
    End Function

    '----------------------------------------------------------------------
    '   存在するか検索する関数(rg,md,rp)
    '----------------------------------------------------------------------
    Private Function eql_rigidity_and_mode_and_res_pattern(ByVal list As FitGainChk2) As Boolean
        Return (list.at_rigidity = d_rg) And (list.at_mode = d_md) And (list.at_res_pattern = d_rp)
    End Function

    '----------------------------------------------------------------------
    '   昇順・降順ソート関数(Double)
    '----------------------------------------------------------------------
    Private Function SortDobleData(ByVal x As Double, ByVal y As Double) As Integer

        ' Gives ascending order. A NaN makes both comparisons false, so it compares equal to
        ' anything.
        If y < x Then
            Return 1
        ElseIf y > x Then
            Return -1
        Else
            Return 0
        End If

    End Function

    '----------------------------------------------------------------------
    '   優先ソート(Fric用)
    '----------------------------------------------------------------------
    Private Function SortFricData(ByVal x As fricdata, ByVal y As fricdata) As Integer

        ' Shorter settling_time comes first, and equal times are ordered by smaller vfTrq.
        If y.settling_time < x.settling_time Then
            Return 1
        ElseIf y.settling_time > x.settling_time Then
            Return -1
        ElseIf y.vfTrq < x.vfTrq Then
            Return 1
        ElseIf y.vfTrq > x.vfTrq Then
            Return -1
        Else
            Return 0
        End If

    End Function

    '================================================================================================================================
    '   アクティブフォント内にない場合のToolTipHelpをキャンセルする
    '================================================================================================================================
    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Enabled is read late-bound through CObj; any exception is swallowed and the tooltip
            ' is shown as usual.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True        'Stop the tooltip from being displayed.
            End If
        Catch ex As Exception
        End Try
    End Sub

    '================================================================================================================================
    '   通信が途切れたときの処理
    '================================================================================================================================
    Public Sub ConnectError()
        fOnline = False  'フィットゲインを抜けるときのフィルタ解除を停止

        ' Step state, timers and pending commands are cleared before any form closes, so no timer
        ' tick runs against a closing form.
        Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.None
        SelretiaTimer1.Enabled = False
        SelretiaTimer2.Enabled = False
        m_ReserveCommand = ReserveCommand.None
        m_StatusSenni = StatusSenni.None

        'フィットゲインオプション画面の終了
        If My.Forms.m_FrmFitGainSelect IsNot Nothing Then
            ' Testing the My.Forms backing field avoids creating the default FrmFitGainSelect
            ' instance just to close it.
            FrmFitGainSelect.Close()
            FrmFitGainSelect.Dispose()
        End If

        '終了画面の終了
        If Me.FrmFitGainEnd IsNot Nothing Then
            Me.FrmFitGainEnd.Close()
            Me.FrmFitGainEnd.Dispose()
        End If

        'オプション画面の終了
        If Me.FrmFitGain2Option IsNot Nothing Then
            Me.FrmFitGain2Option.Close()
            Me.FrmFitGain2Option.Dispose()
        End If

        '自己画面の終了
        Me.Close()

    End Sub

    '================================================================================================================================
    '   
    '================================================================================================================================
    Private Sub MnuFil_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' Menu enablement mirrors the matching buttons at the moment the menu opens.
        MnuHoZon.Enabled = btnStep5_Save.Enabled '保存

        '選択行があれば交換、パラーメータ送信
        If Glb0.GLB_FG_StepCondition = Glb0.FG_StepCondition.Step5 Then
            MnuTenSou.Enabled = BtnStepNext.Enabled        '転送
            MnuFitGainPrmSouShin.Enabled = btnStep5_Send.Enabled
            MnuEepromKakiKomi.Enabled = btnStep5_Send.Enabled
        Else
            ' Outside step 5 only the transfer item is disabled; the send and EEPROM items keep
            ' their previous state.
            MnuTenSou.Enabled = False
        End If

    End Sub

    Private Sub MnuHoZonDat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuHoZonDat.Click
        If Step4EndFlg Then
            ' The ranked lists are rebuilt from the current conditions before saving, but only
            ' once step 4 has results.
            Make_All_ExtData()
        End If
        Save_Click_Sub()
    End Sub

    Private Sub MnuFitGainPrmSouShin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFitGainPrmSouShin.Click
        ' On tab 1 the command goes through the send button's handler with no sender or event
        ' arguments.
        If tabStep5_Data.SelectedIndex = 1 Then
            btnStep5_Send_Click(Nothing, Nothing)
        Else
            Step5_Send_Click_Sub(True)
        End If
    End Sub

    Private Sub MnuEepromKakiKomi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEepromKakiKomi.Click
        EEP_Click()
    End Sub

    Private Sub MenuScreen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuScreen.Click
        Call GLB15.GetScreen(Size, Location.Y, Location.X, WindowState)
    End Sub

    Private Sub MnuFitGainHelp_Click(ByVal sender As Object, ByVal e As EventArgs)
        'ＰＤＦファイルのよみ込み
        CmdInfomation_Click()

    End Sub

    '================================================================================================================================
    '   ツールDropDown電子取説とかのチェック
    '================================================================================================================================
    Private Sub DropDown_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim dd As ToolStripDropDown = TryCast(sender, ToolStripDropDown)
        If dd IsNot Nothing AndAlso dd.OwnerItem IsNot Nothing Then
            ' A disabled owner item cannot open its dropdown.
            e.Cancel = Not dd.OwnerItem.Enabled
        End If
    End Sub

    Private Sub InitFitGain()

        ' Flow labels come first, then default selections, then the per-step setup, the grids and
        ' finally the step 1 buttons.
        InitFlow()

        SelectMode = 1
        SelectResponse = FGValue(FG.Step1.Response)
        ' InitMode records the starting mode chosen above.
        InitMode = SelectMode

        InitStep1()
        InitStep2()
        InitStep3()
        InitStep4()
        InitStep5()
        InitDataGridView()

        Disp_Button(Glb0.FG_StepCondition.Step1)

    End Sub

    Private Sub InitFlow()
        Dim Str As String = GLB15.rm.GetString("FrmFitGain_StepTitle")
        ' Five flow labels are filled. If GLB_FitGain2StepNameCount is 3, labels 4 and 5 show only
        ' the step title plus "4" and "5".
        For I As Integer = 0 To 4
            If I >= Glb0.GLB_FitGain2StepNameCount Then
                lblFlow(I).Text = Str & (I + 1).ToString
            Else
                lblFlow(I).Text = Str & Glb0.GLB_FitGain2StepName(I).StepNo.ToString & vbCrLf & Glb0.GLB_FitGain2StepName(I).Title
            End If
        Next
    End Sub

    Private Sub InitForcedChange()

        Try
            Dim ix As Integer
            Dim sa As Integer
            Dim ndt As Integer
            Dim dt As Integer
            ' wdata lists the assortment and number of every forced-change parameter, in table
            ' order.
            Dim wdata As List(Of Glb0.Para) = New List(Of Glb0.Para)
            Dim tmp As New Glb0.Para

            For ix = 0 To Glb0.GLB_FitGain2ForcedChangeCount - 1
                With Glb0.GLB_FitGain2ForcedChange(ix)
                    tmp.assortment = .assortment
                    tmp.no = .no
                End With
                wdata.Add(tmp)
            Next

            ' When online, the current values are read from the device first and the parameters
            ' are then marked for use; offline, GLB_user_data is used as it stands.
            If fOnline Then
                Call MSDA_cmd.MSDA_RecvUserPara(wdata.ToArray, True)   'データ初期値取得
                Call pmt_Renamed.PMT_SetUserUse(wdata.ToArray, True)  'データの設定
            End If

            '設定値の一時バックアップ
            m_InitFocedChange = New List(Of Integer)
            ' m_InitFocedChange keeps each parameter's prior value at the same index as
            ' GLB_FitGain2ForcedChange.
            For ix = 0 To Glb0.GLB_FitGain2ForcedChangeCount - 1
                With Glb0.GLB_FitGain2ForcedChange(ix)
                    dt = Glb0.GLB_user_data(.assortment, .no)
                    m_InitFocedChange.Add(dt)
                    'パラメータ強制変更処理
                    If .type = "BIT" Then       'Bit設定
                        ' BIT entries set or clear bit .value. Example: dt 5 (binary 101) and
                        ' value 1 give sa 2, so setting yields 7 and clearing leaves 5. VALUE
                        ' entries replace the value outright, and other types keep it.
                        sa = 1 << .value
                        If .exchg > 0 Then
                            ndt = dt Or sa
                        Else
                            ndt = dt And (Not sa)
                        End If
                    ElseIf .type = "VALUE" Then 'Value設定
                        ndt = .value
                    Else
                        ndt = dt
                    End If
                    ' CngPmtVal receives both the new and the prior value; any exception in this
                    ' method ends the loop silently.
                    Call CngPmtVal(.assortment, .no, ndt, dt)
                End With
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace

' Refreshes the auto-tuning form from the shared GLB_ tables and writes grid edits back through
' CngPmtVal. ReDispGadj is the read path: it walks GLB_RealtimeAutoTuningParameter and places each
' parameter in a grid by its Kind index in m_DvgKind. The row is the count of earlier parameters
' with that Kind, and the column is m_DvgKindColumnNo. It then fills the gain text value, the
' combo boxes and the monitor labels, and appends newly received measurement entries to dvgMon.
' Update_0 to Update_3 are the write path for dvgParam_0 to dvgParam_3, each for a fixed range of
' Kind indexes, and they refresh GridDataFordvgParam so the next redisplay compares against the
' stored value. m_autotune_data_Disp records how many measurement entries have been shown so far.
Option Strict Off
Option Explicit On

Imports CprDvgExLorvolin

Namespace Project1
Partial Friend Class FrmGadj
    Inherits System.Windows.Forms.Form

    '-- 速報用構造体 --
    ' ## Tuning画面から複写（一部削除）

    '-- DvgParameter グリッドデータ格納 --
    ' ## Tuning画面から複写

    '-- パラメータ設定用コンボボックス --
    ' ## Tuning画面から複写

    '-- 計測ボタンコントロール配列 --
    ' ## Main画面から複写

    '-- 計測データ格納 --
    ' ## Main画面から複写


    Private Sub ReDispGadj()

        '画面更新

        Dim AsmNo As Integer
        ' AsmNo and No are the two indexes into GLB_user_data, GLB_user_use and GLB_ParaMenu for
        ' the current parameter.
        Dim No As Integer
        Dim i As Integer
        Dim j As Integer
        ' iLine(j) counts the parameters seen so far with Kind m_DvgKind(j), so iLine(j) - 1 is
        ' the zero-based grid row for the current one. Each Kind numbers its rows on its own and
        ' writes to its own column, so the third Kind-2 parameter and the third Kind-3 parameter
        ' both land on row 2 of dvgParam_1.
        Dim iLine(UBound(m_DvgKind)) As Integer

        '-- 配列の初期化 --
        For j = LBound(m_DvgKind) To UBound(m_DvgKind)
            ' The counters must start at zero on each call, or the row indexes would drift further
            ' down the grid on every refresh.
            iLine(j) = 0
        Next j

        'Dvgへの値の反映
        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' bViewFlg records whether this parameter has already been shown, either in a grid, as
            ' the text value or in a combo box. Later steps skip a parameter once the flag is set.
            Dim bViewFlg As Boolean = False
            AsmNo = GLB_RealtimeAutoTuningParameter(i).Assortment
            No = GLB_RealtimeAutoTuningParameter(i).No

            'DVGパラメータモニタの値の登録
            For j = LBound(m_DvgKind) To UBound(m_DvgKind)
                ' Index 1 is never counted here, so iLine(1) is still 0 when the command-format
                ' loop below numbers its own Kind-1 rows.
                If j = 1 Then
                    'Gain - MainCommandは除外
                ElseIf (GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(j)) Then
                    ' The row counter goes up for every matching parameter, even when no grid cell
                    ' is written below, so each parameter keeps its fixed row.
                    iLine(j) = iLine(j) + 1
                    ' An AutoSetting parameter always has its stored grid value refreshed. Its
                    ' cell is written only on the Vibration tab, and only for Kind index 5.
                    If (GLB_RealtimeAutoTuningParameter(i).AutoSetting = 1) Then
                        '-- AutoSettingビット（SEHT）--
                        GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_user_data(AsmNo, No)
                        '受信非同期仕様(速度積分ゲインの時のみ)
                        '注意点：GLB_user_data(AsmNo, No) に反映する必要がある

                        'DVGの反映(隠蔽機能)
                        If GLB_user_use(AsmNo, No) = False Then
                            ' When GLB_user_use is False, the menu default overrides the user
                            ' value in GridDataFordvgParam.
                            GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_ParaMenu(AsmNo, No).default_date
                        End If

                        ' Tab index 1 is compared here, but the writes go to dvgParam_2.
                        If (TabStrip1.SelectedIndex = 1) Then
                            '-- Vibration --
                            With Me.dvgParam_2
                                ' The RowCount check keeps iLine(j) - 1 a valid row when the grid
                                ' has fewer rows than there are parameters of this Kind.
                                If j = 5 AndAlso .RowCount >= iLine(j) Then
                                    'Head以外のCellの色を変えてマークしておく(Cellの色を黄色、色を反転させる)
                                    If FAutoFlg AndAlso Not (.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)) Then
                                        ' Every grid write in this method is placed between
                                        ' Enabled = False and Enabled = True.
                                        .Enabled = False
                                        .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                                        .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Style.BackColor = System.Drawing.Color.Yellow
                                        .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Style.SelectionForeColor = System.Drawing.Color.Yellow
                                        .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Style.Font = New Font(.Font, .Font.Style Or FontStyle.Bold)
                                        .Enabled = True
                                    Else
                                        ' A bold inherited font marks a cell highlighted by the
                                        ' branch above. Setting the three Style properties to
                                        ' Nothing makes the cell fall back to the grid's inherited
                                        ' style.
                                        If .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).InheritedStyle.Font.Bold Then
                                            '更新されていれば、色を戻す
                                            .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Style.BackColor = Nothing
                                            .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Style.SelectionForeColor = Nothing
                                            .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Style.Font = Nothing
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Else
                        '-- 上記以外 --
                        If GLB_RealtimeAutoTuningParameter(i).RealtimeRecv = True _
                            Or GLB_RealtimeAutoTuningParameter(i).RealtimeRecvAdpt = True Then

                            'DVGの反映(隠蔽機能)
                            '注意点：隠蔽機能では、M独自処理にて値を更新しない
                            GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_user_data(AsmNo, No)

                            ' Same default substitution as in the AutoSetting branch: the menu
                            ' default replaces the user value when GLB_user_use is False.
                            If GLB_user_use(AsmNo, No) = False Then
                                GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_ParaMenu(AsmNo, No).default_date
                            End If

                            ' Each grid is rewritten only while its CmdMode button reports
                            ' Monitor. In any other state the cell keeps what the user typed,
                            ' while GridDataFordvgParam still takes the received value.
                            If (TabStrip1.SelectedIndex = 0) And (GetCmdModeStatus(CmdMode(0)) = CmdModeStatus.Monitor) Then
                                '-- Inertia --
                                With Me.dvgParam_0
                                    ' On the Inertia tab only Kind index 0 belongs to dvgParam_0,
                                    ' so other indexes that reach this branch change no cell.
                                    If j = 0 AndAlso .RowCount >= iLine(j) Then
                                        ' The cell is written only when its text differs from the
                                        ' scaled value, so unchanged cells are not rewritten on
                                        ' each refresh.
                                        If Not (.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)) Then
                                            .Enabled = False
                                            .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                                            .Enabled = True
                                        End If
                                    End If
                                End With

                            ElseIf (TabStrip1.SelectedIndex = 1) Then
                                ' On tab 1 the Motion grid and the Vibration grid are checked one
                                ' after the other. Each has its own CmdMode button, so either grid
                                ' can update while the other is being edited.
                                If (GetCmdModeStatus(CmdMode(1)) = CmdModeStatus.Monitor) Then
                                    '-- Motion - 新規追加 --
                                    With Me.dvgParam_1
                                        Select Case j
                                            ' Kind indexes 2, 3 and 4 share dvgParam_1 rows but
                                            ' write to different columns through
                                            ' m_DvgKindColumnNo.
                                            Case 2, 3, 4
                                                'INERTIA
                                                If .RowCount >= iLine(j) Then
                                                    If Not (.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)) Then
                                                        .Enabled = False
                                                        .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                                                        .Enabled = True
                                                    End If
                                                End If
                                        End Select
                                    End With
                                End If
                                If (GetCmdModeStatus(CmdMode(2)) = CmdModeStatus.Monitor) Then
                                    '-- Vibration --
                                    With Me.dvgParam_2
                                        Select Case j
                                            ' Kind indexes 5 to 8 are the realtime rows of
                                            ' dvgParam_2. Index 5 can also be written by the
                                            ' AutoSetting branch above.
                                            Case 5, 6, 7, 8
                                                If .RowCount >= iLine(j) Then
                                                    If Not (.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)) Then
                                                        .Enabled = False
                                                        .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                                                        .Enabled = True
                                                    End If
                                                End If
                                        End Select
                                    End With
                                End If
                            ElseIf (TabStrip1.SelectedIndex = 2) And (GetCmdModeStatus(CmdMode(3)) = CmdModeStatus.Monitor) Then
                                '-- Gain --
                                With Me.dvgParam_3
                                    Select Case j
                                        ' Only Kind index 9 belongs to dvgParam_3.
                                        Case 9
                                            'GAIN - GainTuning
                                            If .RowCount >= iLine(j) Then
                                                If Not (.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)) Then
                                                    .Enabled = False
                                                    .Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                                                    .Enabled = True
                                                End If
                                            End If
                                    End Select
                                End With
                            End If
                            ' The flag is set even when no grid cell was written, because the
                            ' parameter matched a grid Kind and its stored value was refreshed.
                            ' This stops it from also being treated as the text value or a combo
                            ' box below.
                            bViewFlg = True
                        End If
                    End If
                End If
            Next j

            ' Only realtime parameters that no grid Kind took can reach the text value or a combo
            ' box.
            If GLB_RealtimeAutoTuningParameter(i).RealtimeRecv = True _
                Or GLB_RealtimeAutoTuningParameter(i).RealtimeRecvAdpt = True Then

                'テキスト ゲイン入力用ユーザーコントロール
                If bViewFlg = False Then
                    ' The raw GLB_user_data value is stored in txtGousei_Value unscaled, and
                    ' GLB_user_use is not checked on this path.
                    If (GLB_RealtimeAutoTuningParameter(i).Kind = m_TxtKind(0)) Then
                        txtGousei_Value = GLB_user_data(AsmNo, No)

                        'テキストボックス値更新
                        '※ReDispGadj実行後、dvgParamから値をテキストボックスへ反映させる
                        'テキストボックス値更新中に、dvgParamは呼ばれない
                        bViewFlg = True
                    End If
                End If

                'パラメータContINデータ
                If bViewFlg = False Then
                    ' A parameter is matched against the combo kinds only when it was not taken as
                    ' the text value.
                    For j = LBound(m_CobKind) To UBound(m_CobKind)
                        If GLB_RealtimeAutoTuningParameter(i).Kind = m_CobKind(j) Then

                            '-- ComboBox反映 --
                            If (GLB_user_data(AsmNo, No) <= GLB_ParaMenu(AsmNo, No).max_data) _
                                And (GLB_user_data(AsmNo, No) >= GLB_ParaMenu(AsmNo, No).min_data) Then
                                ' The combo index is the value less min_data. For example,
                                ' min_data 1 and a value of 3 select index 2. A value outside
                                ' min_data to max_data leaves the selection as it was, but it
                                ' still counts as shown.
                                cobParam(j).SelectedIndex = GLB_user_data(AsmNo, No) - GLB_ParaMenu(AsmNo, No).min_data
                            End If
                            bViewFlg = True
                            ' Only the first combo box whose kind matches is updated.
                            Exit For
                        End If
                    Next j
                End If
            End If
        Next i

        Dim iData As Short
        Dim iTmp As Integer
        Dim strTmp As String

        'モニター用コントロールへの反映
        For i = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
            ' Each command-format entry is scaled and formatted before the Kind check, so every
            ' case below uses the same strTmp.
            strTmp = Format(GetScalingValue(GLB_autotune_data(i), GLB_RealtimeAutoTuningCommandFormat(i).Scale), GLB_RealtimeAutoTuningCommandFormat(i).Format)
            'データの値をフォーマットに変換(数値以外は、周波数特性のドットファイルのみ)
            Select Case (GLB_RealtimeAutoTuningCommandFormat(i).Kind)
                ' Kind-1 command values go to column m_DvgKindColumnNo(1) of dvgParam_0, one row
                ' per entry in table order.
                Case m_CmdFormatKind(1)
                    'Shindou - StandardCommand
                    AsmNo = 1
                    ' AsmNo is reused here as the Kind index 1, not as an assortment number.
                    ' iLine(1) starts from the 0 left by the parameter loop, so the first Kind-1
                    ' entry goes to row 0.
                    iLine(AsmNo) = iLine(AsmNo) + 1
                    'dvgGain-StandardCommand
                    If GetCmdModeStatus(CmdMode(0)) = CmdModeStatus.Monitor Then
                        With Me.dvgParam_0
                            ' AsmNo was just set to 1, so only the RowCount check can stop the
                            ' write.
                            If AsmNo = 1 AndAlso .RowCount >= iLine(AsmNo) Then
                                If Not (.Rows(iLine(AsmNo) - 1).Cells(m_DvgKindColumnNo(AsmNo)).Value = strTmp) Then
                                    '値が異なる
                                    .Enabled = False
                                    .Rows(iLine(AsmNo) - 1).Cells(m_DvgKindColumnNo(AsmNo)).Value = strTmp
                                    .Enabled = True
                                End If
                            End If
                        End With
                    End If
                ' Kind-2 and Kind-3 entries show their formatted text in a label instead of a
                ' grid.
                Case m_CmdFormatKind(2)
                    '共振周波数数値化
                    lblKyoushin.Text = strTmp
                Case m_CmdFormatKind(3)
                    '振動周波数数値化
                    lblShindou.Text = strTmp
            End Select
            ' DoEvents lets pending window messages and event handlers run between entries while
            ' this refresh is in progress.
            System.Windows.Forms.Application.DoEvents()
        Next i

        '計測終了設定
        If GetCmdMeasureStatus(CmdMeasure) = CmdMeasureStatus.Teishi Then
            ' Resetting the display position means the next measurement shows its entries starting
            ' from entry 1.
            m_autotune_data_Disp = 0
            Exit Sub
        End If
        Dim wk_autotune_data_Recv As Integer
        ' The receive count is read once into a local, so every test below and the loop bound use
        ' the same value even if m_autotune_data_Recv changes during DoEvents.
        wk_autotune_data_Recv = m_autotune_data_Recv
        ' Measurement ends in any of three cases. First, nothing is received but rows have already
        ' been shown. Second, the shown count has reached txtMeasureCount. Third, the received
        ' count is above txtMeasureCount. With a count of 10: Disp 10 stops; Recv 0 with Disp 4
        ' stops; Disp 3 with Recv 5 shows entries 4 and 5.
        If ((wk_autotune_data_Recv = 0) And _
        (m_autotune_data_Disp > 0)) Then
            '正常終了
            CmdMeasure.Checked = False
        ElseIf (CDec(m_autotune_data_Disp) >= txtMeasureCount.Value) Then
            '正常終了
            CmdMeasure.Checked = False
        ElseIf (CDec(wk_autotune_data_Recv) > txtMeasureCount.Value) Then
            'エラー状態（発生しないはず）
            CmdMeasure.Checked = False
        Else
            '計測データ表示
            If (m_autotune_data_Disp < wk_autotune_data_Recv) Then
                ' Only entries received since the last shown one are processed. With Disp 3 and
                ' Recv 5, iData runs 4 to 5.
                For iData = (m_autotune_data_Disp + 1) To CShort(wk_autotune_data_Recv)
                    'データ表示
                    '1.計測済み判定（一次応答データページは 0ページ目）
                    iTmp = 0
                    For i = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                        ' The first format entry with Order 1 gives the check value. If no entry
                        ' has Order 1, iTmp stays 0 and nothing is shown for this entry.
                        If GLB_RealtimeAutoTuningCommandFormat(i).Order = 1 Then
                            ' m_autotune_data is indexed by entry number first and by format index
                            ' second.
                            iTmp = m_autotune_data(iData, i)
                            Exit For
                        End If
                    Next i
                    ' m_autotune_data_Disp moves forward only for an entry whose check value is
                    ' above zero. If no entry in the range passes, the same entries are checked
                    ' again on the next call.
                    If iTmp > 0 Then
                        '2.データ表示（ページ先頭アドレス位置は、前データ値とする）
                        With dvgMon
                            ' A new row is added for each shown entry. When the grid already has
                            ' rows, the current cell moves to column 1 of the new row, which
                            ' scrolls it into view. The first row does not get the current cell.
                            If .RowCount = 0 Then
                                .RowCount = 1
                            Else
                                .RowCount += 1
                                .CurrentCell = .Rows(.RowCount - 1).Cells(1)
                            End If
                        End With
                        'データ表示（残りのデータカラム）
                        For i = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                            ' Each Kind-0 format entry writes to the column named by its Order, so
                            ' Order doubles as the dvgMon column index.
                            strTmp = Format(GetScalingValue(m_autotune_data(iData, i), GLB_RealtimeAutoTuningCommandFormat(i).Scale), GLB_RealtimeAutoTuningCommandFormat(i).Format)
                            Select Case (GLB_RealtimeAutoTuningCommandFormat(i).Kind)
                                Case m_CmdFormatKind(0)
                                    '1次応答データカラム
                                    If GLB_RealtimeAutoTuningCommandFormat(i).Order >= 0 Then
                                        With dvgMon
                                            ' Entries whose Order is at or beyond ColumnCount are
                                            ' not written.
                                            If .ColumnCount > GLB_RealtimeAutoTuningCommandFormat(i).Order _
                                                AndAlso (iTmp > 0 And .RowCount > 0) Then
                                                ' The cell is written only when its text changes.
                                                ' DoEvents then runs after each written cell.
                                                If Not (.Rows(.RowCount - 1).Cells(GLB_RealtimeAutoTuningCommandFormat(i).Order).Value = strTmp) Then
                                                    .Rows(.RowCount - 1).Cells(GLB_RealtimeAutoTuningCommandFormat(i).Order).Value = strTmp
                                                    System.Windows.Forms.Application.DoEvents()
                                                End If
                                            End If
                                        End With
                                    End If
                            End Select
                        Next i
                        '3.現在ページ格納
                        '注意点：値は更新しておく必要がある
                        m_autotune_data_Disp = iData
                    End If
                Next iData
            End If
        End If
    End Sub
    ''' <summary>
    ''' バイブレータタブからIN用ゲインタブへのゲイン調整ボタンによる値の加算分と変更
    ''' </summary>
    ''' <param name="AddNum"></param>
    ''' <remarks></remarks>
    Private Sub UpdateGouseiSettei(ByVal AddNum As Integer)
        ' AddNum is a signed step. A stored value of 10 with AddNum -1 requests 9.
        Dim AsmNo As Integer
        Dim No As Integer
        Dim i As Integer
        Dim Data As Integer
        Dim AddData As Integer
        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' Each parameter whose Kind is the text kind m_TxtKind(0) is stepped, not only the
            ' first.
            If (GLB_RealtimeAutoTuningParameter(i).Kind = m_TxtKind(0)) Then
                '-- 調整レート（VibGCmpRateAdpt）--
                AsmNo = GLB_RealtimeAutoTuningParameter(i).Assortment
                No = GLB_RealtimeAutoTuningParameter(i).No
                Data = GLB_user_data(AsmNo, No)
                AddData = Data + AddNum
                ' CngPmtVal gets the new value and the old value, Data.
                Call CngPmtVal(AsmNo, No, AddData, Data)
                ' The text value is read back from GLB_user_data after CngPmtVal, not taken from
                ' AddData, so it shows what the table holds after the call.
                txtGousei_Value = GLB_user_data(AsmNo, No)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Writes edited dvgParam_0 cells, Kind index 0 only, back to the parameters. With Cancel True,
    ''' nothing is written and the cells are reloaded from GLB_user_data, which discards edits. With
    ''' Focus False, the grid does not take focus afterwards.
    ''' </summary>
    Private Sub Update_0(Optional ByVal Cancel As Boolean = False, Optional ByVal Focus As Boolean = True)
        ' An empty grid has no rows to read, so the method returns before StopFlg or Enabled are
        ' touched.
        If dvgParam_0.RowCount = 0 Then Exit Sub

        Dim AsmNo As Integer
        Dim No As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iLine(UBound(m_DvgKind)) As Integer

        ' StopFlg stays True and the grid stays disabled while values are written back.
        StopFlg = True
        dvgParam_0.Enabled = False

        For i = LBound(m_DvgKind) To UBound(m_DvgKind)
            iLine(i) = 0
        Next i

        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' Row indexes follow the same per-Kind counting as ReDispGadj, so row iLine(j) - 1 is
            ' the same parameter in both methods.
            For j = 0 To 0
                If (GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(j)) Then
                    iLine(j) = iLine(j) + 1
                    AsmNo = GLB_RealtimeAutoTuningParameter(i).Assortment
                    No = GLB_RealtimeAutoTuningParameter(i).No
                    ' CDbl of cell text that is not numeric throws. GetTruthValue gets that Double
                    ' and the row's Scale and returns the Integer requested for the parameter.
                    If Cancel = False Then
                        'Dvgによる値の設定時は、effective No方式に従い、all the numberを更新する
                        Dim Val As Integer = GetTruthValue(CDbl(dvgParam_0.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value), GridDataFordvgParam(j, iLine(j) - 1).Scale)
                        ' The value from GridDataFordvgParam is passed as the previous value.
                        CngPmtVal(AsmNo, No, Val, GridDataFordvgParam(j, iLine(j) - 1).Value)
                        ' When the form is no longer visible after CngPmtVal, the method returns
                        ' here. Later rows are not processed, and the StopFlg reset and grid
                        ' re-enable at the end are not reached.
                        If Me.Visible = False Then Exit Sub
                    End If
                    '内部データ更新
                    '→ 非表示から表示時のDvgへの値の反映用
                    GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_user_data(AsmNo, No)

                    'テーブル再表示
                    dvgParam_0.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                End If
            Next
        Next i

        ' The flag and the grid are restored only after every matching row has been processed.
        StopFlg = False
        dvgParam_0.Enabled = True
        If Focus Then
            dvgParam_0.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Update_0, for dvgParam_1 and Kind indexes 2 to 4.
    ''' </summary>
    Private Sub Update_1(Optional ByVal Cancel As Boolean = False, Optional ByVal Focus As Boolean = True)
        If dvgParam_1.RowCount = 0 Then Exit Sub

        Dim AsmNo As Integer
        Dim No As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iLine(UBound(m_DvgKind)) As Integer

        StopFlg = True
        dvgParam_1.Enabled = False

        For i = LBound(m_DvgKind) To UBound(m_DvgKind)
            iLine(i) = 0
        Next i

        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' Each of the three Kinds numbers its rows from 0 on its own and uses its own column
            ' through m_DvgKindColumnNo(j).
            For j = 2 To 4 'Inertia2 - No2,3,4
                If (GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(j)) Then
                    iLine(j) = iLine(j) + 1
                    AsmNo = GLB_RealtimeAutoTuningParameter(i).Assortment
                    No = GLB_RealtimeAutoTuningParameter(i).No
                    If Cancel = False Then
                        'Dvgによる値の設定時は、effective No方式に従い、all the numberを更新する
                        Dim Val As Integer = GetTruthValue(CDbl(dvgParam_1.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value), GridDataFordvgParam(j, iLine(j) - 1).Scale)
                        CngPmtVal(AsmNo, No, Val, GridDataFordvgParam(j, iLine(j) - 1).Value)
                        ' Same early return as in Update_0 when the form is hidden after
                        ' CngPmtVal.
                        If Me.Visible = False Then Exit Sub
                    End If
                    '内部データ更新
                    '→ 非表示から表示時のDvgへの値の反映用
                    GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_user_data(AsmNo, No)

                    'テーブル再表示
                    dvgParam_1.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                End If
            Next
        Next i

        StopFlg = False
        dvgParam_1.Enabled = True
        If Focus Then
            dvgParam_1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Update_0, for dvgParam_2 and Kind indexes 5 to 8.
    ''' </summary>
    Private Sub Update_2(Optional ByVal Cancel As Boolean = False, Optional ByVal Focus As Boolean = True)
        If dvgParam_2.RowCount = 0 Then Exit Sub

        Dim AsmNo As Integer
        Dim No As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iLine(UBound(m_DvgKind)) As Integer

        StopFlg = True
        dvgParam_2.Enabled = False

        For i = LBound(m_DvgKind) To UBound(m_DvgKind)
            iLine(i) = 0
        Next i

        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' Kind index 5 includes the AutoSetting rows that ReDispGadj may highlight. Writing
            ' them back here reloads their cell values from GLB_user_data.
            For j = 5 To 8 'Vibration
                If (GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(j)) Then
                    iLine(j) = iLine(j) + 1
                    AsmNo = GLB_RealtimeAutoTuningParameter(i).Assortment
                    No = GLB_RealtimeAutoTuningParameter(i).No
                    If Cancel = False Then
                        'Dvgによる値の設定時は、effective No方式に従い、all the numberを更新する
                        Dim Val As Integer = GetTruthValue(CDbl(dvgParam_2.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value), GridDataFordvgParam(j, iLine(j) - 1).Scale)
                        CngPmtVal(AsmNo, No, Val, GridDataFordvgParam(j, iLine(j) - 1).Value)
                        If Me.Visible = False Then Exit Sub
                    End If
                    '内部データ更新
                    '→ 非表示から表示時のDvgへの値の反映用
                    GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_user_data(AsmNo, No)

                    'テーブル再表示
                    dvgParam_2.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                End If
            Next
        Next i

        StopFlg = False
        dvgParam_2.Enabled = True
        If Focus Then
            dvgParam_2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Update_0, for dvgParam_3 and the single Kind index 9.
    ''' </summary>
    Private Sub Update_3(Optional ByVal Cancel As Boolean = False, Optional ByVal Focus As Boolean = True)
        If dvgParam_3.RowCount = 0 Then Exit Sub

        Dim AsmNo As Integer
        Dim No As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iLine(UBound(m_DvgKind)) As Integer

        StopFlg = True
        dvgParam_3.Enabled = False

        For i = LBound(m_DvgKind) To UBound(m_DvgKind)
            iLine(i) = 0
        Next i

        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            For j = 9 To 9 'GainTuning
                If (GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(j)) Then
                    iLine(j) = iLine(j) + 1
                    AsmNo = GLB_RealtimeAutoTuningParameter(i).Assortment
                    No = GLB_RealtimeAutoTuningParameter(i).No
                    If Cancel = False Then
                        'Dvgによる値の設定時は、effective No方式に従い、all the numberを更新する
                        Dim Val As Integer = GetTruthValue(CDbl(dvgParam_3.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value), GridDataFordvgParam(j, iLine(j) - 1).Scale)
                        ' As in the other Update methods, CngPmtVal gets the new value and the
                        ' row's previous stored value.
                        CngPmtVal(AsmNo, No, Val, GridDataFordvgParam(j, iLine(j) - 1).Value)
                        If Me.Visible = False Then Exit Sub
                    End If

                    '内部データ更新
                    '→ 非表示から表示時のDvgへの値の反映用
                    GridDataFordvgParam(j, iLine(j) - 1).Value = GLB_user_data(AsmNo, No)

                    'テーブル再表示
                    dvgParam_3.Rows(iLine(j) - 1).Cells(m_DvgKindColumnNo(j)).Value = GetScalingValue(GridDataFordvgParam(j, iLine(j) - 1).Value, GridDataFordvgParam(j, iLine(j) - 1).Scale)
                End If
            Next
        Next i

        StopFlg = False
        dvgParam_3.Enabled = True
        If Focus Then
            dvgParam_3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' F-AutoTuningの設定時のみ参照
    ''' </summary>
    ''' <returns>センタリングの連番の設定項目名（連結）</returns>
    ''' <remarks></remarks>
    Private Function GetFreqAutoName() As String
        ' Only parameters with AutoSetting 1 are joined, in table order.
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder
        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(i).AutoSetting = 1 Then
                sb.Append(GLB_RealtimeAutoTuningParameter(i).DispName)
                ' A separator follows every name, and the last one is trimmed below.
                sb.Append(", ")
            End If
        Next i
        ' The trailing ", " is removed only when the text is longer than the separator. With names
        ' A and B, "A, B, " becomes "A, B". With no AutoSetting parameters the result is empty.
        If sb.Length > 2 Then
            sb.Remove(sb.Length - 2, 2)
        End If
        Return sb.ToString
    End Function
End Class
End Namespace

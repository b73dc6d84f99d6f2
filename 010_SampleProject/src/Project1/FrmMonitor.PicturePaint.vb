' Draws a three-row pin high/low monitor on Picture1. Each row's samples become fixed-width slots
' drawn by MakeGraph between that row's high and low pixel levels. Vertical gridlines are labelled
' in steps of 10 from m_StartPlotNo, and a horizontal baseline is drawn at each row's low level.
' RePlayPaint draws the replay view: it appends the current m_TimeNo sample to each m_SetData
' array and, when the samples overflow the box, right-aligns the newest ones and moves the
' scrollbar to its end. ScrollPaint redraws from the scrollbar position, reading the live
' m_GetData arrays or the replay m_SetData arrays according to RePlayFlg, and StartPaint draws the
' empty grid. All three read shared form fields for the sample arrays, counts, pixel sizes and
' scrollbar state.
Option Strict Off
Option Explicit On

Imports DataGridViewNumericUpDownElements
Namespace Project1
Partial Friend Class FrmMonitor
	Inherits System.Windows.Forms.Form

    '-------------------------
    '計測値描画
    '-------------------------

    '-------------------------
    'モニタ設定
    '-------------------------


    Private Sub RePlayPaint(ByVal picgraph As Graphics)

        ' Returns without drawing when CheckPaintNo reports True; otherwise SetPaintNo runs before
        ' anything is drawn. The method then updates the three rows, draws their traces, and
        ' finally adds the gridlines and baselines.
        If CheckPaintNo() = True Then Exit Sub
        SetPaintNo()

        Dim i As Long

        'モニターの数だけ処理(１度にはかならず３行処理してる)

        Dim m_Data1Width As Integer
        Dim m_Data1BasePointX As Integer
        Dim m_BasePoint As Integer
        Dim m_HeightPoint As Integer

        '**************************
        'どのデータ数が多いかチェック
        '**************************
        Dim MaxCount As Long = 0 'データの最小値
        ' MaxCount is the largest of the three row counts; on a tie the earlier row's count is
        ' taken, which is the same value. It sizes both the visible window and the scroll range.
        If m_Data1Count >= m_Data2Count Then
            If m_Data1Count >= m_Data3Count Then
                MaxCount = m_Data1Count
            Else
                MaxCount = m_Data3Count
            End If
        Else
            If m_Data2Count >= m_Data3Count Then
                MaxCount = m_Data2Count
            Else
                MaxCount = m_Data3Count
            End If
        End If

        '*****************
        '表示しない一番最初の部分を探す
        '*****************
        Dim WidthDataList As Long = 0
        ' WidthDataCount is how many whole slots fit in the box, and WidthDataList is how many of
        ' the oldest samples fall off the left. With Width 600 and m_WidthBasePoint 15, 40 slots
        ' fit; MaxCount 103 hides 63, while MaxCount 30 hides none. m_WidthBasePoint must be
        ' non-zero, or the integer division throws.
        Dim WidthDataCount As Integer = Picture1.Width \ m_WidthBasePoint   '表示可能数
        If MaxCount > WidthDataCount Then
            WidthDataList = MaxCount - WidthDataCount 'ジャマしない数
        Else
            WidthDataList = 0
        End If

        Dim Mod_Data1 As Long '目盛りの最後のピクセル数
        ' Pixels left over at the right after whole slots, for example 610 Mod 15 = 10; the
        ' overflow layout uses them to right-align the slots.
        Mod_Data1 = Picture1.Width Mod m_WidthBasePoint '一番最後の１〜１４ピクセル

        Dim Data1RI As Long
        Dim Data1MO As Long
        ' Splits MaxCount into tens and remainder, for example 103 gives 10 and 3; the overflow
        ' layout uses them to place the last labelled gridline.
        Data1RI = MaxCount \ 10
        Data1MO = MaxCount Mod 10


        picgraph.Clear(m_BackColor)

        Dim j As Integer
        For j = 0 To 2 '一度に3行処理

            'Pin選択処理
            Dim WkPin As DataGridViewRow = dvgPinData.Rows(j)
            Dim k2 As Long
            ' Searches the dropdown list from the end, so the highest index whose PinNo equals
            ' g_GetPin(j) is chosen; when nothing matches, the cell keeps its current value.
            For k2 = GridDataDropDown.Length - 1 To 0 Step -1
                If GridDataDropDown(k2).PinNo = g_GetPin(j) Then
                    WkPin.Cells("dvgCPin").Value = dvgCPin.Items(k2)
                    Exit For
                End If
            Next

            Dim DataOK As Boolean = True
            Select Case j
                Case 0
                    '表示できないデータの可能性あり
                    If GetDummyArrayUbound("m_SetData1") > m_Data1Count - 1 Then
                        DataOK = False
                    ElseIf GetDummyArrayUbound("m_GetData1HighLow") < m_TimeNo Then
                        DataOK = False
                    End If
                    ' After this resize the last index is m_Data1Count - 1, so the slot written
                    ' next holds the newest sample.
                    RedimPreserveDummy("m_SetData1", CInt(m_Data1Count - 1), 0) 'データ数に併せてリサイズ
                    If DataOK Then
                        ' The target is the last index; a count of 0 or 1 both give index 0.
                        Dim TimeWk As Long = IIf(m_Data1Count > 1, m_Data1Count - 1, 0)
                        m_SetData1(TimeWk) = m_GetData1HighLow(m_TimeNo) '上書きデータ
                    End If
                    '■Highは15単位の幅にする
                    m_Data1Width = 0
                    ' Compared with the first visible offset below, so a pin with no visible samples draws nothing.
                    m_Data1BasePointX = m_Data1Count * m_WidthBasePoint
                    ' Row 0 uses a fixed upper level of 30, while rows 1 and 2 take theirs from
                    ' m_HeightData2Point_H and m_HeightData3Point_H; each row's lower level comes
                    ' from its _L field. These pairs are the pixel levels handed to MakeGraph.
                    m_BasePoint = 30
                    m_HeightPoint = m_HeightData1Point_L

                ' Same append-and-resize steps for row 1, against m_SetData2 and
                ' m_GetData2HighLow.
                Case 1
                    '表示できないデータの可能性あり
                    If GetDummyArrayUbound("m_SetData2") > m_Data2Count - 1 Then
                        DataOK = False
                    ElseIf GetDummyArrayUbound("m_GetData2HighLow") < m_TimeNo Then
                        DataOK = False
                    End If
                    RedimPreserveDummy("m_SetData2", CInt(m_Data2Count - 1), 0) 'データ数に併せてリサイズ
                    If DataOK Then
                        Dim TimeWk As Long = IIf(m_Data2Count > 1, m_Data2Count - 1, 0)
                        m_SetData2(TimeWk) = m_GetData2HighLow(m_TimeNo) '上書きデータ
                    End If
                    m_Data1Width = 0
                    m_Data1BasePointX = m_Data2Count * m_WidthBasePoint
                    m_BasePoint = m_HeightData2Point_H
                    m_HeightPoint = m_HeightData2Point_L

                ' Same steps for row 2, against m_SetData3 and m_GetData3HighLow.
                Case 2
                    '表示できないデータの可能性あり
                    If GetDummyArrayUbound("m_SetData3") > m_Data3Count - 1 Then
                        DataOK = False
                    ElseIf GetDummyArrayUbound("m_GetData3HighLow") < m_TimeNo Then
                        DataOK = False
                    End If
                    RedimPreserveDummy("m_SetData3", CInt(m_Data3Count - 1), 0) 'データ数に併せてリサイズ
                    If DataOK Then
                        Dim TimeWk As Long = IIf(m_Data3Count > 1, m_Data3Count - 1, 0)
                        m_SetData3(TimeWk) = m_GetData3HighLow(m_TimeNo) '上書きデータ
                    End If
                    m_Data1Width = 0
                    m_Data1BasePointX = m_Data3Count * m_WidthBasePoint
                    m_BasePoint = m_HeightData3Point_H
                    m_HeightPoint = m_HeightData3Point_L

            End Select

            '******************
            '表示するデータ数のループ
            '******************

            Dim i11 As Long
            ' Pixel offset of the first visible sample, for example 63 hidden samples × 15 = 945.
            i11 = WidthDataList * m_WidthBasePoint

            Dim OldTime As Integer = -1

            ' This pass draws from x = i11 in unshifted offsets. When Picture1.Width < MaxCount *
            ' 15, the Else branch further down clears the surface and redraws the rows
            ' right-aligned, so this pass only stays on screen when every sample fits.
            If m_Data1BasePointX > i11 Then
                '■無条件(前移動)で書く

                'ON書き
                m_Data1BasePointX += m_WidthBasePoint

                ' j2 is the right edge of the slot whose left edge is i11; the two move together
                ' by one slot per iteration.
                Dim j2 As Long = i11 + m_WidthBasePoint
                Dim k11 As Long
                Do
                    ' Turns the slot's left pixel offset into a sample index using a 15-pixel
                    ' step.
                    k11 = i11 \ 15

                    Dim MakeHorL As Integer
                    Dim MakeCount As Integer
                    Select Case j
                        Case 0
                            MakeHorL = m_SetData1(k11).HorL
                            MakeCount = m_SetData1(k11).Count
                        Case 1
                            MakeHorL = m_SetData2(k11).HorL
                            MakeCount = m_SetData2(k11).Count
                        Case 2
                            MakeHorL = m_SetData3(k11).HorL
                            MakeCount = m_SetData3(k11).Count
                    End Select

                    'グループ処理
                    Select Case j
                        Case 0
                            ' The loop body runs at most once. It either consumes the group flag
                            ' or leaves at once, and it consumes it only on the row's final slot.
                            ' With count 5 and a 15-pixel slot, the slot i11 = 60, j2 = 75 gives
                            ' 90 \ 15 = 6 > 5, so that sample's Count becomes 2 and the flag
                            ' clears. The slot before it gives 75 \ 15 = 5, which is not above 5,
                            ' so the flag stays set until the end.
                            Do While m_GroupFlg01 = True
                                If (m_GroupFlg01 = True) Then
                                    '最後の一つ手前の場合は2つ取り出す
                                    If (j2 + m_WidthBasePoint) \ m_WidthBasePoint > m_Data1Count Then
                                        m_SetData1(k11).Count = 2
                                        MakeCount = m_SetData1(k11).Count
                                        m_GroupFlg01 = False
                                    Else
                                        Exit Do
                                    End If
                                End If
                            Loop
                        Case 1
                            ' Same single-pass group handling for row 1 with m_GroupFlg02.
                            Do While m_GroupFlg02 = True
                                If (m_GroupFlg02 = True) Then
                                    '最後の一つ手前の場合は2つ取り出す
                                    If (j2 + m_WidthBasePoint) \ m_WidthBasePoint > m_Data2Count Then
                                        m_SetData2(k11).Count = 2
                                        MakeCount = m_SetData2(k11).Count
                                        m_GroupFlg02 = False
                                    Else
                                        Exit Do
                                    End If
                                End If
                            Loop
                        Case 2
                            ' Same single-pass group handling for row 2 with m_GroupFlg03.
                            Do While m_GroupFlg03 = True
                                If (m_GroupFlg03 = True) Then
                                    '最後の一つ手前の場合は2つ取り出す
                                    If (j2 + m_WidthBasePoint) \ m_WidthBasePoint > m_Data3Count Then
                                        m_SetData3(k11).Count = 2
                                        MakeCount = m_SetData3(k11).Count
                                        m_GroupFlg03 = False
                                    Else
                                        Exit Do
                                    End If
                                End If
                            Loop
                    End Select

                    ' A level of -1 marks a sample with no level. It is filled from the live entry
                    ' at m_TimeNo + 1, provided that index is at most the live array's upper bound
                    ' minus 1. The value is written back into both the live entry at m_TimeNo and
                    ' the set array, so later repaints see it too.
                    If MakeHorL = -1 Then
                        Select Case j
                            Case 0
                                If m_TimeNo + 1 <= GetDummyArrayUbound("m_GetData1HighLow") - 1 Then
                                    MakeHorL = m_GetData1HighLow(m_TimeNo + 1).HorL '上書きデータ
                                    m_GetData1HighLow(m_TimeNo).HorL = m_GetData1HighLow(m_TimeNo + 1).HorL '上書きデータ
                                    m_SetData1(k11).HorL = m_GetData1HighLow(m_TimeNo + 1).HorL
                                End If
                            Case 1
                                If m_TimeNo + 1 <= GetDummyArrayUbound("m_GetData2HighLow") - 1 Then
                                    MakeHorL = m_GetData2HighLow(m_TimeNo + 1).HorL
                                    m_GetData2HighLow(m_TimeNo).HorL = m_GetData2HighLow(m_TimeNo + 1).HorL
                                    m_SetData2(k11).HorL = m_GetData2HighLow(m_TimeNo + 1).HorL
                                End If
                            Case 2
                                If m_TimeNo + 1 <= GetDummyArrayUbound("m_GetData3HighLow") - 1 Then
                                    MakeHorL = m_GetData3HighLow(m_TimeNo + 1).HorL
                                    m_GetData3HighLow(m_TimeNo).HorL = m_GetData3HighLow(m_TimeNo + 1).HorL
                                    m_SetData3(k11).HorL = m_GetData3HighLow(m_TimeNo + 1).HorL
                                End If
                        End Select

                    End If
                    ' Any positive level is clamped to 1, while 0 and -1 pass through unchanged,
                    ' so MakeGraph receives at most three distinct levels.
                    If MakeHorL >= 1 Then
                        MakeHorL = 1
                    End If

                    ' Draws the slot from i11 to j2 between this row's levels; OldTime and the row
                    ' index j travel with it.
                    MakeGraph(picgraph, MakeHorL, MakeCount, i11, j2, m_BasePoint, m_HeightPoint, OldTime, j)

                    i11 = j2
                    j2 += m_WidthBasePoint

                    ' The loop stops once the next right edge passes the row's count. With count
                    ' 3, slots 0–15, 15–30 and 30–45 are drawn; then j2 = 60 gives 4 > 3 and the
                    ' loop exits.
                    Select Case j
                        Case 0
                            If j2 \ m_WidthBasePoint > m_Data1Count Then Exit Do
                        Case 1
                            If j2 \ m_WidthBasePoint > m_Data2Count Then Exit Do
                        Case 2
                            If j2 \ m_WidthBasePoint > m_Data3Count Then Exit Do
                    End Select
                Loop
            End If
        Next

        ' Pass 0 draws the gridlines and, on overflow, the right-aligned traces; pass 1 draws the
        ' baselines last, so they sit on top.
        For w As Integer = 0 To 1
            Select Case w
                Case 0
                    ' Everything fits. With LargeChange one larger than the range, the thumb fills
                    ' the track and the value stays at 0.
                    If Picture1.Width >= MaxCount * 15 Then
                        scbPicture1.Maximum = Picture1.Width
                        scbPicture1.Minimum = 0
                        scbPicture1.Value = 0
                        scbPicture1.LargeChange = Picture1.Width + 1

                        ' The first gridline is at m_WidthBasePoint, labelled m_StartPlotNo. Each
                        ' later one is m_WidthUpPoint further right, with a label 10 higher, and
                        ' the loop stops before a line would reach the box width.
                        m_Data1Width = m_WidthBasePoint
                        m_Data1BasePointX = m_WidthBasePoint
                        m_BasePoint = Picture1.Height
                        m_HeightPoint = 0
                        VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                        picgraph.DrawString(m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)

                        i = 1
                        Do While True
                            m_Data1Width += m_WidthUpPoint
                            m_Data1BasePointX = m_Data1BasePointX + m_WidthUpPoint

                            If m_Data1Width >= Picture1.Width Then Exit Do
                            VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                            picgraph.DrawString(i * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)
                            i = i + 1
                        Loop
                        '表示データ数が表示可能数を超える
                    Else
                        '○スクロールバーの更新

                        'ギャラリーに表示可能な目盛り数 ' - 1 と 1は描画されない部分がでないようにしながら、一つ戻して多く描画し目盛りが見切れないようにしている
                        scbPicture1.Maximum = MaxCount * 15
                        scbPicture1.Minimum = 1
                        scbPicture1.Value = MaxCount * 15 - Picture1.Width + 1
                        scbPicture1.LargeChange = Picture1.Width
                        '*****************
                        '表示しない一番最初の部分を探す
                        '*****************
                        Mod_Data1 = Picture1.Width Mod m_WidthBasePoint '一番最後の１〜１４ピクセル

                        Data1RI = MaxCount \ 10
                        Data1MO = MaxCount Mod 10

                        ' Clears the first pass's unshifted traces before the right-aligned
                        ' redraw.
                        picgraph.Clear(m_BackColor)
                        ' Places the gridline for the last multiple-of-10 sample by stepping back
                        ' Data1MO slots from the aligned right edge. With Width 610, Mod 10 and
                        ' MaxCount 103, x = 610 - 10 - 45 = 555, labelled 100 + m_StartPlotNo.
                        m_Data1Width = Picture1.Width - Mod_Data1 - Data1MO * 15
                        m_Data1BasePointX = Picture1.Width - Mod_Data1 - Data1MO * 15
                        m_BasePoint = Picture1.Height '計測値からピクセル数に変換するための基準値
                        m_HeightPoint = 0
                        VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                        picgraph.DrawString(Data1RI * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)
                        ' Walks left one gridline per step, lowering the label by 10. With
                        ' WidthDataList 63 the labels are 90, 80, 70 and 60, stopping once i
                        ' reaches 63 \ 10 = 6. Because the test comes after the body, at least one
                        ' line beyond the first is always drawn.
                        i = Data1RI
                        Do
                            i = i - 1
                            m_Data1Width -= m_WidthUpPoint
                            m_Data1BasePointX = m_Data1BasePointX - m_WidthUpPoint
                            VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                            picgraph.DrawString(i * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)
                        Loop While i > WidthDataList \ 10

                        '一番最後
                        Dim WorkData() As GridHighLow
                        ' Redraws each row right-aligned from the newest sample backwards, using
                        ' the same row levels as the first pass.
                        For z As Integer = 0 To 2
                            Select Case z
                                Case 0
                                    ' WorkData matches the set array's length, but only entries
                                    ' from WidthDataList onwards are copied; earlier entries keep
                                    ' default values.
                                    ReDim WorkData(GetDummyArrayLength("m_SetData1") - 1)
                                    For p As Long = WidthDataList To GetDummyArrayLength("m_SetData1") - 1
                                        WorkData(p) = m_SetData1(p)
                                    Next
                                    m_Data1Width = 0
                                    m_Data1BasePointX = m_Data1Count * m_WidthBasePoint
                                    m_BasePoint = 30
                                    m_HeightPoint = m_HeightData1Point_L
                                Case 1
                                    ReDim WorkData(GetDummyArrayLength("m_SetData2") - 1)
                                    For p As Long = WidthDataList To GetDummyArrayLength("m_SetData2") - 1
                                        WorkData(p) = m_SetData2(p)
                                    Next
                                    m_Data1Width = 0
                                    m_Data1BasePointX = m_Data2Count * m_WidthBasePoint
                                    m_BasePoint = m_HeightData2Point_H
                                    m_HeightPoint = m_HeightData2Point_L

                                Case 2
                                    ReDim WorkData(GetDummyArrayLength("m_SetData3") - 1)
                                    For p As Long = WidthDataList To GetDummyArrayLength("m_SetData3") - 1
                                        WorkData(p) = m_SetData3(p)
                                    Next
                                    m_Data1Width = 0
                                    m_Data1BasePointX = m_Data3Count * m_WidthBasePoint
                                    m_BasePoint = m_HeightData3Point_H
                                    m_HeightPoint = m_HeightData3Point_L

                            End Select

                            Dim OldTime As Integer = -1

                            ' Rows with a count of zero are skipped.
                            If m_Data1BasePointX > 0 Then
                                Dim PaintIndex As Long = 0
                                ' t runs from MaxCount*15 down to the first visible sample, and
                                ' PaintIndex counts slots from the right. The first value of t
                                ' points one past the last sample index, so when the row array is
                                ' no longer than MaxCount that rightmost slot takes the -1 / 0
                                ' branch.
                                For t As Long = MaxCount * 15 To WidthDataList * 15 Step -15

                                    Dim HorL As Integer
                                    Dim SetCount As Integer

                                    If t \ 15 < WorkData.Length Then
                                        HorL = WorkData(t \ 15).HorL
                                        SetCount = WorkData(t \ 15).Count
                                        ' OldTime is the level of the sample just before this one,
                                        ' handed to MakeGraph along with the slot.
                                        OldTime = WorkData((t - 15) \ 15).HorL
                                    Else
                                        HorL = -1
                                        SetCount = 0
                                    End If

                                    ' Slots are right-aligned inside the leftover pixels. With
                                    ' Width 610 and Mod_Data1 10, PaintIndex 0 spans 585–600 and
                                    ' PaintIndex 1 spans 570–585.
                                    Dim BasePointX1 As Long = Picture1.Width - Mod_Data1 - PaintIndex * 15  'モニター右から始まる最後の一番アドレス
                                    Dim m_BasePointX As Long = BasePointX1 - 15 '左縦線座標


                                    If HorL >= 1 Then HorL = 1
                                    MakeGraph(picgraph, HorL, SetCount, m_BasePointX, BasePointX1, m_BasePoint, m_HeightPoint, OldTime, z)
                                    PaintIndex = PaintIndex + 1
                                Next
                            End If
                        Next
                    End If

                ' Baselines run from x 0 at each row's low level, in row order 1, 2, 3.
                Case 1
                    '●横線描画

                    m_Data1Width = 0
                    m_Data1BasePointX = Picture1.Width
                    m_BasePoint = m_HeightData1Point_L
                    m_HeightPoint = m_HeightData1Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)

                    m_BasePoint = m_HeightData2Point_L
                    m_HeightPoint = m_HeightData2Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)

                    m_BasePoint = m_HeightData3Point_L
                    m_HeightPoint = m_HeightData3Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Draws the empty monitor: the scrollbar is set so nothing can scroll, gridlines run from the
    ''' left, the three baselines are drawn, and column 1 of the first three grid rows is set to 0.
    ''' No sample data is read.
    ''' </summary>
    Private Sub StartPaint(ByVal picgraph As Graphics)

        picgraph.Clear(m_BackColor)

        Dim m_Data1Width As Integer
        Dim m_Data1BasePointX As Integer
        Dim m_BasePoint As Integer
        Dim m_HeightPoint As Integer
        Dim i As Long

        For k As Integer = 0 To 1
            Select Case k

                ' Same left-anchored gridline layout RePlayPaint uses when every sample fits.
                Case 0 '最初の部分の描画求めるために1回目のループ(モニターに表示する数を超えない場合)
                    scbPicture1.Maximum = Picture1.Width
                    scbPicture1.Minimum = 0
                    scbPicture1.Value = 0
                    scbPicture1.LargeChange = Picture1.Width + 1

                    m_Data1Width = m_WidthBasePoint
                    m_Data1BasePointX = m_WidthBasePoint
                    m_BasePoint = Picture1.Height
                    m_HeightPoint = 0
                    VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                    picgraph.DrawString(m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)

                    i = 1
                    Do While True
                        m_Data1Width += m_WidthUpPoint
                        m_Data1BasePointX = m_Data1BasePointX + m_WidthUpPoint

                        If m_Data1Width >= Picture1.Width Then Exit Do

                        VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                        picgraph.DrawString(i * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)
                        i = i + 1
                    Loop

                ' Baselines at each row's low level, drawn after the gridlines.
                Case 1 '横線
                    m_Data1Width = 0
                    m_Data1BasePointX = Picture1.Width
                    m_BasePoint = m_HeightData1Point_L
                    m_HeightPoint = m_HeightData1Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)

                    m_BasePoint = m_HeightData2Point_L
                    m_HeightPoint = m_HeightData2Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)

                    m_BasePoint = m_HeightData3Point_L
                    m_HeightPoint = m_HeightData3Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)
            End Select
        Next
        ' Zeroes column 1 of each of the three pin rows, so the grid matches the empty display.
        dvgPinData.Rows(0).Cells(1).Value = 0
        dvgPinData.Rows(1).Cells(1).Value = 0
        dvgPinData.Rows(2).Cells(1).Value = 0

    End Sub

    ''' <summary>
    ''' Redraws the monitor for the current scrollbar value. It places gridlines relative to the
    ''' scroll offset and then draws every row from the first sample at that offset onwards.
    ''' </summary>
    Private Sub ScrollPaint(ByVal picgraph As Graphics)
        '-----------------------------
        '最終数の取得必要
        '-----------------------------

        '************************************
        'どのデータ数が多いかチェック
        '************************************
        Dim MaxCount As Long = 0 'データの最小値
        ' When RePlayFlg is False the extent comes from the live m_GetData array lengths;
        ' otherwise it comes from the replay row counts.
        If RePlayFlg = False Then
            If GetDummyArrayLength("m_GetData1HighLow") >= GetDummyArrayLength("m_GetData2HighLow") Then
                If GetDummyArrayLength("m_GetData1HighLow") >= GetDummyArrayLength("m_GetData3HighLow") Then
                    MaxCount = GetDummyArrayLength("m_GetData1HighLow")
                Else
                    MaxCount = GetDummyArrayLength("m_GetData3HighLow")
                End If
            Else
                If GetDummyArrayLength("m_GetData2HighLow") >= GetDummyArrayLength("m_GetData3HighLow") Then
                    MaxCount = GetDummyArrayLength("m_GetData2HighLow")
                Else
                    MaxCount = GetDummyArrayLength("m_GetData3HighLow")
                End If
            End If
        Else
            If m_Data1Count >= m_Data2Count Then
                If m_Data1Count >= m_Data3Count Then
                    MaxCount = m_Data1Count
                Else
                    MaxCount = m_Data3Count
                End If
            Else
                If m_Data2Count >= m_Data3Count Then
                    MaxCount = m_Data2Count
                Else
                    MaxCount = m_Data3Count
                End If
            End If
        End If

        Dim m_Data1Width As Integer
        Dim m_Data1BasePointX As Integer
        Dim m_BasePoint As Integer
        Dim m_HeightPoint As Integer

        Dim TimeNo As Long

        Dim j2 As Long
        Dim i11 As Long
        Dim i3 As Long
        Dim e22 As Long
        Dim WorkData() As GridHighLow

        Dim Mod_Data1 As Long '目盛りの最後のピクセル数
        Mod_Data1 = Picture1.Width Mod m_WidthBasePoint '一番最後の１〜１４ピクセル

        Dim Data1RI As Long
        Dim Data1MO As Long
        Data1RI = MaxCount \ 10
        Data1MO = MaxCount Mod 10

        '新しい場所へスクロール
        picgraph.Clear(m_BackColor)

        For k As Integer = 0 To 1
            Select Case k
                Case 0 '最初の部分の描画求めるために1回目のループ(モニターに表示する数を超えない場合)
                    '中部分からの表示なので目盛りは大幅にあとから入れる
                    Dim TestNo As Long = scbPicture1.Value \ m_WidthBasePoint \ m_MaxPointCount
                    ' TestNo is the number of whole m_MaxPointCount groups of slots scrolled past,
                    ' and m_Data1Width is the pixel offset within the current group. With Value
                    ' 200, a 15-pixel slot and m_MaxPointCount 10, Value \ 15 = 13, so TestNo = 1
                    ' and the offset is 3 × 15 = 45.
                    m_Data1Width = ((scbPicture1.Value \ m_WidthBasePoint) Mod m_MaxPointCount) * m_WidthBasePoint
                    ' An offset of 0 means a group starts exactly at the left edge. At the very
                    ' start (TestNo 0), the first gridline is pushed to m_WidthBasePoint and the
                    ' first slot is set to end there. Further in, the first slot starts at 0, and
                    ' in both cases the first label is TestNo × 10.
                    If m_Data1Width = 0 Then
                        If TestNo = 0 Then
                            m_Data1Width += m_WidthBasePoint
                            i11 = m_Data1Width
                            j2 = i11 - 15
                        Else
                            j2 = 0
                            i11 = j2 + 15
                        End If
                        TimeNo = TestNo
                    Else
                        j2 = 0
                        i11 = j2 + 15
                        ' Otherwise the first gridline is drawn at the distance to the next group
                        ' boundary, with the label one group higher. In the example above it sits
                        ' at m_WidthUpPoint - 45, labelled 20 + m_StartPlotNo.
                        m_Data1Width = m_WidthUpPoint - m_Data1Width
                        TimeNo = TestNo + 1
                    End If
                    m_Data1BasePointX = m_Data1Width
                    m_BasePoint = Picture1.Height '計測値からピクセル数に変換するための基準値
                    m_HeightPoint = 0
                    VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                    picgraph.DrawString(TimeNo * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)
                    Do
                        m_Data1Width += m_WidthUpPoint
                        m_Data1BasePointX = m_Data1BasePointX + m_WidthUpPoint
                        If m_Data1Width >= Picture1.Width Then Exit Do
                        VerticalLinePaint(picgraph, m_HeightPoint, m_Data1Width)
                        TimeNo = TimeNo + 1
                        picgraph.DrawString(TimeNo * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, m_Data1Width + 2, 0)
                    Loop
                    '次のモニターの設定を取得

                    '一番最後
                    ReDim WorkData(0)
                    WorkData(0).HorL = -1
                    ' Saves the first slot's edges, so each of the three rows restarts at the same
                    ' x.
                    i3 = j2
                    e22 = i11
                    Dim WidthDataList As Long
                    For z As Integer = 0 To 2
                        j2 = i3
                        i11 = e22
                        Select Case z
                            Case 0
                                ' Copies the whole source array for the row: the live array when
                                ' RePlayFlg is False, otherwise the replay array.
                                If RePlayFlg = False Then
                                    ReDim WorkData(GetDummyArrayLength("m_GetData1HighLow") - 1)
                                    For y As Long = 0 To GetDummyArrayLength("m_GetData1HighLow") - 1
                                        WorkData(y) = m_GetData1HighLow(y)
                                    Next
                                Else
                                    ReDim WorkData(GetDummyArrayLength("m_SetData1") - 1)
                                    For y As Long = 0 To GetDummyArrayLength("m_SetData1") - 1
                                        WorkData(y) = m_SetData1(y)
                                    Next
                                End If
                                m_Data1Width = 0
                                ' The draw gate below uses the replay counts m_Data1Count to
                                ' m_Data3Count in both modes.
                                m_Data1BasePointX = m_Data1Count * m_WidthBasePoint
                                m_BasePoint = 30
                                m_HeightPoint = m_HeightData1Point_L
                            Case 1
                                If RePlayFlg = False Then
                                    ReDim WorkData(GetDummyArrayLength("m_GetData2HighLow") - 1)
                                    For y As Long = 0 To GetDummyArrayLength("m_GetData2HighLow") - 1
                                        WorkData(y) = m_GetData2HighLow(y)
                                    Next
                                Else
                                    ReDim WorkData(GetDummyArrayLength("m_SetData2") - 1)
                                    For y As Long = 0 To GetDummyArrayLength("m_SetData2") - 1
                                        WorkData(y) = m_SetData2(y)
                                    Next
                                End If
                                m_Data1Width = 0
                                m_Data1BasePointX = m_Data2Count * m_WidthBasePoint
                                m_BasePoint = m_HeightData2Point_H
                                m_HeightPoint = m_HeightData2Point_L

                            Case 2
                                If RePlayFlg = False Then
                                    ReDim WorkData(GetDummyArrayLength("m_GetData3HighLow") - 1)
                                    For y As Long = 0 To GetDummyArrayLength("m_GetData3HighLow") - 1
                                        WorkData(y) = m_GetData3HighLow(y)
                                    Next
                                Else
                                    ReDim WorkData(GetDummyArrayLength("m_SetData3") - 1)
                                    For y As Long = 0 To GetDummyArrayLength("m_SetData3") - 1
                                        WorkData(y) = m_SetData3(y)
                                    Next
                                End If
                                m_Data1Width = 0
                                m_Data1BasePointX = m_Data3Count * m_WidthBasePoint
                                m_BasePoint = m_HeightData3Point_H
                                m_HeightPoint = m_HeightData3Point_L

                        End Select

                        Dim OldTime As Integer = -1

                        If m_Data1BasePointX > 0 Then
                            ' Rounds the scroll value down to a whole slot, giving the pixel
                            ' offset of the first sample to draw. With Value 200 this is 195, so
                            ' sample 13 lands in the first slot.
                            WidthDataList = (scbPicture1.Value \ m_WidthBasePoint) * m_WidthBasePoint
                            For t As Long = WidthDataList To m_WidthBasePoint * MaxCount Step m_WidthBasePoint

                                Dim HorL As Integer
                                Dim SetCount As Integer
                                If t \ 15 < WorkData.Length Then
                                    HorL = WorkData(t \ 15).HorL
                                    SetCount = WorkData(t \ 15).Count
                                    ' The very first sample has no predecessor, so OldTime is -1;
                                    ' otherwise it takes the previous sample's level.
                                    If t = 0 Then
                                        OldTime = -1
                                    Else
                                        OldTime = WorkData((t - m_WidthBasePoint) \ m_WidthBasePoint).HorL
                                    End If
                                Else
                                    HorL = -1
                                    SetCount = 0
                                End If

                                If HorL >= 1 Then HorL = 1
                                ' Draws the slot, then moves one slot right. The loop runs through
                                ' MaxCount even past the box width, leaving clipping to the
                                ' drawing surface.
                                MakeGraph(picgraph, HorL, SetCount, j2, i11, m_BasePoint, m_HeightPoint, OldTime, z)
                                j2 = i11
                                i11 = i11 + m_WidthBasePoint
                            Next
                        End If
                    Next

                ' Baselines at each row's low level, drawn after the traces.
                Case 1 '横線
                    m_Data1Width = 0
                    m_Data1BasePointX = Picture1.Width
                    m_BasePoint = m_HeightData1Point_L
                    m_HeightPoint = m_HeightData1Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)

                    m_BasePoint = m_HeightData2Point_L
                    m_HeightPoint = m_HeightData2Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)

                    m_BasePoint = m_HeightData3Point_L
                    m_HeightPoint = m_HeightData3Point_L
                    SideLinePaint(picgraph, m_Data1Width, m_BasePoint)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Stops tmrRefresh before painting, forwards the event's Graphics to SubPicture1_Paint, and
    ''' clears fDelayMon afterwards.
    ''' </summary>
    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        tmrRefresh.Enabled = False
        SubPicture1_Paint(sender, e.Graphics)
        fDelayMon = False
    End Sub
End Class
End Namespace

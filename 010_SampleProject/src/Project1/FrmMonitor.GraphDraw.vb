' Draws a three-channel high/low waveform into the picture box's Graphics and keeps the
' per-channel history that later repaints and output use. SubPicture1_Paint uses form flags to
' pick one action per paint: a full redraw, a scroll repaint, a replay of stored data, a snapshot
' replay when the mode caption shows a stop state, or a live pass. A live pass reads each selected
' pin's level from a bit of the GLB_Amplifier bytes, draws it as the newest cell and appends it to
' m_GetData1HighLow to m_GetData3HighLow. It then draws the scale, right-aligning everything when
' history is wider than the picture, and copies new entries to the _ForPut arrays. MakeGraph draws
' a single cell, and IsPinSelect tells whether any dvgPinData row (row j is channel j) has a pin
' chosen.
Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "Pictureデータグラフ関数"
    ''' <summary>
    ''' Called with the Graphics to paint on. LoadFlg, ListSetFlg, ScrollFlg, RePlayFlg, fSaisei and
    ''' m_ResetFlg choose what happens, and the branch that handles a one-shot request clears its
    ''' flag so the next paint does not repeat it.
    ''' </summary>
    Private Sub SubPicture1_Paint(ByVal sender As Object, ByVal picgraph As Graphics)
        'データのセットが無いときは描画しない
        If Not LoadFlg Then
            Exit Sub
        End If

        'スケール表示設定
        Dim i As Long                                   ' X軸の目盛の数
        Dim num As Integer                              ' ループカウント
        Dim StartWidthPos As Integer                    ' ラインスタート位置
        Dim w_StartWidthPos As Integer                  ' ラインスタート位置
        Dim w_StartHeightPos As Integer                 ' ラインスタート位置
        Dim w_HeightPos As Integer                      ' ラインの高さ
        ' Level for the current cell: 0 low, 1 high, or -1 for a stored entry with no level.
        ' Values above 1 are clamped to 1 before drawing.
        Dim w_HighLow As Integer
        ' Cell flag passed to MakeGraph; a value above 1 makes it fill the cell between the
        ' channel's high and low lines.
        Dim w_Count As Integer

        '新規データ受信時の描画処理

        '波形描画スケール計算処理を1度の処理の中で2度動作させないためのロック処理

        If ListSetFlg Then
            '一覧変更時
            Call StartPaint(picgraph)
            ListSetFlg = False
        ElseIf ScrollFlg Then
            '新規描画
            Call ScrollPaint(picgraph)
            ScrollFlg = False
            RePlayFlg = False
        Else
            ' While fSaisei is set, the routine replays stored data and returns before the
            ' stop-caption check. It does so when the stop button is enabled with TimePlace at
            ' Left or Right, or when the play button is not checked.
            If fSaisei Then
                '途中停止中は転送再
                If Me.TcmdStop.Enabled AndAlso (TimePlace = ePlace.Left Or TimePlace = ePlace.Right) Then
                    RePlayPaint(picgraph)
                    RePlayFlg = False
                    Exit Sub
                End If
                If Not Me.TcmdPlay.Checked Then
                    RePlayPaint(picgraph)
                    RePlayFlg = False
                    Exit Sub
                End If
            End If

            ' fSaisei is forced True around the RePlayPaint call below and must be put back
            ' afterwards, so its current value is kept here.
            Dim reValF As Boolean = fSaisei

            ' When the mode button shows either stop caption, the recorded history is copied into
            ' the m_SetData arrays and replayed instead of sampling. The counts become upper bound
            ' + 1, the number of entries, while m_TimeNo takes the upper bound itself. For
            ' example, an upper bound of 9 gives counts of 10 and m_TimeNo 9.
            If TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString() Or TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString() Then
                '停止中は再描画
                '初期データセット
                RedimDummy("m_SetData1", GetDummyArrayUbound("m_GetData1HighLow"), 0, False)
                ' Time, HorL and Count are copied field by field. m_SetData1 was just resized from
                ' the same upper bound, so the indices line up.
                For num = LBound(m_GetData1HighLow) To GetDummyArrayUbound("m_GetData1HighLow")
                    m_SetData1(num).Time = m_GetData1HighLow(num).Time
                    m_SetData1(num).HorL = m_GetData1HighLow(num).HorL
                    m_SetData1(num).Count = m_GetData1HighLow(num).Count
                Next
                RedimDummy("m_SetData2", GetDummyArrayUbound("m_GetData2HighLow"), 0, False)
                For num = LBound(m_GetData2HighLow) To GetDummyArrayUbound("m_GetData2HighLow")
                    m_SetData2(num).Time = m_GetData2HighLow(num).Time
                    m_SetData2(num).HorL = m_GetData2HighLow(num).HorL
                    m_SetData2(num).Count = m_GetData2HighLow(num).Count
                Next
                RedimDummy("m_SetData3", GetDummyArrayUbound("m_GetData3HighLow"), 0, False)
                For num = LBound(m_GetData3HighLow) To GetDummyArrayUbound("m_GetData3HighLow")
                    m_SetData3(num).Time = m_GetData3HighLow(num).Time
                    m_SetData3(num).HorL = m_GetData3HighLow(num).HorL
                    m_SetData3(num).Count = m_GetData3HighLow(num).Count
                Next
                m_TimeNo = GetDummyArrayUbound("m_GetData1HighLow")
                m_Data1Count = GetDummyArrayUbound("m_GetData1HighLow") + 1
                m_Data2Count = GetDummyArrayUbound("m_GetData2HighLow") + 1
                m_Data3Count = GetDummyArrayUbound("m_GetData3HighLow") + 1

                ' RePlayPaint runs with fSaisei True and the saved value is restored right after,
                ' so the snapshot replay does not switch the form into replay mode.
                fSaisei = True
                Call RePlayPaint(picgraph)
                fSaisei = reValF

                RePlayFlg = False
            ElseIf RePlayFlg Then
                '再表示
                Call RePlayPaint(picgraph)
                RePlayFlg = False
            ElseIf Not fSaisei Then
                '再表示ではなく途中停止もでない

                If CheckPaintNo() = False Then
                    '描画中でない

                    Call SetPaintNo()

                    Dim MyRand As New Random

                    ' One pass per channel. Channel j is row j of dvgPinData and uses
                    ' m_GetData(j+1)HighLow, m_Data(j+1)Count and its own height band.
                    For j As Integer = 0 To 2
                        Dim BasePosition As Integer   'ベース線の始点座標
                        Dim UpPosition As Integer     'ベース線の終点座標
                        Dim HighPosition As Integer
                        Dim LowerPosition As Integer
                        Dim StartPosition As Long
                        Dim NextPosition As Long
                        Dim PreviousHighLow As Integer
                        Dim HighLowMaxNo As Long
                        Dim GridMaxNo As Integer

                        Select Case j
                            Case 0
                                BasePosition = 0
                                UpPosition = m_Data1Count * m_WidthBasePoint
                                HighPosition = m_HeightData1Point_L - 8
                                LowerPosition = m_HeightData1Point_L
                            Case 1
                                BasePosition = 0
                                UpPosition = m_Data2Count * m_WidthBasePoint
                                HighPosition = m_HeightData2Point_H
                                LowerPosition = m_HeightData2Point_L
                            Case 2
                                BasePosition = 0
                                UpPosition = m_Data3Count * m_WidthBasePoint
                                HighPosition = m_HeightData3Point_H
                                LowerPosition = m_HeightData3Point_L
                        End Select

                        StartPosition = 0
                        PreviousHighLow = -1

                        ' A channel with a zero count is skipped. Otherwise the end is pushed one
                        ' cell further, so the loop visits count + 1 cells and the last one holds
                        ' the new sample. For example, count 3 with m_WidthBasePoint 10 gives
                        ' UpPosition 40 and NextPosition 10, 20, 30, 40, which are cell indices 0
                        ' to 3.
                        If UpPosition <= 0 Then
                            GoTo Continue_X
                        Else
                            UpPosition = UpPosition + m_WidthBasePoint
                            For NextPosition = m_WidthBasePoint To UpPosition Step m_WidthBasePoint
                                Dim wString As String
                                Dim wFlg As Boolean
                                wFlg = False
                                ' An empty grid ends the whole paint, not just this channel, so
                                ' the later channels and the scale are not drawn.
                                If dvgPinData.RowCount = 0 Then
                                    Exit Sub
                                End If

                                wString = ""
                                ' With m_ResetFlg set, every cell is read from the live pin in
                                ' column 0 of the grid row. Otherwise a cell already in history
                                ' reuses its stored level and count. The live pin is read only
                                ' when history is empty (first entry HorL -1) or the cell lies
                                ' past the end. This routine sets m_ResetFlg True after each live
                                ' pass, so only a pass run while it is False reuses history.
                                If m_ResetFlg Then
                                    wString = dvgPinData.Rows(j).Cells(0).Value
                                    wString = GetHighLowPinNo(wString)
                                Else
                                    Select Case j
                                        Case 0
                                            If m_GetData1HighLow(0).HorL = -1 Then
                                                wString = dvgPinData.Rows(j).Cells(0).Value
                                                wString = GetHighLowPinNo(wString)
                                                Exit Select
                                            End If
                                            ' StartPosition \ m_WidthBasePoint is the cell index.
                                            ' For example, StartPosition 30 with a cell width of
                                            ' 10 is index 3, which is reused only while the array
                                            ' length minus one is at least 3.
                                            If GetDummyArrayLength("m_GetData1HighLow") - 1 >= StartPosition \ m_WidthBasePoint Then
                                                w_HighLow = m_GetData1HighLow(StartPosition \ m_WidthBasePoint).HorL
                                                w_Count = m_GetData1HighLow(StartPosition \ m_WidthBasePoint).Count
                                                wFlg = True

                                            Else
                                                wString = dvgPinData.Rows(j).Cells(0).Value
                                                wString = GetHighLowPinNo(wString)
                                            End If
                                        Case 1
                                            If m_GetData2HighLow(0).HorL = -1 Then
                                                wString = dvgPinData.Rows(j).Cells(0).Value
                                                wString = GetHighLowPinNo(wString)
                                                Exit Select
                                            End If
                                            If GetDummyArrayLength("m_GetData2HighLow") - 1 >= StartPosition \ m_WidthBasePoint Then
                                                w_HighLow = m_GetData2HighLow(StartPosition \ m_WidthBasePoint).HorL
                                                w_Count = m_GetData2HighLow(StartPosition \ m_WidthBasePoint).Count
                                                wFlg = True
                                            Else
                                                wString = dvgPinData.Rows(j).Cells(0).Value
                                                wString = GetHighLowPinNo(wString)
                                            End If
                                        Case 2
                                            If m_GetData3HighLow(0).HorL = -1 Then
                                                wString = dvgPinData.Rows(j).Cells(0).Value
                                                wString = GetHighLowPinNo(wString)
                                                Exit Select
                                            End If
                                            If GetDummyArrayLength("m_GetData3HighLow") - 1 >= StartPosition \ m_WidthBasePoint Then
                                                w_HighLow = m_GetData3HighLow(StartPosition \ m_WidthBasePoint).HorL
                                                w_Count = m_GetData3HighLow(StartPosition \ m_WidthBasePoint).Count
                                                wFlg = True
                                            Else
                                                wString = dvgPinData.Rows(j).Cells(0).Value
                                                wString = GetHighLowPinNo(wString)
                                            End If
                                    End Select
                                End If

                                ' Live pin read. The pin number is stored in g_GetPin(j), and its
                                ' level is then taken from one bit of the amplifier bytes 26 to
                                ' 32.
                                If Not wFlg Then
                                    g_GetPin(j) = CLng(wString)

                                    Dim Answer As String = ""
                                    Dim wB As Long = 0

                                    ' Pins 1 to 8 read byte 26, pins 9 to 16 byte 27, and so on up
                                    ' to pins 49 to 56 in byte 32. A multiple of 8 belongs to the
                                    ' group below it, hence the Mod 8 tests. Pins 57 and above
                                    ' leave wB at 0 and read as low. For example, pin 10 gives 10
                                    ' \ 8 = 1 and 10 Mod 8 = 2, so it reads byte 27.
                                    Select Case CLng(wString) \ 8
                                        Case 0
                                            wB = GLB_Amplifier(26).Value
                                        Case 1
                                            If CDbl(wString) Mod 8 > 0 Then
                                                wB = GLB_Amplifier(27).Value
                                            Else
                                                wB = GLB_Amplifier(26).Value
                                            End If
                                        Case 2
                                            If CDbl(wString) Mod 8 > 0 Then
                                                wB = GLB_Amplifier(28).Value
                                            Else
                                                wB = GLB_Amplifier(27).Value
                                            End If
                                        Case 3
                                            If CDbl(wString) Mod 8 > 0 Then
                                                wB = GLB_Amplifier(29).Value
                                            Else
                                                wB = GLB_Amplifier(28).Value
                                            End If
                                        Case 4
                                            If CDbl(wString) Mod 8 > 0 Then
                                                wB = GLB_Amplifier(30).Value
                                            Else
                                                wB = GLB_Amplifier(29).Value
                                            End If
                                        Case 5
                                            If CDbl(wString) Mod 8 > 0 Then
                                                wB = GLB_Amplifier(31).Value
                                            Else
                                                wB = GLB_Amplifier(30).Value
                                            End If
                                        Case 6
                                            If CDbl(wString) Mod 8 > 0 Then
                                                wB = GLB_Amplifier(32).Value
                                            Else
                                                wB = GLB_Amplifier(31).Value
                                            End If
                                        Case 7
                                            If CDbl(wString) Mod 8 = 0 Then
                                                wB = GLB_Amplifier(32).Value
                                            End If
                                        Case Else
                                            wB = 0
                                    End Select


                                    ' Pin 0 always reads low. Otherwise the bit index is (pin Mod
                                    ' 8) - 1, with a remainder of 0 meaning bit 7. For example,
                                    ' pin 10 tests bit 1 (mask 2) of byte 27, and pin 16 tests bit
                                    ' 7 (mask 128) of byte 27.
                                    If CDbl(wString) = 0 Then
                                        Answer = "0"
                                    Else
                                        Answer = IIf((wB And (1 << IIf(CDbl(wString) Mod 8 = 0, 7, CDbl(wString) Mod 8 - 1))) = 0, "0", "1")
                                    End If

                                    w_HighLow = 0
                                    If Answer = "1" Then
                                        w_HighLow = 1
                                    End If

                                    ' Column 1 of the row still holds the value shown after the
                                    ' previous pass, because the grid is refreshed from amplifier
                                    ' bytes 23 to 25 only after all channels are drawn.
                                    ' IntervalCount is the current value of that byte.
                                    Dim wGridCount As Integer
                                    wGridCount = dvgPinData.Rows(j).Cells(1).Value
                                    Dim IntervalCount As Integer
                                    IntervalCount = 0
                                    Select Case j
                                        Case 0
                                            IntervalCount = GLB_Amplifier(23).Value
                                        Case 1
                                            IntervalCount = GLB_Amplifier(24).Value
                                        Case 2
                                            IntervalCount = GLB_Amplifier(25).Value
                                    End Select

                                    ' w_Count becomes 2 when the amplifier value has moved ahead
                                    ' of the displayed one. It must lead by at least 2 when there
                                    ' is no previous entry or the level changed, and by at least 1
                                    ' when the level stayed the same. For example, displayed 5 and
                                    ' current 6 gives 2 if the level is unchanged but 0 if it
                                    ' flipped.
                                    w_Count = 0
                                    Dim wHasPrev As Boolean = False
                                    Dim wPrevHorL As Integer = 0
                                    Select Case j
                                        Case 0
                                            ' The previous level is the last stored entry, at
                                            ' index count - 1, and it is read only if that index
                                            ' exists in the array.
                                            If m_Data1Count > 0 AndAlso m_Data1Count - 1 <= GetDummyArrayUbound("m_GetData1HighLow") Then
                                                wHasPrev = True
                                                wPrevHorL = m_GetData1HighLow(CInt(m_Data1Count - 1)).HorL
                                            End If
                                        Case 1
                                            If m_Data2Count > 0 AndAlso m_Data2Count - 1 <= GetDummyArrayUbound("m_GetData2HighLow") Then
                                                wHasPrev = True
                                                wPrevHorL = m_GetData2HighLow(CInt(m_Data2Count - 1)).HorL
                                            End If
                                        Case 2
                                            If m_Data3Count > 0 AndAlso m_Data3Count - 1 <= GetDummyArrayUbound("m_GetData3HighLow") Then
                                                wHasPrev = True
                                                wPrevHorL = m_GetData3HighLow(CInt(m_Data3Count - 1)).HorL
                                            End If
                                    End Select
                                    If Not wHasPrev Then
                                        If wGridCount + 1 < IntervalCount Then
                                            w_Count = 2
                                        End If
                                    Else
                                        If w_HighLow <> wPrevHorL Then
                                            If wGridCount + 1 < IntervalCount Then
                                                w_Count = 2
                                            End If
                                        Else
                                            If wGridCount < IntervalCount Then
                                                w_Count = 2
                                            End If
                                        End If
                                    End If
                                End If


                                ' Any positive level is drawn as high. MakeGraph draws nothing for
                                ' a negative level.
                                If w_HighLow >= 1 Then
                                    w_HighLow = 1
                                End If

                                '波形描画
                                Call MakeGraph(picgraph, w_HighLow, w_Count, StartPosition, NextPosition, HighPosition, LowerPosition, PreviousHighLow, j)
                                ' Lets the form handle pending messages after every cell, so other
                                ' event handlers can run in the middle of this pass.
                                Application.DoEvents()

                                '連番データセット領域確認
                                HighLowMaxNo = StartPosition \ m_WidthBasePoint
                                If GetDummyArrayLength("m_HighLow") \ 57 - 1 < HighLowMaxNo Then
                                    RedimPreserveDummy("m_HighLow", 56, CInt(HighLowMaxNo))
                                    For GridMaxNo = 0 To 55
                                        With GLB_Amplifier(GridMaxNo)
                                            m_HighLow(GridMaxNo, HighLowMaxNo).No = .No
                                            m_HighLow(GridMaxNo, HighLowMaxNo).Name = .Name
                                            m_HighLow(GridMaxNo, HighLowMaxNo).Code = .Code
                                            m_HighLow(GridMaxNo, HighLowMaxNo).Unit = .Unit
                                            m_HighLow(GridMaxNo, HighLowMaxNo).Size = .Size
                                            m_HighLow(GridMaxNo, HighLowMaxNo).InSideName = .InSideName
                                            m_HighLow(GridMaxNo, HighLowMaxNo).HighLow = .HighLow
                                            m_HighLow(GridMaxNo, HighLowMaxNo).Value = .Value

                                            ' Only entries 21 and 22 get a message, looked up from
                                            ' their value. A Nothing result is stored as an empty
                                            ' string, so the field is not left Nothing here.
                                            Select Case GridMaxNo
                                                Case 21
                                                    m_HighLow(GridMaxNo, HighLowMaxNo).Message = GetHighLowMessage(GridMaxNo, CInt(.Value))
                                                    If IsNothing(m_HighLow(GridMaxNo, HighLowMaxNo).Message) Then
                                                        m_HighLow(GridMaxNo, HighLowMaxNo).Message = ""
                                                    End If
                                                Case 22
                                                    m_HighLow(GridMaxNo, HighLowMaxNo).Message = GetHighLowMessage(GridMaxNo, CInt(.Value))
                                                    If IsNothing(m_HighLow(GridMaxNo, HighLowMaxNo).Message) Then
                                                        m_HighLow(GridMaxNo, HighLowMaxNo).Message = ""
                                                    End If
                                                Case Else
                                                    m_HighLow(GridMaxNo, HighLowMaxNo).Message = ""
                                            End Select
                                        End With
                                    Next
                                End If

                                '連番データセット
                                Select Case j
                                    Case 0
                                        If GetDummyArrayLength("m_GetData1HighLow") - 1 < HighLowMaxNo Then
                                            RedimPreserveDummy("m_GetData1HighLow", CInt(HighLowMaxNo), 0)
                                            m_GetData1HighLow(HighLowMaxNo).Time = m_System_DateTimet
                                        End If
                                        m_GetData1HighLow(HighLowMaxNo).HorL = PreviousHighLow
                                        m_GetData1HighLow(HighLowMaxNo).Count = w_Count
                                    Case 1
                                        If GetDummyArrayLength("m_GetData2HighLow") - 1 < HighLowMaxNo Then
                                            RedimPreserveDummy("m_GetData2HighLow", CInt(HighLowMaxNo), 0)
                                            m_GetData2HighLow(HighLowMaxNo).Time = m_System_DateTimet
                                        End If
                                        m_GetData2HighLow(HighLowMaxNo).HorL = PreviousHighLow
                                        m_GetData2HighLow(HighLowMaxNo).Count = w_Count
                                    Case 2
                                        If GetDummyArrayLength("m_GetData3HighLow") - 1 < HighLowMaxNo Then
                                            RedimPreserveDummy("m_GetData3HighLow", CInt(HighLowMaxNo), 0)
                                            m_GetData3HighLow(HighLowMaxNo).Time = m_System_DateTimet
                                        End If
                                        m_GetData3HighLow(HighLowMaxNo).HorL = PreviousHighLow
                                        m_GetData3HighLow(HighLowMaxNo).Count = w_Count
                                End Select

                                ' The next cell starts where this one ended.
                                StartPosition = NextPosition
                            Next NextPosition
                        End If
' Jump target for a channel whose count is zero.
Continue_X:
                        'X軸測定回数のループを抜ける
                    Next j

                    '個数の表示を行う
                    dvgPinData.Rows(0).Cells(1).Value = GLB_Amplifier(23).Value
                    dvgPinData.Rows(1).Cells(1).Value = GLB_Amplifier(24).Value
                    dvgPinData.Rows(2).Cells(1).Value = GLB_Amplifier(25).Value

                    '保持データ数の算出
                    Dim MaxNumber As Long
                    MaxNumber = 0

                    If GetDummyArrayLength("m_GetData1HighLow") >= GetDummyArrayLength("m_GetData2HighLow") Then
                        If GetDummyArrayLength("m_GetData1HighLow") >= GetDummyArrayLength("m_GetData3HighLow") Then
                            MaxNumber = GetDummyArrayLength("m_GetData1HighLow")
                        Else
                            MaxNumber = GetDummyArrayLength("m_GetData3HighLow")
                        End If
                    Else
                        If GetDummyArrayLength("m_GetData2HighLow") >= GetDummyArrayLength("m_GetData3HighLow") Then
                            MaxNumber = GetDummyArrayLength("m_GetData2HighLow")
                        Else
                            MaxNumber = GetDummyArrayLength("m_GetData3HighLow")
                        End If
                    End If


                    '絶対位置エンコーダの保持
                    RedimPreserveDummy("m_GetAbsoluteEncoder", CInt(MaxNumber - 1), 0)
                    m_GetAbsoluteEncoder(CInt(MaxNumber - 1)) = GetAbsoluteEncoderPara()


                    '波形をすべて表示する場合は目盛設定はなし
                    If Not IsPinSelect() Then
                        Call StartPaint(picgraph)
                    Else
                        ' Pass 0 draws the vertical scale and, if history is wider than the
                        ' picture, redraws the waveforms. Pass 1 draws each channel's horizontal
                        ' base line.
                        For j As Integer = 0 To 1

                            Select Case j
                                Case 0
                                    '描画領域より保持データ数が少ない場合
                                    If Picture1.Width >= MaxNumber * m_WidthBasePoint Then
                                        scbPicture1.Maximum = Picture1.Width
                                        scbPicture1.Minimum = 0
                                        scbPicture1.Value = 0
                                        scbPicture1.LargeChange = Picture1.Width + 1

                                        StartWidthPos = m_WidthBasePoint
                                        w_StartWidthPos = m_WidthBasePoint
                                        w_StartHeightPos = Picture1.Height
                                        w_HeightPos = 0
                                        VerticalLinePaint(picgraph, w_HeightPos, StartWidthPos)
                                        picgraph.DrawString(m_StartPlotNo, m_ScaleFont, Brushes.Black, StartWidthPos + 2, 0)

                                        i = 1
                                        Do
                                            StartWidthPos = StartWidthPos + m_WidthUpPoint
                                            w_StartWidthPos = w_StartWidthPos + m_WidthUpPoint

                                            If StartWidthPos >= Picture1.Width Then
                                                Exit Do
                                            Else
                                                VerticalLinePaint(picgraph, w_HeightPos, StartWidthPos)
                                                picgraph.DrawString(i * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, StartWidthPos + 2, 0)
                                            End If
                                            i = i + 1
                                        Loop
                                    Else
                                        '描画領域より保持データ数が多い場合の処理
                                        '最終の保持データを右端に表示する

                                        scbPicture1.Maximum = MaxNumber * m_WidthBasePoint
                                        scbPicture1.Minimum = 1
                                        scbPicture1.Value = MaxNumber * m_WidthBasePoint - Picture1.Width + 1
                                        scbPicture1.LargeChange = Picture1.Width

                                        Dim ModFraction As Long
                                        Dim ModInteger As Long
                                        Dim ModSurplus As Long
                                        ' The scale is anchored at the right. ModFraction drops
                                        ' the leftover pixels that do not make a whole cell, and
                                        ' ModSurplus steps left past the cells after the last
                                        ' multiple of 10. For example, width 505, cell width 10
                                        ' and 123 cells give ModFraction 5, ModInteger 12 and
                                        ' ModSurplus 3, so the first line is at x = 470 and
                                        ' labelled 120 + m_StartPlotNo.
                                        ModFraction = Picture1.Width Mod m_WidthBasePoint
                                        ModInteger = MaxNumber \ 10
                                        ModSurplus = MaxNumber Mod 10

                                        ' Clearing here erases the waveforms the live loop just
                                        ' drew from the left edge. They are redrawn right-aligned
                                        ' below.
                                        picgraph.Clear(m_BackColor)

                                        StartWidthPos = Picture1.Width - ModFraction - (ModSurplus * m_WidthBasePoint)
                                        w_StartWidthPos = Picture1.Width - ModFraction - (ModSurplus * m_WidthBasePoint)
                                        w_StartHeightPos = Picture1.Height
                                        w_HeightPos = 0
                                        VerticalLinePaint(picgraph, w_HeightPos, StartWidthPos)
                                        picgraph.DrawString(ModInteger * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, StartWidthPos + 2, 0)

                                        ' Lines and labels then step left by m_WidthUpPoint per 10
                                        ' cells until label 0 is drawn, which may fall at negative
                                        ' x.
                                        i = ModInteger
                                        Do
                                            i = i - 1
                                            StartWidthPos = StartWidthPos - m_WidthUpPoint
                                            w_StartWidthPos = w_StartWidthPos - m_WidthUpPoint

                                            VerticalLinePaint(picgraph, w_HeightPos, StartWidthPos)
                                            picgraph.DrawString(i * 10 + m_StartPlotNo, m_ScaleFont, Brushes.Black, StartWidthPos + 2, 0)
                                        Loop While i <> 0

                                        ' Each channel is redrawn from the newest cell leftwards,
                                        ' using only the stored levels and counts.
                                        For j2 As Integer = 0 To 2
                                            Dim BasePosition As Integer   'ベース線の始点座標
                                            Dim UpPosition As Integer     'ベース線の終点座標
                                            Dim NextPosition As Long
                                            Dim HighPosition As Integer
                                            Dim LowerPosition As Integer
                                            Dim StartPosition As Long
                                            Dim NextInterval As Long
                                            Dim PreviousHighLow As Integer

                                            Select Case j2
                                                Case 0
                                                    BasePosition = 0
                                                    UpPosition = m_Data1Count * m_WidthBasePoint
                                                    HighPosition = m_HeightData1Point_L - 8
                                                    LowerPosition = m_HeightData1Point_L
                                                Case 1
                                                    BasePosition = 0
                                                    UpPosition = m_Data2Count * m_WidthBasePoint
                                                    HighPosition = m_HeightData2Point_H
                                                    LowerPosition = m_HeightData2Point_L
                                                Case 2
                                                    BasePosition = 0
                                                    UpPosition = m_Data3Count * m_WidthBasePoint
                                                    HighPosition = m_HeightData3Point_H
                                                    LowerPosition = m_HeightData3Point_L
                                            End Select

                                            PreviousHighLow = -1

                                            If UpPosition <= 0 Then
                                                GoTo Continue_Y
                                            End If

                                            NextInterval = 0
                                            ' DataPosition walks cell indices from MaxNumber down
                                            ' to 0. Index MaxNumber is past every array, and any
                                            ' index past a channel's own length gets level -1, so
                                            ' those cells draw nothing. Cells are visited right to
                                            ' left, so MakeGraph's ByRef update would give the
                                            ' wrong neighbour. The previous level is instead
                                            ' reread from the stored entry one index to the left,
                                            ' or set to -1 at index 0.
                                            For DataPosition As Long = MaxNumber * m_WidthBasePoint To -1 Step m_WidthBasePoint * -1
                                                Select Case j2
                                                    Case 0
                                                        If DataPosition \ m_WidthBasePoint < GetDummyArrayLength("m_GetData1HighLow") Then
                                                            w_HighLow = m_GetData1HighLow(DataPosition \ m_WidthBasePoint).HorL
                                                            w_Count = m_GetData1HighLow(DataPosition \ m_WidthBasePoint).Count
                                                            If DataPosition = 0 Then
                                                                PreviousHighLow = -1
                                                            Else
                                                                PreviousHighLow = m_GetData1HighLow((DataPosition - m_WidthBasePoint) \ m_WidthBasePoint).HorL
                                                            End If
                                                        Else
                                                            w_HighLow = -1
                                                            w_Count = 0
                                                        End If
                                                    Case 1
                                                        If DataPosition \ m_WidthBasePoint < GetDummyArrayLength("m_GetData2HighLow") Then
                                                            w_HighLow = m_GetData2HighLow(DataPosition \ m_WidthBasePoint).HorL
                                                            w_Count = m_GetData2HighLow(DataPosition \ m_WidthBasePoint).Count
                                                            If DataPosition = 0 Then
                                                                PreviousHighLow = -1
                                                            Else
                                                                PreviousHighLow = m_GetData2HighLow((DataPosition - m_WidthBasePoint) \ m_WidthBasePoint).HorL
                                                            End If
                                                        Else
                                                            w_HighLow = -1
                                                            w_Count = 0
                                                        End If
                                                    Case 2
                                                        If DataPosition \ m_WidthBasePoint < GetDummyArrayLength("m_GetData3HighLow") Then
                                                            w_HighLow = m_GetData3HighLow(DataPosition \ m_WidthBasePoint).HorL
                                                            w_Count = m_GetData3HighLow(DataPosition \ m_WidthBasePoint).Count
                                                            If DataPosition = 0 Then
                                                                PreviousHighLow = -1
                                                            Else
                                                                PreviousHighLow = m_GetData3HighLow((DataPosition - m_WidthBasePoint) \ m_WidthBasePoint).HorL
                                                            End If
                                                        Else
                                                            w_HighLow = -1
                                                            w_Count = 0
                                                        End If
                                                End Select
                                                ' NextInterval counts the cells drawn so far, so
                                                ' each cell spans m_WidthBasePoint pixels ending
                                                ' NextInterval cells left of the right edge minus
                                                ' ModFraction. For example, with width 505 and cell
                                                ' width 10, the first cell ends at 500 and the
                                                ' second at 490.
                                                NextPosition = Picture1.Width - ModFraction - (NextInterval * m_WidthBasePoint)
                                                StartPosition = NextPosition - m_WidthBasePoint

                                                If w_HighLow >= 1 Then
                                                    w_HighLow = 1
                                                End If

                                                '波形描画
                                                Call MakeGraph(picgraph, w_HighLow, w_Count, StartPosition, NextPosition, HighPosition, LowerPosition, PreviousHighLow, j2)
                                                Application.DoEvents()
                                                NextInterval = NextInterval + 1
                                            Next DataPosition

' Jump target for a channel whose count is zero.
Continue_Y:
                                        Next j2
                                    End If
                                ' Each channel's horizontal line is drawn at its low height, after
                                ' the waveforms, so it is painted over them.
                                Case 1
                                    StartWidthPos = 0
                                    w_StartWidthPos = Picture1.Width
                                    w_StartHeightPos = m_HeightData1Point_L
                                    w_HeightPos = m_HeightData1Point_L
                                    SideLinePaint(picgraph, StartWidthPos, w_StartHeightPos)
                                    w_StartHeightPos = m_HeightData2Point_L
                                    w_HeightPos = m_HeightData2Point_L
                                    SideLinePaint(picgraph, StartWidthPos, w_StartHeightPos)
                                    w_StartHeightPos = m_HeightData3Point_L
                                    w_HeightPos = m_HeightData3Point_L
                                    SideLinePaint(picgraph, StartWidthPos, w_StartHeightPos)
                            End Select
                        Next j
                    End If

                    '出力用データの保持
                    If TcmdStart.Checked Then
                        Dim wPutUbound1 As Integer = GetDummyArrayUbound("m_GetData1HighLow_ForPut")
                        RedimPreserveDummy("m_GetData1HighLow_ForPut", GetDummyArrayUbound("m_GetData1HighLow"), 0)
                        For num = GetDummyArrayUbound("m_GetData1HighLow") To wPutUbound1 Step -1
                            m_GetData1HighLow_ForPut(num).Time = m_GetData1HighLow(num).Time
                            m_GetData1HighLow_ForPut(num).HorL = m_GetData1HighLow(num).HorL
                            m_GetData1HighLow_ForPut(num).Count = m_GetData1HighLow(num).Count
                        Next
                        Dim wPutUbound2 As Integer = GetDummyArrayUbound("m_GetData2HighLow_ForPut")
                        RedimPreserveDummy("m_GetData2HighLow_ForPut", GetDummyArrayUbound("m_GetData2HighLow"), 0)
                        For num = GetDummyArrayUbound("m_GetData2HighLow") To wPutUbound2 Step -1
                            m_GetData2HighLow_ForPut(num).Time = m_GetData2HighLow(num).Time
                            m_GetData2HighLow_ForPut(num).HorL = m_GetData2HighLow(num).HorL
                            m_GetData2HighLow_ForPut(num).Count = m_GetData2HighLow(num).Count
                        Next
                        Dim wPutUbound3 As Integer = GetDummyArrayUbound("m_GetData3HighLow_ForPut")
                        RedimPreserveDummy("m_GetData3HighLow_ForPut", GetDummyArrayUbound("m_GetData3HighLow"), 0)
                        For num = GetDummyArrayUbound("m_GetData3HighLow") To wPutUbound3 Step -1
                            m_GetData3HighLow_ForPut(num).Time = m_GetData3HighLow(num).Time
                            m_GetData3HighLow_ForPut(num).HorL = m_GetData3HighLow(num).HorL
                            m_GetData3HighLow_ForPut(num).Count = m_GetData3HighLow(num).Count
                        Next
                    End If

                    ' Marks a completed live pass. While it is set, later live passes read every
                    ' cell from the live pin instead of reusing stored history.
                    m_ResetFlg = True
                End If
            End If
        End If

    End Sub

#End Region

#Region "ピンが選択されているか"
    ''' <summary>
    ''' Returns True as soon as any row's column 0 differs from the no-selection caption. An empty
    ''' grid returns False.
    ''' </summary>
    Private Function IsPinSelect() As Boolean
        IsPinSelect = False
        For i As Int16 = 0 To dvgPinData.RowCount - 1
            If dvgPinData.Rows(i).Cells(0).Value <> rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString() Then
                IsPinSelect = True
                Exit For
            End If
        Next i
    End Function
#End Region

#Region "波形描画"
    ''' <summary>
    ''' Draws one cell of one channel between p_StartPosition and p_NextPosition and returns whether
    ''' it finished; the callers in this routine ignore the result. p_LoopCount is the channel's
    ''' grid row. p_PreviousHighLow is both the input for edge detection and the output level for
    ''' the next cell.
    ''' </summary>
    Private Function MakeGraph( _
        ByVal picgraph As Graphics,
        ByVal p_ThisHighLow As Integer,
        ByVal p_IntervalCount As Integer,
        ByVal p_StartPosition As Long,
        ByVal p_NextPosition As Long,
        ByVal p_HighPosition As Integer,
        ByVal p_LowerPosition As Integer,
        ByRef p_PreviousHighLow As Integer,
        ByRef p_LoopCount As Integer
    ) As Boolean
        MakeGraph = False

        ' An empty grid returns False. A row showing the no-selection caption returns True without
        ' drawing and without changing p_PreviousHighLow.
        If dvgPinData.RowCount = 0 Then
            Exit Function
        Else
            If dvgPinData.Rows(p_LoopCount).Cells(0).Value = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString() Then
                MakeGraph = True
                Exit Function
            End If
        End If

        Try
            '波形座標描画

            '全てのデータに対して行う処理
            If p_IntervalCount > 1 Then
                If p_PreviousHighLow = -1 Then
                Else
                    picgraph.FillRectangle(m_PaintColor, p_StartPosition, p_HighPosition, Math.Abs(p_StartPosition - p_NextPosition), Math.Abs(p_HighPosition - p_LowerPosition))
                End If
            End If

            ' Negative levels match no case, so nothing is drawn and p_PreviousHighLow keeps its
            ' value.
            Select Case p_ThisHighLow
                Case 0
                    'Lレベルの描画

                    If Not (p_PreviousHighLow = -1) And Not (p_PreviousHighLow = p_ThisHighLow) Then
                        picgraph.DrawLine(m_ChartAxis_Data, p_NextPosition, p_HighPosition, p_NextPosition, p_LowerPosition)
                        picgraph.DrawLine(m_ChartAxis_Data, p_StartPosition, p_HighPosition, p_NextPosition, p_HighPosition)
                    Else
                        picgraph.DrawLine(m_ChartAxis_Data, p_StartPosition, p_LowerPosition, p_NextPosition, p_LowerPosition)
                    End If

                    Dim w_Circle As Short
                    Dim w_Circle_2 As Short
                    ' The marker diameter is half the cell width, and the offset is half of that,
                    ' both converted to Short. For example, a 10-pixel cell gives 5 and 2.5, which
                    ' rounds to 2, so the circle spans x from p_NextPosition - 2 to p_NextPosition
                    ' + 3.
                    w_Circle = Math.Abs(p_StartPosition - p_NextPosition) / 2
                    w_Circle_2 = w_Circle / 2
                    ' A start angle of 360 and a sweep of 360 give a full circle, centred near the
                    ' cell's right end on the low line.
                    picgraph.FillPie(m_PointColor, p_NextPosition - w_Circle_2, p_LowerPosition - w_Circle_2, w_Circle, w_Circle, 360, 360)

                    p_PreviousHighLow = 0
                Case Is >= 1
                    'Hレベルの描画

                    If Not (p_PreviousHighLow = -1) And Not (p_PreviousHighLow = p_ThisHighLow) Then
                        picgraph.DrawLine(m_ChartAxis_Data, p_NextPosition, p_HighPosition, p_NextPosition, p_LowerPosition)
                        picgraph.DrawLine(m_ChartAxis_Data, p_StartPosition, p_LowerPosition, p_NextPosition, p_LowerPosition)
                    Else
                        picgraph.DrawLine(m_ChartAxis_Data, p_StartPosition, p_HighPosition, p_NextPosition, p_HighPosition)
                    End If

                    Dim w_Circle As Short
                    Dim w_Circle_2 As Short
                    w_Circle = Math.Abs(p_StartPosition - p_NextPosition) / 2
                    w_Circle_2 = w_Circle / 2
                    ' The high marker is placed w_Circle + w_Circle_2 pixels above the low line,
                    ' not at p_HighPosition. For a 10-pixel cell, its top edge is 7 pixels above
                    ' the low line.
                    picgraph.FillPie(m_PointColor, p_NextPosition - w_Circle_2, p_LowerPosition - (w_Circle + w_Circle_2), w_Circle, w_Circle, 360, 360)

                    p_PreviousHighLow = 1
            End Select

            ' Reached only when all drawing above succeeded. An exception in any of those calls
            ' goes to the Catch, which returns False without rethrowing.
            MakeGraph = True
        Catch ex As Exception
            '既存でデータがなくグラフ描画がされていない場合
            MakeGraph = False
        End Try
    End Function
#End Region

End Class
End Namespace

' Samples three chosen I/O pins into per-row level arrays on a 200 ms polling loop, keeps the
' monitor picture and the screen capture in step through one-shot timers, and reacts to the pin
' and output grids. theLongRunningTask calls SubPicture1_BackGroundPaint. That pass skips itself
' while scrolling, list setting, replay or a stop mode is pending. Otherwise it reads each pin's
' bit from GLB_Amplifier, folds it to 0 or 1 through MakeGraph_BackGround, and appends it to
' m_GetData1HighLow to m_GetData3HighLow together with a snapshot of GLB_Amplifier in m_HighLow.
' Most handlers share the StopFlg and LoadFlg guard, so a handler arriving while another holds
' StopFlg, or before loading, returns at once. Choosing a pin resets all three level arrays to a
' -1 sentinel, and fReq_ThreadEnd, set by tmrCloseCheck, ends the polling loop.
Option Strict Off
Option Explicit On

Imports System.Math
Imports AGStructure
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Folds a sampled level into p_PreviousHighLow: 0 stays 0, any value of 1 or more becomes 1,
    ''' and a negative value leaves it unchanged. p_LoopCount is used as the dvgPinData row index;
    ''' while that row still shows the no-selection resource text, the level is ignored and True is
    ''' returned with p_PreviousHighLow untouched. False comes back on an empty grid or an
    ''' exception. SubPicture1_BackGroundPaint passes its per-row HorL by reference and ignores the
    ''' result, so an unselected row keeps HorL at its starting -1.
    ''' </summary>
    Private Function MakeGraph_BackGround(ByVal p_ThisHighLow As Integer, ByRef p_PreviousHighLow As Integer, ByRef p_LoopCount As Integer) As Boolean
        MakeGraph_BackGround = False

        If dvgPinData.RowCount = 0 Then Exit Function
        If (dvgPinData.Rows.Item(p_LoopCount).Cells(0).Value = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString) Then
            MakeGraph_BackGround = True
        Else
            Try
                Select Case p_ThisHighLow
                    Case 0
                        p_PreviousHighLow = 0
                    Case Is >= 1
                        p_PreviousHighLow = 1
                End Select
                '102 - 07 2014 / 03 / 10 Add Start - - - - - 
                MakeGraph_BackGround = True
                '102 - 07 2014 / 03 / 10 Add End - - - - - 
            Catch ex As Exception
                '102 - 07 2014 / 03 / 10 Add Start - - - - - 
                MakeGraph_BackGround = False
                '102 - 07 2014 / 03 / 10 Add End - - - - - 

            End Try
        End If
    End Function
    '=============================================================================
    'ProcName           : SideLinePaint
    'Function           : 横線描写
    '
    'In                 : picGraph     - Graphicsオブジェクト
    '                   : p_StartPoint - 描写開始座標位置
    '                   : p_ChartTop   - チャートの上線位置
    '
    'Out                : なし
    'Return             : なし
    '
    'Create             : 2012/04/18 (旧版ComMonitor.frmから)
    'Update History     :
    '=============================================================================
    Private Sub SideLinePaint(ByVal picgraph As Graphics, ByVal p_StartPoint As Long, ByVal p_ChartTop As Long)
        ' Draws a dashed horizontal line at height p_ChartTop, with segments and gaps both
        ' m_LineInterval long. The first segment runs from p_StartPoint to m_LineInterval, and
        ' each later one starts one interval after the previous end. With interval 5 and start 0
        ' the segments are 0-5, 10-15, 20-25 and so on, stopping once an end would pass
        ' Picture1.Width. m_StartLinePoint and m_LastLinePoint are form fields, so
        ' VerticalLinePaint overwrites them as well.
        m_StartLinePoint = p_StartPoint
        m_LastLinePoint = 0 + m_LineInterval

        Do While m_LastLinePoint <= Picture1.Width
            picgraph.DrawLine(m_ChartAxis_Scale, m_StartLinePoint, p_ChartTop, m_LastLinePoint, p_ChartTop)

            m_StartLinePoint = m_LastLinePoint + m_LineInterval
            m_LastLinePoint = m_StartLinePoint + m_LineInterval
        Loop
    End Sub
    '=============================================================================
    'ProcName           : VerticalLinePaint
    'Function           : 縦線描写
    '
    'In                 : picGraph     - Graphicsオブジェクト
    '                   : p_StartPoint - 描写開始座標位置
    '                   : p_ChartLeft  - チャートの左線位置
    '
    'Out                : なし
    'Return             : なし
    '
    'Create             : 2012/04/18 (旧版ComMonitor.frmから)
    'Update History     :
    '=============================================================================
    Private Sub VerticalLinePaint(ByVal picgraph As Graphics, ByVal p_StartPoint As Long, ByVal p_ChartLeft As Long)

        ' Same dash pattern as SideLinePaint turned vertical: segments sit at x = p_ChartLeft and
        ' stop once an end would pass Picture1.Height.
        m_StartLinePoint = p_StartPoint
        m_LastLinePoint = 0 + m_LineInterval

        Do While m_LastLinePoint <= Picture1.Height
            picgraph.DrawLine(m_ChartAxis_Scale, p_ChartLeft, m_StartLinePoint, p_ChartLeft, m_LastLinePoint)

            m_StartLinePoint = m_LastLinePoint + m_LineInterval
            m_LastLinePoint = m_StartLinePoint + m_LineInterval
        Loop

    End Sub

    ''' <summary>
    ''' StopFlg is held while the picture is refreshed, so other guarded handlers return at once.
    ''' ScrollFlg makes the next sampling pass skip itself and clear both ScrollFlg and RePlayFlg.
    ''' </summary>
    Private Sub scbPicture1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles scbPicture1.Scroll
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        StopFlg = True
        ScrollFlg = True

        If m_RePlayStartFlg Then
            RePlayFlg = True
        Else
            RePlayFlg = False
        End If
        SubPicture1_Refresh()
        StopFlg = False
    End Sub
    '=============================================================================
    'ProcName           : SubPicture1_Refresh
    'Function           : ピクチャーボックス再表示処理
    '
    'In                 : なし
    '
    'Out                : なし
    'Return             : なし
    '
    'Create             : 2012/10/03
    'Update History     :
    '=============================================================================
    Private Sub SubPicture1_Refresh()
        ' Repaints Picture1 at once, ignoring any exception. tmrRefresh is then armed even when
        ' the repaint failed, so the stored image is copied and SubPicture1_Paint runs on its next
        ' tick.
        Try
            Picture1.Refresh()
        Catch ex As Exception

        End Try
        tmrRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' One-shot follow-up to SubPicture1_Refresh. A hidden form only stops the timer. Once
    ''' Panaterm.IsCloseGoing reports False, the timer stops, the current Picture1 image is drawn
    ''' into picgraph at the origin and SubPicture1_Paint draws over it. fDelayMon is cleared only
    ''' when an image existed. While IsCloseGoing reports True, the timer stays enabled and tries
    ''' again on the next tick.
    ''' </summary>
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick

        If Me.Visible = False Then
            tmrRefresh.Enabled = False
            Exit Sub
        End If
        ' DoEvents processes pending window messages before the close check, so other event
        ' handlers can run inside this tick.
        Application.DoEvents()
        If Panaterm.IsCloseGoing(tmrRefresh) = False Then
            tmrRefresh.Enabled = False
            If Me.Picture1.Image Is Nothing = False Then
                Me.picgraph.DrawImage(Me.Picture1.Image, 0, 0)
                SubPicture1_Paint(Me.Picture1, Me.picgraph)
                fDelayMon = False
            End If
        End If

    End Sub
    '102 - 04 2014 / 03 / 10 Add Start - - - - - 
    Private Sub tmrCloseCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCloseCheck.Tick

        ' When the form is hidden, or when Panaterm.IsCloseGoing reports True, fReq_ThreadEnd is
        ' set so theLongRunningTask leaves its loop after its current sleep. Only the hidden case
        ' also stops this timer.
        If Me.Visible = False Then
            tmrCloseCheck.Enabled = False
            fReq_ThreadEnd = True
            Exit Sub
        End If
        Application.DoEvents()
        If Panaterm.IsCloseGoing(tmrCloseCheck) = True Then
            fReq_ThreadEnd = True
            Exit Sub
        End If

    End Sub
    '102 - 04 2014 / 03 / 10 Add End - - - - - 
    Private Sub tmrScrCap_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScrCap.Tick
        ' The timer always stops itself first. With fDelayMon set, as FrmMonitor_Activated does,
        ' the flag is cleared and the timer is re-armed for one tmrRefresh interval before the
        ' capture is tried again. Otherwise GetScreen receives the form's size, position and
        ' window state, and the timer stays off with m_MaxPointCount as its interval for the next
        ' enable.
        tmrScrCap.Enabled = False
        tmrScrCap.Interval = m_MaxPointCount
        If fDelayMon = True Then
            fDelayMon = False
            tmrScrCap.Interval = tmrRefresh.Interval
            tmrScrCap.Enabled = True
            Exit Sub
        End If

        '102 - 05 2014 / 03 / 10 Add Start - - - - - 
        GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
        '102 - 05 2014 / 03 / 10 Add End - - - - - 
    End Sub

    ''' <summary>
    ''' One-shot: the timer is stopped before Close so the tick cannot repeat while the form is
    ''' closing.
    ''' </summary>
    Private Sub tmrFrmClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFrmClose.Tick
        tmrFrmClose.Enabled = False

        Me.Close()
    End Sub
    '=============================================================================
    '   並列処理関数
    '      メイン処理
    'Modify [2010.03.01]
    '02-00-06 2010/06/11 117.118グラフ表示方法の高速化(5→10)
    '=============================================================================
    Private Sub theLongRunningTask()

        ' Each turn sleeps 200 ms, then ends if fReq_ThreadEnd is set or LoadFlg is cleared, and
        ' otherwise runs one sampling pass. Because the test follows the sleep, a stop request
        ' takes effect up to 200 ms later, and a pass already running completes first.
        Do While (True)
            System.Threading.Thread.Sleep(200)
            '102 - 03 2014 / 03 / 10 Edit Mod Start - - - - - 
            If fReq_ThreadEnd = True OrElse LoadFlg = False Then
                Exit Sub
            End If
            '102 - 03 2014 / 03 / 10 Edit Mod End - - - - - 
            SubPicture1_BackGroundPaint()
        Loop
    End Sub

    '=============================================================================
    '   ワーク表示処理
    '[2008.11.28]
    'Modify [2010.03.01]
    '02-00-06 2010/05/20 117.118(グラフ)
    'SaiseiFlg ﾌﾗｸﾞ 対処 All
    'Update [2014.10.28]
    '=============================================================================
    Private Sub SubPicture1_BackGroundPaint()
        ' One sampling pass. The opening checks decide whether to sample at all. The loops then
        ' record one level per display step for each of the three pin rows, and the tail updates
        ' the grid values, the encoder record and the _ForPut copies.
        Dim lngAryCnt1 As Integer
        '102 - 06 2014 / 03 / 10 Add Start - - - - - 

        If LoadFlg = False Then
            Exit Sub
        End If
        '102 - 06 2014 / 03 / 10 Add End - - - - - 
        If Me.ListSetFlg Then
            '102 - 22 2014 / 03 / 10 Add Start - - - - -
            ListSetFlg = False
            ' ListSetFlg, ScrollFlg and RePlayFlg each make exactly one pass skip: the flag is
            ' cleared and the pass ends, so sampling resumes on the next 200 ms turn.
            Exit Sub
            '102 - 22 2014 / 03 / 10 Add End - - - - -
        Else
            If Me.ScrollFlg Then
                '102 - 23 2014 / 03 / 10 Add Start - - - - -
                ScrollFlg = False
                RePlayFlg = False
                Exit Sub
                '102 - 23 2014 / 03 / 10 Add End - - - - -
            Else
                ' fSaisei is only read in this method. While it is set, no sample is ever taken,
                ' because the later fSaisei test ends the pass anyway. The exits taken here differ
                ' only in that they also clear RePlayFlg.
                If fSaisei = True Then
                    If TcmdStop.Enabled = True AndAlso (TimePlace = ePlace.Left Or TimePlace = ePlace.Right) Then
                        RePlayFlg = False
                        Exit Sub
                    End If
                    If Me.TcmdPlay.Checked = False Then
                        RePlayFlg = False
                        Exit Sub
                    End If
                End If
                Dim saivd As Boolean
                saivd = fSaisei
                ' The mode is recognised by comparing TcmdMode's text with resource strings.
                ' Monitor-stop or output-stop ends the pass with RePlayFlg cleared and fSaisei
                ' restored from saivd.
                If Me.TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then fSaisei = saivd : RePlayFlg = False : Exit Sub
                'Mod Feb 23 2015 STRT
                If Me.TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then fSaisei = saivd : RePlayFlg = False : Exit Sub
                If RePlayFlg Then
                    RePlayFlg = False
                    Exit Sub
                End If
                If fSaisei = True Then
                    Exit Sub
                End If
            End If
        End If


        ' When CheckPaintNo returns True the pass is skipped. Otherwise SetPaintNo is called
        ' before any sample is written; the pin-change handler calls ClearPaintNo.
        If CheckPaintNo() Then Exit Sub
        SetPaintNo()
        Dim lngPaintLp As Long = 0
        Dim lngAryVal As Integer = 0
        Dim HorL As Integer
        Dim halfunit As Integer
        ' The pin number is held as text; the arithmetic below converts it implicitly, which
        ' Option Strict Off allows.
        Dim GetUsePinNo As String = 0
        Dim GetHighLow As String = "0"
        Dim lngpaint As Long = 0
        Dim NowData_Height As Integer = 0
        Dim lngDataCount As Long = 0
        Dim AmplifierNo As Integer = 0
        ' Rows 0 to 2 of dvgPinData pair with m_Data1Count to m_Data3Count and with
        ' m_GetData1HighLow to m_GetData3HighLow.
        For NowData_Height = 0 To 2
            Select Case NowData_Height
                Case 0 ' データ(1)
                    lngAryVal = m_Data1Count * 15
                Case 1 ' データ(2)
                    lngAryVal = m_Data2Count * 15
                Case 2 ' データ(3)
                    lngAryVal = m_Data3Count * 15
                Case Else
            End Select
            ' lngpaint trails lngPaintLp by one step, so lngpaint \ 15 yields sample indexes 0, 1,
            ' 2 and so on, while lngPaintLp \ 15 would start at 1.
            lngpaint = 0
            ' HorL starts at -1 for each row and carries over from step to step;
            ' MakeGraph_BackGround replaces it only with 0 or 1 for a selected pin.
            HorL = -1
            ' Each point is 15 units wide, and m_WidthBasePoint is added only after a nonzero
            ' count. For example, count 3 with m_WidthBasePoint 20 gives 45 + 20 = 65, so
            ' lngPaintLp takes 15, 30, 45 and 60 and four samples are handled. A count of 0 skips
            ' the row whatever m_WidthBasePoint is.
            If lngAryVal > 0 Then
                lngAryVal += m_WidthBasePoint
                For lngPaintLp = 15 To lngAryVal Step 15
                    ' An empty pin grid ends the whole pass, including the tail updates.
                    If dvgPinData.RowCount > 0 Then
                        'OUTPUTSTOP開始時,正しいPINNOの色を取得すよう修正
                        Dim getArrayFlg As Boolean = False
                        GetUsePinNo = ""
                        ' Level source: with m_ResetFlg set, the pin named in the row's cell 0 is
                        ' always read live. Otherwise a level array still at its -1 sentinel, or
                        ' one too short for this index, is also read live. A level array that
                        ' already holds this index replays its stored HorL instead.
                        If m_ResetFlg Then
                            GetHighLow = dvgPinData.Rows(NowData_Height).Cells(0).Value
                            GetUsePinNo = GetHighLowPinNo(GetHighLow)
                        Else
                            Select Case NowData_Height
                                Case 0 ' データ(1)
                                    If m_GetData1HighLow(0).HorL = -1 Then
                                        GetHighLow = dvgPinData.Rows.Item(NowData_Height).Cells(0).Value
                                        GetUsePinNo = GetHighLowPinNo(GetHighLow)
                                    ElseIf GetDummyArrayLength("m_GetData1HighLow") - 1 >= lngpaint \ 15 Then
                                        halfunit = m_GetData1HighLow(lngpaint \ 15).HorL
                                        getArrayFlg = True
                                    Else
                                        GetHighLow = dvgPinData.Rows.Item(NowData_Height).Cells(0).Value
                                        GetUsePinNo = GetHighLowPinNo(GetHighLow)
                                    End If
                                Case 1 ' データ(2)
                                    If m_GetData2HighLow(0).HorL = -1 Then
                                        GetHighLow = dvgPinData.Rows.Item(NowData_Height).Cells(0).Value
                                        GetUsePinNo = GetHighLowPinNo(GetHighLow)
                                    ElseIf GetDummyArrayLength("m_GetData2HighLow") - 1 >= lngpaint \ 15 Then
                                        halfunit = m_GetData2HighLow(lngpaint \ 15).HorL
                                        getArrayFlg = True
                                    Else
                                        GetHighLow = dvgPinData.Rows.Item(NowData_Height).Cells(0).Value
                                        GetUsePinNo = GetHighLowPinNo(GetHighLow)
                                    End If
                                Case 2 ' データ(3)
                                    If m_GetData3HighLow(0).HorL = -1 Then
                                        GetHighLow = dvgPinData.Rows.Item(NowData_Height).Cells(0).Value
                                        GetUsePinNo = GetHighLowPinNo(GetHighLow)
                                    ElseIf GetDummyArrayLength("m_GetData3HighLow") - 1 >= lngpaint \ 15 Then
                                        halfunit = m_GetData3HighLow(lngpaint \ 15).HorL
                                        getArrayFlg = True
                                    Else
                                        GetHighLow = dvgPinData.Rows.Item(NowData_Height).Cells(0).Value
                                        GetUsePinNo = GetHighLowPinNo(GetHighLow)
                                    End If
                                Case Else
                            End Select
                        End If
                        ' Live read: the row's pin number is stored in g_GetPin, then that pin's
                        ' input bit decides halfunit.
                        If getArrayFlg = False Then
                            g_GetPin(NowData_Height) = GetUsePinNo
                            '方向
                            Dim strNo As String = ""
                            Dim inpInput As Long = 0
                            ' Pins are packed eight to an entry from GLB_Amplifier(26) up, counted
                            ' from 1. Pin n uses entry 26 + (n - 1) \ 8 and bit (n - 1) Mod 8. For
                            ' example pin 10 gives quotient 1 and remainder 2, so entry 27, bit 1.
                            ' Pin 8 gives remainder 0, so entry 26, bit 7. Pin 56 gives
                            ' quotient 7 and remainder 0, so entry 32, bit 7. Past pin 56 the
                            ' level always reads as 0.
                            Select Case GetUsePinNo \ 8
                                Case 0
                                    inpInput = GLB_Amplifier(26).Value
                                Case 1
                                    If GetUsePinNo Mod 8 > 0 Then
                                        inpInput = GLB_Amplifier(27).Value
                                    Else
                                        inpInput = GLB_Amplifier(26).Value
                                    End If
                                Case 2
                                    If GetUsePinNo Mod 8 > 0 Then
                                        inpInput = GLB_Amplifier(28).Value
                                    Else
                                        inpInput = GLB_Amplifier(27).Value
                                    End If
                                Case 3
                                    If GetUsePinNo Mod 8 > 0 Then
                                        inpInput = GLB_Amplifier(29).Value
                                    Else
                                        inpInput = GLB_Amplifier(28).Value
                                    End If
                                Case 4
                                    If GetUsePinNo Mod 8 > 0 Then
                                        inpInput = GLB_Amplifier(30).Value
                                    Else
                                        inpInput = GLB_Amplifier(29).Value
                                    End If
                                Case 5
                                    If GetUsePinNo Mod 8 > 0 Then
                                        inpInput = GLB_Amplifier(31).Value
                                    Else
                                        inpInput = GLB_Amplifier(30).Value
                                    End If
                                Case 6
                                    If GetUsePinNo Mod 8 > 0 Then
                                        inpInput = GLB_Amplifier(32).Value
                                    Else
                                        inpInput = GLB_Amplifier(31).Value
                                    End If
                                Case 7
                                    If GetUsePinNo Mod 8 = 0 Then
                                        inpInput = GLB_Amplifier(32).Value
                                    End If
                                Case Else
                                    inpInput = 0
                            End Select

                            If GetUsePinNo = 0 Then
                                strNo = "0"
                            Else
                                ' Bit mask examples: pin 3 gives remainder 3, so bit 2 and mask 4;
                                ' pin 16 gives remainder 0, so bit 7 and mask 128. A set bit
                                ' yields "1" and a clear bit "0", and pin 0 is always "0".
                                strNo = IIf((inpInput And (1 << IIf((GetUsePinNo Mod 8) = 0, 7, ((GetUsePinNo Mod 8) - 1)))) = 0, "0", "1")
                            End If

                            '方向「０：出力」「１：入力」
                            '「０：High」「１：Low」
                            halfunit = 0
                            If strNo = "1" Then
                                halfunit = 1
                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                    ' Replayed levels can be -1, which passes through unchanged, so
                    ' MakeGraph_BackGround then leaves HorL as it was.
                    If halfunit >= 1 Then
                        halfunit = 1
                    End If
                    ' NowData_Height also serves as the p_LoopCount row for the no-selection
                    ' check.
                    MakeGraph_BackGround(halfunit, HorL, NowData_Height)
                    lngDataCount = lngpaint \ 15
                    ' m_HighLow is a table with 57 entries per sample column, so its total length
                    ' \ 57 is the column count. For example, length 114 gives 2 columns (indexes 0
                    ' and 1), so index 2 needs growth. A column is filled only when it is added,
                    ' so it keeps the GLB_Amplifier values seen by the first row to reach that
                    ' index, and later rows and passes leave it as it is.
                    If GetDummyArrayLength("m_HighLow") \ 57 - 1 < lngDataCount Then
                        RedimPreserveDummy("m_HighLow", 56, CInt(lngDataCount))
                        For AmplifierNo = CInt(enumMon.ZeroDammy) To 55
                            With GLB_Amplifier(AmplifierNo)
                                m_HighLow(AmplifierNo, lngDataCount).No = .No
                                '.InSideName　高低アラーム時は、アラーム名称
                                m_HighLow(AmplifierNo, lngDataCount).Name = .Name
                                m_HighLow(AmplifierNo, lngDataCount).Code = .Code
                                m_HighLow(AmplifierNo, lngDataCount).Unit = .Unit
                                m_HighLow(AmplifierNo, lngDataCount).Size = .Size
                                m_HighLow(AmplifierNo, lngDataCount).InSideName = .InSideName
                                m_HighLow(AmplifierNo, lngDataCount).HighLow = .HighLow
                                m_HighLow(AmplifierNo, lngDataCount).Value = .Value
                                ' Only the two alarm entries get a text from GetHighLowMessage,
                                ' with Nothing turned into an empty string; every other entry gets
                                ' an empty message.
                                Select Case AmplifierNo
                                    Case enumMon.TwentyOneDammy, enumMon.TwentyTwoDammy
                                        m_HighLow(AmplifierNo, lngDataCount).Message = GetHighLowMessage(AmplifierNo, .Value)
                                        If IsNothing(m_HighLow(AmplifierNo, lngDataCount).Message) Then
                                            'アラームが0番でも表示
                                            m_HighLow(AmplifierNo, lngDataCount).Message = ""
                                        End If
                                    Case Else
                                        m_HighLow(AmplifierNo, lngDataCount).Message = ""
                                End Select
                            End With
                        Next AmplifierNo
                    End If

                    ' Time is stamped only when an entry is appended, so a replayed index keeps
                    ' its first time while its HorL is rewritten on every pass.
                    Select Case NowData_Height
                        Case 0 ' データ(1)
                            '★★ リストクリア以降の場合 ★★
                            If GetDummyArrayLength("m_GetData1HighLow") - 1 < lngDataCount Then
                                RedimPreserveDummy("m_GetData1HighLow", lngDataCount, 0)
                                m_GetData1HighLow(lngDataCount).Time = m_System_DateTimet
                            End If
                            'HorL方向を出す。
                            m_GetData1HighLow(lngDataCount).HorL = HorL
                            m_GetData1HighLow(lngDataCount).Count = lngAryCnt1
                        Case 1 ' データ(2)
                            '★★ リストクリア以降の場合 ★★
                            If GetDummyArrayLength("m_GetData2HighLow") - 1 < lngDataCount Then
                                RedimPreserveDummy("m_GetData2HighLow", lngDataCount, 0)
                                m_GetData2HighLow(lngDataCount).Time = m_System_DateTimet
                            End If
                            'HorL方向を出す。
                            m_GetData2HighLow(lngDataCount).HorL = HorL
                            m_GetData2HighLow(lngDataCount).Count = lngAryCnt1
                        Case 2 ' データ(3)
                            '★★ リストクリア以降の場合 ★★
                            If GetDummyArrayLength("m_GetData3HighLow") - 1 < lngDataCount Then
                                RedimPreserveDummy("m_GetData3HighLow", lngDataCount, 0)
                                m_GetData3HighLow(lngDataCount).Time = m_System_DateTimet
                            End If
                            'HorL方向を出す。
                            m_GetData3HighLow(lngDataCount).HorL = HorL
                            m_GetData3HighLow(lngDataCount).Count = lngAryCnt1
                        Case Else
                    End Select

                    lngpaint = lngPaintLp
                Next
            End If
        Next

        ' The tail runs only when the grid has rows. Column 1 of rows 0 to 2 shows GLB_Amplifier
        ' entries 23 to 25.
        Dim GetAlm_Last As Long = 0
        If dvgPinData.RowCount <> 0 Then
            dvgPinData.Rows(0).Cells(1).Value = GLB_Amplifier(23).Value
            dvgPinData.Rows(1).Cells(1).Value = GLB_Amplifier(24).Value
            dvgPinData.Rows(2).Cells(1).Value = GLB_Amplifier(25).Value
            GetAlm_Last = 0
            ' GetAlm_Last is the length of the longest of the three level arrays. For example,
            ' lengths 5, 7 and 6 give 7, so m_GetAbsoluteEncoder is sized to upper bound 6 and
            ' GetAbsoluteEncoderPara's result is written at index 6, the newest sample.
            If GetDummyArrayLength("m_GetData1HighLow") >= Me.GetDummyArrayLength("m_GetData2HighLow") Then
                If GetDummyArrayLength("m_GetData1HighLow") >= Me.GetDummyArrayLength("m_GetData3HighLow") Then
                    GetAlm_Last = GetDummyArrayLength("m_GetData1HighLow")
                Else
                    GetAlm_Last = GetDummyArrayLength("m_GetData3HighLow")
                End If
            Else
                If Me.GetDummyArrayLength("m_GetData2HighLow") >= Me.GetDummyArrayLength("m_GetData3HighLow") Then
                    GetAlm_Last = Me.GetDummyArrayLength("m_GetData2HighLow")
                Else
                    GetAlm_Last = Me.GetDummyArrayLength("m_GetData3HighLow")
                End If
            End If

            RedimPreserveDummy("m_GetAbsoluteEncoder", GetAlm_Last - 1, 0)
            Me.m_GetAbsoluteEncoder(GetAlm_Last - 1) = GetAbsoluteEncoderPara()
            ' While TcmdStart is checked, each _ForPut copy is grown to its source's upper bound,
            ' then copied from that bound down to the copy's old upper bound. For example, old
            ' upper bound 3 and source upper bound 6 copy indexes 6, 5, 4 and 3, and earlier
            ' entries keep their earlier values. When the source bound is below the old one, the
            ' loop does not run.
            If TcmdStart.Checked Then

                '==================================================================================
                'm_GetData1HighLow_ForPut ～ m_GetData3HighLow_ForPut データを入れる
                '==================================================================================
                Dim TemporaryArraySetP1 = GetDummyArrayUbound("m_GetData1HighLow_ForPut")
                RedimPreserveDummy("m_GetData1HighLow_ForPut", GetDummyArrayUbound("m_GetData1HighLow"), 0)
                For i = GetDummyArrayUbound("m_GetData1HighLow") To TemporaryArraySetP1 Step -1
                    m_GetData1HighLow_ForPut(i).Time = m_GetData1HighLow(i).Time
                    m_GetData1HighLow_ForPut(i).HorL = m_GetData1HighLow(i).HorL
                    m_GetData1HighLow_ForPut(i).Count = m_GetData1HighLow(i).Count
                Next i
                Dim TemporaryArraySetP2 = GetDummyArrayUbound("m_GetData2HighLow_ForPut")
                RedimPreserveDummy("m_GetData2HighLow_ForPut", GetDummyArrayUbound("m_GetData2HighLow"), 0)
                For i = GetDummyArrayUbound("m_GetData2HighLow") To TemporaryArraySetP2 Step -1
                    m_GetData2HighLow_ForPut(i).Time = m_GetData2HighLow(i).Time
                    m_GetData2HighLow_ForPut(i).HorL = m_GetData2HighLow(i).HorL
                    m_GetData2HighLow_ForPut(i).Count = m_GetData2HighLow(i).Count
                Next i
                Dim TemporaryArraySetP3 = GetDummyArrayUbound("m_GetData3HighLow_ForPut")
                RedimPreserveDummy("m_GetData3HighLow_ForPut", GetDummyArrayUbound("m_GetData3HighLow"), 0)
                For i = GetDummyArrayUbound("m_GetData3HighLow") To TemporaryArraySetP3 Step -1
                    m_GetData3HighLow_ForPut(i).Time = m_GetData3HighLow(i).Time
                    m_GetData3HighLow_ForPut(i).HorL = m_GetData3HighLow(i).HorL
                    m_GetData3HighLow_ForPut(i).Count = m_GetData3HighLow(i).Count
                Next i
            End If
            ' m_ResetFlg is set only by a pass that reaches this point with rows in the grid. From
            ' then on every step reads the pins live until a pin change clears it.
            m_ResetFlg = True
        End If
    End Sub

    ''' <summary>
    ''' When tmrGetDate, tmrPinSet or tmrPlaySet is running, reactivation repaints Picture1 and sets
    ''' fDelayMon. The next tmrScrCap tick then waits one more tmrRefresh interval before capturing;
    ''' tmrRefresh_Tick also clears the flag after it repaints.
    ''' </summary>
    Private Sub FrmMonitor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        StopFlg = True

        If tmrGetDate.Enabled Or tmrPinSet.Enabled Or tmrPlaySet.Enabled Then
            Me.Picture1.Refresh()
            fDelayMon = True
        End If
        StopFlg = False
    End Sub
    '=============================================================================
    'ProcName       : dvgExpData_CellEnter
    'Function       : グリッド エンター制御関数
    '
    'In             : sender  - イベント 発生オブジェクト
    '               : e       - EventArgs
    'Out            : なし
    'Return         : なし
    'Modify         : 2008.10.10
    '=============================================================================
    Private Sub dvgExpData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgExpDataDO.CellEnter
        ' The outcome depends on TabFlg and MoveFlg. With neither set and cells selected,
        ' GetGridActivateGet is called. With TabFlg alone, GetGridRestoration runs and TabFlg is
        ' cleared. With MoveFlg set, GetGridRestoration runs and only MoveFlg is cleared, leaving
        ' TabFlg for a later entry. An exception shows a message box instead of propagating.
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        With Me.dvgExpDataDO
            Try
                'Take上書きのタブキー操作のみ正常動作
                If Me.TabFlg = False And Me.MoveFlg = False Then
                    If .SelectedCells.Count > 0 Then
                        Call GetGridActivateGet()
                    End If
                ElseIf MoveFlg = False Then
                    Call GetGridRestoration()
                    Me.TabFlg = False
                Else
                    Call GetGridRestoration()
                    Me.MoveFlg = False
                End If
            Catch ex As Exception
                MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Toggles the DO check of the last selected row in the output modes. When online, it sends the
    ''' resulting separation setting through MSDA_cmd.MSDA_SendAmpIOSeparation.
    ''' </summary>
    Private Sub dvgExpDataDO_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgExpDataDO.CellContentClick


        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        Try
            Dim intGridRow As Integer

            With Me.dvgExpDataDO

                ' The scan runs from the bottom, so the last selected row wins. When no row is
                ' selected, the loop ends with intGridRow at -1.
                For intGridRow = .RowCount - 1 To 0 Step -1
                    If .Rows(intGridRow).Selected = True Then
                        Exit For
                    End If
                Next

                If intGridRow = -1 Then
                    Exit Sub
                End If
            End With
            Dim bolMode As Boolean

            ' The output and output-stop texts give bolMode False. Monitor, monitor-stop and any
            ' other text give True, in which case the click does nothing.
            If TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Monitor").ToString Then
                bolMode = True
            ElseIf TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut").ToString Then
                bolMode = False
            ElseIf TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then
                bolMode = True
            ElseIf TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                bolMode = False
            Else
                bolMode = True
            End If

            '非画面STOP時入出力切換
            If bolMode = False Then
                'AmpNO0-19(0-19)
                Select Case Me.dvgExpDataDO.Rows(intGridRow).Cells("dvgCOConnectorDO").Value.ToString
                    ' The connector cell's text is compared with 5 through Option Strict Off
                    ' conversion, and no other connector is handled. The check is toggled and the
                    ' sign cell restyled, red when checked and rose when cleared, before any send,
                    ' whether the form is online or not.
                    Case 5	'"CN-X5"
                        If Me.dvgExpDataDO.Rows(intGridRow).Cells("dvgCOChkDO").Value Then
                            dvgExpDataDO.ClearSelection()
                            Me.dvgExpDataDO.Rows(intGridRow).Cells("dvgCOPinSignDO").Style = m_CellStyle_Rose
                            Me.dvgExpDataDO.Rows(intGridRow).Cells("dvgCOChkDO").Value = False
                        Else
                            dvgExpDataDO.ClearSelection()
                            Me.dvgExpDataDO.Rows(intGridRow).Cells("dvgCOPinSignDO").Style = m_CellStyle_Red
                            Me.dvgExpDataDO.Rows(intGridRow).Cells("dvgCOChkDO").Value = True
                        End If
                        ' Online only. A False from GetAmpIOSeparationData ends the handler with
                        ' no send, and a nonzero lngStatus after the send shows the error message.
                        If CheckOnline() Then
                            Dim bytSetStart(5) As Byte
                            Dim dblResult As Integer
                            Dim lngStatus As Short
                            Dim bolResult As Boolean
                            '実行列Data(bytSetStart())を計算(dblResult)へ格納
                            bolResult = GetAmpIOSeparationData(bytSetStart)
                            If bolResult = False Then Exit Sub
                            ' The six bytes are summed with weights 2^i. For example, bytes 1, 0,
                            ' 1, 0, 0, 1 give 1 + 4 + 32 = 37.
                            For i = LBound(bytSetStart) To UBound(bytSetStart)
                                dblResult += bytSetStart(i) * 2 ^ i
                            Next i
                            bolResult = MSDA_cmd.MSDA_SendAmpIOSeparation(dblResult, lngStatus, False)
                            If lngStatus <> 0 Then
                                MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Anything").ToString, , rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title").ToString)
                                Exit Sub
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Anything").ToString, , rm.GetString("FrmMonitor_FrmMonitor_SendAmpIOSeparation_Err_Title").ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Commits a pending combo choice. On mouse movement, if the selected row's pin cell has an
    ''' edited value different from its stored Value, the edit is written to Value and the selection
    ''' moves to cell 1 of that row. Rows are scanned from the bottom, as in the pin-change handler.
    ''' </summary>
    Private Sub dvgPinData_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dvgPinData.MouseMove
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        With Me.dvgPinData
            Dim intGridRow As Integer
            For intGridRow = .RowCount - 1 To 0 Step -1
                If .Rows(intGridRow).Cells(0).Selected = True OrElse .Rows(intGridRow).Cells(1).Selected = True Then
                    Exit For
                End If
            Next
            If intGridRow = -1 Then
                Exit Sub
            End If
            If .Rows(intGridRow).Cells(0).Value <> .Rows(intGridRow).Cells(0).EditedFormattedValue Then
                .Rows(intGridRow).Cells(0).Value = .Rows(intGridRow).Cells(0).EditedFormattedValue
                .Rows(intGridRow).Cells(1).Selected = True
            End If
        End With
    End Sub
    '================================================================
    'グリッド内コンボボックス参照
    'を可能とする
    '================================================================
    Private Sub dvgPinData_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dvgPinData.EditingControlShowing
        ' This applies only to the combo in column dvgCPin. Any earlier handler is removed before
        ' one is attached, so the editor carries a single handler.
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl AndAlso CType(sender, DataGridView).CurrentCell.OwningColumn.Name = "dvgCPin" Then
            ' The editor is kept in a form field, so the same control instance is the one the
            ' handler is detached from and reattached to.
            dvgPinDataShingouNameComboBox = CType(e.Control, DataGridViewComboBoxEditingControl)

            RemoveHandler dvgPinDataShingouNameComboBox.SelectedIndexChanged, AddressOf dvgPinDataShingouNameComboBox_SelectedIndexChanged
            AddHandler dvgPinDataShingouNameComboBox.SelectedIndexChanged, AddressOf dvgPinDataShingouNameComboBox_SelectedIndexChanged
        End If
    End Sub
    '================================================================
    '機能:グリッドコンボボックス選択イベント
    '================================================================
    Private Sub dvgPinDataShingouNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs under StopFlg, which the Finally block always releases, including on the
        ' no-selection exit. It clears m_RePlayStartFlg and m_ResetFlg, writes the chosen item and
        ' a 0 value into the row, and stores the pin number in g_GetPin.
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub


        StopFlg = True


        m_RePlayStartFlg = False
        m_ResetFlg = False

        Try
            Dim intGridRow As Integer

            With Me.dvgPinData

                For intGridRow = .RowCount - 1 To 0 Step -1
                    If .Rows(intGridRow).Cells(0).Selected = True OrElse .Rows(intGridRow).Cells(1).Selected = True Then
                        Exit For
                    End If
                Next

                If intGridRow = -1 Then
                    Exit Sub
                End If
            End With

            ' sender is the combo editing control, read late-bound under Option Strict Off.
            Me.dvgPinData.Rows(intGridRow).Cells(0).Value = sender.SelectedItem
            Me.dvgPinData.Rows(intGridRow).Cells(1).Value = CInt(0)

            Dim lngArg1 As Integer = 0
            Dim Gettext As String = sender.SelectedItem
            lngArg1 = GetHighLowPinNo(Gettext)
            g_GetPin(intGridRow) = lngArg1
            ' All three level arrays, not only the changed row's, drop to one entry holding the -1
            ' sentinel, and the counts go to 0. A sampling pass that sees these zero counts skips
            ' every row's loop and then sets m_ResetFlg again.
            RedimDummy("m_GetData1HighLow", 0, 0, False)
            m_GetData1HighLow(0).HorL = -1
            RedimDummy("m_GetData2HighLow", 0, 0, False)
            m_GetData2HighLow(0).HorL = -1
            RedimDummy("m_GetData3HighLow", 0, 0, False)
            m_GetData3HighLow(0).HorL = -1

            'データ 表示軸
            m_Data1Count = 0
            m_Data2Count = 0
            m_Data3Count = 0

            ' ClearPaintNo pairs with the CheckPaintNo and SetPaintNo calls in the sampling pass.
            ' The repaint then runs through SubPicture1_Refresh and tmrRefresh.
            ClearPaintNo()
            SubPicture1_Refresh()
        Catch ex As Exception
        Finally
            StopFlg = False
        End Try

    End Sub

End Class
End Namespace

' Prints one page of the waveform graph. It counts the selected, visible digital signals to size
' the page, then opens a print device. It draws the header, shifts the shared frame and channel
' geometry (`WGDAT`, `WGDATRef`) by page offsets, and draws the frames and scales. When `DrawAll`
' is set, it also plots the analog and digital curves, the cursor and the condition, cursor and
' comment grids. The offsets are then removed in two stages, X after plotting and Y before
' closing, so the module-level geometry ends as it started. `Ini_PrintCursor` supplies the grid
' metrics in `PV_PrintCursor` and needs the opened device, so it runs right after `PRD_Open`.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Project1
Partial Module WGD


    'Waveform Graph Load関連
    '測定サンプリング条件


#Region "波形印刷処理"

    ''' <summary>
    ''' `morePages` is assigned only inside the `DrawAll` branch. When `DrawAll` is False, only the
    ''' frames, scales and header are drawn, and the caller's `morePages` value is left unchanged.
    ''' </summary>
    Public Sub WGD_PrintGraph(ByRef Dev As Object, ByRef Dev_back As Bitmap, ByRef morePages As Boolean, ByRef DrawAll As Boolean, ByRef PrintOption As String)
        Dim idx, itm, ch, refNo As Short
        Dim G As Graphics = Dev.Graphics
        Dim wakuPen As New Pen(Color.Black)
        Dim digDiv As Short = 2
        Dim prDev As PRD.PRDev
        Dim found As Boolean
        Dim curY As Single
        Dim sz As SizeF
        Dim fnt As Font
        Dim maxWid, wid As Short
        Dim digNo, pageBottom As Integer

        TopWright = Dev.PageSettings.HardMarginY

        ' `frame` is a one-element array because `GetFontSize` takes the whole array, while every
        ' other call works on `frame(0)`.
        Dim frame(0) As WGD.WavGrpDat
        WGD_Init(frame(0))
        Dim digCnt As Short = 0
        Dim digHeight As Short = 0

        'NG用　印刷処理
        'Print process for NG
        For i As Short = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).Selected And GLB_GrpMsrItm(i).Visible And GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                digCnt += 1
            End If
        Next

        If digCnt > 0 Then
            ' For example, 3 digital signals with `DigitalOneHeight` 20, `Analog2DigitalHeight` 10
            ' and `DigitalLastHeight` 5 give 60 + 10 + 5 = 75, so the page opens 615 + 75 = 690
            ' high.
            digHeight = frame(0).DigitalOneHeight * digCnt + frame(0).Analog2DigitalHeight + frame(0).DigitalLastHeight
            idx = 0
            For itm = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible And GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                    ' `idx` numbers the digital rows in item-list order, the same order that
                    ' `digNo` reproduces when plotting.
                    frame(0).DigitalTitle(idx) = GLB_GrpMsrItm(itm).Name
                    found = False
                    ' The first live channel whose `MesNo` equals the item's signal number
                    ' supplies the row colour, or 0 when its data is not valid.
                    For ch = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                        If GLB_GrpMsrItm(itm).ShingouNo = GLB_WaveMC.MesNo(ch) Then
                            If WGDAT(ch).DataValid Then
                                frame(0).DigitalColPlot(idx) = WGDAT(ch).ColPlot
                            Else
                                frame(0).DigitalColPlot(idx) = 0
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        For ch = 0 To 9
                            For refNo = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                                If WGDATRef(ch, refNo).DataValid Then
                                    frame(0).DigitalColPlot(idx) = WGDATRef(ch, refNo).ColPlot
                                Else
                                    frame(0).DigitalColPlot(idx) = 0
                                End If
                            Next
                        Next
                    End If
                    If Not found Then
                        frame(0).DigitalColPlot(idx) = 0
                    End If
                    idx += 1
                End If
            Next
        End If

        ' The logical page is 1144 wide, and its height grows with the digital area computed
        ' above.
        PRD.PRD_Open(prDev, Dev, Dev_back, 1144, CShort(615 + digHeight), PrintOption)
        Ini_PrintCursor(PV_PrintCursor, prDev)
        ' The `CurrentY` left after the header becomes the vertical offset for every graph line.
        DrawHederText(prDev, GLB_WaveMC, frame(0), curY)

        ' Y and X offsets are added here and removed later; both removals run whether or not
        ' `DrawAll` is set.
        GraphOffset = CInt(prDev.CurrentY)
        GraphOffX = 60

        frame(0).BotLine += GraphOffset
        frame(0).TopLine += GraphOffset
        frame(0).CentLine += GraphOffset
        frame(0).StartLine += GraphOffX
        frame(0).EndLine += GraphOffX
        For ch = 0 To UBound(WGDAT)
            WGDAT(ch).BotLine += GraphOffset
            WGDAT(ch).TopLine += GraphOffset
            WGDAT(ch).CentLine += GraphOffset
            WGDAT(ch).StartLine += GraphOffX
            WGDAT(ch).EndLine += GraphOffX
        Next
        ' The first index of `WGDATRef` is taken as the reference set 0 to 9, matching
        ' `GLB_WaveMCRef(0 To 9)` used below.
        For refNo = 0 To 9
            For ch = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                WGDATRef(refNo, ch).BotLine += GraphOffset
                WGDATRef(refNo, ch).TopLine += GraphOffset
                WGDATRef(refNo, ch).CentLine += GraphOffset
                WGDATRef(refNo, ch).StartLine += GraphOffX
                WGDATRef(refNo, ch).EndLine += GraphOffX
            Next
        Next

        DrawWaku(prDev.Dev, frame(0))
        DrawDigitalWaku(prDev.Dev, frame(0), digCnt)
        prDev.Fontsize = GetFontSize(frame, Dev, digCnt)
        WGD_DrawScale(prDev, GLB_WaveMC)

        PRD.PRD_FontSize2(prDev, 1)
        maxWid = 0
        ' The longest digital title sets the label font scale, with a floor of 10 so the scale
        ' never exceeds 0.9; titles 30 and 45 wide give 9 / 45 = 0.2.
        fnt = AppFonts.SelectFont(1, False)
        maxWid = 10
        For idx = 1 To digCnt
            sz = G.MeasureString(frame(0).DigitalTitle(idx - 1).ToString(), fnt)
            wid = CShort(sz.Width)
            If maxWid < wid Then
                maxWid = wid
            End If
        Next
        PRD.PRD_FontSize2(prDev, 9 / maxWid)
        ' The digital Y labels are placed 125 units left of the (already shifted) start line.
        frame(0).YUnitPosX = frame(0).StartLine - 125
        DrawDigitalYScale(prDev, frame(0), digCnt)
        ' The scale is reset to 1 so later text is not drawn at the shrunken title size.
        PRD.PRD_FontSize2(prDev, 1)

        If DrawAll Then
            ' Points 0 to 1024 (1025 samples) are scaled by `DispDev`, only for channels below the
            ' measured count `SokuteiNum`.
            For idx = 0 To 1024
                For ch = LBound(WGDAT) To UBound(WGDAT)
                    If ch < GLB_WaveMC.SokuteiNum Then
                        WGDAT(ch).YData(idx) = WGDAT(ch).Graph(idx) / WGDAT(ch).DispDev
                    End If
                Next
            Next
            For idx = 0 To 1024
                For refNo = 0 To 9
                    For ch = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                        If ch < GLB_WaveMCRef(refNo).SokuteiNum Then
                            ' Reference curves are divided by the live channel's `DispDev` at the
                            ' same index, not by their own.
                            WGDATRef(refNo, ch).YData(idx) = WGDATRef(refNo, ch).Graph(idx) / WGDAT(ch).DispDev
                        End If
                    Next
                Next
            Next

            ' Each displayed, valid channel is matched against every item, and an analog match is
            ' plotted with that item's smoothing setting.
            For ch = LBound(WGDAT) To UBound(WGDAT)
                If ch < GLB_WaveMC.SokuteiNum AndAlso (WGDAT(ch).DataValid And WGDAT(ch).ChkDsp) Then
                    digNo = 0
                    For itm = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                        If GLB_GrpMsrItm(itm).ShingouNo = GLB_WaveMC.MesNo(ch) And GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible And GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.AnalogSignal Then
                            Plot(prDev, WGDAT(ch), PrintOption, GLB_GrpMsrItm(itm).Smoothing)
                        End If
                        ' digNo counts every selected and visible digital item seen so far,
                        ' and is passed to PlotDigital as the row number of a matching signal.
                        If GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.DigitalSignal And GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible Then
                            digNo += 1
                        End If
                        If GLB_GrpMsrItm(itm).ShingouNo = GLB_WaveMC.MesNo(ch) And GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible And GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                            PlotDigital(prDev, WGDAT(ch), PrintOption, digNo)
                        End If
                    Next
                End If
            Next
            ' Reference sets follow the same matching, using each set's own `MesNo` list and
            ' measured count.
            For refNo = 0 To 9
                For ch = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                    If ch < GLB_WaveMCRef(refNo).SokuteiNum AndAlso (WGDATRef(refNo, ch).DataValid And WGDATRef(refNo, ch).ChkDsp) Then
                        digNo = 0
                        For itm = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                            If GLB_GrpMsrItm(itm).ShingouNo = GLB_WaveMCRef(refNo).MesNo(ch) And GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible And GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.AnalogSignal Then
                                Plot(prDev, WGDATRef(refNo, ch), PrintOption, GLB_GrpMsrItm(itm).Smoothing)
                            End If
                            If GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.DigitalSignal And GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible Then
                                digNo += 1
                            End If
                            If GLB_GrpMsrItm(itm).ShingouNo = GLB_WaveMCRef(refNo).MesNo(ch) And GLB_GrpMsrItm(itm).Selected And GLB_GrpMsrItm(itm).Visible And GLB_GrpMsrItm(itm).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                                PlotDigital(prDev, WGDATRef(refNo, ch), PrintOption, digNo)
                            End If
                        Next
                    End If
                Next
            Next

            ' The cursor is drawn against channel 0's geometry.
            DrawCursor(prDev, WGDAT(0), WGCS, True)
            wakuPen.Color = uty.UTY_IntToColor(frame(0).ColFlame)
        End If

            ' X offsets are removed before the grids, so the grid routines see unshifted X values
            ' but still shifted Y lines.
            frame(0).StartLine -= GraphOffX
            frame(0).EndLine -= GraphOffX
            For ch = 0 To UBound(WGDAT)
                WGDAT(ch).StartLine -= GraphOffX
                WGDAT(ch).EndLine -= GraphOffX
            Next
            For refNo = 0 To 9
                For ch = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                    WGDATRef(refNo, ch).StartLine -= GraphOffX
                    WGDATRef(refNo, ch).EndLine -= GraphOffX
                Next
            Next

        If DrawAll Then
            ' Without digital rows the red box spans `TopLine`; with them it adds the gap and half
            ' a row per signal (`digDiv` = 2). For example, `TopLine` 400, gap 10 and 3 rows of 20
            ' give 400 + 10 + 30 = 440.
            If digCnt = 0 Then
                curY += frame(0).TopLine
                G.DrawRectangle(Pens.Red, 0, grpY(PV_PrintCursor.gridstartP), CSng(Dev.PageSettings.PrintableArea.Width), grpY(frame(0).TopLine))
            Else
                curY = curY + (frame(0).TopLine + WGDAT(0).Analog2DigitalHeight) + WGDAT(0).DigitalOneHeight * GetDigitalNum() / digDiv
                G.DrawRectangle(Pens.Red, 0, grpY(PV_PrintCursor.gridstartP), CSng(Dev.PageSettings.PrintableArea.Width), grpY((frame(0).TopLine + WGDAT(0).Analog2DigitalHeight) + WGDAT(0).DigitalOneHeight * GetDigitalNum() / digDiv))
            End If

            DrawJoukenGrid(prDev, GLB_WaveMC, frame(0), curY)
            ' `pageBottom` marks the last usable Y, one grid spacing above 1235.
            pageBottom = CInt(grpY(1235 - PV_PrintCursor.GridSpace))
            ' A non-negative result from `DrawCursorGrid` means rows are left over, so another
            ' page is requested. Otherwise, the comment block is drawn only if its eight-line
            ' height fits below `CurrentY`; if not, another page is requested.
            If DrawCursorGrid(prDev, GLB_WaveMC, frame(0), curY, True) >= 0 Then
                morePages = True
            ElseIf pageBottom > grpY(PV_PrintCursor.ComHei + PV_PrintCursor.GridSpace + prDev.CurrentY) Then
                DrawCommentText(prDev, GLB_WaveMC, frame(0), digCnt, curY, morePages)
                morePages = False
            Else
                morePages = True
            End If

            ' `Page_Cnt` is reset before `DrawPageText` writes the page text.
            Page_Cnt = 0
            DrawPageText(prDev)
        End If

            ' Y offsets are removed last, after all drawing that uses them.
            frame(0).BotLine -= GraphOffset
            frame(0).TopLine -= GraphOffset
            frame(0).CentLine -= GraphOffset
            For ch = 0 To UBound(WGDAT)
                WGDAT(ch).BotLine -= GraphOffset
                WGDAT(ch).TopLine -= GraphOffset
                WGDAT(ch).CentLine -= GraphOffset
            Next
            For refNo = 0 To 9
                For ch = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                    WGDATRef(refNo, ch).BotLine -= GraphOffset
                    WGDATRef(refNo, ch).TopLine -= GraphOffset
                    WGDATRef(refNo, ch).CentLine -= GraphOffset
                Next
            Next

            PRD.PRD_Close(prDev)
            wakuPen.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the cursor-grid layout (column edges, row heights, comment height, reference count)
    ''' from fonts sized to the printable width, and returns True when done.
    ''' </summary>
    Private Function Ini_PrintCursor(ByRef drawStr As PrintCursor, ByVal PRD As PRD.PRDev) As Boolean
        Dim sf1, sf2, sfH As Font
        Dim width As Integer
        Ini_PrintCursor = False
        Dim Dev As Object = PRD.Dev
        Dim G As Graphics = PRD.Dev.Graphics

        Dim clibounds As RectangleF = G.VisibleClipBounds
        ' The width is an integer hundredth of the clip width; 827 gives 8, so `sf1` is 7 pt and
        ' `sf2` is 8 pt.
        width = clibounds.Width / 100

        sf1 = New Font(PRD.Fontname, width - 1, FontStyle.Regular) '文字改行を少なくする
        sf2 = New Font(PRD.Fontname, width, FontStyle.Regular)
        sfH = New Font(PRD.Fontname, PRD.FontsizeH, FontStyle.Regular)
        ' `GridSpace` is the header font's line height less 2, and it sets the page-bottom margin
        ' in the print routine.
        drawStr.GridSpace = sfH.GetHeight(PRD.Dev.Graphics) - 2
        drawStr.offX = 90
        ' `ComHei` is eight `sf2` lines, the space the comment block needs before it is drawn.
        drawStr.ComHei = sf2.GetHeight(PRD.Dev.Graphics) * 8
        drawStr.strHei = sf1.GetHeight(PRD.Dev.Graphics)


        drawStr.spaHei = sf1.GetHeight(PRD.Dev.Graphics) / 4
        ' The row height is the text height plus a quarter-height pad above and below; 12 gives 12
        ' + 3 × 2 = 18.
        drawStr.gridHei = drawStr.strHei + drawStr.spaHei * 2

        ' The division binds first, so 110 / `WGD_GrpScale_x` is added to the measured label
        ' width.
        drawStr.gridWidT = G.MeasureString(GLB15.rm.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku"), sf1).Width + 110 / WGD_GrpScale_x

        If PRD.Fontoffset > 0 Then
            drawStr.gridWidT -= 10 / WGD_GrpScale_x
        End If

        drawStr.gridWidU = G.MeasureString(GLB15.rm.GetString("FrmGraphSelect_FrmGraph_Unit_Size"), sf1).Width + 20 / WGD_GrpScale_x 'Unit
        drawStr.gridWidCur = G.MeasureString(GLB15.rm.GetString("FrmGraphSelect_FrmGraph_Cursor1_Size"), sf1).Width + 30 / WGD_GrpScale_x 'CURSOR1
        ' The colour column is sized to fit ten digits.
        drawStr.gridWidCol = G.MeasureString("1234567890", sf1).Width
        Dim units As Integer = drawStr.gridWidT + drawStr.gridWidCol
        Dim curs As Integer = drawStr.gridWidT + drawStr.gridWidCol + drawStr.gridWidU
        drawStr.CurLen = curs + drawStr.gridWidCur * 7

        drawStr.gridWidbox = New Integer(9) {}
        ' These are cumulative right edges of the title, colour and unit columns and seven cursor
        ' columns. With title 200, colour 80, unit 60 and cursor 100, they run 200, 280, 340, 440
        ' … 1040, which equals `CurLen`.
        Dim gridCurArr() As Integer = {drawStr.gridWidT, units, curs, curs + drawStr.gridWidCur, curs + drawStr.gridWidCur * 2, curs + drawStr.gridWidCur * 3, curs + drawStr.gridWidCur * 4, curs + drawStr.gridWidCur * 5, curs + drawStr.gridWidCur * 6, curs + drawStr.gridWidCur * 7}
        For i As Integer = 0 To 9 Step 1
            drawStr.gridWidbox(i) = gridCurArr(i)
        Next i

        ' `RefCounts` counts how many of the 10 reference sets hold at least one measurement.
        drawStr.RefCounts = 0
        For i As Short = 0 To 9 Step 1
            If GLB_WaveMCRef(i).SokuteiNum > 0 Then
                drawStr.RefCounts += 1
            End If
        Next i

        ' Only measured sizes are kept, so the fonts are disposed before returning.
        sf1.Dispose()
        sf2.Dispose()
        sfH.Dispose()
        Ini_PrintCursor = True
    End Function
#End Region



End Module
End Namespace

' Prints the cursor measurement tables beneath a waveform graph. There is one grid per waveform:
' index 0 is the current waveform and 1 upward are the reference waveforms. Each grid has a light
' gray header row, a time row for waveform 0 only, and one row per displayed analog item.
' DrawCursorGrid decides which grids fit on the page and calls SetItemGrid for each. SetItemGrid
' calls SetHeadGrid and SetCurTime, then draws the item rows, with GetCurGridHeaderText and
' GetCurGridTimerText supplying cell text. Progress is shared through CurHeaderPrint, CurTimePrint
' and CurSokuteiPrint, which are set once something is drawn, so a call on a following page draws
' only what remains; vertical position travels in the ByRef Y.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Namespace Project1
Partial Module WGD

    ''' <summary>
    ''' Returns -1 once a grid is drawn. On the first page, it instead returns the index of the
    ''' first grid whose estimated height would cross the page limit, so printing can resume from
    ''' that waveform. On a later page, if every header flag is already set, nothing is drawn and
    ''' the function keeps its default result of 0.
    ''' </summary>
    Private Function DrawCursorGrid(ByRef PRD As PRDev, ByRef MC As MesCond,
                                  ByRef WGD As WavGrpDat, ByRef Y As Single, ByVal FirstPage As Boolean) As Integer

        Dim GridType As Short
        Dim fontsiz As Short
        Dim TopLine As Integer
        Dim i As Integer
        fontsiz = CShort(PRD.Fontsize)
        ' The tables are drawn one font size smaller; the size saved in fontsiz is put back before
        ' the function returns.
        PRD.Fontsize -= 1

        '罫線を一発で引く為TopLine(Y軸の書出し始め座標)を-1激先から始める
        If FirstPage = True Then
            ' First-page grids are placed from twice TopWright, continuation grids from
            ' WGD.BotLine; TopLine is passed to every drawing method as the base for PRD.CurrentY
            ' = TopLine + Y.
            TopLine = TopWright * 2
            ' grfcnt holds, for each waveform index 0 to RefCounts, the number of item rows it
            ' will print; it is used only to estimate each grid's height.
            Dim grfcnt(PV_PrintCursor.RefCounts) As Integer
            Dim gridHeight As Integer

            '印刷開始位置が次のページに行く位置か否か
            Dim CurLinePosition As Integer = CInt(grpY(1235 - PV_PrintCursor.GridSpace))

            Dim SettingLineCount As Integer
            ' Rows are counted with the same filter SetItemGrid uses to choose them: visible,
            ' selected, analog-signal items not yet printed for this waveform, whose matching data
            ' entry is valid and displayed.
            For refLcnt = 0 To PV_PrintCursor.RefCounts

                '各波形グラフの設定項目の数をカウントする
                SettingLineCount = 0
                For sNo = LBound(GLB_GrpMsrItm) To UBound(CurSokuteiPrint, 2)
                    '波形・項目単位にチェック
                    If GLB_GrpMsrItm(sNo).Visible = True _
                                     AndAlso GLB_GrpMsrItm(sNo).Selected = True _
                                     AndAlso GLB_GrpMsrItm(sNo).Syurui = GrpMsrItmSyurui.AnalogSignal _
                                     AndAlso CurSokuteiPrint(refLcnt, sNo) = False Then

                        Dim FlgValid As Boolean = False '有効データ
                        Dim FlgDsp As Boolean = False   '表示
                        '波形情報取得
                        If refLcnt = 0 Then
                            '現在波形処理
                            For mNo = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                                ' An item is tied to its waveform data by signal number: the first
                                ' MesNo entry equal to ShingouNo supplies the flags, and an item
                                ' with no match keeps both flags False and is not counted.
                                If GLB_WaveMC.MesNo(mNo) = GLB_GrpMsrItm(sNo).ShingouNo Then
                                    FlgValid = WGDAT(mNo).DataValid
                                    FlgDsp = CBool(WGDAT(mNo).ChkDsp)
                                    Exit For
                                End If
                            Next
                        Else
                            '参照波形処理
                            For mNo = LBound(GLB_WaveMCRef(refLcnt - 1).MesNo) To UBound(GLB_WaveMCRef(refLcnt - 1).MesNo)
                                ' Reference waveform n reads slot n - 1 of GLB_WaveMCRef and
                                ' WGDATRef, because index 0 of grfcnt belongs to the current
                                ' waveform.
                                If GLB_WaveMCRef(refLcnt - 1).MesNo(mNo) = GLB_GrpMsrItm(sNo).ShingouNo Then
                                    FlgValid = WGDATRef(refLcnt - 1, mNo).DataValid
                                    FlgDsp = CBool(WGDATRef(refLcnt - 1, mNo).ChkDsp)
                                    Exit For
                                End If
                            Next
                        End If

                        If FlgValid Then
                            If FlgDsp Then
                                SettingLineCount += 1
                            End If
                        End If

                    End If
                Next
                grfcnt(refLcnt) = SettingLineCount
            Next

            '項目を設定しない場合が発生すると最大の高さが下にずれる為１に設定している
            If grfcnt(0) > 0 Then
                ' Only waveform 0 gets one extra row, and only when it has at least one item row;
                ' SetItemGrid likewise draws the SetCurTime row only for refN 0.
                grfcnt(0) += 1
            End If

            ' Estimated height is rows × (gridHei + 1) + GridSpace; for example, 3 rows with
            ' gridHei 20 and GridSpace 10 give 3 × 21 + 10 = 73. Because SetItemGrid advances
            ' PRD.CurrentY, each later grid is tested from where the previous one ended.
            For refLcnt = 0 To PV_PrintCursor.RefCounts
                '高さを再計算する
                gridHeight = (grfcnt(refLcnt) * (PV_PrintCursor.gridHei + 1)) + PV_PrintCursor.GridSpace

                '印刷開始位置 + 罫線の高さが印刷範囲外である場合、次のページへ印刷する
                If grpY(PRD.CurrentY) + grpY(gridHeight) >= CurLinePosition Then
                    ' The loop stops at the first grid that does not fit; grids after it are not
                    ' tried, even if they are smaller.
                    DrawCursorGrid = refLcnt
                    Exit For

                Else
                    ' Drawing sets the header and item flags for this waveform, so a continuation
                    ' call skips what was printed here.
                    SetItemGrid(PRD, MC, WGD, Y, TopLine, refLcnt)

                    '戻り値を設定(-1:最終页を設定)
                    DrawCursorGrid = -1
                End If
            Next
        Else
            ' On a continuation page, every waveform whose header is still unprinted is drawn,
            ' with no height check.
            TopLine = WGD.BotLine
            For refLcnt = 0 To PV_PrintCursor.RefCounts
                '印刷が完了していない波形
                If CurHeaderPrint(refLcnt) = False Then
                    SetItemGrid(PRD, MC, WGD, Y, TopLine, refLcnt)
                    DrawCursorGrid = -1
                End If
            Next
        End If

        PRD.Fontsize = fontsiz

    End Function

    ''' <summary>
    ''' gridWidbox holds each column's right edge, measured from the grid's left edge StartLine -
    ''' offX, so a column's width is the difference between neighbours. With gridWidbox(0) = 60 and
    ''' gridWidbox(1) = 95, column 1 starts 60 in and is 35 wide. The row takes GridSpace of
    ''' separation, then spaHei + spaHei + strHei.
    ''' </summary>
    Private Sub SetHeadGrid(ByRef PRD As PRDev, ByRef MC As MesCond,
                                  ByRef WGD As WavGrpDat, ByRef Y As Single,
                                  ByVal TopLine As Integer, Optional ByVal ref As Integer = 0)
        Dim ColLcnt As Integer
        Dim kariPrt As String = ""
        Dim BotLine As Integer
        Dim GrapHGrid As System.Drawing.Graphics = PRD.Dev.Graphics
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim fsize As Short = CShort(PRD.Fontsize)
        Dim MyFont As New System.Drawing.Font(PRD.Fontname, PRD.Fontsize, System.Drawing.FontStyle.Regular)

        Dim MyBitmap As System.Drawing.Bitmap
        Dim MyImage As System.Drawing.Image
        Y += PV_PrintCursor.GridSpace
        PRD.CurrentY = TopLine + Y
        PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
        ' BotLine records the top edge of the header row, where the top rule and the vertical
        ' rules of this row start.
        BotLine = CInt(PRD.CurrentY)
        Try
            ' Text sits spaHei below the row top; the fill starts at CurrentY - spaHei and is
            ' strHei + 2 × spaHei tall, so it covers that margin and an equal one below the text.
            Y += PV_PrintCursor.spaHei
            PRD.CurrentY = TopLine + Y

            For ColLcnt = 0 To 9
                If ColLcnt = 0 Then
                    GrapHGrid.FillRectangle(System.Drawing.Brushes.LightGray,
                                            grpX(PRD.CurrentX), grpY(PRD.CurrentY - PV_PrintCursor.spaHei),
                                           grpX(PV_PrintCursor.gridWidbox(ColLcnt)),
                                           grpY((PV_PrintCursor.strHei + PV_PrintCursor.spaHei * 2)))
                Else
                    GrapHGrid.FillRectangle(System.Drawing.Brushes.LightGray, grpX(PRD.CurrentX), grpY(PRD.CurrentY - PV_PrintCursor.spaHei),
                                           grpX(PV_PrintCursor.gridWidbox(ColLcnt) - PV_PrintCursor.gridWidbox(ColLcnt - 1)),
                                           grpY(PV_PrintCursor.strHei + PV_PrintCursor.spaHei * 2))
                End If
                kariPrt = GetCurGridHeaderText(CShort(ColLcnt))

                ' Only the first column differs between grids: for ref above 0 it names the
                ' reference waveform instead of the observed one.
                If ColLcnt = 0 Then
                    If ref <> 0 Then
                        kariPrt = GetCurGridHeaderText(CShort(ColLcnt), ref)
                    End If
                End If

                If kariPrt <> "" Then
                    ' Cell text is inset 4 units from the column's left edge.
                    GrapHGrid.DrawString(kariPrt, MyFont, MyBrush, grpX(PRD.CurrentX + 4),
                                         grpY(PRD.CurrentY))
                End If
                ' CurrentX moves to this column's right edge, which is the left edge of the next
                ' column.
                PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)
            Next
            Y += PV_PrintCursor.spaHei + PV_PrintCursor.strHei
            PRD.CurrentY = TopLine + Y
            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX

            ' Rules are drawn after all fills so the shading cannot paint over them; the
            ' horizontal rule spans the full table width CurLen.
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(PRD.CurrentY),
                                                          grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(PRD.CurrentY))
            ' DrawCursorGrid's continuation branch draws only grids whose flag is still False, so
            ' setting it here keeps the grid from being repeated.
            CurHeaderPrint(ref) = True

            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(BotLine),
                                                          grpX(PRD.CurrentX), grpY(PRD.CurrentY))            'font 罫線用
            For ColLcnt = 0 To 9
                GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)), grpY(BotLine),
                                            grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)), grpY(PRD.CurrentY))
            Next
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(BotLine),
                                            grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(BotLine))

            MyFont.Dispose()
            MyBrush.Dispose()
        Catch ex As Exception
            MyFont.Dispose()
            MyBrush.Dispose()
            ' A drawing failure disposes the font and brush, shows the exception text, and
            ' returns, with Y left wherever it had reached.
            MessageBox.Show(ex.ToString(), rm.GetString("WaveFormGraphic").ToString())
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Maps a column index 0 to 9 to its heading from the resource manager rm; any other index
    ''' gives an empty string. For column 0 with ref 2, the result is the Ref string followed by
    ''' "2".
    ''' </summary>
    Private Function GetCurGridHeaderText(ByVal i As Short, Optional ByVal ref As Integer = 0) As String
        GetCurGridHeaderText = ""
        Select Case i
            Case 0
                '波形名
                GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Obsrv")
                If ref <> 0 Then
                    GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Ref") + ref.ToString
                End If
            Case 1 : GetCurGridHeaderText = rm.GetString("WGD_WGD_DrawText_Legend")
            Case 2 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Unit")
            Case 3 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Cursor1")
            Case 4 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Cursor2")
            Case 5 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Cursor12")
            Case 6 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Value")
            Case 7 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Max")
            Case 8 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Min")
            Case 9 : GetCurGridHeaderText = rm.GetString("FrmGraphSelect_FrmGraph_Error")
            Case Else : GetCurGridHeaderText = ""
        End Select
    End Function

    ''' <summary>
    ''' Draws the time row only while CurTimePrint is False, then sets the flag. When the flag is
    ''' already set, Y is not advanced, so CurrentY equals BotLine, the vertical rules have zero
    ''' length, and only the horizontal rule at BotLine is drawn.
    ''' </summary>
    Private Sub SetCurTime(ByRef PRD As PRDev, ByRef MC As MesCond,
                              ByRef WGD As WavGrpDat, ByRef Y As Single,
                              ByVal TopLine As Integer)
        Dim ColLcnt As Integer
        Dim kariPrt As String = ""
        Dim BotLine As Integer
        Dim GrapHGrid As System.Drawing.Graphics
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim fsize As Short = CShort(PRD.Fontsize)
        Dim MyFont As New System.Drawing.Font(PRD.Fontname, PRD.Fontsize, System.Drawing.FontStyle.Regular)
        Dim MyBitmap As System.Drawing.Bitmap
        Dim MyImage As System.Drawing.Image

        PRD.CurrentY = TopLine + Y
        PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
        GrapHGrid = PRD.Dev.Graphics
        BotLine = CInt(PRD.CurrentY)
        Try
            If CurTimePrint = False Then

                Y += PV_PrintCursor.spaHei
                PRD.CurrentY = TopLine + Y

                For ColLcnt = 0 To 9
                    kariPrt = GetCurGridTimerText(CShort(ColLcnt))
                    If ColLcnt = 0 Then
                        ' Unlike the header, this white fill starts at CurrentY itself and is
                        ' strHei + spaHei tall.
                        GrapHGrid.FillRectangle(System.Drawing.Brushes.White, grpX(PRD.CurrentX), grpY(PRD.CurrentY), grpX(PV_PrintCursor.gridWidbox(ColLcnt)), grpY(PV_PrintCursor.strHei + PV_PrintCursor.spaHei))
                    Else
                        GrapHGrid.FillRectangle(System.Drawing.Brushes.White, grpX(PRD.CurrentX), grpY(PRD.CurrentY) _
                                               , grpX(PV_PrintCursor.gridWidbox(ColLcnt) - PV_PrintCursor.gridWidbox(ColLcnt - 1)), grpY(PV_PrintCursor.strHei + PV_PrintCursor.spaHei))
                    End If
                    ' Column 1 is left blank in this row even though GetCurGridTimerText returns a
                    ' label for it.
                    If ColLcnt = 1 Then
                        kariPrt = ""
                    End If
                    If kariPrt <> "" Then
                        GrapHGrid.DrawString(kariPrt, MyFont, MyBrush, grpX(PRD.CurrentX + 4),
                                             grpY(PRD.CurrentY))
                    End If
                    PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)
                Next

                Y += PV_PrintCursor.spaHei + PV_PrintCursor.strHei
                PRD.CurrentY = TopLine + Y
                PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX

                GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(PRD.CurrentY),
                                                            grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(PRD.CurrentY))
                CurTimePrint = True
            End If
            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(BotLine),
                                            grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            For ColLcnt = 0 To 9
                GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)), grpY(BotLine),
                                           grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)), grpY(PRD.CurrentY))
            Next
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(BotLine),
                                           grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(BotLine))

            MyFont.Dispose()
            MyBrush.Dispose()
        Catch ex As Exception
            MyFont.Dispose()
            MyBrush.Dispose()
            MessageBox.Show(ex.ToString(), rm.GetString("WaveFormGraphic").ToString())
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Columns 3 to 5 show cursor times formatted with one decimal place, but only while
    ''' FrmGraph.ChkCsr is checked; otherwise they are empty. The other columns return fixed
    ''' resource labels.
    ''' </summary>
    Private Function GetCurGridTimerText(ByVal i As Short) As String
        GetCurGridTimerText = ""
        Select Case i
            Case 0 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_Time").ToString()
            Case 1 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
            Case 2 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_ms").ToString()
            Case 3
                If FrmGraph.ChkCsr.CheckState = CheckState.Checked Then
                    Dim c1 As Short = 0
                    GetCurGridTimerText = Format(WGD_CursorTime(c1), "0.0")
                Else
                    GetCurGridTimerText = ""
                End If
            Case 4
                If FrmGraph.ChkCsr.CheckState = CheckState.Checked Then
                    Dim c1 As Short = 1
                    GetCurGridTimerText = Format(WGD_CursorTime(c1), "0.0")
                Else
                    GetCurGridTimerText = ""
                End If
            Case 5
                'CstC1 - CstC2
                Dim c1 As Short
                If FrmGraph.ChkCsr.CheckState = CheckState.Checked Then
                    c1 = 1
                    Dim wT As Decimal = WGD_CursorTime(c1)
                    c1 = 0

                    ' Column 5 is cursor 2 minus cursor 1: times 12.5 and 10.0 give "2.5", and a
                    ' cursor 2 placed before cursor 1 gives a negative value.
                    GetCurGridTimerText = Format(wT - WGD_CursorTime(c1), "0.0")
                Else
                    GetCurGridTimerText = ""
                End If
            Case 6 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
            Case 7 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
            Case 8 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
            Case 9 : GetCurGridTimerText = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString()
            Case Else : GetCurGridTimerText = ""
        End Select
    End Function

    ''' <summary>
    ''' Draws one complete grid for waveform refN: the header, the time row for refN 0 only, then
    ''' one row per item passing the same filter that DrawCursorGrid counts. It ends with vertical
    ''' rules running from below the header to the last row.
    ''' </summary>
    Private Sub SetItemGrid(ByRef PRD As PRDev, ByRef MC As MesCond,
                              ByRef WGD As WavGrpDat, ByRef Y As Single,
                              ByVal TopLine As Integer, ByVal refN As Integer)
        Dim ColLcnt As Integer
        Dim RowLcnt As Integer
        Dim wkmcNo As Integer
        Dim kariPrt As String = ""
        Dim BotLine As Integer
        Dim GrapHGrid As System.Drawing.Graphics = PRD.Dev.Graphics
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim fsize As Short = CShort(PRD.Fontsize)
        Dim MyFont As New System.Drawing.Font(PRD.Fontname, PRD.Fontsize, System.Drawing.FontStyle.Regular)
        Dim MyBitmap As System.Drawing.Bitmap
        Dim MyImage As System.Drawing.Image


        Dim WkPen As Pen
        PRD.CurrentY = TopLine + Y
        PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
        Try
            wkmcNo = 0
            SetHeadGrid(PRD, MC, WGD, Y, TopLine, refN)
            ' BotLine is taken after the header, so the closing vertical rules here start below
            ' it; the header and time row draw their own.
            BotLine = CInt(PRD.CurrentY)

            If refN = 0 Then
                SetCurTime(PRD, MC, WGD, Y, TopLine)
            End If


            For sNo = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                '波形・項目単位にチェック
                If GLB_GrpMsrItm(sNo).Visible = True _
                                 AndAlso GLB_GrpMsrItm(sNo).Selected = True _
                                 AndAlso GLB_GrpMsrItm(sNo).Syurui = GrpMsrItmSyurui.AnalogSignal _
                                 AndAlso CurSokuteiPrint(refN, sNo) = False Then
                    Dim FlgValid As Boolean = False '有効データ
                    Dim FlgDsp As Boolean = False   '表示
                    Dim DatNo As Integer = 0
                    '波形情報取得
                    If refN = 0 Then
                        '現在波形処理
                        For mNo = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                            If GLB_WaveMC.MesNo(mNo) = GLB_GrpMsrItm(sNo).ShingouNo Then
                                FlgValid = WGDAT(mNo).DataValid
                                DatNo = mNo
                                FlgDsp = CBool(WGDAT(mNo).ChkDsp)
                                Exit For
                            End If
                        Next

                    Else
                        '参照波形処理
                        For mNo = LBound(GLB_WaveMCRef(refN - 1).MesNo) To UBound(GLB_WaveMCRef(refN - 1).MesNo)
                            If GLB_WaveMCRef(refN - 1).MesNo(mNo) = GLB_GrpMsrItm(sNo).ShingouNo Then
                                FlgValid = WGDATRef(refN - 1, mNo).DataValid
                                DatNo = mNo
                                FlgDsp = CBool(WGDATRef(refN - 1, mNo).ChkDsp)
                                Exit For
                            End If
                        Next
                    End If
                    ' Items that pass the filter but whose data is invalid or hidden draw nothing
                    ' and stay unmarked, so each call checks them again.
                    If FlgValid = True _
                        AndAlso FlgDsp = True Then

                        Y += PV_PrintCursor.spaHei
                        PRD.CurrentY = TopLine + Y

                        For ColLcnt = 0 To 9
                            GrapHGrid.FillRectangle(System.Drawing.Brushes.White,
                                                    grpX(PRD.CurrentX), grpY(PRD.CurrentY - PV_PrintCursor.spaHei),
                                                    grpX(PV_PrintCursor.gridWidbox(ColLcnt)),
                                                    grpY((PV_PrintCursor.strHei + PV_PrintCursor.spaHei * 2)))


                            ' Column 1 is the legend: instead of text it shows a sample line in
                            ' the waveform's plot colour. Other columns take their text from
                            ' GetCurGridFactorText.
                            If ColLcnt <> 1 Then
                                kariPrt = GetCurGridFactorText(PRD, refN, CShort(sNo), CShort(ColLcnt))
                                If kariPrt <> "" Then
                                    GrapHGrid.DrawString(kariPrt, MyFont, MyBrush, grpX(PRD.CurrentX + 4),
                                                         grpY(PRD.CurrentY))
                                End If
                            Else
                                ' DatNo is the index where the item's signal was found. It
                                ' selects the WGDAT/WGDATRef entry whose colour and
                                ' width draw the legend line.
                                If refN = 0 Then
                                    WkPen = New Pen(uty.UTY_IntToColor(WGDAT(DatNo).ColPlot))
                                    WkPen.Width = WGDAT(DatNo).LineWidth / 5
                                    'Style
                                    DataLineStyle(PRD, WGDAT(DatNo))
                                Else
                                    WkPen = New Pen(uty.UTY_IntToColor(WGDATRef(refN - 1, DatNo).ColPlot))
                                    WkPen.Width = WGDATRef(refN - 1, DatNo).LineWidth / 5
                                    'Style
                                    DataLineStyle(PRD, WGDATRef(refN - 1, DatNo))
                                End If

                                ' The sample line is gridWidCol long from the column's left edge
                                ' and sits 2 × spaHei below CurrentY.
                                GrapHGrid.DrawLine(WkPen, grpX(PRD.CurrentX), grpY(PRD.CurrentY + PV_PrintCursor.spaHei * 2),
                                                   grpX(PRD.CurrentX + PV_PrintCursor.gridWidCol),
                                                   grpY(PRD.CurrentY + PV_PrintCursor.spaHei * 2))
                                ' A new pen is created for each row and disposed right after use.
                                WkPen.Dispose()
                            End If


                            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)
                        Next

                        Y += PV_PrintCursor.spaHei + PV_PrintCursor.strHei
                        PRD.CurrentY = TopLine + Y
                        PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX

                        GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(PRD.CurrentY),
                                                        grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(PRD.CurrentY))
                        ' Marking the item keeps it from being drawn again when the grid continues
                        ' on a later page.
                        CurSokuteiPrint(refN, sNo) = True
                    End If

                    wkmcNo += 1
                End If

            Next
            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
            ' The left rule, the column rules and the top rule at BotLine all close the item rows,
            ' running down to the final CurrentY.
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(BotLine),
                                            grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            For ColLcnt = 0 To 9
                GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)), grpY(BotLine),
                                           grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.gridWidbox(ColLcnt)), grpY(PRD.CurrentY))
            Next
            GrapHGrid.DrawLine(System.Drawing.Pens.Black, grpX(PRD.CurrentX), grpY(BotLine),
                                            grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(BotLine))

            MyFont.Dispose()
            MyBrush.Dispose()
        Catch ex As Exception
            MyFont.Dispose()
            MyBrush.Dispose()
            ' The failure is reported here rather than passed on, so DrawCursorGrid carries on
            ' with the next waveform.
            MessageBox.Show(ex.ToString(), rm.GetString("WaveFormGraphic").ToString())
            Exit Sub
        End Try
    End Sub

End Module
End Namespace

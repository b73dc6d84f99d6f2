Namespace Project1
Partial Module WGD

#Region "グラフ描画"
    Public Sub WGD_DrawGraph(ByRef Dev As System.Drawing.Bitmap, ByRef Dev_back As System.Drawing.Bitmap, ByRef DrawAll As Boolean, ByRef PrintOption As String)
        Dim i, j, ii, Idx4Color As Integer
        Dim G As System.Drawing.Graphics
        Dim P As New System.Drawing.Pen(Color.Black)
        Dim device As New PRD.PRDev

        G = Graphics.FromImage(Dev)

        Dim WGD(0) As WavGrpDat

        WGD_Init(WGD(0))

        Dim NumDigitalShingou As Short = 0
        Dim DigitalHeight As Short = 0

        ' デジタル波形の高さを取得する
        For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(j).Selected AndAlso GLB_GrpMsrItm(j).Visible = True Then
                If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                    NumDigitalShingou = NumDigitalShingou + 1
                End If
            End If
        Next
        If NumDigitalShingou > 0 Then
            DigitalHeight = WGD(0).DigitalOneHeight * NumDigitalShingou + WGD(0).Analog2DigitalHeight + WGD(0).DigitalLastHeight
            i = 0

            For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(j).Selected And GLB_GrpMsrItm(j).Visible And GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                    WGD(0).DigitalTitle(i) = GLB_GrpMsrItm(j).Name

                    Dim fDefine As Boolean = False
                    For ii = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                        If GLB_GrpMsrItm(j).ShingouNo = GLB_WaveMC.MesNo(ii) Then
                            If WGDAT(ii).DataValid Then WGD(0).DigitalColPlot(i) = WGDAT(ii).ColPlot Else WGD(0).DigitalColPlot(i) = 0
                            fDefine = True
                            Exit For
                        End If
                    Next

                    If fDefine = False Then
                        For ii = 0 To 9
                            For Idx4Color = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                                If WGDATRef(ii, Idx4Color).DataValid Then WGD(0).DigitalColPlot(i) = WGDATRef(ii, Idx4Color).ColPlot Else WGD(0).DigitalColPlot(i) = 0
                            Next
                        Next
                    End If

                    If fDefine = False Then WGD(0).DigitalColPlot(i) = 0
                    i = i + 1
                End If
            Next
        End If

        PRD.PRD_Open(device, Dev, Dev_back, 1144, 615 + DigitalHeight, PrintOption)

        ' 背景、枠線の描画
        DrawWaku(device.Dev, WGD(0))
        ' アナログ波形波形との境界線の描画
        DrawDigitalWaku(device.Dev, WGD(0), NumDigitalShingou)

#Region "プリント用フォント設定"
        Dim FontOrder As Short = 1
        device.Fontsize = GetFontSize(WGD, Dev, NumDigitalShingou)
#End Region

#Region "スケールの描画"

        WGD_DrawScale(device, GLB_WaveMC)
#End Region

        PRD.PRD_FontSize2(device, 1.0)

#Region "スケールの表示フォントを大きくする"

#Region "デジタル"
        FontOrder = 1
        Dim DefaultPrintFont As Drawing.Font
        DefaultPrintFont = AppFonts.SelectFont(FontOrder, False)

        Dim siz2 As SizeF
        Dim chk As String = ""
        siz2.Width = 0
        For i = 1 To NumDigitalShingou
            Dim siz As SizeF
            siz = G.MeasureString(WGD(0).DigitalTitle(i - 1).ToString, DefaultPrintFont)
            If siz2.Width < siz.Width Then
                siz2.Width = siz.Width
                chk = WGD(0).DigitalTitle(i - 1).ToString
            End If
        Next

        Dim Width As Single = CType(WGD(0).StartLine * Dev.Width / 14000, Single)
        Dim Height As Single = CType(WGD(0).DigitalOneHeight * Dev.Height / 10000, Single)
        Dim i2 As Integer
        For FontOrder = 20 To 1 Step -1
            DefaultPrintFont = AppFonts.SelectFont(CSng(FontOrder / 10), False)
            siz2 = G.MeasureString(chk, DefaultPrintFont)
            If Height >= siz2.Height AndAlso Width >= siz2.Width Then
                device.Fontsize = FontOrder
                Exit For
            End If
        Next
        G.Dispose()
        WGD(0).YUnitPosX = WGD(0).StartLine - 125
        DrawDigitalYScale(device, WGD(0), NumDigitalShingou)
#End Region


#End Region

        PRD.PRD_FontSize2(device, 1.0)

        If DrawAll = True Then

            ' フラグセットしたデータのグラフィックデータをセットする
            For i = 0 To 1024
                For ii = LBound(WGDAT) To UBound(WGDAT)
                    If ii < GLB_WaveMC.SokuteiNum Then
                        WGDAT(ii).YData(i) = WGDAT(ii).Graph(i) / WGDAT(ii).DispDev
                    End If
                Next
            Next
            For i = 0 To 1024
                For Idx4Color = 0 To 9
                    For ii = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                        If ii < GLB_WaveMCRef(Idx4Color).SokuteiNum Then
                            WGDATRef(Idx4Color, ii).YData(i) = WGDATRef(Idx4Color, ii).Graph(i) / WGDAT(ii).DispDev
                        End If
                    Next
                Next
            Next

            ' 波形の描画
            For ii = LBound(WGDAT) To UBound(WGDAT)
                If ii < GLB_WaveMC.SokuteiNum AndAlso WGDAT(ii).DataValid = True Then
                    If WGDAT(ii).ChkDsp <> 0 Then
                        i2 = 0
                        ' 表示アナログ波形の描画
                        For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                            If GLB_GrpMsrItm(j).ShingouNo = GLB_WaveMC.MesNo(ii) Then
                                If GLB_GrpMsrItm(j).Selected = True AndAlso GLB_GrpMsrItm(j).Visible = True Then
                                    If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.AnalogSignal Then
                                        Plot(device, WGDAT(ii), PrintOption, GLB_GrpMsrItm(j).Smoothing)
                                    End If
                                End If
                            End If
                            If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal AndAlso GLB_GrpMsrItm(j).Selected = True AndAlso GLB_GrpMsrItm(j).Visible = True Then i2 += 1
                            ' 表示デジタルを波形の追加
                            If GLB_GrpMsrItm(j).ShingouNo = GLB_WaveMC.MesNo(ii) Then
                                If GLB_GrpMsrItm(j).Selected = True AndAlso GLB_GrpMsrItm(j).Visible = True Then
                                    If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                                        PlotDigital(device, WGDAT(ii), PrintOption, i2)
                                    End If
                                End If
                            End If
                        Next j
                    End If
                End If
            Next ii
            For Idx4Color = 0 To 9
                For ii = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                    If ii < GLB_WaveMCRef(Idx4Color).SokuteiNum AndAlso WGDATRef(Idx4Color, ii).DataValid = True Then
                        If WGDATRef(Idx4Color, ii).ChkDsp <> 0 Then
                            i2 = 0
                            For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                                If GLB_GrpMsrItm(j).ShingouNo = GLB_WaveMCRef(Idx4Color).MesNo(ii) Then
                                    If GLB_GrpMsrItm(j).Selected = True AndAlso GLB_GrpMsrItm(j).Visible = True Then
                                        If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.AnalogSignal Then
                                            Plot(device, WGDATRef(Idx4Color, ii), PrintOption, GLB_GrpMsrItm(j).Smoothing)

                                        End If
                                    End If
                                End If
                                If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal AndAlso GLB_GrpMsrItm(j).Selected = True AndAlso GLB_GrpMsrItm(j).Visible = True Then i2 += 1
                                If GLB_GrpMsrItm(j).ShingouNo = GLB_WaveMCRef(Idx4Color).MesNo(ii) Then
                                    If GLB_GrpMsrItm(j).Selected = True AndAlso GLB_GrpMsrItm(j).Visible = True Then
                                        If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                                            PlotDigital(device, WGDATRef(Idx4Color, ii), PrintOption, i2)

                                        End If
                                    End If
                                End If
                            Next j
                        End If
                    End If
                Next ii
            Next Idx4Color

            ' 作業用イメージコントロールにコピーする
            G = Graphics.FromImage(Dev_back)
            G.DrawImage(Dev, 0, 0, Dev.Width, Dev.Height)
            G.Dispose()
            DrawCursor(device, WGDAT(0), WGCS, True)
            PRD.PRD_Close(device)
        End If
    End Sub
#End Region

#Region "その他テキストデータグラフ描画"
    ' -----------------------------------------------------------------------
    ' 機能     : グラフ上部テキスト描画
    ' -----------------------------------------------------------------------
    Public Function WGD_DrawOtherText(ByRef Dev As Object, ByRef Dev_back As System.Drawing.Bitmap, ByRef DrawAll As Boolean, ByRef PrintOption As String) As Boolean
        Dim G As System.Drawing.Graphics
        Dim P As New System.Drawing.Pen(Color.Black)
        Dim device As New PRD.PRDev
        Dim CursorUnit As Single
        Dim ReDrawAll As Boolean = False

        G = CType(Dev.Graphics, Graphics)

        Dim WGD(0) As WavGrpDat

        WGD_Init(WGD(0))

        Dim NumDigitalShingou As Short = 0
        Dim DigitalHeight As Short = 0

        ' デジタル波形の高さを取得する
        For j As Short = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(j).Selected AndAlso GLB_GrpMsrItm(j).Visible Then
                If GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                    NumDigitalShingou += CShort(1)
                End If
            End If
        Next
        If NumDigitalShingou > 0 Then
            DigitalHeight = WGD(0).DigitalOneHeight * NumDigitalShingou + WGD(0).Analog2DigitalHeight + WGD(0).DigitalLastHeight
        End If

        If InStr(PrintOption, "/TEXT") <> 0 Then
            If NumDigitalShingou > 0 Then
                DigitalHeight = CType(WGD(0).DigitalOneHeight * 16 + WGD(0).Analog2DigitalHeight + WGD(0).DigitalLastHeight, Short)
            End If
        End If

        PRD.PRD_Open(device, Dev, Dev_back, 1144, 615 + DigitalHeight, PrintOption)

        PRD.PRD_FontSize2(device, 1.0)

        If InStr(device.PrintOption, "/TEXT") <> 0 Then
            DrawCursorGrid(device, GLB_WaveMC, WGD(0), CursorUnit, False)
            DrawCommentText(device, GLB_WaveMC, WGD(0), NumDigitalShingou, CursorUnit, True)
            If CursorUnit = -1 Then
                ReDrawAll = True
            End If
        End If
        DrawPageText(device)
        PRD.PRD_Close(device)

        Return ReDrawAll
    End Function
#End Region

#Region "縮尺範囲および最大最小値"
    Private Sub Scan(ByRef WGD As WavGrpDat, ByRef MinYY As Double, ByRef MaxYY As Double)
        Dim i As Short
        Dim ii As Integer
        Dim Max1 As Double
        Dim Min1 As Double
        Dim yValue As Double

        If WGD.DataValid Then
            For i = 0 To 1023
                ii = CType(WGD.OffX + i, Integer)
                If i * WGD.MultX > 1024 Then Exit For
                If ii < 1023 Then
                    yValue = WGD.YData(ii)
                    If i = 0 Then
                        Max1 = yValue
                        Min1 = yValue
                    Else
                        If yValue > Max1 Then Max1 = yValue
                        If yValue < Min1 Then Min1 = yValue
                    End If
                Else
                    Exit For
                End If
            Next
            If Min1 < -2147483647 Then Min1 = -2147483647
            If Max1 < -2147483647 Then Max1 = -2147483647
            If Math.Abs(Max1) > Math.Abs(Min1) Then
                Min1 = -(Math.Abs(Max1))
            Else
                Max1 = Math.Abs(Min1) : Min1 = -Max1
            End If
            If MaxYY < Max1 Then MaxYY = Max1
            If MinYY > Min1 Then MinYY = Min1
        End If
    End Sub

    Public Sub SetRange(ByRef WGD As WavGrpDat, ByVal min As Double, ByVal max As Double)
        Dim i As Short

        For i = WGD.RangeMin To WGD.RangeMax
            If WGD.Ranges(i) * 2 > (max - min) * 1.4 Then Exit For
        Next
        WGD.RangeIdx = i
        WGD.ScaleY = WGD.Ranges(WGD.RangeIdx) / 5
        WGD.OffY = -(WGD.YOff)
    End Sub

    Public Sub WGD_AutoRange(ByVal ShingoNo As Short)
        Dim RngScale, RngOffset As Short
        Dim ii As Short
        Dim min As Double = -1
        Dim max As Double = 1

        For ii = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            If GLB_WaveMC.MesNo(ii) = ShingoNo Then
                If WGDAT(ii).ChkDsp = 0 Then Exit For
                For RngOffset = 0 To 1024
                    WGDAT(ii).YData(RngOffset) = WGDAT(ii).Graph(RngOffset) / WGDAT(ii).DispDev
                Next
                Scan(WGDAT(ii), min, max)
                Exit For
            End If
        Next
        For RngScale = 0 To 9
            For ii = LBound(GLB_WaveMCRef(RngScale).MesNo) To UBound(GLB_WaveMCRef(RngScale).MesNo)
                If GLB_WaveMCRef(RngScale).MesNo(ii) = ShingoNo Then
                    If WGDATRef(RngScale, ii).ChkDsp = 0 Then Exit For
                    For RngOffset = 0 To 1024
                        WGDATRef(RngScale, ii).YData(RngOffset) = WGDATRef(RngScale, ii).Graph(RngOffset) / WGDATRef(RngScale, ii).DispDev
                    Next
                    Scan(WGDATRef(RngScale, ii), min, max)
                    Exit For
                End If
            Next
        Next
        For ii = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            If GLB_WaveMC.MesNo(ii) = ShingoNo Then
                SetRange(WGDAT(ii), min, max)
                Exit For
            End If
        Next
        For RngScale = 0 To 9
            For ii = LBound(GLB_WaveMCRef(RngScale).MesNo) To UBound(GLB_WaveMCRef(RngScale).MesNo)
                If GLB_WaveMCRef(RngScale).MesNo(ii) = ShingoNo Then
                    SetRange(WGDATRef(RngScale, ii), min, max)
                    Exit For
                End If
            Next
        Next
    End Sub
#End Region

#Region "デジタル波形の数"
    Private Function GetDigitalNum() As Short
        Dim j As Short

        GetDigitalNum = 0
        For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(j).Selected And GLB_GrpMsrItm(j).Visible And GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                GetDigitalNum = GetDigitalNum + 1
            End If
        Next
    End Function
#End Region


    Private Function GetDigitalHeight(Optional ByVal fPrint As Boolean = False) As Short
        Dim div As Short = 2
        GetDigitalHeight = 0
        Dim NumDigitalShingou As Short = GetDigitalNum()
        Dim WGD(0) As WavGrpDat

        WGD_Init(WGD(0))

        If NumDigitalShingou > 0 Then

            If fPrint Then
                GetDigitalHeight = CType(((WGD(0).DigitalOneHeight * NumDigitalShingou) / div) + WGD(0).DigitalLastHeight + WGD(0).Analog2DigitalHeight, Short)
            Else
                GetDigitalHeight = (WGD(0).DigitalOneHeight * NumDigitalShingou) + WGD(0).DigitalLastHeight + WGD(0).Analog2DigitalHeight
            End If
        End If

    End Function

End Module
End Namespace

' Draws the waveform graph on screen and sends it to the printer or the print preview. A redraw
' request from ResrveDrawGraph only sets flags and starts TimReDraw. The timer tick sizes the
' shared WGD scale factors to Picture1 and renders into Picture1Bitmap, which Picture1_Paint
' copies to the screen. DrawGraph calls PrepareForDraw to derive each main and reference trace's
' visibility, width, offsets and scale, can auto-range, then passes drawing to WGD and brings the
' vertical scroll bars back in line. Preview and print share the PrintPage and EndPrint handlers
' through fEndPage, and afterwards reset the scale factors to the screen.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets each trace's vertical offset to the negated value of the SldYOff slider indexed by the
    ''' trace's measurement number. The offset is doubled when RangeIdx is above 38: slider 30 with
    ''' RangeIdx 40 gives OffY -60, and with RangeIdx 38 it gives -30. The ten reference data sets
    ''' get the same treatment.
    ''' </summary>
    Private Sub GetYOff()

        Dim i As Short
        Dim j As Short

        For i = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            WGD.WGDAT(i).OffY = -SldYOff(WGD.GLB_WaveMC.MesNo(i)).Value
            If WGD.WGDAT(i).RangeIdx > 38 Then
                WGD.WGDAT(i).OffY = -SldYOff(WGD.GLB_WaveMC.MesNo(i)).Value * 2
            Else
                WGD.WGDAT(i).OffY = -SldYOff(WGD.GLB_WaveMC.MesNo(i)).Value
            End If
        Next

        For j = 0 To 9
            For i = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                WGD.WGDATRef(j, i).OffY = -SldYOff(WGD.GLB_WaveMCRef(j).MesNo(i)).Value
                If WGD.WGDATRef(j, i).RangeIdx > 38 Then
                    WGD.WGDATRef(j, i).OffY = -SldYOff(WGD.GLB_WaveMCRef(j).MesNo(i)).Value * 2
                Else
                    WGD.WGDATRef(j, i).OffY = -SldYOff(WGD.GLB_WaveMCRef(j).MesNo(i)).Value
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Recomputes the per-trace drawing state from the form controls before every draw or print.
    ''' Reference traces end up sharing the main trace's offsets and scale.
    ''' </summary>
    Private Sub PrepareForDraw()

        Dim i As Short
        Dim j As Short
        For i = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            Dim fChk = False
            Dim k As Short
            ' Looks up the group item whose ShingouNo matches this trace. If no item matches, fChk
            ' stays False and the trace is inactive.
            For k = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                If Glb0.GLB_GrpMsrItm(k).ShingouNo = WGD.GLB_WaveMC.MesNo(i) Then
                    fChk = Glb0.GLB_GrpMsrItm(k).Visible
                    Exit For
                End If
            Next
            WGD.WGDAT(i).Active = WGD.WGDAT(i).ChkDsp And fChk
            ' With Option Strict Off, True converts to -1 and False to 0. So 10 And True is 10,
            ' and the width is 25 when Thick is nonzero and 15 when Thick is 0.
            WGD.WGDAT(i).LineWidth = CShort(15 + CShort(10 And IIf(WGD.WGDAT(i).Thick = 0, CObj(False), CObj(True))))

        Next
        For j = 0 To 9
            For i = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                Dim fChk = False
                Dim k As Short
                For k = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                    If Glb0.GLB_GrpMsrItm(k).ShingouNo = WGD.GLB_WaveMCRef(j).MesNo(i) Then
                        fChk = Glb0.GLB_GrpMsrItm(k).Visible
                        Exit For
                    End If
                Next
                ' Unlike main traces, reference traces also need DataValid to be drawn.
                WGD.WGDATRef(j, i).Active = WGD.WGDATRef(j, i).ChkDsp And WGD.WGDATRef(j, i).DataValid And fChk
                WGD.WGDATRef(j, i).LineWidth = CShort(15 + CShort(10 And IIf(WGD.WGDATRef(j, i).Thick = 0, CObj(False), CObj(True))))


            Next
        Next

        ' A pending X magnification other than 1 is applied only if it differs from the current
        ' one and ChkProhibition is checked. After it is applied, it is reset to 1 so it runs
        ' once.
        If RangeNow_multix <> 1D Then
            If WGD.WGDAT(0).MultX <> RangeNow_multix Then
                If ChkProhibition.Checked = True Then
                    SetXRange(RangeNow_multix)
                    RangeNow_multix = 1
                End If
            End If
        End If
        ' Computes the main traces' offsets and scale first, because the loop below copies them
        ' onto the reference traces.
        GetYOff()
        GetXOff()
        SetScaleY()

        For j = 0 To 9
            For i = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                Dim k As Short
                For k = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                    ' A reference trace with the same measurement number as a main trace takes
                    ' that trace's offsets, scale and X magnification, so both overlay on the same
                    ' axes. Without a match it keeps the OffY from GetYOff.
                    If WGD.GLB_WaveMC.MesNo(k) = WGD.GLB_WaveMCRef(j).MesNo(i) Then
                        WGD.WGDATRef(j, i).OffY = WGD.WGDAT(k).OffY
                        WGD.WGDATRef(j, i).ScaleY = WGD.WGDAT(k).ScaleY
                        WGD.WGDATRef(j, i).OffX = WGD.WGDAT(k).OffX
                        WGD.WGDATRef(j, i).MultX = WGD.WGDAT(k).MultX

                        Exit For
                    End If


                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Defers drawing to TimReDraw instead of drawing at once. While an auto-range draw is pending,
    ''' ordinary requests are ignored so they cannot cancel it. The flags stay set until DrawGraph
    ''' clears them once the draw is done.
    ''' </summary>
    Private Sub ResrveDrawGraph(Optional ByVal AutoRange As Boolean = False, Optional ByVal FromFile As Boolean = False)
        If fDrawGraphAutoRange = True And AutoRange = False Then
            Exit Sub
        End If
        fDrawGraphDoing = True
        TimReDraw.Enabled = True
        If AutoRange = True Then fDrawGraphAutoRange = True
        If FromFile = True Then fDrawGraphFromFile = True
    End Sub

    ''' <summary>
    ''' Disables its own timer first, so each reservation gives exactly one redraw.
    ''' </summary>
    Private Sub TimReDraw_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReDraw.Tick
        Dim AstrStr As String

        TimReDraw.Enabled = False
        EnableReadOut()

        ' Scale factors map the fixed drawing width of 1294 units, and a height of 620 plus cursor
        ' and digital areas, onto Picture1. For example, a width of 647 gives a scale of 0.5.
        WGD.WGD_GrpScale_x = Picture1.Width / 1294
        WGD.WGD_GrpScale_y = Picture1.Height / (620 + GetCurHeight() + GetDigitalHeight(False))
        DrawGraph(Picture1Bitmap, Picture1Bitmap_back, True)
        ' Invalidate makes Picture1_Paint copy the freshly drawn bitmap to the screen.
        Picture1.Invalidate()

        HScr(0).Enabled = WGD.WGDAT(0).MultX <> 1

        Dim strDate As String = ""
        ' Widens single M or d in the culture's short date pattern to two digits. InStr is 1-based
        ' and Insert is 0-based, so inserting at InStr's result puts the copy right after the
        ' first letter. For example, "M/d/yyyy" becomes "MM/d/yyyy" and then "MM/dd/yyyy".
        strDate = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        If InStr(strDate, "MM") <= 0 Then
            If InStr(strDate, "M") > 0 Then
                strDate = strDate.Insert(InStr(strDate, "M"), "M")
            End If
        End If
        If InStr(strDate, "dd") <= 0 Then
            If InStr(strDate, "d") > 0 Then
                strDate = strDate.Insert(InStr(strDate, "d"), "d")
            End If
        End If

        AstrStr = Glb0.GLB_GraphMesureDate.ToString(strDate)
        LblDate.Text = AstrStr & " " & Glb0.GLB_GraphMesureDate.ToString("T", System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat)

        fDrawGraphDoing = False

    End Sub

    ''' <summary>
    ''' Main render path for both screen and printer. The optional morePages is passed ByRef so the
    ''' printer path can report further pages back to the caller.
    ''' </summary>
    Private Sub DrawGraph(ByRef Dev As Object, ByRef Dev_back As Bitmap, ByRef DrawAll As Boolean, Optional ByRef PrintOption As String = "/NO_TEXT /NO_PRINTER", Optional ByRef morePages As Boolean = True)
        Dim i As Integer
        Dim j As Integer
        Dim AutoRange As Boolean = False
        ' Captured at entry, so only a file-range request pending when the draw started is cleared
        ' at the end.
        Dim FileRange As Boolean = fDrawGraphFromFile
        Dim idx As Short
        Dim dbg As Integer
        Dim fRefixMax As Boolean
        Dim fRefixMin As Boolean

        PrepareForDraw()
        ' With Option Strict Off, a nonzero InStr counts as True. An option string containing
        ' "/NO_PRINTER" draws to the screen, and any other string prints.
        If InStr(PrintOption, "/NO_PRINTER") Then
            If (fDrawGraphAutoRange = True) Then
                AutoRange = True
                For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                    ' Auto-ranges only analog items that are both visible and selected. The range
                    ' is then applied to the first valid main trace and to the first valid trace
                    ' in each reference set with that measurement number.
                    If Glb0.GLB_GrpMsrItm(i).Visible And Glb0.GLB_GrpMsrItm(i).Selected And Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.AnalogSignal Then
                        WGD.WGD_AutoRange(Glb0.GLB_GrpMsrItm(i).ShingouNo)
                        For j = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
                            If WGD.GLB_WaveMC.MesNo(j) = Glb0.GLB_GrpMsrItm(i).ShingouNo And WGD.WGDAT(j).DataValid Then
                                fRefixMax = False
                                fRefixMin = False
                                ChangeYRange(WGD.WGDAT(j), Glb0.GLB_GrpMsrItm(i).ShingouNo, WGD.WGDAT(j).RangeIdx, fRefixMax, fRefixMin)
                                Exit For
                            End If
                        Next
                        For dbg = 0 To 9
                            For j = LBound(WGD.GLB_WaveMCRef(dbg).MesNo) To UBound(WGD.GLB_WaveMCRef(dbg).MesNo)
                                If WGD.GLB_WaveMCRef(dbg).MesNo(j) = Glb0.GLB_GrpMsrItm(i).ShingouNo And WGD.WGDATRef(dbg, j).DataValid Then
                                    fRefixMin = False
                                    fRefixMax = False
                                    ChangeYRange(WGD.WGDATRef(dbg, j), Glb0.GLB_GrpMsrItm(i).ShingouNo, WGD.WGDATRef(dbg, j).RangeIdx, fRefixMin, fRefixMax)
                                    Exit For
                                End If
                            Next
                        Next

                    End If
                Next i

                ' After auto-ranging, each listed item's offset slider is centred: a range of 0 to
                ' 100 gives 50, and the stored scroll value gets the negation, -50.
                Dim idx_max = SelectObject.Items.Count - 1
                For i = 0 To idx_max
                    idx = GetCmbGrpMsrItmValue2No(SelectObject.Items.Item(i))
                    If idx >= 0 Then
                        '測定データなしの時動作しないようにする
                        SldYOff(idx).Value = CType((SldYOff(idx).Maximum - SldYOff(idx).Minimum) / 2, Integer) + SldYOff(idx).Minimum
                        VScrValue(idx).Value0 = -(CType((SldYOff(idx).Maximum - SldYOff(idx).Minimum) / 2, Integer) + SldYOff(idx).Minimum)
                    End If
                Next i
            End If

            WGD.WGD_DrawGraph(Dev, Dev_back, DrawAll, PrintOption)
        Else
            WGD.WGD_PrintGraph(Dev, Dev_back, morePages, DrawAll, PrintOption)
        End If


        DrawCurValue(0)
        DrawCurValue(1)

        DispResultGrid()
        DispStyleGrid()

        ' Re-applies the Y range for the item selected in SelectObject. It also gathers the widest
        ' RangeMin and RangeMax across its main and reference traces.
        Dim objectIdx = GetCmbGrpMsrItmValue2No(SelectObject.Text)
        If objectIdx >= 0 Then
            Dim Drawed = False
            Dim Dataset As Short
            Dim DatasetMax As Short
            For idx = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
                If WGD.GLB_WaveMC.MesNo(idx) = objectIdx And WGD.WGDAT(idx).DataValid Then
                    ChangeYRange(WGD.WGDAT(idx), objectIdx, WGD.WGDAT(idx).RangeIdx, False, False)
                    Drawed = True
                    Dataset = WGD.WGDAT(idx).RangeMin
                    DatasetMax = WGD.WGDAT(idx).RangeMax
                    Exit For
                End If
            Next
            For dbg = 0 To 9
                For idx = LBound(WGD.GLB_WaveMCRef(dbg).MesNo) To UBound(WGD.GLB_WaveMCRef(dbg).MesNo)
                    If WGD.GLB_WaveMCRef(dbg).MesNo(idx) = objectIdx And WGD.WGDATRef(dbg, idx).DataValid Then
                        ChangeYRange(WGD.WGDATRef(dbg, idx), objectIdx, WGD.WGDATRef(dbg, idx).RangeIdx, False, False)
                        If Drawed = False Then
                            Dataset = WGD.WGDATRef(dbg, idx).RangeMin
                            DatasetMax = WGD.WGDATRef(dbg, idx).RangeMax
                        End If
                        Drawed = True
                        If Dataset > WGD.WGDATRef(dbg, idx).RangeMin Then Dataset = WGD.WGDATRef(dbg, idx).RangeMin
                        If DatasetMax < WGD.WGDATRef(dbg, idx).RangeMax Then DatasetMax = WGD.WGDATRef(dbg, idx).RangeMax
                        Exit For
                    End If
                Next
            Next

            ' The scroll bars use negated limits, so the bar's range mirrors the slider and data
            ' ranges. For example, RangeMin -10 and RangeMax 50 give VScr(1) a Minimum of -50 and
            ' a Maximum of 10.
            VScr(0).Maximum = CType(-SldYOff(objectIdx).Maximum, Integer)
            VScr(0).Minimum = CType(-SldYOff(objectIdx).Minimum, Integer)
            ' Stored values are clamped into the new limits before SetVScrValue assigns them. A
            ' ScrollBar throws if its Value is set outside Minimum to Maximum.
            If VScrValue(objectIdx).Value0 > VScr(0).Maximum Then
                VScrValue(objectIdx).Value0 = VScr(0).Maximum
            ElseIf VScrValue(objectIdx).Value0 < VScr(0).Minimum Then
                VScrValue(objectIdx).Value0 = VScr(0).Minimum
            End If
            VScr(1).Maximum = CType(-Dataset, Int16)
            VScr(1).Minimum = CType(-DatasetMax, Int16)
            If VScrValue(objectIdx).Value1 > VScr(1).Maximum Then
                VScrValue(objectIdx).Value1 = VScr(1).Maximum
            ElseIf VScrValue(objectIdx).Value1 < VScr(1).Minimum Then
                VScrValue(objectIdx).Value1 = VScr(1).Minimum
            End If

            ' An empty selection text leaves the scroll bars untouched even when data was found.
            If SelectObject.Text = "" Then Drawed = False

            If Drawed = True Then
                SetVScrValue(CType(VScrValue(objectIdx).Value0, Integer), VScrValue(objectIdx).Value1, False)
            End If
        End If

        ' Clears only the flags that were set at entry and starts TimReSize after an auto-range or
        ' file-range draw.
        If AutoRange = True Then fDrawGraphAutoRange = False : TimReSize.Enabled = True
        If FileRange = True Then fDrawGraphFromFile = False : TimReSize.Enabled = True
    End Sub

    ''' <summary>
    ''' With SkipChangeEvent set, the scroll and change handlers are detached around the assignments
    ''' so setting values does not re-enter VScr_Scroll or VScr_Change. Otherwise the handlers fire
    ''' as for user input.
    ''' </summary>
    Private Sub SetVScrValue(ByVal Value0 As Integer, ByVal Value1 As Integer, Optional ByVal SkipChangeEvent As Boolean = False)
        If SkipChangeEvent = True Then
            For i As Short = 0 To 1
                RemoveHandler VScr(i).Scroll, AddressOf VScr_Scroll
                RemoveHandler VScr(i).ValueChanged, AddressOf VScr_Change
            Next
        End If
        VScr(0).Value = Value0
        VScr(1).Value = Value1
        If SkipChangeEvent = True Then
            For i As Short = 0 To 1
                AddHandler VScr(i).Scroll, AddressOf VScr_Scroll
                AddHandler VScr(i).ValueChanged, AddressOf VScr_Change
            Next
        End If
    End Sub
    ''' <summary>
    ''' Used for printed pages after the first. It runs the same preparation and auto-range as
    ''' DrawGraph, but without slider resets, and returns WGD's answer for whether more pages
    ''' follow.
    ''' </summary>
    Private Function DrawOtherText(ByRef Dev As Object, ByRef Dev_back As Bitmap, ByRef DrawAll As Boolean, Optional ByRef PrintOption As String = "/NO_TEXT /NO_PRINTER") As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim dbg As Integer
        PrepareForDraw()
        If (fDrawGraphAutoRange = True) Then
            For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                If Glb0.GLB_GrpMsrItm(i).Visible And Glb0.GLB_GrpMsrItm(i).Selected And Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.AnalogSignal Then
                    WGD.WGD_AutoRange(Glb0.GLB_GrpMsrItm(i).ShingouNo)
                    For j = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
                        If WGD.GLB_WaveMC.MesNo(j) = Glb0.GLB_GrpMsrItm(i).ShingouNo And WGD.WGDAT(j).DataValid Then
                            Dim fRefixMax = False
                            Dim fRefixMin = False
                            ChangeYRange(WGD.WGDAT(j), Glb0.GLB_GrpMsrItm(i).ShingouNo, WGD.WGDAT(j).RangeIdx, fRefixMax, fRefixMin)
                            Exit For
                        End If
                    Next
                    For dbg = 0 To 9
                        For j = LBound(WGD.GLB_WaveMCRef(dbg).MesNo) To UBound(WGD.GLB_WaveMCRef(dbg).MesNo)
                            If WGD.GLB_WaveMCRef(dbg).MesNo(j) = Glb0.GLB_GrpMsrItm(i).ShingouNo And WGD.WGDATRef(dbg, j).DataValid Then
                                Dim fRefixMax = False
                                Dim fRefixMin = False
                                ChangeYRange(WGD.WGDATRef(dbg, j), Glb0.GLB_GrpMsrItm(i).ShingouNo, WGD.WGDATRef(dbg, j).RangeIdx, fRefixMin, fRefixMax)
                                Exit For
                            End If
                        Next
                    Next

                End If
            Next i
        End If
        Return WGD.WGD_DrawOtherText(Dev, Dev_back, DrawAll, PrintOption)
    End Function
    ''' <summary>
    ''' Handlers are attached per call and removed in Finally, so repeated previews do not attach
    ''' them twice.
    ''' </summary>
    Private Sub fPreviewGraph()

        Try
            With Panaterm.ComDlgPreview
                .Document = PRD.pdoc
                AddHandler PRD.pdoc.PrintPage, AddressOf pdoc_PrintPage
                AddHandler PRD.pdoc.EndPrint, AddressOf pdoc_EndPrint
                PRD.pdoc.DefaultPageSettings.Landscape = False
                ' Resets fEndPage so the first rendered page is the graph.
                fEndPage = False
                .ShowDialog()
            End With

            ' Printing overwrites the shared scale factors with page-based values. They are reset
            ' to Picture1 and the screen is redrawn after the dialog closes.
            WGD.WGD_GrpScale_x = Picture1.Width / 1294
            WGD.WGD_GrpScale_y = Picture1.Height / (620 + GetCurHeight() + GetDigitalHeight(False))

            DrawGraph(Picture1Bitmap, Picture1Bitmap_back, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, GLB15.rm.GetString("WaveFormGraphic").ToString())
        Finally
            RemoveHandler PRD.pdoc.PrintPage, AddressOf pdoc_PrintPage
            RemoveHandler PRD.pdoc.EndPrint, AddressOf pdoc_EndPrint
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the preview, but sends the document straight to the printer without a dialog.
    ''' </summary>
    Private Sub fPrintGraph()
        Try

            AddHandler PRD.pdoc.PrintPage, AddressOf pdoc_PrintPage
            AddHandler PRD.pdoc.EndPrint, AddressOf pdoc_EndPrint
            PRD.pdoc.DefaultPageSettings.Landscape = False
            fEndPage = False
            PRD.pdoc.Print()
            WGD.WGD_GrpScale_x = Picture1.Width / 1294
            WGD.WGD_GrpScale_y = Picture1.Height / (620 + GetCurHeight() + GetDigitalHeight(False))

            DrawGraph(Picture1Bitmap, Picture1Bitmap_back, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, GLB15.rm.GetString("WaveFormGraphic").ToString())
        Finally
            RemoveHandler PRD.pdoc.PrintPage, AddressOf pdoc_PrintPage
            RemoveHandler PRD.pdoc.EndPrint, AddressOf pdoc_EndPrint
        End Try
    End Sub
    ''' <summary>
    ''' The first page draws the graph and sets fEndPage. Each later page draws text through
    ''' DrawOtherText until it returns False. Page scale uses 1400 by 1275 drawing units across the
    ''' printable area.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        WGD.WGD_GrpScale_x = ev.Graphics.VisibleClipBounds.Width / 1400
        '97,11,9
        Dim MsrItmMax As Short = 16
        Dim WGDAT() As WGD.WavGrpDat
        ReDim WGDAT(0)

        Dim DigitalOneHeight As Short

        WGD.WGD_Init(WGDAT(0))

        '97,11,9
        Dim DigitalHeight As Short
        DigitalOneHeight = 2
        If MsrItmMax > 0 Then
            DigitalHeight = CType(WGDAT(0).DigitalOneHeight * MsrItmMax / DigitalOneHeight + WGDAT(0).DigitalLastHeight + WGDAT(0).Analog2DigitalHeight - 50, Short)
        Else
            DigitalHeight = 0
        End If

        '99,5,10
        WGD.WGD_GrpScale_y = ev.Graphics.VisibleClipBounds.Height / 1275
        If fEndPage Then
            ev.HasMorePages = DrawOtherText(ev, Picture1Bitmap_back, True, "/PRINTER /TEXT")
            Exit Sub
        End If

        ' Because HasMorePages is a property passed ByRef, Visual Basic writes back whatever value
        ' DrawGraph leaves in morePages.
        DrawGraph(ev, Picture1Bitmap_back, True, "/PRINTER /TEXT", ev.HasMorePages)
        fEndPage = True

    End Sub
    ''' <summary>
    ''' Clears every per-job print flag, including the header and measurement flags for each cursor
    ''' index from 0 through RefCounts, so the next job starts from the first page.
    ''' </summary>
    Private Sub pdoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        WGD.CurTimePrint = False
        WGD.SubPrint = False
        WGD.TrgPrint = False
        For j As Integer = 0 To WGD.PV_PrintCursor.RefCounts
            WGD.CurHeaderPrint(j) = False
            For i As Integer = 0 To Glb0.GLB_GrpMsrItmCount - 1
                WGD.CurSokuteiPrint(j, i) = False
            Next i
        Next j
        fEndPage = False

    End Sub
    ''' <summary>
    ''' Finds which HScrCur bar raised the event by its position in the control array. Dragging the
    ''' thumb gives live updates and the end of a scroll commits the value; other scroll types are
    ''' ignored.
    ''' </summary>
    Private Sub HScrCur_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs)
        Dim Index As Short = Array.IndexOf(Me.HScrCur, eventSender)

        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                HScrCur_Scroll_Renamed(Index, eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                HScrCur_Change(Index, eventArgs.NewValue)
        End Select
    End Sub

    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        ' Nothing is painted until the first draw has created the bitmap.
        If Picture1Bitmap Is Nothing Then Exit Sub
        e.Graphics.DrawImage(Picture1Bitmap, 0, 0, Picture1Bitmap.Width, Picture1Bitmap.Height)
    End Sub
    Private Sub Picture1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Picture1.MouseEnter
        ' The cursor-setting pointer is shown only while the "Cursor_setting" tab is selected.
        Dim KeepPage = TSPage.SelectedTab.Name
        If KeepPage = "Cursor_setting" Then
            Picture1.Cursor = cur_cursor
        Else
            Picture1.Cursor = cur_mushi
        End If
    End Sub
    Private Sub HScrCur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim Index As Short = Array.IndexOf(Me.HScrCur, sender)
        ' sender.value is late bound, which Option Strict Off allows. Refresh repaints at once
        ' rather than waiting for the next paint cycle.
        HScrCur_Change(Index, sender.value)
        Picture1.Refresh()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Suppresses tooltips on disabled controls. Enabled is read late bound, and any
            ' exception is swallowed so the popup then shows normally.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the measurement cancel routine only while the Off control is enabled.
    ''' </summary>
    Public Sub ConnectError()
        If Off.Enabled = True Then CmdMesCancel_Click() '2008/04/08 GRAPH_RESEARCH
    End Sub

End Class
End Namespace

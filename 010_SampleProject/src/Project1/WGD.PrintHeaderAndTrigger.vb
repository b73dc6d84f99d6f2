' Prints the header and the trigger-condition tables of the waveform graph printout onto the
' printer graphics held by PRD. DrawHederText draws the title and the model/date line and records
' where the grid begins. DrawJoukenGrid then draws the main trigger table through TrigGrid and the
' A/B sub-condition table through SubTrigGrid, side by side from the same top. Vertical position
' travels in the ByRef Y offset, which is added to a top line of TopWright*2, while
' PRD.CurrentX/CurrentY act as a drawing cursor shared between the calls. Each drawing routine
' creates and disposes its own font and brush and shows any exception in a message box.
Option Strict Off
Option Explicit On
Imports System.Drawing
Namespace Project1
Partial Module WGD

    ''' <summary>
    ''' Adds two underlined-font heights and two regular-font heights to the caller's Y in total, so
    ''' the next block starts below the header. The title is always drawn at TopLine, whatever Y is
    ''' on entry.
    ''' </summary>
    Private Sub DrawHederText(ByRef PRD As PRD.PRDev, ByRef MC As MesCond, ByRef WGD As WavGrpDat, ByRef Y As Single)
        Dim grp As Graphics
        Dim draw_Brush As New Drawing.SolidBrush(Drawing.Color.Black)
        Dim sus_Font As Drawing.Font
        Dim sus_FontB As New Drawing.Font(PRD.Fontname, PRD.FontsizeH, FontStyle.Underline)
        sus_Font = New Drawing.Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)

        grp = PRD.Dev.Graphics
        Dim TopLine As Short
        ' TopWright*2 is converted to Short, and every position below is an offset from this line.
        TopLine = CShort(TopWright * 2)

        Try
            ' Y is advanced before anything is drawn, so the model/date line sits one underlined
            ' height plus one regular height below TopLine.
            Y = Y + (sus_FontB.GetHeight(PRD.Dev.Graphics) + sus_Font.GetHeight(PRD.Dev.Graphics))
            PRD.CurrentY = TopLine
            PRD.CurrentX = WGD.StartLine + 450
            grp.DrawString(rm.GetString("WaveFormGraphic"), sus_FontB, draw_Brush, grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            PRD.CurrentY = TopLine + Y
            ' The model/date line is shifted left by PV_PrintCursor.offX, while the title starts
            ' 450 units right of StartLine.
            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
            ' The model name goes through UTY_AstToNul, and the measurement date uses the "G"
            ' general pattern of the current culture, so the printed date format follows the
            ' machine's regional settings.
            grp.DrawString(rm.GetString("WGD_WGD_DrawText_ModelDate").ToString + rm.GetString("Colon").ToString + "     " + uty.UTY_AstToNul(GLB_KiSyuMei) + "  /  " + GLB_GraphMesureDate.ToString("G", System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat), sus_Font, draw_Brush, grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            PRD.CurrentX = WGD.StartLine
            Y = Y + sus_FontB.GetHeight(PRD.Dev.Graphics)
            PRD.CurrentY = TopLine + Y
            ' Stores the vertical position one underlined-font height below the model line in the
            ' shared PV_PrintCursor.
            PV_PrintCursor.gridstartP = PRD.CurrentY
            Y = Y + sus_Font.GetHeight(PRD.Dev.Graphics)
            PRD.CurrentY = TopLine + Y
            PRD.CurrentX = WGD.StartLine

            ' There is no Finally block, so disposal is repeated in the Catch. On failure, Y may
            ' already be partly advanced when the message box appears.
            sus_FontB.Dispose()
            sus_Font.Dispose()
            draw_Brush.Dispose()

        Catch ex As Exception
            sus_FontB.Dispose()
            sus_Font.Dispose()
            draw_Brush.Dispose()
            System.Windows.Forms.MessageBox.Show(ex.ToString, rm.GetString("WaveFormGraphic").ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Draws the trigger table and the sub-condition table at the same top, one beside the other,
    ''' using a font one size smaller, and leaves Y below them.
    ''' </summary>
    Private Sub DrawJoukenGrid(ByRef PRD As PRD.PRDev, ByRef MC As MesCond, ByRef WGD As WavGrpDat, ByRef Y As Single)
        Dim x As Integer, Line As Integer
        Dim TrgPrint2 As Integer
        x = TopWright * 2
        Y = Y + PV_PrintCursor.strHei

        ' When TrgPrint is already True, the cursor is not moved and the tables start wherever
        ' CurrentX/CurrentY were left.
        If TrgPrint = False Then
            PRD.CurrentY = x + Y
            PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
        End If

        Line = PRD.CurrentY
        Dim LineW As Integer
        ' Both callees catch their own exceptions, so the restore at the end of this method is
        ' reached and the font size is not left reduced.
        PRD.Fontsize -= 1

        ' Saves Y, rounded to a whole number because LineW is Integer, so SubTrigGrid can start
        ' its rows at the same vertical offset as TrigGrid.
        LineW = Y
        ' The return value is the trigger table's right edge, and SubTrigGrid moves CurrentX to
        ' it.
        TrgPrint2 = TrigGrid(PRD, x, Y)
        ' Rewinding CurrentY and Y puts the second table's top border and first row level with the
        ' first table's.
        PRD.CurrentY = Line
        Y = LineW
        ' The sub table always has six rows and the main table at most five, with the same row
        ' height. Y left by this call is therefore the lower of the two bottoms.
        SubTrigGrid(PRD, x, Y, TrgPrint2)
        ' SubTrigGrid leaves CurrentX at the second table's left edge, so it is reset to the
        ' page's left margin.
        PRD.CurrentX = WGD.StartLine
        PRD.Fontsize += 1
    End Sub

    ''' <summary>
    ''' Draws a two-column label/value table of trigger settings and returns its right edge
    ''' (CurrentX + 2*kMax). Y is advanced by the full table height.
    ''' </summary>
    Private Function TrigGrid(ByRef PRD As PRD.PRDev, ByRef Topline As Short, ByRef Y As Single) As Integer
        Dim text As String = ""
        Dim grp As Graphics
        Dim linewid As Integer
        Dim kMax As Integer
        Dim LowTxt As Integer
        Dim Jtxt As Integer, JitTxt As Integer, SubJtxt As Integer, fh As Integer
        grp = PRD.Dev.Graphics
        Dim draw_Brush As New Drawing.SolidBrush(Drawing.Color.Black)
        Dim sus_Font As New Drawing.Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        Try
            ' Row geometry: LowTxt is the text height and fh a quarter of it, both rounded to
            ' Integer. Each row is LowTxt + 2*fh tall. For example, a height of 40 gives fh 10 and
            ' 60-unit rows.
            LowTxt = sus_Font.GetHeight(PRD.Dev.Graphics)
            fh = sus_Font.GetHeight(PRD.Dev.Graphics) / 4
            linewid = PRD.CurrentY

            Dim Max As SizeF
            Max = grp.MeasureString(rm.GetString("FrmGraphSelect_FrmGraph_triggerCondition").ToString, sus_Font)
            ' Both columns get the width of the trigger-condition label plus 30, divided by
            ' WGD_GrpScale_x. For example, a measured width of 170 at scale 2 gives kMax 100.
            kMax = CInt((Max.Width + 30) / WGD_GrpScale_x)
            ' Jtxt runs from 0 to JitTxt inclusive, so there are five rows when trigger averaging
            ' is displayed and four otherwise.
            If Glb0.GLB_TrigAverageDisp Then
                JitTxt = 4
            Else
                JitTxt = 3
            End If

            For Jtxt = 0 To JitTxt
                Y = Y + fh
                PRD.CurrentY = Topline + Y
                For SubJtxt = 0 To 1
                    Select Case Jtxt
                        Case 0
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_Item")
                                ' Only the header row shades both columns (width kMax*2). Later
                                ' rows shade the label column alone. The shading starts fh above
                                ' the text so it fills the row from border to border.
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(kMax * 2), grpY((LowTxt + fh * 2)))
                            Else
                                text = rm.GetString("FrmGraphSelect_FrmGraph_Setting")
                            End If
                        Case 1
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_triggerPlace")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(kMax), grpY((LowTxt + fh * 2)))
                            Else
                                ' Value cells read from GLB_WaveMC through GetCmbIndex2Value. The
                                ' first argument differs per row (0, 1, 2, 6).
                                text = GetCmbIndex2Value(CShort(0), GLB_WaveMC.triger_position)
                            End If
                        Case 2
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_Singletrigger")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(kMax), grpY((LowTxt + fh * 2)))
                            Else
                                text = GetCmbIndex2Value(CShort(1), GLB_WaveMC.single_triger)
                            End If
                        Case 3
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_triggerCondition")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(kMax), grpY((LowTxt + fh * 2)))
                            Else
                                text = GetCmbIndex2Value(CShort(2), GLB_WaveMC.triger_condition)
                            End If
                        Case 4
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_triggerDataAverage")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(kMax), grpY((LowTxt + fh * 2)))
                            Else
                                text = GetCmbIndex2Value(CShort(6), GLB_WaveMC.triger_averageing)
                            End If
                        Case Else
                            text = ""
                    End Select
                    ' Column 0 text sits at CurrentX+10 and column 1 text at CurrentX+kMax+10.
                    grp.DrawString(text, sus_Font, draw_Brush, grpX(PRD.CurrentX + kMax * SubJtxt + 10), grpY(PRD.CurrentY))
                Next
                ' Moves past the text and the bottom padding, then draws the row's bottom border
                ' across both columns.
                Y = Y + (LowTxt + fh)
                PRD.CurrentY = Topline + Y
                grp.DrawLine(Pens.Black, grpX(PRD.CurrentX), grpY(PRD.CurrentY), grpX((PRD.CurrentX + kMax * 2)), grpY(PRD.CurrentY))
            Next
            ' The left, middle and right borders run from the table top (linewid) to the last
            ' row's bottom. The top border follows.
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX), grpY(linewid), grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX + kMax), grpY(linewid), grpX(PRD.CurrentX + kMax), grpY(PRD.CurrentY))
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX + kMax * 2), grpY(linewid), grpX(PRD.CurrentX + kMax * 2), grpY(PRD.CurrentY))

            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX), grpY(linewid), grpX(PRD.CurrentX + kMax * 2), grpY(linewid))
            ' Marks in the module flag that the trigger table has been drawn. DrawJoukenGrid
            ' checks this flag to decide whether to reposition the cursor.
            TrgPrint = True
            sus_Font.Dispose()
            draw_Brush.Dispose()
        Catch ex As Exception
            sus_Font.Dispose()
            draw_Brush.Dispose()
            System.Windows.Forms.MessageBox.Show(ex.ToString, rm.GetString("WaveFormGraphic").ToString)
        Finally
            ' Because this is in Finally, the right edge is returned even after an exception. If
            ' the failure came before kMax was set, kMax is 0 and the edge is just CurrentX.
            TrigGrid = CInt(PRD.CurrentX + kMax * 2)
        End Try
    End Function
    ''' <summary>
    ''' Draws a three-column table (label, A, B) of six rows starting at x = linewid, so its left
    ''' border coincides with the main table's right border.
    ''' </summary>
    Private Sub SubTrigGrid(ByRef PRD As PRD.PRDev, ByRef Topline As Short, ByRef Y As Single, ByRef linewid As Integer)
        Dim text As String = ""
        Dim grp As Graphics
        Dim K As Integer
        Dim LowTxt As Integer, fh As Integer
        Dim SigIdx As Integer
        Dim k2Max As Integer, k3Max As Integer
        Dim Jtxt As Integer, SubJtxt As Integer

        grp = PRD.Dev.Graphics
        Dim draw_Brush As New Drawing.SolidBrush(Drawing.Color.Black)
        Dim sus_Font As New Drawing.Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        Try
            LowTxt = sus_Font.GetHeight(PRD.Dev.Graphics)
            fh = sus_Font.GetHeight(PRD.Dev.Graphics) / 4
            K = PRD.CurrentY
            ' Moves the cursor to the right edge returned by TrigGrid. It is still there when this
            ' method ends.
            PRD.CurrentX = linewid
            Dim Max As SizeF
            Max = grp.MeasureString(rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject"), sus_Font)
            ' The label column width comes from the "Triggerobject" label, measured like kMax in
            ' TrigGrid.
            k2Max = CInt((Max.Width + 30) / WGD_GrpScale_x)
            Max = grp.MeasureString(GetCmbGrpMsrItmNo2Value(GLB_WaveMC.triger_object_A), sus_Font)
            ' The A and B columns share one width, taken from the text of trigger object A plus
            ' 30.
            k3Max = CInt((Max.Width + 30) / WGD_GrpScale_x)

            For Jtxt = 0 To 5
                Y = Y + fh
                PRD.CurrentY = Topline + Y
                For SubJtxt = 0 To 2
                    Select Case Jtxt
                        Case 0
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_SubCondition")
                                ' The header row shades all three columns (k2Max + 2*k3Max). The
                                ' other rows shade only the label column.
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(k2Max + k3Max * 2), grpY((LowTxt + fh * 2)))
                            ElseIf SubJtxt = 1 Then
                                text = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_A")
                            Else
                                text = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_B")
                            End If
                        Case 1
                            If SubJtxt = 0 Then
                                text = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(k2Max), grpY((LowTxt + fh * 2)))
                            ElseIf SubJtxt = 1 Then
                                text = GetCmbGrpMsrItmNo2Value(GLB_WaveMC.triger_object_A)
                            Else
                                text = GetCmbGrpMsrItmNo2Value(GLB_WaveMC.triger_object_B)
                            End If
                        Case 2
                            If SubJtxt = 0 Then
                                text = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(k2Max), grpY((LowTxt + fh * 2)))
                            ElseIf SubJtxt = 1 Then
                                text = GetCmbIndex2Value(CShort(3), GLB_WaveMC.triger_filter_A)
                            Else
                                text = GetCmbIndex2Value(CShort(3), GLB_WaveMC.triger_filter_B)
                            End If
                        Case 3
                            If SubJtxt = 0 Then
                                text = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(k2Max), grpY((LowTxt + fh * 2)))
                            Else
                                If SubJtxt = 1 Then
                                    ' The trigger level's format depends on the selected signal's
                                    ' TrgLevelKey. "ERROR DATA" and "WARNING DATA" use their own
                                    ' lookups. Otherwise, a signal with ShingouSize 1 uses lookup
                                    ' 1, and any other signal prints the raw level value.
                                    SigIdx = GetCmbGrpMsrItmNo2Index(GLB_WaveMC.triger_object_A)
                                    Select Case Glb0.GLB_GrpMsrItm(SigIdx).TrgLevelKey
                                        Case "ERROR DATA"
                                            text = GetCmbErrNo2Value(GLB_WaveMC.triger_level_A)
                                        Case "WARNING DATA"
                                            text = GetCmbWarningNo2Value(GLB_WaveMC.triger_level_A)
                                        Case Else
                                            If Glb0.GLB_GrpMsrItm(SigIdx).ShingouSize = 1 Then
                                                text = GetCmbIndex2Value(CShort(1), GLB_WaveMC.triger_level_A)
                                            Else
                                                ' Under Option Strict Off, the level is converted to
                                                ' text implicitly.
                                                text = GLB_WaveMC.triger_level_A
                                            End If
                                    End Select
                                Else
                                    SigIdx = GetCmbGrpMsrItmNo2Index(GLB_WaveMC.triger_object_B)
                                    Select Case Glb0.GLB_GrpMsrItm(SigIdx).TrgLevelKey
                                        Case "ERROR DATA"
                                            text = GetCmbErrNo2Value(GLB_WaveMC.triger_level_B)
                                        Case "WARNING DATA"
                                            text = GetCmbWarningNo2Value(GLB_WaveMC.triger_level_B)
                                        Case Else
                                            If Glb0.GLB_GrpMsrItm(SigIdx).ShingouSize = 1 Then
                                                text = GetCmbIndex2Value(CShort(1), GLB_WaveMC.triger_level_B)
                                            Else
                                                text = GLB_WaveMC.triger_level_B
                                            End If
                                    End Select
                                End If
                            End If
                        Case 4
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_Unit")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(k2Max), grpY((LowTxt + fh * 2)))
                            ElseIf SubJtxt = 1 Then
                                ' The unit comes from the measurement-item entry that matches the
                                ' trigger object for each column.
                                text = Glb0.GLB_GrpMsrItm(GetCmbGrpMsrItmNo2Index(GLB_WaveMC.triger_object_A)).Unit
                            Else
                                text = Glb0.GLB_GrpMsrItm(GetCmbGrpMsrItmNo2Index(GLB_WaveMC.triger_object_B)).Unit
                            End If
                        Case 5
                            If SubJtxt = 0 Then
                                text = rm.GetString("FrmGraphSelect_FrmGraph_Slope")
                                grp.FillRectangle(Brushes.LightGray, grpX(PRD.CurrentX), grpY((PRD.CurrentY - fh)), grpX(k2Max), grpY((LowTxt + fh * 2)))
                            ElseIf SubJtxt = 1 Then
                                text = GetCmbIndex2Value(CShort(4), GLB_WaveMC.triger_slope_A)
                            Else
                                text = GetCmbIndex2Value(CShort(4), GLB_WaveMC.triger_slope_B)
                            End If
                        Case Else
                            text = ""
                    End Select

                    ' The k2Max*SubJtxt offset is used for columns 0 and 1 only. Column 2 starts
                    ' after the label column and one value column, at k2Max+k3Max+10.
                    If SubJtxt <> 2 Then
                        grp.DrawString(text, sus_Font, draw_Brush, grpX(PRD.CurrentX + k2Max * SubJtxt + 10), grpY(PRD.CurrentY))
                    Else
                        grp.DrawString(text, sus_Font, draw_Brush, grpX(PRD.CurrentX + k3Max + k2Max + 10), grpY(PRD.CurrentY))
                    End If
                Next
                Y = Y + (LowTxt + fh)
                PRD.CurrentY = Topline + Y
                grp.DrawLine(Pens.Black, grpX(PRD.CurrentX), grpY(PRD.CurrentY), grpX((PRD.CurrentX + k2Max + k3Max * 2)), grpY(PRD.CurrentY))
            Next
            ' The top border sits at K, the table top. The vertical borders are at 0, k2Max,
            ' k2Max+k3Max and k2Max+2*k3Max from CurrentX.
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX), grpY(K), grpX(PRD.CurrentX + k2Max + k3Max * 2), grpY(K))
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX), grpY(K), grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            grp.DrawLine(Pens.Black, grpX((PRD.CurrentX + k2Max)), grpY(K), grpX((PRD.CurrentX + k2Max)), grpY(PRD.CurrentY))
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX + k2Max + k3Max), grpY(K), grpX((PRD.CurrentX + k2Max + k3Max)), grpY(PRD.CurrentY))
            grp.DrawLine(Pens.Black, grpX(PRD.CurrentX + k2Max + k3Max * 2), grpY(K), grpX(PRD.CurrentX + k2Max + k3Max * 2), grpY(PRD.CurrentY))
            ' Marks in the module flag that the sub-condition table has been drawn.
            SubPrint = True
            sus_Font.Dispose()
            draw_Brush.Dispose()
        Catch ex As Exception
            sus_Font.Dispose()
            draw_Brush.Dispose()
            System.Windows.Forms.MessageBox.Show(ex.ToString, rm.GetString("WaveFormGraphic").ToString)
        End Try

    End Sub

End Module
End Namespace

' Draws the Y-axis unit labels and scales for selected analog signals, the X scale and page
' numbers, and moves or toggles the waveform cursors and selection box. It also holds lookups that
' turn table numbers into display text. WGD_DrawScale draws the X scale from one master section
' and then calls scale_drawY. For each signal, scale_drawY searches the master data (WGDAT), then
' the ten reference sets (WGDATRef), and falls back to a blank scale. The module-level arrays
' WGDAT, WGDATRef, WGCS and the counter Page_Cnt are shared state across these routines.
Option Strict Off
Option Explicit On

Imports PRD

Namespace Project1
Partial Module WGD
	
	'-----------------------<< WGD_DrawGrp Work >>--------------------------------------------------------

	'for next/back btn select msr item
	
	'-----------------------<< DrawGrp procedures  >>--------------------------------------------------------
    '       DrawPageText
    '           - Draw Page number
    'Sub Function
    '       GetCmbIndex2Value
    '           - Get Cmnt(about Enumration Parameter) from GLB_HakeiCmb
    '       GetCmbGrpMsrItmNo2Value
    '           - Get ShortName (about Analog signal etc...) from GLB_GrpMsrItm
    '       GetCmbErrNo2Value
    '           - Get (No & Name ) from GLB_ErrorExplanationMain
	
    Private Sub scale_drawY(ByRef PRD As PRDev, ByRef MC As MesCond)
        ' Draws at most one Y scale per selected, visible analog signal. The master entry takes
        ' precedence, then the first valid reference entry in k order. If neither is valid, a
        ' freshly initialised scale carries the signal's short name and unit. Unit X positions are
        ' recomputed only for placements 1, 2 and 6.
        Dim i As Integer
        Dim j, k As Integer
        Dim Width As SizeF
        Dim font As Font
        Dim graphics_obj As Graphics
        Dim OrgIndex1, OrgIndex2 As Short
        ' One-element scratch array; only scale(0) is used, and only on the fallback path.
        Dim scale(0) As WavGrpDat

        'initalize Vertical Scale Disp Data
        OrgIndex1 = -1
        ' PRD.Fontsize is divided by 10 before the font is selected.
        font = AppFonts.SelectFont(PRD.Fontsize / 10.0!, False)

		' A Bitmap device gets its own Graphics object here, which must be disposed at the end.
		' Other devices lend theirs, so it is left open.
		If TypeName(PRD.Dev) = "Bitmap" Then
			graphics_obj = Graphics.FromImage(PRD.Dev)
		Else
			graphics_obj = PRD.Dev.Graphics
		End If

		'Apend
		For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm) 'Shomei
			' Signals that are unselected, hidden or not analog are skipped entirely.
			If GLB_GrpMsrItm(i).Selected = True And GLB_GrpMsrItm(i).Visible = True Then
				If GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.AnalogSignal Then
					' OrgIndex1 is the placement code for this signal. It picks the Select Case
					' branches below and, for non-Bitmap fallbacks, indexes WGDAT directly.
					OrgIndex1 = FrmGraph.GetPlace(GLB_GrpMsrItm(i).ShingouNo)
					'Set Range Next NO1
					OrgIndex2 = -1

					' Scans the master signal list for the first entry carrying the same signal
					' number.
					For j = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
						If GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMC.MesNo(j) Then


							'Set Display Range
							If WGDAT(j).DataValid = False Then
								' An invalid master entry ends the search with OrgIndex2 still -1.
								' This lets a reference entry or the fallback scale draw instead.
								Exit For
							End If
							OrgIndex2 = j  'Corresponding Number on MM
                            ' OrgIndex2 now holds the master index, which also blocks reference
                            ' entries from drawing a second scale below.
                            FrmGraph.SetRange(OrgIndex2, 1)

                            ' draw measurement axis1 information
                            Width = graphics_obj.MeasureString(WGDAT(j).YUnit, font)
                            ' Any placement other than 1, 2 or 6 keeps whatever YUnitPosX the
                            ' entry already had.
                            Select Case OrgIndex1
                                'Unit between X-axis and Y-axis without Multiple
                                Case 1, 6
                                    'Change calculate from "Width.Width * 20" to "Width.Width * 14" (because "20" maybe is too big relatively to PaperSize.)
                                    If TypeName(PRD.Dev) = "Bitmap" Then
                                        ' The label is shifted left in proportion to its share of
                                        ' the bitmap width. Example: text 50 wide on a 2000-wide
                                        ' bitmap gives 50/2000*14000 = 350, so YUnitPosX = EndLine
                                        ' + 137 - 350 = EndLine - 213.
                                        WGDAT(j).YUnitPosX = WGDAT(j).EndLine + 137 - Width.Width / PRD.Dev.Width * 14000
                                    Else
                                        ' On other devices the measured width is scaled by 14
                                        ' directly. Example: width 50 gives EndLine + 102 - 700 =
                                        ' EndLine - 598.
                                        WGDAT(j).YUnitPosX = WGDAT(j).EndLine + 102 - (Width.Width * 14)
                                    End If
                                Case 2
                                    If TypeName(PRD.Dev) = "Bitmap" Then ' when Paper A4 (Ax)
                                        WGDAT(j).YUnitPosX = WGDAT(j).EndLine + 70 - Width.Width / PRD.Dev.Width * 14000
                                    Else
                                        WGDAT(j).YUnitPosX = WGDAT(j).EndLine + 60 - (Width.Width * 14)
                                    End If
                            End Select

                            'Draw Unit  
                            DrawYScale(PRD, WGDAT(OrgIndex2))

                            Exit For
                        End If
                    Next j

                    'Set Range Next NO2

                    'for next/back btn select msr item
                    For k = 0 To 9
                        ' Repeats the search in each of the ten reference sets. Ranges and label
                        ' positions are set for every valid match, even when nothing is drawn for
                        ' it.
                        For j = LBound(GLB_WaveMCRef(k).MesNo) To UBound(GLB_WaveMCRef(k).MesNo)
                            If GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMCRef(k).MesNo(j) Then

                                If WGDATRef(k, j).DataValid = False Then
                                    ' Only this reference set's search stops; the next k is still
                                    ' checked.
                                    Exit For
                                End If
                                ' The reference range is set whether or not this entry ends up
                                ' drawn.
                                FrmGraph.SetRangeRef(k, j, 1)

                                ' draw measurement axis2 information
                                Width = graphics_obj.MeasureString(WGDATRef(k, j).YUnit, font)
                                Select Case OrgIndex1
                                    'Unit between X-axis and Y-axis without Multiple
                                    Case 1, 6
                                        'Change calculate from "Width.Width * 20" to "Width.Width * 14" (because "20" maybe is too big relatively to PaperSize.)
                                        If TypeName(PRD.Dev) = "Bitmap" Then
                                            WGDATRef(k, j).YUnitPosX = WGDATRef(k, j).EndLine + 137 - Width.Width / PRD.Dev.Width * 14000
                                        Else
                                            WGDATRef(k, j).YUnitPosX = WGDATRef(k, j).EndLine + 102 - (Width.Width * 14)
                                        End If
                                    Case 2
                                        If TypeName(PRD.Dev) = "Bitmap" Then ' when Paper A4 (Ax)
                                            WGDATRef(k, j).YUnitPosX = WGDATRef(k, j).EndLine + 70 - Width.Width / PRD.Dev.Width * 14000
                                        Else
                                            WGDATRef(k, j).YUnitPosX = WGDATRef(k, j).EndLine + 60 - (Width.Width * 14)
                                        End If
                                End Select

                                'Draw Unit
                                If OrgIndex2 = -1 Then  'Not deplicated with Master.
                                    ' Drawn only when neither the master nor an earlier reference
                                    ' set has drawn. Setting OrgIndex2 = j afterwards stops later
                                    ' sets from drawing a duplicate.
                                    DrawYScale(PRD, WGDATRef(k, j))
                                End If
                                'Record m# when deplicated with Master
                                OrgIndex2 = j
                                Exit For
                            End If
                        Next j
                    Next k

                    ' if no Master data. set master title to (Ref) information
                    If OrgIndex2 = -1 Then
                        ' Reached only when no master or reference entry was valid. WGD_Init
                        ' resets the scratch entry, so its line fields supply the geometry on the
                        ' Bitmap path.
                        WGD_Init(scale(0))
                        ' Short name and unit are joined with no separator.
                        scale(0).YUnit = GLB_GrpMsrItm(i).ShortName + GLB_GrpMsrItm(i).Unit
                        Width = graphics_obj.MeasureString(scale(0).YUnit, font)
                        ' For placements 0–3 on non-Bitmap devices, positions are copied from
                        ' WGDAT(OrgIndex1) and shifted by GraphOffX and GraphOffset. On Bitmap,
                        ' fixed offsets from the scratch entry's lines are used instead. An
                        ' OrgIndex1 matching no Case leaves the positions as WGD_Init set them.
                        Select Case OrgIndex1
                            Case 0
                                'print as same as Master data
                                If TypeName(PRD.Dev) = "Bitmap" Then
                                    scale(0).YUnitPosX = scale(0).StartLine - 125
                                    scale(0).YUnitPosY = scale(0).BotLine - 45
                                    scale(0).ScalePosX = scale(0).StartLine - 130
                                Else
                                    scale(0).YUnitPosX = WGDAT(OrgIndex1).YUnitPosX + GraphOffX
                                    scale(0).YUnitPosY = WGDAT(OrgIndex1).YUnitPosY + GraphOffset
                                    scale(0).ScalePosX = WGDAT(OrgIndex1).ScalePosX
                                End If
                            Case 1
                                'Ax change
                                If TypeName(PRD.Dev) = "Bitmap" Then
                                    scale(0).YUnitPosX = scale(0).EndLine + 137 - Width.Width / PRD.Dev.Width * 14000
                                    scale(0).YUnitPosY = scale(0).BotLine - 45
                                    scale(0).ScalePosX = scale(0).EndLine + 70
                                Else
                                    scale(0).YUnitPosX = WGDAT(OrgIndex1).YUnitPosX + GraphOffX
                                    scale(0).YUnitPosY = WGDAT(OrgIndex1).YUnitPosY + GraphOffset
                                    scale(0).ScalePosX = WGDAT(OrgIndex1).ScalePosX
                                End If
                            Case 2
                                'Ax change
                                If TypeName(PRD.Dev) = "Bitmap" Then
                                    scale(0).YUnitPosX = scale(0).EndLine + 70 - Width.Width / PRD.Dev.Width * 14000
                                    scale(0).YUnitPosY = scale(0).TopLine + 20 + 17
                                    scale(0).ScalePosX = scale(0).EndLine + 3
                                Else
                                    scale(0).YUnitPosX = WGDAT(OrgIndex1).YUnitPosX + GraphOffX
                                    scale(0).YUnitPosY = WGDAT(OrgIndex1).YUnitPosY + GraphOffset
                                    scale(0).ScalePosX = WGDAT(OrgIndex1).ScalePosX
                                End If
                            Case 3
                                'Ax change
                                If TypeName(PRD.Dev) = "Bitmap" Then
                                    scale(0).YUnitPosX = scale(0).StartLine - 65
                                    scale(0).YUnitPosY = scale(0).TopLine + 20 + 17
                                    scale(0).ScalePosX = scale(0).StartLine - 63
                                Else
                                    scale(0).YUnitPosX = WGDAT(OrgIndex1).YUnitPosX + GraphOffX
                                    scale(0).YUnitPosY = WGDAT(OrgIndex1).YUnitPosY + GraphOffset
                                    scale(0).ScalePosX = WGDAT(OrgIndex1).ScalePosX
                                End If
                            ' Placements 4 and 5 ignore the device type and put the scale at the
                            ' unit label's X position.
                            Case 4
                                'Forced
                                scale(0).YUnitPosX = scale(0).EndLine - 125 - (10 * 3)
                                scale(0).YUnitPosY = scale(0).TopLine + 20 + 17
                                scale(0).ScalePosX = scale(0).YUnitPosX
                            Case 5
                                'Forced
                                scale(0).YUnitPosX = scale(0).StartLine - 50
                                scale(0).YUnitPosY = scale(0).TopLine + 20 + 17
                                scale(0).ScalePosX = scale(0).YUnitPosX
                            Case 6
                                'Ax = 1
                                If TypeName(PRD.Dev) = "Bitmap" Then
                                    ' Same proportional shift as the master entry for placement 6.
                                    ' The non-Bitmap constant here is 117 rather than 102.
                                    scale(0).YUnitPosX = scale(0).EndLine + 137 - Width.Width / PRD.Dev.Width * 14000
                                Else
                                    scale(0).YUnitPosX = scale(0).EndLine + 117 - (Width.Width * 14)
                                End If
                                scale(0).YUnitPosY = scale(0).BotLine - 45
                                scale(0).ScalePosX = scale(0).EndLine + 3
                        End Select
                        ' The fallback scale is drawn with ScaleDispSw cleared, whereas master and
                        ' reference entries keep their own value.
                        scale(0).ScaleDispSw = 0
                        DrawYScale(PRD, scale(0))
                    End If
                End If
            End If
        Next i

        ' Disposes only the Graphics created above for a Bitmap, never a borrowed one.
        If TypeName(PRD.Dev) = "Bitmap" Then
            graphics_obj.Dispose()
        End If
    End Sub

    '-----------------------<< Draw X-Scale string >>--------------------------------------------------------
    Public Sub WGD_DrawScale(ByRef PRD As PRDev, ByRef MC As MesCond)
        ' The X scale is drawn from at most one section: the first valid WGDAT entry whose signal
        ' is selected. The Y scales are drawn afterwards in every case, even if no section
        ' qualified.
        Dim i As Short
        Dim SectNum As Short

        'serch data
        For SectNum = LBound(WGDAT) To UBound( WGDAT)
            If WGDAT(SectNum).DataValid = True Then
                'check get master data line
                Dim grpselflg As Boolean = False

                For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                    ' Only the first item carrying this signal number decides selection; a signal
                    ' with no item counts as unselected.
                    If GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMC.MesNo(SectNum) Then
                        grpselflg = GLB_GrpMsrItm(i).Selected
                        Exit For
                    End If
                Next i
                ' Stops after one X scale so later valid sections do not redraw it.
                If grpselflg = True Then
                    'get master  line numer
                    'draw x sclemaser data
                    scale_drawX(PRD, MC, WGDAT(SectNum))
                    'exit i
                    Exit For
                End If

            End If
        Next SectNum

        'draw y scale
        scale_drawY(PRD, MC)

    End Sub

    '-----------------------<< Draw "Page *Number*" >>----------------------------------------------------
    Private Sub DrawPageText(ByRef PRD As PRDev)   'Draw Page Number
        ' Draws the incremented page counter at fixed position (690, 1235), converted through grpX
        ' and grpY. The font and brush are created per call and disposed on both the success and
        ' the error path.
        Dim brush As SolidBrush
        Dim partfont As Font
        Dim graphics_obj As Graphics

        brush = New SolidBrush(System.Drawing.Color.Black)
        partfont = New Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        If TypeName(PRD.Dev) = "Bitmap" Then
            graphics_obj = Graphics.FromImage(PRD.Dev)
        Else
            graphics_obj = PRD.Dev.Graphics
        End If
        'for Rtc bug LINE = 8657
        Try
            Dim dev As Object
            dev = PRD.Dev
            'draw parttext on Bitmap
            PRD.CurrentY = 1235
            PRD.CurrentX = 690
            ' Page_Cnt is shared state, so each call advances the number even if drawing then
            ' fails.
            Page_Cnt = Page_Cnt + 1
            graphics_obj.DrawString(CStr(Page_Cnt), partfont, brush, grpX(PRD.CurrentX), grpY(PRD.CurrentY))
            partfont.Dispose()
            brush.Dispose()
        Catch ex As Exception
            partfont.Dispose()
            brush.Dispose()
            ' Errors are reported in a message box instead of being thrown back to the caller.
            System.Windows.Forms.MessageBox.Show(ex.ToString(), rm.GetString("WaveFormGraphic").ToString())
        Finally
            ' As in scale_drawY, only a Graphics created from a Bitmap is disposed.
            If TypeName(PRD.Dev) = "Bitmap" Then
                graphics_obj.Dispose()
            End If
        End Try
    End Sub

    '-----------------------<< Draw Table Code Value >>----------------------------------------------------
    Private Function GetCmbIndex2Value(ByRef Typ As Short, ByRef Index As Short) As String  '(Get Cmnt(about Enumration Parameter) from GLB_HakeiCmb)
        ' Negative Typ or Index returns the resource string FrmGraphSelect_FrmGraph_Hifn3. Upper
        ' bounds are not checked, so callers must keep both within GLB_HakeiCmb.
        Dim i As Short
        Dim Temp As String

        'Make Cmnt from Typ & Index form HakeiCMB()
        If (Typ < 0 OrElse Index < 0) Then
            Return rm.GetString("FrmGraphSelect_FrmGraph_Hifn3")
        End If
        Temp = GLB_HakeiCmb(Typ, Index).Cmnt

        GetCmbIndex2Value = Temp
    End Function

    ''' <summary>
    ''' Scans every item without stopping, so the last item with a matching signal number wins.
    ''' Returns an empty string when none match.
    ''' </summary>
    Private Function GetCmbGrpMsrItmNo2Value(ByRef No As Short) As String    '(Get ShortName (about Analog signal etc...) from GLB_GrpMsrItm)
        Dim i As Short
        Dim Temp As String

        Temp = ""
        'Make Short Name 1
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).ShingouNo = No Then
                Temp = GLB_GrpMsrItm(i).ShortName
            End If
        Next i

        GetCmbGrpMsrItmNo2Value = Temp
    End Function

    ''' <summary>
    ''' Same scan as GetCmbGrpMsrItmNo2Value but returns the position: the last match, or -1 when
    ''' none match.
    ''' </summary>
    Private Function GetCmbGrpMsrItmNo2Index(ByRef No As Short) As Short
        Dim i As Short
        Dim Temp As Short

        Temp = -1
        'Make Short Name 1
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).ShingouNo = No Then
                Temp = i
            End If
        Next i

        GetCmbGrpMsrItmNo2Index = Temp
    End Function

    ''' <summary>
    ''' Returns the first matching error as "No(Name)", e.g. No 12 with name "Overload" gives
    ''' "12(Overload)". Returns an empty string when no entry matches.
    ''' </summary>
    Private Function GetCmbErrNo2Value(ByRef No As Integer) As String  '(Get Error(No & Name) from GLB_ErrorExplanationMain)
        Dim i As Short
        Dim Temp As String

        Temp = ""

        For i = 0 To GLB_ErrorExplanationMain.Length - 1
            If GLB_ErrorExplanationMain(i).No = No Then
                Temp = GLB_ErrorExplanationMain(i).No.ToString() & "(" & GLB_ErrorExplanationMain(i).Name & ")"
                Exit For
            End If
        Next i

        GetCmbErrNo2Value = Temp
    End Function

    ''' <summary>
    ''' Same first-match lookup as GetCmbErrNo2Value, but the number is formatted through
    ''' Uty.UTY_Hex2 before the name is appended.
    ''' </summary>
    Private Function GetCmbWarningNo2Value(ByRef No As Integer) As String  '(Get Warning(No & Name) from GLB_WarningExplanation)
        Dim i As Short
        Dim Temp As String

        Temp = ""

        For i = 0 To GLB_WarningExplanation.Length - 1
            If GLB_WarningExplanation(i).No = No Then
                Temp = Uty.UTY_Hex2(GLB_WarningExplanation(i).No) & "(" & GLB_WarningExplanation(i).Name & ")"
                Exit For
            End If
        Next i

        GetCmbWarningNo2Value = Temp
    End Function

    Public Function WGD_CursorTime(ByRef Index As Short) As Decimal
        ' Cursor time = rounded sample position × sample_time × sample_unit × 1000. Example:
        ' position 250, sample_time 2, sample_unit 0.001 gives 250 × 2 = 500.
        Dim CsrPos As Integer
        Dim TmpTime As Single
        ' CInt rounds a fractional position to the nearest integer, with halves going to the even
        ' neighbour.
        CsrPos = CInt(WGCS(Index).XPosition)
        TmpTime = GLB_WaveMC.sample_time * GLB_WaveMC.sample_unit * 1000
        WGD_CursorTime = CsrPos * TmpTime
    End Function

    Public Function WGD_CursorValue(ByRef WGD As WavGrpDat, ByRef Index As Short) As Double
        ' Reads the sample at the cursor's X position, so the position must lie within the bounds
        ' of YData.
        WGD_CursorValue = WGD.YData(WGCS(Index).XPosition)
    End Function

    Public Sub WGD_DrawCursor(ByRef Dev As Object, ByRef Dev_back As Object, ByRef Index As Short, ByRef XPos As Short)
        ' Opens an edit device sized 1144 x 615. DrawCursor is called with False before the
        ' position changes and with True after, with WGDAT(0) as the geometry reference. PRD_Close
        ' must follow every PRD_Open.
        Dim PRD As PRDev

        'Cursor Change
        PRD_Open(PRD, Dev, Dev_back, 1144, 615, "/EDIT")
        DrawCursor(PRD, WGDAT(0), WGCS, False)
        WGCS(Index).XPosition = XPos
        DrawCursor(PRD, WGDAT(0), WGCS, True)
        PRD_Close(PRD)
    End Sub

    Public Sub WGD_EnableCursor(ByRef SW As Boolean)
        ' Exactly two cursors, 0 and 1, are switched together.
        WGCS(0).Enabled = SW
        WGCS(1).Enabled = SW
    End Sub

    'for Graph change box
    Public Sub WGD_DrawBox(ByRef Dev As Object, ByRef Dev_back As Object _
                 , ByRef Dev_boxback As Object, ByVal XPosFrom As Short, ByVal YPosFrom As Short _
                 , ByVal XPosTo As Short, ByVal YPosTo As Short)
        ' The box device is attached before drawing, then DrawBox runs with False and then True on
        ' the same coordinates. The device is closed afterwards, as in WGD_DrawCursor.
        Dim PRD As PRDev

        PRD_Open(PRD, Dev, Dev_back, 1144, 615, "/EDIT")
        'for draw box before
        PRD_SetDevBoxBefore(PRD, Dev_boxback)

        XPosFrom = XPosFrom
        XPosTo = XPosTo
        YPosFrom = YPosFrom
        YPosTo = YPosTo

        DrawBox(PRD, WGDAT(0), XPosFrom, YPosFrom, XPosTo, YPosTo, False)
        'Cursor Change
        DrawBox(PRD, WGDAT(0), XPosFrom, YPosFrom, XPosTo, YPosTo, True)
        PRD_Close(PRD)
    End Sub

    Private Sub CopyMajorPrm(ByRef Dst As WavGrpDat, ByRef Src As WavGrpDat)
        'Copy Parameter to (Objective means x1 or x2 <- SrcMesNo)
        Dst.MultX = Src.MultX
        ' Only these five scaling and display fields are copied; every other field of Dst keeps
        ' its value.
        Dst.OffX = Src.OffX
        Dst.ScaleY = Src.ScaleY
        Dst.OffY = Src.OffY
        Dst.DispDev = Src.DispDev
    End Sub

End Module
End Namespace

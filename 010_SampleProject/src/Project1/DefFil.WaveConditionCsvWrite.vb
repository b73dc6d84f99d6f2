Imports Gantry
Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Module DefFil
#Region "ĢKäįāgA[pómĀŹüļ[`(v17.2.1)"
#Region "csv`"
    ''' <summary>ģOtf[^NāŠēÍĖoÍæöpķįóplvV[W</summary>
    ''' <param name="sw">góplCu¶Ýįępur‚ÛĖĖX</param>
    ''' <remarks>āŠšSf[^ðoÍäŲÖ</remarks>
    Private Sub PutWAVEGRAPHCONDITIONVER5_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' Writes the condition block for the live capture as one CSV row per setting, in the order
        ' shown. Trailing commas pad each row to MAXITEMNUM fields: the label, its values, then
        ' empty fields.
        Const MAXITEMNUM As Integer = 20

        ' Ct walks each array in turn. DspCt counts the requested signals and also sets how many
        ' leading slots every per-signal row below fills.
        Dim Ct As Short
        Dim j As Short
        Dim DspCt As Short
        ' TempS builds one comma-joined list at a time and is cleared before each new list starts.
        Dim TempS As String
        Dim Temp As String
        ' TempX holds the trailing-comma count for the row about to be printed. It is set again
        ' before every PrintLine, so one row's width never carries into the next.
        Dim TempX As Short

        DspCt = 0

        ' Formatting with JPNCulture keeps this text the same whatever the user's regional
        ' settings are.
        Temp = GLB_WaveMC.sample_unit.ToString("g", JPNCulture)
        ' A label plus one value leaves 18 empty fields, and "".PadRight(18, ","c) yields exactly
        ' 18 commas.
        TempX = MAXITEMNUM - 2
        ' The label and the date make two fields, and 18 commas follow. The date uses the same
        ' fixed pattern and culture as the header line written when the file is opened.
        sw.PrintLine("WAVE GRAPH DATE" & "," & GLB_GraphMesureDate.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture) & "".PadRight(TempX, ","c))

        ' Only the number of set MesReq flags is kept, not their positions.
        For Ct = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
            ' Any True entry adds one, whatever its index. Flags set at positions 1, 4 and 5 still
            ' give DspCt 3.
            If GLB_WaveMC.MesReq(Ct) Then
                DspCt = DspCt + 1
            End If
        Next Ct

        TempX = MAXITEMNUM - 2
        ' DspCt is written as plain integer text. With three flags set, the row is the label, 3
        ' and 18 commas.
        sw.PrintLine("WAVE GRAPH NUM" & "," & DspCt & "".PadRight(TempX, ","c))

        TempS = ""
        ' The separator is keyed on the index, not on TempS. A list whose slots are all empty
        ' still keeps one field per element, so DspCt 0 with UBound 7 gives seven bare commas,
        ' which is eight empty fields.
        For Ct = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            If Ct > LBound(GLB_WaveMC.MesNo) Then TempS = TempS & ","
            ' Slots 0 to DspCt-1 are written as a prefix, whichever positions the MesReq flags
            ' hold. Later slots stay empty but still get their separator.
            If Ct < DspCt Then
                ' Each value goes in as text through the & conversion, with no quoting.
                TempS = TempS & GLB_WaveMC.MesNo(Ct)
            End If
        Next

        ' The list fills UBound+1 fields, so the label, the list and TempX commas add up to 20
        ' fields. For example, with UBound 7 and DspCt 3 the list is "a,b,c,,,,," (8 fields) and
        ' 11 commas follow.
        TempX = MAXITEMNUM - (UBound(GLB_WaveMC.MesNo) + 2)
        ' Clamped to zero because PadRight throws on a negative width, which 20 or more entries
        ' would give. Such a row then runs past 20 fields.
        If TempX <= 0 Then
            TempX = 0
        End If
        sw.PrintLine("WAVE GRAPH SIGNALNO" & "," & TempS & "".PadRight(TempX, ","c))

        ' The label, unit and time make three fields, so 17 commas follow. In A6 mode the limit is
        ' a fourth field, and the row is padded with 16 commas.
        TempX = MAXITEMNUM - 3
        ' In A6 mode the sampling row also carries GLB_SampleLimit.
        If GLB_SaveMode_WGD = AmpMode.A6 Then
            ' Temp was formatted once above and is reused here. sample_time and GLB_SampleLimit
            ' are converted by & without JPNCulture.
            sw.PrintLine("WAVE GRAPH SAMPLING" & "," & Temp & "," & GLB_WaveMC.sample_time & "," & GLB_SampleLimit & "".PadRight(TempX - 1, ","c))
        Else
            sw.PrintLine("WAVE GRAPH SAMPLING" & "," & Temp & "," & GLB_WaveMC.sample_time & "".PadRight(TempX, ","c))
        End If

        ' The label plus position, single trigger and condition make four fields, leaving 16
        ' commas. In A6 mode averaging is appended and the row is padded with 15.
        TempX = MAXITEMNUM - 4
        ' In A6 mode the trigger row also carries the averaging setting.
        If GLB_SaveMode_WGD = AmpMode.A6 Then
            sw.PrintLine("WAVE GRAPH TRIGERSET" & "," & GLB_WaveMC.triger_position & "," & GLB_WaveMC.single_triger _
                              & "," & GLB_WaveMC.triger_condition & "," & GLB_WaveMC.triger_averageing & "".PadRight(TempX - 1, ","c))
        Else
            sw.PrintLine("WAVE GRAPH TRIGERSET" & "," & GLB_WaveMC.triger_position & "," & GLB_WaveMC.single_triger _
                          & "," & GLB_WaveMC.triger_condition & "".PadRight(TempX, ","c))
        End If
        ' Sub-settings A and B each hold object, filter, level, slope and delay, so five values
        ' leave 14 empty fields.
        TempX = MAXITEMNUM - 6
        sw.PrintLine("WAVE GRAPH SUBSET_A" & "," & GLB_WaveMC.triger_object_A & "," & GLB_WaveMC.triger_filter_A & "," & GLB_WaveMC.triger_level_A _
                          & "," & GLB_WaveMC.triger_slope_A & "," & GLB_WaveMC.triger_delay_A & "".PadRight(TempX, ","c))
        TempX = MAXITEMNUM - 6
        sw.PrintLine("WAVE GRAPH SUBSET_B" & "," & GLB_WaveMC.triger_object_B & "," & GLB_WaveMC.triger_filter_B & "," & GLB_WaveMC.triger_level_B _
                          & "," & GLB_WaveMC.triger_slope_B & "," & GLB_WaveMC.triger_delay_B & "".PadRight(TempX, ","c))

        TempS = ""
        ' Range values follow the same prefix order as SIGNALNO, so slot k here pairs with slot k
        ' of the SIGNALNO row.
        For Ct = LBound(WGDAT) To UBound(WGDAT)
            If Ct > LBound(WGDAT) Then TempS = TempS & ","
            If Ct < DspCt Then
                TempS = TempS & WGDAT(Ct).RangeIdx
            End If
        Next

        ' The padding is sized from WGDAT, not MesNo. If UBound(WGDAT) were 5, the list would hold
        ' 6 fields and 13 commas would follow, giving 20.
        TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
        If TempX <= 0 Then
            TempX = 0
        End If
        sw.PrintLine("WAVE GRAPH RANGE" & "," & TempS & "".PadRight(TempX, ","c))

        TempS = ""
        ' OffY uses the same prefix rule, so the offset of trace k lands in field k+2 of the row,
        ' counting the label as field 1.
        For Ct = LBound(WGDAT) To UBound(WGDAT)
            If Ct > LBound(WGDAT) Then TempS = TempS & ","
            If Ct < DspCt Then
                TempS = TempS & WGDAT(Ct).OffY
            End If
        Next

        TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
        If TempX <= 0 Then
            TempX = 0
        End If
        sw.PrintLine("WAVE GRAPH OFFSET" & "," & TempS & "".PadRight(TempX, ","c))

        ' The label, OffX, MultX and TimeScr_Position make four fields, leaving 16 commas.
        TempX = MAXITEMNUM - 4
        ' The time axis offset and scale come from the first trace only.
        sw.PrintLine("WAVE GRAPH TIME" & "," & WGDAT(0).OffX & "," & WGDAT(0).MultX _
                          & "," & TimeScr_Position & "".PadRight(TempX, ","c))

        TempS = ""
        ' The visibility, colour and thickness rows repeat the range loop exactly and differ only
        ' in the WGDAT member read.
        For Ct = LBound(WGDAT) To UBound(WGDAT)
            If Ct > LBound(WGDAT) Then TempS = TempS & ","
            If Ct < DspCt Then
                TempS = TempS & WGDAT(Ct).ChkDsp
            End If
        Next

        TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
        If TempX <= 0 Then
            TempX = 0
        End If
        sw.PrintLine("WAVE GRAPH DISP" & "," & TempS & "".PadRight(TempX, ","c))

        TempS = ""
        For Ct = LBound(WGDAT) To UBound(WGDAT)
            If Ct > LBound(WGDAT) Then TempS = TempS & ","
            If Ct < DspCt Then
                TempS = TempS & WGDAT(Ct).ColPlot
            End If
        Next

        TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
        If TempX <= 0 Then
            TempX = 0
        End If
        sw.PrintLine("WAVE GRAPH COLOR" & "," & TempS & "".PadRight(TempX, ","c))

        TempS = ""
        For Ct = LBound(WGDAT) To UBound(WGDAT)
            If Ct > LBound(WGDAT) Then TempS = TempS & ","
            If Ct < DspCt Then
                TempS = TempS & WGDAT(Ct).Thick
            End If
        Next

        TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
        If TempX <= 0 Then
            TempX = 0
        End If
        sw.PrintLine("WAVE GRAPH BOLD" & "," & TempS & "".PadRight(TempX, ","c))

        TempX = MAXITEMNUM - 2
        ' Smoothing closes the block with the label, one count and 18 commas.
        sw.PrintLine("WAVE GRAPH SMOOTHING" & "," & GLB_SmoothingCount & "".PadRight(TempX, ","c))
    End Sub
    ''' <summary>ģOtf[^NāŠæťé=óplvV[W</summary>
    ''' <param name="sw">góplCu¶Ýįępur‚ÛĖĖX</param>
    ''' <remarks>āŠšSf[^ðoÍäŲÖ</remarks>
    Private Sub PutWAVEGRAPHCONDITIONVER5_REF_CSV(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef RefNo As Short)
        ' Writes the display rows for reference waveform RefNo, which is zero-based. RefNo + 1
        ' formatted "00" gives the label, so RefNo 0 writes "WAVE REF01 GRAPH NUM".
        Const MAXITEMNUM As Integer = 20

        Dim Ct As Short
        Dim j As Short
        Dim DspCt As Short
        Dim TempS As String
        Dim Temp As String
        Dim TempX As Short

        DspCt = 0
        ' GLB_WaveMCRef(RefNo) must exist. A RefNo outside its bounds raises
        ' IndexOutOfRangeException before any row is written for this reference.
        For Ct = LBound(GLB_WaveMCRef(RefNo).MesReq) To UBound(GLB_WaveMCRef(RefNo).MesReq)
            If GLB_WaveMCRef(RefNo).MesReq(Ct) Then
                DspCt = DspCt + 1
            End If
        Next Ct

        TempX = MAXITEMNUM - 2
        ' Format pads to at least two digits, so RefNo 9 gives REF10 and RefNo 99 would give
        ' REF100.
        sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH NUM" & "," & DspCt & "".PadRight(TempX, ","c))
        ' With no requested signals, only the NUM row is written for this reference.
        If DspCt <> 0 Then
            TempS = ""
            ' Here the separator test is on TempS, not on the index. DspCt is at least 1 inside
            ' this branch, so slot 0 is appended first. As long as that value renders as non-empty
            ' text, every later element gets its comma and the list still has UBound+1 fields.
            For Ct = LBound(GLB_WaveMCRef(RefNo).MesNo) To UBound(GLB_WaveMCRef(RefNo).MesNo)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & GLB_WaveMCRef(RefNo).MesNo(Ct)
                End If
            Next

            ' The width comes from the live GLB_WaveMC.MesNo bound, not from the reference's own
            ' MesNo. The row totals 20 fields only when both arrays share one upper bound.
            TempX = MAXITEMNUM - (UBound(GLB_WaveMC.MesNo) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH SIGNALNO" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            ' The first index of WGDATRef selects the reference and the second selects the signal.
            For Ct = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    ' Only row RefNo of WGDATRef is read, and other references are left out of
                    ' this block.
                    TempS = TempS & WGDATRef(RefNo, Ct).ChkDsp
                End If
            Next

            ' The width uses the signal dimension of WGDATRef. With that upper bound at 5, 13
            ' commas would follow the six list fields.
            TempX = MAXITEMNUM - (UBound(WGDATRef, 2) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH DISP" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            For Ct = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    ' Colours follow the same prefix rule as visibility, so column k of DISP and
                    ' of COLOR describe the same reference signal.
                    TempS = TempS & WGDATRef(RefNo, Ct).ColPlot
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDATRef, 2) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH COLOR" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            For Ct = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDATRef(RefNo, Ct).Thick
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDATRef, 2) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            ' No range, offset, time or smoothing rows are written for a reference, so BOLD is its
            ' last row.
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH BOLD" & "," & TempS & "".PadRight(TempX, ","c))
        End If
    End Sub
    ''' <param name="sw">góplCu¶Ýįępur‚ÛĖĖX</param>
    ''' <remarks>status āŠšSf[^ðoÍäŲÖ</remarks>
    Private Sub PutWAVEGRAPHSTATUSVER5_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' Writes the status block for the live capture. It repeats the condition rows under
        ' "STATUS" labels but leaves out the range, offset, time and smoothing rows.
        Const MAXITEMNUM As Integer = 20

        Dim Ct As Short
        Dim j As Short
        Dim DspCt As Short
        Dim TempS As String
        Dim Temp As String
        Dim TempX As Short

        DspCt = 0

        ' Temp is formatted before the count and before the DspCt guard, so it is computed even
        ' when only the NUM row is written.
        Temp = GLB_WaveMC.sample_unit.ToString("g", JPNCulture)

        For Ct = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
            If GLB_WaveMC.MesReq(Ct) Then
                DspCt = DspCt + 1
            End If
        Next Ct

        TempX = MAXITEMNUM - 2
        ' The NUM row is written even when DspCt is 0, so this block always has at least this one
        ' row.
        sw.PrintLine("WAVE GRAPH STATUS NUM" & "," & DspCt & "".PadRight(TempX, ","c))

        ' With no requested signals, only the NUM row is written.
        If DspCt <> 0 Then
            TempS = ""
            For Ct = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                ' The TempS test gives the same separators as the index test in the condition
                ' block because slot 0 is written first whenever DspCt is nonzero.
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & GLB_WaveMC.MesNo(Ct)
                End If
            Next

            ' This width comes from the same MesNo array that filled the list, so label, list and
            ' padding add up to 20 fields whenever that array has fewer than 19 elements.
            TempX = MAXITEMNUM - (UBound(GLB_WaveMC.MesNo) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE GRAPH STATUS SIGNALNO" & "," & TempS & "".PadRight(TempX, ","c))

            TempX = MAXITEMNUM - 3
            ' The A6 rule and comma counts match the condition block's sampling row: 17 commas, or
            ' 16 with the limit.
            If GLB_SaveMode_WGD = AmpMode.A6 Then
                sw.PrintLine("WAVE GRAPH STATUS SAMPLING" & "," & Temp & "," & GLB_WaveMC.sample_time & "," & GLB_SampleLimit & "".PadRight(TempX - 1, ","c))
            Else
                sw.PrintLine("WAVE GRAPH STATUS SAMPLING" & "," & Temp & "," & GLB_WaveMC.sample_time & "".PadRight(TempX, ","c))
            End If

            TempX = MAXITEMNUM - 4
            If GLB_SaveMode_WGD = AmpMode.A6 Then
                sw.PrintLine("WAVE GRAPH STATUS TRIGERSET" & "," & GLB_WaveMC.triger_position & "," & GLB_WaveMC.single_triger _
                                      & "," & GLB_WaveMC.triger_condition & "," & GLB_WaveMC.triger_averageing & "".PadRight(TempX - 1, ","c))
            Else
                sw.PrintLine("WAVE GRAPH STATUS TRIGERSET" & "," & GLB_WaveMC.triger_position & "," & GLB_WaveMC.single_triger _
                                      & "," & GLB_WaveMC.triger_condition & "".PadRight(TempX, ","c))
            End If

            ' Both subset rows are written only inside the guard, with five values and 14 commas
            ' each.
            TempX = MAXITEMNUM - 6
            sw.PrintLine("WAVE GRAPH STATUS SUBSET_A" & "," & GLB_WaveMC.triger_object_A & "," & GLB_WaveMC.triger_filter_A & "," & GLB_WaveMC.triger_level_A _
                                  & "," & GLB_WaveMC.triger_slope_A & "," & GLB_WaveMC.triger_delay_A & "".PadRight(TempX, ","c))
            TempX = MAXITEMNUM - 6
            sw.PrintLine("WAVE GRAPH STATUS SUBSET_B" & "," & GLB_WaveMC.triger_object_B & "," & GLB_WaveMC.triger_filter_B & "," & GLB_WaveMC.triger_level_B _
                                  & "," & GLB_WaveMC.triger_slope_B & "," & GLB_WaveMC.triger_delay_B & "".PadRight(TempX, ","c))

            TempS = ""
            ' These DISP, COLOR and BOLD values are read from the same WGDAT traces that the
            ' condition block writes, under different labels.
            For Ct = LBound(WGDAT) To UBound(WGDAT)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDAT(Ct).ChkDsp
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE GRAPH STATUS DISP" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            For Ct = LBound(WGDAT) To UBound(WGDAT)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDAT(Ct).ColPlot
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE GRAPH STATUS COLOR" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            For Ct = LBound(WGDAT) To UBound(WGDAT)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDAT(Ct).Thick
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDAT) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            ' BOLD ends the status block, and its range, offset and time rows have no status
            ' counterpart.
            sw.PrintLine("WAVE GRAPH STATUS BOLD" & "," & TempS & "".PadRight(TempX, ","c))
        End If

    End Sub
    ''' <param name="sw">góplCu¶Ýįępur‚ÛĖĖX</param>
    ''' <remarks>status āŠšSf[^ðoÍäŲÖ</remarks>
    Private Sub PutWAVEREFGRAPHSTATUSVER5_CSV(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef RefNo As Short)
        ' Status counterpart of PutWAVEGRAPHCONDITIONVER5_REF_CSV, writing the same rows under
        ' "STATUS" labels.
        Const MAXITEMNUM As Integer = 20

        Dim Ct As Short
        Dim j As Short
        Dim DspCt As Short
        Dim TempS As String
        Dim Temp As String
        Dim TempX As Short

        DspCt = 0
        ' The count comes from the same GLB_WaveMCRef(RefNo).MesReq as the condition reference
        ' writer, so both give one DspCt for a given reference.
        For Ct = LBound(GLB_WaveMCRef(RefNo).MesReq) To UBound(GLB_WaveMCRef(RefNo).MesReq)
            If GLB_WaveMCRef(RefNo).MesReq(Ct) Then
                DspCt = DspCt + 1
            End If
        Next Ct

        TempX = MAXITEMNUM - 2
        ' This row is written before the guard, so a reference with no requested signals still
        ' leaves its STATUS NUM row holding 0.
        sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH STATUS NUM" & "," & DspCt & "".PadRight(TempX, ","c))
        If DspCt <> 0 Then
            TempS = ""
            For Ct = LBound(GLB_WaveMCRef(RefNo).MesNo) To UBound(GLB_WaveMCRef(RefNo).MesNo)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & GLB_WaveMCRef(RefNo).MesNo(Ct)
                End If
            Next

            ' The padding is again sized from the live MesNo bound rather than from the
            ' reference's array.
            TempX = MAXITEMNUM - (UBound(GLB_WaveMC.MesNo) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH STATUS SIGNALNO" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            ' The loops run over the signal dimension of WGDATRef with RefNo fixed, and fill the
            ' first DspCt slots.
            For Ct = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDATRef(RefNo, Ct).ChkDsp
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDATRef, 2) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH STATUS DISP" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            For Ct = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDATRef(RefNo, Ct).ColPlot
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDATRef, 2) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH STATUS COLOR" & "," & TempS & "".PadRight(TempX, ","c))

            TempS = ""
            For Ct = LBound(WGDATRef, 2) To UBound(WGDATRef, 2)
                If TempS <> "" Then TempS = TempS & ","
                If Ct < DspCt Then
                    TempS = TempS & WGDATRef(RefNo, Ct).Thick
                End If
            Next

            TempX = MAXITEMNUM - (UBound(WGDATRef, 2) + 2)
            If TempX <= 0 Then
                TempX = 0
            End If
            ' This is the last row for the reference. No sampling or trigger rows are written for
            ' references in either block.
            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH STATUS BOLD" & "," & TempS & "".PadRight(TempX, ","c))
        End If
    End Sub

#End Region
#End Region

End Module
End Namespace

' Reads records from a definition-file stream into shared program state: positioning parameters,
' step data, bit names, frequency-graph status, data, view and condition settings, and wave-graph
' condition. Every reader takes the stream, an index and a Write flag. With Write True it stores
' the parsed fields; otherwise it still reads the same fields so the stream stays aligned for the
' next record. Fields must be read in exact file order, since each DEFFIL_GetVal or DEFFIL_GetStr
' call consumes the next field. Several frequency-graph readers first call CheckAndSkip with a
' skip flag and field count, and exit without reading when it returns True.
Namespace Project1
Partial Module DefFil


    ''' <summary>
    ''' With Write True, resets entry i and reads a name, four numeric fields and four comment
    ''' strings. With Write False, only the name is kept, in the parallel GLB_PopParam32_En entry,
    ''' and the other eight fields are read and dropped to keep the stream in step.
    ''' </summary>
    Private Sub GetPOSPARA32MENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GlbPop.GLB_PopParam32(i).Initialize()
            GlbPop.GLB_PopParam32(i).Name = DEFFIL_GetStr(sr)
            GlbPop.GLB_PopParam32(i).Lower = DEFFIL_GetVal(sr)
            GlbPop.GLB_PopParam32(i).Upper = DEFFIL_GetVal(sr)
            GlbPop.GLB_PopParam32(i).Attrib = DEFFIL_GetVal(sr)
            GlbPop.GLB_PopParam32(i).Type = DEFFIL_GetVal(sr)
            GlbPop.GLB_PopParam32(i).Cmt(0) = DEFFIL_GetStr(sr)
            GlbPop.GLB_PopParam32(i).Cmt(1) = DEFFIL_GetStr(sr)
            GlbPop.GLB_PopParam32(i).Cmt(2) = DEFFIL_GetStr(sr)
            GlbPop.GLB_PopParam32(i).Cmt(3) = DEFFIL_GetStr(sr)
        Else
            GlbPop.GLB_PopParam32_En(i).Initialize()
            GlbPop.GLB_PopParam32_En(i).Name = DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub

    ''' <summary>
    ''' DEFFILEPosLoaded is set in both branches, so it records that a positioning record was met
    ''' even when its value is discarded.
    ''' </summary>
    Private Sub GetPOSPARA16(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GlbPop.GLB_PopParam16(i).Value = DEFFIL_GetVal(sr)
            DEFFILEPosLoaded = True
        Else
            DEFFIL_GetVal(sr)
            DEFFILEPosLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as GetPOSPARA16, but it fills the 32-bit parameter table at index i.
    ''' </summary>
    Private Sub GetPOSPARA32(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GlbPop.GLB_PopParam32(i).Value = DEFFIL_GetVal(sr)
            DEFFILEPosLoaded = True
        Else
            DEFFIL_GetVal(sr)
            DEFFILEPosLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Clamps V into [Vmin, Vmax] by checking the lower bound and then the upper bound. Example:
    ''' Limit(70, 0, 63) gives 63, Limit(-1, 0, 63) gives 0 and Limit(20, 0, 63) gives 20.
    ''' </summary>
    Private Function Limit(ByRef V As Integer, ByRef Vmin As Integer, ByRef Vmax As Integer) As Integer
        Limit = V
        If (V < Vmin) Then Limit = Vmin
        If (V > Vmax) Then Limit = Vmax
    End Function

    ''' <summary>
    ''' One step record holds a position, five small numeric settings and a comment, seven fields in
    ''' all; the discard branch reads the same seven to stay aligned.
    ''' </summary>
    Private Sub GetSTEPDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The position is read as a string and converted with CLng, so a non-numeric field
            ' raises a conversion error.
            GlbPop.GLB_PopStep(i).Pos = CLng(DEFFIL_GetStr(sr))
            ' Each of the five settings is clamped to 0..&H3F (0..63) before CShort, so an
            ' out-of-range value such as 100 is stored as 63 rather than failing.
            GlbPop.GLB_PopStep(i).Acc = CShort(Limit(DEFFIL_GetVal(sr), 0, &H3F))
            GlbPop.GLB_PopStep(i).Dec = CShort(Limit(DEFFIL_GetVal(sr), 0, &H3F))
            GlbPop.GLB_PopStep(i).Vel = CShort(Limit(DEFFIL_GetVal(sr), 0, &H3F))
            GlbPop.GLB_PopStep(i).Blk = CShort(Limit(DEFFIL_GetVal(sr), 0, &H3F))
            GlbPop.GLB_PopStep(i).PosMod = CShort(Limit(DEFFIL_GetVal(sr), 0, &H3F))
            GlbPop.GLB_PopStep(i).Cmt = DEFFIL_GetStr(sr)
            DEFFILEPosLoaded = True
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)
            DEFFILEPosLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' A fixed-size record of exactly eight names, stored in slots 0 to 7 for bit index i.
    ''' </summary>
    Private Sub GetBITNAME(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_BitName(i, 0) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 1) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 2) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 3) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 4) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 5) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 6) = DEFFIL_GetStr(sr)
            GLB_BitName(i, 7) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub

    ''' <summary>
    ''' A count-prefixed variant of GetBITNAME: the first value is the number of names that follow.
    ''' A count of 3 gives n = 2 and fills slots 0 to 2; a count of 0 gives n = -1, so the loop body
    ''' never runs and nothing more is read.
    ''' </summary>
    Private Sub GetBITNAMEEXT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim s As Short
        Dim n As Short
        If Write Then
            n = CShort(DEFFIL_GetVal(sr)) - 1
            For s = 0 To n
                GLB_BitName(i, s) = DEFFIL_GetStr(sr)
            Next s
        Else
            n = CShort(DEFFIL_GetVal(sr)) - 1
            For s = 0 To n
                DEFFIL_GetStr(sr)
            Next s
        End If
    End Sub

    ''' <summary>
    ''' Two independent one-field entries, the main DataReady and the reference DataReady, each
    ''' guarded by its own skip flag so either can be left out without disturbing the other.
    ''' </summary>
    Private Sub GetFREQGRAPHSTAT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then

            If Not CheckAndSkip(sr, GLB_DEFFIL_SkipFrqDat, 1) Then
                FileRD.DataReady = DEFFIL_GetVal(sr)
            End If

            If Not CheckAndSkip(sr, GLB_DEFFIL_SkipFrqRefDat, 1) Then
                FileRefRD.DataReady = DEFFIL_GetVal(sr)
            End If
        Else

            If Not CheckAndSkip(sr, GLB_DEFFIL_SkipFrqDat, 1) Then
                DEFFIL_GetVal(sr)
            End If

            If Not CheckAndSkip(sr, GLB_DEFFIL_SkipFrqRefDat, 1) Then
                DEFFIL_GetVal(sr)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads two values and stores their combination in the main data buffer at index i. Example:
    ''' fields 10 and 5 give 5 * 2 + 10 = 20.
    ''' </summary>
    Private Sub GetFREQGRAPHDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim BreakPoint1 As Short
        Dim BreakPoint2 As Short
        If Write Then
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqDat, 2) Then
                Exit Sub
            End If
            BreakPoint1 = DEFFIL_GetVal(sr)
            ' The sum is assigned to a Short, so a result outside the Short range raises an
            ' overflow error.
            BreakPoint2 = CShort(DEFFIL_GetVal(sr)) * 2 + BreakPoint1
            FileRD.RBuf(i) = BreakPoint2
        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqDat, 2) Then
                Exit Sub
            End If
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If


    End Sub

    ''' <summary>
    ''' Mirror of GetFREQGRAPHDATA for the reference buffer, gated by the reference skip flag
    ''' instead of the main one.
    ''' </summary>
    Private Sub GetFREQGRAPHREF(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim BreakPoint1 As Short
        Dim BreakPoint2 As Short
        If Write Then
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqRefDat, 2) Then
                Exit Sub
            End If
            BreakPoint1 = DEFFIL_GetVal(sr)
            BreakPoint2 = CShort(DEFFIL_GetVal(sr)) * 2 + BreakPoint1
            FileRefRD.RBuf(i) = BreakPoint2
        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqRefDat, 2) Then
                Exit Sub
            End If
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If

    End Sub

    ''' <summary>
    ''' Skipping is forced with True, so the three FFT fields are never stored in either mode; Void
    ''' only absorbs the return value.
    ''' </summary>
    Private Sub GetFFTGRAPHDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            Void = CheckAndSkip(sr, True, 3)
        Else
            CheckAndSkip(sr, True, 3)
        End If
    End Sub

    Private Sub GetFFTGRAPHREF(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            Void = CheckAndSkip(sr, True, 3)
        Else
            CheckAndSkip(sr, True, 3)
        End If
    End Sub

    ''' <summary>
    ''' Ten view settings for positions, magnitudes, smoothing and cursor state, read in this fixed
    ''' order unless the view skip flag is set.
    ''' </summary>
    Private Sub GetFREQGRAPHVIEW(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqViw, 10) Then
                Exit Sub
            End If
            FileFV.FrqPos = DEFFIL_GetVal(sr)
            FileFV.FrqMag = DEFFIL_GetVal(sr)
            FileFV.PsePos = DEFFIL_GetVal(sr)
            FileFV.PseMag = DEFFIL_GetVal(sr)
            FileFV.TimPos = DEFFIL_GetVal(sr)
            FileFV.TimMag = DEFFIL_GetVal(sr)
            FileFV.Smoothing = DEFFIL_GetVal(sr)
            FileFV.CurSw = DEFFIL_GetVal(sr)
            FileFV.CurPos = DEFFIL_GetVal(sr)
            FileFV.CovSw = DEFFIL_GetVal(sr)
        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqViw, 10) Then
                Exit Sub
            End If
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub


    ''' <summary>
    ''' Seven acquisition-condition fields are read into the main data set.
    ''' </summary>
    Private Sub GetFREQGRAPHCONDITION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqCnd, 7) Then
                Exit Sub
            End If
            FileRD.Pnt = DEFFIL_GetVal(sr)
            FileRD.Smp = DEFFIL_GetVal(sr)
            FileRD.Amp = DEFFIL_GetVal(sr)
            FileRD.Off = DEFFIL_GetVal(sr)
            FileRD.BuI = DEFFIL_GetVal(sr)
            FileRD.KisyuCode = DEFFIL_GetVal(sr)
            FileRD.Mode = DEFFIL_GetVal(sr)
            'Ref Condition
            FileRefRD.Pnt = FileRD.Pnt
            FileRefRD.Smp = FileRD.Smp
            FileRefRD.Amp = FileRD.Amp
            FileRefRD.Off = FileRD.Off
            FileRefRD.BuI = FileRD.BuI
            FileRefRD.KisyuCode = FileRD.KisyuCode
            FileRefRD.Mode = FileRD.Mode
        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqCnd, 7) Then
                Exit Sub
            End If
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    ''' <summary>
    ''' Two-field extension of the frequency condition record, controlled by the same skip flag as
    ''' GetFREQGRAPHCONDITION.
    ''' </summary>
    Private Sub GetFREQGRAPHCONDITION_V35(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then

            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqCnd, 2) Then
                Exit Sub
            End If
            ' The file value is masked to bit 0 before CBool, so any odd value reads as enabled.
            Dim FceEnabledValue As Boolean = CBool(DEFFIL_GetVal(sr) And &H1)
            Dim FceValue As Short = DEFFIL_GetVal(sr)
            ' The stored enable state follows GLB_FftFceEnabled. When that is False, Fce is forced
            ' to 0 whatever the file held, and the reference set copies the result.
            If GLB_FftFceEnabled Then
                FileRD.FceEnabled = True
                FileRD.Fce = FceValue
            Else
                FileRD.FceEnabled = False
                FileRD.Fce = 0
            End If
            FileRefRD.FceEnabled = FileRD.FceEnabled
            FileRefRD.Fce = FileRD.Fce

        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipFrqCnd, 2) Then
                Exit Sub
            End If
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    ''' <summary>
    ''' Stores the wave-graph record version in PVT_WavVersion.
    ''' </summary>
    Private Sub GetWAVEGRAPHVERSION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            PVT_WavVersion = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' Applies a stored wave-graph condition to the reference traces for channels 0 to 3. Channels
    ''' 4 and 5 are always cleared or disabled.
    ''' </summary>
    Private Sub GetWAVEGRAPHCONDITION_VER2_ToRef(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim dummy(0 To 4) As Integer

        If Write Then
            ' CheckAndSkip is always called with True here, so the six leading fields are never
            ' stored in either branch.
            Void = CheckAndSkip(sr, True, 6)
            ' Each call takes the next file value as the validity flag for reference channel 0 to
            ' 3; channels 4 and 5 are passed False without reading the file.
            Call FrmGraph.RefDataIsValid(0, 0, 0, DEFFIL_GetVal(sr))
            Call FrmGraph.RefDataIsValid(0, 1, 1, DEFFIL_GetVal(sr))
            Call FrmGraph.RefDataIsValid(0, 2, 2, DEFFIL_GetVal(sr))
            Call FrmGraph.RefDataIsValid(0, 3, 3, DEFFIL_GetVal(sr))
            Call FrmGraph.RefDataIsValid(0, 4, 4, False)
            Call FrmGraph.RefDataIsValid(0, 5, 5, False)

            ' Of these six values only the sample time and unit are kept; the other four are read
            ' into Void to advance the stream.
            GLB_WaveMC.sample_time = DEFFIL_GetVal(sr)
            GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
            Void = DEFFIL_GetVal(sr)
            Void = DEFFIL_GetVal(sr)
            Void = DEFFIL_GetVal(sr)
            Void = DEFFIL_GetVal(sr)

            ' The next nine fields are always skipped, followed by four plot colours, four
            ' thickness flags and four display flags.
            Void = CheckAndSkip(sr, True, 9)
            WGDAT(0).ColPlot = DEFFIL_GetVal(sr)
            WGDAT(1).ColPlot = DEFFIL_GetVal(sr)
            WGDAT(2).ColPlot = DEFFIL_GetVal(sr)
            WGDAT(3).ColPlot = DEFFIL_GetVal(sr)

            FrmGraph.MnuRefThick(0).Checked = DEFFIL_GetVal(sr)
            FrmGraph.MnuRefThick(1).Checked = DEFFIL_GetVal(sr)
            FrmGraph.MnuRefThick(2).Checked = DEFFIL_GetVal(sr)
            FrmGraph.MnuRefThick(3).Checked = DEFFIL_GetVal(sr)
            FrmGraph.MnuThick(4).Checked = False
            FrmGraph.MnuThick(5).Checked = False


            ' Each display flag is masked to bit 0 before being passed on, so only the lowest bit
            ' of the stored value matters.
            Call FrmGraph.SetChkDsp(0, DEFFIL_GetVal(sr) And &H1)
            Call FrmGraph.SetChkDsp(1, DEFFIL_GetVal(sr) And &H1)
            Call FrmGraph.SetChkDsp(2, DEFFIL_GetVal(sr) And &H1)
            Call FrmGraph.SetChkDsp(3, DEFFIL_GetVal(sr) And &H1)
            Call FrmGraph.SetChkDsp(4, 0)
            Call FrmGraph.SetChkDsp(5, 0)
        Else
            ' The discard branch mirrors the write branch's field counts: 4 validity + 6 sampling
            ' values = 10 reads, then 4 colours + 4 thickness + 4 display = 12 reads.
            CheckAndSkip(sr, True, 6)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)

            CheckAndSkip(sr, True, 9)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub


End Module
End Namespace

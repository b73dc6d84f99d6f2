' Reads the waveform-graph status sections of a definition file from a StreamReaderEx into the
' shared wave measurement settings (GLB_WaveMC, or the reference slots in GLB_WaveMCRef), and
' tells FrmGraph which channels carry data. Each reader first checks the file version held in
' PVT_WavVersion, then asks CheckAndSkip whether to bypass the section; only when it returns 0 are
' the fields read, in a fixed order. With Write set to False, the same fields are still pulled
' from the stream and discarded, so the reader stays aligned with the next section.
' GLB_DEFFIL_WavRefLoading decides whether values go into the live settings or into the reference
' set.
Option Strict Off
Option Explicit On

Imports Project1.DEF_GLB
Imports Project1.MS0
Imports Project1.PRMDEF
Imports Project1.TTSMCDef
Imports Project1.WGD

Namespace Project1
Partial Module DefFil

#Region "グローバル変数"

#End Region

#Region "プライベート変数"

#End Region

#Region "波形データ"

    ''' <summary>
    ''' Reads the twelve-field status block of files older than version 5, and hands version 5 files
    ''' to GetWAVEGRAPHSTATUS_VER50 instead.
    ''' </summary>
    Private Sub GetWAVEGRAPHSTATUS(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        ' Version 5 files use a longer, variable channel layout, so they must not fall through to
        ' the fixed twelve-field read below.
        If PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5 Then
            GetWAVEGRAPHSTATUS_VER50(sr, i, Write)
            Exit Sub
        End If


        If Write Then

            ' A zero return from CheckAndSkip means the block is read here; the count of 12 equals
            ' the number of fields consumed by either branch below.
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, 12) = 0 Then

                If GLB_DEFFIL_WavRefLoading Then

                    ' While loading a reference, the six acquisition values are passed to
                    ' CheckAndSkip with True. Only the six channel flags that follow are used, for
                    ' reference slot 0, so six plus six keeps the twelve-field layout.
                    Void = CheckAndSkip(sr, True, 6)

                    Call FrmGraph.RefDataIsValid(0, 0, 0, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 1, 1, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 2, 2, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 3, 3, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 4, 4, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 5, 5, DEFFIL_GetVal(sr))

                Else

                    GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
                    GLB_WaveMC.sample_time = DEFFIL_GetVal(sr)
                    FrmGraph.CsvReadSldValue = GLB_WaveMC.sample_time
                    ' This layout does not store averaging or sample limit, so they are set to the
                    ' fixed values 0 and 255 every time.
                    GLB_WaveMC.triger_averageing = 0
                    GLB_WaveMC.sample_limit = 255
                    GLB_WaveMC.triger_mode = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_level_A = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_position = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_slope_A = DEFFIL_GetVal(sr)

                    ' The last six fields are per-channel validity flags for channels 0 to 5, read
                    ' in channel order.
                    Call FrmGraph.DataIsValid(0, 0, DEFFIL_GetVal(sr))
                    Call FrmGraph.DataIsValid(1, 1, DEFFIL_GetVal(sr))
                    Call FrmGraph.DataIsValid(2, 2, DEFFIL_GetVal(sr))
                    Call FrmGraph.DataIsValid(3, 3, DEFFIL_GetVal(sr))
                    Call FrmGraph.DataIsValid(4, 4, DEFFIL_GetVal(sr))
                    Call FrmGraph.DataIsValid(5, 5, DEFFIL_GetVal(sr))
                End If
            End If

        Else

            ' Reads the same field counts as the Write branch and discards them, so the stream
            ' position ends where a real read would leave it.
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, 12) = 0 Then

                If GLB_DEFFIL_WavRefLoading Then

                    Call CheckAndSkip(sr, True, 6)

                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)

                Else

                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads a version 5 status block: a channel count, then one signal number per MesReq slot,
    ''' then fifteen acquisition and trigger values.
    ''' </summary>
    Private Sub GetWAVEGRAPHSTATUS_VER50(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        Dim AddValid As Boolean
        Dim WaveNum As Short

        Dim Year As Short
        Dim k As Short

        If Write Then

            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, 35) = 0 Then

                ' The count arrives as text and is converted to Short implicitly, which Option
                ' Strict Off allows.
                WaveNum = DEFFIL_GetStr(sr)

                If GLB_DEFFIL_WavRefLoading Then

                    ' Picks the first reference slot whose SokuteiNum is 0. If no slot is free,
                    ' GLB_WaveMCRef_LastUseIndex keeps its earlier value and that slot is filled
                    ' again.
                    For Year = LBound(GLB_WaveMCRef, 1) To UBound(GLB_WaveMCRef, 1)

                        If GLB_WaveMCRef(Year).SokuteiNum = 0 Then

                            GLB_WaveMCRef_LastUseIndex = Year

                            Exit For

                        End If

                    Next

                    GLB_WaveMCRef(GLB_WaveMCRef_LastUseIndex).SokuteiNum = WaveNum

                    ' One value is read for every MesReq slot, but only slots below WaveNum are
                    ' used. For example, with WaveNum 3 and a lower bound of 0, slots 0 to 2 take
                    ' a signal number and the rest are read and dropped. Slots at or above WaveNum
                    ' keep their previous MesReq state.
                    For Year = LBound(GLB_WaveMCRef(GLB_WaveMCRef_LastUseIndex).MesReq, 1) To UBound(GLB_WaveMCRef(GLB_WaveMCRef_LastUseIndex).MesReq, 1)

                        If Year < WaveNum Then
                            GLB_WaveMCRef(GLB_WaveMCRef_LastUseIndex).MesReq(Year) = True
                            GLB_WaveMCRef(GLB_WaveMCRef_LastUseIndex).MesNo(Year) = DEFFIL_GetVal(sr)

                            AddValid = True

                            ' The signal number is matched against GLB_GrpMsrItm. Only the first
                            ' item with the same ShingouNo initialises the slot's graph data,
                            ' resets its range and marks it valid. With no match, the signal
                            ' number is stored but the graph is left untouched.
                            For k = LBound(GLB_GrpMsrItm, 1) To UBound(GLB_GrpMsrItm, 1)

                                If GLB_GrpMsrItm(k).ShingouNo = GLB_WaveMCRef(GLB_WaveMCRef_LastUseIndex).MesNo(Year) Then

                                    WGD_Init(WGDATRef(GLB_WaveMCRef_LastUseIndex, Year))
                                    Call FrmGraph.SetRangeRef(GLB_WaveMCRef_LastUseIndex, Year, 0)
                                    Call FrmGraph.RefDataIsValid(GLB_WaveMCRef_LastUseIndex, Year, k, AddValid)

                                    Exit For

                                End If

                            Next

                        Else
                            ' Unused slots still have a field in the file, so that field is
                            ' consumed to keep the following fields aligned.
                            Call DEFFIL_GetVal(sr)
                        End If

                    Next

                    ' The fifteen acquisition and trigger values belong to the live settings, so
                    ' on the reference path they are handed to CheckAndSkip with True rather than
                    ' stored.
                    Void = CheckAndSkip(sr, True, 15)

                Else

                    ' Same per-slot handling as the reference branch, but it writes into
                    ' GLB_WaveMC and WGDAT and does not search for a slot.
                    GLB_WaveMC.SokuteiNum = WaveNum

                    For Year = LBound(GLB_WaveMC.MesReq, 1) To UBound(GLB_WaveMC.MesReq, 1)

                        If Year < WaveNum Then
                            GLB_WaveMC.MesReq(Year) = True
                            GLB_WaveMC.MesNo(Year) = DEFFIL_GetVal(sr)

                            AddValid = True

                            For k = LBound(GLB_GrpMsrItm, 1) To UBound(GLB_GrpMsrItm, 1)

                                If GLB_GrpMsrItm(k).ShingouNo = GLB_WaveMC.MesNo(Year) Then

                                    WGD_Init(WGDAT(Year))
                                    Call FrmGraph.SetRange(Year, 0)
                                    Call FrmGraph.DataIsValid(Year, k, AddValid)

                                    Exit For

                                End If

                            Next

                        Else
                            Call DEFFIL_GetVal(sr)
                        End If

                    Next

                    ' These fifteen fields are read in this exact order. The count matches the 15
                    ' passed to CheckAndSkip on the reference path and the fifteen values
                    ' discarded at the end of the non-Write branch.
                    GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
                    GLB_WaveMC.sample_time = DEFFIL_GetVal(sr)
                    FrmGraph.CsvReadSldValue = GLB_WaveMC.sample_time
                    GLB_WaveMC.triger_position = DEFFIL_GetVal(sr)
                    GLB_WaveMC.single_triger = DEFFIL_GetVal(sr)
                    ' As in the older layout, averaging and sample limit are set to fixed values
                    ' rather than read.
                    GLB_WaveMC.triger_averageing = 0
                    GLB_WaveMC.sample_limit = 255
                    GLB_WaveMC.triger_condition = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_object_A = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_filter_A = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_level_A = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_slope_A = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_delay_A = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_object_B = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_filter_B = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_level_B = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_slope_B = DEFFIL_GetVal(sr)
                    GLB_WaveMC.triger_delay_B = DEFFIL_GetVal(sr)

                End If

            End If

        Else

            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, 35) = 0 Then

                Call DEFFIL_GetStr(sr)

                If GLB_DEFFIL_WavRefLoading Then

                    ' Reads one field per MesReq slot, matching the Write branch whatever count is
                    ' stored in the file.
                    For Year = LBound(GLB_WaveMC.MesReq, 1) To UBound(GLB_WaveMC.MesReq, 1)
                        Call DEFFIL_GetVal(sr)
                    Next

                    Call CheckAndSkip(sr, True, 15)

                Else

                    For Year = LBound(GLB_WaveMC.MesReq, 1) To UBound(GLB_WaveMC.MesReq, 1)
                        Call DEFFIL_GetVal(sr)
                    Next

                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)

                End If

            End If

        End If

    End Sub

#End Region


#Region "参照波形データ"

    ''' <summary>
    ''' Reads the older six-field reference validity block into reference slot 0, for channels 0 to
    ''' 5.
    ''' </summary>
    Private Sub GetWAVEREFGRAPHSTATUS(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        If Write Then

            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, 6) = 0 Then

                ' The second CheckAndSkip, driven by GLB_DEFFIL_WavRefLoading, must also return 0,
                ' so the flags are applied only when both checks allow it.
                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 6) = 0 Then

                    Call FrmGraph.RefDataIsValid(0, 0, 0, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 1, 1, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 2, 2, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 3, 3, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 4, 4, DEFFIL_GetVal(sr))
                    Call FrmGraph.RefDataIsValid(0, 5, 5, DEFFIL_GetVal(sr))

                End If

            End If

        Else

            ' Repeats the checks of the Write branch so that the six flags are consumed exactly
            ' when they would have been read.
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, 6) = 0 Then

                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 6) = 0 Then

                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Reads the version 5 reference block. Unlike GetWAVEGRAPHSTATUS_VER50, the target slot comes
    ''' from the caller in RefNo rather than a search, and no acquisition or trigger values follow
    ''' the signal numbers.
    ''' </summary>
    Private Sub GetWAVEREFGRAPHSTATUS_VER50(ByRef sr As StreamReaderEx, ByRef i As Short, ByRef RefNo As Short, Optional ByRef Write As Boolean = True)

        If Write Then

            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, 20) = 0 Then

                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 20) = 0 Then

                    ' The count is converted implicitly from text, as in GetWAVEGRAPHSTATUS_VER50;
                    ' slots below it receive the signal numbers.
                    Dim WaveNum As Short = DEFFIL_GetStr(sr)
                    GLB_WaveMCRef(RefNo).SokuteiNum = WaveNum

                    For Year As Short = LBound(GLB_WaveMCRef(RefNo).MesReq, 1) To UBound(GLB_WaveMCRef(RefNo).MesReq, 1)
                        If Year < WaveNum Then
                            GLB_WaveMCRef(RefNo).MesReq(Year) = True
                            GLB_WaveMCRef(RefNo).MesNo(Year) = DEFFIL_GetVal(sr)
                            Dim AddValid As Boolean = True
                            For k As Short = LBound(GLB_GrpMsrItm, 1) To UBound(GLB_GrpMsrItm, 1)
                                If GLB_GrpMsrItm(k).ShingouNo = GLB_WaveMCRef(RefNo).MesNo(Year) Then
                                    ' Only the first GLB_GrpMsrItm entry whose ShingouNo matches
                                    ' initialises WGDATRef for this slot and marks it valid.
                                    WGD_Init(WGDATRef(RefNo, Year))
                                    Call FrmGraph.SetRangeRef(RefNo, Year, 0)
                                    Call FrmGraph.RefDataIsValid(RefNo, Year, k, AddValid)
                                    Exit For
                                End If
                            Next
                        Else
                            Call DEFFIL_GetVal(sr)
                        End If
                    Next

                End If

            End If

        Else

            ' Consumes twenty values without storing anything, behind the same two checks as the
            ' Write branch.
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, 20) = 0 Then

                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 20) = 0 Then

                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)
                    Call DEFFIL_GetVal(sr)

                End If

            End If

        End If

    End Sub

#End Region


End Module
End Namespace

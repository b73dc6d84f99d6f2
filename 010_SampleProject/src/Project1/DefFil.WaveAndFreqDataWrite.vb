' Serializes waveform, frequency and FFT graph state into a text save file, writing one
' label/value line or one comma-separated "DATA" row per call through a StreamWriterEx. The
' routines read shared module state rather than parameters: GLB_WaveMC and GLB_WaveMCRef hold
' measurement conditions, WGD holds wave samples, FileRD and FileRefRD hold frequency buffers, and
' GGD, PGD, RefGGD and RefPGD hold FFT buffers. The sample index i picks which buffer element
' becomes the row. Wave output has a fixed six-channel layout and a VER5 layout that scales each
' requested channel and always writes 19 columns. PutWAVEGRAPHDATA picks between the two layouts
' from PVT_WavVersion.
Imports Microsoft.VisualBasic.FileIO

Namespace Project1
Partial Module DefFil

#Region "セーブ処理"

    ''' <summary>
    ''' Writes the VER5 measurement-condition block for the live waveform: the number of requested
    ''' channels, one measurement-number line per MesNo slot, then the sampling settings and the A
    ''' and B trigger settings.
    ''' </summary>
    Private Sub PutWAVEGRAPHSTATUSVER5(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim j As Short
        '// 2015.03.25
        '// 原データの０ｘ１０（SW内切り替え）に対するデータ数が実測定数にならないため、波形データID分比較している
        '// ０ｘ１０は、１２４に一旦変更
        'GLB_WaveMC. MesNo(i) ＝０ｘ１０（SW内切り替え）に対するデータ
        '// 誤った内容のままWFGを表示しようとすると「要素の数が間違っています」エラーとなる
        '// 高速化原信号と波形データID全ては別になっている    ' 2020.08.26
        Dim sMsg As String
        ' The count comes from MesReq rather than MesNo, because the comments above note that
        ' MesNo's own entries don't give the real number of measurements.
        Dim msrCount As Short = 0

        ' Each True entry in MesReq adds one. For example, MesReq = {True, False, True, rest
        ' False} gives msrCount = 2.
        For j = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
            If (GLB_WaveMC.MesReq(j)) Then msrCount += 1
        Next
        ' The count is written with PutStrLine, while every other value in this block uses
        ' PutValLine.
        PutStrLine(sw, msrCount, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Measuringcount").ToString)

        For j = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            ' Only the first msrCount slots keep their MesNo value, and every later slot is
            ' written as 0. With msrCount = 2, the lines labelled 1 and 2 carry MesNo(0) and
            ' MesNo(1), and label 3 onward carries 0. Labels are 1-based (j + 1) while the index
            ' is 0-based.
            If (j < msrCount) Then
                PutValLine(sw, GLB_WaveMC.MesNo(j), rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & (j + 1))
            Else
                PutValLine(sw, 0, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & (j + 1))
            End If
        Next
        ' Every line from here on is written unconditionally, so the block has the same length
        ' whatever msrCount is.
        PutValLine(sw, GLB_WaveMC.sample_unit, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling").ToString)
        PutValLine(sw, GLB_WaveMC.sample_time, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling").ToString)
        PutValLine(sw, GLB_WaveMC.triger_position, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerposition").ToString)
        PutValLine(sw, GLB_WaveMC.single_triger, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Singletrigger").ToString)
        PutValLine(sw, GLB_WaveMC.triger_condition, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggercondition").ToString)

        ' sMsg holds the channel suffix appended to each trigger label. The same five settings are
        ' written for channel A here and for channel B below, differing only in the source fields
        ' and this suffix.
        sMsg = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_A").ToString
        PutValLine(sw, GLB_WaveMC.triger_object_A, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_filter_A, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_level_A, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_slope_A, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerslope").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_delay_A, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Delay").ToString & sMsg)

        sMsg = rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_B").ToString
        PutValLine(sw, GLB_WaveMC.triger_object_B, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject").ToString() & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_filter_B, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_level_B, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_slope_B, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerslope").ToString & sMsg)
        PutValLine(sw, GLB_WaveMC.triger_delay_B, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Delay").ToString & sMsg)
    End Sub

    ''' <summary>
    ''' Writes one DataValid flag for each of the six channels of reference set 0 in WGD.WGDATRef,
    ''' in channel order 0 to 5, for the legacy layout.
    ''' </summary>
    Private Sub PutWAVEREFGRAPHSTATUS(ByRef sw As StreamWriterEx, ByRef i As Short)
        PutValLine(sw, WGD.WGDATRef(0, 0).DataValid, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataActual").ToString)   'TextDao.vb-05(Add)
        PutValLine(sw, WGD.WGDATRef(0, 1).DataValid, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataTorque").ToString)   'TextDao.vb-05(Add)
        PutValLine(sw, WGD.WGDATRef(0, 2).DataValid, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataPosition").ToString)   'TextDao.vb-05(Add)
        PutValLine(sw, WGD.WGDATRef(0, 3).DataValid, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDatacommandedSpeed").ToString)   'TextDao.vb-05(Add)
        PutValLine(sw, WGD.WGDATRef(0, 4).DataValid, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_REFDataFullClose").ToString)   'TextDao.vb-04(Add)
        PutValLine(sw, WGD.WGDATRef(0, 5).DataValid, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_REFDataPosition").ToString)   'TextDao.vb-04(Add)

    End Sub

    ''' <summary>
    ''' Reference counterpart of PutWAVEGRAPHSTATUSVER5 for the condition set GLB_WaveMCRef(RefNo).
    ''' It writes only the channel count and the measurement-number lines, with no sampling or
    ''' trigger settings.
    ''' </summary>
    Private Sub PutWAVEREFGRAPHSTATUSVER5(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef RefNo As Short)
        Dim j As Short
        '// 2015.03.25
        '// 原データの０ｘ１０（SW内切り替え）に対するデータ数が実測定数にならないため、波形データID分比較している
        '// ０ｘ１０は、１２４に一旦変更
        'GLB_WaveMC. MesNo(i) ＝０ｘ１０（SW内切り替え）に対するデータ
        '// 誤った内容のままWFGを表示しようとすると「要素の数が間違っています」エラーとなる
        '// 高速化原信号と波形データID補正は別になっている    ' 2020.08.26
        Dim msrCount As Short = 0

        For j = LBound(GLB_WaveMCRef(RefNo).MesReq) To UBound(GLB_WaveMCRef(RefNo).MesReq)
            If (GLB_WaveMCRef(RefNo).MesReq(j)) Then msrCount += 1
        Next
        PutStrLine(sw, msrCount, rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Measuringcount").ToString)

        ' This follows the same rule as the live block: slots below msrCount get MesNo(j), and the
        ' rest get 0.
        For j = LBound(GLB_WaveMCRef(RefNo).MesNo) To UBound(GLB_WaveMCRef(RefNo).MesNo)
            If (j < msrCount) Then
                PutValLine(sw, GLB_WaveMCRef(RefNo).MesNo(j), rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & (j + 1))
            Else
                PutValLine(sw, 0, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & (j + 1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes one DATA row for sample i of the live waveform.
    ''' </summary>
    Private Sub PutWAVEGRAPHDATA(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' VER5 files use the scaled 19-column row, so the legacy six-channel row below is skipped.
        If PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5 Then
            PutWAVEGRAPHDATAVER5(sw, i)
            Return
        End If
        '0.0表示に変更（読込んだ後の数値表現として）
        '※いままではVER1だったので何も考えずにDOUBLE→STRING型の変換が行われていた
        '　結果として「１．９８７５」が「１.98750000000000004E+00」といったフォーマットになっていたのだと思う
        Dim V1 As Double = Convert.ToDouble(WGD.WGDAT(1).Graph(i)) / WGD.GLB_TrqDev
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & WGD.WGDAT(0).Graph(i),
             "," & V1.ToString("0.0", JPNCulture),
             "," & WGD.WGDAT(2).Graph(i),
             "," & WGD.WGDAT(3).Graph(i),
             "," & WGD.WGDAT(4).Graph(i),
             "," & WGD.WGDAT(5).Graph(i)) 'TextDao.vb-04(Add)
    End Sub
    ''' <summary>
    ''' Builds a VER5 DATA row for sample i. Each requested channel j is WGD.WGDAT(j).Graph(i)
    ''' divided by a scale found in Glb0.GLB_GrpMsrItm, and each unrequested channel is 0.0.
    ''' </summary>
    Private Sub PutWAVEGRAPHDATAVER5(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' The array has one slot per MesNo entry. The row below reads slots 0 to 18, so MesNo
        ' needs at least 19 entries or the indexing fails, and slots past 18 are never written.
        Dim V1(GLB_WaveMC.MesNo.Length - 1) As Double
        Dim sc As Double
        For j As Short = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            If GLB_WaveMC.MesReq(j) = True Then

                ' sc stays 1 when no GLB_GrpMsrItm entry has a ShingouNo equal to MesNo(j), so the
                ' raw value passes through unchanged.
                sc = 1
                Dim byMatch As Boolean = False
                ' Only the first matching entry is used, since each Exit For leaves this k loop.
                For k As Short = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                    If Glb0.GLB_GrpMsrItm(k).ShingouNo = GLB_WaveMC.MesNo(j) Then
                        '   20170208
                        If Glb0.GLB_MatchFrameType.WFG Then
                            ' In the match-frame case, with WFG set, a "[V]" item whose Scaling is
                            ' exactly 1 uses GLB_MatchFrame.scale instead, and byMatch switches
                            ' the result to rounding. Any other matching item falls through to the
                            ' plain Scaling below.
                            If Glb0.GLB_GrpMsrItm(k).Unit = "[V]" Then
                                If Glb0.GLB_GrpMsrItm(k).Scaling = 1 Then
                                    sc = Glb0.GLB_GrpMsrItm(k).Scaling * Glb0.GLB_MatchFrame.scale
                                    byMatch = True
                                    Exit For
                                End If
                            End If
                        End If
                        ' This line is reached when the match-frame conditions don't all hold.
                        sc = Glb0.GLB_GrpMsrItm(k).Scaling
                        Exit For
                    End If
                Next k

                ' Match-frame values are rounded to a whole number, with halves going away from
                ' zero. For example, raw 250 with scale 100 gives 2.5, which is stored as 3 and
                ' written "3.0", while -250 gives -3. Plain values are only divided: raw 25 with
                ' Scaling 10 gives 2.5, written "2.5".
                If byMatch Then
                    '20170208
                    V1(j) = Math.Round(WGD.WGDAT(j).Graph(i) / sc, MidpointRounding.AwayFromZero)

                Else
                    V1(j) = Convert.ToDouble(WGD.WGDAT(j).Graph(i) / sc)

                End If


            Else
                ' Unrequested channels still take a column, so the row width stays at 19.
                V1(j) = 0.0R
            End If
        Next
        ' Every column uses the "0.0" format with JPNCulture, so values appear to one decimal
        ' however many digits the division produced.
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & V1(0).ToString("0.0", JPNCulture),
             "," & V1(1).ToString("0.0", JPNCulture),
             "," & V1(2).ToString("0.0", JPNCulture),
             "," & V1(3).ToString("0.0", JPNCulture),
             "," & V1(4).ToString("0.0", JPNCulture),
             "," & V1(5).ToString("0.0", JPNCulture),
             "," & V1(6).ToString("0.0", JPNCulture),
             "," & V1(7).ToString("0.0", JPNCulture),
             "," & V1(8).ToString("0.0", JPNCulture),
             "," & V1(9).ToString("0.0", JPNCulture),
             "," & V1(10).ToString("0.0", JPNCulture),
             "," & V1(11).ToString("0.0", JPNCulture),
             "," & V1(12).ToString("0.0", JPNCulture),
             "," & V1(13).ToString("0.0", JPNCulture),
             "," & V1(14).ToString("0.0", JPNCulture),
             "," & V1(15).ToString("0.0", JPNCulture),
             "," & V1(16).ToString("0.0", JPNCulture),
             "," & V1(17).ToString("0.0", JPNCulture),
             "," & V1(18).ToString("0.0", JPNCulture))
    End Sub

    ''' <summary>
    ''' Legacy reference row with the same layout and torque division as PutWAVEGRAPHDATA. It reads
    ''' reference set 0 of WGD.WGDATRef and has no VER5 branch of its own.
    ''' </summary>
    Private Sub PutWAVEREFGRAPHDATA(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim V1 As Double = Convert.ToDouble(WGD.WGDATRef(0, 1).Graph(i)) / WGD.GLB_TrqDev
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & WGD.WGDATRef(0, 0).Graph(i),
             "," & V1.ToString("0.0", JPNCulture),
             "," & WGD.WGDATRef(0, 2).Graph(i),
             "," & WGD.WGDATRef(0, 3).Graph(i),
             "," & WGD.WGDATRef(0, 4).Graph(i),
             "," & WGD.WGDATRef(0, 5).Graph(i)) 'TextDao.vb-04(Add)
    End Sub


    ''' <summary>
    ''' VER5 row for reference set RefNo. Channel selection and scaling follow PutWAVEGRAPHDATAVER5,
    ''' using GLB_WaveMCRef(RefNo) for the requested flags and WGD.WGDATRef(RefNo, j) for samples.
    ''' The same 19-slot requirement on MesNo applies.
    ''' </summary>
    Private Sub PutWAVEREFGRAPHDATAVER5(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef RefNo As Short)
        Dim V1(GLB_WaveMCRef(RefNo).MesNo.Length - 1) As Double
        Dim sc As Double
        For j As Short = LBound(GLB_WaveMCRef(RefNo).MesNo) To UBound(GLB_WaveMCRef(RefNo).MesNo)
            If GLB_WaveMCRef(RefNo).MesReq(j) = True Then

                sc = 1
                Dim byMatch As Boolean = False
                For k As Short = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                    If Glb0.GLB_GrpMsrItm(k).ShingouNo = GLB_WaveMCRef(RefNo).MesNo(j) Then
                        '   20170208
                        If Glb0.GLB_MatchFrameType.WFG Then
                            If Glb0.GLB_GrpMsrItm(k).Unit = "[V]" Then
                                If Glb0.GLB_GrpMsrItm(k).Scaling = 1 Then
                                    sc = Glb0.GLB_GrpMsrItm(k).Scaling * Glb0.GLB_MatchFrame.scale
                                    byMatch = True
                                    Exit For
                                End If
                            End If
                        End If
                        sc = Glb0.GLB_GrpMsrItm(k).Scaling
                        Exit For
                    End If
                Next k

                ' The rounding rule is the same as in the live row, so equal raw values and scales
                ' give equal output in both methods.
                If byMatch Then
                    '20170208
                    V1(j) = Math.Round(WGD.WGDATRef(RefNo, j).Graph(i) / sc, MidpointRounding.AwayFromZero)

                Else
                    V1(j) = Convert.ToDouble(WGD.WGDATRef(RefNo, j).Graph(i) / sc)

                End If

            Else
                V1(j) = 0.0R
            End If
        Next
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & V1(0).ToString("0.0", JPNCulture),
             "," & V1(1).ToString("0.0", JPNCulture),
             "," & V1(2).ToString("0.0", JPNCulture),
             "," & V1(3).ToString("0.0", JPNCulture),
             "," & V1(4).ToString("0.0", JPNCulture),
             "," & V1(5).ToString("0.0", JPNCulture),
             "," & V1(6).ToString("0.0", JPNCulture),
             "," & V1(7).ToString("0.0", JPNCulture),
             "," & V1(8).ToString("0.0", JPNCulture),
             "," & V1(9).ToString("0.0", JPNCulture),
             "," & V1(10).ToString("0.0", JPNCulture),
             "," & V1(11).ToString("0.0", JPNCulture),
             "," & V1(12).ToString("0.0", JPNCulture),
             "," & V1(13).ToString("0.0", JPNCulture),
             "," & V1(14).ToString("0.0", JPNCulture),
             "," & V1(15).ToString("0.0", JPNCulture),
             "," & V1(16).ToString("0.0", JPNCulture),
             "," & V1(17).ToString("0.0", JPNCulture),
             "," & V1(18).ToString("0.0", JPNCulture))
    End Sub

    ''' <summary>
    ''' Writes sample i of FileRD.RBuf as four columns: the index, the value's lowest bit, the value
    ''' shifted down one bit, and the raw value through UTY.UTY_0xHex4 after a "#" marker.
    ''' </summary>
    Private Sub PutFREQGRAPHDATA(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim conflag1 As Short       'TextDao.vb-0A(Add)
        Dim condata1 As Integer     'TextDao.vb-0A(Add)
        ' conflag1 is the low bit, so 5 gives 1 and 4 gives 0.
        conflag1 = FileRD.RBuf(i) And 1     'TextDao.vb-0A(Add)
        condata1 = FileRD.RBuf(i)           'TextDao.vb-0A(Add)
        ' VB's \ operator truncates toward zero, so values below 2 are first reduced by one. With
        ' that step, condata1 equals the value halved and rounded down, as an arithmetic right
        ' shift would give. For example, -3 becomes -4, then -4 \ 2 = -2, where -3 \ 2 alone would
        ' give -1. For 0 and 1 the result stays 0.
        If condata1 < 2 Then                'TextDao.vb-0A(Add)
            condata1 -= 1                   'TextDao.vb-0A(Add)
        End If                              'TextDao.vb-0A(Add)
        ' For values of 2 and above, truncation already rounds down, so 5 \ 2 = 2.
        condata1 = condata1 \ 2             'TextDao.vb-0A(Add)
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & CStr(conflag1),
             "," & CStr(condata1),
             ",#" & UTY.UTY_0xHex4(FileRD.RBuf(i))
             )                             'TextDao.vb-0A(Add)
    End Sub

    ''' <summary>
    ''' Reference counterpart of PutFREQGRAPHDATA, applying the same bit split to FileRefRD.RBuf(i).
    ''' </summary>
    Private Sub PutFREQGRAPHREF(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim conflag1 As Short       'TextDao.vb-0A(Add)
        Dim condata1 As Integer     'TextDao.vb-0A(Add)
        conflag1 = FileRefRD.RBuf(i) And 1     'TextDao.vb-0A(Add)
        condata1 = FileRefRD.RBuf(i)           'TextDao.vb-0A(Add)
        If condata1 < 2 Then                'TextDao.vb-0A(Add)
            condata1 -= 1                   'TextDao.vb-0A(Add)
        End If                              'TextDao.vb-0A(Add)
        condata1 = condata1 \ 2             'TextDao.vb-0A(Add)
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & CStr(conflag1),
             "," & CStr(condata1),
             ",#" & UTY.UTY_0xHex4(FileRefRD.RBuf(i))
             )                             'TextDao.vb-0A(Add)
    End Sub

    ''' <summary>
    ''' Writes the DataReady state of the observed buffer FileRD first, then of the reference buffer
    ''' FileRefRD.
    ''' </summary>
    Private Sub PutFREQGRAPHSTAT(ByRef sw As StreamWriterEx, ByRef i As Short)
        PutValLine(sw, FileRD.DataReady, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHSTAT_Obs").ToString)   'TextDao.vb-05(Add)
        PutValLine(sw, FileRefRD.DataReady, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHSTAT_Ref").ToString)   'TextDao.vb-05(Add)
    End Sub

    ''' <summary>
    ''' Writes sample i of the FFT buffers. The X value from GGD is held as a base-10 exponent and
    ''' written as 10 raised to it, so 2 becomes "100.00". The Y values from GGD and PGD are written
    ''' as they are, all to two decimals with JPNCulture.
    ''' </summary>
    Private Sub PutFFTGRAPHDATA(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim V1 As Double = GGD.XBuf(i)
        Dim V2 As Double = GGD.YBuf(i)
        Dim V3 As Double = PGD.YBuf(i)
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & Math.Pow(10, V1).ToString("0.00", JPNCulture),
             "," & Convert.ToDouble(V2).ToString("0.00", JPNCulture),
             "," & Convert.ToDouble(V3).ToString("0.00", JPNCulture)) 'TextDao.vb-04(Add)
    End Sub

    ''' <summary>
    ''' Same row as PutFFTGRAPHDATA, built from the reference FFT buffers RefGGD and RefPGD.
    ''' </summary>
    Private Sub PutFFTGRAPHREF(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim V1 As Double = RefGGD.XBuf(i)
        Dim V2 As Double = RefGGD.YBuf(i)
        Dim V3 As Double = RefPGD.YBuf(i)
        sw.PrintLine("DATA",
             "," & CStr(i),
             "," & Math.Pow(10, V1).ToString("0.00", JPNCulture),
             "," & Convert.ToDouble(V2).ToString("0.00", JPNCulture),
             "," & Convert.ToDouble(V3).ToString("0.00", JPNCulture)) 'TextDao.vb-04(Add)
    End Sub

#End Region


End Module
End Namespace

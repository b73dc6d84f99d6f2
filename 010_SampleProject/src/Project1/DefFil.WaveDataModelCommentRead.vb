' Each routine here reads one record of a definition file from a StreamReaderEx, pulling its
' fields in a fixed order with DEFFIL_GetVal, DEFFIL_GetStr or their WithSharp variants. The
' records cover wave graph samples, reference graph samples, model name, extension and
' communication settings, and comments. In the routines that test Write, True stores the parsed
' values into shared globals in WGD, Glb0 and Glb1, and False reads the same number of fields and
' discards them. Either way the reader is left at the next record. Wave data layout depends on
' PVT_WavVersion, and its destination depends on GLB_DEFFIL_WavRefLoading.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace Project1
Partial Module DefFil

    '******************************************************************************
    ' 機能        : ＷＡＶＥグラフデータ
    ' 返り値      : なし
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetWAVEGRAPHDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' Stores one sample, at point i, for each channel of a wave graph record. PVT_WavVersion
        ' chooses the record layout. GLB_DEFFIL_WavRefLoading chooses the destination: the
        ' reference row GLB_WaveMCRef_LastUseIndex of WGDATRef, or WGDAT. Nothing is read unless
        ' CheckAndSkip returns 0 for the record's value count. value is an Object and the file
        ' uses Option Strict Off, so value * ScaleAdj is evaluated by late binding.
        Dim j As Short, ScaleAdj As Double, IsFrq As Boolean, value As Object, l As Short

        Select Case PVT_WavVersion
            Case EnumWaveFileVersion.GCTONE_DatVer5
                ' A version 5 record holds one value per channel slot, so UBound(WGD.WGDAT) + 1 is
                ' the count passed to CheckAndSkip.
                If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, UBound(WGD.WGDAT) + 1) = 0 Then
                    'ver 5.0
                    If GLB_DEFFIL_WavRefLoading Then
                        ' Channels run over the second dimension of WGDATRef, so the values land
                        ' in the reference row that was last used.
                        For j = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                            ' ScaleAdj and IsFrq are reset for each channel. When no measurement
                            ' item matches the channel's MesNo, the value is stored with a factor
                            ' of 1.
                            ScaleAdj = 1
                            IsFrq = False
ITEMLOOP2:
                            ' Takes the first measurement item whose ShingouNo equals the
                            ' channel's MesNo. A "[V]" item with Scaling 1 under a WFG match frame
                            ' is multiplied by the frame's scale and later rounded. Any other
                            ' match uses the item's own Scaling.
                            For l = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                                If Glb0.GLB_GrpMsrItm(l).ShingouNo = WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).MesNo(j) Then
                                    If Glb0.GLB_MatchFrameType.WFG AndAlso Glb0.GLB_GrpMsrItm(l).Unit = "[V]" AndAlso Glb0.GLB_GrpMsrItm(l).Scaling = 1 Then
                                        ScaleAdj = Glb0.GLB_GrpMsrItm(l).Scaling * Glb0.GLB_MatchFrame.scale
                                        IsFrq = True
                                    Else
                                        ScaleAdj = Glb0.GLB_GrpMsrItm(l).Scaling
                                    End If
                                    Exit For
                                End If
                            Next

                            ' Only the first SokuteiNum channels carry values to store; the rest
                            ' are still read so the reader passes the whole record. A non-numeric
                            ' value is consumed but leaves Graph(i) unchanged. Example: value 2.5
                            ' with frame scale 3 gives 7.5, rounded away from zero to 8. An item
                            ' with Scaling 0.5 and value 12 stores 6.
                            If j < WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).SokuteiNum Then
                                value = DEFFIL_GetVal(sr)
                                If IsNumeric(value) Then
                                    If IsFrq Then
                                        '周波数解析の場合は、結果を整数とする(小数点以下丸める)
                                        WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, j).Graph(i) = Math.Round((value * ScaleAdj), MidpointRounding.AwayFromZero)
                                    Else
                                        WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, j).Graph(i) = CDbl(value * ScaleAdj)
                                    End If

                                End If
                            Else
                                DEFFIL_GetVal(sr)     ''ダミーよみだし
                            End If
                        Next j
                    Else
                        ' Same decoding as the reference branch, but the channel layout comes from
                        ' GLB_WaveMC and each value goes to WGDAT(j).
                        For j = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                            ScaleAdj = 1
                            IsFrq = False
ITEMLOOP3:
                            For l = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                                If Glb0.GLB_GrpMsrItm(l).ShingouNo = WGD.GLB_WaveMC.MesNo(j) Then
                                    If Glb0.GLB_MatchFrameType.WFG AndAlso Glb0.GLB_GrpMsrItm(l).Unit = "[V]" AndAlso Glb0.GLB_GrpMsrItm(l).Scaling = 1 Then
                                        ScaleAdj = Glb0.GLB_GrpMsrItm(l).Scaling * Glb0.GLB_MatchFrame.scale
                                        IsFrq = True
                                    Else
                                        ScaleAdj = Glb0.GLB_GrpMsrItm(l).Scaling
                                    End If
                                    Exit For
                                End If
                            Next


                            ' Channels at or beyond SokuteiNum are read and dropped so the next
                            ' record starts in the right place.
                            If j < WGD.GLB_WaveMC.SokuteiNum Then
                                value = DEFFIL_GetVal(sr)
                                If IsNumeric(value) Then
                                    If IsFrq Then
                                        '周波数解析の場合は、結果を整数とする(小数点以下丸める)
                                        WGD.WGDAT(j).Graph(i) = Math.Round((value * ScaleAdj), MidpointRounding.AwayFromZero)
                                    Else
                                        WGD.WGDAT(j).Graph(i) = CDbl(value * ScaleAdj)
                                    End If

                                End If
                            Else
                                DEFFIL_GetVal(sr)     ''ダミーよみだし
                            End If
                        Next j
                    End If
                End If
            ' Versions 3 and 4 share a fixed six-value layout with no per-item scaling; only the
            ' destination depends on GLB_DEFFIL_WavRefLoading.
            Case EnumWaveFileVersion.GCTONE_DatVer3, EnumWaveFileVersion.GCTONE_DatVer4
                If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, 6) = 0 Then
                    'ver 3.00
                    If GLB_DEFFIL_WavRefLoading Then
                        WGD.WGDATRef(0, 0).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        ' The second value is multiplied by 20 and passed through Int, which
                        ' floors. For example, 0.37 gives 7.4 then 7, while -0.37 gives -7.4 then
                        ' -8.
                        WGD.WGDATRef(0, 1).Graph(i) = CDbl(Int(DEFFIL_GetVal(sr) * 20))
                        WGD.WGDATRef(0, 2).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDATRef(0, 3).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDATRef(0, 4).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDATRef(0, 5).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    Else
                        ' Unlike the version 5 path, values are converted with CDbl and are not
                        ' tested with IsNumeric first.
                        WGD.WGDAT(0).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDAT(1).Graph(i) = CDbl(Int(DEFFIL_GetVal(sr) * 20))
                        WGD.WGDAT(2).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDAT(3).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDAT(4).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDAT(5).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    End If
                End If
            ' A version 2 record holds four values, decoded like the first four of version 3, with
            ' the second again scaled by 20 and floored.
            Case EnumWaveFileVersion.GCTONE_DatVer2
                If CheckAndSkip(sr, GLB_DEFFIL_SkipWavDat, 4) = 0 Then
                    'ver 2.00
                    If GLB_DEFFIL_WavRefLoading Then
                        WGD.WGDATRef(0, 0).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDATRef(0, 1).Graph(i) = CDbl(Int(DEFFIL_GetVal(sr) * 20))
                        WGD.WGDATRef(0, 2).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDATRef(0, 3).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    Else
                        WGD.WGDAT(0).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDAT(1).Graph(i) = CDbl(Int(DEFFIL_GetVal(sr) * 20))
                        WGD.WGDAT(2).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                        WGD.WGDAT(3).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    End If
                End If
        End Select
    End Sub
    '******************************************************************************
    ' 機能        :  waveグラフ参照データ
    ' 返り値      :
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetWAVEREFGRAPHDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' Reads a six-value reference graph record at point i into reference row 0 of WGDATRef.
        ' CheckAndSkip is passed first GLB_DEFFIL_SkipWavRefDat and then GLB_DEFFIL_WavRefLoading,
        ' and values are read only when both calls return 0. With Write False the same six values
        ' are read and thrown away, so the stream position matches the Write path.
        If Write Then
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, 6) = 0 Then
                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 6) = 0 Then
                    'ver 3.02
                    WGD.WGDATRef(0, 0).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    ' As in the older wave records, the second channel is multiplied by 20 and
                    ' floored by Int before being stored.
                    WGD.WGDATRef(0, 1).Graph(i) = CDbl(Int(DEFFIL_GetVal(sr) * 20))
                    WGD.WGDATRef(0, 2).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    WGD.WGDATRef(0, 3).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    WGD.WGDATRef(0, 4).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                    WGD.WGDATRef(0, 5).Graph(i) = CDbl(DEFFIL_GetVal(sr))
                End If
            End If
        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, 6) = 0 Then
                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 6) = 0 Then
                    'ver 3.02
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                End If
            End If
        End If
    End Sub

    '******************************************************************************
    ' 機能        :  waveグラフ参照データ
    ' 返り値      :
    ' 機能説明    : Ver5.0以降用
    ' 備考        : 
    '******************************************************************************
    Private Sub GetWAVEREFGRAPHDATA_VER50(ByRef sr As StreamReaderEx, ByRef i As Short, ByVal RefNo As Short _
    , Optional ByRef Write As Boolean = True)

        ' Version 5 form of the reference record. RefNo selects both the channel layout in
        ' GLB_WaveMCRef and the destination row of WGDATRef. The count given to CheckAndSkip is
        ' the number of channel slots in the second dimension of WGDATRef.
        If Write Then
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, UBound(WGD.WGDATRef, 2) + 1) = 0 Then
                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, UBound(WGD.WGDATRef, 2) + 1) = 0 Then
                    'ver 5.0
                    Dim ScaleAdj As Double, IsFrq As Boolean, idx As Short, value As Object, l As Short

                    ' Per-channel scaling follows the same rule as GetWAVEGRAPHDATA. It uses the
                    ' first matching measurement item, applying the frame scale plus rounding for
                    ' a "[V]" item with Scaling 1 under WFG. Otherwise it uses the item's Scaling,
                    ' or 1 when nothing matches.
                    For idx = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                        ScaleAdj = 1
                        IsFrq = False
ITEMLOOP2:
                        For l = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                            If Glb0.GLB_GrpMsrItm(l).ShingouNo = WGD.GLB_WaveMCRef(RefNo).MesNo(idx) Then
                                If Glb0.GLB_MatchFrameType.WFG AndAlso Glb0.GLB_GrpMsrItm(l).Unit = "[V]" AndAlso Glb0.GLB_GrpMsrItm(l).Scaling = 1 Then
                                    ScaleAdj = Glb0.GLB_GrpMsrItm(l).Scaling * Glb0.GLB_MatchFrame.scale
                                    IsFrq = True
                                Else
                                    ScaleAdj = Glb0.GLB_GrpMsrItm(l).Scaling
                                End If
                                Exit For
                            End If
                        Next


                        ' Slots at or past SokuteiNum are read and dropped. Non-numeric values are
                        ' read but not stored, so the earlier content of that point stays.
                        If idx < WGD.GLB_WaveMCRef(RefNo).SokuteiNum Then
                            value = DEFFIL_GetVal(sr)
                            If IsNumeric(value) Then
                                If IsFrq Then
                                    '周波数解析の場合は、結果を整数とする(小数点以下丸める)
                                    WGD.WGDATRef(RefNo, idx).Graph(i) = Math.Round((value * ScaleAdj), MidpointRounding.AwayFromZero)
                                Else
                                    WGD.WGDATRef(RefNo, idx).Graph(i) = CDbl(value * ScaleAdj)
                                End If

                            End If
                        Else
                            DEFFIL_GetVal(sr)
                        End If
                    Next idx
                End If
            End If
        Else
            ' With Write False the record is passed over by reading twenty values in a row, with
            ' nothing stored.
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavRefDat, UBound(WGD.WGDATRef, 2) + 1) = 0 Then
                If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, UBound(WGD.WGDATRef, 2) + 1) = 0 Then
                    'ver 5.0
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
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                    DEFFIL_GetVal(sr)
                End If
            End If
        End If

    End Sub

    '******************************************************************************
    ' 機能        :  機種名
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetMODEL(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' The first string of the record is read and ignored; the second is the model name,
        ' compared with Glb0.GLB_KiSyuMei. On a mismatch the user is asked to confirm through
        ' uty.UTY_Sure. If they decline, Err.Number is set to 17 and the sub returns at once,
        ' leaving that error number set.
        If Write Then
            DEFFIL_GetStr(sr)
            If DEFFIL_GetStr(sr) <> Glb0.GLB_KiSyuMei Then
                If Not uty.UTY_Sure(GLB15.rm.GetString("DEFFIL_DEFFIL_GetMODEL_different").ToString, "よろしいですか？") Then
                    Err.Number = 17
                    Exit Sub
                End If
            End If
        Else
            ' Both strings are still consumed when Write is False, with no comparison and no
            ' prompt.
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If

    End Sub

    '******************************************************************************
    ' 機能        :  拡張用
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetEXTENTIONVER504(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The single value of the record becomes the model number, converted with CShort.
            Glb0.GLB_Model = CShort(DEFFIL_GetVal(sr))
        Else
            DEFFIL_GetVal(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        :  拡張用
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetEXTENTIONVER601(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Four driver visibility flags are read in a fixed order: 232, 485, none and USB.
            Glb0.GLB_FncVisible232Driver = CInt(DEFFIL_GetVal(sr))
            Glb0.GLB_FncVisible485Driver = CInt(DEFFIL_GetVal(sr))
            Glb0.GLB_FncVisibleNoDriver = CInt(DEFFIL_GetVal(sr))
            Glb0.GLB_FncVisibleUsbDriver = CInt(DEFFIL_GetVal(sr))
            ' This record has no Wi-Fi flag of its own, so Wi-Fi visibility copies the USB flag. A
            ' GetEXTENTIONWIFIVISIBLE record read afterwards replaces it.
            Glb0.GLB_FncVisibleWifiDriver = Glb0.GLB_FncVisibleUsbDriver
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    ''' <summary>
    ''' Single-value record that sets whether the Wi-Fi driver is active.
    ''' </summary>
    Private Sub GetEXTENTIONWIFIENABLE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            Glb0.GLB_FncActiveWifiDriver = CInt(DEFFIL_GetVal(sr))
        Else
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' Sets Wi-Fi driver visibility directly, replacing the value copied from the USB flag by
    ''' GetEXTENTIONVER601 when this record comes after it.
    ''' </summary>
    Private Sub GetEXTENTIONWIFIVISIBLE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            Glb0.GLB_FncVisibleWifiDriver = CInt(DEFFIL_GetVal(sr))
        Else
            DEFFIL_GetVal(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        :  拡張用
    ' 返り値      : 
    ' 機能説明    : USB embedded system support
    '               V3.7 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetEXTENTIONVER37(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Short
        If Write Then
            ' The record starts with a count, followed by that many communication speeds stored in
            ' GLB_ComSpeed from index 0, so GLB_ComSpeed must have at least that many entries.
            ' Example: a count of 3 reads three more values into indexes 0, 1 and 2, and a count
            ' of 0 reads none.
            Glb0.GLB_ComSpeedCnt = CInt(DEFFIL_GetVal(sr))
            For j = 0 To Glb0.GLB_ComSpeedCnt - 1
                Glb0.GLB_ComSpeed(j) = CInt(DEFFIL_GetVal(sr))
            Next
        Else
            ' The count is read even when Write is False, because it decides how many speed
            ' values follow. A count of zero or less reads none.
            For j = 0 To CInt(DEFFIL_GetVal(sr)) - 1
                DEFFIL_GetVal(sr)
            Next
        End If
    End Sub

    Private Sub GetUSBENABLE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The value is cast to EnumComEnable and stored in GLB_ComEnable.
            Glb0.GLB_ComEnable = CType(DEFFIL_GetVal(sr), Glb0.EnumComEnable)
        Else
            DEFFIL_GetVal(sr)
        End If

    End Sub

    Private Sub GetWIFIENABLE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Writes the same GLB_ComEnable as GetUSBENABLE, so whichever of the two records is
            ' read last decides the value.
            Glb0.GLB_ComEnable = CType(DEFFIL_GetVal(sr), Glb0.EnumComEnable)
        Else
            DEFFIL_GetVal(sr)
        End If

    End Sub

    '******************************************************************************
    ' 機能        : CPUバージョン
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetCPUVER(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Both values are read into Glb1.Void, so the CPU version is consumed but not kept;
            ' Write only changes where the values are sent.
            Glb1.Void = DEFFIL_GetVal(sr)
            Glb1.Void = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        : モータモデル
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetMOTORMODEL(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The motor model string is read into Glb1.Void and so is not kept in either case.
            Glb1.Void = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        : 特注コード
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetPARTICULARAPPLICATION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The particular application code is read into Glb1.Void and so is not kept in either
            ' case.
            Glb1.Void = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
        End If
    End Sub



    '******************************************************************************
    ' 機能        : ＦＣ盤
    ' 返り値      : 
    ' 機能説明    :   2002/08
    ' 備考        : 
    '******************************************************************************
    Private Sub GetFCE_MODE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The value goes into GLB_FullCloseEnable at index i, so i picks the entry this record
            ' fills.
            Glb0.GLB_FullCloseEnable(i) = CShort(DEFFIL_GetVal(sr))
        Else
            DEFFIL_GetVal(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        : パラメータコメント
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetPARACOMMENT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' A parameter comment is read with the WithSharp variants, and only when
            ' CheckAndSkip_WithSharp, given GLB_DEFFIL_SkipPrm and a count of 1, returns 0. It is
            ' stored under EnumMKINK.PARA at index i.
            If CheckAndSkip_WithSharp(sr, GLB_DEFFIL_SkipPrm, 1) = 0 Then
                Glb0.GLB_Comment(EnumMKINK.PARA, i) = DEFFIL_GetStr_WithSharp(sr)
            End If
        Else
            If CheckAndSkip_WithSharp(sr, GLB_DEFFIL_SkipPrm, 1) = 0 Then
                DEFFIL_GetStr_WithSharp(sr)
            End If
        End If
    End Sub
    '******************************************************************************
    ' 機能        : ウェーブコメント
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetWAVECOMMENT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Unlike the parameter comment, no skip check is made, so the wave comment string is
            ' always consumed. It is stored under EnumMKINK.WAVE at index i.
            Glb0.GLB_Comment(EnumMKINK.WAVE, i) = DEFFIL_GetStr_WithSharp(sr)
        Else
            DEFFIL_GetStr_WithSharp(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        : 力・周波コメント
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetFREQCOMMENT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Stored under EnumMKINK.TORQ at index i, and read without any skip check.
            Glb0.GLB_Comment(EnumMKINK.TORQ, i) = DEFFIL_GetStr_WithSharp(sr)
        Else
            DEFFIL_GetStr_WithSharp(sr)
        End If
    End Sub

    '******************************************************************************
    ' 機能        : 段取り コメント
    ' 返り値      : 
    ' 機能説明    : 
    ' 備考        : 
    '******************************************************************************
    Private Sub GetSTEPCOMMENT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' Whenever the check returns 0, the comment is consumed, and it is stored only when
        ' Write is True.
        If CheckAndSkip_WithSharp(sr, GLB_DEFFIL_SkipPrm, 1) = 0 Then
            ' Stored under EnumMKINK.STEP2 at index i, behind the same GLB_DEFFIL_SkipPrm check as
            ' the parameter comment.
            If Write Then
                Glb0.GLB_Comment(EnumMKINK.STEP2, i) = DEFFIL_GetStr_WithSharp(sr)
            Else
                DEFFIL_GetStr_WithSharp(sr)
            End If
        End If
    End Sub

End Module
End Namespace

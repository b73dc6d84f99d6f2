' Reads the wave-graph section of a parameter file from a StreamReaderEx into the shared WGD wave
' settings and the FrmGraph controls, with the layout chosen by PVT_WavVersion. Each reader takes
' values strictly in file order through DEFFIL_GetStr and DEFFIL_GetVal, so a field's position is
' its meaning. Values for unused slots are still read and discarded, which keeps the stream
' aligned for whatever is read next. Y offset sliders are zeroed before each Y range change and
' the saved offsets are put back afterwards. The Ver5.0 layout is driven by a count of active
' slots, and a separate reader fills one reference set at a time.
Option Strict Off
Option Explicit On
Imports System.Text
Namespace Project1
Partial Module DefFil
    '===============================================================================================
    '   ﾊﾟﾗﾒｰﾀﾌｧｲﾙ読み込み関数群
    '           GetWAVEGRAPHCONDITION	:(GUIの)グラフ関係設定の読み込み
    '===============================================================================================
    'グラフ取得(Ver3.6用)
    Private Sub GetWAVEGRAPHCONDITION_VER36(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' temp holds the negated Y offsets for slots 0, 1, 2 and 4; this layout reads no offset
        ' for slot 3, so temp(3) stays unused.
        Dim temp(5) As Integer
        ' When either CheckAndSkip call returns True, the routine exits before reading any field
        ' of this section.
        If CheckAndSkip(sr, GLB_DEFFIL_SkipWavCnd, &H38S) Then Exit Sub
        If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, &H38S) Then Exit Sub
        GLB_GraphMesureDate = DEFFIL_GetStr(sr)
        ' The string is read and thrown away only to move the reader past that field.
        DEFFIL_GetStr(sr) '項目数制御は今後サポートしていかないの
        ' Six measurement-request values follow in fixed order, one per slot 0 to 5.
        WGD.GLB_WaveMC.MesReq(0) = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.MesReq(1) = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.MesReq(2) = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.MesReq(3) = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.MesReq(4) = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.MesReq(5) = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
        FrmGraph.CsvReadSldValue = DEFFIL_GetVal(sr) 'Samplingだけでいいんだろ?
        ' Averaging and the sample limit are not read in this layout, so fixed values are assigned
        ' and no earlier setting carries over.
        WGD.GLB_WaveMC.triger_averageing = 0
        WGD.GLB_WaveMC.sample_limit = 255
        WGD.GLB_WaveMC.triger_mode = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_level_A = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_position = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_slope_A = DEFFIL_GetVal(sr)
        ' Offsets are stored with the opposite sign. A stored 10 becomes the slider value -10.
        temp(0) = -DEFFIL_GetVal(sr)
        temp(1) = -DEFFIL_GetVal(sr)
        temp(2) = -DEFFIL_GetVal(sr)
        temp(4) = -DEFFIL_GetVal(sr)
        'このままいくとスクロールバーの相対関係が狂ったままになるような
        'そのため以下の操作で相対関係クリア
        FrmGraph.SldYOff(0).Value = 0
        FrmGraph.SldYOff(1).Value = 0
        FrmGraph.SldYOff(2).Value = 0
        FrmGraph.SldYOff(4).Value = 0
        ' Each range change runs while that slot's slider is at 0. The saved offset is then
        ' applied below against the new range.
        FrmGraph.ChangeYRangeForDefFile(0, DEFFIL_GetVal(sr))
        FrmGraph.ChangeYRangeForDefFile(1, DEFFIL_GetVal(sr))
        FrmGraph.ChangeYRangeForDefFile(2, DEFFIL_GetVal(sr))
        FrmGraph.ChangeYRangeForDefFile(4, DEFFIL_GetVal(sr))
        '確実にロードして表示をアップデートする
        FrmGraph.SldYOff(0).Value = temp(0)
        FrmGraph.SldYOff(1).Value = temp(1)
        FrmGraph.SldYOff(2).Value = temp(2)
        FrmGraph.SldYOff(4).Value = temp(4)
        Dim OffXBackup As Short
        Dim MultXBackup As Short
        ' A single X offset and multiplier pair is copied into every WGDAT entry, so all traces
        ' share one horizontal scaling.
        OffXBackup = DEFFIL_GetVal(sr)
        MultXBackup = DEFFIL_GetVal(sr)
        Dim p As Short
        For p = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            WGD.WGDAT(p).OffX = OffXBackup
            WGD.WGDAT(p).MultX = MultXBackup
        Next p
        ' The scroll position comes directly after the X scale pair.
        FrmGraph.HScr(0).Value = DEFFIL_GetVal(sr)
        ' Six colours for the live traces are followed by six for reference set 0, which is the
        ' only reference set this layout fills.
        WGD.WGDAT(0).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDAT(1).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDAT(2).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDAT(3).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDAT(4).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDAT(5).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDATRef(0, 0).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDATRef(0, 1).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDATRef(0, 2).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDATRef(0, 3).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDATRef(0, 4).ColPlot = DEFFIL_GetVal(sr)
        WGD.WGDATRef(0, 5).ColPlot = DEFFIL_GetVal(sr)
        ' Checked is given a numeric value. With Option Strict Off, a nonzero value converts to
        ' True and 0 converts to False.
        FrmGraph.MnuThick(0).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuThick(1).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuThick(2).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuThick(3).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuThick(4).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuThick(5).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuRefThick(0).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuRefThick(1).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuRefThick(2).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuRefThick(3).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuRefThick(4).Checked = DEFFIL_GetVal(sr)
        FrmGraph.MnuRefThick(5).Checked = DEFFIL_GetVal(sr)
        ' The display switches for all six slots are the last fields of this layout.
        FrmGraph.SetChkDsp(0, DEFFIL_GetVal(sr))
        FrmGraph.SetChkDsp(1, DEFFIL_GetVal(sr))
        FrmGraph.SetChkDsp(2, DEFFIL_GetVal(sr))
        FrmGraph.SetChkDsp(3, DEFFIL_GetVal(sr))
        FrmGraph.SetChkDsp(4, DEFFIL_GetVal(sr))
        FrmGraph.SetChkDsp(5, DEFFIL_GetVal(sr))
    End Sub
    '---------------------------------------------------------------------------
    '   グラフ設定読み込み(Ver5.0)
    '---------------------------------------------------------------------------
    Private Sub GetWAVEGRAPHCONDITION_VER50(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' temp has room for 256 entries, which covers every slot index the loops below can
        ' produce.
        Dim temp(255) As Integer
        Dim wavtmp As Short
        Dim offX As Short, multX As Short
        Dim Irf As Short, i2 As Short
        If CheckAndSkip(sr, GLB_DEFFIL_SkipWavCnd, &H87S) Then Exit Sub
        If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, &H87S) Then Exit Sub
        GLB_GraphMesureDate = DEFFIL_GetStr(sr)
        DEFFIL_GetStr(sr)
        ' The slot count is read as a string and converted implicitly to Short. Slot Irf is active
        ' only when Irf < wavtmp; for example, wavtmp = 3 activates slots 0, 1 and 2.
        wavtmp = DEFFIL_GetStr(sr)
        WGD.GLB_WaveMC.SokuteiNum = wavtmp
        ' Every Selected flag is cleared first, so only items matching a loaded signal number end
        ' up selected.
        For i2 = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            GLB_GrpMsrItm(i2).Selected = False
        Next i2
        For Irf = LBound(WGD.GLB_WaveMC.MesReq) To UBound(WGD.GLB_WaveMC.MesReq)
            If Irf < wavtmp Then
                WGD.GLB_WaveMC.MesReq(Irf) = True
                WGD.GLB_WaveMC.MesNo(Irf) = DEFFIL_GetVal(sr)
                ' Only the first GLB_GrpMsrItm whose ShingouNo equals the slot's signal number is
                ' selected; later matches are not checked.
                For i2 = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                    If GLB_GrpMsrItm(i2).ShingouNo = WGD.GLB_WaveMC.MesNo(Irf) Then
                        GLB_GrpMsrItm(i2).Selected = True
                        Exit For
                    End If
                Next i2
            Else
                WGD.GLB_WaveMC.MesReq(Irf) = False
                WGD.GLB_WaveMC.MesNo(Irf) = 0
                ' For an inactive slot, the value is consumed only to keep later fields aligned.
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        WGD.GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
        FrmGraph.CsvReadSldValue = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_position = DEFFIL_GetVal(sr)
        ' Beyond the Ver3.6 fields, this layout adds single trigger, trigger condition, and two
        ' trigger channels A and B. Each channel has an object, filter, level, slope and delay.
        WGD.GLB_WaveMC.single_triger = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_averageing = 0
        WGD.GLB_WaveMC.sample_limit = 255
        WGD.GLB_WaveMC.triger_condition = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_object_A = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_filter_A = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_level_A = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_slope_A = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_delay_A = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_object_B = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_filter_B = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_level_B = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_slope_B = DEFFIL_GetVal(sr)
        WGD.GLB_WaveMC.triger_delay_B = DEFFIL_GetVal(sr)
        For Irf = LBound(WGD.GLB_WaveMC.MesReq) To UBound(WGD.GLB_WaveMC.MesReq)
            If Irf < wavtmp Then
                ' temp is indexed by slot, matching the restore loop below.
                temp(Irf) = -DEFFIL_GetVal(sr)
                ' The slider is zeroed here so the range change below happens at offset 0,
                ' following the same order as the Ver3.6 reader.
                FrmGraph.SldYOff(Irf).Value = 0
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        For Irf = LBound(WGD.GLB_WaveMC.MesReq) To UBound(WGD.GLB_WaveMC.MesReq)
            If Irf < wavtmp Then
                ' For each slot, the range is set first and the saved offset restored second.
                FrmGraph.ChangeYRangeForDefFile(Irf, DEFFIL_GetVal(sr))
                FrmGraph.SldYOff(Irf).Value = temp(Irf)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        offX = DEFFIL_GetVal(sr)
        multX = DEFFIL_GetVal(sr)
        ' Only active slots receive the X scale and inactive entries keep their earlier values.
        ' This loop reads nothing, so it needs no discards.
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                WGD.WGDAT(Irf).OffX = offX
                WGD.WGDAT(Irf).MultX = multX
            End If
        Next Irf
        FrmGraph.HScr(0).Value = DEFFIL_GetVal(sr)
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                ' The display flag is kept in WGDAT and also pushed to the form's checkbox.
                WGD.WGDAT(Irf).ChkDsp = DEFFIL_GetVal(sr)
                FrmGraph.SetChkDsp(Irf, WGD.WGDAT(Irf).ChkDsp)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                WGD.WGDAT(Irf).ColPlot = DEFFIL_GetVal(sr)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                ' Thickness is stored as a value on WGDAT rather than as a menu check, as the
                ' Ver3.6 reader does.
                WGD.WGDAT(Irf).Thick = DEFFIL_GetVal(sr)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
    End Sub
    ''' <summary>
    ''' Fills reference set RefNo from the stream, covering its slot count, signal numbers, display
    ''' flags, colours and thicknesses, with the same active-slot rule as the main Ver5.0 reader. No
    ''' CheckAndSkip call guards it, so it always reads its full block.
    ''' </summary>
    Private Sub GetWAVEGRAPHCONDITION_VER50_REF(ByRef sr As StreamReaderEx, ByRef i As Short, ByRef RefNo As Short, Optional ByRef Write As Boolean = True)
        Dim wavtmp As Short
        Dim Irf As Short
        wavtmp = DEFFIL_GetStr(sr)
        WGD.GLB_WaveMCRef(RefNo).SokuteiNum = wavtmp '参照毎の設定
        If 0 < wavtmp Then
            ' GLB_WaveMCRef_LastUseIndex only grows, to the highest RefNo loaded with at least one
            ' active slot. A set with count 0 never raises it. Loading set 2 and then set 1 leaves
            ' it at 2.
            If WGD.GLB_WaveMCRef_LastUseIndex < RefNo Then
                WGD.GLB_WaveMCRef_LastUseIndex = RefNo
            End If
        End If
        WGD.GLB_WaveMCRef(RefNo).SokuteiNum = wavtmp
        ' The loop bounds come from the main GLB_WaveMC.MesReq, but the indexes are used on the
        ' reference set's own arrays.
        For Irf = LBound(WGD.GLB_WaveMC.MesReq) To UBound(WGD.GLB_WaveMC.MesReq)
            If Irf < wavtmp Then
                WGD.GLB_WaveMCRef(RefNo).MesReq(Irf) = True
                WGD.GLB_WaveMCRef(RefNo).MesNo(Irf) = DEFFIL_GetVal(sr)
            Else
                WGD.GLB_WaveMCRef(RefNo).MesReq(Irf) = False
                WGD.GLB_WaveMCRef(RefNo).MesNo(Irf) = 0
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        ' Display, colour and thickness blocks each hold one value per WGDAT slot, and each block
        ' is read in full whatever the active count.
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                WGD.WGDATRef(RefNo, Irf).ChkDsp = DEFFIL_GetVal(sr)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                WGD.WGDATRef(RefNo, Irf).ColPlot = DEFFIL_GetVal(sr)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
        For Irf = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If Irf < wavtmp Then
                WGD.WGDATRef(RefNo, Irf).Thick = DEFFIL_GetVal(sr)
            Else
                DEFFIL_GetVal(sr)
            End If
        Next Irf
    End Sub
    Private Sub GetWAVEGRAPHCONDITION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        ' DatVer4 files use the Ver3.6 layout, and Ver2 files go to the reference or the live
        ' reader according to the reference-loading flag. An unknown version only shows a
        ' localized message, reads nothing and leaves the stream unmoved.
        Select Case PVT_WavVersion
            Case EnumWaveFileVersion.GCTONE_DatVer5
                GetWAVEGRAPHCONDITION_VER50(sr, i, Write)
            Case EnumWaveFileVersion.GCTONE_DatVer4
                GetWAVEGRAPHCONDITION_VER36(sr, i, Write)
            Case EnumWaveFileVersion.GCTONE_DatVer3
                GetWAVEGRAPHCONDITION_VER3(sr, i, Write)
            Case EnumWaveFileVersion.GCTONE_DatVer2
                If GLB_DEFFIL_WavRefLoading = True Then
                    GetWAVEGRAPHCONDITION_VER2_ToRef(sr, i, Write)
                Else
                    GetWAVEGRAPHCONDITION_VER2_ToObs(sr, i, Write)
                End If
            Case Else
                MsgBox(GLB15.rm.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_Unkonwn").ToString)
        End Select
    End Sub
End Module
End Namespace

Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Minas6ToolComm
Namespace Project1
Partial Module DefFil

    ''' <summary>
    ''' Reads one VER2 waveform-graph section. It holds four channels only, so channels 4 and 5 are
    ''' forced off. With Write = False it consumes the same entries without applying them, which
    ''' keeps the reader aligned for the next section.
    ''' </summary>
    Private Sub GetWAVEGRAPHCONDITION_VER2_ToObs(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim dspofs(4) As Integer
        Dim Y2Max As Short

        If Write Then
            ' A VER2 section cannot be skipped. The flag only shows a notice, and the values below
            ' are applied anyway.
            If GLB_DEFFIL_SkipWavCnd Then
                MsgBox(rm.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_ReadForcibly").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_Notice").ToString)
            End If

            ' CDate throws on text that is not a date, which abandons the rest of the section. The
            ' string after the date is read and discarded.
            Glb0.GLB_GraphMesureDate = CDate(DEFFIL_GetStr(sr))
            Call DEFFIL_GetStr(sr)

            WGD.GLB_WaveMC.MesReq(0) = DEFFIL_GetVal(sr)   'wavech[0]
            WGD.GLB_WaveMC.MesReq(1) = DEFFIL_GetVal(sr)   'wavech[1]
            WGD.GLB_WaveMC.MesReq(2) = DEFFIL_GetVal(sr)   'wavech[2]
            WGD.GLB_WaveMC.MesReq(3) = DEFFIL_GetVal(sr)   'wavech[3]
            WGD.GLB_WaveMC.MesReq(4) = False   'wavech[4]
            WGD.GLB_WaveMC.MesReq(5) = False   'wavech[5]

            Call FrmGraph.DataIsValid(0, 0, DEFFIL_GetVal(sr))
            Call FrmGraph.DataIsValid(1, 1, DEFFIL_GetVal(sr))
            Call FrmGraph.DataIsValid(2, 2, DEFFIL_GetVal(sr))
            Call FrmGraph.DataIsValid(3, 3, DEFFIL_GetVal(sr))
            Call FrmGraph.DataIsValid(4, 4, False)
            Call FrmGraph.DataIsValid(5, 5, False)

            WGD.GLB_WaveMC.sample_time = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_mode = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_level_A = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_position = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_slope_A = DEFFIL_GetVal(sr)

            ' Offsets are stored with the opposite sign, so a stored 120 becomes slider value
            ' -120. They come before the zoom values in the file but are applied only after the
            ' ranges change, so they are held in dspofs until then.
            dspofs(0) = -DEFFIL_GetVal(sr)
            dspofs(1) = -DEFFIL_GetVal(sr)
            dspofs(2) = -DEFFIL_GetVal(sr)
            ' VER2 stores no Y3 offset or range, so both are fixed at 0.
            dspofs(4) = 0

            ' Sliders 0, 1, 2 and 4 are used. Index 4 is the Y3 axis, and this routine never sets
            ' index 3.
            FrmGraph.SldYOff(0).Value = 0
            FrmGraph.SldYOff(1).Value = 0
            FrmGraph.SldYOff(2).Value = 0
            FrmGraph.SldYOff(4).Value = 0
            'Y0 Zoom Control
            Y2Max = DEFFIL_GetVal(sr) + 4

            ' Only the Y0 value is shifted by 4 before use, so a stored 2 gives 6. Y2Max is Short,
            ' so the sum must stay within -32768..32767.
            FrmGraph.ChangeYRangeForDefFile(0, Y2Max)
            'Y1 Zoom Control
            Y2Max = DEFFIL_GetVal(sr)

            FrmGraph.ChangeYRangeForDefFile(1, Y2Max)
            'Y2 Zoom Control
            Y2Max = DEFFIL_GetVal(sr)

            FrmGraph.ChangeYRangeForDefFile(2, Y2Max)
            'Y3 Zoom Control
            FrmGraph.ChangeYRangeForDefFile(4, 0)

            FrmGraph.SldYOff(0).Value = dspofs(0)
            FrmGraph.SldYOff(1).Value = dspofs(1)
            FrmGraph.SldYOff(2).Value = dspofs(2)
            FrmGraph.SldYOff(4).Value = dspofs(4)

            ' CH0Offsetの読み込み
            Dim CH0OFF As Single = DEFFIL_GetVal(sr)
            ' CH0Cof_AのROM値の読み込み
            Dim CH0ROM As Single = DEFFIL_GetVal(sr)
            'Y軸オフセット・実時間オフセットおよびY軸倍率・実時間倍率の初期値設定
            Dim col As Short
            ' Every channel gets the same offset and multiplier, taken from the channel 0 values
            ' in the file.
            For col = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                WGD.WGDAT(col).OffX = CH0OFF
                WGD.WGDAT(col).MultX = CH0ROM
            Next col

            FrmGraph.HScr(0).Value = DEFFIL_GetVal(sr)
            ' VER2 stores four live colours only. Reference set 0 copies them below because the
            ' file has no reference colours.
            WGD.WGDAT(0).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(1).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(2).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(3).ColPlot = DEFFIL_GetVal(sr)
            'Ref側のカラーの初期化
            WGD.WGDATRef(0, 0).ColPlot = WGD.WGDAT(0).ColPlot
            WGD.WGDATRef(0, 1).ColPlot = WGD.WGDAT(1).ColPlot
            WGD.WGDATRef(0, 2).ColPlot = WGD.WGDAT(2).ColPlot
            WGD.WGDATRef(0, 3).ColPlot = WGD.WGDAT(3).ColPlot

            ' CBool turns any nonzero value into True.
            FrmGraph.MnuThick(0).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(1).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(2).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(3).Checked = CBool(DEFFIL_GetVal(sr))
            '最後の二つは太線無し固定
            FrmGraph.MnuThick(4).Checked = False
            FrmGraph.MnuThick(5).Checked = False

            'Ref側の太線表示設定は、表示設定=無しなので、全部表示なし固定
            FrmGraph.MnuRefThick(0).Checked = False
            FrmGraph.MnuRefThick(1).Checked = False
            FrmGraph.MnuRefThick(2).Checked = False
            FrmGraph.MnuRefThick(3).Checked = False
            FrmGraph.MnuRefThick(4).Checked = False
            FrmGraph.MnuRefThick(5).Checked = False

            ' Only bit 0 of each stored visibility value is used. A stored 3 passes 1, and a
            ' stored 2 passes 0.
            Call FrmGraph.SetChkDsp(0, DEFFIL_GetVal(sr) And 1)
            Call FrmGraph.SetChkDsp(1, DEFFIL_GetVal(sr) And 1)
            Call FrmGraph.SetChkDsp(2, DEFFIL_GetVal(sr) And 1)
            Call FrmGraph.SetChkDsp(3, DEFFIL_GetVal(sr) And 1)
            Call FrmGraph.SetChkDsp(4, 0)
            Call FrmGraph.SetChkDsp(5, 0)
        Else
            ' Reads exactly what the Write branch reads, 2 strings and then 35 values. Any
            ' difference would make every later section start at the wrong position.
            Call DEFFIL_GetStr(sr)
            Call DEFFIL_GetStr(sr)

            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)

            Call DEFFIL_GetVal(sr)

            '以下省略
            'Ver1.09 ここまで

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
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
        End If
    End Sub

    ''' <summary>
    ''' Reads one VER3 section. It covers all six channels plus separate reference colours and
    ''' reference line thickness.
    ''' </summary>
    Private Sub GetWAVEGRAPHCONDITION_VER3(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim dspofs(5) As Integer
        Dim Y2Max As Short
        Dim ch0off As Short, ch0rom As Short
        Dim col As Short
        If Write Then
            ' If CheckAndSkip returns True for either flag, nothing from this section is applied.
            ' The same checks run in both branches before any other read.
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavCnd, 56) Then Exit Sub
            If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 56) Then Exit Sub

            Glb0.GLB_GraphMesureDate = CDate(DEFFIL_GetStr(sr))
            Call DEFFIL_GetStr(sr)

            WGD.GLB_WaveMC.MesReq(0) = DEFFIL_GetVal(sr)    '0
            WGD.GLB_WaveMC.MesReq(1) = DEFFIL_GetVal(sr)    '1
            WGD.GLB_WaveMC.MesReq(2) = DEFFIL_GetVal(sr)    '2
            WGD.GLB_WaveMC.MesReq(3) = DEFFIL_GetVal(sr)    '3
            WGD.GLB_WaveMC.MesReq(4) = DEFFIL_GetVal(sr)    '4
            WGD.GLB_WaveMC.MesReq(5) = DEFFIL_GetVal(sr)    '5


            ' The value after sample_unit goes to
            ' FrmGraph.CsvReadSldValue.
            WGD.GLB_WaveMC.sample_time = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
            FrmGraph.CsvReadSldValue = DEFFIL_GetVal(sr)

            ' These are not stored in VER3. Trigger averaging is reset to 0 and the sample limit
            ' to 255 on every load.
            WGD.GLB_WaveMC.triger_averageing = 0
            WGD.GLB_WaveMC.sample_limit = 255

            WGD.GLB_WaveMC.triger_mode = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_level_A = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_position = DEFFIL_GetVal(sr)
            WGD.GLB_WaveMC.triger_slope_A = DEFFIL_GetVal(sr)

            ' The sign flip is the same as in VER2, but here the Y3 offset at index 4 is stored
            ' too.
            dspofs(0) = -DEFFIL_GetVal(sr)
            dspofs(1) = -DEFFIL_GetVal(sr)
            dspofs(2) = -DEFFIL_GetVal(sr)
            dspofs(4) = -DEFFIL_GetVal(sr)

            FrmGraph.SldYOff(0).Value = 0
            FrmGraph.SldYOff(1).Value = 0
            FrmGraph.SldYOff(2).Value = 0
            FrmGraph.SldYOff(4).Value = 0
            'Y0 Zoom Control
            Y2Max = DEFFIL_GetVal(sr) + 4

            FrmGraph.ChangeYRangeForDefFile(0, Y2Max)
            'Y1 Zoom Control
            Y2Max = DEFFIL_GetVal(sr)

            FrmGraph.ChangeYRangeForDefFile(1, Y2Max)
            'Y2 Zoom Control
            Y2Max = DEFFIL_GetVal(sr)

            FrmGraph.ChangeYRangeForDefFile(2, Y2Max)
            'Y3 Zoom Control
            Y2Max = DEFFIL_GetVal(sr)

            FrmGraph.ChangeYRangeForDefFile(4, Y2Max)

            FrmGraph.SldYOff(0).Value = dspofs(0)
            FrmGraph.SldYOff(1).Value = dspofs(1)
            FrmGraph.SldYOff(2).Value = dspofs(2)
            FrmGraph.SldYOff(4).Value = dspofs(4)

            ' ch0off and ch0rom are Short, unlike the Single values in VER2. A stored value
            ' outside -32768..32767 throws OverflowException.
            ch0off = DEFFIL_GetVal(sr)

            ch0rom = DEFFIL_GetVal(sr)
            'Y軸オフセット・実時間オフセットおよびY軸倍率・実時間倍率の初期値設定
            For col = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                WGD.WGDAT(col).OffX = ch0off
                WGD.WGDAT(col).MultX = ch0rom
            Next col

            FrmGraph.HScr(0).Value = DEFFIL_GetVal(sr)
            WGD.WGDAT(0).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(1).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(2).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(3).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(4).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDAT(5).ColPlot = DEFFIL_GetVal(sr)
            'Ref側のカラーの初期化
            WGD.WGDATRef(0, 0).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDATRef(0, 1).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDATRef(0, 2).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDATRef(0, 3).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDATRef(0, 4).ColPlot = DEFFIL_GetVal(sr)
            WGD.WGDATRef(0, 5).ColPlot = DEFFIL_GetVal(sr)

            FrmGraph.MnuThick(0).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(1).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(2).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(3).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(4).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuThick(5).Checked = CBool(DEFFIL_GetVal(sr))

            FrmGraph.MnuRefThick(0).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuRefThick(1).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuRefThick(2).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuRefThick(3).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuRefThick(4).Checked = CBool(DEFFIL_GetVal(sr))
            FrmGraph.MnuRefThick(5).Checked = CBool(DEFFIL_GetVal(sr))

            ' Unlike VER2, the whole stored value goes through CShort with no bit mask.
            FrmGraph.SetChkDsp(0, CShort(DEFFIL_GetVal(sr)))
            FrmGraph.SetChkDsp(1, CShort(DEFFIL_GetVal(sr)))
            FrmGraph.SetChkDsp(2, CShort(DEFFIL_GetVal(sr)))
            FrmGraph.SetChkDsp(3, CShort(DEFFIL_GetVal(sr)))
            FrmGraph.SetChkDsp(4, CShort(DEFFIL_GetVal(sr)))
            FrmGraph.SetChkDsp(5, CShort(DEFFIL_GetVal(sr)))
        Else
            If CheckAndSkip(sr, GLB_DEFFIL_SkipWavCnd, 56) Then Exit Sub
            If CheckAndSkip(sr, GLB_DEFFIL_WavRefLoading, 56) Then Exit Sub
            Call DEFFIL_GetStr(sr)
            Call DEFFIL_GetStr(sr)
            Call DEFFIL_GetVal(sr)

            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            '以下省略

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
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
            Call DEFFIL_GetVal(sr)
        End If
    End Sub

End Module

End Namespace

' Writes wave-graph measurement settings to a StreamWriterEx as value/label lines, with every
' label taken from the GLB15.rm resource manager. The values come from module-level globals: the
' main setup in WGD.GLB_WaveMC, the per-slot display data in WGD.WGDAT, and the reference copies
' in GLB_WaveMCRef and WGDATRef. The VER5 writers first count the enabled MesReq flags. Every
' per-slot list then covers the whole array, so the number of lines written stays fixed however
' many slots are enabled. PutWAVEGRAPHSTATUS picks either the VER5 status writer or a flat older
' layout, based on PVT_WavVersion.
Option Strict Off
Option Explicit On

Imports Gantry

Namespace Project1
Partial Module DefFil
    Private Sub PutWAVEGRAPHCONDITIONVER5(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim wCnt, Cnt As Short
        Dim Comment As String

        ' wCnt counts the MesReq flags that are True. The per-slot loops below compare against it.
        wCnt = 0

        '測定条件
        PutStrLine(sw, GLB_GraphMesureDate.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DateTime").ToString)
        PutStrLine(sw, GLB_KiSyuMei, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Model").ToString)

        For Cnt = LBound(WGD.GLB_WaveMC.MesReq) To UBound(WGD.GLB_WaveMC.MesReq)
            If WGD.GLB_WaveMC.MesReq(Cnt) = True Then wCnt = wCnt + 1
        Next

        ' The count is written before the slot lists. For example, if MesReq holds True, False,
        ' True, then wCnt is 2. Slots 0 and 1 of each later list get real values and every other
        ' slot gets 0. This follows the index position, not which flags were set.
        PutStrLine(sw, wCnt, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Measuringcount").ToString)

        For Cnt = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
            If (Cnt < wCnt) Then
                ' In VB, + binds tighter than &, so Cnt + 1 is added first and then appended as
                ' text. Slot 0 is therefore labelled with the label text followed by "1".
                PutValLine(sw, WGD.GLB_WaveMC.MesNo(Cnt), GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & Cnt + 1)
            Else
                ' A zero placeholder is written for slots at or past wCnt, so each list always has
                ' one line per array element.
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & Cnt + 1)
            End If
        Next Cnt

        PutValLine(sw, WGD.GLB_WaveMC.sample_unit, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling").ToString) 'unit is us

        PutValLine(sw, WGD.GLB_WaveMC.sample_time, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling").ToString)

        PutValLine(sw, WGD.GLB_WaveMC.triger_position, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerposition").ToString)
        PutValLine(sw, WGD.GLB_WaveMC.single_triger, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Singletrigger").ToString)

        PutValLine(sw, WGD.GLB_WaveMC.triger_condition, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggercondition").ToString)

        ' Comment holds the suffix for trigger A. It is appended to each of the five trigger
        ' labels below, then replaced by the B suffix before the B block.
        Comment = GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_A").ToString
        PutValLine(sw, WGD.GLB_WaveMC.triger_object_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_filter_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_level_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_slope_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerslope").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_delay_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Delay").ToString & Comment)

        Comment = GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_B").ToString
        PutValLine(sw, WGD.GLB_WaveMC.triger_object_B, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_filter_B, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_level_B, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_slope_B, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerslope").ToString & Comment)
        PutValLine(sw, WGD.GLB_WaveMC.triger_delay_B, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Delay").ToString & Comment)

        ' This loop and the later ones take their bounds from WGDAT, not MesNo. Their length
        ' therefore follows the size of the WGDAT array. The same wCnt cut-off decides between the
        ' real value and 0.
        For Cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If (Cnt < wCnt) Then
                PutValLine(sw, WGD.WGDAT(Cnt).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringoffset").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringoffset").ToString & Cnt + 1)
            End If
        Next Cnt

        For Cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If (Cnt < wCnt) Then
                ' RangeIdx is written as stored, with no conversion to a physical range here.
                PutValLine(sw, WGD.WGDAT(Cnt).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measurinrange").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measurinrange").ToString & Cnt + 1)
            End If
        Next Cnt

        ' The time offset and time rate come only from slot 0. They are written once, even when
        ' wCnt is 0.
        PutValLine(sw, WGD.WGDAT(0).OffX, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Offsettime").ToString)
        PutValLine(sw, WGD.WGDAT(0).MultX, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_RateTime").ToString)
        ' TimeScr_Position is a single module-level value, written once and not per slot.
        PutValLine(sw, WGD.TimeScr_Position, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_slidePosition").ToString)

        For Cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If (Cnt < wCnt) Then
                ' The display flag, colour and line thickness lists follow, in that order. Each is
                ' written in full before the next starts.
                PutValLine(sw, WGD.WGDAT(Cnt).ChkDsp, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringData").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringData").ToString & Cnt + 1)
            End If
        Next Cnt

        For Cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If (Cnt < wCnt) Then
                PutValLine(sw, WGD.WGDAT(Cnt).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringColor").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringColor").ToString & Cnt + 1)
            End If
        Next Cnt

        For Cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If (Cnt < wCnt) Then
                PutValLine(sw, WGD.WGDAT(Cnt).Thick, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringLine").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringLine").ToString & Cnt + 1)
            End If
        Next Cnt

    End Sub

    ''' <summary>
    ''' Writes the settings for the reference slot chosen by RefNo. Only the count, the measurement
    ''' numbers, and the display, colour and thickness lists are written. There are no date, model,
    ''' sampling, trigger or offset lines. RefNo must be a valid index into both GLB_WaveMCRef and
    ''' the first dimension of WGDATRef.
    ''' </summary>
    Private Sub PutWAVEGRAPHCONDITIONVER5_REF(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef RefNo As Short)
        Dim wCnt, Cnt As Short

        ' The count is rebuilt from this reference's own MesReq flags, so it can differ from the
        ' main writer's count.
        wCnt = 0

        For Cnt = LBound(WGD.GLB_WaveMCRef(RefNo).MesReq) To UBound(WGD.GLB_WaveMCRef(RefNo).MesReq)
            If WGD.GLB_WaveMCRef(RefNo).MesReq(Cnt) = True Then wCnt = wCnt + 1
        Next

        ' The count line uses the same label as the main writer, so both blocks share one key for
        ' it.
        PutStrLine(sw, wCnt, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Measuringcount").ToString)

        For Cnt = LBound(WGD.GLB_WaveMCRef(RefNo).MesNo) To UBound(WGD.GLB_WaveMCRef(RefNo).MesNo)
            If (Cnt < wCnt) Then
                PutValLine(sw, WGD.GLB_WaveMCRef(RefNo).MesNo(Cnt), GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno").ToString & Cnt + 1)
            End If
        Next Cnt

        ' Dimension 2 of WGDATRef gives the slot range and RefNo fixes the row. The list length is
        ' set by the array's second dimension, not by MesNo.
        For Cnt = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
            If (Cnt < wCnt) Then
                ' The same rule applies as in the main writer: slots below wCnt carry the stored
                ' value and the rest carry 0.
                PutValLine(sw, WGD.WGDATRef(RefNo, Cnt).ChkDsp, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringData").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringData").ToString & Cnt + 1)
            End If
        Next Cnt

        For Cnt = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
            If (Cnt < wCnt) Then
                PutValLine(sw, WGD.WGDATRef(RefNo, Cnt).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringColor").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringColor").ToString & Cnt + 1)
            End If
        Next Cnt

        For Cnt = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
            If (Cnt < wCnt) Then
                PutValLine(sw, WGD.WGDATRef(RefNo, Cnt).Thick, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringLine").ToString & Cnt + 1)
            Else
                PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringLine").ToString & Cnt + 1)
            End If
        Next Cnt

    End Sub

    ''' <summary>
    ''' Only GCTONE_DatVer5 goes to the VER5 status writer. Every other version value writes the
    ''' flat older layout below.
    ''' </summary>
    Private Sub PutWAVEGRAPHSTATUS(ByRef sw As StreamWriterEx, ByRef i As Short)
        If PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5 Then
            PutWAVEGRAPHSTATUSVER5(sw, i)
        Else
            ' The older layout writes sampling, trigger mode, trigger position, and level and
            ' slope for trigger A only. It has no slot count and no trigger B values.
            PutValLine(sw, WGD.GLB_WaveMC.sample_unit, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling").ToString) 'unit is us

            PutValLine(sw, WGD.GLB_WaveMC.sample_time, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling").ToString)

            PutValLine(sw, WGD.GLB_WaveMC.triger_mode, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerMode").ToString)

            PutValLine(sw, WGD.GLB_WaveMC.triger_level_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerLevel").ToString)
            PutValLine(sw, WGD.GLB_WaveMC.triger_position, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerposition").ToString)

            PutValLine(sw, WGD.GLB_WaveMC.triger_slope_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerslope").ToString)

            ' Indices 0 to 5 are fixed, so WGDAT needs at least six elements here. If it has
            ' fewer, an index-out-of-range exception is raised. Each slot writes only its
            ' DataValid flag, under its own resource label.
            PutValLine(sw, WGD.WGDAT(0).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataActual").ToString)
            PutValLine(sw, WGD.WGDAT(1).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataTorque").ToString)
            PutValLine(sw, WGD.WGDAT(2).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataPosition").ToString)
            PutValLine(sw, WGD.WGDAT(3).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DatacommandedSpeed").ToString)
            PutValLine(sw, WGD.WGDAT(4).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_DataFullClose").ToString)
            PutValLine(sw, WGD.WGDAT(5).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_DataPosition").ToString)
        End If
    End Sub
End Module
End Namespace

' Loads per-model name definition files and writes tab-indented value lines for a settings file.
' LoadNameModel resolves a base .DEF5 path under the application data folder, then loads numbered
' companion files. It does this first through FIL_LoadName and, when the resource encoding is not
' UTF-16, again through FIL_LoadName_EN under a temporary en-US UI culture. FIL_LoadNameSeries and
' FIL_LoadNameModel choose which base names to load, and the series one also loads alarm and
' safety CSV data into module-level flags. The Put* writers share one line shape (a tab, a value
' and an optional ",#" comment), and the section writers call them in a fixed sequence that reads
' global state and form controls.
Namespace Project1
Partial Module DefFil

    Private Function LoadNameModel(ByRef FName As String) As Boolean
        Dim msg, Name As String, i As Short
        Dim FAppDat As Boolean

        ' The result stays False unless a base file loads in either pass; if an exception is
        ' caught, the function returns whatever result it had reached by then.
        LoadNameModel = False
        Try
            Name = "ini\def\" & FName & ".DEF5"
            msg = uty.UTY_AppDataFullPath(Name)
            If FIL_LoadName(msg, True, True) Then
                LoadNameModel = True
                ' Companion files are tried only after the base file loads, using a two-digit
                ' uppercase hex suffix: FName "A" gives A00.DEF5, A01.DEF5 … A0A.DEF5 … AFF.DEF5.
                ' The loop stops at the first file that fails to load, so a missing number hides
                ' every later file.
                For i = 0 To 255
                    Name = "ini\def\" & FName & Right("00" & Hex(i), 2) & ".DEF5"
                    msg = uty.UTY_AppDataFullPath(Name)
                    If Not FIL_LoadName(msg, True, True) Then Exit For
                Next
            End If

            ' The second pass runs only when the resource string EncordName is not "UTF-16". It
            ' can set the result to True even when the first pass found no base file.
            If GLB15.rm.GetString("EncordName").ToString <> "UTF-16" Then
                ' The UI culture is switched to en-US only for the EN loads and then restored from
                ' GLB15.culture. The catch block restores it as well, so an exception does not
                ' leave the thread in en-US.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)

                Name = "ini\def\" & FName & ".DEF5"
                msg = uty.UTY_AppDataFullPath(Name)
                FAppDat = True
                If FIL_LoadName_EN(msg, FAppDat) Then
                    LoadNameModel = True
                    For i = 0 To 255
                        Name = "ini\def\" & FName & Right("00" & Hex(i), 2) & ".DEF5"
                        msg = uty.UTY_AppDataFullPath(Name)
                        FAppDat = True
                        If Not FIL_LoadName_EN(msg, FAppDat) Then Exit For
                    Next
                End If

                System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            End If

        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            ' The full exception text goes to a message box instead of propagating to the caller.
            MsgBox(ex.ToString)
        End Try
    End Function
    

    Public Function FIL_LoadNameSeries(ByRef SeriesMei As String) As Boolean
        Dim ret As Boolean, S As String, FPath As String
        ' Series files sit in a folder named after the series, so series "X" loads
        ' ini\def\X\X.DEF5 and then X\X00.DEF5 onward.
        ret = LoadNameModel(SeriesMei & "\" & SeriesMei)

        S = "ini\def\" & GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.AlarmMessage, True)
        FPath = uty.UTY_AppDataFullPath(S)
        ' Alarm and safety data load whatever the model load returned. Their success goes into
        ' module-level flags, so the return value reflects only the name-model load.
        CSVFILEErrorDataLoaded = ErrorFileRead(FPath, False, False)

        S = "ini\def\" & GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.SafetyInfo, True)
        FPath = uty.UTY_AppDataFullPath(S)
        CSVFILESafetyDataLoaded = CSV_GetSafetyInfoData(FPath, False)

        Return ret
    End Function

    Sub FIL_LoadNameModel(ByRef KiSyuMei As String)
        ' Both results are discarded. The plain name is loaded first, then the name followed by
        ' uty.UTY_VerFName.
        Void = LoadNameModel(KiSyuMei)
        Void = LoadNameModel(KiSyuMei & uty.UTY_VerFName)
    End Sub

    Private Sub PutValLine(ByRef sw As StreamWriterEx, ByRef V As Object, ByRef Cmt As String)
        Dim Vtmp As Object
        Dim D As Double = 0
        ' Booleans become 1 or 0, and Doubles are formatted with "g" in JPNCulture so the decimal
        ' separator is a period, which Val can parse. For example, True writes 1 and 2.5 writes
        ' 2.5. Because everything passes through Val, text like "12abc" writes 12 and "abc" writes
        ' 0.
        If VarType(V) = VariantType.Boolean Then
            If V = True Then
                Vtmp = 1
            Else
                Vtmp = 0
            End If
        ElseIf VarType(V) = VariantType.Double Then
            D = V
            Vtmp = D.ToString("g", GLB15.JPNCulture)
        Else
            Vtmp = V
        End If
        ' An empty comment leaves out the ",#" field entirely rather than writing an empty one.
        If Cmt = "" Then
            sw.PrintLine(TAB, Val(Vtmp))
        Else
            sw.PrintLine(TAB, Val(Vtmp), ",#" & Cmt)
        End If
    End Sub
    Private Sub PutStrLine(ByRef sw As StreamWriterEx, ByRef S As String, ByRef Cmt As String)
        If Cmt = "" Then
            ' The string is written as given, without the numeric conversion PutValLine applies.
            sw.PrintLine(TAB, S)
        Else
            sw.PrintLine(TAB, S, ",#" & Cmt)
        End If
    End Sub
    Private Sub PutHexLine(ByRef sw As StreamWriterEx, ByRef V As Object, ByRef Cmt As String)
        If Cmt = "" Then
            ' Hex has no zero padding or width, so 255 writes 0xFF and 5 writes 0x5.
            sw.PrintLine(TAB, "0x" & Hex(V))
        Else
            sw.PrintLine(TAB, "0x" & Hex(V), ",#" & Cmt)
        End If
    End Sub


    Private Sub PutDEBUGSTATE(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' Writes seven lines in fixed order: user level, splash timer interval, three check states
        ' of the system console form, that form's visibility as 1 or 0, and a constant 0.
        PutValLine(sw, GLB_UserLevel, GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Userlevel").ToString)
        PutValLine(sw, (FrmOpen.Timer1.Interval), GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Splash").ToString)
        PutValLine(sw, (FrmSysCon.ChkDmyCom.CheckState), GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Virtual").ToString)
        PutValLine(sw, (FrmSysCon.ChkComLog.CheckState), GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_CommLog").ToString)
        PutValLine(sw, (FrmSysCon.ChkLogWin.CheckState), GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_VBlog").ToString)
        PutValLine(sw, FrmSysCon.Visible, GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Debug").ToString)
        PutValLine(sw, 0, GLB15.rm.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_CommTest").ToString)
    End Sub
    Private Sub PutWAVEGRAPHVERSION(ByRef sw As StreamWriterEx, ByRef i As Short)
        PutValLine(sw, 5S, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHVERSION_Ver").ToString)
    End Sub
    Private Sub PutWAVEGRAPHCONDITIONVER2(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' A fixed pattern with JPNCulture keeps the text independent of the current thread
        ' culture, giving slash-separated dates and 24-hour time.
        PutStrLine(sw, GLB_GraphMesureDate.ToString("yyyy/MM/dd HH:mm:ss", GLB15.JPNCulture), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DateTime").ToString)
        PutStrLine(sw, GLB_KiSyuMei, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Model").ToString)

        ' Lines carry no key, only a value and a comment, so each entry's meaning comes from its
        ' position. Inserting or reordering a line shifts every entry after it. Request and
        ' validity flags are written for all four channels.
        PutValLine(sw, GLB_WaveMC.MesReq(WVMESACT), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureActual").ToString)
        PutValLine(sw, GLB_WaveMC.MesReq(WVMESTOR), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureTorque").ToString)
        PutValLine(sw, GLB_WaveMC.MesReq(WVMESPUL), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasurePosition").ToString)
        PutValLine(sw, GLB_WaveMC.MesReq(WVMESINS), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureCommandedspeed").ToString)

        PutValLine(sw, WGDAT(WVMESACT).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataActual").ToString)
        PutValLine(sw, WGDAT(WVMESTOR).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataTorque").ToString)
        PutValLine(sw, WGDAT(WVMESPUL).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataPosition").ToString)
        PutValLine(sw, WGDAT(WVMESINS).DataValid, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DatacommandedSpeed").ToString)
        'waveform setting

        PutValLine(sw, GLB_WaveMC.sample_time, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling").ToString)
        PutValLine(sw, GLB_WaveMC.sample_unit, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling").ToString)
        PutValLine(sw, GLB_WaveMC.triger_mode, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerMode").ToString)
        PutValLine(sw, GLB_WaveMC.triger_level_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerLevel").ToString)
        PutValLine(sw, GLB_WaveMC.triger_position, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerposition").ToString)
        PutValLine(sw, GLB_WaveMC.triger_slope_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerslope").ToString)
        ' Offsets and ranges cover three channels only, with no commanded-speed entry. Time
        ' offset, time multiplier and scroll position come from the actual channel alone.
        PutValLine(sw, WGDAT(WVMESACT).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsetactual").ToString)
        PutValLine(sw, WGDAT(WVMESTOR).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettorque").ToString)
        PutValLine(sw, WGDAT(WVMESPUL).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_OffsetSpeed").ToString)
        PutValLine(sw, WGDAT(WVMESACT).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeSpeed").ToString)
        PutValLine(sw, WGDAT(WVMESTOR).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeTorque").ToString)
        PutValLine(sw, WGDAT(WVMESPUL).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangePosition").ToString)
        PutValLine(sw, WGDAT(WVMESACT).OffX, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettime").ToString)
        PutValLine(sw, WGDAT(WVMESACT).MultX, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RateTime").ToString)
        PutValLine(sw, FrmGraph.HScr(WVMESACT), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_slidePosition").ToString)
        ' Colors, line thickness and display entries return to four channels each, and the checked
        ' menu states are written as 1 or 0.
        PutValLine(sw, WGDAT(WVMESACT).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorSpeed").ToString)
        PutValLine(sw, WGDAT(WVMESTOR).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colortorque").ToString)
        PutValLine(sw, WGDAT(WVMESPUL).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colorposition").ToString)
        PutValLine(sw, WGDAT(WVMESINS).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorcommandedSpeed").ToString)
        PutValLine(sw, FrmGraph.MnuThick(WVMESACT).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linespeed").ToString)
        PutValLine(sw, FrmGraph.MnuThick(WVMESTOR).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linetorque").ToString)
        PutValLine(sw, FrmGraph.MnuThick(WVMESPUL).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Lineposition").ToString)
        PutValLine(sw, FrmGraph.MnuThick(WVMESINS).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linecommanded").ToString)

        PutValLine(sw, FrmGraph.MnuDsp(WVMESACT).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispSpeed").ToString)
        PutValLine(sw, FrmGraph.MnuDsp(WVMESTOR).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispTorque").ToString)
        PutValLine(sw, FrmGraph.MnuDsp(WVMESPUL).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispPosition").ToString)
        PutValLine(sw, FrmGraph.MnuDsp(WVMESINS).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispCommanded").ToString)
    End Sub

End Module
End Namespace

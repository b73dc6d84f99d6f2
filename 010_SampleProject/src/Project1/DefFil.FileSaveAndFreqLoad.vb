' Writes device settings and measurement data to text files, and loads frequency-response
' parameter files back into global state. Each save opens a writer (FIL_OpenDef or FIL_OpenCsv),
' emits named sections through FIL_PutDef or FIL_PutCsv, closes the writer, and then asks
' UTY_ErrBox whether an error occurred. The number handed to the open call sets the progress bar
' and matches the count of sections that follow. Most routines run under On Error Resume Next, so
' failures show up only through Err checks, UTY_ErrBox or a Nothing writer. FIL_LoadFreq snapshots
' the CPU-version and motor-model globals, reads parameters from the live device or from master
' data, loads the file, and restores the snapshot when a port is open or the load fails.
Imports System.Globalization

Namespace Project1
Partial Module DefFil

    '----------------------------------------------------------------
    '   機能：    設定ファイル書込関数
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '----------------------------------------------------------------
    Public Function FIL_SaveYame(ByRef FName As String) As Boolean

        ' True is the early-exit result. It is returned when there is no file name, or when the
        ' user declines to overwrite an existing file.
        FIL_SaveYame = True

        If FName = "" Then
            Exit Function
        End If

        Err.Clear()
        On Error Resume Next

        ' Only an existing target file triggers the overwrite confirmation. A new file goes
        ' straight to the False result.
        If My.Computer.FileSystem.FileExists(FName) Then
            ' ファイルがすでに存在する場合
            If Not UTY_Sure(rm.GetString("DEFFIL_DEFFIL_FIL_SaveYame_OverWrite").ToString, "よろしいですか？") Then
                Exit Function
            End If
        Else
            ' ファイルがすでに存在しない場合
        End If

        ' Reached only when the file does not exist or the overwrite was confirmed, so False here
        ' means the write can proceed.
        FIL_SaveYame = False

    End Function


    '----------------------------------------------------------------
    '   機能：    設定ファイルオープン  BSE&OSE用
    '   変換：    Dir    ->
    '             FName  ->
    '   返送：    オープン番号
    '   備考：    
    '----------------------------------------------------------------
    Private Function FIL_OpenDef(ByRef FName As String, ByRef DispName As String, ByRef PVarMax As Short) As StreamWriterEx
        Dim WRTfp As StreamWriterEx

        Err.Clear()
        On Error Resume Next

        ' The second argument False overwrites rather than appends. The text encoding name comes
        ' from the "EncordName" resource, so the file encoding follows the resource set in use.
        WRTfp = New StreamWriterEx(FName, False, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))

        ' Err.Number is nonzero after any failure and converts to True. The function then returns
        ' without assigning its result, so callers receive Nothing and must test for it.
        If Err.Number Then
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_CantWrite").ToString & FName & ".", MsgLogMode.Msg_Err)
            Exit Function
        End If

        FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_CantWrite").ToString & FName & ".", MsgLogMode.Log_Txt)

        Panaterm.UpdStat(rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString & FName)
        ' PVarMax is the number of sections the caller will write. For example, FIL_SavePopData
        ' passes 7 for its seven FIL_PutDef calls, and FIL_SaveName passes 1.
        CtUpPbar(PVarMax)

        WRTfp.PrintLine("#")
        WRTfp.PrintLine("#")
        ' The en-US and ja-JP cultures get the resource caption followed by the file name. Any
        ' other culture falls back to the caller's DispName.
        If CultureInfo.CurrentCulture.Name = "en-US" Then
            WRTfp.PrintLine("#" & rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_File").ToString & FName & ")")
        ElseIf CultureInfo.CurrentCulture.Name = "ja-JP" Then
            WRTfp.PrintLine("#" & rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_File").ToString & FName & ")")
        Else
            WRTfp.PrintLine("#" & DispName)
        End If
        ' The timestamp uses an explicit pattern with JPNCulture, so the date and time separators
        ' in the header do not change with the user's locale.
        WRTfp.PrintLine("#" & rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_Date").ToString & Now.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture))
        WRTfp.PrintLine("#")
        WRTfp.PrintLine("#")

        FIL_OpenDef = WRTfp

    End Function


    '----------------------------------------------------------------
    '   機能：    設定ファイルクローズ  BSE&OSE用
    '   変換：    WRTfp: オープン番号
    '   返送：    
    '   備考：    
    '----------------------------------------------------------------
    Private Sub FIL_CloseDef(ByRef sw As StreamWriterEx)

        ' Errors are ignored for the whole trailer. A writer that fails part-way still has Close
        ' and Dispose attempted, and the status bar is still updated.
        On Error Resume Next

        sw.PrintLine("#----------------------------------------------")
        ' "DEF END,0" is the closing record written after the last section by every save routine
        ' that uses FIL_OpenDef.
        sw.PrintLine("DEF END" & "," & CStr(0))
        sw.PrintLine("#")
        sw.PrintLine("#")
        sw.PrintLine("#")
        sw.PrintLine(rm.GetString("SharpFileEnd").ToString)
        sw.PrintLine("#")
        sw.PrintLine("#")

        sw.Close()
        sw.Dispose()

        Panaterm.UpdStat(rm.GetString("FileWritingCompleted").ToString)
        ' Passing 1 of 1 fills the progress bar, whatever count FIL_OpenDef set.
        Panaterm.UpdPbar(1, 1)
    End Sub

    '----------------------------------------------------------------
    '   機能：    名前ファイル書込関数  仮デバッグ
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '   備考：    
    '----------------------------------------------------------------
    Public Function FIL_SaveName(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Dim WRTfp As StreamWriterEx

        FIL_SaveName = False

        ' The progress count is 1 because exactly one section, "DEBUG STATE", is written.
        WRTfp = FIL_OpenDef(FName, DispName, 1)
        ' A Nothing writer means FIL_OpenDef could not create the file. The function returns False
        ' without writing or closing anything.
        If WRTfp Is Nothing Then Exit Function
        FIL_PutDef(WRTfp, "DEBUG STATE", 0, 0, EncordChange)
        FIL_CloseDef(WRTfp)

        FIL_SaveName = True

    End Function

    '----------------------------------------------------------------
    '   機能：    設定ファイル書込関数
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '----------------------------------------------------------------
    Public Function FIL_SavePopData(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Dim WRTfp As StreamWriterEx

        On Error Resume Next

        FIL_SavePopData = False

        If FName = "" Then Exit Function

        WRTfp = FIL_OpenDef(FName, DispName, 7)
        ' Because On Error Resume Next is active, a failed open does not raise. UTY_ErrBox
        ' receives the open-failure text, and a True result aborts with False before any section
        ' is written.
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SavePopData_Open").ToString) Then Exit Function

        FIL_PutDef(WRTfp, "MODEL", 0, 0, EncordChange)
        FIL_PutDef(WRTfp, "STEP COMMENT", 0, 4, EncordChange)
        FIL_PutDef(WRTfp, "CPU VER", 0, 2, EncordChange)
        FIL_PutDef(WRTfp, "MOTOR MODEL", 0, 0, EncordChange)
        ' The upper bound is the count minus one. For example, a GLB_PopStepCountSys of 100 gives
        ' the range 0 to 99, so the section covers every step.
        FIL_PutDef(WRTfp, "STEP DATA", 0, GlbPop.GLB_PopStepCountSys - 1, EncordChange)
        FIL_PutDef(WRTfp, "POS PARA 16", 0, GlbPop.GLB_PopParam16CountSys - 1, EncordChange)
        FIL_PutDef(WRTfp, "POS PARA 32", 0, GlbPop.GLB_PopParam32CountSys - 1, EncordChange)

        FIL_CloseDef(WRTfp)
        ' This second check comes after FIL_CloseDef so that errors suppressed during the section
        ' writes or the close are still reported.
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SavePopData_Write").ToString) Then Exit Function

        FIL_SavePopData = True

    End Function
    '----------------------------------------------------------------
    '   機能：    周波数特性ファイル書込関数
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '   備考：    
    '----------------------------------------------------------------
    Public Function FIL_SaveFreq(ByRef FName As String, ByRef Cond As Boolean, _
     ByRef View As Boolean, ByRef Data As Boolean, ByRef Para As Boolean, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Dim WRTfp As StreamWriterEx

        FIL_SaveFreq = False

        If FName = "" Then Exit Function
        On Error Resume Next
        ' This repeats the empty-name test after error trapping is switched on. The result is the
        ' same as the test above.
        If FName = "" Then Exit Function

        ' The initial progress count of 4 covers the sections that are always written. The Cond
        ' and Data branches call CtUpPbar again with their own counts.
        WRTfp = FIL_OpenCsv(FName, DispName, 4, "")
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveFreq_Open").ToString) Then Exit Function

        FIL_PutCsv(WRTfp, "MODEL", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "FREQ COMMENT", 0, 0, EncordChange)
        If Para Then
            ' "PARA COMMENT" is written only when the Para flag is set, which keeps it paired with
            ' the "PARA DATA" section written later.
            FIL_PutCsv(WRTfp, "PARA COMMENT", 0, 0, EncordChange)
        End If
        FIL_PutCsv(WRTfp, "CPU VER", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "MOTOR MODEL", 0, 0, EncordChange)

        If Cond Then
            ' 周波数特性
            CtUpPbar(3)
            ' Three sections are written in this branch, which matches the CtUpPbar(3) call just
            ' before it.
            FIL_PutCsv(WRTfp, "FREQ GRAPH CONDITION", 0, 0, EncordChange)
            FIL_PutCsv(WRTfp, "FREQ GRAPH VIEW", 0, 0, EncordChange)

            FIL_PutCsv(WRTfp, "FREQ GRAPH CONDITION V3.5", 0, 0, EncordChange)
        End If

        If Data Then
            ' 周波数特性
            CtUpPbar(5)
            FIL_PutCsv(WRTfp, "FREQ GRAPH STAT", 0, 0, EncordChange)
            ' The frequency data and reference sections both span 0 to GLB_Points − 1. For 1024
            ' points, that is indices 0 to 1023.
            FIL_PutCsv(WRTfp, "FREQ GRAPH DATA", 0, GLB_Points - 1, EncordChange)
            FIL_PutCsv(WRTfp, "FREQ GRAPH REF", 0, GLB_Points - 1, EncordChange)
            ' FFT
            FIL_PutCsv(WRTfp, "FFT GRAPH DATA", 0, GLB_Points / 2 - 1, EncordChange)
            FIL_PutCsv(WRTfp, "FFT GRAPH REF", 0, GLB_Points / 2 - 1, EncordChange)
        End If

        If Para Then
            ' パラメータ
            GLB_MaxItem = 19456
            FIL_PutCsv(WRTfp, "PARA DATA", 0, 0, EncordChange)
        End If

        FIL_CloseCsv(WRTfp, "")
        ' The write error is checked only after FIL_CloseCsv, so an error anywhere in the section
        ' writes or the close fails the whole save.
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveFreq_Write").ToString) Then Exit Function

        FIL_SaveFreq = True

    End Function
    '----------------------------------------------------------------
    '   機能：    周波数特性パラメータファイル読込関数
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '   備考：     
    '----------------------------------------------------------------
    Public Function FIL_LoadFreq(ByRef FName As String) As Boolean
        Dim RetClm As Boolean

        FIL_LoadFreq = False

        If FName = "" Then Exit Function

        ' These snapshots are taken before any field is reset. They are what gets restored at the
        ' end when a port is open or the load fails.
        Dim CpuVerSave() As VerType = GLB_CpuVer.Clone
        Dim CpuVExtSave() As VerTypeExt = GLB_CpuVerExt.Clone
        Dim MotModelSave As MotType = GLB_MotModel.Clone

        Dim IniSet As Boolean

        ' CPUバージョン、モーター定格などの初期化
        For i As Integer = 0 To 2
            GLB_CpuVer(i).Initialize()
        Next

        For i As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()

        '通信されているか？
        IniSet = GLB_Port

        ' ComResume is cleared here so that only a resume event raised during this load is
        ' detected by the checks below.
        ComResume = False

        ' With GLB_DEFFIL_SkipPrm set, no parameter source is read, and RetClm starts as True so
        ' that the file is still loaded.
        If GLB_DEFFIL_SkipPrm = False Then
            If IniSet Then
                ' パラメータデータ読み込み
                RetClm = MSD_RecvPara(False)
                If ComResume Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    RetClm = False
                End If
            Else
                ' Without a connection, parameters come from CSV_GetMasterData instead. A failure
                ' there shows a read-error box and leaves RetClm False, so the file is not loaded.
                RetClm = CSV_GetMasterData(True, False, 0, True, False)
                If Not (RetClm) Then
                    MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read").ToString)
                End If
            End If
            If RetClm Then
                ' 候補を初期化
                For i As Integer = 0 To 76
                    For j As Integer = 0 To 256
                        GLB_user_use(i, j) = False
                        GLB_user_data(i, j) = -1
                    Next
                Next
            End If
        Else
            RetClm = True
        End If

        If RetClm Then
            ' パラメータファイル読み込み
            RetClm = FIL_CSVLoadName(FName, False, True, 4)

            ' A resume event during the file load takes priority over the plain read-failure
            ' message and forces failure.
            If ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                RetClm = False
            ElseIf Not (RetClm) Then
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadFreq_Read").ToString)
            End If
            ' The frame-type check runs only when PTM is 0 and parameters were not skipped, and it
            ' reports a mismatch as an alarm. It runs whether or not the file load succeeded.
            If PTM = 0 And GLB_DEFFIL_SkipPrm = False Then
                ChkMatchFrameType(GLB_KiSyuMei2, MatchFrameCtrl.Alarm)
            End If
        End If

        ' The values captured at entry are restored when connected, or whenever the load failed.
        ' For example, an offline load that succeeds keeps the CPU version and motor model read
        ' from the file, while a connected load discards them.
        If IniSet = True OrElse RetClm = False Then
            GLB_CpuVer = CpuVerSave.Clone
            GLB_CpuVerExt = CpuVExtSave.Clone
            GLB_MotModel = MotModelSave.Clone
        End If

        If RetClm Then
            '使用フラグを全てリセット
            If GLB_DEFFIL_SkipPrm = False Then
                ' PMT_SetUserUse receives the connection state. It is skipped when parameters were
                ' skipped, but True is still returned.
                Call PMT_SetUserUse(IniSet)
            End If
            FIL_LoadFreq = True
        End If

    End Function

    '----------------------------------------------------------------
    '   機能：    波形データファイル書込関数
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '   備考：    
    '----------------------------------------------------------------
    Public Function FIL_SaveWaveData(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Dim WRTfp As StreamWriterEx

        On Error Resume Next

        ' The wave file version is fixed before any section is written, so the "WAVE GRAPH
        ' VERSION" section written below is produced under this setting.
        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5

        FIL_SaveWaveData = False

        If FName = "" Then Exit Function

        ' The count of 38 equals the sections written below: 4 header sections, 1 version, 11
        ' conditions, and 11 status/data pairs (22 sections).
        WRTfp = FIL_OpenCsv(FName, DispName, 38, "")
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveWaveData_Open").ToString) Then Exit Function

        FIL_PutCsv(WRTfp, "MODEL", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "WAVE COMMENT", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "CPU VER", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "MOTOR MODEL", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "WAVE GRAPH VERSION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE GRAPH CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF01 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF02 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF03 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF04 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF05 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF06 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF07 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF08 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF09 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF10 CONDITION", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "WAVE GRAPH STATUS", 0, 0, EncordChange)
        ' Each wave trace uses a fixed range of 0 to 1023, unlike the frequency data, which
        ' follows GLB_Points.
        FIL_PutCsv(WRTfp, "WAVE GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF01 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF01 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF02 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF02 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF03 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF03 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF04 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF04 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF05 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF05 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF06 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF06 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF07 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF07 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF08 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF08 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF09 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF09 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF10 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF10 GRAPH DATA", 0, 1023, EncordChange)

        ' As in the other CSV saves, write errors are checked only after closing, so a failure
        ' anywhere makes the function return False.
        FIL_CloseCsv(WRTfp, "")
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveWaveData_Write").ToString) Then Exit Function

        FIL_SaveWaveData = True

    End Function

    '----------------------------------------------------------------
    '   機能：    波形データファイル書込関数
    '   変換：    BSL形式で分離されていない ->
    '   返送：    0 更新有, 1 更新無
    '             
    '   備考：    
    '----------------------------------------------------------------
    Public Function FIL_SaveWaveDataPara(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Dim WRTfp As StreamWriterEx

        On Error Resume Next

        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5

        FIL_SaveWaveDataPara = False

        If FName = "" Then Exit Function

        ' The count of 40 is the 38 sections of FIL_SaveWaveData plus "PARA COMMENT" and "PARA
        ' DATA".
        WRTfp = FIL_OpenCsv(FName, DispName, 40, "")
        ' This uses the same open-failure resource text as FIL_SaveWaveData.
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveWaveData_Open").ToString) Then Exit Function

        FIL_PutCsv(WRTfp, "MODEL", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "WAVE COMMENT", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "PARA COMMENT", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "CPU VER", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "MOTOR MODEL", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "WAVE GRAPH VERSION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE GRAPH CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF01 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF02 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF03 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF04 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF05 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF06 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF07 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF08 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF09 CONDITION", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF10 CONDITION", 0, 0, EncordChange)

        FIL_PutCsv(WRTfp, "WAVE GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF01 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF01 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF02 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF02 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF03 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF03 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF04 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF04 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF05 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF05 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF06 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF06 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF07 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF07 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF08 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF08 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF09 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF09 GRAPH DATA", 0, 1023, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF10 GRAPH STATUS", 0, 0, EncordChange)
        FIL_PutCsv(WRTfp, "WAVE REF10 GRAPH DATA", 0, 1023, EncordChange)

        ' GLB_MaxItem is set to 19456 just before "PARA DATA" is written, matching the Para branch
        ' of FIL_SaveFreq.
        GLB_MaxItem = 19456
        FIL_PutCsv(WRTfp, "PARA DATA", 0, 0, EncordChange)

        FIL_CloseCsv(WRTfp, "")
        ' This error check after the close decides the result. The write-failure text is shared
        ' with FIL_SaveWaveData.
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveWaveData_Write").ToString) Then Exit Function

        FIL_SaveWaveDataPara = True

    End Function

End Module
End Namespace

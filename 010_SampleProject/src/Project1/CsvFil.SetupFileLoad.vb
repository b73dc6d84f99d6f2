' Loads a setup file into the program's global parameter, waveform, frequency and object-monitor
' state. The file is either comma-separated text or an Excel workbook, chosen by its extension.
' FIL_CSVLoadName opens a reader and then walks the file section by section. A header row names
' the kind of data, and each row after it is routed by its first field: either to a keyed handler
' (comments, model, CPU version, waveform and frequency settings) or to the row handler for that
' section. The sentinel "CSV END" ends the load. Errors are tracked through On Error Resume Next
' and Err.Number instead of exceptions, and a clean load switches the parameter and position
' status to the file source.
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports Gantry
Imports FFTTuning
Imports System.Windows.Forms
Imports System.IO.StringReader


Namespace Project1
Partial Module CsvFil

#Region "FIL_CSVLoadName"
    ''' <summary>
    ''' Returns True only when Err.Number is zero after the reader is closed; every early exit
    ''' returns False. EndByError turns a read error into a message box followed by process
    ''' termination. EncordChange reads text files in the encoding named by the EncordName resource
    ''' instead of UTF-16. CommentFlg is passed only to GetOBJCOMMENT.
    ''' </summary>
    Public Function FIL_CSVLoadName(ByRef FName As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False, Optional ByVal CommentFlg As Int16 = 4) As Boolean
        Dim Result As Boolean
        ' Declared as Object so the same late-bound calls (Close, Dispose, GetDataDiscernment)
        ' work on both XlsFieldParser and TextFieldParser; member names are resolved at run time.
        Dim reader As Object
        Dim FileKind As String
        Dim FirstDataIndex As Int16, i As Int16
        Dim Data As String
        Dim Command As String, LastCmd As String
        Dim rowcntr As Int16
        Dim ExcelFileType As ExcelFileType

        FileKind = ""
        ovj_val = -1
        ' Any name not recognised as an xls name is read as comma-separated text.
        If uty.UTY_CheckXlsExtension(FName) Then
            ExcelFileType = ExcelFileType.Xls
        Else
            ExcelFileType = ExcelFileType.Csv
        End If


        ' Cleared before loading so the status updates after the loop cannot act on values left by
        ' an earlier load.
        CSVFILEParaLoaded = False
        CSVFILEPosLoaded = False

        Result = False
        Err.Clear()
        ' From here on, a failing statement is skipped instead of throwing, so the code tests
        ' Err.Number after each risky step; Err.Clear first makes sure an error left by earlier
        ' code does not count against this load.
        On Error Resume Next
        If My.Computer.FileSystem.FileExists(FName) = False Then
            ' When the file is missing, GLB_ReGetDefFilePath is given the path; only when it also
            ' reports False is the failure logged and False returned.
            If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Result = False
                FIL_CSVLoadName = Result
                Exit Function
            End If
        End If

        If ExcelFileType = ExcelFileType.Xls Then
            reader = New XlsFieldParser
            ' These Exit Function paths return False because the function's return value has not
            ' been assigned yet.
            If reader.XLSOpen(FName) = False Then
                Exit Function
            End If
            ' The sheet list is loaded before any section names are requested; on failure the
            ' workbook is closed and disposed before returning.
            If reader.GetSheetNemeList = False Then
                reader.Close()
                reader.Dispose()
                Exit Function
            End If
        Else
            If EncordChange = True Then
                reader = New TextFieldParser(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                reader = New TextFieldParser(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If
            ' Quoted fields stay whole even when they contain commas, because the comma is the
            ' only delimiter.
            reader.HasFieldsEnclosedInQuotes = True
            reader.SetDelimiters(",")
        End If

        ' A failed open, such as a TextFieldParser constructor error that Resume Next skipped,
        ' shows up here, and the load ends before any reading starts.
        If Err.Number <> 0 Then
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
            Exit Function
        Else
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString)
            Cursor.Current = Cursors.WaitCursor

            ' Sentinel section name: a header or key equal to it ends loading.
            LastCmd = "CSV END"
            Do
                Data = ""
                If ExcelFileType = ExcelFileType.Xls Then
                    ' For workbooks the reader itself names the next section; Data stays empty, so
                    ' the block version below is never set from a workbook.
                    Command = reader.GetDataDiscernment
                Else
                    ' Returns the section name and fills Data from the same header row. Headers
                    ' whose trimmed text begins with "#" are treated as comments and skipped until
                    ' a real header appears; only the first header read is logged.
                    Command = CSVFIL_GetDataDiscernment(reader, Data, True)
                    If Err.Number <> 0 Then Exit Do

                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Command, 1)
                    Do While Left(Trim(Command), 1) = "#"
                        Command = CSVFIL_GetDataDiscernment(reader, Data, True)
                    Loop
                End If
                ' A file whose next header is the sentinel ends here without reading any rows.
                If Command = LastCmd Then Exit Do
                ' Only the seven listed section names are accepted. Any other header stores the
                ' error-file text in the comment slot and leaves the outer loop without raising an
                ' error.
                Select Case Command
                    Case "TreeView", "ParameterValue", "ParameterMessage", "Data", "Wave form graphic", "Frequency characteristics", "ObjectMonitor"
                        If Command = "ObjectMonitor" Then
                            '補正データバージョン取得
                            If Data <> String.Empty Then
                                ' A non-numeric value makes Integer.Parse fail. That sets
                                ' Err.Number, which stops reading at the next error check and
                                ' makes the load return False.
                                GLB_BlockVersionFile = Integer.Parse(Data)
                            End If
                        End If
                        Exit Select
                    Case Else
                        GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                        Exit Do
                End Select
                ' Reset for each section and handed to GetParameterMessage; nothing else in this
                ' function uses it.
                i = -1
                Do
                    Dim line As String = ""
                    Dim line2() As String = Nothing

                    ' TreeView rows are read with CSVFIL_GetTreeViewCmd and every other section
                    ' with CSVFIL_GetMasterCmd. Both fill line2 with the row's fields and return a
                    ' string that is kept in FileKind for the fatal error message.
                    Select Case Command
                        Case "TreeView", "ParameterValue", "ParameterMessage", "Data", "Wave form graphic", "Frequency characteristics", "ObjectMonitor"
                            Select Case Command
                                Case "TreeView"
                                    line = CSVFIL_GetTreeViewCmd(reader, line2)
                                Case "ParameterValue"
                                    line = CSVFIL_GetMasterCmd(reader, line2)
                                Case "ParameterMessage"
                                    line = CSVFIL_GetMasterCmd(reader, line2)
                                Case "Data"
                                    line = CSVFIL_GetMasterCmd(reader, line2)
                                Case "Wave form graphic"
                                    line = CSVFIL_GetMasterCmd(reader, line2)
                                Case "Frequency characteristics"
                                    line = CSVFIL_GetMasterCmd(reader, line2)
                                Case "ObjectMonitor"
                                    line = CSVFIL_GetMasterCmd(reader, line2)
                            End Select
                    End Select
                    FileKind = line
                    ' The first field acts as the row key that picks a handler below.
                    Data = line2(0)

                    ' Keyed rows: on success GoTo nextline continues with the next row of the same
                    ' section; on any error Exit Do leaves the section, and the outer loop then
                    ' stops at its error check.
                    Select Case Data
                        ' For text files, setting Command to the sentinel also ends the outer
                        ' loop. For workbooks, Command is reset afterwards, so this ends only the
                        ' current sheet.
                        Case LastCmd
                            Command = Data
                            Exit Do
                        Case "PARA COMMENT"
                            GetPARACOMMENT(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "WAVE COMMENT"
                            GetWAVECOMMENT(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "FREQ COMMENT"
                            GetFREQCOMMENT(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "OBJM COMMENT"
                            ' The only handler that receives CommentFlg.
                            GetOBJCOMMENT(line2, FirstDataIndex, True, CommentFlg)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "MODEL"
                            GetMODEL(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "CPU VER"
                            GetCPUVER(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "CPU VER EXT"
                            GetCPUVEREXT(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "MOTOR MODEL"
                            GetMOTORMODEL(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        Case "PARTICULAR APPLICATION"
                            GetPARTICULARAPPLICATION(line2, FirstDataIndex, True)
                            If Err.Number = 0 Then
                                GoTo nextline
                            End If
                            Exit Do
                        ' An empty key ends the load as if the sentinel were read, after storing
                        ' the error-file text. For workbooks the later reset means only the
                        ' current sheet ends.
                        Case ""
                            Command = LastCmd
                            GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                            Exit Do
                        Case Else
                            ' Each Check function returns -1 for no match and otherwise an index
                            ' that is passed on to the handler, so every matching check is
                            ' evaluated twice. The chain is ordered and the first match wins, so a
                            ' key matching both a parameter form and a status form always goes to
                            ' the parameter handler.
                            If CheckWaveParaString(Data, "DATE") > -1 Then
                                GetWaveDate(line2, FirstDataIndex, CheckWaveParaString(Data, "DATE"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "NUM") > -1 Then
                                GetWaveNum(line2, FirstDataIndex, CheckWaveParaString(Data, "NUM"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "SIGNALNO") > -1 Then
                                ' The fourth argument is False for the parameter form of SIGNALNO
                                ' and True for the status form.
                                GetWaveSignalNo(line2, FirstDataIndex, CheckWaveParaString(Data, "SIGNALNO"), False, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "SAMPLING") > -1 Then
                                GetWaveSampling(line2, FirstDataIndex, CheckWaveParaString(Data, "SAMPLING"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "TRIGERSET") > -1 Then
                                GetWaveTrigerSet(line2, FirstDataIndex, CheckWaveParaString(Data, "TRIGERSET"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "SUBSET_A") > -1 Then
                                GetWaveSubSet_A(line2, FirstDataIndex, CheckWaveParaString(Data, "SUBSET_A"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "SUBSET_B") > -1 Then
                                GetWaveSubSet_B(line2, FirstDataIndex, CheckWaveParaString(Data, "SUBSET_B"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "RANGE") > -1 Then
                                GetWaveRange(line2, FirstDataIndex, CheckWaveParaString(Data, "RANGE"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "OFFSET") > -1 Then
                                GetWaveOffset(line2, FirstDataIndex, CheckWaveParaString(Data, "OFFSET"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "TIME") > -1 Then
                                GetWaveTime(line2, FirstDataIndex, CheckWaveParaString(Data, "TIME"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "DISP") > -1 Then
                                GetWaveDisp(line2, FirstDataIndex, CheckWaveParaString(Data, "DISP"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "COLOR") > -1 Then
                                GetWaveColor(line2, FirstDataIndex, CheckWaveParaString(Data, "COLOR"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "BOLD") > -1 Then
                                GetWaveBold(line2, FirstDataIndex, CheckWaveParaString(Data, "BOLD"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString(Data, "SMOOTHING") > -1 Then
                                GetWaveSmoothing(line2, FirstDataIndex, CheckWaveParaString(Data, "SMOOTHING"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "NUM") > -1 Then
                                GetWaveNum(line2, FirstDataIndex, CheckWaveStatusString(Data, "NUM"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "SIGNALNO") > -1 Then
                                GetWaveSignalNo(line2, FirstDataIndex, CheckWaveStatusString(Data, "SIGNALNO"), True, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "SAMPLING") > -1 Then
                                GetWaveSampling(line2, FirstDataIndex, CheckWaveStatusString(Data, "SAMPLING"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "TRIGERSET") > -1 Then
                                GetWaveTrigerSet(line2, FirstDataIndex, CheckWaveStatusString(Data, "TRIGERSET"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "SUBSET_A") > -1 Then
                                GetWaveSubSet_A(line2, FirstDataIndex, CheckWaveStatusString(Data, "SUBSET_A"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "SUBSET_B") > -1 Then
                                GetWaveSubSet_B(line2, FirstDataIndex, CheckWaveStatusString(Data, "SUBSET_B"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "DISP") > -1 Then
                                GetWaveDisp(line2, FirstDataIndex, CheckWaveStatusString(Data, "DISP"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "COLOR") > -1 Then
                                GetWaveColor(line2, FirstDataIndex, CheckWaveStatusString(Data, "COLOR"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveStatusString(Data, "BOLD") > -1 Then
                                GetWaveBold(line2, FirstDataIndex, CheckWaveStatusString(Data, "BOLD"), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveDataString(Data) > -1 Then
                                GetWaveData(line2, FirstDataIndex, CheckWaveDataString(Data), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckFreqGraphConditionString(Data) > -1 Then
                                GetFreqGraphCondition(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckFreqGraphConditionV35String(Data) > -1 Then
                                GetFreqGraphConditionV35(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckFreqGraphViewString(Data) > -1 Then
                                GetFreqGraphView(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckFreqGraphStatString(Data) > -1 Then
                                GetFreqGraphStat(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckFreqDataString(Data) > -1 Then
                                GetFreqGraphData(line2, FirstDataIndex, CheckFreqDataString(Data), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckFftDataString(Data) > -1 Then
                                GetFftGraphData(line2, FirstDataIndex, CheckFftDataString(Data), True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString_ForCheckReference(Data, "NUM") > -1 Then
                                GetWaveNum_ForCheckReference(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString_ForCheckReference(Data, "SIGNALNO") > -1 Then
                                GetWaveSignalNo_ForCheckReference(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            ElseIf CheckWaveParaString_ForCheckReference(Data, "SAMPLING") > -1 Then
                                GetWaveSampling_ForCheckReference(line2, FirstDataIndex, True)
                                If Err.Number = 0 Then
                                    GoTo nextline
                                End If
                                Exit Do
                            Else
                                ' Ordinary data row. rowcntr is not reset between sections: rows 1
                                ' to 30 pass silently, row 31 refreshes the status line with the
                                ' current section and calls GLB_SelretiaDoEvents, then counting
                                ' restarts from 0.
                                rowcntr = rowcntr + 1
                                If rowcntr > 30 Then
                                    rowcntr = 0
                                    Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString & Command)
                                    GLB_SelretiaDoEvents()
                                End If
                                If Err.Number <> 0 Then Exit Do
                                ' Data rows are handled by the current section, with three
                                ' sections sharing GetData. FirstDataIndex is passed to every
                                ' handler but never assigned in this function.
                                Select Case Command
                                    Case "TreeView"
                                        GetTreeView(line2, FirstDataIndex)
                                    Case "ParameterValue"
                                        GetParameterValue(line2, FirstDataIndex)
                                    Case "ParameterMessage"
                                        GetParameterMessage(line2, FirstDataIndex, i)
                                    Case "Data"
                                        GetData(line2, FirstDataIndex)
                                    Case "Wave form graphic"
                                        GetData(line2, FirstDataIndex)
                                    Case "Frequency characteristics"
                                        GetData(line2, FirstDataIndex)
                                    Case "ObjectMonitor"
                                        GetObjData(line2, FirstDataIndex)
                                    Case Else
                                        FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Error").ToString & Command, 1)
                                End Select
                                If Err.Number <> 0 Then Exit Do
                            End If
                    End Select
' Placed just before the inner Loop, so each GoTo nextline skips the remaining checks and reads
' the next row of the current section.
nextline:
                Loop
                ' Clearing Command keeps the workbook loop running after a sheet ends; the next
                ' GetDataDiscernment call then decides, through the sentinel check, whether
                ' another sheet follows.
                If ExcelFileType = ExcelFileType.Xls Then
                    Command = ""
                End If
            Loop While (Command <> LastCmd)

            ' Reached after both normal and error endings of the loop, so the reader is closed and
            ' the wait cursor restored in either case.
            reader.Close()
            reader.Dispose()
            Cursor.Current = Cursors.Default

            ' With EndByError, two message boxes report the file, the section and FileKind, and
            ' End then terminates the whole process without returning.
            If Err.Number <> 0 Then
                If EndByError Then
                    MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                    MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName _
                           & rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Command & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString & FileKind, MsgBoxStyle.OkOnly, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                    End
                End If
                ' The error is cleared so it does not carry over into the caller's own Err checks.
                Err.Clear()
                Result = False
            Else
                ' Parameter and position status are switched to the file source only when the row
                ' handlers set these flags during this load.
                If CSVFILEParaLoaded Then
                    pmt_Renamed.PMT_SetStat(EnumParaSource.PSfile, "", FName)
                End If
                If CSVFILEPosLoaded Then
                    POP_SetStat(EnumParaSource.PSfile, "")
                End If
                Result = True
            End If
        End If
        ' Result is False here unless the successful branch set it.
        FIL_CSVLoadName = Result
    End Function
#End Region


End Module
End Namespace

' Reads a comma-separated text file or an Excel workbook made of named groups of records, and
' passes each record to a handler routine. A group-name line is read and checked against a fixed
' list of names. Records are then read one at a time until one whose first field is the end marker
' appears. Each record is first matched against header keywords and wave, frequency and FFT row
' names; only a record that matches none of them goes to the data handler for its group. Option
' Strict Off allows late binding, so either parser kind can sit in one Object variable and the
' same loop drives both. Errors are trapped by On Error Resume Next and checked through Err.Number
' after each step, and the function returns True only when reading ends with no error pending.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports System.Resources

Namespace Project1
Partial Module CsvFil

    ''#############################################################################
    ''--<<関数仕様>> ------------------------------------------------------------
    ''   機能概要    :CSVファイル読込関数
    ''
    ''   引数        :FName   ： ＣＳＶファイル名（パスを含む）
    ''               ：EndByError : 終了時にエラーだった場合に,解析エラーメッセージを表示する場合 True 
    ''   戻り値      :読込可否（True/False）※異常時はFalse
    ''---------------------------------------------------------------------------
    Public Function FIL_CSVLoadName_EN(ByRef FName As String, Optional ByRef EndByError As Boolean = False) As Boolean
        ' For text files, cleared before each group-name read and passed to the reader with it;
        ' only the ObjectMonitor group reads it afterwards, as a number.
        Dim strCSVBuf As String
        Dim strLine As String
        Dim strCmd As String
        ' End marker. When it appears as a group name, or as the first field of a record, reading
        ' stops.
        Dim strState As String
        Dim TextLineFields() As String
        Dim fld1 As String
        ' Declared as Object so XlsFieldParser and TextFieldParser calls bind at run time through
        ' the same variable.
        Dim parseField As Object
        ' Not initialised, so it starts at 0, and it is never reset between groups; it only paces
        ' the progress updates.
        Dim counter As Short
        ' Reset to -1 at the start of every group and handed to GetParameterMessage.
        Dim msgCounter As Short
        Dim i As Short
        ' Starts at 0 and is passed to every record handler during this load.
        Dim BlockId As Short

        ' Holds the command text of the last record read, which the failure dialog shows.
        Dim fileExt As String = ""
        Dim filetype As ExcelFileType

        ovj_val = -1
        ' Any name the extension check does not accept as xls is read as comma-separated text.
        If uty.UTY_CheckXlsExtension(FName) Then
            filetype = ExcelFileType.Xls
        Else
            filetype = ExcelFileType.Csv
        End If


        ' Cleared first so that the status calls at the end reflect only this load, not a previous
        ' one.
        CSVFILEParaLoaded = False
        CSVFILEPosLoaded = False


        'はじめにWriteモードにしておく
        FIL_CSVLoadName_EN = False


        Err.Clear()
        ' From here on a failing statement does not throw; execution continues and Err.Number
        ' records the failure, which is why Err is checked after almost every step.
        On Error Resume Next

        '存在のチェック
        If My.Computer.FileSystem.FileExists(FName) = False Then
            '規定パス下に同名ファイルが存在するかを確認
            If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                ' Reached when the path does not exist and the default-path lookup also fails; the
                ' jump to EXT returns the False set above without opening anything.
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                FIL_CSVLoadName_EN = False
                GoTo EXT
            End If
        End If


        If filetype = ExcelFileType.Xls Then

            parseField = New XlsFieldParser
            ' These early returns happen before any log entry or cursor change; the workbook is
            ' closed only when the sheet list cannot be read.
            If parseField.XLSOpen(FName) = False Then Return False
            If parseField.GetSheetNemeList() = False Then
                parseField.Close()
                parseField.Dispose()
                Return False
            End If
        Else

            ' The encoding name comes from the resource table. Quote handling keeps a comma inside
            ' a quoted field in one field.
            parseField = New TextFieldParser(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            parseField.HasFieldsEnclosedInQuotes = True
            parseField.SetDelimiters(",")
        End If

        ' Mainly catches a failure to build the text parser, such as an unreadable file or an
        ' encoding name Encoding.GetEncoding does not know; then only a log entry is written and
        ' the result stays False.
        If Err.Number Then
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
        Else
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)

            Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString)

            ' The wait cursor stays until both loops end and is restored after the parser is
            ' closed.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            strState = "CSV END"
            ' Group loop; it has no exit condition of its own and is left only through Exit While.
            While (1)
                strCSVBuf = ""
                If filetype = ExcelFileType.Xls Then
                    ' The workbook reader returns the group name directly, with no comment
                    ' skipping and no extra buffer.
                    strLine = parseField.GetDataDiscernment()
                Else
                    ' The group name is logged before comment lines are skipped, so the log shows
                    ' the first line read even when it is a comment.
                    strLine = CSVFIL_GetDataDiscernment(parseField, strCSVBuf, True)	'復項目名文字列読込
                    If Err.Number Then Exit While

                    ' CSVファイルからのパラメータ取込（ControlName）
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & strLine, 1)
                    ' Skips lines whose first non-blank character is '#'.
                    Do While ((Left$(Trim$(strLine), 1) = "#"))
                        strLine = CSVFIL_GetDataDiscernment(parseField, strCSVBuf, True)
                    Loop
                End If
                ' The end marker in place of a group name ends the whole read.
                If strLine = strState Then Exit While

                ' VB cases do not fall through, so the empty cases only accept these names; only
                ' ObjectMonitor does extra work. For example, a buffer of "3" sets
                ' GLB_BlockVersionFile to 3; an empty buffer leaves it unchanged; a non-numeric
                ' buffer makes Integer.Parse raise, which is recorded in Err.
                Select Case strLine
                    Case ("TreeView")
                    Case ("ParameterValue")
                    Case ("ParameterMessage")
                    Case ("Data")
                    Case ("Wave form graphic")
                    Case ("Frequency characteristics")
                    Case ("ObjectMonitor")
                        If strCSVBuf <> String.Empty Then
                            GLB_BlockVersionFile = Integer.Parse(strCSVBuf)
                        End If
                    Case Else
                        ' An unknown group name stores the file-format message and leaves the
                        ' group loop before any of its records are read.
                        GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString '"FILEフォーマットエラーです"
                        Exit While
                End Select

                msgCounter = -1
                ' Record loop for the current group; it also has no exit condition of its own.
                While (1)
                    strCmd = ""
                    ' Cleared so that a record that yields no fields cannot reuse the previous
                    ' record's array.
                    TextLineFields = Nothing
                    ' TreeView records use their own reader; the other six groups share the master
                    ' reader.
                    Select Case strLine
                        Case ("TreeView")
                            strCmd = CSVFIL_GetTreeViewCmd(parseField, TextLineFields)
                        Case ("ParameterValue")
                            strCmd = CSVFIL_GetMasterCmd(parseField, TextLineFields)
                        Case ("ParameterMessage")
                            strCmd = CSVFIL_GetMasterCmd(parseField, TextLineFields)
                        Case ("Data")
                            strCmd = CSVFIL_GetMasterCmd(parseField, TextLineFields)
                        Case ("Wave form graphic")
                            strCmd = CSVFIL_GetMasterCmd(parseField, TextLineFields)
                        Case ("Frequency characteristics")
                            strCmd = CSVFIL_GetMasterCmd(parseField, TextLineFields)
                        Case ("ObjectMonitor")
                            strCmd = CSVFIL_GetMasterCmd(parseField, TextLineFields)
                    End Select


                    ' Kept only for the failure dialog shown after reading.
                    fileExt = strCmd
                    fld1 = TextLineFields(0)
                    ' Dispatch on the first field; every matched header or row name ends with
                    ' Continue While. This skips the progress counter and the group data handler,
                    ' so those rows are never passed to the group handler.
                    Select Case (fld1)
                        ' Copying the marker into strLine makes the check after this loop stop the
                        ' group loop as well. For workbooks, strLine is cleared after this loop,
                        ' so the marker ends only the current group.
                        Case (strState) 'スルー
                            strLine = fld1
                            Exit While
                        Case ("PARA COMMENT")
                            GetPARACOMMENT(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        Case ("WAVE COMMENT")
                            GetWAVECOMMENT(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        Case ("FREQ COMMENT")
                            GetFREQCOMMENT(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        Case ("OBJM COMMENT")
                            GetOBJCOMMENT(TextLineFields, BlockId, False, 4)
                            If Err.Number Then Exit While Else Continue While
                        Case ("MODEL")
                            GetMODEL(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        Case ("CPU VER")
                            GetCPUVER(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        Case ("CPU VER EXT")
                            ' The only header handler called with True as its third argument.
                            GetCPUVEREXT(TextLineFields, BlockId, True)
                            If Err.Number Then Exit While Else Continue While
                        Case ("MOTOR MODEL")
                            GetMOTORMODEL(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        Case ("PARTICULAR APPLICATION")
                            GetPARTICULARAPPLICATION(TextLineFields, BlockId, False)
                            If Err.Number Then Exit While Else Continue While
                        ' An empty first field sets strLine to the end marker, so both loops stop,
                        ' and stores the file-format message.
                        Case ("")
                            strLine = strState
                            GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                            Exit While
                        ' Row names are tried in a fixed order and the first match wins. Each
                        ' check returns -1 when the name does not match, otherwise an index that
                        ' is passed on to the handler.
                        Case Else 'Wave Data
                            If CheckWaveParaString(fld1, "DATE") > -1 Then
                                i = CheckWaveParaString(fld1, "DATE")
                                GetWaveDate(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "NUM") > -1 Then
                                i = CheckWaveParaString(fld1, "NUM")
                                GetWaveNum(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "SIGNALNO") > -1 Then
                                i = CheckWaveParaString(fld1, "SIGNALNO")
                                GetWaveSignalNo(TextLineFields, BlockId, i, False, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "SAMPLING") > -1 Then
                                i = CheckWaveParaString(fld1, "SAMPLING")
                                GetWaveSampling(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "TRIGERSET") > -1 Then
                                i = CheckWaveParaString(fld1, "TRIGERSET")
                                GetWaveTrigerSet(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "SUBSET_A") > -1 Then
                                i = CheckWaveParaString(fld1, "SUBSET_A")
                                GetWaveSubSet_A(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "SUBSET_B") > -1 Then
                                i = CheckWaveParaString(fld1, "SUBSET_B")
                                GetWaveSubSet_B(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "RANGE") > -1 Then
                                i = CheckWaveParaString(fld1, "RANGE")
                                GetWaveRange(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "OFFSET") > -1 Then
                                i = CheckWaveParaString(fld1, "OFFSET")
                                GetWaveOffset(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "TIME") > -1 Then
                                i = CheckWaveParaString(fld1, "TIME")
                                GetWaveTime(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "DISP") > -1 Then
                                i = CheckWaveParaString(fld1, "DISP")
                                GetWaveDisp(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "COLOR") > -1 Then
                                i = CheckWaveParaString(fld1, "COLOR")
                                GetWaveColor(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "BOLD") > -1 Then
                                i = CheckWaveParaString(fld1, "BOLD")
                                GetWaveBold(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString(fld1, "SMOOTHING") > -1 Then
                                i = CheckWaveParaString(fld1, "SMOOTHING")
                                GetWaveSmoothing(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While

                            ElseIf CheckWaveStatusString(fld1, "NUM") > -1 Then
                                i = CheckWaveStatusString(fld1, "NUM")
                                GetWaveNum(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "SIGNALNO") > -1 Then
                                i = CheckWaveStatusString(fld1, "SIGNALNO")
                                GetWaveSignalNo(TextLineFields, BlockId, i, True, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "SAMPLING") > -1 Then
                                i = CheckWaveStatusString(fld1, "SAMPLING")
                                GetWaveSampling(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "TRIGERSET") > -1 Then
                                i = CheckWaveStatusString(fld1, "TRIGERSET")
                                GetWaveTrigerSet(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "SUBSET_A") > -1 Then
                                i = CheckWaveStatusString(fld1, "SUBSET_A")
                                GetWaveSubSet_A(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "SUBSET_B") > -1 Then
                                i = CheckWaveStatusString(fld1, "SUBSET_B")
                                GetWaveSubSet_B(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "DISP") > -1 Then
                                i = CheckWaveStatusString(fld1, "DISP")
                                GetWaveDisp(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "COLOR") > -1 Then
                                i = CheckWaveStatusString(fld1, "COLOR")
                                GetWaveColor(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveStatusString(fld1, "BOLD") > -1 Then
                                i = CheckWaveStatusString(fld1, "BOLD")
                                GetWaveBold(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveDataString(fld1) > -1 Then
                                i = CheckWaveDataString(fld1)
                                GetWaveData(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                                'Frequency Char. Parameters
                            ElseIf CheckFreqGraphConditionString(fld1) > -1 Then
                                GetFreqGraphCondition(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckFreqGraphConditionV35String(fld1) > -1 Then
                                GetFreqGraphConditionV35(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckFreqGraphViewString(fld1) > -1 Then
                                GetFreqGraphView(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckFreqGraphStatString(fld1) > -1 Then
                                GetFreqGraphStat(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckFreqDataString(fld1) > -1 Then
                                i = CheckFreqDataString(fld1)
                                GetFreqGraphData(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While

                                'FFT Graph Board

                            ElseIf CheckFftDataString(fld1) > -1 Then
                                i = CheckFftDataString(fld1)
                                GetFftGraphData(TextLineFields, BlockId, i, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString_ForCheckReference(fld1, "NUM") > -1 Then
                                GetWaveNum_ForCheckReference(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString_ForCheckReference(fld1, "SIGNALNO") > -1 Then
                                GetWaveSignalNo_ForCheckReference(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            ElseIf CheckWaveParaString_ForCheckReference(fld1, "SAMPLING") > -1 Then
                                GetWaveSampling_ForCheckReference(TextLineFields, BlockId, False)
                                If Err.Number Then Exit While Else Continue While
                            End If
                    End Select
                    ' Only rows that matched no name above reach this point. Starting from 0, the
                    ' 31st such row makes the counter 31, which exceeds 30, so the status line is
                    ' refreshed with the group name and the counter goes back to 0; this happens
                    ' once every 31 data rows.
                    counter += 1
                    If counter > 30 Then
                        counter = 0
                        Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString & strLine)
                        ' Lets pending window events run so the screen can repaint during a long
                        ' read.
                        Glb0.GLB_SelretiaDoEvents()	'イベント処理を開放（画面書換えの為）
                    End If

                    ' Stops the group before a failed read or dispatch reaches the data handler.
                    If Err.Number Then Exit While
                    ' Data rows are handed to the current group's handler; the Data, waveform and
                    ' frequency groups all share GetData.
                    Select Case strLine
                        Case ("TreeView")
                            GetTreeView(TextLineFields, BlockId)
                        Case ("ParameterValue")
                            GetParameterValue(TextLineFields, BlockId)
                        Case ("ParameterMessage")
                            GetParameterMessage(TextLineFields, BlockId, msgCounter)
                        Case ("Data")
                            GetData(TextLineFields, BlockId)
                        Case ("Wave form graphic")
                            GetData(TextLineFields, BlockId)
                        Case ("Frequency characteristics")
                            GetData(TextLineFields, BlockId)
                        Case ("ObjectMonitor")
                            GetObjData(TextLineFields, BlockId)
                        ' Logs the group name when it matches none of the handled groups.
                        Case Else
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Error").ToString & strLine, 1)
                    End Select
                    If Err.Number Then Exit While
                End While
                ' For workbooks, clearing strLine keeps the group loop running, so the workbook
                ' reader is asked for the next group; the read ends only when that reader returns
                ' the end marker as a group name.
                If filetype = ExcelFileType.Xls Then
                    strLine = ""
                End If

                If strLine = strState Then Exit While
            End While


            ' Reached from every path that leaves the loops, so the parser is always closed and
            ' disposed once reading has started.
            parseField.Close()
            parseField.Dispose()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' The result depends only on whether an error is still pending after reading.
            If Err.Number Then
                '*************************************************************************
                If EndByError Then
                    ' The dialogs show the file, the last group name and the last command text.
                    ' The End statement that follows stops the whole application, so the caller
                    ' never gets a return value on this path.
                    MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                    MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & strLine & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString & fileExt, MsgBoxStyle.OkOnly, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                    End
                Else
                    ' The pending error is cleared so it does not carry over to the caller's error
                    ' state; the result stays False.
                    Err.Clear()
                End If
                '*************************************************************************
            Else
                'CSV Point Display
                'PARAファイル　CSV変換後に、ＰＳ変換してある状態のプラスビットを操作ロードへ
                Dim kind As Glb0.EnumParaSource
                ' In a single-line If, statements joined by ':' all belong to the Then part, so
                ' the source kind is set and PMT_SetStat is called only when the flag is set; the
                ' file name is passed along.
                If CSVFILEParaLoaded Then kind = Glb0.EnumParaSource.PSfile : pmt_Renamed.PMT_SetStat(kind, "", FName)

                ' Same pattern for the position flag; POP_SetStat receives no file name.
                If CSVFILEPosLoaded Then kind = Glb0.EnumParaSource.PSfile : POP_SetStat(kind, "")

                ' The only place the result becomes True: the file opened and reading ended with
                ' no pending error.
                FIL_CSVLoadName_EN = True
            End If
        End If

' Jump target for the missing-file case; the function returns whatever result was last assigned.
EXT:
    End Function
End Module
End Namespace

' Loads a comment file that is either an .xls workbook or a comma-delimited text file, reading it
' group by group until a "CSV END" marker and handing each recognised row to a reader for its kind
' of comment. The function picks a parser from the file extension and, if the file is missing,
' tries a default path. It then runs two nested loops: the outer one reads a group heading and
' rejects unknown groups, and the inner one reads that group's rows and dispatches on the first
' field. Errors are tracked through On Error Resume Next and Err.Number instead of exceptions.
' CSVFILEParaLoaded and CSVFILEPosLoaded are cleared at entry and read at the end to decide which
' status updates to publish.
Namespace Project1
Partial Module CsvFil
    ''' <summary>
    ''' Returns True only when the loop finishes with Err clear. FName is ByRef, so
    ''' GLB_ReGetDefFilePath may replace it when the file is missing. EndByError turns any read
    ''' error into two message boxes followed by End, which stops the program. EncordChange reads
    ''' text files with the encoding named by the "EncordName" resource instead of UTF-16.
    ''' </summary>
    Public Function FIL_CSVLoadNameComment(ByRef FName As String,
                                           Optional ByRef EndByError As Boolean = False,
                                           Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim GRP As String
        Dim CMD As String, VAL As String
        Dim DscCmd As String
        Dim DataCnt As Short
        Dim oTimer As Short
        Dim strArray() As String
        Dim DataDiscernmentLast As String = ""
        Dim CsvEnd As String
        ' Declared As Object so that late binding can drive both XlsFieldParser and
        ' TextFieldParser through the same Close and Dispose calls.
        Dim FieldParser As Object
        Dim FileType As ExcelFileType

        If UTY_CheckXlsExtension(FName) Then
            FileType = ExcelFileType.Xls
        Else
            FileType = ExcelFileType.Csv
        End If

        CSVFILEParaLoaded = False
        CSVFILEPosLoaded = False
        FIL_CSVLoadNameComment = False
        Err.Clear()
        ' From here on, failures set Err instead of throwing, so the Err.Number checks after each
        ' stage are what stop the loops.
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(FName) = False Then
            ' For a missing file that CSVFIL_CheckOmakaseCondFile accepts, the function returns
            ' False without writing a log line.
            If CSVFIL_CheckOmakaseCondFile(FName) Then
                Return FIL_CSVLoadNameComment
            End If
            If GLB_ReGetDefFilePath(FName) = False Then
                FrmLog.log((rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName), LogReadType.LogMessageA)
                Return FIL_CSVLoadNameComment
            End If
        End If

        If FileType = ExcelFileType.Xls Then
            FieldParser = New XlsFieldParser  'xlsのIO
            If (FieldParser.XLSOpen(FName) = False) Then
                Return FIL_CSVLoadNameComment
            End If
            If FieldParser.GetSheetNemeList = False Then
                FieldParser.Close()
                FieldParser.Dispose()
                Return FIL_CSVLoadNameComment
            End If
        Else
            If EncordChange Then
                FieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                FieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If
            FieldParser.HasFieldsEnclosedInQuotes = True
            FieldParser.SetDelimiters(",")
        End If

        ' This check catches failures from opening either parser, such as an unknown encoding
        ' name; the function then returns False.
        If Err.Number Then
            FrmLog.log((rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName), LogReadType.LogMessageA)
            Exit Function
        Else
            FrmLog.log((rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName), LogReadType.LogMessageA)
            Panaterm.UpdStat((rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString))
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        End If

        ' CsvEnd is both the file's end marker and the outer loop's stop value, so any case that
        ' sets GRP to it ends the whole read.
        CsvEnd = "CSV END"
        Do
            DscCmd = ""
            ' For xls the parser supplies the group heading itself. For text,
            ' CSVFIL_GetDataDiscernment reads it, and an error there ends the outer loop.
            If FileType = ExcelFileType.Xls Then
                GRP = FieldParser.GetDataDiscernment
            Else
                GRP = CSVFIL_GetDataDiscernment(FieldParser, DscCmd, True)
                If Err.Number Then
                    Exit Do
                End If
                FrmLog.log((rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GRP), LogReadType.LogMessageB)
            End If

            If GRP = CsvEnd Then
                Exit Do
            ElseIf (GRP <> "TreeView") And (GRP <> "ParameterValue") And (GRP <> "ParameterMessage") And (GRP <> "Data") And (GRP <> "Wave form graphic") And (GRP <> "Frequency characteristics") And (GRP <> "ObjectMonitor") Then
                GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                Exit Do
            End If

            While True
                CMD = ""
                strArray = Nothing
                ' Each reader fills strArray with the fields of one row. TreeView rows use
                ' CSVFIL_GetTreeViewCmd, the two parameter groups use CSVFIL_GetMasterCmd, and the
                ' other four groups use CSVFIL_GetMasterComment.
                Select Case GRP
                    Case "TreeView"
                        CMD = CSVFIL_GetTreeViewCmd(FieldParser, strArray)
                    Case "ParameterValue"
                        CMD = CSVFIL_GetMasterCmd(FieldParser, strArray)
                    Case "ParameterMessage"
                        CMD = CSVFIL_GetMasterCmd(FieldParser, strArray)
                    Case "Data"
                        CMD = CSVFIL_GetMasterComment(FieldParser, strArray)
                    Case "Wave form graphic"
                        CMD = CSVFIL_GetMasterComment(FieldParser, strArray)
                    Case "Frequency characteristics"
                        CMD = CSVFIL_GetMasterComment(FieldParser, strArray)
                    Case "ObjectMonitor"
                        CMD = CSVFIL_GetMasterComment(FieldParser, strArray)
                End Select
                ' Kept so that the fatal-error message can report the last command read.
                DataDiscernmentLast = CMD
                VAL = strArray(0)
                Select Case VAL
                    Case CsvEnd
                        GRP = VAL
                        Exit While

                    ' Comment and MODEL rows go to their readers, and the loop then moves straight
                    ' to the next row, skipping the progress tick. An error from a reader ends the
                    ' group.
                    Case "PARA COMMENT"
                        GetPARACOMMENT(strArray, DataCnt, True)
                        If Err.Number Then Exit While
                        Continue While
                    Case "WAVE COMMENT"
                        GetWAVECOMMENT(strArray, DataCnt, True)
                        If Err.Number Then Exit While
                        Continue While
                    Case "FREQ COMMENT"
                        GetFREQCOMMENT(strArray, DataCnt, True)
                        If Err.Number Then Exit While
                        Continue While
                    Case "OBJM COMMENT"
                        GetOBJCOMMENT(strArray, DataCnt, True, 4)
                        If Err.Number Then Exit While
                        Continue While
                    Case "MODEL"
                        GetMODEL(strArray, DataCnt, True)
                        If Err.Number Then Exit While
                        Continue While
                    ' A "CPU VER" row ends the whole read, not just the current group.
                    Case "CPU VER"
                        GRP = CsvEnd
                        Exit While
                    ' A row with an empty key is treated as a broken file: reading stops and the
                    ' error-file text is stored.
                    Case ""
                        GRP = CsvEnd
                        GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                        Exit While
                    ' Rows with unrecognised keys are ignored apart from the progress counter.
                    Case Else
                End Select
                ' Only rows that do not Continue reach this counter. At the 31st such row it
                ' resets, shows the current group in the status bar and pumps messages through
                ' GLB_SelretiaDoEvents.
                oTimer = oTimer + 1
                If oTimer > 30 Then
                    oTimer = 0
                    Panaterm.UpdStat((rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString & GRP))
                    GLB_SelretiaDoEvents()
                End If
                If Err.Number Then Exit While
            End While
            ' For xls, GRP is cleared after each group so that the outer condition keeps looping
            ' until GetDataDiscernment returns CSV END.
            If FileType = ExcelFileType.Xls Then
                GRP = ""
            End If
        Loop While GRP <> CsvEnd

        ' Runs on every path that reached the loop, so the file handle is released before any
        ' message box appears.
        FieldParser.Close()
        FieldParser.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Without EndByError, the error is cleared and the function returns False. With
        ' EndByError, the messages show the file, the group and the last command before End.
        If Err.Number Then
            If EndByError Then
                MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                MsgBox((rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GRP & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString & DataDiscernmentLast), , rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                End
            End If
            Err.Clear()
        Else
            ' On success, the file is published as the source through PMT_SetStat and POP_SetStat,
            ' depending on which of the two flags is set.
            If CSVFILEParaLoaded Then
                PMT_SetStat(Glb0.EnumParaSource.PSfile, "", FName)
            End If
            If CSVFILEPosLoaded Then
                ModPop.POP_SetStat(Glb0.EnumParaSource.PSfile, "")
            End If
            FIL_CSVLoadNameComment = True
        End If

        Exit Function

    End Function

End Module
End Namespace

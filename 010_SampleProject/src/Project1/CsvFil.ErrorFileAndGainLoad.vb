' Loads definition files into the shared tables of GLB0. ErrorFileRead reads CSV or Excel files,
' and GetDefMsrItm turns one split row into a measurement item record. ErrorFileRead walks the
' rows once: marker rows choose a section, and data rows are appended to that section's global
' array. The padding in safestrPara keeps short rows from raising index errors. The CSV_Get*
' functions load prerequisite files through the FIL_Load* routines, each only while its LoadF flag
' is False, and then judge success by the resulting table counts. Option Strict Off is what lets
' tpf, declared As Object, use late-bound calls for both parser types.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' Fills slot i from one row. Columns are 0 number, 1 name, 2 tooltip, 3 unit, 4 visibility and
    ''' 6 size; analog rows add 7, 8, 9 and MaxDataIX. On success i is incremented, so the caller's
    ''' next call appends. Any exception, such as a row too short for the columns read, sets the
    ''' whole array to Nothing and i to 0, discarding earlier rows too.
    ''' </summary>
    Private Sub GetDefMsrItm(ByRef DefMsrItm() As Glb0.TypeDefMsrItm, ByRef GetItem() As String, ByRef i As Integer, ByVal syurui As Glb0.GrpMsrItmSyurui)

        Try

            ' The array is grown before the empty check, so an empty row leaves a blank slot at i
            ' without advancing i, and the next row overwrites it.
            ReDim Preserve DefMsrItm(i)

            If GetItem.Length = 0 Then Exit Sub

            ' Ends up holding the column count of the last non-empty row processed.
            Glb0.GLB_TreeDataXCount = GetItem.Length
            DefMsrItm(i).ShingouNo = Val(GetItem(0))
            DefMsrItm(i).Name = Trim(GetItem(1))
            DefMsrItm(i).Unit = Trim(GetItem(3))
            DefMsrItm(i).ToolTip = GetItem(2)
            ' Digital packages always get 0. Otherwise column 4 maps case-insensitively: "true"
            ' gives 1, "false" gives 2, and anything else gives 0.
            If syurui = Glb0.GrpMsrItmSyurui.DigitalSignalPackage Then
                DefMsrItm(i).VisibleType = 0
            ElseIf GetItem(4).ToUpper = "TRUE" Then
                DefMsrItm(i).VisibleType = 1
            ElseIf GetItem(4).ToUpper = "FALSE" Then
                DefMsrItm(i).VisibleType = 2
            Else
                DefMsrItm(i).VisibleType = 0
            End If
            ' Val reads a leading number and yields 0 for text with none, so a bad size becomes 0
            ' rather than an error.
            DefMsrItm(i).ShingouSize = Val(GetItem(6))
            DefMsrItm(i).Syurui = syurui
            If syurui = Glb0.GrpMsrItmSyurui.AnalogSignal Then
                DefMsrItm(i).TrgLevelKey = Trim(GetItem(7))
                DefMsrItm(i).Scaling = GetItem(8)

                If GetItem(9).ToUpper = "TRUE" Then
                    DefMsrItm(i).Smoothing = True
                Else
                    DefMsrItm(i).Smoothing = False
                End If

                ' Only "FALSE" disables filtering. Any other text enables it with Val of that text
                ' as AverageNum: "8" gives 8, while "TRUE" gives AverageNum 0.
                If GetItem(MaxDataIX).ToUpper = "FALSE" Then
                    DefMsrItm(i).Filter = False
                    DefMsrItm(i).AverageNum = 0
                Else
                    DefMsrItm(i).Filter = True
                    DefMsrItm(i).AverageNum = Val(GetItem(MaxDataIX))
                End If
            End If

            i = i + 1

        Catch ex As Exception
            DefMsrItm = Nothing
            i = 0
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only if no runtime error occurred from opening to closing. Errors do not throw
    ''' under On Error Resume Next; Err.Number is checked after opening, inside the loop and after
    ''' closing. Each section marker resets NoOffset0 to -1, so that section's array is rebuilt from
    ''' index 0.
    ''' </summary>
    Public Function ErrorFileRead(ByRef FName As String,
                         Optional ByRef EndByError As Boolean = False,
                         Optional ByRef EncordChange As Boolean = False) As Boolean

        Dim intError As Integer
        Dim NoOffset0 As Integer
        Dim NoOffset1 As Integer
        Dim Version As String
        Dim ReadBuffer() As String
        Dim tpf As Object
        Dim End_Mark As String
        Dim ErrorAssort As Integer

        NoOffset1 = 0
        NoOffset0 = 0
        Version = ""

        Dim ExcelFileSt As ExcelFileType
        If uty.UTY_CheckXlsExtension(FName) = True Then
            ExcelFileSt = ExcelFileType.Xls
        Else
            ExcelFileSt = ExcelFileType.Csv
        End If

        ErrorFileRead = False

        Err.Clear()
        On Error Resume Next
        ' When the file is absent, GLB_ReGetDefFilePath must succeed or the function returns
        ' False.
        If My.Computer.FileSystem.FileExists(FName) = False Then
            If Not GLB0.GLB_ReGetDefFilePath(FName) Then
                Exit Function
            End If

        End If

        If ExcelFileSt = ExcelFileType.Xls Then
            tpf = New XlsFieldParser

            If tpf.XLSOpen(FName) = False Then Exit Function

            ' Used only in the failure message shown when EndByError is set.
            Version = tpf.DllName + " Ver." + tpf.DllVer
            If tpf.GetSheetNemeList = False Then
                tpf.Close()
                tpf.Dispose()
                Exit Function
            End If
        Else
            ' CSV files are read as UTF-16 unless EncordChange asks for the encoding named by the
            ' "EncordName" resource.
            If EncordChange Then
                tpf = New FileIO.TextFieldParser(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                tpf = New FileIO.TextFieldParser(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If
            ' Quoted fields may contain commas without being split.
            tpf.HasFieldsEnclosedInQuotes = True
            tpf.SetDelimiters(",")
            Version = "Text"
        End If

        If Err.Number <> 0 Then Exit Function


        ' Reset first, so a file without a CHANGE VERSION section leaves the initialized state.
        GLB0.GLB_ErrorChangeVersion.Initialize()

        End_Mark = "CSV END"

        Do

            ReadBuffer = tpf.ReadFields

            ' In Excel files the end mark row is replaced by a single value from
            ' GetDataDiscernment. The Select below classifies it like any first cell, so the loop
            ' ends only if that value equals End_Mark.
            If ExcelFileSt = ExcelFileType.Xls Then
                If ReadBuffer(0) = End_Mark Then
                    ReDim ReadBuffer(0)
                    ReadBuffer(0) = tpf.GetDataDiscernment
                End If
            End If

            ' A read error stops the loop but leaves Err set, so the parser is still closed and
            ' the function then returns False.
            If Err.Number <> 0 Then Exit Do
            ' Marker rows set intError to section 0–6. Before any marker, intError and NoOffset0
            ' are both 0, so leading data rows go to the sub-explanation table starting at index
            ' 1.
            Select Case ReadBuffer(0)
                Case End_Mark
                    Exit Do

                Case "ERROR EXPLANATION SUB"
                    intError = 0 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

                Case "ERROR EXPLANATION MAIN"
                    intError = 1 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

                Case "ERROR BIT DEFINITION"
                    intError = 2 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

                Case "WARNING EXPLANATION"
                    intError = 3 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

                Case "WARNING BIT DEFINITION"
                    intError = 4 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

                Case "ERROR ADDITIONAL INFORMATION"
                    intError = 5 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

                Case "CHANGE VERSION"
                    intError = 6 : NoOffset0 = -1 : GoTo ADDGLB_ERROREXPLANATION_CONTINUE

            End Select

            ' Rows whose trimmed first cell starts with "#" are comments.
            If Left(Trim(ReadBuffer(0)), 1) = "#" Then GoTo ADDGLB_ERROREXPLANATION_CONTINUE

            Select Case intError
                Case 0
                    ' Pads the row to at least five elements; added elements are Nothing, not
                    ' empty strings.
                    safestrPara(ReadBuffer, 4)
                    ' A non-empty first column starts a new entry; an empty one adds another
                    ' Casus/Dispose pair to the current entry. Example: "10,1,N,c1,d1" followed by
                    ' ",,,c2,d2" gives Casus(0)=c1 and Casus(1)=c2.
                    If ReadBuffer(0).Length <> 0 Then
                        NoOffset0 = NoOffset0 + 1
                        NoOffset1 = 0
                        ReDim Preserve GLB0.GLB_ErrorExplanationSub(NoOffset0)
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).Initialize()
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).No = ReadBuffer(0)
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).SubNo = ReadBuffer(1)
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).Name = ReadBuffer(2)
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).Casus(NoOffset1) = ReadBuffer(3)
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).Dispose(NoOffset1) = ReadBuffer(4)
                    Else
                        NoOffset1 = NoOffset1 + 1
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).Casus(NoOffset1) = ReadBuffer(3)
                        GLB0.GLB_ErrorExplanationSub(NoOffset0).Dispose(NoOffset1) = ReadBuffer(4)
                    End If
                Case 1
                    safestrPara(ReadBuffer, 3)
                    If ReadBuffer(0).Length <> 0 Then
                        NoOffset0 = NoOffset0 + 1
                        NoOffset1 = 0
                        ReDim Preserve GLB0.GLB_ErrorExplanationMain(NoOffset0)
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).Initialize()
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).No = ReadBuffer(0)
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).Name = ReadBuffer(1)
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).Casus(NoOffset1) = ReadBuffer(2)
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).Dispose(NoOffset1) = ReadBuffer(3)
                    Else
                        NoOffset1 = NoOffset1 + 1
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).Casus(NoOffset1) = ReadBuffer(2)
                        GLB0.GLB_ErrorExplanationMain(NoOffset0).Dispose(NoOffset1) = ReadBuffer(3)
                    End If
                ' One entry per row, with no continuation rows; the three columns are converted
                ' with CInt.
                Case 2
                    safestrPara(ReadBuffer, 2)
                    NoOffset0 = NoOffset0 + 1
                    ReDim Preserve GLB0.GLB_ErrorBitDefinition(NoOffset0)
                    GLB0.GLB_ErrorBitDefinition(NoOffset0).Bit = CInt(ReadBuffer(0))
                    GLB0.GLB_ErrorBitDefinition(NoOffset0).No = CInt(ReadBuffer(1))
                    GLB0.GLB_ErrorBitDefinition(NoOffset0).SubNo = CInt(ReadBuffer(2))

                Case 3
                    safestrPara(ReadBuffer, 3)
                    If ReadBuffer(0).Length <> 0 Then
                        NoOffset0 = NoOffset0 + 1
                        NoOffset1 = 0
                        ReDim Preserve GLB0.GLB_WarningExplanation(NoOffset0)
                        GLB0.GLB_WarningExplanation(NoOffset0).Initialize()
                        ' The number is hexadecimal: "1A" becomes &H1A, which is 26.
                        GLB0.GLB_WarningExplanation(NoOffset0).No = CInt("&H" & ReadBuffer(0))
                        GLB0.GLB_WarningExplanation(NoOffset0).Name = ReadBuffer(1)
                        GLB0.GLB_WarningExplanation(NoOffset0).Casus(NoOffset1) = ReadBuffer(2)
                        GLB0.GLB_WarningExplanation(NoOffset0).Dispose(NoOffset1) = ReadBuffer(3)
                    Else
                        NoOffset1 = NoOffset1 + 1
                        GLB0.GLB_WarningExplanation(NoOffset0).Casus(NoOffset1) = ReadBuffer(2)
                        GLB0.GLB_WarningExplanation(NoOffset0).Dispose(NoOffset1) = ReadBuffer(3)
                    End If
                Case 4
                    safestrPara(ReadBuffer, 1)
                    NoOffset0 = NoOffset0 + 1
                    ReDim Preserve GLB0.GLB_WarningDefinition(NoOffset0)
                    GLB0.GLB_WarningDefinition(NoOffset0).Bit = ReadBuffer(0)
                    ' A "-" number is stored as 0.
                    If ReadBuffer(1) = "-" Then
                        ReadBuffer(1) = "0"
                    End If
                    GLB0.GLB_WarningDefinition(NoOffset0).No = CInt("&H" & ReadBuffer(1))

                Case 5
                    safestrPara(ReadBuffer, 4)
                    NoOffset0 = NoOffset0 + 1
                    ReDim Preserve GLB0.GLB_ErrorAdditionalInformation(NoOffset0)
                    GLB0.GLB_ErrorAdditionalInformation(NoOffset0).Name = ReadBuffer(0)
                    GLB0.GLB_ErrorAdditionalInformation(NoOffset0).Size = CInt(ReadBuffer(1))
                    GLB0.GLB_ErrorAdditionalInformation(NoOffset0).Format = ReadBuffer(2)
                    ' Blank or non-numeric scales default to 1.0.
                    If IsNumeric(ReadBuffer(3)) Then
                        GLB0.GLB_ErrorAdditionalInformation(NoOffset0).Scale = CDbl(ReadBuffer(3))
                    Else
                        GLB0.GLB_ErrorAdditionalInformation(NoOffset0).Scale = 1.0
                    End If
                    GLB0.GLB_ErrorAdditionalInformation(NoOffset0).Unit = ReadBuffer(4)

                Case 6
                    safestrPara(ReadBuffer, 1)

                    ' Every row in this section overwrites both values, so the last numeric ones
                    ' win.
                    If IsNumeric(ReadBuffer(0)) Then GLB0.GLB_ErrorChangeVersion.Assort = CInt(ReadBuffer(0))
                    If IsNumeric(ReadBuffer(1)) Then GLB0.GLB_ErrorChangeVersion.No = CInt(ReadBuffer(1))

            End Select
ADDGLB_ERROREXPLANATION_CONTINUE:
        Loop

        ' Unless disabled, entries 19, 20 and 21 of the additional-information table are copied to
        ' backup slots 0, 1 and 2.
        If GLB0.GLB_ErrorChangeVersion.Disabled Then GoTo ERROR_ADDGLB_ErrorAdditionalInfoBackup_END

        For ErrorAssort = 0 To 2
            ReDim Preserve GLB0.GLB_ErrorAdditionalInfoBackup(ErrorAssort)
            GLB0.GLB_ErrorAdditionalInfoBackup(ErrorAssort) = GLB0.GLB_ErrorAdditionalInformation(ErrorAssort + 19)
        Next
ERROR_ADDGLB_ErrorAdditionalInfoBackup_END:

        ' The parser is closed on both the success and error paths after the loop.
        tpf.Close()

        tpf.Dispose()


        ' With EndByError the user sees two message boxes and End terminates the process.
        ' Otherwise the error is cleared and False is returned.
        If Err.Number <> 0 Then
            If EndByError Then

                MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall"), MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute"))
                MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2") + FName + vbCrLf + rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe") + rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension") + Version, MsgBoxStyle.OkOnly, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info"))
                End
            Else
                Err.Clear()
            End If
            Exit Function
        End If

        ErrorFileRead = True

    End Function

    ''' <summary>
    ''' Only ever grows the array, so that indexes up to intRetsu can be read; a negative intRetsu
    ''' means 99. Example: a three-field row (UBound 2) padded with intRetsu 4 ends with UBound 4.
    ''' </summary>
    Public Sub safestrPara(ByRef strPara() As String, Optional ByVal intRetsu As Integer = 99)
        If intRetsu < 0 Then intRetsu = 99

        If UBound(strPara) < intRetsu Then
            ReDim Preserve strPara(intRetsu)
        End If
    End Sub

    ''' <summary>
    ''' The flag is set only after a successful load, so a failed load is retried on the next call;
    ''' the file is resolved under "ini\def\" in the application data path.
    ''' </summary>
    Public Function CSV_GetAutoGainTuningData() As Boolean
        CSV_GetAutoGainTuningData = False
        Dim strFilePath As String
        If GLB0.LoadF.AutoGainTuning = False Then
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.AutoGainTuning, True))
            If FIL_LoadAutoGainTuningData(strFilePath) = False Then Exit Function
            GLB0.LoadF.AutoGainTuning = True
        End If
        CSV_GetAutoGainTuningData = True
    End Function

    ''' <summary>
    ''' FName is overwritten with the name of each definition file resolved, so the caller ends with
    ''' the auto gain tuning file name. LoadF.Monitor is not set here, so the pin assignment file is
    ''' reloaded on each call while that flag stays False.
    ''' </summary>
    Public Function CSV_GetFitGainData(ByRef FName As String) As Boolean
        CSV_GetFitGainData = False
        Dim strFilePath As String
        If GLB0.LoadF.Monitor = False Then
            FName = GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.PinAssign, True)
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & FName)
            If FIL_LoadPinAssign(strFilePath) = False Then Exit Function
        End If

        FName = GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.AutoGainTuning, True)
        If GLB0.LoadF.AutoGainTuning = False Then
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & FName)
            If FIL_LoadAutoGainTuningData(strFilePath) = False Then Exit Function
            GLB0.LoadF.AutoGainTuning = True
        End If
        ' Every table must be non-empty, and step 1 needs at least 8 entries; And evaluates all
        ' the counts.
        If GLB0.GLB_FitGainParameterCount > 0 And
            GLB0.GLB_FitGainCombo1Count > 0 And
            GLB0.GLB_FitGainCombo2Count > 0 And
            GLB0.GLB_FitGainCombo3Count > 0 And
            GLB0.GLB_FitGainStep1Count > 7 And
            GLB0.GLB_FitGainStep2Count > 0 And
            GLB0.GLB_FitGainStep4Count > 0 Then
            CSV_GetFitGainData = True
        End If
    End Function

    ''' <summary>
    ''' Loads files in order, checking counts between loads: auto gain tuning, then pin assignment,
    ''' trial run and FitGain2. The first missing file or empty table returns False, leaving FName
    ''' naming the last file resolved.
    ''' </summary>
    Public Function CSV_GetFitGain2Data(ByRef FName As String) As Boolean
        CSV_GetFitGain2Data = False
        Dim strFilePath As String


        FName = GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.AutoGainTuning, True)
        If GLB0.LoadF.AutoGainTuning = False Then
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & FName)
            If FIL_LoadAutoGainTuningData(strFilePath) = False Then Exit Function
            GLB0.LoadF.AutoGainTuning = True
        End If
        ' Combo tables are checked before any later file is loaded, so an incomplete auto gain
        ' file stops the chain early.
        If GLB0.GLB_FitGainCombo1Count = 0 Then Exit Function
        If GLB0.GLB_FitGainCombo2Count = 0 Then Exit Function
        If GLB0.GLB_FitGainCombo3Count = 0 Then Exit Function

        If GLB0.LoadF.Monitor = False Then
            FName = GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.PinAssign, True)
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & FName)
            If FIL_LoadPinAssign(strFilePath) = False Then Exit Function
        End If

        FName = GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.TrialRun, True)
        If GLB0.LoadF.TrialRun = False Then
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & FName)
            If FIL_LoadTrialRunData(strFilePath) = False Then Exit Function
            GLB0.LoadF.TrialRun = True
        End If

        ' The FitGain2 file is loaded only when the trial run data yielded settings.
        If GLB0.GLB_FG_SettingCount = 0 Then Exit Function

        FName = GLB0.GLB_GetDefFilePath(GLB0.DefFilePrm.FitGain2, True)
        If GLB0.LoadF.FitGain2 = False Then
            strFilePath = uty.UTY_AppDataFullPath("ini\def\" & FName)
            If FIL_LoadFitGain2Data(strFilePath) = False Then Exit Function
            GLB0.LoadF.FitGain2 = True
        End If

        If GLB0.GLB_FitGain2SolutionCount = 0 Then Exit Function
        If GLB0.GLB_FitGain2ModeCount = 0 Then Exit Function
        If GLB0.GLB_FitGain2MachCount = 0 Then Exit Function
        If GLB0.GLB_FitGain2ParameterCount = 0 Then Exit Function
        ' Step 1 needs at least 14 entries and step 2 at least 2; the other tables need at least
        ' one.
        If GLB0.GLB_FitGain2Step1Count < 14 Then Exit Function
        If GLB0.GLB_FitGain2Step2Count < 2 Then Exit Function
        If GLB0.GLB_FitGain2Step5Count = 0 Then Exit Function
        If GLB0.GLB_FitGain2Step5DisplayCount = 0 Then Exit Function
        If GLB0.GLB_FG_UpdateParaCount = 0 Then Exit Function
        If GLB0.GLB_FitGainResponsePattern.Count = 0 Then Exit Function


        CSV_GetFitGain2Data = True
    End Function

End Module
End Namespace

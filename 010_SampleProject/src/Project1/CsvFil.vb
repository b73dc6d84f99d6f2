' Reads command records from a CSV source one record at a time, and opens and closes the encoded
' writer used for CSV output. Both reader functions follow the same pattern. Each pulls records
' through the late-bound sr object's EndOfData and ReadFields, which Option Strict Off permits,
' and rebuilds the record as comma-joined text. Comments and unrecognized records are logged and
' skipped, and the search stops at the first record whose leading field is an accepted command,
' which is handed back both as text and as the field array. The tree-view reader accepts a small
' fixed set of leading fields. The master reader accepts header keywords, keys recognized by the
' wave, frequency and FFT check functions, FITGAIN keywords, and numeric or h-containing data
' rows.
Option Strict Off
Option Explicit On
Imports System
Imports Project1
Imports System.Text

Namespace Project1
''' <summary>
''' As a Module, every field below has a single shared value for the program's lifetime, and the
''' Public flags are visible to any code in the project.
''' </summary>
Module CsvFil


    Private CSVFILEParaLoaded As Boolean
    Private CSVFILEPosLoaded As Boolean
    Const MaxTreeIX As Integer = 20
    Const MaxDataIX As Integer = 10
    Dim PVT_Typ As Short
    Private CSVFILEGrpMsrItmLoaded As Boolean
    Public CSVFILEErrorDataLoaded As Boolean
    Public CSVFILEWaveGraphLoaded As Boolean
    Public CSVFILESafetyDataLoaded As Boolean
    Private LanguageAutoGain As String
    Dim CSVFILEEncoder As Boolean
    Private Const m_GainFileIndex As String = "GainData"
    Private Const m_FftTuningInputParameter As String = "FFTTUNING INPUT PARAMETER"
    Private Const m_FftTuningInformation As String = "FFTTUNING INFORMATION"
    Private Const m_FftTuningInitialize As String = "FFTTUNING INITIALIZE"
    Private Const m_FftTuningOutputParameter As String = "FFTTUNING OUTPUT PARAMETER"
    Private Const m_FftTuningAboidParameter As String = "FFTTUNING ABOID PARAMETER"

    '#######################################################################################################
    Private Function FIL_OpenCsv(ByRef FName As String) As StreamWriterEx

        ' Err is cleared first so that the check below reflects only an error raised while
        ' building the writer, including an encoding name from the EncordName resource that
        ' Encoding.GetEncoding does not know.
        Err.Clear()
        On Error Resume Next
        ' If the constructor raises, On Error Resume Next skips the assignment, so the function
        ' returns Nothing instead of throwing, and callers must be ready for a Nothing writer when
        ' the path cannot be opened.
        FIL_OpenCsv = New StreamWriterEx(FName, False, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))

        If Err.Number <> 0 Then
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_CantWrite").ToString & FName & ".", 1)
        Else
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_OpenDef_CantWrite").ToString & FName & ".", 1)
        End If

        Exit Function

    End Function
    ''' <summary>
    ''' Releases a writer from FIL_OpenCsv and accepts a Nothing writer, which FIL_OpenCsv can
    ''' return.
    ''' </summary>
    Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx)
        ' With errors suppressed, calling Close on Nothing or on an already closed writer does not
        ' raise, and Dispose is still attempted even when Close failed.
        On Error Resume Next
        sw.Close()
        sw.Dispose()
    End Sub

    Dim ovj_val As Short = -1
    Dim MaxParaIX As Integer = 10
    ''' <summary>
    ''' Advances sr to the next tree-view command record, returns it as comma-joined text and leaves
    ''' strPara holding its fields. sr must expose EndOfData and ReadFields, as a TextFieldParser
    ''' does. Only a first field of T, N, D or CSV END ends the search. When the data runs out
    ''' first, the result is the last record read, even if it was a comment or unknown, or an empty
    ''' string if nothing was read.
    ''' </summary>
    Private Function CSVFIL_GetTreeViewCmd(ByRef sr As Object, ByRef strPara() As String) As String
        Dim strcmd As New Text.StringBuilder()
        Dim str_tmp As String = ""
        Dim str_Line As String = ""

        ' The end test runs before each read, so a source already at its end leaves str_Line empty
        ' and strPara untouched until the fallback below.
        Do Until sr.EndOfData '最後の行になるまで繰り返し
            ' The builder is reused for every record, so it is emptied before the next record is
            ' joined.
            strcmd.Length = 0
            ' strPara is reassigned on every record, so after the loop it holds the last record
            ' read, whether or not that record matched.
            strPara = sr.ReadFields()                                                                      'CSV 分解
            ' Every field gets a trailing comma, so the fields T, 1 and A become "T,1,A,". Callers
            ' receive this form, with the extra comma at the end.
            For Each item As String In strPara
                strcmd.Append(item)
                strcmd.Append(",")
            Next
            str_Line = strcmd.ToString
            ' Because each field adds a comma, the text is empty only when ReadFields returned no
            ' fields. This test also keeps strPara(0) from being read on an empty array. A record
            ' of empty fields such as ",," is not skipped here and falls to the unknown branch.
            If Trim$(str_Line) <> "" Then                                                                   '空行はスキップ
                If Microsoft.VisualBasic.Left(strPara(0), 1) <> "#" Then                                        'コメントでない
                    Select Case strPara(0)
                        Case "T", "N", "D"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            ' Exit Do leaves strPara and str_Line holding the matched record, so
                            ' the caller sees exactly the command that stopped the search.
                            Exit Do
                        Case "CSV END"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case Else
                            ' Unrecognized records are only logged, and the loop goes on to the
                            ' next record.
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Unknown").ToString & str_Line, 1)
                    End Select
                Else
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Comment").ToString & str_Line, 1)
                End If
            End If
        Loop

        ' The line is empty here only when nothing was read or the last record had no fields.
        ' Replacing strPara with a one-element array gives callers a strPara(0) they can test
        ' without an index error.
        If str_Line = "" Then
            strPara = New String() {str_Line}
        End If
        CSVFIL_GetTreeViewCmd = str_Line

    End Function
    ''' <summary>
    ''' Works like CSVFIL_GetTreeViewCmd but accepts a much wider set of leading fields. Skipped
    ''' records are logged, and the returned text and strPara describe the accepted record, or the
    ''' last record read if the data ends first.
    ''' </summary>
    Private Function CSVFIL_GetMasterCmd(ByRef sr As Object, ByRef strPara() As String) As String
        Dim strcmd As New Text.StringBuilder()
        Dim str_tmp As String = ""
        Dim str_Line As String = ""

        ' Records are consumed from sr as the loop runs, so a later call continues after the
        ' record this call returned.
        Do Until sr.EndOfData '最後の行になるまで繰り返し
            strcmd.Length = 0
            strPara = sr.ReadFields()                                                                      'CSV 分解
            For Each item As String In strPara
                strcmd.Append(item)
                strcmd.Append(",")
            Next
            str_Line = strcmd.ToString
            ' The test runs on the joined text. For example, the fields 3, 17 and 5 become
            ' "3,17,5," and then "3,17,5,,". The extra comma appears only in the returned string,
            ' not in strPara.
            If Mid$(str_Line, 1, 4) = "3,17" Then                              'シーケンス拡張
                str_Line = str_Line & ","
            End If
            ' This test sits after the append, but only a record with no fields gives an empty
            ' line, and such a record can never begin with 3,17.
            If Trim$(str_Line) <> "" Then                                                                   '空行はスキップ

                If Microsoft.VisualBasic.Left(strPara(0), 1) <> "#" Then                                        'コメントでない
                    ' Fixed header keywords are compared whole against the first field. Each one
                    ' stops the search with the record left in strPara.
                    Select Case strPara(0)
                        Case "CSV END"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "MODEL"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "PARA COMMENT"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "WAVE COMMENT"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "FREQ COMMENT"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "OBJM COMMENT"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "FITG COMMENT"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "CPU VER"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "CPU VER EXT"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "MOTOR MODEL"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do
                        Case "PARTICULAR APPLICATION"
                            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                            Exit Do

                        ' Keys outside the fixed list are tried against the check functions in
                        ' turn, and a result above -1 counts as a match. Every match does the same
                        ' thing, logging and stopping, so the order of tests only decides which
                        ' check functions run before a match, not whether the record is accepted.
                        Case Else
                            '**************************************************
                            ' Wave Data Kind Index
                            '**************************************************
                            If CheckWaveParaString(strPara(0), "DATE") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "NUM") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "SIGNALNO") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "SAMPLING") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "TRIGERSET") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "SUBSET_A") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "SUBSET_B") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "RANGE") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "OFFSET") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "TIME") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "DISP") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "COLOR") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "BOLD") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString(strPara(0), "SMOOTHING") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckWaveStatusString(strPara(0), "NUM") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "SIGNALNO") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "SAMPLING") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "TRIGERSET") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "SUBSET_A") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "SUBSET_B") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "DISP") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "COLOR") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveStatusString(strPara(0), "BOLD") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckWaveDataString(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckFreqGraphConditionString(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckFreqGraphConditionV35String(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckFreqGraphViewString(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckFreqGraphStatString(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckFreqDataString(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckFftDataString(strPara(0)) > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf CheckWaveParaString_ForCheckReference(strPara(0), "NUM") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString_ForCheckReference(strPara(0), "SIGNALNO") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf CheckWaveParaString_ForCheckReference(strPara(0), "SAMPLING") > -1 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf strPara(0) = "FITGAIN COND" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN SAVE PARAMETER" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN DATA" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN DATA RIGIDITY" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN DATA RIGIDITY SUB" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN DATA FRICTION" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN EST FRIC" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN DATA RESPONSE" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN DATA CHECK" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN EXTCOND" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN EXTDATA" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "ACCEL INDEX" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "FITGAIN SETTING" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0) = "COND HEADER" Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do

                            ElseIf IsNumeric(strPara(0)) AndAlso strPara.Length > 1 AndAlso IsNumeric(strPara(1)) Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            ElseIf strPara(0).IndexOf("h") >= 0 AndAlso strPara.Length > 1 AndAlso strPara(1).IndexOf("h") >= 0 Then
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str_Line, 1)
                                Exit Do
                            Else
                                ' Records matching none of the tests are only logged, and the loop
                                ' continues, so an unknown record never reaches the caller unless
                                ' it is the last one in the data.
                                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Unknown").ToString & str_Line, 1)
                            End If
                    End Select
                Else
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Comment").ToString & str_Line, 1)
                End If
            End If
        Loop

        ' As in the tree-view reader, this gives callers a one-element strPara when nothing usable
        ' was read, so strPara(0) can be tested safely.
        If str_Line = "" Then
            strPara = New String() {str_Line}
        End If
        ' The returned text may carry the extra comma added for 3,17 records, while strPara holds
        ' the fields exactly as ReadFields produced them.
        CSVFIL_GetMasterCmd = str_Line

    End Function

End Module
End Namespace

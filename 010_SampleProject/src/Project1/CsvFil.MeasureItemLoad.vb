' Loads a grouped measurement-item definition file into shared global tables, reading either an
' Excel workbook through XlsFieldParser or a comma-separated text file through TextFieldParser. An
' outer loop reads a section heading, and an inner loop reads rows and hands each one to a helper
' chosen by the current section name, such as GetDefMsrItm, GetHAKEICOMBO, GetHAKEIBUTTON or
' GetHAKEIINIT. Errors are not thrown: On Error Resume Next lets execution continue, and
' Err.Number is checked at fixed points. Reading ends at a row whose first field is "CSV END" or
' at the first error seen. The function returns True only after an error-free read.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Namespace Project1
Partial Module CsvFil

#Region "FIL_LoadName"
    ''' <summary>
    ''' CSVファイルの読込(CC0)　－　ファイル名指定読込
    ''' </summary>
    ''' <param name="FName">ファイル名</param>
    ''' <param name="EndByError">エラー時の処理(True:アプリ終了)</param>
    ''' <remarks>エラー時の処理(EndByError = True)ではメッセージを表示する</remarks>
    Public Function FIL_CSVLoadNameGrpMsrItm(ByRef FName As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' Holds the text of the last assembled row, so the error message box can show where
        ' reading stopped.
        Dim exten As String = ""

        ' Counts data rows since the last status update and drives the periodic UI refresh.
        Dim errcount As Short
        Dim Line As String
        Dim Cmd As String
        ' Declared as Object because it holds either parser type; with Option Strict Off, its
        ' member calls are resolved at run time.
        Dim Parser As Object
        Dim Kind As ExcelFileType

        If UTY_CheckXlsExtension(FName) Then
            Kind = ExcelFileType.Xls
        Else
            Kind = ExcelFileType.Csv
        End If
        ' Both results are cleared before any early exit, so every return path that follows
        ' reports failure unless it reaches the end.
        CSVFILEGrpMsrItmLoaded = False
        FIL_CSVLoadNameGrpMsrItm = False

        Err.Clear()
        ' From here, a failing statement does not stop the function; later Err.Number checks
        ' decide whether to stop.
        On Error Resume Next

        If Not My.Computer.FileSystem.FileExists(FName) Then
            ' A missing file is abandoned, with a log entry, only when GLB_ReGetDefFilePath also
            ' returns False.
            If Not GLB_ReGetDefFilePath(FName) Then
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                FIL_CSVLoadNameGrpMsrItm = False
                Exit Function
            End If
        End If
        If Kind = ExcelFileType.Xls Then
            Parser = New XlsFieldParser
            ' Excel open or sheet-list failures return False without a log entry; the parser is
            ' closed only in the second case.
            If Parser.XLSOpen(FName) = False Then
                Exit Function
            End If
            If Parser.GetSheetNemeList = False Then
                Parser.Close()
                Parser.Dispose()
                Exit Function
            End If
        Else
            ' Text files are read as UTF-16 unless EncordChange asks for the encoding named by the
            ' "EncordName" resource.
            If EncordChange Then
                Parser = New TextFieldParser(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                Parser = New TextFieldParser(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If
            ' Quoted fields are honoured, so a comma inside quotes stays part of one field.
            Parser.HasFieldsEnclosedInQuotes = True
            Parser.SetDelimiters(",")

        End If
        ' ファイル読込開始
        If Err.Number Then
            ' An error raised while creating or opening the parser is logged here, and the
            ' function returns False with nothing read.
            Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
        Else
            Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            Cursor.Current = Cursors.WaitCursor

            Dim sb As New StringBuilder
            Dim Inp1 As String
            ' End marker: a row whose first field equals this value ends both loops.
            Line = "CSV END"
            Do
                If Kind = ExcelFileType.Xls Then
                    Inp1 = Parser.GetDataDiscernment
                Else
                    'DECLARE時
                    Inp1 = CSVFIL_GetDataDiscernmentGrpMsrItm(Parser, True)
                    If Err.Number Then
                        Exit Do
                    End If
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Inp1, 1)
                End If
                ' A heading that is itself the end marker stops reading before any rows are read.
                If Inp1 = Line Then
                    Exit Do
                End If
                ' Reads one row per pass; leaves on the end marker, a blank first field, an
                ' unknown text-file section or an error.
                Do
                    Cmd = ""
                    Dim parsedFields() As String = Nothing

                    If Kind = ExcelFileType.Xls Then
                        ' Excel fields are joined with a trailing comma, for example "A,B," for
                        ' two fields; the joined text is used only as exten.
                        sb.Length = 0
                        parsedFields = Parser.ReadFields
                        For Each field As String In parsedFields
                            sb.Append(field)
                            sb.Append(",")
                        Next
                        Cmd = sb.ToString
                    Else
                        ' In text files, all three bracketed sections read through
                        ' CSVFIL_GetGrpMsrItm. An empty result under [DIGITAL SIGNAL] is turned
                        ' into a one-field row holding the end marker, so the match below ends
                        ' reading.
                        Select Case Inp1
                            Case "[ANALOG SIGNAL]"
                                Cmd = CSVFIL_GetGrpMsrItm(Parser, parsedFields)
                            Case "[DIGITAL SIGNAL PACKAGE]"
                                Cmd = CSVFIL_GetGrpMsrItm(Parser, parsedFields)
                            Case "[DIGITAL SIGNAL]"
                                Cmd = CSVFIL_GetGrpMsrItm(Parser, parsedFields)
                                If Cmd = "" Then
                                    Cmd = Line
                                    parsedFields = New String(0) {Line}
                                End If
                            Case ""
                                sb.Length = 0
                                parsedFields = Parser.ReadFields
                                For Each field As String In parsedFields
                                    sb.Append(field)
                                    sb.Append(",")
                                Next
                                Cmd = sb.ToString
                            ' An unrecognised heading leaves the inner loop with Inp1 unchanged,
                            ' so the outer loop reads the next heading.
                            Case Else
                                Exit Do
                        End Select
                    End If

                    exten = Cmd

                    ' コマンド解析

                    Select Case parsedFields(0)
                        ' Setting Inp1 to the marker also satisfies the outer Loop Until
                        ' condition.
                        Case Line
                            Inp1 = parsedFields(0)
                            Exit Do
                        ' A row that names a bracketed section only switches the current section;
                        ' the row itself is not stored.
                        Case "[DIGITAL SIGNAL PACKAGE]"
                            Inp1 = parsedFields(0)
                        Case "[DIGITAL SIGNAL]"
                            Inp1 = parsedFields(0)
                        ' A blank first field ends the current section; the outer loop then
                        ' fetches the next heading.
                        Case ""
                            Exit Do
                        Case Else
                            errcount = errcount + 1
                            ' Fires on the 31st row, then the count restarts at 0; the status text
                            ' and GLB_SelretiaDoEvents keep the window responsive.
                            If 30 < errcount Then
                                errcount = 0
                                Call Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString & Inp1)
                                Call GLB_SelretiaDoEvents() ' 読込中であることを知らせる
                            End If
                            If Err.Number <> 0 Then
                                Exit Do
                            End If
                            '処理用共通変数定義
                            Select Case Inp1

                                Case "CHANGE VERSION"
                                    ' Version values are taken only while the parameter is
                                    ' Disabled and the row has at least two fields; non-numeric
                                    ' fields are skipped.
                                    If GLB_CngMsrItmPara.Disabled Then
                                        If parsedFields.Length >= 2 Then
                                            If IsNumeric(parsedFields(0)) Then
                                                GLB_CngMsrItmPara.Assort = CInt(parsedFields(0))
                                            End If
                                            If IsNumeric(parsedFields(1)) Then
                                                GLB_CngMsrItmPara.No = CInt(parsedFields(1))
                                            End If
                                        End If
                                    End If

                                Case "CHANGE ANALOG SIGNAL"
                                    ' Signal rows are stored only when the seventh field (index 6)
                                    ' is non-empty. CHANGE rows fill the GLB_CngMsrItm table, and
                                    ' the others fill GLB_DefMsrItm with their signal kind.
                                    If parsedFields(6).Length Then
                                        ' 整定データリストを取り出す
                                        Call GetDefMsrItm(GLB_CngMsrItm, parsedFields, GLB_CngMsrItmCount, GrpMsrItmSyurui.AnalogSignal)
                                    End If
                                Case "ANALOG SIGNAL", "[ANALOG SIGNAL]"
                                    If parsedFields(6).Length Then
                                        Call GetDefMsrItm(GLB_DefMsrItm, parsedFields, GLB_DefMsrItmCount, GrpMsrItmSyurui.AnalogSignal)
                                    End If

                                Case "DIGITAL SIGNAL PACKAGE", "[DIGITAL SIGNAL PACKAGE]"
                                    If parsedFields(6).Length Then
                                        Call GetDefMsrItm(GLB_DefMsrItm, parsedFields, GLB_DefMsrItmCount, GrpMsrItmSyurui.DigitalSignalPackage)
                                    End If
                                Case "DIGITAL SIGNAL", "[DIGITAL SIGNAL]"
                                    If parsedFields(6).Length Then
                                        Call GetDefMsrItm(GLB_DefMsrItm, parsedFields, GLB_DefMsrItmCount, GrpMsrItmSyurui.DigitalSignal)
                                    End If
                                Case "COMBO_SETTING_0", "COMBO_SETTING_1", "COMBO_SETTING_2", "COMBO_SETTING_3", "COMBO_SETTING_4", "COMBO_SETTING_5", "COMBO_SETTING_6"
                                    ' The last character of the section name gives the combo
                                    ' index, so "COMBO_SETTING_4" yields 4.
                                    Dim nCombo As Integer = CInt(Right(Inp1, 1))
                                    Call GetHAKEICOMBO(nCombo, parsedFields)
                                Case "BUTTON_SETTING_0"
                                    Dim nButton As Integer = CInt(Right(Inp1, 1))
                                    Call GetHAKEIBUTTON(nButton, parsedFields)
                                Case "WAVE INITIALIZE"
                                    Call GetHAKEIINIT(parsedFields)
                                Case Else
                                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Error").ToString & Inp1, 1)
                            End Select
                            ' An error raised by any handler above stops the inner loop, and the
                            ' error report after the loops takes over.
                            If Err.Number Then
                                Exit Do
                            End If
                    End Select
                Loop

                If Kind = ExcelFileType.Xls Then
                    ' Excel input clears Inp1 so that the outer loop asks the parser for the next
                    ' heading instead of ending.
                    Inp1 = ""
                End If
            Loop Until Inp1 = Line

            ' The parser is closed after the loops whether they ended normally or on an error.
            Parser.Close()
            Parser.Dispose()

            Cursor.Current = Cursors.Default

            ' エラーがあってはいけねぇ
            If Err.Number Then
                ' With EndByError, two message boxes report the file, section and last row read,
                ' and End then terminates the application.
                If EndByError Then
                    Call MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                    Call MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Inp1 & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString & exten, , rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                    End
                End If
                ' Without EndByError, the error is cleared so callers see only the False result.
                Err.Clear()
                Exit Function
            End If
            ' Reached only when no error was pending after the whole file was read.
            FIL_CSVLoadNameGrpMsrItm = True
        End If

    End Function
#End Region

End Module
End Namespace

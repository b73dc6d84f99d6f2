' Loads settings from CSV or XLS files into global tables: measurement item definitions, the
' GLB_HakeiCmb and GLB_HakeiButton entries, several numeric startup values, a frequency smoothing
' value, and encoder definitions. The English item loader reads a section name and then the
' records under it, and sends each record to a storage routine chosen by the current section name.
' It runs under On Error Resume Next and checks Err.Number to stop. The frequency loader reads
' lines through a parser that skips "#" comments and returns "CSV END" at end of file or on error.
' The encoder loader loads the default file, then may load an English copy under an en-US UI
' culture.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Globalization
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Namespace Project1
Partial Module CsvFil


#Region "「CSV」読込み・指定検査項目名群追加数（英語版）"
    '''=========================================================================
    ''' <summary>
    ''' 「CSV」読込み・指定検査項目名群追加数（英語用）
    ''' </summary>
    ''' <param name="FName">(INP)ＣＳＶファイル名</param>
    ''' <returns>True:正常　False:異常</returns>
    ''' <remarks></remarks>
    '''=========================================================================
    Public Function FIL_CSVLoadNameGrpMsrItm_EN(ByRef FName As String, Optional ByRef EndByError As Boolean = False) As Boolean

        ' Counts records since the last status update. It starts at 0 and is reset once it passes
        ' 30, so the status line and DoEvents run on every 31st record.
        Dim mRecCount As Short
        Dim mRet As Boolean

        Dim sCrntPoint As String = ""
        Dim GetCode As ExcelFileType
        ' Any file that UTY_CheckXlsExtension does not report as XLS is read as CSV.
        If UTY_CheckXlsExtension(FName) = True Then
            GetCode = ExcelFileType.Xls
        Else
            GetCode = ExcelFileType.Csv
        End If

        Dim fil As Object
        Dim s As System.Text.StringBuilder
        Dim s_end As String
        Dim Flds As String()      ' プロパティＣＳＶファイル内データ見出し
        Dim dataline As String
        Dim data As String

        CSVFILEGrpMsrItmLoaded = False ' 項目検出フラグ
        mRet = False
        Err.Clear()
        ' From here on, runtime errors do not throw. Execution continues and Err.Number holds the
        ' error, so the later Err.Number checks decide whether loops end and whether True is
        ' returned.
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(FName) = False Then

            ' GLB_ReGetDefFilePath receives FName ByRef. Loading stops only when it returns False;
            ' otherwise reading goes on with FName as it now stands.
            If (GLB_ReGetDefFilePath(FName) = False) Then
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                mRet = False
                FIL_CSVLoadNameGrpMsrItm_EN = mRet
                Exit Function
            End If
        End If

        If GetCode = ExcelFileType.Xls Then
            fil = New XlsFieldParser()
            If fil.XLSOpen(FName) = False Then
                ' The function's return value has not been assigned yet, so the result is False.
                Exit Function
            End If
            If fil.GetSheetNemeList() = False Then
                fil.Close()
                fil.Dispose()
                Exit Function
            End If
        Else
            ' The encoding name comes from the "EncordName" resource. Fields are comma separated
            ' and may be quoted.
            fil = New TextFieldParser(FName, System.Text.Encoding.GetEncoding(GLB15.rm.GetString("EncordName").ToString)) 'CSVを順次読込みモードでオープン　1:TextFieldParser,2:Stream
            fil.HasFieldsEnclosedInQuotes = True
            fil.SetDelimiters(",")
        End If

        ' A nonzero Err.Number here means opening or configuring the reader failed, so mRet stays
        ' False.
        If Err.Number <> 0 Then
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
        Else
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor  'プロセス実行中はカーソル（砂時計）
            s = New System.Text.StringBuilder()
            s_end = "CSV END"
            ' Each pass gets a section name into dataline. The inner loop then reads that
            ' section's records until an end marker, a blank first field, or an unhandled section
            ' name.
            Do
                If GetCode = ExcelFileType.Xls Then
                    dataline = fil.GetDataDiscernment()
                Else
                    ' If the CSV section lookup raises an error, the outer loop ends at once and
                    ' the inner loop is skipped.
                    dataline = CSVFIL_GetDataDiscernmentGrpMsrItm(fil, True)
                    If Err.Number <> 0 Then
                        Exit Do
                    Else
                        FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & dataline, 1)
                    End If
                End If

                If dataline = s_end Then Exit Do

                Do While True
                    data = ""
                    Flds = Nothing
                    If GetCode = ExcelFileType.Xls Then
                        s.Length = 0
                        Flds = fil.ReadFields()
                        For Each item In Flds
                            s.Append(item)
                            s.Append(",")
                        Next item
                        data = s.ToString()
                    Else
                        ' For CSV input the bracketed section names read through
                        ' CSVFIL_GetGrpMsrItm. An empty section name reads raw fields and joins
                        ' each field with a trailing comma; for example, fields A and B give
                        ' "A,B,". Any other name leaves the inner loop without reading.
                        Select Case dataline
                            Case "[ANALOG SIGNAL]"
                                data = CSVFIL_GetGrpMsrItm(fil, Flds)
                            Case "[DIGITAL SIGNAL PACKAGE]"
                                data = CSVFIL_GetGrpMsrItm(fil, Flds)
                            Case "[DIGITAL SIGNAL]"
                                data = CSVFIL_GetGrpMsrItm(fil, Flds)
                                ' In the [DIGITAL SIGNAL] section an empty result means the end of
                                ' the data. Setting both data and Flds(0) to the end marker makes
                                ' the check below leave both loops.
                                If data = "" Then
                                    data = s_end
                                    Flds = New String() {s_end}
                                End If
                            Case ""
                                s.Length = 0
                                Flds = fil.ReadFields
                                For Each item In Flds
                                    s.Append(item)
                                    s.Append(",")
                                Next item
                                data = s.ToString()
                            Case Else
                                Exit Do
                        End Select
                    End If
                    ' Keeps the latest record text, which the fatal error message shows.
                    sCrntPoint = data
                    ' The first field controls flow. The end marker is copied to dataline so the
                    ' outer Loop Until ends. A bracketed digital header switches dataline, so the
                    ' next records go to that section without leaving this loop. An empty first
                    ' field returns to the outer loop for the next section name.
                    Select Case Flds(0)
                        Case s_end
                            dataline = Flds(0)
                            Exit Do

                        Case "[DIGITAL SIGNAL PACKAGE]"
                            dataline = Flds(0)

                        Case "[DIGITAL SIGNAL]"
                            dataline = Flds(0)

                        Case ""
                            Exit Do

                        Case Else
                            mRecCount += 1S
                            If mRecCount > 30S Then
                                mRecCount = 0S
                                Panaterm.UpdStat(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString & dataline)
                                GLB_SelretiaDoEvents()
                            End If
                            ' Checked after UpdStat and DoEvents, so an error there stops reading
                            ' before the record is stored.
                            If Err.Number <> 0 Then Exit Do

                            Select Case dataline
                                Case "CHANGE VERSION"
                                    ' CHANGE VERSION values apply only while
                                    ' GLB_CngMsrItmPara.Disabled is set and at least two fields
                                    ' exist. A non-numeric field leaves its stored value
                                    ' unchanged.
                                    If (GLB_CngMsrItmPara.Disabled) Then
                                        If Flds.Length >= 2 Then
                                            If IsNumeric(Flds(0)) Then GLB_CngMsrItmPara.Assort = CInt(Flds(0)) '「アサート」ラジオボタン保存
                                            If IsNumeric(Flds(1)) Then
                                                GLB_CngMsrItmPara.No = CInt(Flds(1)) '「アサートレベル」コンボボックス保存
                                            End If
                                        End If
                                    End If

                                Case "CHANGE ANALOG SIGNAL"
                                    ' Records with an empty seventh field (index 6) are skipped. A
                                    ' record with fewer than seven fields raises an error, and the
                                    ' Err.Number check after this Select ends the inner loop.
                                    If Flds(6).Length <> 0 Then GetDefMsrItm(GLB_CngMsrItm, Flds, GLB_CngMsrItmCount, GrpMsrItmSyurui.AnalogSignal)

                                Case "ANALOG SIGNAL", "[ANALOG SIGNAL]"
                                    If Flds(6).Length <> 0 Then GetDefMsrItm(GLB_DefMsrItm, Flds, GLB_DefMsrItmCount, GrpMsrItmSyurui.AnalogSignal)

                                Case "DIGITAL SIGNAL PACKAGE", "[DIGITAL SIGNAL PACKAGE]"
                                    If Flds(6).Length <> 0 Then GetDefMsrItm(GLB_DefMsrItm, Flds, GLB_DefMsrItmCount, GrpMsrItmSyurui.DigitalSignalPackage)

                                Case "DIGITAL SIGNAL", "[DIGITAL SIGNAL]"
                                    If Flds(6).Length <> 0 Then GetDefMsrItm(GLB_DefMsrItm, Flds, GLB_DefMsrItmCount, GrpMsrItmSyurui.DigitalSignal)

                                Case "COMBO_SETTING_0", "COMBO_SETTING_1", "COMBO_SETTING_2", "COMBO_SETTING_3", "COMBO_SETTING_4", "COMBO_SETTING_5", "COMBO_SETTING_6"
                                    ' The table index is the last character of the section name;
                                    ' for example, COMBO_SETTING_3 gives Typ 3.
                                    Dim Typ As Integer = CInt(Strings.Right(dataline, 1))
                                    GetHAKEICOMBO(Typ, Flds)

                                ' Only BUTTON_SETTING_0 is matched, so button records always use
                                ' Typ 0.
                                Case "BUTTON_SETTING_0"
                                    Dim Typ As Integer = CInt(Strings.Right(dataline, 1))
                                    GetHAKEIBUTTON(Typ, Flds)

                                Case "WAVE INITIALIZE"
                                    GetHAKEIINIT(Flds)

                                Case Else
                                    ' Records in an unrecognised section are logged and not
                                    ' stored.
                                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Error").ToString & dataline, 1)

                            End Select

                            If Err.Number <> 0 Then Exit Do
                    End Select
                Loop
                ' For XLS the section name is cleared after every inner loop, so Loop Until never
                ' sees the end marker. The loop ends only when GetDataDiscernment returns "CSV
                ' END" at the check above.
                If GetCode = ExcelFileType.Xls Then
                    dataline = ""
                End If
            Loop Until dataline = s_end

            ' The reader is closed on both the success and error paths that get past the open.
            fil.Close()
            fil.Dispose()
            Cursor.Current = System.Windows.Forms.Cursors.Default 'カーソルをデフォルトに戻す
            If Err.Number <> 0 Then
                ' With EndByError set, two message boxes show the file, the section and the last
                ' record, and then End stops the whole application. Otherwise the error is cleared
                ' and False is returned.
                If EndByError = True Then
                    MsgBox(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                    MsgBox(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName & GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & dataline & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString & sCrntPoint, , GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                    End
                End If

                Err.Clear()
            Else
                mRet = True
            End If

        End If

        FIL_CSVLoadNameGrpMsrItm_EN = mRet
    End Function
    ''' <summary>
    ''' Field 1, converted by XLSFIL_GetVal, gives both the second table index and the stored Data.
    ''' Field 0 becomes Name and field 2 becomes Cmnt. For example, with Typ 2 the entry written is
    ''' GLB_HakeiCmb(2, value of field 1).
    ''' </summary>
    Private Sub GetHAKEICOMBO(ByRef Typ As Integer, ByRef GetItem() As String)
        Dim i As Integer = XLSFIL_GetVal(GetItem(1))
        GLB_HakeiCmb(Typ, i).Name = XLSFIL_GetStr(GetItem(0).ToString())
        GLB_HakeiCmb(Typ, i).Data = i
        GLB_HakeiCmb(Typ, i).Cmnt = XLSFIL_GetStr(GetItem(2).ToString())
    End Sub
    ''' <summary>
    ''' Same field layout as GetHAKEICOMBO, but the values go into GLB_HakeiButton.
    ''' </summary>
    Private Sub GetHAKEIBUTTON(ByRef Typ As Integer, ByRef GetItem() As String)
        Dim i As Integer = XLSFIL_GetVal(GetItem(1))
        GLB_HakeiButton(Typ, i).Name = XLSFIL_GetStr(GetItem(0).ToString())
        GLB_HakeiButton(Typ, i).Data = i
        GLB_HakeiButton(Typ, i).Cmnt = XLSFIL_GetStr(GetItem(2).ToString())
    End Sub


    Private Sub GetHAKEIINIT(ByRef GetItem() As String)

        ' Field 1 selects which global receives field 2. Only selectors 0 to 4 are handled and any
        ' other value is ignored. Selector 0 is stored as Double; the rest are converted with
        ' CInt.
        Select Case CInt(XLSFIL_GetVal(GetItem(1)))
            Case 0 '非同期データ本数
                GLB_SampleCyclDef = CDbl(XLSFIL_GetVal(GetItem(2)))
            Case 1 '平滑化
                GLB_Smoothing = CInt(XLSFIL_GetVal(GetItem(2)))
            Case 2 '信号最大ビット
                GLB_SigMaxBit = CInt(XLSFIL_GetVal(GetItem(2)))
            Case 3 '信号最大チャネル
                GLB_SigMaxCh = CInt(XLSFIL_GetVal(GetItem(2)))
            Case 4 '非同期点数
                GLB_SampleLimitDef = CInt(XLSFIL_GetVal(GetItem(2)))
        End Select

    End Sub

#End Region

#Region "CSV DATAの読込(周波数パラメータ解析CSV　読込み)"
    '    '''=========================================================================
    '    ''' <summary>「CSV」読込み必要名チェック
    '    ''' </summary>
    '    ''' <param name="FName">(INP)ＣＳＶファイル名</param>
    '    ''' <returns>True:正常　False:異常</returns>
    '    ''' <remarks>
    '    '''          'Error File, Excel やＣＳＶ以外のフォーマットの場合
    '    ''' </remarks>
    '    '''=========================================================================
    Public Function FIL_CSVLoadFrequencySetting(ByRef FName As String, ByRef Smoothing As Integer) As Boolean

        ' Stays False unless the header matches and the read loop reaches an end marker without an
        ' exception.
        Dim retcode As Boolean = False
        Dim sr As StreamReaderEx = Nothing
        Dim rowArray As String()
        Try

            If (My.Computer.FileSystem.FileExists(FName) = False) Then
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") + FName, 4)
                Exit Try
            End If

            sr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(GLB15.rm.GetString("EncordName")))
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor  'プロセス実行中はカーソル（砂時計）

            ' 先頭読込み
            rowArray = Get_Csv_Parsing(sr)
            ' The first non-comment line must start with this header. An empty file yields "CSV
            ' END" here and returns False.
            If rowArray(0) <> "Frequency setting" Then
                Exit Try
            End If

            ' Ends only because Get_Csv_Parsing returns an end marker at end of file or on a read
            ' error. Rows other than FREQ SMOOTHING are ignored, and if the row repeats, the last
            ' one wins.
            Do
                rowArray = Get_Csv_Parsing(sr)
                Select Case rowArray(0)
                    Case "CSV END", "END"
                        Exit Do
                    Case "FREQ SMOOTHING"
                        CSV_Read_FrqSmoothing(rowArray, Smoothing)
                End Select
            Loop

            retcode = True
        Catch ex As Exception
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") + FName, 4)
        Finally
            ' Runs on every exit, including the missing-file path where sr is still Nothing, so
            ' the cursor is always restored.
            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default 'カーソルをデフォルトに戻す
        End Try

        Return (retcode)

    End Function


    '    '''=========================================================================
    '    ''' <summary>「CSV」コメント行を排除して読込み
    '    ''' </summary>
    '    ''' <param name="sr">(INP)ＣＳＶファイル名</param>
    '    ''' <returns>行データ配列（Bykte）</returns>
    '    ''' <remarks></remarks>
    '    '''=========================================================================
    Private Function Get_Csv_Parsing(ByRef sr As StreamReaderEx) As String()
        ' Returns the fields of the next non-comment line. An end marker line comes back as a
        ' single trimmed element, and end of file or any exception yields {"CSV END"}. Split does
        ' not honour quotes.
        Dim ary As String()
        Try
            If sr.getEof = True Then
                ary = New String() {"CSV END"}
                Exit Try
            End If
READ:
            Dim line As String
            line = sr.LineInput()
            ary = Split(line, ",")
            ' Only the trimmed first field is tested, so " # note" counts as a comment; the other
            ' fields stay untrimmed.
            line = Trim(ary(0))
            'コメント行の場合、次の行を読み込む
            If line.StartsWith("#", StringComparison.Ordinal) Then
                If sr.getEof = True Then
                    ary = New String() {"CSV END"}
                    Exit Try
                End If
                GoTo READ
            End If
            '最終行に達した場合、ファイルの終わりとみなす
            If (line = "CSV END") OrElse (line = "END") Then
                ary = New String() {line}
                Exit Try
            End If

        Catch ex As Exception
            ary = New String() {"CSV END"}
        End Try

        Return (ary)

    End Function


    '    '''=========================================================================
    '    ''' <summary>CSV読込み設定値読込 =1
    '    ''' </summary>
    '    ''' <param name="GetItem">(INP)行データ</param>
    '    ''' <remarks>
    '    ''' </remarks>
    '    '''=========================================================================
    Private Sub CSV_Read_FrqSmoothing(ByRef GetItem() As String, ByRef Smoothing As Integer)
        Dim i As Integer
        i = 0
        ' Only index 1 is read, and the loop stops at index 2. A row with just the identifier
        ' leaves Smoothing unchanged. A non-integer value throws, and the caller's Catch then
        ' returns False.
        For i = 0 To GetItem.Length - 1
            Select Case i
                Case 0 ' Data識別子
                    '今は無し
                Case 1 ' 平滑化
                    Smoothing = Convert.ToInt32(Trim(GetItem(i)))
                Case Else
                    Exit Sub
            End Select
        Next

    End Sub

    '    '''=========================================================================
    '    ''' <summary>エンコーダーデータ読込み
    '    ''' </summary>
    '    ''' <param name="FName">(I)ファイル名</param>
    '    ''' <returns>True:正常　False:異常</returns>
    '    ''' <remarks>
    '    '''          'Error File, Excel やＣＳＶ以外のフォーマットの場合
    '    ''' 
    '    ''' </remarks>
    '    '''=========================================================================
    Public Function FIL_LoadEncoder(ByRef FName As String) As Boolean

        ' Delegates to LoadGetEncoder.
        FIL_LoadEncoder = LoadGetEncoder(FName)
    End Function

    '''=========================================================================
    ''' <summary>エンコーダーデータ読込み</summary>
    ''' <param name="FName">(INP)ファイル名称</param>
    ''' <returns>True:正常　False:異常</returns>
    '''=========================================================================
    Private Function LoadGetEncoder(ByRef FName As String) As Boolean
        Dim sCrntPoint As String = ""

        Dim mRet As Boolean
        mRet = False
        Try

            '日本語版ファイル読込み
            sCrntPoint = "ini\def\" & FName
            ' Both loads resolve the same ini\def path through UTY_AppFullPath.
            sCrntPoint = UTY_AppFullPath(sCrntPoint)
            If FIL_CSVLoadNameEncoder(sCrntPoint, True, True) Then
                mRet = True
            End If

            '英語版ファイル読込み
            If GLB15.rm.GetString("EncordName").ToString <> "UTF-16" Then
                ' The English load is skipped when the "EncordName" resource is "UTF-16". While it
                ' runs the UI culture is en-US, and it is restored afterwards.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                sCrntPoint = "ini\def\" & FName
                sCrntPoint = UTY_AppFullPath(sCrntPoint)
                If FIL_CSVLoadNameEncoder_EN(sCrntPoint, True) Then
                    mRet = True
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            End If

        Catch ex As Exception
            ' Restores the culture here too, so an exception in either load does not leave en-US
            ' active.
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            MsgBox(ex.ToString)
        End Try

        ' True if either load succeeded.
        LoadGetEncoder = mRet

    End Function
#End Region

End Module
End Namespace

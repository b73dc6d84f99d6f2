' Loads two kinds of tuning files into global tables. CSV_GetSafetyInfoData walks the groups of a
' sheet read through XlsFieldParser and passes each data row to LoadGetSafetyInfo, which appends
' rows to GLB_SafetyUnitInfo and GLB_SafetyExplanation. LoadFunction_Sub picks a .fit5 file, runs
' FIL_CSVLoadFitGain2, and then checks the filled GLB_Load_FG_* tables to decide success.
' FIL_CSVLoadFitGain2 parses the file as comma-separated text. Section header rows set the current
' section name, and each later data row goes to GetFGData under that name. Both loaders clear
' their global tables before reading, so a failed load leaves them empty or partly filled.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Linq

Namespace Project1
Partial Module CsvFil
#Region "ReadCSVFile"
    '****************************************************************************
    '   機能説明： CSV SafetyInfo ファイルからSafety調整データをロードする
    '   戻り値　：　 True = ロード終了
    '　パラメータ：FName　：ファイル名
    '****************************************************************************
    Public Function CSV_GetSafetyInfoData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim Pos As Integer
        Dim CSV_END_Name As String = "CSV END"             '終端の条件
        Dim END_Name As String = "END"                     '終端の条件
        ' Declared as Object so that, with Option Strict Off, the XlsFieldParser members below
        ' (XLSOpen, GetSheetNemeList, GetDataDiscernment, ReadFields) are called late-bound.
        Dim CSV_fld As Object = Nothing      'dynamic
        CSV_GetSafetyInfoData = False

        Try
            Err.Clear()
            'ファイルが無い
            If My.Computer.FileSystem.FileExists(FName) = False Then
                ' A missing file is passed to GLB_ReGetDefFilePath; only a False result from it
                ' aborts the load, and that case is logged.
                If GLB_ReGetDefFilePath(FName) = False Then
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
            End If
            CSV_fld = New XlsFieldParser                        'CVSファイルの読み込み

            If CSV_fld.XLSOpen(FName) = False Then Exit Function    '1フィ−ルドづつのデータ取り出し用
            With CSV_fld
                If .GetSheetNemeList = False Then Exit Function ' エクセルシートチェック

                ' Err is cleared at the start of the Try, so a non-zero number here can only come
                ' from the open and sheet-list steps above.
                If Err.Number Then
                    '失敗
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                Else
                    '成功
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    Dim LⅯ As String
                    Dim FnP As String
                    'まずデータの項目判定
                    LⅯ = "Safety Unit Info"                '最初のデータ-楽勝
                    If Err.Number Then Exit Function

                    If LⅯ <> "Safety Unit Info" Then Exit Function
                    ' Each table is reset to one initialized element with its count at -1, so the
                    ' first appended row lands at index 0 and the count always equals the last
                    ' used index.
                    ReDim GLB_SafetyUnitInfo(0)
                    GLB_SafetyUnitInfo(0).Initialize()
                    GLB_SafetyUnitInfoCount = -1
                    ReDim GLB_SafetyExplanation(0)
                    GLB_SafetyExplanation(0).Initialize()
                    GLB_SafetyExplanationCount = -1
                    FnP = ""
                    ' FnP carries the state between the two loops: "F" means a group header row
                    ' was met inside a group, "E" means END, "CE" means CSV END, and "" means ask
                    ' the parser for the next group name.
                    Do While FnP <> "CE"
                        ' When the previous inner loop stopped on a group header row, LⅯ already
                        ' holds that header, so the parser is not asked again for a group name.
                        If FnP <> "F" Then
                            'CSVファイル区間判定ループ
                            LⅯ = .GetDataDiscernment
                            If Err.Number Then Exit Do
                            If LⅯ = CSV_END_Name Then Exit Do
                        End If
                        Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & LⅯ, 1)
                        ' FnP is cleared before the inner loop, so a leftover "F" cannot end the
                        ' new group at once.
                        FnP = ""
                        Do                                                             'データグループ読み込みループ
                            'エクセルの1行づつ読み込み
                            Dim GetItem() As String = .ReadFields
                            ' The checks use exact, untrimmed matches on the first field, so a row
                            ' holding " END" is treated as data.
                            If GetItem(0) = END_Name Then FnP = "E"         'データグループの終了

                            If GetItem(0) = CSV_END_Name Then   'エクセルファイルの終了
                                FnP = "CE"         'データグループの終了
                            End If
                            ' A row naming the other group ends the current group without being
                            ' stored. That name becomes the p_Type used for the rows that follow.
                            If GetItem(0) = "SAFETY UNIT INFO" Then   '次のデータグループ
                                FnP = "F"         'データグループの終了
                            End If
                            If GetItem(0) = "SAFETY ERROR EXPLANATION" Then   '次のデータグループ
                                FnP = "F"         'データグループの終了
                            End If
                            If FnP = "F" Then
                                LⅯ = GetItem(0)
                                Exit Do
                            ElseIf FnP = "E" OrElse FnP = "CE" Then  'データグループの終了
                                Exit Do
                            End If
                            ' Only rows that reach this call are stored. Pos gets the field count
                            ' of the row, or 0 if storing it raised an exception.
                            Call LoadGetSafetyInfo(GetItem, Pos, LⅯ)
                            If Err.Number Then Exit Do
                        Loop
                        ' CSV END inside a group is reset to "", so the outer loop runs again and
                        ' the parser's next group name decides whether reading stops.
                        If FnP = "CE" Then FnP = ""
                    Loop
                    ' Reached whenever the group loops finish, including exits taken on a non-zero
                    ' Err.Number inside them.
                    CSV_GetSafetyInfoData = True
                End If
            End With
CSV_GetSafetyInfoData_end:
        Catch ex As Exception
            CSV_GetSafetyInfoData = False
        Finally
            ' The parser is closed and disposed only if it was created, which covers early exits
            ' and exceptions alike.
            If IsNothing(CSV_fld) Then
            Else
                CSV_fld.Close()
                CSV_fld.Dispose()
            End If
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Function
    ''' <summary>
    ''' Stores one row under the group named by p_Type and reports the row's field count through i.
    ''' The count is 0 for an empty row or an exception. When Write is False, nothing is stored but
    ''' the field count is still reported.
    ''' </summary>
    Private Sub LoadGetSafetyInfo(ByRef GetItem() As String, ByRef i As Integer, p_Type As String, Optional ByRef Write As Boolean = True)
        Dim idx As Integer
        Dim b As Integer = 0
        Try
            ' An empty row leaves through Finally with b still 0, so i becomes 0.
            If GetItem.Length <= 0 Then
                Exit Sub
            End If
            '****     データ編集

            'セパレータ数
            Dim MAX_P As Integer = GetItem.Length
            If Write = True Then

                Select Case p_Type
                    Case "SAFETY UNIT INFO"
                        ' Every Safety Unit Info row appends an entry, even a blank one. Columns
                        ' past index 3 are ignored.
                        GLB_SafetyUnitInfoCount += 1
                        ReDim Preserve GLB_SafetyUnitInfo(GLB_SafetyUnitInfoCount)
                        GLB_SafetyUnitInfo(GLB_SafetyUnitInfoCount).Initialize()
                        For idx = 0 To MAX_P - 1
                            Select Case idx
                                Case 0
                                    GLB_SafetyUnitInfo(GLB_SafetyUnitInfoCount).Name = Trim(GetItem(idx))
                                Case 1
                                    ' A non-numeric size or scale keeps the value from Initialize.
                                    ' For example, the row {"Speed","2.5","INT","0.1"} gives Size
                                    ' 2 (CInt rounds), Format "INT", Scale 0.1, and i = 4.
                                    If IsNumeric(GetItem(idx)) Then
                                        GLB_SafetyUnitInfo(GLB_SafetyUnitInfoCount).Size = CInt(GetItem(idx))
                                    End If
                                Case 2
                                    GLB_SafetyUnitInfo(GLB_SafetyUnitInfoCount).Format = Trim(GetItem(idx))
                                Case 3
                                    If IsNumeric(GetItem(idx)) Then
                                        GLB_SafetyUnitInfo(GLB_SafetyUnitInfoCount).Scale = CDbl(GetItem(idx))
                                    End If
                            End Select
                        Next
                    Case "SAFETY ERROR EXPLANATION"
                        ' A non-blank code starts a new explanation entry. A blank code marks a
                        ' continuation row that adds text to the last entry.
                        If Trim(GetItem(0)) <> "" Then
                            GLB_SafetyExplanationCount += 1
                            ReDim Preserve GLB_SafetyExplanation(GLB_SafetyExplanationCount)
                            GLB_SafetyExplanation(GLB_SafetyExplanationCount).Initialize()
                            For idx = 0 To MAX_P - 1
                                Select Case idx
                                    Case 0
                                        GLB_SafetyExplanation(GLB_SafetyExplanationCount).Code = Trim(GetItem(idx))
                                    Case 1
                                        GLB_SafetyExplanation(GLB_SafetyExplanationCount).Message = Trim(GetItem(idx))
                                    Case 2
                                        GLB_SafetyExplanation(GLB_SafetyExplanationCount).Casus = Trim(GetItem(idx))
                                    Case 3
                                        GLB_SafetyExplanation(GLB_SafetyExplanationCount).Remedy = Trim(GetItem(idx))
                                End Select
                            Next
                        Else
                            ' When column 2 is "Joint", "Joint" and column 3 are appended with no
                            ' line break. Any other non-blank text is appended after vbCrLf. A
                            ' continuation row before any entry, or one with fewer than four
                            ' fields, throws an exception that is caught, so i becomes 0. Casus
                            ' may already have been extended before the Remedy index fails.
                            If Trim(GetItem(2)) = "Joint" Then
                                GLB_SafetyExplanation(GLB_SafetyExplanationCount).Casus &= Trim(GetItem(2))
                                GLB_SafetyExplanation(GLB_SafetyExplanationCount).Remedy &= Trim(GetItem(3))
                            Else
                                If Trim(GetItem(2)) <> "" Then
                                    GLB_SafetyExplanation(GLB_SafetyExplanationCount).Casus &= vbCrLf & Trim(GetItem(2))
                                End If
                                If Trim(GetItem(3)) <> "" Then
                                    GLB_SafetyExplanation(GLB_SafetyExplanationCount).Remedy &= vbCrLf & Trim(GetItem(3))
                                End If
                            End If

                        End If
                End Select
            End If
CSV_GetMasterGain_end:
            b = MAX_P
        Catch ex As Exception
            b = 0
        Finally
            ' Runs on every path, so the caller's counter always receives the field count or 0.
            i = b
        End Try
    End Sub

#End Region
#Region "ReadCSVFile"
    '****************************************************************************
    '   機能説明： CSV FitGain2 ファイルからFit Gain調整データをロードする
    '   戻り値　：　 True = ロード終了
    '　パラメータ：FName　：ファイル名
    '****************************************************************************
    Public Function LoadFunction_Sub(Optional f_name As String = "") As Boolean
        Try
            Dim FName As String = f_name
            Dim FileHeader As String = ""
            ' ComResume is cleared first, so a True seen after file selection was set during this
            ' call.
            ComResume = False
            '通信が切れていたらメッセージを表示する
            If FName = "" Then
                ' With no name given, the user picks a file. An empty result (the dialog
                ' cancelled) returns False with no message.
                FName = FIL_SelectFile("fit", "read", F_FILTER_FIT)
            End If
            If FName = "" Then
                Exit Function
            End If
            If ComResume = True Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Function
            End If

            ' Only a ".fit5" extension is accepted, and the check is an exact string comparison.
            If Path.GetExtension(FName) <> ".fit5" Then
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), , rm.GetString("ReadError"))
                Exit Function
            End If
            'データ読み込み
            Dim Load_Err As Boolean = FIL_CSVLoadFitGain2(FName, FileHeader)
            ' The loader can return True without filling anything, for example when the first
            ' header is not FitGain2Data. Treating an IniRig of -1 or any empty required table as
            ' a failure catches those cases.
            If GLB_Load_FG_COND.IniRig = -1 Or GLB_Load_FG_SAVEPARA.Count = 0 Or GLB_Load_FG_DATA.Count = 0 Or GLB_Load_FG_DATARIG.Count = 0 Or GLB_Load_FG_DATARES.Count = 0 Then
                Load_Err = False
            End If
            '失敗
            If Load_Err = False Then
                ' FileHeader holds the first header read from the file, so "FitGainData"
                ' identifies the earlier format and gets its own message.
                If FileHeader = "FitGainData" Then
                    MsgBox(rm.GetString("FormatIsOld").ToString(), , rm.GetString("ReadError"))
                Else
                    MsgBox(rm.GetString("ReadingFailed").ToString(), , rm.GetString("ReadError"))
                End If
            End If
            ' Exceptions are logged and fall through to return False without a message box.
            Return Load_Err
        Catch ex As Exception
            Call FrmLog.log(ex.ToString(), 4)
        End Try
        ' Reached only after an exception, which has been logged above.
        Return False
    End Function
    '****************************************************************************
    '   機能説明： CSV FitGainファイルからFit Gain用調整データをロードする
    '   戻り値　：　 True = ロード終了
    '　パラメータ：FName　：ファイル名
    '****************************************************************************
    Public Function FIL_CSVLoadFitGain2(ByRef FName As String, ByRef FileHeader As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' All result tables are cleared before the file check, so a missing or unreadable file
        ' leaves them empty. LoadFunction_Sub relies on that.
        GLB_Load_FG_SelectAccel.Clear()
        GLB_Load_FG_COND.Initialize()
        GLB_Load_FG_SAVEPARA.Clear()
        GLB_Load_FG_DATA.Clear()
        GLB_Load_FG_DATARIG.Clear()
        GLB_Load_FG_DATARES.Clear()
        GLB_Load_FG_EXTCOND.Clear()
        GLB_Load_FG_EXTDATA.Clear()
        FIL_CSVLoadFitGain2 = False
        Err.Clear()
        ' From here on, errors do not throw. Each step continues, and the Err.Number checks decide
        ' where the loops stop and whether the result is True.
        On Error Resume Next

        'ファイルが無い
        If My.Computer.FileSystem.FileExists(FName) = False Then
            If GLB_ReGetDefFilePath(FName) = False Then
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Return False
            End If
        End If

        Dim CSV_fld As FileIO.TextFieldParser      'CVSファイルの読み込み用
        ' By default the file is read as UTF-16. EncordChange switches to the encoding named in
        ' the resources.
        If EncordChange = True Then
            CSV_fld = New FileIO.TextFieldParser(FName, Encoding.GetEncoding(rm.GetString("EncordName").ToString()))   '1フィ−ルドづつのデータ取り出し用
        Else
            CSV_fld = New FileIO.TextFieldParser(FName, Encoding.GetEncoding("UTF-16"))

        End If

        With CSV_fld
            ' Fields may be quoted, so commas inside quotes stay inside one field.
            .HasFieldsEnclosedInQuotes = True
            .SetDelimiters(",")

            If Err.Number Then
                '失敗
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
            Else
                '成功
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
                Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString)
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                Dim LⅯ As String
                Dim LineHeader As String
                Dim Pos As Short
                Dim Points As Short
                Dim CSV_END_Name As String = "CSV END"             '終端の条件
                Const END_Name As String = "END"                   '終端の条件
                Dim Data_Name As String = ""

                Do
                    Dim LineText As String = ""
                    LineHeader = CSVFIL_GetDataDiscernment(CSV_fld, LineText, True) 'ファイルの読み込み
                    ' FileHeader is taken before comment lines are skipped. If the file starts
                    ' with a "#" line, that comment is what the caller sees.
                    FileHeader = LineHeader
                    If Err.Number Then Exit Do
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & LineHeader, 1)
                    ' Header lines whose trimmed text starts with "#" are skipped until a real
                    ' header appears.
                    Do While Left(Trim(LineHeader), 1) = "#" 'コメントは無視する #が 来るまで
                        LineHeader = CSVFIL_GetDataDiscernment(CSV_fld, LineText, True)
                    Loop
                    If LineHeader = CSV_END_Name Then Exit Do 'ファイル終端文字

                    ' A header other than FitGain2Data sets an error comment and stops reading.
                    ' Unless an error is pending, the function still returns True.
                    If LineHeader <> "FitGain2Data" Then
                        'パラメータエラー
                        GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile")
                        Exit Do
                    End If
                    Do
                        '「ファイル区間判定」
                        Dim GetItem() As String = Nothing              '行データバッファ
                        ' The first field of each row is either a keyword handled below or, for
                        ' data rows, a value passed on with the current section name.
                        CSVFIL_GetMasterCmd(CSV_fld, GetItem)
                        LⅯ = GetItem(0)
                        Select Case LⅯ
                            Case CSV_END_Name                               'ファイル終端文字
                                LineHeader = LⅯ
                                Exit Do
                            ' END closes the current section. Data rows that follow go to
                            ' GetFGData with an empty section name until another section header
                            ' appears.
                            Case END_Name
                                Data_Name = ""
                                If Err.Number Then Exit Do
                            Case "FITG COMMENT"
                                ' The file-information rows are stored immediately by their own
                                ' readers and do not change Data_Name.
                                Call GetFITGCOMMENT(GetItem, Pos, True)
                                If Err.Number Then Exit Do
                            Case "MODEL"
                                Call GetMODEL(GetItem, Pos, True)
                                If Err.Number Then Exit Do
                            Case "CPU VER"
                                Call GetCPUVER(GetItem, Pos, True)
                                If Err.Number Then Exit Do
                            Case "CPU VER EXT"
                                Call GetCPUVEREXT(GetItem, Pos, True)
                                If Err.Number Then Exit Do
                            Case "MOTOR MODEL"
                                Call GetMOTORMODEL(GetItem, Pos, True)
                                If Err.Number Then Exit Do

                            ' Each section header only records its name. The rows beneath it are
                            ' read in Case Else.
                            Case "FITGAIN COND"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN SAVE PARAMETER"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN DATA"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN DATA RIGIDITY"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN DATA RIGIDITY SUB"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN DATA FRICTION"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN EST FRIC"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN DATA RESPONSE"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN DATA CHECK"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do

                            Case "FITGAIN EXTCOND"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do
                            Case "FITGAIN EXTDATA"
                                Data_Name = LⅯ
                                If Err.Number Then Exit Do

                            ' A row with an empty first field counts as a broken file. Setting
                            ' LineHeader to CSV END makes the outer Loop While end as well.
                            Case ""         'エラー
                                LineHeader = CSV_END_Name
                                GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString()
                                Exit Do
                            Case Else
                                'プログレス表示
                                Points += 1
                                If Points > 30 Then
                                    Points = 0
                                    Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString() & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString() & LineHeader)
                                    Call GLB_SelretiaDoEvents()
                                End If
                                ' If GetFGData reports False, only this inner loop ends.
                                ' LineHeader is still not CSV END, so the outer loop reads the
                                ' next line as a new file header.
                                If Err.Number Then Exit Do

                                'ファイル内各項目読み込みルーチン
                                If GetFGData(Data_Name, GetItem, Pos) = False Then Exit Do
                        End Select
                    Loop
FIL_CSVLoadFitGain2_next:
                Loop While LineHeader <> CSV_END_Name

FIL_CSVLoadFitGain2_end:
                ' The parser is closed on every path that opened it successfully, before the error
                ' state is examined.
                .Close()
                .Dispose()
                System.Windows.Forms.Cursor.Current = Cursors.Default
                If (Err.Number) Then
                    ' With EndByError set, any pending error shows two messages and then End stops
                    ' the whole application.
                    If EndByError = True Then
                        MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                        MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString + LineHeader + rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString + ".fit5", , rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                        End
                    End If
                    ' Otherwise the error is cleared and the function returns False, so Err does
                    ' not carry over to later Err.Number checks.
                    Err.Clear()
                Else
                    ' True only when no error is pending at the end. Whether the tables actually
                    ' hold data is checked by the caller.
                    FIL_CSVLoadFitGain2 = True
                End If
            End If
        End With
    End Function
#End Region
End Module
End Namespace

' Turns rows read from motor setup and gain parameter files into the module's global tables.
' CSV_GetGainData loads the gain file once, guarded by LoadF.FRTuning, through
' CSV_GetGainParamData. That function opens the file with an XlsFieldParser, resets the FFT tuning
' tables, reads group by group, and hands each data row to GetData along with the current section
' name. GetData and LoadGetMotorAutoSetup follow one pattern: they map field positions to struct
' members, keep numeric members only when IsNumeric passes, and report the number of fields
' consumed through the ByRef i, or 0 on failure. Both kinds of table grow with ReDim Preserve but
' keep their counters differently, as noted at each case.
Namespace Project1
Partial Module CsvFil

       ''' <summary>
       ''' Stores one row of a motor auto-setup file according to p_Type. With Write False nothing
       ''' is stored and only the field count is reported. On return i holds the row's field count,
       ''' or 0 if the row was empty, an exception was caught, or a linked series load failed. An
       ''' exit inside Try still passes through Finally, so i is always assigned. An unknown p_Type
       ''' stores nothing but still reports the count.
       ''' </summary>
       Private Sub LoadGetMotorAutoSetup(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim result As Integer = 0
        Dim siz As Integer = 0
        Dim No As Integer = 0
        Dim assort As Integer = 0


        Try
            If GetItem.Length <= 0 Then Exit Sub '全てデータが無い時は抜ける

            '必須項目の個数を取得----------------
            siz = GetItem.Length
            '------------------------------------

            If Write Then
                Select Case p_Type
                    Case "LinearSeriesName"
                        ' The counter is raised before the ReDim, so it is the last index. After
                        ' two series rows the array has indices 0 to 2, the entries fill 1 and 2,
                        ' and this code never writes index 0.
                        GLB_MotorSeries_Count += 1
                        ReDim Preserve GLB_MotorSeries(GLB_MotorSeries_Count)
                        GLB_MotorSeries(GLB_MotorSeries_Count).Initialize()
                        '必須項目の取得--------------------------
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    ' Non-numeric text leaves No at its Initialize value. A
                                    ' numeric string is converted implicitly on assignment, and a
                                    ' conversion that throws drops into the Catch with the new
                                    ' entry already appended.
                                    If IsNumeric(GetItem(j)) Then GLB_MotorSeries(GLB_MotorSeries_Count).No = GetItem(j)
                                Case 1
                                    GLB_MotorSeries(GLB_MotorSeries_Count).Series = GetItem(j)
                                ' Only the first two fields are read, and the Exit For also skips
                                ' the series check below for the third field onward.
                                Case Else
                                    Exit For
                            End Select
                            ' The check sits inside the loop, after each field is stored. A series
                            ' that is empty or equal to GLB_SeriesMei triggers no extra load.
                            If GLB_MotorSeries(GLB_MotorSeries_Count).Series <> "" AndAlso GLB_MotorSeries(GLB_MotorSeries_Count).Series <> GLB_SeriesMei Then
                                ' A failed load of that series' other parameters abandons the row
                                ' with i = 0, while the series entry already added stays in the
                                ' array.
                                If Not CSV_GetMotorAutoSetupOtherParamData(GLB_MotorSeries(GLB_MotorSeries_Count).Series, False) Then Exit Sub
                            End If
                        Next
                    Case "Parameters"
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    ' assort keeps 0 when field 0 is not numeric, and field 1
                                    ' pairs with whatever assort holds. Each row yields at most
                                    ' one MotorAutoPara: "3,12" adds (3, 12) and "3,x" adds
                                    ' nothing.
                                    If IsNumeric(GetItem(j)) Then assort = GetItem(j)
                                Case 1
                                    If IsNumeric(GetItem(j)) Then
                                        No = GetItem(j)
                                        GLB_MotorAutoSetupParameter.Add(New MotorAutoPara(assort, No))
                                    End If
                            End Select

                        Next
                    Case "Parameters3"
                        ' Same last-index counting as the series table: entries occupy 1 through
                        ' GLB_MotorRep_Count.
                        GLB_MotorRep_Count += 1
                        ReDim Preserve GLB_MotorRep(GLB_MotorRep_Count)
                        GLB_MotorRep(GLB_MotorRep_Count).Initialize()
                        ' Fields map by position to Assort, No, Name, IncreaseValue, DecimalPlaces
                        ' and Unit. There is no Exit For, so fields beyond the sixth are passed
                        ' over, and the text fields are stored as read.
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    If IsNumeric(GetItem(j)) Then GLB_MotorRep(GLB_MotorRep_Count).Assort = GetItem(j)
                                Case 1
                                    If IsNumeric(GetItem(j)) Then GLB_MotorRep(GLB_MotorRep_Count).No = GetItem(j)
                                Case 2
                                    GLB_MotorRep(GLB_MotorRep_Count).Name = GetItem(j)
                                Case 3
                                    If IsNumeric(GetItem(j)) Then GLB_MotorRep(GLB_MotorRep_Count).IncreaseValue = GetItem(j)
                                Case 4
                                    If IsNumeric(GetItem(j)) Then GLB_MotorRep(GLB_MotorRep_Count).DecimalPlaces = GetItem(j)
                                Case 5
                                    GLB_MotorRep(GLB_MotorRep_Count).Unit = GetItem(j)
                            End Select
                        Next
                End Select
            End If
            ' Reached only when no exception occurred and no series load failed.
            result = siz '正常に取得が出来た


        Catch ex As Exception
            result = 0
        Finally
            i = result
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the gain data is already loaded or loads now. LoadF.FRTuning is set only
    ''' after a successful load, so a failed attempt is tried again on the next call.
    ''' </summary>
    Public Function CSV_GetGainData(ByRef FName As String) As Boolean

        CSV_GetGainData = False

        If LoadF.FRTuning = False Then
            ' FName "X" becomes "ini\def\X.XLS", resolved under the application data folder.
            Dim strName As String = "ini\def\" & FName & ".XLS"
            Dim strPath As String = UTY_AppDataFullPath(strName).ToString

            If CSV_GetGainParamData(strPath) = False Then
                Exit Function
            Else
                LoadF.FRTuning = True
            End If
        End If

        CSV_GetGainData = True

    End Function

    ''' <summary>
    ''' Reads the gain file and rebuilds every FFT tuning table. Returns True once the reading loop
    ''' ends without an exception. Returns False on a missing file, a parser that fails to open or
    ''' list sheets, an error recorded before reading, or any exception. The field count GetData
    ''' writes into i is not used here.
    ''' </summary>
    Private Function CSV_GetGainParamData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim i As Integer
        Dim GetItem() As String

        Dim strType As String = m_GainFileIndex
        Dim CEndStr As String = "CSV END"
        Dim EndStr As String = "END"

        CSV_GetGainParamData = False

        Dim xls As Object = Nothing

        Try
            ' Err is cleared so the later Err.Number checks reflect only errors raised during this
            ' load.
            Err.Clear()
            'ファイルの存在を確認する
            If Not My.Computer.FileSystem.FileExists(FName) Then
                ' When the path does not exist, Glb0.GLB_ReGetDefFilePath gets a chance to resolve
                ' it. The load is abandoned with a log entry only if that call returns False.
                If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
            End If

            ' xls is typed Object, so XLSOpen, ReadFields and the other parser calls are late
            ' bound and resolved at run time.
            xls = New XlsFieldParser
            If xls.XLSOpen(FName) = False Then Exit Function 'False = Stop
            If xls.GetSheetNemeList = False Then Exit Function

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            Else
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            End If

            'ウェイト状態の設定
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If Err.Number <> 0 Then
                Exit Function
            End If

            'フィルター情報の格納用配列を0個で作成
            GLB_FftTuningInputParameter.Initialize()
            ' Each table is reset to one initialized element with its counter at 0, so a reload
            ' keeps no rows from an earlier file. Here the counter is the next free index. The
            ' first row fills index 0 and raises the count to 1, and the second row grows the
            ' array to index 1. After n rows the count is n and the array holds n elements. With
            ' no rows, the one blank element remains and the count stays 0.
            GLB_FftTuningInformationCount = 0
            ReDim GLB_FftTuningInformation(GLB_FftTuningInformationCount)
            GLB_FftTuningInformation(GLB_FftTuningInformationCount).Initialize()

            GLB_FftTuningInitializeCount = 0
            ReDim GLB_FftTuningInitialize(GLB_FftTuningInitializeCount)
            GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Initialize()

            GLB_FftTuningOutputParameterCount = 0
            ReDim GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount)
            GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Initialize()

            GLB_FftTuningAboidParameterCount = 0
            ReDim GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount)
            GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Initialize()

            ' p_GetType carries how the previous group ended. "F" means a section marker row
            ' already named the next section, so no group name is fetched. "E" or an empty value
            ' lets the next name come from GetDataDiscernment.
            Dim p_GetType As String = ""

            While True
                'タイプの取得(データに有るタイプかを確認し、無い場合はエラーまたは空白行として取得処理をしない)
                If p_GetType <> "F" AndAlso p_GetType <> "CE" Then
                    strType = xls.GetDataDiscernment()
                    If Err.Number <> 0 Then Exit While 'エラー時は取得終了
                    ' Apart from errors, this is the way out of the loop: a group name of "CSV
                    ' END" ends the file, and the function then returns True.
                    If strType = CEndStr Then Exit While

                End If

                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & strType, 1)

                p_GetType = ""
                Do 'カンマ区切りでデータを一行分取得する
                    ' A row with no fields makes GetItem(0) throw, which ends the whole load
                    ' through the Catch with False.
                    GetItem = xls.ReadFields()
                    If GetItem(0) = EndStr Then p_GetType = "E" '改行データを読み込んだ場合(次のデータはなし)

                    If GetItem(0) = CEndStr Then p_GetType = "CE"

                    '複数行に渡るデータに対応
                    If GetItem(0) = m_FftTuningInputParameter Then p_GetType = "F"
                    ' A first field equal to any of the five FFT section names starts a new
                    ' section within the same read. The marker row itself is never passed to
                    ' GetData.
                    If GetItem(0) = m_FftTuningInformation Then p_GetType = "F"
                    If GetItem(0) = m_FftTuningInitialize Then p_GetType = "F"
                    If GetItem(0) = m_FftTuningOutputParameter Then p_GetType = "F"
                    If GetItem(0) = m_FftTuningAboidParameter Then p_GetType = "F"

                    If p_GetType <> "" Then
                        If p_GetType = "F" Then
                            ' The marker becomes strType, so the rows that follow are routed to
                            ' that section's table in GetData.
                            strType = GetItem(0)
                            Exit Do
                        ElseIf p_GetType = "E" OrElse p_GetType = "CE" Then
                            Exit Do
                        End If
                    End If

                    ' Ordinary rows go to GetData under the current strType. A strType that
                    ' GetData does not match stores nothing.
                    Call GetData(GetItem, i, strType)
                    ' Reading of this group stops at the row where an error has been recorded in
                    ' the Err object.
                    If Err.Number <> 0 Then Exit Do 'エラー時は取得終了


                Loop

                ' Clearing "CE" makes the next pass fetch a new group name, the same as after
                ' "END". So "CSV END" in a row's first field ends only the current group, and the
                ' file ends only when GetDataDiscernment returns it.
                If p_GetType = "CE" Then p_GetType = ""
            End While

            CSV_GetGainParamData = True


        Catch ex As Exception
            CSV_GetGainParamData = False
        Finally
            ' The parser is closed and disposed on every path out of the Try, including the early
            ' Exit Function returns.
            If Not IsNothing(xls) Then
                xls.Close()
                xls.Dispose()
            End If
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Stores one row of the gain file section named by p_Type into the FFT tuning globals. It
    ''' keeps the same contract on i as LoadGetMotorAutoSetup: the row's field count on success, and
    ''' 0 when the row is empty or an exception is caught.
    ''' </summary>
    Private Sub GetData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim result As Integer = 0
        Dim siz As Integer = 0


        Try
            If GetItem.Length <= 0 Then Exit Sub '全てデータが無い時は抜ける

            '必須項目の個数を取得----------------
            siz = GetItem.Length
            '------------------------------------

            If Write Then
                Select Case p_Type
                    Case m_FftTuningInputParameter
                        ' The input parameter is a single record reinitialized for each row, so
                        ' when its section has several rows only the last one survives.
                        GLB_FftTuningInputParameter.Initialize()

                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    GLB_FftTuningInputParameter.Comment = Trim(GetItem(j))
                                Case 1
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningInputParameter.Bunrui = GetItem(j)
                                Case 2
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningInputParameter.No = GetItem(j)
                                Case 3
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningInputParameter.Scaling = GetItem(j)
                            End Select
                        Next
                    Case m_FftTuningInformation

                        ' ReDim Preserve at the current count adds the slot for this row. The
                        ' first row adds none and reuses the element made by CSV_GetGainParamData.
                        ' The count rises only after the fields are stored, so a row that throws
                        ' leaves its slot to be overwritten by the next row.
                        ReDim Preserve GLB_FftTuningInformation(GLB_FftTuningInformationCount)
                        GLB_FftTuningInformation(GLB_FftTuningInformationCount).Initialize()
                        '必須項目の取得--------------------------
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    GLB_FftTuningInformation(GLB_FftTuningInformationCount).Comment = Trim(GetItem(j))
                                Case 1
                                    GLB_FftTuningInformation(GLB_FftTuningInformationCount).Value = Trim(GetItem(j))
                                    ' Only Comment and Value are read, both trimmed, and any later
                                    ' fields are ignored.
                                    Exit For
                            End Select
                        Next
                        GLB_FftTuningInformationCount += 1
                    Case m_FftTuningInitialize

                        ReDim Preserve GLB_FftTuningInitialize(GLB_FftTuningInitializeCount)
                        GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Initialize()
                        '必須項目の取得--------------------------
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Comment = Trim(GetItem(j))
                                Case 1
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Bunrui = GetItem(j)
                                Case 2
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).No = GetItem(j)
                                Case 3
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Value = GetItem(j)
                                    ' Value is kept only when numeric, and reading stops at field
                                    ' 3, so extra fields are ignored.
                                    Exit For
                            End Select
                        Next
                        GLB_FftTuningInitializeCount += 1
                    Case m_FftTuningOutputParameter

                        ReDim Preserve GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount)
                        GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Initialize()
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Comment = Trim(GetItem(j))
                                Case 1
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Bunrui = GetItem(j)
                                Case 2
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).No = GetItem(j)
                                Case 3
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Scaling = GetItem(j)
                                    ' Output rows have the same layout as initialize rows, except
                                    ' that field 3 goes to Scaling.
                                    Exit For
                            End Select
                        Next
                        GLB_FftTuningOutputParameterCount += 1
                    Case m_FftTuningAboidParameter

                        ReDim Preserve GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount)
                        GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Initialize()
                        '必須項目の取得--------------------------
                        For j = 0 To siz - 1
                            Select Case j
                                Case 0
                                    ' This section has no Comment column: fields 0 to 3 are
                                    ' Assort, No, Value and Kind, each kept only when numeric.
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Assort = GetItem(j)
                                Case 1
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).No = GetItem(j)
                                Case 2
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Value = GetItem(j)
                                Case 3
                                    If IsNumeric(GetItem(j)) Then GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Kind = GetItem(j)
                                    Exit For
                            End Select
                        Next
                        GLB_FftTuningAboidParameterCount += 1
                End Select
            End If
            result = siz '正常に取得が出来た


        Catch ex As Exception
            result = 0
        Finally
            i = result
        End Try

    End Sub


    ''' <summary>
    ''' Explicit values fix Csv at 0 and Xls at 1, so the numeric codes do not shift if the members
    ''' are reordered.
    ''' </summary>
    Public Enum ExcelFileType
        Csv = 0
        Xls = 1
    End Enum
End Module
End Namespace

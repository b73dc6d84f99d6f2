' Loads monitor and block-editing definition data from files under the ini\def folder of the
' application data path into global tables held in Glb0, and records each completed load in a
' Glb0.LoadF flag so later calls skip data already present. The block editor and block monitor
' entry points chain three loaders (pin assignment, object list, block operation) and stop at the
' first failure. The sign and RTEX entry points open a spreadsheet file through XlsFieldParser,
' empty their global arrays, then walk the file group by group: a header row names the group, and
' each following row goes to a per-row loader until an END row, a CSV END row or the next header.
' Option Strict Off lets the parser be held as Object and called late-bound, and lets spreadsheet
' strings be assigned straight to numeric fields.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Resources
Imports System.Threading


Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' Makes sure the pin assignment, object list and block operation definitions are loaded, in
    ''' that order, and returns True only if every one that still needed loading succeeded. FName is
    ''' overwritten with each definition file name looked up. The block operation name is fetched
    ''' whether or not that file is already loaded, so a successful call leaves FName holding that
    ''' name, while a failed call leaves the name of the file that failed.
    ''' </summary>
    Public Function CSV_GetBlockEditorData(ByRef FName As String) As Boolean

        Dim RtnCodeBol As Boolean = False
        Dim wRet As Boolean
        Dim FilePath As String

        ' Do ... Loop While (0) runs the body once, because 0 converts to False. Each Exit Do is
        ' an early exit that skips the RtnCodeBol = True below, so the function returns False.
        Do
            ' Glb0.LoadF.Monitor は config ファイルの PinAssign の内容（ファイルタイトル）
            If Glb0.LoadF.Monitor = False Then
                FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.PinAssign, True)  'CMDEDITOR 2020.04.15 コメント解除
                FilePath = "ini\def\" & FName
                wRet = FIL_LoadPinAssign(UTY_AppDataFullPath(FilePath))
                If Not wRet Then Exit Do
                ' The flag is set only after a successful load, so a failure leaves Monitor False
                ' and the next call retries the file.
                Glb0.LoadF.Monitor = True
            End If

            ' Glb0.LoadF.ObjectMonitor は config ファイルの ObjectMonitor の内容（ファイルタイトル）
            If Glb0.LoadF.ObjectMonitor = False Then
                FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.ObjectMonitor, True)  'CMDEDITOR 2020.04.15 コメント解除
                FilePath = "ini\def\" & FName
                wRet = FIL_CSVLoadObjList(UTY_AppDataFullPath(FilePath))
                If Not wRet Then Exit Do
                Glb0.LoadF.ObjectMonitor = True
            End If

            FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.BlockOperation, True)
            If Not Glb0.LoadF.BlockOperation Then
                FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.BlockOperation, True)
                FilePath = "ini\def\" & FName
                wRet = CSV_GetBlockOperationFactorData(UTY_AppDataFullPath(FilePath))
                If Not wRet Then Exit Do
                Glb0.LoadF.BlockOperation = True
            End If

            ' Reached only when no loader failed. When all three flags are already True the call
            ' reads no files and still returns True.
            RtnCodeBol = True
        Loop While (0)

        Return (RtnCodeBol)

    End Function

    '---------------------------------------------------------------------------
    '機能：コマンド編集用ブロック入力のデータを取得
    '引数：
    '戻値：True
    '---------------------------------------------------------------------------
    Public Function CSV_GetBlockMonitorData(ByRef FName As String) As Boolean

        ' Performs exactly the same steps as CSV_GetBlockEditorData and uses the same LoadF flags.
        ' Whichever of the two runs first loads the files, and the other then only sets FName to
        ' the block operation file name.
        Dim RtnCodeBol As Boolean = False
        Dim wRet As Boolean
        Dim FilePath As String

        Do
            ' Glb0.LoadF.Monitor は config ファイルの PinAssign の内容（ファイルタイトル）
            If Glb0.LoadF.Monitor = False Then
                FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.PinAssign, True)  'CMDEDITOR 2020.04.15 コメント解除
                FilePath = "ini\def\" & FName
                wRet = FIL_LoadPinAssign(UTY_AppDataFullPath(FilePath))
                If Not wRet Then Exit Do
                Glb0.LoadF.Monitor = True
            End If

            ' Glb0.LoadF.ObjectMonitor は config ファイルの ObjectMonitor の内容（ファイルタイトル）
            If Glb0.LoadF.ObjectMonitor = False Then
                FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.ObjectMonitor, True)  'CMDEDITOR 2020.04.15 コメント解除
                FilePath = "ini\def\" & FName
                wRet = FIL_CSVLoadObjList(UTY_AppDataFullPath(FilePath))
                If Not wRet Then Exit Do
                Glb0.LoadF.ObjectMonitor = True
            End If

            FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.BlockOperation, True)
            If Not Glb0.LoadF.BlockOperation Then
                FName = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.BlockOperation, True)
                FilePath = "ini\def\" & FName
                wRet = CSV_GetBlockOperationFactorData(UTY_AppDataFullPath(FilePath))
                If Not wRet Then Exit Do
                Glb0.LoadF.BlockOperation = True
            End If

            RtnCodeBol = True
        Loop While (0)

        Return (RtnCodeBol)

    End Function

    '---------------------------------------------------------------------------
    '機能：CSVファイルから信号モニタデータを取込む
    '引数：FName = ファイル名
    '戻値：True=成功, False=失敗
    '---------------------------------------------------------------------------
    Public Function CSV_GetSignMonitorData(ByRef FName As String) As Boolean
        ' FName is a bare file name that is joined to ini\def\ under the application data path.
        ' Once Glb0.LoadF.SignMonitor is True, later calls return True without reading the file.
        ' After a failed load the flag stays False, so the next call tries again.
        Dim FilePath As String
        Dim RtnCodeBol As Boolean

        RtnCodeBol = False
        If Not Glb0.LoadF.SignMonitor Then                              'デフォルト
            FilePath = UTY_AppDataFullPath("ini\def\" & FName)
            If Not CSV_GetSignMonitorFactorData(FilePath) Then Return (RtnCodeBol)
            Glb0.LoadF.SignMonitor = True
        End If

        RtnCodeBol = True
        Return (RtnCodeBol)

    End Function

    '---------------------------------------------------------------------------
    '機能：CSVファイルから信号モニタデータを取込む
    '引数：FName        = ファイル名
    '      EncordChange = エンコーダ形変更有り=true, 無し=false
    '戻値：True=成功, False=失敗
    '---------------------------------------------------------------------------
    Private Function CSV_GetSignMonitorFactorData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' Reads the trouble-shooting data of the file at FName into Glb0's sign factor, sign
        ' condition and sign monitor arrays and returns True when the read loop ends without an
        ' exception. CSV END marks the end of all data and END marks the end of a group; both are
        ' matched against the first cell of each row.
        Dim cDataEnd As String = "CSV END"
        Dim cPrmEnd As String = "END" : Dim RtnCodeBol As Boolean
        ' Declared as Object so the parser's members are bound at run time. It starts as Nothing
        ' so the Finally block can tell whether a parser was created.
        Dim excelFixture As Object = Nothing
        Dim item() As String
        Dim state As String
        Dim DataSheet As String
        Dim AxisNo As Integer

        RtnCodeBol = False

        Try
            'ファイル存在チェック
            Err.Clear()

            'デフォルトパラメータファイルがなくても異常終了とする
            If My.Computer.FileSystem.FileExists(FName) = False Then
                ' When the path does not exist, GLB_ReGetDefFilePath gets a chance to resolve it.
                ' The missing file is logged and False returned only if that also fails.
                If Not Glb0.GLB_ReGetDefFilePath(FName) Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Return (RtnCodeBol)
                End If
            End If
            'EXCELオープン
            excelFixture = New XlsFieldParser
            If excelFixture.XLSOpen(FName) = False Then
                ' A Return inside the Try still runs the Finally block, which closes and disposes
                ' the parser created above.
                Return (RtnCodeBol)
            End If
            '表の存在確認
            If excelFixture.GetSheetNemeList = False Then
                Return (RtnCodeBol)
            End If

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Return (RtnCodeBol)
            End If
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            '-----------------------------------------------------------------------
            'データはあるか？
            DataSheet = "Trouble shooting Factor Data"
            If Err.Number <> 0 Then Return (RtnCodeBol)
            If DataSheet <> "Trouble shooting Factor Data" Then
                Return (RtnCodeBol)
            End If

            '編集用コメント以外をクリア
            ReDim Glb0.GLB_SignFacter(0)
            Glb0.GLB_SignFacter(0).Initialize()
            ' A count of -1 means the array is empty. The row loader increments the count before
            ' ReDim Preserve, so the first record lands at index 0 and replaces this placeholder.
            ' Entries from an earlier load are discarded here even if the read later fails.
            Glb0.GLB_SignFacterCount = -1
            ReDim Glb0.GLB_SignCondition(0)
            Glb0.GLB_SignCondition(0).Initialize()
            Glb0.GLB_SignConditionCount = -1
            ReDim Glb0.GLB_SignMonitor(0)
            Glb0.GLB_SignMonitor(0).Initialize()
            Glb0.GLB_SignMonitorCount = -1

            'データ読込み
            state = ""
            ' Outer loop over groups. state carries what ended the previous group. "F" means the
            ' inner loop has already read the next group's header into DataSheet, so that name is
            ' used instead of calling GetDataDiscernment. Otherwise GetDataDiscernment supplies
            ' the next group name, and CSV END stops reading.
            Do
                If state <> "F" Then
                    If state = "CE" Then Exit Do
                    'データの見極め（戻り値がグループ名）
                    DataSheet = excelFixture.GetDataDiscernment
                    If Err.Number <> 0 OrElse DataSheet = cDataEnd Then Exit Do
                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & DataSheet, 1)
                ' DataSheet is the group type passed to LoadGetSignMonitor, so it selects which
                ' array receives the rows of this group. state is cleared so the inner loop's
                ' checks start fresh.
                state = ""
                ' Reads rows until one ends the group. If ReadFields returns an array with no
                ' elements, item(0) throws and the Catch makes the function return False.
                Do
                    'データの取得
                    item = excelFixture.ReadFields

                    'グループの変わるデータかどうか確認
                    If item(0) = cPrmEnd Then state = "E"
                    If item(0) = cDataEnd Then state = "CE"

                    ' A header such as SIGN CONDITION met inside a group ends the current group
                    ' without an END row, and its name becomes DataSheet for the next outer pass.
                    If item(0) = "SIGN FACTER" Then state = "F"
                    If item(0) = "SIGN CONDITION" Then state = "F"
                    If item(0) = "SIGN MONITOR" Then state = "F"


                    If state = "F" Then
                        '-- ループやめる
                        DataSheet = item(0)
                        Exit Do
                    ElseIf state = "E" OrElse state = "CE" Then
                        ' END and CSV END rows are not passed to the row loader.
                        Exit Do
                    End If

                    'パラメータセット
                    LoadGetSignMonitor(item, AxisNo, DataSheet)
                    ' A non-zero Err.Number after storing a row ends the current group.
                    If Err.Number <> 0 Then Exit Do
                Loop
                'データ終了コード「ENDCE」かどうか確認
                If state = "CE" Then state = ""
            Loop

            ' Reached whenever the loops exit without an exception.
            RtnCodeBol = True

        Catch ex As Exception
            RtnCodeBol = False
        Finally
            ' Runs on every exit from the Try, including the early Returns, so once the parser
            ' exists it is always closed and released.
            If Not IsNothing(excelFixture) Then
                excelFixture.Close()
                excelFixture.Dispose()
            End If
        End Try

        ' Restores the normal cursor after the WaitCursor that was set once the file opened.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Return (RtnCodeBol)
    End Function


    '---------------------------------------------------------------------------
    '機能：信号モニターをロードする
    '引数：GetItem() = 取込属性
    '      i         = 取込み対象軸
    '戻値：無し
    '---------------------------------------------------------------------------
    Private Sub LoadGetSignMonitor(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String, Optional ByRef Write As Boolean = True)
        ' Stores one spreadsheet row in the global array chosen by p_Type, the current group name.
        ' It reports the row's column count through i, or 0 if the row was empty or an exception
        ' occurred. Nothing is stored when Write is False or p_Type matches none of the three
        ' groups. Columns beyond those mapped are ignored, and missing columns leave their fields
        ' at the Initialize defaults.
        Dim IsCount As Integer : Dim m_Cnt As Integer
        Dim j As Integer

        IsCount = 0
        Try
            ' An empty row exits through Finally, so i becomes 0. A row that is Nothing throws on
            ' Length and also ends with i = 0.
            If GetItem.Length <= 0 Then Exit Sub
            m_Cnt = GetItem.Length

            '-------------------------------------------------------------------------------
            '取り込み
            If Write = True Then
                Select Case p_Type
                    Case "SIGN FACTER"
                        ' Incrementing first makes the count equal the last valid index: -1
                        ' becomes 0 for the first row. ReDim Preserve then grows the array to that
                        ' size while keeping the earlier rows.
                        GLB_SignFacterCount += 1            '事象内容
                        ReDim Preserve GLB_SignFacter(GLB_SignFacterCount)
                        GLB_SignFacter(GLB_SignFacterCount).Initialize()
                        For j = 0 To m_Cnt - 1
                            Select Case j
                                ' Numeric columns are copied only when IsNumeric accepts the text,
                                ' using implicit conversion; a blank or text cell keeps the
                                ' Initialize default. Example: the row 12,Overheat,A,1,2,30,x,5
                                ' sets FuncNo 12, Warn 1, Assort1 2 and No1 30. It leaves Assort2
                                ' at its default and sets No2 to 5.
                                Case 0 : If IsNumeric(GetItem(j)) Then GLB_SignFacter(GLB_SignFacterCount).FuncNo = GetItem(j)
                                Case 1 : GLB_SignFacter(GLB_SignFacterCount).Name = GetItem(j)
                                Case 2 : GLB_SignFacter(GLB_SignFacterCount).Type = Trim(GetItem(j))
                                Case 3 : If IsNumeric(GetItem(j)) Then GLB_SignFacter(GLB_SignFacterCount).Warn = GetItem(j)
                                Case 4 : If IsNumeric(GetItem(j)) Then GLB_SignFacter(GLB_SignFacterCount).Assort1 = GetItem(j)
                                Case 5 : If IsNumeric(GetItem(j)) Then GLB_SignFacter(GLB_SignFacterCount).No1 = GetItem(j)
                                Case 6 : If IsNumeric(GetItem(j)) Then GLB_SignFacter(GLB_SignFacterCount).Assort2 = GetItem(j)
                                Case 7 : If IsNumeric(GetItem(j)) Then GLB_SignFacter(GLB_SignFacterCount).No2 = GetItem(j)
                            End Select
                        Next j
                    Case "SIGN CONDITION"
                        GLB_SignConditionCount += 1            '事象内容
                        ReDim Preserve GLB_SignCondition(GLB_SignConditionCount)
                        GLB_SignCondition(GLB_SignConditionCount).Initialize()
                        For j = 0 To m_Cnt - 1
                            Select Case j
                                Case 0 : GLB_SignCondition(GLB_SignConditionCount).Name = GetItem(j)
                                Case 1 : If IsNumeric(GetItem(j)) Then GLB_SignCondition(GLB_SignConditionCount).Assort = GetItem(j)
                                Case 2 : If IsNumeric(GetItem(j)) Then GLB_SignCondition(GLB_SignConditionCount).No = GetItem(j)
                            End Select
                        Next j
                    Case "SIGN MONITOR"
                        ' A row with a numeric first cell starts a new monitor entry. A row
                        ' without one continues the previous entry's message.
                        If IsNumeric(GetItem(0)) = True Then '最初の条件の時に +1する
                            GLB_SignMonitorCount += 1
                            ReDim Preserve GLB_SignMonitor(GLB_SignMonitorCount)
                            GLB_SignMonitor(GLB_SignMonitorCount).Initialize()
                            For j = 0 To m_Cnt - 1
                                Select Case j
                                    ' CInt rounds fractional text to the nearest integer, with
                                    ' halves going to the even value, so "2.5" gives Bit 2.
                                    Case 0 : GLB_SignMonitor(GLB_SignMonitorCount).Bit = CInt(GetItem(j))
                                    Case 1 : GLB_SignMonitor(GLB_SignMonitorCount).Name = GetItem(j)
                                    Case 2 : GLB_SignMonitor(GLB_SignMonitorCount).Type = GetItem(j)
                                    Case 3 : GLB_SignMonitor(GLB_SignMonitorCount).CmbItem0 = Trim(GetItem(j))
                                    Case 4 : GLB_SignMonitor(GLB_SignMonitorCount).CmbItem1 = Trim(GetItem(j))
                                    Case 5 : GLB_SignMonitor(GLB_SignMonitorCount).Message = Trim(GetItem(j))
                                End Select
                            Next j
                        Else
                            ' A continuation row that comes before any entry is dropped, because
                            ' the count is still -1. Otherwise column 5 is trimmed and appended
                            ' after a line feed. Example: a row 3,Ready,...,Check A followed by a
                            ' row with a blank first cell and Check B in column 5 gives the
                            ' message Check A, a line feed, then Check B. A continuation row with
                            ' fewer than six columns throws on GetItem(5) and reports 0.
                            If GLB_SignMonitorCount >= 0 Then
                                GLB_SignMonitor(GLB_SignMonitorCount).Message += vbLf & Trim(GetItem(5))
                            End If
                        End If
                End Select
            End If

            ' Set only after all columns were processed, so the Catch path reports 0 instead.
            IsCount = m_Cnt
        Catch ex As Exception
            IsCount = 0
        Finally
            i = IsCount
        End Try
    End Sub

    '---------------------------------------------------------------------------
    '機能：CSVファイルからrtexモニタデータを取込む
    '引数：FName = ファイル名
    '戻値：True=成功, False=失敗
    '---------------------------------------------------------------------------
    Public Function CSV_GetRtexMonitorData(ByRef FName As String) As Boolean
        ' Same pattern as CSV_GetSignMonitorData, guarded by Glb0.LoadF.RtexMonitor and reading
        ' the file through CSV_GetRtexMonitorFactorData.
        Dim FilePath As String
        Dim RtnCodeBol As Boolean

        RtnCodeBol = False
        If Not Glb0.LoadF.RtexMonitor Then                              'デフォルト
            FilePath = UTY_AppDataFullPath("ini\def\" & FName)
            If Not CSV_GetRtexMonitorFactorData(FilePath) Then Return (RtnCodeBol)
            Glb0.LoadF.RtexMonitor = True
        End If

        RtnCodeBol = True
        Return (RtnCodeBol)

    End Function

    '---------------------------------------------------------------------------
    '機能：CSVファイルからrtexモニタデータを取込む
    '引数：FName        = ファイル名
    '      EncordChange = エンコーダ形変更有り=true, 無し=false
    '戻値：True=成功, False=失敗
    '---------------------------------------------------------------------------
    Private Function CSV_GetRtexMonitorFactorData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' Reads the RTEX monitor file at FName with the same open, group-walking and cleanup steps
        ' as CSV_GetSignMonitorFactorData. It recognises thirteen group headers and hands every
        ' other row to LoadGetRtexMonitor with Write set to True.
        Dim cDataEnd As String = "CSV END"
        Dim cPrmEnd As String = "END" : Dim RtnCodeBol As Boolean
        Dim excelFixture As Object = Nothing
        Dim item() As String
        Dim state As String
        Dim DataSheet As String
        Dim AxisNo As Integer

        RtnCodeBol = False

        Try
            'ファイル存在チェック
            Err.Clear()

            'デフォルトパラメータファイルがなくても異常終了とする
            If My.Computer.FileSystem.FileExists(FName) = False Then
                If Not Glb0.GLB_ReGetDefFilePath(FName) Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Return (RtnCodeBol)
                End If
            End If
            'EXCELオープン
            excelFixture = New XlsFieldParser
            If excelFixture.XLSOpen(FName) = False Then
                Return (RtnCodeBol)
            End If
            '表の存在確認
            If excelFixture.GetSheetNemeList = False Then
                Return (RtnCodeBol)
            End If

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Return (RtnCodeBol)
            End If
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            '-----------------------------------------------------------------------
            'データはあるか？
            DataSheet = "RTEX Monitor Data"
            If Err.Number <> 0 Then Return (RtnCodeBol)
            If DataSheet <> "RTEX Monitor Data" Then
                Return (RtnCodeBol)
            End If

            ' Each of the thirteen tables is cut to one element and its count set to -1 before
            ' reading, so a reload replaces earlier data instead of appending to it.
            ReDim Glb0.GLB_RtexRateItem(0)
            Glb0.GLB_RtexRateItem(0).Initialize()
            Glb0.GLB_RtexRateItemCount = -1
            ReDim Glb0.GLB_RtexRateData(0)
            Glb0.GLB_RtexRateData(0).Initialize()
            Glb0.GLB_RtexRateDataCount = -1
            ReDim Glb0.GLB_RtexSettingItem(0)
            Glb0.GLB_RtexSettingItem(0).Initialize()
            Glb0.GLB_RtexSettingItemCount = -1
            ReDim Glb0.GLB_RtexSettingMsg(0)
            Glb0.GLB_RtexSettingMsg(0).Initialize()
            Glb0.GLB_RtexSettingMsgCount = -1
            ReDim Glb0.GLB_RtexSettingLimit(0)
            Glb0.GLB_RtexSettingLimit(0).Initialize()
            Glb0.GLB_RtexSettingLimitCount = -1
            ReDim Glb0.GLB_RtexLimitCond(0)
            Glb0.GLB_RtexLimitCond(0).Initialize()
            Glb0.GLB_RtexLimitCondCount = -1
            ReDim Glb0.GLB_RtexLimitLogic(0)
            Glb0.GLB_RtexLimitLogic(0).Initialize()
            Glb0.GLB_RtexLimitLogicCount = -1
            ReDim Glb0.GLB_RtexLimitMsg(0)
            Glb0.GLB_RtexLimitMsg(0).Initialize()
            Glb0.GLB_RtexLimitMsgCount = -1
            ReDim Glb0.GLB_RtexCyclicItem(0)
            Glb0.GLB_RtexCyclicItem(0).Initialize()
            Glb0.GLB_RtexCyclicItemCount = -1
            ReDim Glb0.GLB_RtexCyclicSet(0)
            Glb0.GLB_RtexCyclicSetCount = -1
            ReDim Glb0.GLB_RtexErrDef(0)
            Glb0.GLB_RtexErrDefCount = -1
            ReDim Glb0.GLB_TypeCodeItem(0)
            Glb0.GLB_TypeCodeItem(0).Initialize()
            Glb0.GLB_TypeCodeItemCount = -1
            ReDim Glb0.GLB_TypeCodeSelect(0)
            Glb0.GLB_TypeCodeSelect(0).Initialize()
            Glb0.GLB_TypeCodeSelectCount = -1

            'データ読込み
            state = ""
            ' The outer loop follows the same state rules as the sign reader. "F" reuses the
            ' header just read; otherwise GetDataDiscernment supplies the next group name, and CSV
            ' END ends reading.
            Do
                If state <> "F" Then
                    If state = "CE" Then Exit Do
                    'データの見極め（戻り値がグループ名）
                    DataSheet = excelFixture.GetDataDiscernment
                    If Err.Number <> 0 OrElse DataSheet = cDataEnd Then Exit Do
                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & DataSheet, 1)
                state = ""
                Do
                    'データの取得
                    item = excelFixture.ReadFields

                    'グループの変わるデータかどうか確認
                    If item(0) = cPrmEnd Then state = "E"
                    If item(0) = cDataEnd Then state = "CE"

                    ' Any of these first cells ends the current group without an END row. The
                    ' header becomes DataSheet, which LoadGetRtexMonitor receives as the group
                    ' type for the rows that follow.
                    If item(0) = "RTEX RATE ITEM" Then state = "F"
                    If item(0) = "RTEX RATE DATA" Then state = "F"
                    If item(0) = "RTEX SETTING ITEM" Then state = "F"
                    If item(0) = "RTEX SETTING MESSAGE" Then state = "F"
                    If item(0) = "RTEX SETTING LIMIT" Then state = "F"
                    If item(0) = "LIMIT CONDITION ITEM" Then state = "F"
                    If item(0) = "LIMIT LOGIC ITEM" Then state = "F"
                    If item(0) = "LIMIT MESSAGE" Then state = "F"
                    If item(0) = "RTEX CYCLIC ITEM" Then state = "F"
                    If item(0) = "RTEX MONITOR CYCLE" Then state = "F"
                    If item(0) = "RTEX ERROR DEFINITION" Then state = "F"
                    If item(0) = "TYPE CODE ITEM" Then state = "F"
                    If item(0) = "TYPE CODE SELECT" Then state = "F"


                    If state = "F" Then
                        '-- ループやめる
                        DataSheet = item(0)
                        Exit Do
                    ElseIf state = "E" OrElse state = "CE" Then
                        Exit Do
                    End If

                    'パラメータセット
                    LoadGetRtexMonitor(item, AxisNo, DataSheet, True)
                    ' A non-zero Err.Number after a row is stored ends the current group.
                    If Err.Number <> 0 Then Exit Do
                Loop
                'データ終了コード「ENDCE」かどうか確認
                If state = "CE" Then state = ""
            Loop

            RtnCodeBol = True

        Catch ex As Exception
            RtnCodeBol = False
        Finally
            ' As in the sign reader, the parser is closed and disposed on every exit once it has
            ' been created.
            If Not IsNothing(excelFixture) Then
                excelFixture.Close()
                excelFixture.Dispose()
            End If
        End Try

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Return (RtnCodeBol)
    End Function

End Module
End Namespace

' Loads block-operation definition data from a CSV or XLS file into global tables, picking the
' reader by file extension. For CSV the first discriminator must be "ObjectData"; then every
' global block, programmable, task, custom-parameter, monitor and version store is reset before
' any row is read. The file is walked group by group: a section tag switches DataTypeFlag, and
' each data row after it goes to LoadGetBlockOperationData with that flag, so a tag must come
' before its rows. Reading stops at "CSV END", and the reader is closed in Finally on every path.
Option Strict Off
Option Explicit On

Imports System.Text
Imports Gantry

Namespace Project1
Partial Module CsvFil

#Region "CSVファイルからのブロック動作データの読み込み"
    ''' <summary>
    ''' ＣＳＶファイルからのブロック動作データの読み込み
    ''' </summary>
    ''' <param name="FName">ファイル名(フルパスで指定)</param>
    ''' <returns>True:初期化成功 False:初期化失敗</returns>
    ''' <remarks></remarks>
    Private Function CSV_GetBlockOperationFactorData(ByRef FName As String) As Boolean

        Dim i As Integer
        Dim j As Integer
        ' Declared as a late-bound Object so the same calls (ReadFields, Close, Dispose) work on
        ' either XlsFieldParser or StreamReaderEx, which relies on Option Strict Off.
        Dim sr As Object = Nothing
        Dim ss As String
        Dim Buf As String
        Dim BufArry() As String
        Dim DataTypeFlag As String

        Dim ExtFlag As ExcelFileType

        ' The result stays False on every early Exit Function below and is set to True only after
        ' the group loop ends.
        CSV_GetBlockOperationFactorData = False

        Try

            Err.Clear()

            If Not My.Computer.FileSystem.FileExists(FName) Then
                ' A missing file is not yet a failure: GLB_ReGetDefFilePath gets the ByRef FName
                ' first, and only if it returns False is the load logged as failed.
                If GLB_ReGetDefFilePath(FName) = False Then
                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString() + FName, 4)
                    Return False
                End If
            End If

            If uty.UTY_CheckXlsExtension(FName) = True Then ExtFlag = ExcelFileType.Xls Else ExtFlag = ExcelFileType.Csv

            'パラメータファイル名の作成
            If ExtFlag = ExcelFileType.Xls Then
                sr = New XlsFieldParser()
                If sr.XLSOpen(FName) = False Then
                    Return False
                End If

                'Excelシートの選択(読込時は皆無と思うがマルチシート対応するならＵＩもいるのかな？)
                If sr.GetSheetNemeList() = False Then Exit Function

            Else
                'パラメータファイル読み込み
                sr = New StreamReaderEx(FName, Encoding.GetEncoding(GLB15.rm.GetString("EncordName").ToString()))
            End If

            ' Err was cleared at the start, so a nonzero number here means opening the reader
            ' raised a VB error without throwing.
            If Err.Number Then
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString() + FName, 4)
                Return False
            Else
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString() + FName, 4)
            End If

            'データの種類判断
            Dim strData() As String
            Dim strTag As String
            ' XLS files skip the tag check and are treated as object data directly; CSV files are
            ' rejected unless their first tag is "ObjectData".
            If ExtFlag = ExcelFileType.Xls Then
                DataTypeFlag = "ObjectData"
            Else
                strData = GetDiscernmentPinAssign(sr)
                If strData(0) <> "ObjectData" Then
                    'ファイルにブロック動作データタグが存在しない
                    Exit Function
                Else
                    DataTypeFlag = strData(0)
                End If
            End If

            If Err.Number Then Exit Function

            'メモリのクリア
            GLB_BlockOpeParameter.Clear()
            GLB_BlockOpeCondition.Clear()

            'ブロック動作パラメータ
            GLB_BlockOpeCommandCount = 0
            ' ReDim with a count of 0 leaves a one-element array (index 0), which is initialized
            ' so the tables start empty but never Nothing.
            ReDim GLB_BlockOpeCommand(GLB_BlockOpeCommandCount)
            GLB_BlockOpeCommand(0).Initialize()
            'プログラマブル動作
            GLB_ProgramableCommandCount = 0
            ReDim GLB_ProgramableCommand(GLB_ProgramableCommandCount)
            GLB_ProgramableCommand(0).Initialize()
            GLB_OperationComboCount = 0
            ReDim GLB_OperationCombo(GLB_OperationComboCount)
            GLB_OperationCombo(0).Initialize()

            'ﾀｽｸ動作コマンドデータ設定
            GLB_TaskParaMsg.Clear()
            GLB_TaskOpeCommandCount = 0
            ReDim GLB_TaskOpeCommand(GLB_TaskOpeCommandCount)

            'カスタムパラメータ認識設定
            GLB_CustomEnableListCount = 0
            ReDim GLB_CustomEnableList(GLB_CustomEnableListCount)
            GLB_CustomParaListCount = 0
            ReDim GLB_CustomParaList(GLB_CustomParaListCount)
            GLB_CustomParaMsg.Clear()

            'モニタ選択パラメータ
            GLB_ProgMoniCount = 0

            'ブロック動作データバージョン
            GLB_BlockVersion = 0        '通信品種のVersion
            GLB_BlockVersionMax = 0     '設定可能な最大Version

            GLB_BlockMoniSelection.Clear()

            ss = ""
            Do
                ' ss carries state between passes: "F" means the inner loop already read a section
                ' tag into DataTypeFlag, so no new discriminator is read; "CE" ends loading.
                If ss <> "F" Then
                    If ss = "CE" Then Exit Do

                    'データ判別子の読み込み
                    If ExtFlag = ExcelFileType.Xls Then
                        DataTypeFlag = sr.GetDataDiscernment()
                    Else
                        strData = GetDiscernmentPinAssign(sr)
                        DataTypeFlag = strData(0)
                    End If

                    If Err.Number Then Exit Do
                    If DataTypeFlag = "CSV END" Then Exit Do
                End If

                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString() + DataTypeFlag, 1)
                ss = ""
                'データグループ種別読み込み
                Do
                    If ExtFlag = ExcelFileType.Xls Then
                        BufArry = sr.ReadFields
                    Else
                        strData = GetDiscernmentPinAssign(sr)
                        BufArry = strData
                    End If
                    Buf = BufArry(0)

                    ' For example, rows "BLOCK_COMMAND_FORMAT", two data rows, then
                    ' "TASK_COMMAND_FORMAT": the tag sets ss to "F", the two rows load under
                    ' BLOCK_COMMAND_FORMAT, and the next tag switches the flag.
                    Select Case Buf
                        Case "END"
                            ss = "E"
                            Exit Do

                        Case "CSV END"
                            ss = "CE"
                            Exit Do

                        Case "CHECK_PARAMETER", "ENABLED_CHECK",
                                "BLOCK_COMMAND_FORMAT", "PROGRAMABLE_COMMAND_FORMAT", "OPERATION_COMBO", "TASK_COMMAND_FORMAT", "TASK_PARAMETER_MESSAGE",
                                "CUSTOM_ENABLE_SETTING", "CUSTOM_PARAMETER_SETTING", "CUSTOM_PARAMETER_MESSAGE",
                                "MONITOR_SELECTION", "MONITOR_COUNT",
                                "BLOCK_VERSION"
                            ss = "F"
                            DataTypeFlag = BufArry(0)
                            Exit Do
                        Case Else
                            ' Rows with a blank first column are skipped, except in the two
                            ' message sections, where empty columns 0 and 1 with a non-empty
                            ' column 3 still load as message rows.
                            If Trim(BufArry(0)).Length > 0 Then
                                LoadGetBlockOperationData(BufArry, i, DataTypeFlag)
                            ElseIf (DataTypeFlag = "CUSTOM_PARAMETER_MESSAGE" Or DataTypeFlag = "TASK_PARAMETER_MESSAGE") _
                                    AndAlso BufArry(0) = "" AndAlso BufArry(1) = "" AndAlso BufArry(3) <> "" Then

                                LoadGetBlockOperationData(BufArry, i, DataTypeFlag)

                            End If
                    End Select
                Loop While Err.Number = 0

                If ExtFlag = ExcelFileType.Xls Then
                    ' For XLS a "CSV END" row only ends the current group; clearing ss makes the
                    ' outer loop ask GetDataDiscernment again, and loading stops when that returns
                    ' "CSV END".
                    If ss = "CE" Then ss = ""
                End If

            Loop

            CSV_GetBlockOperationFactorData = True

        Catch ex As Exception
            ' The exception text is logged with the file name and False is returned, while Finally
            ' still closes and disposes the reader.
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString() + FName + " " + ex.ToString(), 4)
            Return False
        Finally

            If IsNothing(sr) = False Then
                sr.Close()
                sr.Dispose()
            End If

        End Try
        Return True

    End Function

#End Region

End Module
End Namespace

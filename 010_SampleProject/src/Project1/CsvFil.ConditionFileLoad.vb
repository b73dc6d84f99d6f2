' Loads a condition file, reading it as an Excel workbook or as comma separated text depending on
' its extension, and walks it group by group until an end marker, giving each row to a
' group-specific reader. The private row handlers below each take one row already split into a
' string array and copy it into shared Glb0 tables or globals, growing two-dimensional arrays one
' row at a time through ReDim Preserve and keeping a row counter for each table. Most handlers
' report the number of fields read through the ByRef i argument, with 0 after an empty row or a
' caught error, and the table readers' Finally blocks set their X count global back to the table
' width. The loader tracks errors through Err under On Error Resume Next rather than through
' exceptions, so Err.Number is checked after each step that can fail.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil

    '************************************************************
    '   CSVファイル名称取得
    '       
    '   Name:       FIL_CSVLoadNameCondition (String)
    '   Function:   CSVファイル名称取得
    '   Argument:   FName   IN  取得ファイル名称
    '   RetnValue:  True:   正常
    '               False:  異常
    '               EndByError : エラー処理をForm処理とする場合False
    '   Note:       
    '   Buffer:   
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Function FIL_CSVLoadNameCondition(ByRef FName As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False) As Boolean

        'called by FIL_ConditionFileLoadName
        Dim Data As String
        ' Holds the item command text returned for the last row read; it appears in the message
        ' box shown when EndByError is set.
        Dim Comment As String = ""
        ' Late bound so that the same Close, Dispose and read calls work on either an
        ' XlsFieldParser or a TextFieldParser, which depends on Option Strict Off.
        Dim sr As Object
        Dim comm As String
        Dim ItemCmd As String
        Dim GetItem As String()
        ' Never assigned in this function, so it reaches GetFreqGraphCondition as 0.
        Dim idat As Short
        ' Counts ordinary data rows across groups so the status bar is refreshed only every 31st
        ' row.
        Dim SubCnt As Short
        Dim ErrCode As Short
        Dim CommentFlg As String
        Dim ddd As ExcelFileType


        ' Only names that pass the Excel extension check use the workbook parser; every other name
        ' is parsed as comma separated text.
        If uty.UTY_CheckXlsExtension(FName) = True Then
            ddd = ExcelFileType.Xls
        Else
            ddd = ExcelFileType.Csv
        End If

        ' Cleared before reading so that only flags set during this load lead to PMT_SetStat or
        ' POP_SetStat at the end.
        CSVFILEParaLoaded = False
        CSVFILEPosLoaded = False

        ' Presetting False makes every early Exit Function and the jump to Err_tom report failure.
        FIL_CSVLoadNameCondition = False
        Err.Clear()
        ' From here on a runtime error sets Err and execution continues with the next statement,
        ' which is why Err.Number is tested explicitly after the risky steps.
        On Error Resume Next

        '************************************************************
        '   CSVファイルオープン
        '   2003.06.30　FILEPATH対応
        '************************************************************
        'Filenameをそのまま使えばいい
        If Not My.Computer.FileSystem.FileExists(FName) Then
            ' For a missing file accepted by CSVFIL_CheckOmakaseCondFile the load ends with False
            ' and writes no log entry.
            If CSVFIL_CheckOmakaseCondFile(FName) Then
                FIL_CSVLoadNameCondition = False
                Exit Function
            End If

            ' Otherwise GLB_ReGetDefFilePath gets FName by reference; a False result is logged and
            ' the load fails.
            If Not Glb0.GLB_ReGetDefFilePath(FName) Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                FIL_CSVLoadNameCondition = False
                Exit Function
            End If
        End If

        If ddd = ExcelFileType.Xls Then
            sr = New XlsFieldParser()

            ' Failures to open the workbook or list its sheets release the parser and return the
            ' preset False without logging.
            If sr.XLSOpen(FName) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If

            If sr.GetSheetNemeList = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If
        Else
            If EncordChange Then
                ' EncordChange replaces UTF-16 with the encoding named by the EncordName resource
                ' string.
                sr = New Microsoft.VisualBasic.FileIO.TextFieldParser(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                sr = New Microsoft.VisualBasic.FileIO.TextFieldParser(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If
            ' Quoted fields may contain commas; the comma is the only delimiter.
            sr.HasFieldsEnclosedInQuotes = True
            sr.SetDelimiters(",")
        End If
        ' Picks up errors raised while creating the text parser, such as an unreadable file or an
        ' unknown encoding name, and returns False through Err_tom.
        If Err.Number <> 0 Then                     'エラーから戻る
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
            GoTo Err_tom                            '異常終了
        End If

        FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
        '************************************************************
        '   CSVファイル読み込み
        '************************************************************
        Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString)                  'ステータスバー更新
        Cursor.Current = Cursors.WaitCursor                         'マウスカーソル変更
        ' "CSV END" marks the end of a group's rows and, when it is read as a group name, the end
        ' of the file.
        comm = "CSV END"
        ' Reset before each load.
        GLB_BlockVersionFile = 0

        ' The outer loop reads a group name and the inner loop reads that group's rows.
        Do
            CommentFlg = ""
            If ddd = ExcelFileType.Xls Then
                ' For Excel the group name comes from the parser itself; for text it comes from
                ' CSVFIL_GetDataDiscernment, and an error there stops the load and leads to the
                ' failure path below.
                Data = sr.GetDataDiscernment()
            Else
                Data = CSVFIL_GetDataDiscernment(sr, CommentFlg, True)
                If Err.Number <> 0 Then
                    Exit Do
                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Data, 1)
            End If
            ' The end marker read in place of a group name ends the whole load normally.
            If Data = comm Then Exit Do

            Select Case Data
                ' Only these seven group names are accepted; any other name stores the file error
                ' text in GLB_Comment(PVT_Typ, 0) and stops reading, and the return value is then
                ' decided only by Err.Number below.
                Case "TreeView", "ParameterValue", "ParameterMessage", "Data", "Wave form graphic", "Frequency characteristics", "ObjectMonitor"
                Case Else       'ver13.18.21 2006.4.28 ファイルエラーID追加
                    GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                    Exit Do
            End Select

            Do

                ItemCmd = ""
                'ver11.31 2002/03/16 変則readに伴う無限loopの対策--------------->
                GetItem = Nothing
                '----------------------------------------------------->

                Select Case Data
                    ' Four groups share CSVFIL_GetMasterCmd or CSVFIL_GetTreeViewCmd and three
                    ' share CSVFIL_GetMasterComment; after each call GetItem(0) is taken as the
                    ' row's first field.
                    Case "TreeView"
                        ItemCmd = CSVFIL_GetTreeViewCmd(sr, GetItem)
                    Case "ParameterValue"
                        ItemCmd = CSVFIL_GetMasterCmd(sr, GetItem)
                    Case "ParameterMessage"
                        ItemCmd = CSVFIL_GetMasterCmd(sr, GetItem)
                    Case "Data"
                        ItemCmd = CSVFIL_GetMasterComment(sr, GetItem)
                    Case "Wave form graphic"
                        ItemCmd = CSVFIL_GetMasterComment(sr, GetItem)
                    Case "Frequency characteristics"
                        ItemCmd = CSVFIL_GetMasterCmd(sr, GetItem)
                    Case "ObjectMonitor"
                        ItemCmd = CSVFIL_GetMasterComment(sr, GetItem)
                End Select

                ' Kept so the error message box can show the last item command read.
                Comment = ItemCmd
                ' The first field alone decides how the row is handled.
                Dim GetStr As String = GetItem(0)

                Select Case GetStr
                    ' The end marker inside a group closes the group; for text files this also
                    ' ends the outer loop, because Data now equals the marker.
                    Case comm
                        Data = GetStr           '一つの区切りを終わり
                        Exit Do

                    ' Comment, model, version and application rows need no work here; the loop
                    ' just moves on to the next row.
                    Case "PARA COMMENT"
                    Case "WAVE COMMENT"
                    Case "FREQ COMMENT"
                    Case "OBJM COMMENT"
                    Case "MODEL"

                    Case "CPU VER"
                    Case "CPU VER EXT"                          'Modelとは思われず
                    Case "MOTOR MODEL"
                    Case "PARTICULAR APPLICATION"


                    ' An empty first field is treated as a broken file: the error text is stored
                    ' and reading ends just as it does at the end marker.
                    Case ""
                        Data = comm
                        GLB_Comment(PVT_Typ, 0) = rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString
                        Exit Do
                    Case Else

                        ' Every other row is offered to CheckFreqGraphConditionString; a result of
                        ' 0 or more marks a frequency graph condition header, which goes to
                        ' GetFreqGraphCondition and ends reading.
                        ErrCode = CheckFreqGraphConditionString(GetStr)                ''GROUPで取得：READ側無改造で済む

                        If ErrCode > -1 Then
                            ' ErrCode > -1 ヘッダーレコードがあるとき

                            GetFreqGraphCondition(GetItem, idat, True)
                            Data = comm
                            Exit Do
                        Else
                            ' For example, rows 1 to 30 only raise the count; row 31 resets it to
                            ' 0, shows the group name in the status bar and lets pending window
                            ' messages run so the window keeps responding on long files.
                            SubCnt += 1
                            If SubCnt > 30 Then
                                SubCnt = 0
                                Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString & FName & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString & Data)                  'ステータスバー更新
                                GLB_SelretiaDoEvents()                              '各種メッセージ処理
                            End If

                            ' An error raised by a reader or by the status refresh ends this
                            ' group's rows.
                            If Err.Number <> 0 Then
                                Exit Do
                            End If
                        End If
                End Select
            Loop
            ' For Excel, Data is cleared, so neither a group's end marker, an empty first field
            ' nor a frequency header stops the outer loop; an Excel load ends only when
            ' GetDataDiscernment returns the end marker or an unknown group name.
            If ddd = ExcelFileType.Xls Then
                Data = ""
            End If
        Loop Until Data = comm

        ' The parser is released on every path that reaches this point, including after read
        ' errors.
        sr.Close()
        sr.Dispose()

        Cursor.Current = Cursors.Default                            'マウスカーソル戻し

        ' With EndByError set, a read error shows two message boxes and End terminates the whole
        ' application; otherwise the error is cleared and the preset False is returned.
        If Err.Number <> 0 Then               'エラーから戻る

            If EndByError = True Then
                MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString)
                MsgBox(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Data & rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString & Comment, , rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString)
                End                                                     ' 強制終了
            End If

            Err.Clear()                                             '自前でClear

        Else

            ' Parameter and position status are updated only when the loaded flags were set during
            ' this load.
            If CSVFILEParaLoaded Then
                Call PMT_SetStat(EnumParaSource.PSfile, "", FName)
            End If

            If CSVFILEPosLoaded Then
                Call POP_SetStat(EnumParaSource.PSfile, "")
            End If

            FIL_CSVLoadNameCondition = True
        End If

Err_tom:

    End Function
    '************************************************************
    '   TREEVIEW情報読み込み
    '   Name:       GetTreeView(String, Short)
    '   Function:   TREEVIEW情報読み込み
    '   Argument:   GetItem IN  文字列配列  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:  GLB_TreeViewXCount    SHORT   glb.basで設定してある最大配列数
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetTreeView(ByRef GetItem As String(), ByRef i As Short)

        Dim j As Short
        Dim wi As Short = 0

        ' Appends one row to GLB_TreeView at index GLB_TreeViewYCount; since ReDim Preserve can
        ' only grow the last dimension, rows run along the second index and the width stays at
        ' MaxTreeIX + 1.
        Try
            ' An empty row adds nothing, and because Finally still runs, i becomes 0; a GetItem of
            ' Nothing throws here and ends in Catch.
            If GetItem.Length <= 0 Then
                Exit Sub
            End If
            Glb0.GLB_TreeViewXCount = GetItem.Length
            ReDim Preserve Glb0.GLB_TreeView(MaxTreeIX, Glb0.GLB_TreeViewYCount)

            ' The new row is filled with "" first so that columns past the row's length are not
            ' left as Nothing.
            For j = 0 To MaxTreeIX
                Glb0.GLB_TreeView(j, Glb0.GLB_TreeViewYCount) = ""
            Next

            For j = 0 To Glb0.GLB_TreeViewXCount - 1
                ' At most MaxTreeIX fields are stored and column MaxTreeIX stays blank; with
                ' MaxTreeIX 10 and a 12-field row, fields 0 to 9 are stored.
                If j = MaxTreeIX Then Exit For
                Glb0.GLB_TreeView(j, Glb0.GLB_TreeViewYCount) = GetItem(j)
            Next

            ' i reports the full field count even when fields were cut off.
            wi = Glb0.GLB_TreeViewXCount

            Glb0.GLB_TreeViewYCount = Glb0.GLB_TreeViewYCount + 1
        Catch ex As Exception
            ' Any failure discards the whole table, not only the new row, and reports 0 fields.
            Glb0.GLB_TreeView = Nothing
            wi = 0
        Finally
            'ver11.31 2002/03/16 変則readに伴う無限loopの対策
            Glb0.GLB_TreeViewXCount = MaxTreeIX

            i = wi
        End Try

    End Sub
    '************************************************************
    '   PARAMETER VALUE情報読み込み
    '   Name:       GetParameterValue(String, Short)
    '   Function:   TRETREEPARAMETER情報読み込み
    '   Argument:   GetItem IN  文字列配列  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:  GLB_TreeParameterXCount   SHORT   glb.basで設定してある最大配列数
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetParameterValue(ByRef GetItem As String(), ByRef i As Short)

        Dim j As Short
        Dim wi As Short = 0

        ' Appends a row to GLB_TreeParameter; column MaxParaIX holds the message text that
        ' GetParameterMessage writes later, so the width grows whenever a row has more fields than
        ' MaxParaIX.
        Try
            Glb0.GLB_TreeParameterXCount = GetItem.Length
            ' For example, with MaxParaIX 8 and an 11-field row, MaxParaIX becomes 11 and the
            ' stored rows are rebuilt by WidenTreeParameter(8), so the ReDim Preserve below, which
            ' cannot change the first dimension, finds a matching width.
            If MaxParaIX < Glb0.GLB_TreeParameterXCount Then
                Dim OldMax As Integer = MaxParaIX
                MaxParaIX = Glb0.GLB_TreeParameterXCount
                If Glb0.GLB_TreeParameterYCount > 0 Then WidenTreeParameter(OldMax)
            End If
            ' The first row starts from a fresh array, so any earlier contents are dropped.
            If Glb0.GLB_TreeParameterYCount = 0 Then
                Glb0.GLB_TreeParameter = Nothing
                wi = 0
            End If

            ' The first dimension is MaxParaIX + 1, one column more than is cleared below.
            ReDim Preserve Glb0.GLB_TreeParameter(MaxParaIX + 1, Glb0.GLB_TreeParameterYCount)
            For j = 0 To MaxParaIX
                Glb0.GLB_TreeParameter(j, Glb0.GLB_TreeParameterYCount) = ""
            Next

            For j = 0 To Glb0.GLB_TreeParameterXCount - 1
                ' MaxParaIX is at least the field count by now, so every field is copied and
                ' column MaxParaIX stays blank for the message.
                If j = MaxParaIX Then Exit For
                Glb0.GLB_TreeParameter(j, Glb0.GLB_TreeParameterYCount) = GetItem(j)
            Next

            wi = Glb0.GLB_TreeParameterXCount
            Glb0.GLB_TreeParameterYCount = Glb0.GLB_TreeParameterYCount + 1

        Catch ex As Exception
            Glb0.GLB_TreeParameter = Nothing
            wi = 0
        Finally
            'ver11.31 2002/03/16 変則readに伴う無限loopの対策
            Glb0.GLB_TreeParameterXCount = MaxParaIX

            i = wi
        End Try

    End Sub

    Private Sub WidenTreeParameter(ByVal OldMax As Integer)
        ' Rebuilds the stored rows at the new width MaxParaIX; the only caller shown invokes it
        ' with GLB_TreeParameterYCount above 0.
        Dim Old As Object = Glb0.GLB_TreeParameter
        Dim x As Integer
        Dim y As Integer
        ' A plain ReDim clears everything, so the old array is held in Old and copied back; rows 0
        ' to YCount - 1 are the rows already stored.
        ReDim Glb0.GLB_TreeParameter(MaxParaIX + 1, Glb0.GLB_TreeParameterYCount - 1)
        If Old Is Nothing Then Exit Sub
        ' Math.Min stops at the smaller of the old array's row count and the stored row count.
        For y = 0 To Math.Min(UBound(Old, 2), Glb0.GLB_TreeParameterYCount - 1)
            For x = 0 To MaxParaIX
                Glb0.GLB_TreeParameter(x, y) = ""
            Next
            For x = 0 To OldMax - 1
                Glb0.GLB_TreeParameter(x, y) = Old(x, y)
            Next
            ' The message moves from old column OldMax to new column MaxParaIX; with OldMax 8 and
            ' MaxParaIX 11, columns 0 to 7 are copied, old column 8 goes to 11 and columns 8 to 10
            ' stay blank; old column OldMax + 1 is not carried over.
            Glb0.GLB_TreeParameter(MaxParaIX, y) = Old(OldMax, y)
        Next
    End Sub

    '************************************************************
    '   PARAMETER VALUE情報読み込み
    '   Name:       GetParameterMessage(String, Short, Integer)
    '   Function:   パラメータメッセージ情報読み込み
    '   Argument:   GetItem IN  文字列配列  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:  GLB_TreeParameterXCount   SHORT   glb.basで設定してある最大配列数
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetParameterMessage(ByRef GetItem As String(), ByRef i As Short, ByRef Cnt As Integer)

        ' Looks for the first stored parameter row whose first two columns equal the message row's
        ' first two fields, puts field 3 into that row's column MaxParaIX and returns the row
        ' index in Cnt; with no match, Cnt and the table stay unchanged, i is never set and errors
        ' such as a short row are swallowed.
        Dim cntx As Short
        Try
            For cntx = LBound(Glb0.GLB_TreeParameter, 2) To UBound(Glb0.GLB_TreeParameter, 2)
                If Glb0.GLB_TreeParameter(0, cntx) = GetItem(0) And Glb0.GLB_TreeParameter(1, cntx) = GetItem(1) Then
                    Glb0.GLB_TreeParameter(MaxParaIX, cntx) = GetItem(3)
                    Cnt = cntx
                    Exit For
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    '************************************************************
    '   OBJM情報読み込み
    '       
    '   Name:       GetObjData (String)
    '   Function:   オブジェテチック情報読み込み
    '   Argument:   GetItem IN  文字列配列  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   ovj_val     Dim型 SHORT
    '             ObjData     Stract ObjData
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetObjData(ByRef GetItem As String(), ByRef i As Short)

        Dim wi As Short
        Dim cc As Long
        Dim Sr As Glb0.ObjData
        Dim idx As Integer
        ' ovj_val is a cursor into GLB_GP_Para that keeps its value between calls; once it reaches
        ' the last entry it wraps to -1 so the next search starts from entry 0.
        If ovj_val >= Glb0.GLB_GP_ParaCount - 1 Then ovj_val = -1
        Try
            Sr = New Glb0.ObjData
            Sr.Initialize()
            ' Fields are mapped by position and anything after index 5 is ignored; a non-numeric
            ' field 4 or 5 makes CInt throw, which reports 0 fields.
            For idx = 0 To GetItem.Length - 1
                Select Case idx
                    Case 0
                        Sr.MainIndex = Trim(GetItem(idx))
                    Case 1
                        Sr.SubIndex = Trim(GetItem(idx))
                    Case 2
                        Sr.Name = Trim(GetItem(idx))
                    Case 3
                        Sr.Value = Trim(GetItem(idx))
                    Case 4
                        Sr.Assort = CInt(GetItem(idx))
                    Case 5
                        Sr.No = CInt(GetItem(idx))
                    Case Else
                        Exit For
                End Select
            Next
            ' Assort and No both -1 mark a comment row, whose value goes to the next entry in
            ' order without any index matching.
            If Sr.Assort = -1 And Sr.No = -1 Then           'Comment行
                ovj_val = ovj_val + 1
                Glb0.GLB_GP_Para(ovj_val).Value = Sr.Value
            Else
                Dim mainidxi As Integer
                Dim subidxi As Integer
                Dim rowMainIndex As Integer = HexStrToInt(Sr.MainIndex)
                Dim rowSubIndex As Integer = HexStrToInt(Sr.SubIndex)

                ' The forward search expects entries sorted by main index, then sub index; entries
                ' with lower indices are passed over unchanged, and on reaching a higher index the
                ' cursor steps back one so the next row examines that entry again, while this row
                ' is dropped; for example, with the cursor at 4, entry 5 at 2000h/0 and entry 6 at
                ' 2001h/0, a row for 2001h/0 passes 5 and updates 6.
                While ovj_val < Glb0.GLB_GP_ParaCount - 1
                    ovj_val = ovj_val + 1                           'めんどくさいなぁ．．．

                    mainidxi = HexStrToInt(Glb0.GLB_GP_Para(ovj_val).MainIndex)
                    subidxi = HexStrToInt(Glb0.GLB_GP_Para(ovj_val).SubIndex)
                    If mainidxi = rowMainIndex Then
                        If subidxi = rowSubIndex Then
                            If Glb0.GLB_GP_Para(ovj_val).Assort = Sr.Assort AndAlso Glb0.GLB_GP_Para(ovj_val).No = Sr.No Then
                                ' "VS" entries keep the text as it is, values that parse as Long
                                ' go through uty.StrToInt first, and all others are stored raw.
                                If Glb0.GLB_GP_Para(ovj_val).Type = "VS" Then
                                    Glb0.GLB_GP_Para(ovj_val).Value = Sr.Value
                                ElseIf Long.TryParse(Sr.Value, cc) = True Then
                                    Glb0.GLB_GP_Para(ovj_val).Value = uty.StrToInt(Sr.Value, ovj_val, MaxDataIX, "0").ToString
                                Else
                                    Glb0.GLB_GP_Para(ovj_val).Value = Sr.Value
                                End If
                            Else
                                ' Matching indices with a different Assort or No set the entry
                                ' value to "-".
                                Glb0.GLB_GP_Para(ovj_val).Value = "-"
                            End If
                            Exit While
                        ElseIf subidxi > rowSubIndex Then

                            ovj_val = ovj_val - 1
                            Exit While

                        End If
                    ElseIf mainidxi > rowMainIndex Then
                        ovj_val = ovj_val - 1
                        Exit While
                    End If
                End While
            End If
            wi = GetItem.Length

        Catch ex As Exception
            wi = 0
        Finally
            ' wi holds the field count of a processed row, and 0 after an error.
            i = wi
        End Try
    End Sub

    Private Function HexStrToInt(ByVal Text As String) As Integer
        Dim HexText As String = ""

        ' Drops one trailing lowercase "h" and parses the rest as base 16, so "6040h" becomes
        ' 24640; an uppercase "H" or other non-hex text throws FormatException, which GetObjData
        ' turns into 0 fields.
        If Text.LastIndexOf("h") = Text.Length - 1 Then
            '末尾にh 有り
            HexText = Text.Substring(0, Text.Length - 1)

        Else
            '末尾にh 無し
            HexText = Text
        End If

        Return Convert.ToInt32(HexText, 16)
    End Function
    '************************************************************
    '   DATA情報読み込み
    '   Name:       GetData (String)
    '   Function:   DATA情報読み込み
    '   Argument:   GetItem IN  文字列配列  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   GLB_user_data   Public   SHORT
    '             GLB_user_use    Public   SHORT
    '             GLB_TreeDataXCount Public  SHORT
    '             GLB_TreeData      Public   String()
    '             GLB_TreeDataYCount Public SHORT
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetData(ByRef GetItem As String(), ByRef i As Short)
        Dim j As Short
        Dim wi As Short = 0

        Try



            ' While DefFil.GLB_DEFFIL_SkipPrm is set, rows are ignored; Finally still restores the
            ' width and sets i to 0.
            If DefFil.GLB_DEFFIL_SkipPrm = True Then Exit Sub   '2008/06/10 高速化
            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Glb0.GLB_TreeDataXCount = GetItem.Length
            ' Rows are appended at GLB_TreeDataYCount as in GetTreeView, with at most MaxDataIX
            ' fields stored.
            ReDim Preserve Glb0.GLB_TreeData(MaxDataIX, Glb0.GLB_TreeDataYCount)

            For j = 0 To MaxDataIX
                Glb0.GLB_TreeData(j, Glb0.GLB_TreeDataYCount) = ""
            Next

            For j = 0 To Glb0.GLB_TreeDataXCount - 1
                If j = MaxDataIX Then Exit For
                Glb0.GLB_TreeData(j, Glb0.GLB_TreeDataYCount) = GetItem(j)
            Next

            ' The first three fields, as integers, give two indices and a value, and the same cell
            ' is marked in GLB_user_use; a row "2,5,100" sets GLB_user_data(2, 5) to 100;
            ' non-numeric or out-of-range indices throw after the row was stored, and Catch then
            ' drops all of GLB_TreeData.
            Glb0.GLB_user_data(CInt(Glb0.GLB_TreeData(0, Glb0.GLB_TreeDataYCount)), CInt(Glb0.GLB_TreeData(1, Glb0.GLB_TreeDataYCount))) = _
                CInt(Glb0.GLB_TreeData(2, Glb0.GLB_TreeDataYCount))
            Glb0.GLB_user_use(CInt(Glb0.GLB_TreeData(0, Glb0.GLB_TreeDataYCount)), CInt(Glb0.GLB_TreeData(1, Glb0.GLB_TreeDataYCount))) = True

            wi = Glb0.GLB_TreeDataXCount
            Glb0.GLB_TreeDataYCount = Glb0.GLB_TreeDataYCount + 1

        Catch ex As Exception
            Glb0.GLB_TreeData = Nothing
            wi = 0
        Finally
            'ver11.31 2002/03/16 変則readに伴う無限loopの対策
            Glb0.GLB_TreeDataXCount = MaxDataIX

            i = wi
        End Try
    End Sub

    '************************************************************
    '   MODEL情報読み込み
    '   Name:       GetMODEL (String, Short)
    '   Function:   MODELを読込み
    '   Argument:   GetItem IN  文字列配列  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       MODEL, CPU VER, CPU VER EXT,MOTOR MODEL, PARTICULAR APPLICATION
    '   Buffer:   GLB_KiSyuMei    Public   STRING
    '             GLB_KiSyuMei2   Public   STRING
    '             GLB_SeriesMei   Public   STRING
    '             GLB_SeriesMei2  Public   STRING
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    ' 2010/06/29 Win7関連
    '************************************************************
    Private Sub GetMODEL(ByRef GetItem As String(), ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim Series As String
        Dim KiSyu As String
        Dim idx As Integer
        Dim a_idx As Short = 0

        Try
            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            ' Field 0 is skipped, field 1 is read as the series and field 2 as the model; fields
            ' that are missing leave "".
            Dim sw_max As Integer = GetItem.Length          '2010.06.29 Win7関連
            ' With Write False nothing is stored and only the field count is reported.
            If Write Then
                Series = ""
                KiSyu = ""

                For idx = 0 To sw_max - 1
                    Select Case idx
                        Case 0
                        Case 1
                            Series = GetItem(idx)
                        Case 2
                            KiSyu = GetItem(idx)
                    End Select
                Next

                ' Both the copy and the compare end with GLB_SeriesMei2 equal to Series, and
                ' likewise GLB_KiSyuMei2 equal to KiSyu; GLB_SeriesMei and GLB_KiSyuMei are only
                ' read.
                GLB_SeriesMei2 = GLB_SeriesMei
                If (Series <> GLB_SeriesMei2) Then      'If equal, use memory
                    GLB_SeriesMei2 = Series
                End If

                GLB_KiSyuMei2 = GLB_KiSyuMei
                If (KiSyu <> GLB_KiSyuMei) Then     'If equal, use memory
                    GLB_KiSyuMei2 = KiSyu
                End If
            End If

            a_idx = sw_max

        Catch ex As Exception
            a_idx = 0
        Finally
            'ver11.31 2002/03/16 変則readに伴う無限loopの対策
            i = a_idx
        End Try
    End Sub

    '************************************************************
    '   PARA COMMENT情報読み込み
    '   Name:       GetPARACOMMENT (String)
    '   Function:   PARAMETERコメントを読込み
    '   Argument:   sr      IN  Object   入力ライン
    '               i       OUT Short    読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetPARACOMMENT(ByRef sr() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)

        ' Forwards to GetCOMMENT with comment kind 0; the wrappers below differ only in this
        ' number: 1, 2, 3, a default of 4, and 5.
        GetCOMMENT(sr, i, Write, 0)
    End Sub

    '************************************************************
    '   WAVE COMMENT情報読み込み
    '   Name:       GetWAVECOMMENT (String)
    '   Function:   波形コメント情報を読込み
    '   Argument:   sr      IN  Object   入力ライン
    '               i       OUT Short    読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetWAVECOMMENT(ByRef sr() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)

        GetCOMMENT(sr, i, Write, 1)

    End Sub

    '************************************************************
    '   FREQ COMMENT情報読み込み
    '       
    '   Name:       GetFREQCOMMENT (String)
    '   Function:   周波特コメント情報の読込み
    '   Argument:   sr          IN  Object   入力ライン
    '               i           OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetFREQCOMMENT(ByRef sr() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)

        GetCOMMENT(sr, i, Write, 2)
    End Sub

    '************************************************************
    '   STEP COMMENT情報読み込み
    '   Name:       GetSTEPCOMMENT (String)
    '   Function:   STEP情報取得
    '   Argument:   sr      IN  Object                  入力ライン
    '               i       OUT Short                   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetSTEPCOMMENT(ByRef sr() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)

        GetCOMMENT(sr, i, Write, 3)

    End Sub

    '************************************************************
    '   OBJM COMMENT情報読み込み
    '   Name:       GetOBJCOMMENT (String)
    '   Function:   オブジェクトモニターのコメントの読込み
    '   Argument:   sr      IN  Object  入力ライン
    '               i       OUT Short   読んだ項目数
    '   RetnValue:  
    '   Note:       
    '   Buffer:   
    '   History:    2009/03/01  インターフェイス仕様書V1.06作成に際し、変更履歴を作成しました
    '************************************************************
    Private Sub GetOBJCOMMENT(ByRef sr() As String, ByRef i As Short, Optional ByRef Write As Boolean = True, Optional ByVal CommentFlg As Short = 4)

        ' The kind defaults to 4 but a caller can pass another value.
        GetCOMMENT(sr, i, Write, CommentFlg)

    End Sub

    '************************************************************
    '   FIT_TUNE情報読み込み
    '   Name:       GetFITGCOMMENT (String)
    '   Function:   FIT_TUNE情報の読込み
    '   Argument:   sr          IN  Object  入力ライン
    '               i           OUT Short   読んだ項目数
    '               Write       IN  Bool    有り：読込み
    '   RetnValue:  
    '   Note:       
    '   Buffer:   
    '   History:    2010.04.07 サポーター統合
    '************************************************************
    Private Sub GetFITGCOMMENT(ByRef sr() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)

        GetCOMMENT(sr, i, Write, 5)

    End Sub

End Module
End Namespace

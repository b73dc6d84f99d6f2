' Loads the encoder, external-scale and version-name definition tables from a worksheet or CSV
' file, and fills the caution and automatic-message tables from string resources. Each loader
' opens the file through a late-bound XlsFieldParser and reads one section name with
' GetDataDiscernment. It then reads rows until a blank first field or "CSV END", and hands each
' row to the private handler for that section. The handlers write into the shared global tables
' GLB_DefEncTbl, GLB_DefExSc and GLB_DefVerName. The loader resets GLB_DefExSc and
' GLB_DefVerNameCount before reading, so the handlers depend on it running first.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.FileIO
Imports System.Text

Namespace Project1
Partial Module CsvFil

    '-------------------------------------------------------------------------------
    '   定数宣言
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    '   変数宣言
    '-------------------------------------------------------------------------------
    'エンコーダロード処理    07/03/05
    '-------------------------------------------------------------------------------
    '   エンコーダ　外部エンコーダの名称をロードする
    '-------------------------------------------------------------------------------
    '   機能説明
    '   ロード処理
    '   引  数   FName      R  文字列   ロードするファイル名
    '   戻り値   AX         R  論理型   true - 処理終了
    '   備  考   なし
    '-------------------------------------------------------------------------------
    Public Function FIL_CSVLoadNameEncoder(ByRef FName As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' Returns True only when the whole file is read with no run-time error. CSVFILEEncoder
        ' ends True whenever the file opened without error, even if a later read error was
        ' cleared. EndByError makes a read error show two message boxes and end the application
        ' instead of returning False.
        Dim ExcelFileType As ExcelFileType
        Dim ix As Short
        Dim ix1 As Short
        Dim strDevice As String = ""
        Dim Discernment As String

        ' ワークシートタイプチェック
        If UTY_CheckXlsExtension(FName) = True Then
            ExcelFileType = ExcelFileType.Xls
        Else
            ExcelFileType = ExcelFileType.Csv
        End If

        ' Both flags start False so that an early return leaves them cleared; only CSVFILEEncoder
        ' is set again, at the end of this function.
        CSVFILEGrpMsrItmLoaded = False
        CSVFILEEncoder = False

        ' From here any run-time error moves on to the next statement, including errors raised
        ' inside the handler subs, because they have no handler of their own. Failures are
        ' detected only by testing Err.Number at the checkpoints below.
        On Error Resume Next    '延長を使っている
        Err.Clear()         '07/02/19

        Dim strPara() As String
        ' Declared as Object, so the calls on the parser are late-bound, which Option Strict Off
        ' allows.
        Dim XlsParser As Object
        Dim inc As Short

        '   企画設定ファイルをオープンする
        '   デフォルトディレクトリ以外はＯＫであるが絶対パスでも構わない
        '-------------------------------------------------------------------------------
        If My.Computer.FileSystem.FileExists(FName) = False Then
            ' FName is passed by reference to GLB_ReGetDefFilePath when the file is missing at the
            ' given path; the load gives up only if that call returns False.
            If GLB_ReGetDefFilePath(FName) = False Then
                FrmLog.log("CSVFIL - CSVFILE LoadName NG - " & FName, 4)
                Return False
            End If
        End If

        'パーサーの初期化
        XlsParser = New XlsFieldParser

        'ファイルを開く
        If XlsParser.XLSOpen(FName) = False Then
            Return False
        End If

        If XlsParser.GetSheetNemeList = False Then
            XlsParser.Close()
            XlsParser.Dispose()
            Return False
        End If

        ' Catches errors that Resume Next skipped past during construction, opening or sheet
        ' listing.
        If Err.Number Then
            FrmLog.log("CSVFIL - CSVFILE LoadName NG - " & FName, 4)
            XlsParser.Close()
            XlsParser.Dispose()
            Return False
        Else
            FrmLog.log("CSVFIL - CSVFILE LoadName OK - " & FName, 4)
            '   エンコーダの初期化
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' ix is reused afterwards as the row counter, so it starts the row loop at
            ' GLB_DefExSc.Length rather than 0, and the first status update can come earlier than
            ' the later ones.
            For ix = 0 To GLB_DefExSc.Length - 1
                GLB_DefExSc(ix).Initialize()
            Next

            ' Starting at -1 lets GetDEFVERSIONNAME increment before use, so the first VersionName
            ' row lands at index 0.
            GLB_DefVerNameCount = -1

            Dim rr As New System.Text.StringBuilder()

            Dim FINESC As String = "CSV END"

            Do

                ' Each outer pass reads one section name; a section name equal to the end marker
                ' stops loading before any rows are read.
                Discernment = XlsParser.GetDataDiscernment

                'ｴﾝﾄﾞコードを取得したならば終了
                If Discernment = FINESC Then Exit Do


                '   「CSV END」が呼ばれるまで繰り返し
                '-------------------------------------------------------------------------------
                Do
                    strPara = XlsParser.ReadFields
                    ' The joined row is kept in strDevice only so the failure message can show the
                    ' last row read, for example fields {"1","A"} become "1,A,".
                    rr.Length = 0
                    Dim logMsg As String
                    For Each logMsg In strPara
                        rr.Append(logMsg)
                        rr.Append(",")
                    Next
                    strDevice = rr.ToString()

                    ' Only the first field decides whether the row ends the section; the whole row
                    ' is passed to the handler.
                    Dim GrpMsrItm As String = strPara.GetValue(0)


                    Select Case GrpMsrItm
                        '   ＥＯＦをチェック
                        '---------------------------------------------------------------------------
                        Case FINESC
                            Discernment = GrpMsrItm
                            Exit Do

                            '   改行をチェック
                            '   改行の場合は次のコマンドを読む
                            '---------------------------------------------------------------------------
                        Case ""
                            ' A blank first field ends the current section, and the outer loop
                            ' then reads the next section name.
                            Exit Do

                        Case Else
                            '   機器設定確認
                            '-----------------------------------------------------------------------
                            ix += 1

                            ' Status is refreshed once every 31 data rows: ix reaches 31, is reset
                            ' to 0 and counts up again.
                            If ix > 30 Then
                                ix = 0
                                Panaterm.UpdStat(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString() & FName & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString() & Discernment)
                                Call GLB_SelretiaDoEvents()
                            End If

                    End Select

                    ' Checked before dispatch so a failed read does not pass a stale or missing
                    ' row to a handler.
                    If Err.Number <> 0 Then
                        Exit Do
                    End If

                    ' Dispatch is by the current section name; rows in an unrecognised section are
                    ' only logged and skipped.
                    Select Case Discernment
                        Case "Encoder"
                            GetDEFENCODER(strPara)
                        Case "ExternalScale"
                            Call GetDEFEXTERNALSCALE(strPara)
                        Case "VersionName"
                            Call GetDEFVERSIONNAME(strPara)
                        Case Else
                            FrmLog.log("CSVFIL - CSVFILE LoadName Error - " & Discernment, 1)
                    End Select

                    If Err.Number <> 0 Then
                        Exit Do
                    End If
                Loop
                ' For worksheets the section name is cleared, so only GetDataDiscernment returning
                ' "CSV END" can end the loop. For CSV files a "CSV END" row inside a section also
                ' ends it through the Loop Until test.
                If ExcelFileType = CsvFil.ExcelFileType.Xls Then
                    Discernment = ""
                End If
            Loop Until Discernment = FINESC

            XlsParser.Close()
            XlsParser.Dispose()
            System.Windows.Forms.Cursor.Current = Cursors.Default

            'ロードエラーかどうか
            '-------------------------------------------------------------------------------
            If Err.Number Then
                ' With EndByError the messages name the file, the section and the last row joined,
                ' and End stops the whole application.
                If EndByError Then
                    MsgBox(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString(), MsgBoxStyle.Critical, GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString())
                    MsgBox(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString() & FName & GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString() & Discernment & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString() & strDevice _
                            , , GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString())
                    End
                Else
                    ' Clearing the error leaves the return value at its default False while
                    ' CSVFILEEncoder is still set True below.
                    Err.Clear()
                End If

            Else
                FIL_CSVLoadNameEncoder = True
            End If

            '   Encoderロード完了
            '-------------------------------------------------------------------------------
            CSVFILEEncoder = True
        End If
    End Function
    '-------------------------------------------------------------------------------
    '   エンコーダ　外部エンコーダの名称をロードする
    '-------------------------------------------------------------------------------
    '   機能説明
    '   ロード処理
    '   引  数   FName      R  文字列   ロードするファイル名
    '   戻り値   AX         R  論理型   true - 処理終了
    '   備  考   なし
    '-------------------------------------------------------------------------------
    Public Function FIL_CSVLoadNameEncoder_EN(ByRef FName As String, Optional ByRef EndByError As Boolean = False) As Boolean
        ' Follows the same reading steps as FIL_CSVLoadNameEncoder but takes its log text from
        ' resources. It does not touch CSVFILEGrpMsrItmLoaded and never sets CSVFILEEncoder back
        ' to True. Every early exit returns the False assigned at the start.
        Dim ExcelFileType As ExcelFileType
        Dim ix As Short
        Dim ix1 As Short
        Dim strDevice As String = ""
        Dim Discernment As String
        Dim FINESC As String

        ' ワークシートタイプチェック
        If UTY_CheckXlsExtension(FName) = True Then
            ExcelFileType = ExcelFileType.Xls
        Else
            ExcelFileType = ExcelFileType.Csv
        End If

        CSVFILEEncoder = False
        FIL_CSVLoadNameEncoder_EN = False

        ' The error is cleared before the handler is enabled, so no earlier error reaches the
        ' first Err.Number test.
        Err.Clear()
        On Error Resume Next

        Dim XlsParser As Object
        Dim rr As System.Text.StringBuilder
        Dim strPara() As String

        '   企画設定ファイルをオープンする
        '   デフォルトディレクトリ以外はＯＫであるが絶対パスでも構わない
        '-------------------------------------------------------------------------------
        If My.Computer.FileSystem.FileExists(FName) = False Then
            If GLB_ReGetDefFilePath(FName) = False Then
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString() & FName, 4)
                Return False
            End If
        End If

        'パーサーの初期化
        XlsParser = New XlsFieldParser

        'ファイルを開く
        If XlsParser.XLSOpen(FName) = False Then
            Exit Function
        End If

        If XlsParser.GetSheetNemeList = False Then
            XlsParser.Close()
            XlsParser.Dispose()
            Exit Function
        End If

        ' On an open-stage error the parser is closed and the function falls through, returning
        ' False.
        If Err.Number Then
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString() & FName, 4)
            XlsParser.Close()
            XlsParser.Dispose()
        Else
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString() & FName, 4)
            '   エンコーダの初期化
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' A separate counter is used here, so ix starts the row loop at 0 and the first status
            ' update comes after 31 rows.
            For ix1 = 0 To GLB_DefExSc.Length - 1
                GLB_DefExSc(ix1).Initialize()
            Next

            GLB_DefVerNameCount = -1

            rr = New System.Text.StringBuilder()

            FINESC = "CSV END"

            Do

                Discernment = XlsParser.GetDataDiscernment

                'ｴﾝﾄﾞコードを取得したならば終了
                If Discernment = FINESC Then Exit Do

                '   「CSV END」が呼ばれるまで繰り返し
                '-------------------------------------------------------------------------------
                Do
                    strPara = XlsParser.ReadFields
                    rr.Length = 0
                    Dim logMsg As String
                    For Each logMsg In strPara
                        rr.Append(logMsg)
                        rr.Append(",")
                    Next
                    strDevice = rr.ToString()

                    Dim GrpMsrItm As String = strPara.GetValue(0)

                    Select Case GrpMsrItm
                        '   ＥＯＦをチェック
                        '---------------------------------------------------------------------------
                        Case FINESC
                            Discernment = GrpMsrItm
                            Exit Do

                            '   改行をチェック
                            '   改行の場合は次のコマンドを読む
                            '---------------------------------------------------------------------------
                        Case ""
                            Exit Do

                        Case Else
                            '   機器設定確認
                            '-----------------------------------------------------------------------
                            ix += 1

                            If ix > 30 Then
                                ix = 0
                                Panaterm.UpdStat(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File").ToString() & FName & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read").ToString() & Discernment)
                                Call GLB_SelretiaDoEvents()
                            End If

                    End Select

                    If Err.Number <> 0 Then
                        Exit Do
                    End If

                    Select Case Discernment
                        Case "Encoder"
                            GetDEFENCODER(strPara)
                        Case "ExternalScale"
                            Call GetDEFEXTERNALSCALE(strPara)
                        Case "VersionName"
                            Call GetDEFVERSIONNAME(strPara)
                        Case Else
                            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Error").ToString() & Discernment, 1)
                    End Select

                    If Err.Number <> 0 Then
                        Exit Do
                    End If
                Loop
                ' The same rule applies as in the loader above: a worksheet relies only on the
                ' section marker to finish.
                If ExcelFileType = CsvFil.ExcelFileType.Xls Then
                    Discernment = ""
                End If
            Loop Until Discernment = FINESC

            XlsParser.Close()
            XlsParser.Dispose()
            System.Windows.Forms.Cursor.Current = Cursors.Default

            'ロードエラーかどうか
            '-------------------------------------------------------------------------------
            If Err.Number Then
                If EndByError Then
                    MsgBox(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall").ToString(), MsgBoxStyle.Critical, GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute").ToString())
                    MsgBox(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2").ToString() & FName & GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString() & Discernment & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension").ToString() & strDevice _
                            , , GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_info").ToString())
                    End
                End If
                ' Without EndByError the error is cleared and False is returned.
                Err.Clear()
            Else
                FIL_CSVLoadNameEncoder_EN = True
            End If
        End If
    End Function

    '-------------------------------------------------------------------------------
    '   エンコーダ
    '-------------------------------------------------------------------------------
    '   機能説明
    '       コマンド設定
    '-------------------------------------------------------------------------------
    Private Sub GetDEFENCODER(ByRef GetItem() As String)
        ' Stores one Encoder row into GLB_DefEncTbl at the index given by its first field. The
        ' fields in order are id, name, bit, Ppr, IsAbso and StatusValid.
        Dim ix As Integer
        Dim i As Integer
        Dim ittaSTRING As String

        ' The string converts to Integer implicitly under Option Strict Off; non-numeric text
        ' raises an error that the caller's Resume Next turns into an Err.Number check.
        ix = GetItem(0)
        ' Only the upper bound is tested, so 50 is the highest index written; for example a row
        ' starting "51" is ignored.
        If ix > 50 Then
            Exit Sub
        End If

        GLB_DefEncTbl(ix).id = XlsFil.XLSFIL_GetVal(GetItem(1))
        GLB_DefEncTbl(ix).Name = XlsFil.XLSFIL_GetStr(GetItem(2).ToString())
        GLB_DefEncTbl(ix).bit = XlsFil.XLSFIL_GetVal(GetItem(3))

        GLB_DefEncTbl(ix).Ppr = XlsFil.XLSFIL_GetVal(GetItem(4))
        GLB_DefEncTbl(ix).IsAbso = XlsFil.XLSFIL_GetVal(GetItem(5))
        GLB_DefEncTbl(ix).StatusValid = XlsFil.XLSFIL_GetVal(GetItem(6))

        ' Enabled is set only after all six fields have been assigned. A conversion error resumes
        ' in the caller and skips the rest of this sub.
        GLB_DefEncTbl(ix).Enabled = True

    End Sub
    '-------------------------------------------------------------------------------
    '   外部スケール
    '-------------------------------------------------------------------------------
    '   機能説明
    '       コマンド設定
    '-------------------------------------------------------------------------------
    Private Sub GetDEFEXTERNALSCALE(ByRef GetItem() As String)

        ' Stores one ExternalScale row into GLB_DefExSc at the index from its first field. The
        ' caller has already reinitialised every entry, so only rows that appear become Enabled.
        Dim ix As Integer

        ix = GetItem(0)  'id
        If ix > 50 Then
            Exit Sub
        End If

        ' Fields 1 and 2 give the id and name; any further fields are ignored.
        GLB_DefExSc(ix).Id = XlsFil.XLSFIL_GetVal(GetItem(1))
        GLB_DefExSc(ix).Name = XlsFil.XLSFIL_GetStr(GetItem(2))
        GLB_DefExSc(ix).Enabled = True

    End Sub
    '-------------------------------------------------------------------------------
    '   バージョン名
    '-------------------------------------------------------------------------------
    '   機能説明
    '       コマンド設定
    '-------------------------------------------------------------------------------
    Private Sub GetDEFVERSIONNAME(ByRef GetItem() As String)

        ' Appends one VersionName row to GLB_DefVerName, growing the array by one element for each
        ' row read.
        Dim ix As Integer
        Dim i As Integer

        GLB_DefVerNameCount = GLB_DefVerNameCount + 1
        ' ReDim Preserve keeps the earlier rows; with the count reset to -1 by the loader, three
        ' rows produce indices 0, 1 and 2.
        ReDim Preserve GLB_DefVerName(GLB_DefVerNameCount)
        GLB_DefVerName(GLB_DefVerNameCount).Initialize()


        ' Fields are matched by position, so a short row leaves the missing members at their
        ' Initialize values.
        For i = 0 To GetItem.Length - 1
            Select Case i
                Case 0
                    GLB_DefVerName(GLB_DefVerNameCount).No = XlsFil.XLSFIL_GetVal(GetItem(i))
                Case 1
                    GLB_DefVerName(GLB_DefVerNameCount).NameVer = XlsFil.XLSFIL_GetStr(GetItem(i))
                Case 2
                    GLB_DefVerName(GLB_DefVerNameCount).NameRev = XlsFil.XLSFIL_GetStr(GetItem(i))
                Case 3
                    ' Any positive value sets Chain, for example "3,V1,R2,1" gives No 3, NameVer
                    ' V1, NameRev R2 and Chain True, while 0 or a negative value gives False.
                    If (XlsFil.XLSFIL_GetVal(GetItem(3)) > 0) Then
                        GLB_DefVerName(GLB_DefVerNameCount).Chain = True
                    Else
                        GLB_DefVerName(GLB_DefVerNameCount).Chain = False

                    End If
                Case Else
                    ' A fifth or later field ends processing, so extra columns are ignored.
                    Exit Sub
            End Select
        Next


    End Sub

    ''' <summary>
    ''' Fills both resource-driven tables: first the nine caution entries, then the
    ''' automatic-message table.
    ''' </summary>
    Public Sub FIL_LoadFromResources()
        LoadGetAlartFromResources()
        LoadGetAutoMessageFromResources()
    End Sub

    Private Sub LoadGetAlartFromResources()

        'ボタン表示（ボタンIX） ０−２
        Dim tbl() As Short = {0, 0, 0, 1, 1, 1, 0, 0, 0}

        ' Fills caution entries 0 through 8. Every entry takes the caption resource numbered 0
        ' except entry 5, which takes caption 5. Each message resource is numbered by its own
        ' index.
        Dim index As Short
        For index = 0 To 8
            '------------------------------------------------------------------------
            '   キャプション
            If index = 5 Then
                ' Voidable comes from tbl, so entries 3, 4 and 5 get 1 and all others get 0.
                Glb0.GLB_Caution(index).cap = Glb15.rm.GetString("LoadGetAlartFromResources_Cap" & 5)
            Else
                Glb0.GLB_Caution(index).cap = Glb15.rm.GetString("LoadGetAlartFromResources_Cap" & 0)
            End If

            '------------------------------------------------------------------------
            '   ダイヤルメッセージ
            Glb0.GLB_Caution(index).msg = Glb15.rm.GetString("LoadGetAlartFromResources_Msg" & index)

            '------------------------------------------------------------------------
            '   ボタン表示（ボタンIX）

            Glb0.GLB_Caution(index).Voidable = tbl(index)

        Next

    End Sub


    ''' <summary>
    ''' Clears auto_msg 0 through 100, then loads the resource message only for indices that
    ''' AutoMessageFromResources assigns a type.
    ''' </summary>
    Private Sub LoadGetAutoMessageFromResources()

        Dim ix As Integer
        Dim txt As String

        '   自動メッセージテーブルの初期化

        For ix = 0 To 100
            Glb0.auto_msg(ix) = ""
            ' None is the first enum member and therefore 0, so "> 0" selects every typed index;
            ' for example index 41 matches no case and stays an empty string.
            If AutoMessageFromResources(ix) > 0 Then
                Glb0.auto_msg(ix) = Glb15.rm.GetString("LoadGetAutoMessageFromResources_Msg" & ix).ToString
            End If
        Next ix

    End Sub

    ''' <summary>
    ''' Only the distinction between None and the other members is used when loading; the specific
    ''' type is not stored.
    ''' </summary>
    Private Enum AutoMessageType
        None
        AutoMessage
        Operation
        Frequency
        Monitor
        Parameter
        Troubleshooting
    End Enum

    ''' <summary>
    ''' Maps a message index to a type by range, with the first matching Case winning. Indices
    ''' covered by no case return None.
    ''' </summary>
    Private Function AutoMessageFromResources(ByVal i As Integer) As AutoMessageType

        AutoMessageFromResources = AutoMessageType.None


        Select Case i
            Case 0 To 7
                AutoMessageFromResources = AutoMessageType.AutoMessage

            Case 9
                AutoMessageFromResources = AutoMessageType.Operation

            ' The lower bounds of this range and the next come from the constants MaxDataIX and
            ' MaxTreeIX, so the indices they cover depend on those values.
            Case MaxDataIX To 17
                AutoMessageFromResources = AutoMessageType.Frequency

            Case MaxTreeIX To 24
                AutoMessageFromResources = AutoMessageType.Monitor

            Case 30 To 32
                AutoMessageFromResources = AutoMessageType.Parameter

            Case 40
                AutoMessageFromResources = AutoMessageType.Troubleshooting
        End Select


    End Function

    '------------------------------------------------------------------------------
    '   Function CSVFIL_GetDataDiscernmentGrpMsrItm
    '   データの区別をする
    '   引数：　CSV列データ
    '   戻り：　データの区別
    '   概要：　CSVファイルの１行目であるデータの区別を行う
    '           「機器情報」もしくは「パラメーター設定」
    '------------------------------------------------------------------------------
    Public Function CSVFIL_GetDataDiscernmentGrpMsrItm(ByRef sr As FileIO.TextFieldParser, Optional ByRef Write As Boolean = True) As String

        ' Reads the next section line through CSVFIL_GetDiscernmentGrpMsrItm and logs it with the
        ' group label before returning it unchanged.
        Dim Discernment As String

        If Write Then
            Discernment = CSVFIL_GetDiscernmentGrpMsrItm(sr)
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString() & Discernment, 1) '2016/09/13
        Else
            Discernment = CSVFIL_GetDiscernmentGrpMsrItm(sr)
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString() & Discernment, 1) '2016/09/13
        End If

        CSVFIL_GetDataDiscernmentGrpMsrItm = Discernment

    End Function


    ''' <summary>
    ''' Reads one row and returns a section name for it. If the first field begins with "[" the
    ''' trimmed first field is returned, for example "[DIGITAL SIGNAL]". Otherwise the trimmed row
    ''' joined with commas is returned, for example fields {"A","B"} give "A,B,".
    ''' </summary>
    Public Function CSVFIL_GetDiscernmentGrpMsrItm(ByRef sr As FileIO.TextFieldParser) As String
        Dim strCmd As String
        Dim i As Integer
        Dim logMsg As String
        Dim strLog As String

        strLog = ""
        ' At end of data an empty string is returned without reading.
        If sr.EndOfData Then
            Return strLog
        End If

        Dim strPara() As String

        strPara = sr.ReadFields()
        Dim rr As New System.Text.StringBuilder()
        For Each logMsg In strPara
            rr.Append(logMsg)
            rr.Append(",")
        Next
        strLog = rr.ToString()
        i = 0

        ' Only the first field is tested, and leading spaces are ignored because it is trimmed
        ' first.
        If Left(Trim(strPara(0)), 1) = "[" Then
            strLog = Trim(strPara(0))
            i = 1
        End If

        Return Trim(strLog)

    End Function

    '------------------------------------------------------------------------------
    '   Function CSVFIL_GetGrpMsrItm
    '   CSVコマンドを取得する
    '   引数：　
    '   戻り：　CSVコマンド
    '   概要：　CSVファイルからコマンドを取得する
    '       　　Tokenで取得コマンドデータを分解する
    '------------------------------------------------------------------------------
    Public Function CSVFIL_GetGrpMsrItm(ByRef sr As Object, ByRef strPara() As String) As String

        ' Reads rows until it reaches a command row and returns that row joined with commas;
        ' strPara is passed by reference and receives its fields.
        Dim i As Integer
        Dim logMsg As String
        Dim strLog As String
        Dim strCmd As String

        Dim rr As New System.Text.StringBuilder()

        CSVFIL_GetGrpMsrItm = ""
        strCmd = ""

        Do
            ' At end of data the last joined row is returned. If nothing was read, strPara becomes
            ' a single empty field so that callers can still read strPara(0).
            If sr.EndOfData Then
                If strCmd = "" Then
                    ReDim strPara(0)
                    strPara(0) = strCmd
                End If
                CSVFIL_GetGrpMsrItm = strCmd
                Exit Function
            End If ' From If sr.EndOfData Then

            rr.Length = 0
            ' strPara is overwritten on every pass, so on exit it holds the fields of the row
            ' whose joined text is returned.
            strPara = sr.ReadFields()

            For Each logMsg In strPara
                rr.Append(logMsg)
                rr.Append(",")
            Next 'logMsg

            ' Each field is followed by a comma, so only a row with no fields joins to an empty
            ' string; a row of one empty field becomes "," and is not skipped as blank.
            strCmd = rr.ToString()

            '改行をチェック
            If Trim(strCmd) = "" Then
                Continue Do
            End If

            'コメントならばね。
            If Left$(strPara(0), 1) = "#" Then
                '-- 2004/12/03　追加
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Comment").ToString() & strCmd, 1)
                ' Rows whose first field starts with "#" are logged as comments and skipped.
                Continue Do
            End If

            'もしパラメータＮＯならばワーニングを発生させる。
            If IsNumeric(strPara(0)) Then
                ' A numeric first field also stops the search, after logging the row as a command.
                FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString() & strCmd, 1)
                Exit Do
            End If

            ' The three signal section headers and "CSV END" stop the search; they must match the
            ' first field exactly, including brackets and case.
            Select Case strPara(0)
                Case "[ANALOG SIGNAL]"
                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString() & strCmd, 1)
                    Exit Do

                Case "[DIGITAL SIGNAL PACKAGE]"
                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString() & strCmd, 1)
                    Exit Do

                Case "[DIGITAL SIGNAL]"
                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString() & strCmd, 1)
                    Exit Do

                Case "CSV END"
                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString() & strCmd, 1)
                    Exit Do

                Case Else
                    ' Unknown rows are logged and the loop reads on, so they are never returned
                    ' unless end of data follows them.
                    FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_GetCmd_Unknown").ToString() & strCmd, 1)

            End Select
        Loop

        ' The returned string keeps its trailing comma, for example "CSV END,".
        CSVFIL_GetGrpMsrItm = strCmd


    End Function

End Module
End Namespace

' Reads and writes the .DEF5 definition files under ini\def that fill this module's shared
' globals. These cover the pre-communication port settings (GLB_ComJuncture), the IoT converter IP
' address, series types and frame types, and the code also writes the parameter-selection
' sections. Each loader reads a base file, then the numbered continuation files FName00 to FNameFF
' until one fails. When the EncordName resource is not UTF-16, it reads the same files a second
' time with FIL_LoadName_EN under a temporary en-US UI culture. Each private Get routine parses
' one record layout and its Put partner writes fields in that same order. The Chk routines judge
' the loaded globals and must run after the matching load. FIL_SaveJuncture needs GLB_ComJuncture
' already allocated.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Namespace Project1
Partial Module DefFil

    '     外 部   I / F
    '=======================================================================
    Public Function FIL_SaveParaSelect(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        ' With On Error Resume Next, runtime errors do not raise here and execution moves on to
        ' the next statement, so the two UTY_ErrBox checks are the only points where a failure
        ' turns into an early exit with the result still False.
        On Error Resume Next

        FIL_SaveParaSelect = False

        Dim w As StreamWriterEx
        'モデル定義ファイルのオープン
        w = FIL_OpenDef(FName, DispName, 5)
        'オープンに失敗したときは無条件で抜ける
        With rm
            ' When UTY_ErrBox returns nonzero the function leaves before any section is written
            ' and before the wait cursor is set, so this path needs no cursor restore.
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_FIL_SaveParaSelect_Open").ToString) <> 0 Then Exit Function
        End With

        Cursor.Current = Cursors.WaitCursor

        ' Sections are written in this fixed order; the two numbers after the section name run
        ' from a first to a last index, so COMMENT covers 0 through 4 and CPU VER 0 through 2.
        Call FIL_PutDef(w, "MODEL", 0, 0, EncordChange)
        Call FIL_PutDef(w, "COMMENT", 0, 4, EncordChange)
        Call FIL_PutDef(w, "CPU VER", 0, 2, EncordChange)
        Call FIL_PutDef(w, "MOTOR MODEL", 0, 0, EncordChange)
        ' GLB_MaxItem is a shared global assigned here before use, so PARA TYPE spans indexes 0 to
        ' 19455, and other code reading GLB_MaxItem sees 19456 after this call.
        GLB_MaxItem = 19456
        Call FIL_PutDef(w, "PARA TYPE", 0, GLB_MaxItem - 1, EncordChange)

        'モデル定義ファイルのクローズ
        Call FIL_CloseDef(w)

        ' Reached even when a write call failed, because On Error Resume Next carries execution
        ' past the failing statement.
        Cursor.Current = Cursors.Default

        ''書込み終了
        'ｴﾗｰ処理
        With rm
            ' The result becomes True only when both the open check and this post-close check
            ' return 0.
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_FIL_SaveParaSelect_Write").ToString) <> 0 Then Exit Function
        End With

        FIL_SaveParaSelect = True

    End Function

    ''' <summary>
    ''' Writes only the PARA TYPE section and has no On Error Resume Next, so an exception from the
    ''' open or the checks reaches the caller.
    ''' </summary>
    Public Function FIL_SaveUserParaSelect(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean

        FIL_SaveUserParaSelect = False

        Dim w As StreamWriterEx
        'モデル定義ファイルのオープン
        w = FIL_OpenDef(FName, DispName, 1)
        'オープンに失敗したときは無条件で抜ける
        With rm
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_FIL_SaveUserParaSelect_Open").ToString) <> 0 Then Exit Function
        End With

        Cursor.Current = Cursors.WaitCursor

        ' Try/Finally closes the file and restores the cursor even when FIL_PutDef throws; the
        ' exception then propagates past the write check, which is not reached.
        Try
            GLB_MaxItem = 19456
            Call FIL_PutDef(w, "PARA TYPE", 0, GLB_MaxItem - 1, EncordChange)
        Finally
            'モデル定義ファイルのクローズ
            Call FIL_CloseDef(w)

            Cursor.Current = Cursors.Default
        End Try

        ''書込み終了
        'ｴﾗｰ処理
        With rm
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_FIL_SaveUserParaSelect_Write").ToString) <> 0 Then Exit Function
        End With

        FIL_SaveUserParaSelect = True

    End Function

#Region "事前通信パラメータの処理"
    'データが数値であるかの確認
    Private Function IsNumeric(ByVal Expression As Object) As Boolean
        Dim TestNum As Double
        Return Double.TryParse(Convert.ToString(Expression), System.Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.InvariantInfo, TestNum)
    End Function

    'Comment      : パラメータ番号一項目の情報を読み込む
    '-------------------------------------------------------
    '|        Name    |I/O|            Comment             |
    '|----------------+---+---------------------------------
    '|       sr       | I | ストリームリーダー             |
    '|       i        | O | 読み込み処理結果               |
    '|      Write     | I | 常にTrueがセットされる         |
    '-------------------------------------------------------
    '   戻り値       : なし
    Private Sub GetJuncture(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        Dim j, item As Integer

        'エラー時の処理
        i = 0
        Try

            ' The array is rebuilt as four empty strings on every call, so values from an earlier
            ' read never survive; index 3 is never filled from the file and stays empty.
            ReDim GLB_ComJuncture(3)
            For j = 0 To 3
                GLB_ComJuncture(j) = ""
            Next

            ' With item = 2 the loops handle three strings: the number, the port name and the
            ' speed, the same order PutJuncture writes them.
            item = 2

            If Write Then
                For j = 0 To item
                    GLB_ComJuncture(j) = DEFFIL_GetStr(sr)
                Next
            Else
                For j = 0 To item
                    Call DEFFIL_GetStr(sr)
                Next
            End If

            ' i reports the number of fields read; on an exception the partial data is dropped by
            ' setting the array to Nothing and i to 0.
            i = 3
        Catch ex As Exception
            GLB_ComJuncture = Nothing
            i = 0
        End Try
    End Sub

    'Comment      : 事前通信パラメータを読み込む
    '   戻り値       : なし
    Private Function LoadJunctureModel(ByRef FName As String) As Boolean

        ' The result is True once the base file, or its English counterpart, loads; the numbered
        ' files never change it.
        LoadJunctureModel = False
        Try
            'モデル定義ファイルの読み込み
            Dim Fn As String

            Dim j As Short
            Fn = UTY_AppDataFullPath("ini\def\" & FName & ".DEF5")
            '最初はモデル指定ファイル読み込み
            '読み込み時エラーがあった場合飛ぶ
            If FIL_LoadName(Fn, False, True) Then

                LoadJunctureModel = True

                ' Continuation names add two uppercase hex digits, e.g. j = 10 gives "0A" and j =
                ' 255 gives "FF"; the loop stops at the first file that fails, so numbering must
                ' be contiguous from 00.
                For j = 0 To 255
                    'モデル定義ファイルに機種その他の情報を関係づける
                    Fn = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                    If FIL_LoadName(Fn, False, True) = False Then Exit For
                Next
            End If

            ' For the English pass the thread UI culture is switched to en-US, the same files are
            ' reloaded with FIL_LoadName_EN, and the module-level culture is restored afterwards;
            ' the Catch restores it too, so an exception never leaves en-US in place.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                'Jpが無い場合、英語を読込む
                Dim cultureUTF16 As New System.Globalization.CultureInfo("en-US", False)

                System.Threading.Thread.CurrentThread.CurrentUICulture = cultureUTF16
                Fn = UTY_AppDataFullPath("ini\def\" & FName & ".DEF5")
                If FIL_LoadName_EN(Fn, False) Then
                    LoadJunctureModel = True
                    For j = 0 To 255
                        'モデル定義ファイルに機種その他の情報を関係づける
                        Fn = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                        If FIL_LoadName_EN(Fn, False) = False Then Exit For
                    Next
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If

        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            ' Any exception is shown to the user and the result keeps whatever value it had
            ' reached before the failure.
            MsgBox(ex.ToString)
        End Try

    End Function
    '設定に異常がないかどうかを判定
    '   戻り値       : なし
    Private Function ChkJuncture() As Boolean
        Dim i As Integer

        ChkJuncture = False
        'Juncture 判定
        If IsNumeric(GLB_ComJuncture(0)) And IsNumeric(GLB_ComJuncture(2)) Then
            If CInt(GLB_ComJuncture(0)) > 0 Then


                ' The search is bounded by GLB_ComSpeedCnt rather than the array length and ends
                ' at the first equal speed.
                For i = 0 To GLB_ComSpeedCnt - 1
                    If CInt(GLB_ComJuncture(2)) = GLB_ComSpeed(i) Then
                        ChkJuncture = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    'データを読み込み時読込中に使用する構造体へcopyする
    '   戻り値       : 読み込み結果、TRUEで正常終了。FALSEで異常終了
    Public Function FIL_LoadJuncture(ByRef SeriesMei As String) As Boolean

        ' When nothing loads, the array is refilled with four zeros; ChkJuncture then returns
        ' False because element 0 is not above 0, yet the array stays allocated for a later
        ' FIL_SaveJuncture.
        If LoadJunctureModel(SeriesMei) = False Then
            ReDim GLB_ComJuncture(3)
            Dim i As Integer
            For i = 0 To 3
                GLB_ComJuncture(i) = 0
            Next
        End If

        FIL_LoadJuncture = ChkJuncture()
    End Function
#End Region

#Region "IoT変換機接続設定"
    'Comment      : IoT変換機接続を読み込む
    '-------------------------------------------------------
    '|        Name    |I/O|            Comment             |
    '|----------------+---+---------------------------------
    '|       sr       | I | ストリームリーダー             |
    '|       i        | O | 読み込み処理結果               |
    '|      Write     | I | 常にTrueがセットされる         |
    '-------------------------------------------------------
    '   戻り値       : なし
    Private Sub GetIoTIPAddress(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        'エラー時の処理
        Try
            ' A record holds one string, matching the single value line PutIoTIPAddress writes; i
            ' is left unchanged on success and set to 0, with the address cleared to Nothing, on
            ' an exception.
            If Write Then
                GLB_IoTIPAddress = DEFFIL_GetStr(sr)
            Else
                Call DEFFIL_GetStr(sr)
            End If
        Catch ex As Exception
            GLB_IoTIPAddress = Nothing
            i = 0
        End Try
    End Sub

    'Comment      : IoT変換機接続設定を読み込む
    '   戻り値       : なし
    Private Function LoadIoTIPAddress(ByRef FName As String) As Boolean

        ' Same base-then-numbered loading and English pass as LoadJunctureModel, with the file
        ' name supplied by the caller.
        LoadIoTIPAddress = False
        Try
            'モデル定義ファイルの読み込み
            Dim Fn As String

            Dim j As Short
            Fn = UTY_AppDataFullPath("ini\def\" & FName & ".DEF5")
            '最初はモデル指定ファイル読み込み
            '読み込み時エラーがあった場合飛ぶ
            If FIL_LoadName(Fn, False, True) Then

                LoadIoTIPAddress = True

                For j = 0 To 255
                    'モデル定義ファイルに機種その他の情報を関係づける
                    Fn = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                    If FIL_LoadName(Fn, False, True) = False Then Exit For
                Next
            End If

            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                'Jpが無い場合、英語を読込む
                Dim cultureUTF16 As New System.Globalization.CultureInfo("en-US", False)

                System.Threading.Thread.CurrentThread.CurrentUICulture = cultureUTF16
                Fn = UTY_AppDataFullPath("ini\def\" & FName & ".DEF5")
                If FIL_LoadName_EN(Fn, False) Then
                    LoadIoTIPAddress = True
                    For j = 0 To 255
                        'モデル定義ファイルに機種その他の情報を関係づける
                        Fn = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                        If FIL_LoadName_EN(Fn, False) = False Then Exit For
                    Next
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If

        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
        End Try

    End Function
    '設定に異常がないかどうかを判定
    '   戻り値       : なし
    Private Function ChkIoTIPAddress() As Boolean
        '変数
        ChkIoTIPAddress = False
        Dim ipAddress(3) As String
        Dim ipInt As Byte = 0
        Dim target As String = GLB_IoTIPAddress
        ' The dot count is the length lost when dots are removed; exactly three are required, e.g.
        ' "1.2.3" fails here.
        If target.Length - target.Replace(".", "").Length = 3 Then

            ' A trailing dot makes each of the four segments, the last included, end with a dot,
            ' so the same Substring and Remove steps peel off every one.
            target &= "."
            For i = 0 To ipAddress.Length - 1

                ipAddress(i) = target.Substring(0, target.IndexOf("."))
                target = target.Remove(0, target.IndexOf(".") + 1)
                If Byte.TryParse(ipAddress(i), ipInt) = False Then
                    Exit Function
                End If
            Next
            ChkIoTIPAddress = True
        End If

    End Function

    'データを読み込み時読込中に使用する構造体へcopyする
    '   戻り値       : 読み込み結果、TRUEで正常終了。FALSEで異常終了
    Public Function FIL_LoadIoTSetting(ByRef FileMei As String) As Boolean

        If LoadIoTIPAddress(FileMei) = False Then
            ' An empty string fails the dot-count test, so a failed load always makes
            ' FIL_LoadIoTSetting return False.
            GLB_IoTIPAddress = ""
        End If

        FIL_LoadIoTSetting = ChkIoTIPAddress()
    End Function
#End Region

#Region "事前通信パラメータの書き込み"
    'Comment      : パラメータ番号一項目の情報を書き込む
    '-------------------------------------------------------
    '|        NAME    |I/O|            COMMENT             |
    '|----------------+---+---------------------------------
    '|       sw       | I | ストリームライター             |
    '|       i        | I | カテゴリー番号                 |
    '-------------------------------------------------------
    '   戻り値       : なし
    Private Sub PutJuncture(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' Writes the DATA header with category i and element 0, then the port name and the speed,
        ' each followed by a translated note after ",#"; this order must match the three strings
        ' GetJuncture reads back.
        sw.PrintLine("DATA", "," & CStr(i), "," & GLB_ComJuncture(0), ",#" & rm.GetString("DEFFIL_DEFFIL_DEFFIL_PutJuncture_No").ToString)
        sw.PrintLine(GLB_ComJuncture(1), ",#" & rm.GetString("DEFFIL_DEFFIL_DEFFIL_PutJuncture_PortName").ToString)
        sw.PrintLine(GLB_ComJuncture(2), ",#" & rm.GetString("DEFFIL_DEFFIL_DEFFIL_PutJuncture_ComSpeed").ToString)
    End Sub

    ''' <summary>
    ''' Builds the full app-data path from a bare name itself, whereas FIL_SaveParaSelect passes its
    ''' FName straight to FIL_OpenDef.
    ''' </summary>
    Private Function SaveJunctureModel(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        On Error Resume Next

        SaveJunctureModel = False

        Dim w As StreamWriterEx

        Dim Fn As String
        Fn = UTY_AppDataFullPath("ini\def\" & FName & ".DEF5")

        'モデル定義ファイルのオープン
        w = FIL_OpenDef(Fn, DispName, 1)
        'オープンに失敗したときは無条件で抜ける
        With rm
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_SaveJunctureModel_Open").ToString) <> 0 Then Exit Function
        End With

        Cursor.Current = Cursors.WaitCursor

        ' Only the JUNCTURE section is written, for index 0 alone.
        Call FIL_PutDef(w, "JUNCTURE", 0, 0, True) '一括書込み

        'モデル定義ファイルのクローズ
        Call FIL_CloseDef(w)

        Cursor.Current = Cursors.Default

        ''書込み終了
        'ｴﾗｰ処理
        With rm
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_SaveJunctureModel_Write").ToString) <> 0 Then Exit Function
        End With

        SaveJunctureModel = True

    End Function

    ''' <summary>
    ''' GLB_ComJuncture must already hold at least three elements, e.g. from FIL_LoadJuncture; these
    ''' assignments come before On Error Resume Next, so an unallocated array raises to the caller.
    ''' Port 3 and Baud 9600 give element 1 the text "COM3".
    ''' </summary>
    Public Function FIL_SaveJuncture(ByRef Port As Short, ByRef Baud As Int32) As Boolean
        'ポート名,ボーレートを設定
        GLB_ComJuncture(0) = Port
        GLB_ComJuncture(1) = "COM" & Port
        GLB_ComJuncture(2) = Baud
        On Error Resume Next

        Dim ret As Boolean

        ' The returned value is only SaveJunctureModel's result; the UTY_ErrBox call that follows
        ' is still made and its return is discarded.
        ret = SaveJunctureModel("XXXX", "JUNCTURE", True) '一括書込み

        ''書込み終了
        'ｴﾗｰ処理
        Void = UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveJuncture_Write").ToString)
        Return ret

    End Function
#End Region

#Region "IPアドレス設定"

    ''' <summary>
    ''' The global is updated before saving so PutIoTIPAddress writes the new address, and it stays
    ''' updated even when the save fails.
    ''' </summary>
    Public Function FIL_SaveIoTIPAddress(ByVal IoTIPAddress As String) As Boolean
        'IPアドレス設定
        GLB_IoTIPAddress = IoTIPAddress
        On Error Resume Next

        Dim ret As Boolean

        ret = SaveIoTIPAddress("IOT", "IPADDRESS", True) '一括書込み

        ''書込み終了
        'ｴﾗｰ処理
        Void = UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveJuncture_Write").ToString)
        Return ret

    End Function
    ''' <summary>
    ''' Same open, write, close and check sequence as SaveJunctureModel, but it writes the IPADDRESS
    ''' section, index 0 only, into the file named by FName.
    ''' </summary>
    Private Function SaveIoTIPAddress(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        On Error Resume Next

        SaveIoTIPAddress = False

        Dim w As StreamWriterEx

        Dim Fn As String
        Fn = UTY_AppDataFullPath("ini\def\" & FName & ".DEF5")

        'モデル定義ファイルのオープン
        w = FIL_OpenDef(Fn, DispName, 1)
        'オープンに失敗したときは無条件で抜ける
        With rm
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_SaveJunctureModel_Open").ToString) <> 0 Then Exit Function
        End With

        Cursor.Current = Cursors.WaitCursor

        Call FIL_PutDef(w, "IPADDRESS", 0, 0, True) '一括書込み

        'モデル定義ファイルのクローズ
        Call FIL_CloseDef(w)

        Cursor.Current = Cursors.Default

        ''書込み終了
        'ｴﾗｰ処理
        With rm
            If UTY_ErrBox(.GetString("DEFFIL_DEFFIL_SaveJunctureModel_Write").ToString) <> 0 Then Exit Function
        End With

        SaveIoTIPAddress = True

    End Function


    'Comment      : パラメータ番号一項目の情報を書き込む
    '-------------------------------------------------------
    '|        NAME    |I/O|            COMMENT             |
    '|----------------+---+---------------------------------
    '|       sw       | I | ストリームライター             |
    '|       i        | I | カテゴリー番号                 |
    '-------------------------------------------------------
    '   戻り値       : なし
    Private Sub PutIoTIPAddress(ByRef sw As StreamWriterEx, ByRef i As Short)
        ' Header with category 1 followed by one address line, which GetIoTIPAddress reads back as
        ' its single string.
        sw.PrintLine("DATA", "," & CStr(1), ",#" & "Iot")
        sw.PrintLine(GLB_IoTIPAddress, ",#" & "IPAddress")
    End Sub
#End Region

#Region "ソフトウェア用機種情報ファイル(*.DEF5)"
    'Comment      : ソフトウェア用機種情報情報の情報を読み込む
    '-------------------------------------------------------
    '|        Name    |I/O|            Comment             |
    '|----------------+---+---------------------------------
    '|       sr       | I | ストリームリーダー             |
    '|       i        | O | 読み込み処理結果               |
    '|      Write     | I | 常にTrueがセットされる         |
    '-------------------------------------------------------
    '   戻り値       : なし
    Private Sub GetSeriesType(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        ' On entry i selects the layout: 0 means two strings per entry, name and pattern, and any
        ' other value three, with the third skipped; on exit i is overwritten with
        ' GLB_ComSeriesCnt.
        Dim j, k As Integer
        Dim cnt As Integer = 0

        'エラー時の処理
        'Version2.6 エラー時処理修正
        Try
            With sr
                '項目数を読む
                cnt = CInt(DEFFIL_GetVal(sr) - 1)
                If Write = True Then
                    Dim name As String
                    Dim regexp As String
                    Dim bFound As Boolean
                    For j = 0 To cnt
                        bFound = False
                        If i = 0 Then
                            name = DEFFIL_GetStr(sr)
                            regexp = DEFFIL_GetStr(sr)
                        Else
                            name = DEFFIL_GetStr(sr)
                            regexp = DEFFIL_GetStr(sr)
                            DEFFIL_GetStr(sr)
                        End If

                        ' Entries merge by name: a name already present gets its pattern replaced,
                        ' so files read later override earlier ones; the Nothing check covers the
                        ' first file after LoadSeriesTypeModel clears the array.
                        If Not GLB_ComType Is Nothing Then
                            For k = 0 To GLB_ComSeriesCnt - 1
                                If GLB_ComType(k).name = name Then
                                    GLB_ComType(k).regexp = regexp
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            ' New names grow the array by one with ReDim Preserve, keeping earlier
                            ' entries, and the count rises only after the new entry is filled.
                            ReDim Preserve GLB_ComType(GLB_ComSeriesCnt)
                            GLB_ComType(GLB_ComSeriesCnt).Initialize()
                            GLB_ComType(GLB_ComSeriesCnt).name = name
                            GLB_ComType(GLB_ComSeriesCnt).regexp = regexp
                            GLB_ComSeriesCnt = GLB_ComSeriesCnt + 1
                        End If
                    Next
                Else
                    ' With Write False the array is replaced by cnt + 1 initialized entries while
                    ' GLB_ComSeriesCnt is left as it was, and each entry's fields are only
                    ' consumed.
                    ReDim GLB_ComType(cnt)
                    For j = 0 To cnt
                        GLB_ComType(j).Initialize()
                        Call DEFFIL_GetStr(sr)
                        Call DEFFIL_GetStr(sr)
                        If i > 0 Then
                            Call DEFFIL_GetStr(sr)
                        End If

                    Next
                End If
            End With

        Catch ex As Exception
        Finally
            ' Set in Finally so i is updated even after an exception; the empty Catch swallows it,
            ' keeping entries added before the error.
            i = GLB_ComSeriesCnt
        End Try
    End Sub



    'Comment      : ソフトウェア用機種情報を読み込む
    '   戻り値       : なし
    Private Function LoadSeriesTypeModel(ByRef FName As String) As Boolean

        LoadSeriesTypeModel = False
        Try
            'シリーズタイプをクリアする
            GLB_ComType = Nothing
            GLB_ComSeriesCnt = 0

            'モデル定義ファイルの読み込み
            Dim Fn As String

            Dim j As Short
            ' Reads from the install path first (UTY_AppFullPath), then its numbered
            ' continuations.
            Fn = UTY_AppFullPath("ini\def\" & FName & ".DEF5")
            '最初はモデル指定ファイル読み込み
            '読み込み時エラーがあった場合飛ぶ
            If FIL_LoadName(Fn, True, True) Then

                LoadSeriesTypeModel = True

                For j = 0 To 255
                    'モデル定義ファイルに機種その他の情報を関係づける
                    Fn = UTY_AppFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                    If FIL_LoadName(Fn, True, True) = False Then Exit For
                Next
            End If
            ' Then, for each GLB_DefTypeName entry, a same-named file in that series subfolder of
            ' the app-data area; each is tried independently with no early stop, any success makes
            ' the result True, and being read later their names override install entries.
            For j = 0 To GLB_DefTypeCnt - 1
                Fn = UTY_AppDataFullPath("ini\def\" & GLB_DefTypeName(j).Series & "\" & FName & ".DEF5")
                If FIL_LoadName(Fn, True, True) Then
                    LoadSeriesTypeModel = True
                End If
            Next

            ' The English pass repeats all three groups: install base, numbered files and series
            ' subfolders.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                'Jpが無い場合、英語を読込む
                Dim cultureUTF16 As New System.Globalization.CultureInfo("en-US", False)

                System.Threading.Thread.CurrentThread.CurrentUICulture = cultureUTF16
                Fn = UTY_AppFullPath("ini\def\" & FName & ".DEF5")
                If FIL_LoadName_EN(Fn, True) Then
                    LoadSeriesTypeModel = True
                    For j = 0 To 255
                        'モデル定義ファイルに機種その他の情報を関係づける
                        Fn = UTY_AppFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                        If FIL_LoadName_EN(Fn, True) = False Then Exit For
                    Next
                End If
                For j = 0 To GLB_DefTypeCnt - 1
                    Fn = UTY_AppDataFullPath("ini\def\" & GLB_DefTypeName(j).Series & "\" & FName & ".DEF5")
                    If FIL_LoadName_EN(Fn, True) Then
                        LoadSeriesTypeModel = True
                    End If
                Next
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If

        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
        End Try

    End Function
    'データを読み込み時読込中に使用する構造体へcopyする
    '   戻り値       : 読み込み結果、TRUEで正常終了。FALSEで異常終了
    Public Function FIL_LoadSeriesType(ByRef SeriesMei As String) As Boolean
        FIL_LoadSeriesType = LoadSeriesTypeModel(SeriesMei)
    End Function
#End Region

#Region "ドライバタイプ改造対応"
    'Comment      : フレームタイプ情報の情報を読み込む
    '-------------------------------------------------------
    '|        Name    |I/O|            Comment             |
    '|----------------+---+---------------------------------
    '|       sr       | I | ストリームリーダー             |
    '|       i        | O | 読み込み処理結果               |
    '|      Write     | I | 常にTrueがセットされる         |
    '-------------------------------------------------------
    '   戻り値       : なし
    Private Sub GetFrameType(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)

        ' Each record is a numeric value followed by a pattern string.
        Dim j, k As Integer
        Dim cnt As Integer = 0

        'エラー時の処理
        'Version2.6 エラー時処理修正
        Try
            With sr
                '項目数を読む
                cnt = CInt(DEFFIL_GetVal(sr) - 1)
                If Write Then
                    Dim regexp As String
                    Dim voltage As Integer
                    Dim bFound As Boolean
                    For j = 0 To cnt
                        bFound = False
                        voltage = CInt(DEFFIL_GetVal(sr))
                        regexp = DEFFIL_GetStr(sr)
                        If Not GLB_FrameType Is Nothing Then
                            For k = 0 To GLB_FrameTypeCnt - 1
                                ' Entries merge by pattern; a repeat leaves the existing entry,
                                ' voltage and scale included, unchanged, so the first file to
                                ' define a pattern wins, unlike series types where the last wins.
                                If GLB_FrameType(k).regexp = regexp Then
                                    GLB_FrameType(k).regexp = regexp
                                    bFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = False Then
                            ReDim Preserve GLB_FrameType(GLB_FrameTypeCnt)
                            GLB_FrameType(GLB_FrameTypeCnt).Initialize()
                            GLB_FrameType(GLB_FrameTypeCnt).regexp = regexp
                            GLB_FrameType(GLB_FrameTypeCnt).voltage = voltage
                            ' scale is voltage divided by 140, rounded to four decimals with
                            ' midpoints away from zero; e.g. 200 gives 1.428571… and so 1.4286,
                            ' and 70 gives 0.5.
                            GLB_FrameType(GLB_FrameTypeCnt).scale = Math.Round(voltage / 140, 4, MidpointRounding.AwayFromZero)
                            GLB_FrameTypeCnt = GLB_FrameTypeCnt + 1
                        End If
                    Next
                Else
                    ' With Write False the array is reset to cnt + 1 initialized entries,
                    ' GLB_FrameTypeCnt is untouched and two fields per entry are consumed.
                    ReDim GLB_FrameType(cnt)
                    For j = 0 To cnt
                        GLB_FrameType(j).Initialize()
                        Call DEFFIL_GetStr(sr)
                        Call DEFFIL_GetVal(sr)
                    Next
                End If
            End With

        Catch ex As Exception
        Finally
            ' As in GetSeriesType, i receives the count even after a swallowed exception.
            i = GLB_FrameTypeCnt
        End Try
    End Sub

    'Comment      : フレームタイプ情報を読み込む
    '   戻り値       : なし
    Private Function LoadFrameType(ByRef FName As String) As Boolean

        LoadFrameType = False
        Try
            'フレームタイプをクリアする
            GLB_FrameType = Nothing
            GLB_FrameTypeCnt = 0

            'モデル定義ファイルの読み込み
            Dim Fn As String

            Dim j As Short
            Fn = UTY_AppFullPath("ini\def\" & FName & ".DEF5")
            '最初はモデル指定ファイル読み込み
            '読み込み時エラーがあった場合飛ぶ
            If FIL_LoadName(Fn, True, True) Then

                LoadFrameType = True

                For j = 0 To 255
                    'モデル定義ファイルに機種その他の情報を関係づける
                    Fn = UTY_AppFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                    If FIL_LoadName(Fn, True, True) = False Then Exit For
                Next
            End If
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                'Jpが無い場合、英語を読込む
                Dim cultureUTF16 As New System.Globalization.CultureInfo("en-US", False)

                System.Threading.Thread.CurrentThread.CurrentUICulture = cultureUTF16
                Fn = UTY_AppFullPath("ini\def\" & FName & ".DEF5")
                If FIL_LoadName_EN(Fn, True) Then
                    LoadFrameType = True
                    For j = 0 To 255
                        'モデル定義ファイルに機種その他の情報を関係づける
                        Fn = UTY_AppFullPath("ini\def\" & FName & Right("00" & Hex(j), 2) & ".DEF5")
                        If FIL_LoadName_EN(Fn, True) = False Then Exit For
                    Next
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If

        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
        End Try

    End Function
    'データを読み込み時読込中に使用する構造体へcopyする
    '   戻り値       : 読み込み結果、TRUEで正常終了。FALSEで異常終了
    Public Function FIL_LoadFrameType(ByRef ModelMei As String) As Boolean
        FIL_LoadFrameType = LoadFrameType(ModelMei)
    End Function

#End Region

#Region "機種チェック"
    Public Sub ChkMatchFrameType(ByVal Kisyumei As String, target As MatchFrameCtrl)
        ' Any exception is swallowed, leaving the flags and GLB_MatchFrame as they were at that
        ' point.
        Try
            Dim i As Short = 0
            '型番用のドライバタイプチェック
            Dim isMatch As Boolean = False
            If GLB_LoadFrameType = True Then
                Dim comp As String = Kisyumei
                ' The model name is cut at its first underscore, e.g. "ABC_1" is tested as "ABC";
                ' a name without one is tested whole.
                Dim ndx As Integer = Kisyumei.IndexOf("_")
                If ndx >= 0 Then
                    comp = Kisyumei.Substring(0, ndx)
                End If
                For i = 0 To GLB_FrameTypeCnt - 1
                    ' Prefixing "^" anchors each pattern at the start, while anything may follow
                    ' the matched part; the first match in load order is copied to GLB_MatchFrame.
                    If Regex.IsMatch(comp, "^" + GLB_FrameType(i).regexp) Then
                        GLB_MatchFrame = GLB_FrameType(i)
                        isMatch = True
                        Exit For
                    End If
                Next
                ' On no match GLB_MatchFrame keeps its previous value while the flag becomes
                ' False, so readers must check the flag first.
                SetMatchFrameType(target, isMatch)
            Else
                ' When frame types are not loaded, Initialize is called on the whole
                ' GLB_MatchFrameType rather than on the single flag for target.
                GLB_MatchFrameType.Initialize()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetMatchFrameType(target As MatchFrameCtrl, IsMatch As Boolean)
        ' Each target maps to exactly one flag; any other value changes nothing.
        Select Case target
            Case MatchFrameCtrl.Monitor
                GLB_MatchFrameType.MON = IsMatch
            Case MatchFrameCtrl.Alarm
                GLB_MatchFrameType.ALM = IsMatch
            Case MatchFrameCtrl.WaveFormGraphics
                GLB_MatchFrameType.WFG = IsMatch
        End Select
    End Sub

#End Region

End Module
End Namespace

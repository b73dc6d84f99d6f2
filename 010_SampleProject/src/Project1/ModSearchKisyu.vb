' Builds global tables of parameter series folders found under ini\def\ and of the models those
' folders offer. SKS_Search resets the series table and lets SKS_SearchType fill it from the
' application data path. It then lists into GLB_DefModel every *.prm5 in each recorded folder
' whose header marks it as data. SKS_SearchStock fills a separate stock table the same way from
' the application path. SeriesFolderChk decides, per folder, whether its file set is complete,
' stored as SetAble.
Namespace Project1
Module ModSearchKisyu

    ''' <summary>
    ''' Relies on SKS_Search having reset GLB_DefTypeName and GLB_DefTypeCnt. Any exception ends the
    ''' scan and keeps the folders recorded so far, including a 66th folder overflowing the 65-slot
    ''' array.
    ''' </summary>
    Private Function SKS_SearchType() As Boolean
        Dim rtn As Boolean = False

        Try
            '定格種サーチ
            Dim dirs() As String = IO.Directory.GetDirectories(UTY_AppDataFullPath("ini\def\"))
            For i As Integer = 0 To dirs.Length - 1
                '各定格種名に対応するフォルダ名を登録
                GLB_DefTypeName(GLB_DefTypeCnt).Series = IO.Path.GetFileName(dirs(i))
                GLB_DefTypeName(GLB_DefTypeCnt).Path = dirs(i)
                'フォルダのファイルのチェック
                If SeriesFolderChk(dirs(i)) = False Then
                    GLB_DefTypeName(GLB_DefTypeCnt).SetAble = False
                Else
                    GLB_DefTypeName(GLB_DefTypeCnt).SetAble = True
                End If
                GLB_DefTypeName(GLB_DefTypeCnt).ExtFlg = False
                GLB_DefTypeCnt += 1
            Next
        Catch ex As Exception
            Exit Try
        End Try

        ' Returns True when any folder was found, even if none is SetAble.
        If GLB_DefTypeCnt > 0 Then
            rtn = True
        End If

        Return (rtn)
    End Function

    Public Function SKS_Search() As Boolean
        Dim rtn As Boolean = False
        Dim fn As String
        Dim Files() As String
        Dim ii As Integer

        GLB_DefTypeName = New GLB7.DefSettings(64) {}
        GLB_DefTypeCnt = 0
        If SKS_SearchType() = False Then
            GoTo RETURNX
        End If


        '定格モデルをリストアップ
        GLB_DefModel = New GLB7.TypeDefModel(1024) {}
        GLB_DefModelCnt = 0
        ' Every recorded folder is scanned, whether or not it is SetAble. GetFiles is outside the
        ' Try, so a folder that cannot be read ends SKS_Search with an exception.
        For ii = 0 To GLB_DefTypeCnt - 1
            'prm5ファイルの一覧を取得
            Dim Pname As String = GLB_DefTypeName(ii).Path
            Files = IO.Directory.GetFiles(Pname, "*.prm5")
            For jj As Integer = 0 To Files.Length - 1
                'パラメータ名を取得する
                fn = IO.Path.GetFileNameWithoutExtension(Files(jj))
                ' Default.prm5 and the file named after the series, compared case-insensitively,
                ' are not models.
                If (String.Compare(fn, "Default", True) = 0) OrElse (String.Compare(fn, GLB_DefTypeName(ii).Series, True) = 0) Then
                    Continue For
                End If

                Try
                    'Header.CNT_IDが"Data"であることを確認する
                    If ChkPrmHeader(GLB_DefTypeName(ii).Path & "\" & fn & ".prm5") = False Then Continue For
                    ' An entry is written only after the header check passes, so GLB_DefModelCnt
                    ' counts only files whose first string is Data.
                    GLB_DefModel(GLB_DefModelCnt).TypeID = 25
                    GLB_DefModel(GLB_DefModelCnt).TypeName_Renamed = GLB_DefTypeName(ii).Series
                    GLB_DefModel(GLB_DefModelCnt).ModelName = fn
                    ' Joins the series name, the localized "series" resource string and the model
                    ' name, each passed through UTY_AstToNul.
                    GLB_DefModel(GLB_DefModelCnt).ListText = UTY_AstToNul(GLB_DefTypeName(ii).Series) & rm.GetString("series") & UTY_AstToNul(fn)
                    GLB_DefModelCnt += 1
                Catch ex As Exception
                    ' An exception in one file abandons the rest of that series and moves to the
                    ' next. A 1026th model overflowing the array is one such case.
                    Exit For
                End Try
            Next
        Next

        If GLB_DefModelCnt > 0 Then
            rtn = True
        End If

RETURNX:

        Return (rtn)
    End Function

    'prm5のヘッダのチェック
    Private Function ChkPrmHeader(ByVal FName As String) As Boolean
        Dim rtn As Boolean
        If My.Computer.FileSystem.FileExists(FName) = False Then
            rtn = False
            GoTo RETX
        End If
        'prm5ファイルのオープン
        Dim sr As StreamReaderEx = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
        Try
            If DefFil.DEFFIL_GetStr(sr) <> "Data" Then
                rtn = False
            Else
                rtn = True
            End If
        Finally
            ' Closing in Finally releases the file even when the read throws; that exception then
            ' reaches the Try in SKS_Search.
            sr.Close()
            Call sr.Dispose()
        End Try

RETX:
        Return (rtn)
    End Function

    ''' <summary>
    ''' Same scan as SKS_SearchType, but under the application path and into GLB_DefStock; it resets
    ''' its own table and leaves ExtFlg unset.
    ''' </summary>
    Public Function SKS_SearchStock() As Boolean
        Dim rtn As Boolean = False
        Dim DF_path As String

        GLB_DefStock = New GLB7.DefSettings(64) {}
        GLB_DefStockCnt = 0

        Try
            '定格種サーチ
            Dim dirs() As String = IO.Directory.GetDirectories(UTY_AppFullPath("ini\def\"))
            For i As Integer = 0 To dirs.Length - 1
                '各定格種名に対応するフォルダ名を登録
                DF_path = IO.Path.GetFileName(dirs(i))
                ' Language folders ja, en, zh and ko are not series; the comparison is
                ' case-sensitive.
                If DF_path = "ja" Then Continue For
                If DF_path = "en" Then Continue For
                If DF_path = "zh" Then Continue For
                If DF_path = "ko" Then Continue For

                GLB_DefStock(GLB_DefStockCnt).Series = DF_path
                GLB_DefStock(GLB_DefStockCnt).Path = dirs(i)
                'フォルダのファイルのチェック
                If SeriesFolderChk(dirs(i)) = False Then
                    GLB_DefStock(GLB_DefStockCnt).SetAble = False
                Else
                    GLB_DefStock(GLB_DefStockCnt).SetAble = True
                End If
                GLB_DefStockCnt += 1
            Next
        Catch ex As Exception
            Exit Try
        End Try

        If GLB_DefStockCnt > 0 Then
            rtn = True
        End If
        Return (rtn)
    End Function

    Public Function SeriesFolderChk(ByVal FolderPath As String) As Boolean
        Dim rtn As Boolean = False

        Try
            Dim i As Integer

            Dim endir As String = FolderPath & "\en\"
            Dim jadir As String = FolderPath & "\ja\"

            'パス一覧取得 .prm5
            Dim Check_enja As Boolean = My.Computer.FileSystem.DirectoryExists(endir)
            Dim Check_ja As Boolean = My.Computer.FileSystem.DirectoryExists(jadir)
            Dim DefLangPath As String
            ' en\ is preferred over ja\ as the source of language definition files; with neither
            ' folder present, the folder is not usable.
            If Check_enja = True Then
                DefLangPath = endir
            ElseIf Check_ja = True Then
                DefLangPath = jadir
            Else
                Exit Try
            End If
            Dim serName As String = IO.Path.GetFileName(FolderPath)
            Dim Files() As String = IO.Directory.GetFiles(FolderPath, "*.prm5")
            Dim Fname As String
            Dim FlgDefault As Boolean = False
            Dim FlgSeries As Boolean = False
            For i = 0 To Files.Length - 1
                'パラメタ名存在チェック
                Fname = IO.Path.GetFileNameWithoutExtension(Files(i))
                If String.Compare(Fname, "Default", True) = 0 Then
                    FlgDefault = True
                Else
                    If String.Compare(Fname, serName, True) = 0 Then
                        Continue For    'CDF_DefTypeのdefの処理
                    Else
                        FlgSeries = True
                    End If
                End If
            Next
            ' Needs Default.prm5 plus at least one other model file. A folder X holding only
            ' Default.prm5 and X.prm5 fails, because X.prm5 was skipped above.
            If (FlgDefault = False) Or (FlgSeries = False) Then Exit Try

            '定義ファイル存在チェック
            Dim Files_def5 As List(Of String) = New List(Of String)()
            ' The series' own .DEF5 sits in the folder itself. The other five definition files are
            ' looked up under the language folder, using names from GLB_GetDefFileName passed
            ' through UTY_PathCheckDefx.
            Files_def5.Add(FolderPath & "\" & serName & ".DEF5")
            Files_def5.Add(UTY_PathCheckDefx(DefLangPath & GLB_GetDefFileName(DefFilePrm.AlarmMessage, True)))
            Files_def5.Add(UTY_PathCheckDefx(DefLangPath & GLB_GetDefFileName(DefFilePrm.ParameterTree, True)))
            Files_def5.Add(UTY_PathCheckDefx(DefLangPath & GLB_GetDefFileName(DefFilePrm.ParameterMessage, True)))
            Files_def5.Add(UTY_PathCheckDefx(DefLangPath & GLB_GetDefFileName(DefFilePrm.ParameterValue, True)))
            Files_def5.Add(UTY_PathCheckDefx(DefLangPath & GLB_GetDefFileName(DefFilePrm.WaveFormGraphic, True)))

            For j As Integer = 0 To Files_def5.Count - 1
                ' The first missing file ends the check with False; any exception also yields
                ' False.
                If My.Computer.FileSystem.FileExists(Files_def5(j)) = False Then
                    Exit Try
                End If
            Next
            rtn = True
        Catch ex As Exception
            Exit Try
        End Try

        Return rtn
    End Function


End Module
End Namespace

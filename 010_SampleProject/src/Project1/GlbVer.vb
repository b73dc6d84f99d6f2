' Collects version information for the application's setting files, its DLLs, the CPU and the
' current encoder and external scale, storing the file results in the shared GLB_SettingFileList
' array. SetVersion is the entry point. It reads Path1..Path99 entries from two sections of the
' INI file, expands each path with ConvertEnvPath, and fills the array through GetDefVersion and
' then GetDllVersion. It then queries the CPU version and calls UpVersion, which fills the DefEnc
' and DefScale fields read by the GLB_DefXxx properties.
Option Strict Off
Option Explicit On
Imports System.IO
Namespace Project1
''' <summary>ソフトウェアバージョンデータモジュール</summary>
Public Module GlbVer
    ''' <summary>
    ''' Written only by UpVersion and read by the properties below; until UpVersion runs they hold
    ''' the structure defaults.
    ''' </summary>
    Private DefEnc As Glb0.TypeDefEncoder
    Private DefScale As Glb0.TypeDefExternal

    ''' <summary>
    ''' Relative path, resolved against the application directory by UTY_AppFullPath in SetVersion.
    ''' </summary>
    Private Const strIniName As String = "INI\WELVAREX.INI"
    ''' <summary>
    ''' Module-level match target for eql_file_path, because the List.Find predicate cannot take an
    ''' extra argument; set before each Find and cleared afterwards.
    ''' </summary>
    Private s_path As String

    ''' <summary>エンコーダ[名称]</summary>
    Public ReadOnly Property GLB_DefEncName() As String
        Get
            Return DefEnc.Name
        End Get
    End Property

    ''' <summary>エンコーダ[分解能]</summary>
    Public ReadOnly Property GLB_DefEncPpr() As String
        Get
            ' A resolution of zero or less is shown as an empty string rather than "0".
            Return If(DefEnc.Ppr > 0, DefEnc.Ppr.ToString(), "")
        End Get
    End Property

    ''' <summary>外部スケール使用有無</summary>
    Public ReadOnly Property GLB_DefScaleEnabled() As Boolean
        Get
            Return DefScale.Enabled
        End Get
    End Property

    ''' <summary>外部スケール[名称]</summary>
    Public ReadOnly Property GLB_DefScaleName() As String
        Get
            Return DefScale.Name
        End Get

    End Property

    ''' <summary>外部スケール[ID]</summary>
    Public ReadOnly Property GLB_DefScaleID() As String
        Get
            ' Shown only when a scale is enabled and its Id is nonzero; the Id is formatted by
            ' UTY_Hex2 and given an "h" suffix.
            Return If(DefScale.Enabled AndAlso DefScale.Id <> 0, UTY_Hex2(DefScale.Id) & "h", "")
        End Get
    End Property

    ''' <summary>ソフトウェアバージョン設定</summary>
    ''' <returns>True=成功,False=失敗</returns>
    Public Function SetVersion() As Boolean
        Dim strIni As String     '実行ファイルパス(パス付ファイル名)
        Dim strLine As String    '読込行データ
        Dim strKey As String     'キー文字
        Dim ret As Boolean       '制御用戻り
        Dim sts As Boolean       '制御用戻り
        Dim fOnline As Boolean   'オンライン情報動作フラグ
        Dim i As Integer         'カウンタ
        Dim slstTmp As List(Of String)


        strIni = UTY_AppFullPath(strIniName)
        ret = False

        '--------------------------------------------------
        'パラメータPCに接続されていない場合は、オフライン動作
        '--------------------------------------------------
        fOnline = (PTM <> 0)

        'セッティングファイルバージョンセットアップ
        slstTmp = New List(Of String)
        ' Keys are read in order and the loop stops at the first missing or empty key, so a gap
        ' (Path1, Path3) drops everything after the gap.
        For i = 1 To 99
            strKey = "Path" & CStr(i)
            strLine = ""
            Call IniFil.GetInifileString("VersionSetting", strKey, strLine, strIni, "")
            If strLine = "" Then
                Exit For
            End If
            ConvertEnvPath(strLine)
            ' The directory part must exist and the file part is the search pattern, so wildcards
            ' are honoured only in the file name.
            If InStr(strLine, "*") > 0 Then
                '* (ワイルドカード)対応
                Dim strDir As String = Path.GetDirectoryName(strLine)
                Dim strFileName As String = Path.GetFileName(strLine)
                Dim filePath() As String = If(Directory.Exists(strDir), Directory.GetFiles(strDir, strFileName), New String() {})
                For Each stmp As String In filePath
                    s_path = stmp
                    ' Find returns Nothing when there is no match, and Nothing compares equal to
                    ' "" in VB, so only paths not already listed (ignoring case) are added.
                    strLine = slstTmp.Find(AddressOf eql_file_path)
                    If strLine = "" Then
                        slstTmp.Add(s_path)
                    End If
                Next
                s_path = ""
            Else
                ' Literal paths are added without the duplicate check used for wildcard matches.
                slstTmp.Add(strLine)
            End If
        Next

        GLB_SettingFileListCount = CShort(slstTmp.Count)
        ' With a count of 0 this becomes ReDim (-1), which yields an empty array, so later code
        ' sees zero entries instead of a stale list.
        ReDim GLB_SettingFileList(GLB_SettingFileListCount - 1)
        If GLB_SettingFileListCount > 0 Then
            GetDefVersion(slstTmp)
        End If

        'DLLバージョンセットアップ
        slstTmp = New List(Of String)
        For i = 1 To 99
            strKey = "Path" & CStr(i)
            strLine = ""
            Call IniFil.GetInifileString("DllVersionSetting", strKey, strLine, strIni, "")
            If strLine = "" Then
                Exit For
            End If
            ConvertEnvPath(strLine)
            slstTmp.Add(strLine)
        Next
        If slstTmp.Count > 0 Then
            ' DLL entries are appended after the setting files; for example, 3 setting files and 2
            ' DLLs give a count of 5, with the DLLs at indices 3 and 4. ReDim Preserve keeps the
            ' entries already filled.
            GLB_SettingFileListCount = CShort(GLB_SettingFileListCount + slstTmp.Count)
            ReDim Preserve GLB_SettingFileList(GLB_SettingFileListCount - 1)
            GetDllVersion(slstTmp)
        End If

        '-------------------------
        'CPUバージョン情報取得処理
        '-------------------------
        sts = MSD_check(False, "通信エラー")
        ' Offline counts as success without a CPU query. Online requires the communication check
        ' to pass before MSD_Ver is tried.
        If fOnline Then
            If sts Then
                ret = MSD_Ver(GLB_CpuVer)
            Else
                ret = False
            End If
        Else
            ret = True
        End If

        '-------------------------------
        'ソフトウェアバージョン変数セット
        '-------------------------------
        If ret Then
            ' Receives the communication check result, not the online flag, so encoder and scale
            ' are queried only when communication succeeded.
            ret = UpVersion(sts)
        End If

        Return ret

    End Function

    Private Function eql_file_path(s As String) As Boolean
        ' The third argument makes the comparison case-insensitive, matching Windows file names.
        If String.Compare(s, s_path, True) = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Replaces %...% tokens in place and makes relative paths absolute. The % positions are paired
    ''' in order (1st with 2nd, 3rd with 4th). %SeriesName% and %Language% come from program data;
    ''' other tokens go to the environment. After each replacement the scan restarts at SLP, because
    ''' positions shift. Unknown tokens stay as they are. A path with no ":" is then treated as
    ''' relative.
    ''' </summary>
    Private Sub ConvertEnvPath(ByRef strPath As String)
        If InStr(strPath, "%", vbBinaryCompare) > 0 Then
            '環境変数を解決してフルパスを得る()
            Dim i, j As Integer
            Dim sList As List(Of Integer), s1 As String
SLP:
            i = 0
            sList = New List(Of Integer)
            Do
                i = InStr(i + 1, strPath, "%", vbBinaryCompare)
                If i = 0 Then
                    Exit Do
                End If
                sList.Add(i)
            Loop
            If sList.Count > 1 Then
                For j = 0 To sList.Count - 1
                    If (j Mod 2) = 1 Then
                        '環境変数の先頭=%と終わり=%
                        s1 = Mid(strPath, sList(j - 1), sList(j) - sList(j - 1) + 1)
                        If s1 = "%SeriesName%" Then
                            strPath = Replace(strPath, Mid(strPath, sList(j - 1), sList(j) - sList(j - 1) + 1), GLB_SeriesMei)
                            GoTo SLP
                        End If
                        If s1 = "%Language%" Then
                            strPath = Replace(strPath, Mid(strPath, sList(j - 1), sList(j) - sList(j - 1) + 1),
                                GLB15.rm.GetString("defFileLanguage").ToString())
                            GoTo SLP
                        End If
                        ' A token the environment cannot resolve comes back unchanged, which is
                        ' how unknown names are detected and skipped.
                        If Environment.ExpandEnvironmentVariables(s1) <> s1 Then
                            strPath = Replace(strPath, Mid(strPath, sList(j - 1), sList(j) - sList(j - 1) + 1),
                                Environment.ExpandEnvironmentVariables(Mid(strPath, sList(j - 1), sList(j) - sList(j - 1) + 1)))
                            GoTo SLP
                        End If
                    End If
                Next j
            End If
        End If
        '環境変数がなく、かつパス名がない場合はアプリケーション実行ディレクトリとする
        If 0 >= InStr(strPath, ":") Then
            '環境変数がなく、かつパス名にシリーズ名がない場合はアプリケーション実行ディレクトリとする
            If 0 < InStr(strPath, GLB_SeriesMei) Then
                ' Relative paths that contain the series name are resolved under the application
                ' data folder; other relative paths are resolved under the executable's folder.
                strPath = UTY_AppDataFullPath(strPath)
            Else
                'ここが正常パス
                strPath = UTY_AppFullPath(strPath)
            End If
        End If
    End Sub

    ''' <summary>セッティングファイルバージョン情報取得処理</summary>
    Private Sub GetDefVersion(lstPath As List(Of String))
        Dim i  As Integer   'カウンタ
        Dim file As FileInfo
        Dim document As DSOFile.OleDocumentProperties
        Dim tfp As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim fields() As String

        For i = 0 To GLB_SettingFileListCount - 1
            GLB_SettingFileList(i).Path = lstPath(i)
            If System.IO.File.Exists(GLB_SettingFileList(i).Path) Then
                file = My.Computer.FileSystem.GetFileInfo(GLB_SettingFileList(i).Path)
                GLB_SettingFileList(i).Name = file.Name
                If UTY_CheckXlsExtension(GLB_SettingFileList(i).Path) Then
                    '-------------------
                    'Excelファイル
                    '-------------------
                    document = New DSOFile.OleDocumentProperties
                    Try
                        ' For workbooks, the version is the document's revision number. If that is
                        ' blank, the last-saved date is used; if there are no summary properties,
                        ' the file's write time is used.
                        document.Open(Glb0.GLB_SettingFileList(i).Path, True, DSOFile.dsoFileOpenOptions.dsoOptionDefault)
                        If document.SummaryProperties Is Nothing Then
                            GLB_SettingFileList(i).Version = CStr(file.LastWriteTime)
                        Else
                            If document.SummaryProperties.RevisionNumber = "" Then
                                GLB_SettingFileList(i).Version = CStr(document.SummaryProperties.DateLastSaved)
                            Else
                                GLB_SettingFileList(i).Version = document.SummaryProperties.RevisionNumber
                            End If
                        End If
                        document.Close()
                    Catch ex As System.Exception
                        GLB_SettingFileList(i).Version = ""
                    Finally
                        ' Runs even when opening the document fails, so DateTime is always filled
                        ' for an existing file.
                        GLB_SettingFileList(i).DateTime = CStr(file.LastWriteTime)
                    End Try
                Else
                    '-------------------
                    'CSVファイル
                    '-------------------
                    tfp = New Microsoft.VisualBasic.FileIO.TextFieldParser(GLB_SettingFileList(i).Path, System.Text.Encoding.GetEncoding(GLB15.rm.GetString("EncordName").ToString()))
                    tfp.HasFieldsEnclosedInQuotes = True
                    tfp.SetDelimiters(",")
                    ' Stops at the first row whose first field is a version marker. If neither
                    ' marker is found, Version keeps whatever value the array element already
                    ' held.
                    While Not tfp.EndOfData
                        fields = tfp.ReadFields()
                        Select Case fields(0)
                            Case "FILE VERSION"
                                ' After a "FILE VERSION" header row, the version is the fourth
                                ' field of the following row.
                                fields = tfp.ReadFields()
                                GLB_SettingFileList(i).Version = fields(3)
                                Exit While
                            Case "#CsvFileVersion"
                                GLB_SettingFileList(i).Version = fields(1)
                                Exit While
                        End Select
                    End While
                    tfp.Close()
                    tfp.Dispose()
                    GLB_SettingFileList(i).DateTime = CStr(file.LastWriteTime)
                End If
            Else
                GLB_SettingFileList(i).Name = Path.GetFileName(GLB_SettingFileList(i).Path)
                GLB_SettingFileList(i).Version = ""
                GLB_SettingFileList(i).DateTime = ""
            End If
        Next
    End Sub

    ''' <summary>DLLバージョン情報取得処理</summary>
    Private Sub GetDllVersion(lstPath As List(Of String))
        Dim i  As Integer   'カウンタ
        Dim j As Integer
        Dim file As FileInfo

        j = 0
        ' Fills the last lstPath.Count slots of the array, which SetVersion enlarged just before;
        ' j walks lstPath from 0.
        For i = GLB_SettingFileListCount - lstPath.Count To GLB_SettingFileListCount - 1
            GLB_SettingFileList(i).Path = lstPath(j)
            If System.IO.File.Exists(GLB_SettingFileList(i).Path) Then
                '----------------
                'ファイル存在あり
                '----------------
                file = My.Computer.FileSystem.GetFileInfo(GLB_SettingFileList(i).Path)
                GLB_SettingFileList(i).Name = file.Name
                Dim fvi As FileVersionInfo =
                    FileVersionInfo.GetVersionInfo(GLB_SettingFileList(i).Path)
                Dim ver As String = ""
                If fvi.FileVersion Is Nothing Then
                    GLB_SettingFileList(i).Version = ""
                Else
                    ver = fvi.FileVersion
                    GLB_SettingFileList(i).Version = Replace(ver, ",", ".")
                End If
                GLB_SettingFileList(i).DateTime = CStr(file.LastWriteTime)
            Else
                '----------------
                'ファイル存在なし
                '----------------
                GLB_SettingFileList(i).Name = Path.GetFileName(GLB_SettingFileList(i).Path)
                GLB_SettingFileList(i).Version = ""
                GLB_SettingFileList(i).DateTime = ""
            End If
            j = j + 1
        Next
    End Sub

    ''' <summary>ソフトウェアバージョン更新</summary>
    ''' <param name="fOnline">[in]オンラインフラグ( True=オンライン、False=オフライン )</param>
    ''' <returns>True=成功,False=失敗</returns>
    Public Function UpVersion(fOnline As Boolean) As Boolean

        Dim sts As Boolean
        Dim ScdTyp As Short
        Dim ScUnit As Short
        Dim ScRes As Long
        Dim ret As Boolean  '制御用戻り

        '初期化
        ret = False

        '--------------------
        'カレントエンコーダ名
        '--------------------
        'モータ接続されていない時も確実に使用できるように変更
        '初期化
        If fOnline Then
            ' The encoder is looked up from GLB_AbsoUse even when the monitor call fails, so
            ' DefEnc is updated before the error check.
            sts = MSDA_AbsoMon(GLB_AbsoUse, GLB_AbsoStat, GLB_AbsoPosS, GLB_AbsoPosM) <> 0
            DefEnc = UTY_SearchEncoder(GLB_AbsoUse)
            ' Exit Function leaves the function's implicit return value at its default, so a
            ' failed query returns False unless COM_Err(128) is set.
            If sts = False And Not com.COM_Err(128) Then     '取得失敗の場合はエラー
                Exit Function
            End If

            '--------------------
            'カレント外部スケール
            '--------------------
            sts = MSDA_ScaleMon(ScdTyp, ScUnit, ScRes)
            If sts AndAlso Not com.COM_Err(32) Then
                ' A scale type of 0 means no scale is fitted. The Enabled flag is then taken from
                ' the first GLB_DefExSc entry rather than from the monitor.
                If ScdTyp = 0 Then      '003Hの0は「なし」とする
                    DefScale.Initialize()
                    DefScale.Enabled = GLB_DefExSc(0).Enabled
                Else
                    DefScale = UTY_SearchScale(ScdTyp)
                End If
            Else
                DefScale.Initialize()
                If sts = False And Not com.COM_Err(32) Then
                    Exit Function
                End If
            End If
        Else
            ' Without communication, the encoder, scale and motor identification are cleared so
            ' the properties show blanks instead of stale values.
            DefEnc.Name = ""
            DefEnc.Ppr = 0
            DefScale.Initialize()
            GLB_MotModel.Model = ""
            GLB_MotSerialNo = ""
        End If

        ret = True
        Return ret

    End Function

End Module
End Namespace

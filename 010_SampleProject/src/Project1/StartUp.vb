' Main runs the application's startup in a fixed order: it sizes the per-index arrays, sets the
' culture and the resource manager, checks prerequisites, loads definition files, installs data,
' reads INI settings, and then shows the main form as a modal dialog. Every failed check shows a
' localized message box and ends the process with End, so no later step runs. SetCulture must run
' before the first rm.GetString call, because resource lookups use the thread UI culture it sets.
' InstallData relies on rm and on ChgExpandEnvironmentVariables. Shared state lives in
' module-level globals, not in parameters.
Namespace Project1
Module StartUp
    Public Sub Main()

        GLB15.StartDate = Date.Now 'Keep Start Date

        Dim aaaa As Integer = 0

        ' The loop runs 0 To 16 inclusive, which is 17 entries. ReDim with 512 gives each inner
        ' array 513 elements, indexed 0 to 512.
        For aaaa = 0 To 16
            ReDim GLB_PopStepInEEP(aaaa).PopStep(512)
            ReDim GLB_PopParam16InEEP(aaaa).PopParam16(512)
            ReDim GLB_PopParam32InEEP(aaaa).PopParam32(512)
        Next


        Application.EnableVisualStyles()
        ' Mono's System.Data lacks the ODBC metadata GetSchema reads; this exe carries it.
        AddHandler AppDomain.CurrentDomain.ResourceResolve, Function(s, e) If(e.Name = "System.Data.Odbc.OdbcMetaData.xml", GetType(StartUp).Assembly, Nothing)

        ' temp ファイルの削除 2008/08/22
        Call DelSetupFiles()

        'リソースが十分かチェック 2008/03/13
        If UTY_ResourceIsShort() Then
            End
        End If

        ' This provisional value is replaced later by the result of GLB_CreateComEnable, once
        ' culture and names are loaded.
        GLB_ComEnable = EnumComEnable.UseUsb

        '地域情報をセット
        Call SetCulture()

        'JPN用culture
        JPNCulture = New System.Globalization.CultureInfo("ja-JP", False)

        '文字列
        rm = New System.Resources.ResourceManager(Panaterm.GetType.Namespace + ".MyStrings", Panaterm.GetType.Assembly)

        ' .Net Framework が インストールされていない場合 2015/7/31
        If Not GLB_GetDotNETFrameworkInstallCheck() Then
            ' Messages come out in the culture chosen by SetCulture. End stops the process at
            ' once, so no later step such as InstallData runs.
            MsgBox(rm.GetString("DataNETFrameworkNotInstall"), MsgBoxStyle.OkOnly, rm.GetString("DataAccessCheck"))
            End
        Else
            ' DataAccess がインストールされていない場合
            Dim DataAccessInstallCheck As Glb0.DataAccessInstallCheck = GLB_GetDataAccessInstallCheck()
            ' There are three outcomes: NotInstall and VersionError each end the process, and any
            ' other value lets startup continue.
            If DataAccessInstallCheck = Glb0.DataAccessInstallCheck.NotInstall Then
                MsgBox(rm.GetString("DataAccessNotInstall"), MsgBoxStyle.OkOnly, rm.GetString("DataAccessCheck"))
                End
            ElseIf DataAccessInstallCheck = Glb0.DataAccessInstallCheck.VersionError Then
                MsgBox(rm.GetString("DataAccessVersionError"), MsgBoxStyle.OkOnly, rm.GetString("DataAccessCheck"))
                End
            End If
        End If

        Dim defn As String


        ' Encoder.DEF の読み込み

        ' Encoder.DEFのパスを作成
        defn = Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.Encoder, True)
        FIL_LoadEncoder(defn)

        'CSVファイルキッティング・・・
        FIL_LoadFromResources()

        GLB_WarnNoModelOnGetModel = 0
        GLB_WarnNoModelOnLoadPrm = 1

        GLB_485Enable = 1

        GLB_MaxPort = 4
        STR_CR = vbCrLf
        GLB_StartUpDir = CurDir()

        GLB_UserLevel = 1


        '2007/11/01 地域情報に応じてCurrentUICulture設定処理追加
        '2007/09/21 追加資料本体（を資料に反映）：言語設定
        Try
            '-- Iniファイル読込み --
            'モデル用 言語設定
            defn = UTY_AppFullPath("ini\def\default.DEF5")

            '言語設定し
            'def.DATファイル作成は行わない
            Dim wb As Boolean = False
            ' The first load passes bUpdate True. The English branch below reloads the same file
            ' with bUpdate False.
            Dim bUpdate As Boolean = True

            Void = FIL_LoadName(defn, wb, bUpdate)

            '.NET version >= 2 0 used UTF16
            '.NET version < 2 0 used UTF8
            If rm.GetString("EncordName").ToString = "UTF-16" Then
            Else
                ' English
                '元に戻す
                Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                ' The UI culture is switched to en-US only for FIL_LoadName_EN and restored right
                ' after to the culture picked by SetCulture. Only an "EncordName" resource value
                ' other than "UTF-16" takes this path.
                defn = UTY_AppFullPath("ini\def\default.DEF5")
                bUpdate = False
                Void = FIL_LoadName_EN(defn, bUpdate)

                Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If

        Catch ex As Exception
            ' The UI culture is restored before the error message appears, so the message box and
            ' the exit run under the chosen culture.
            Threading.Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
            End
        End Try


        '通信方式の生成
        GLB_ComEnable = CType(GLB_CreateComEnable(), EnumComEnable)


        ' InstallData can end the process itself when the INI file or the copy list is missing, or
        ' when copying is cancelled.
        InstallData()


        'INIファイルの読込み
        Dim Inif As String

        Inif = UTY_AppFullPath("INI\PANATERM.INI")
        ' The fallback value is used when the key is absent. All five driver-specific visibility
        ' values then start out equal to this one value.
        GLB_FncVisibleINI = GetInifileInt("VisibleFunction", "DefVal", Inif, &H7DFF153F)
        GLB_FncVisible232Driver = GLB_FncVisibleINI
        GLB_FncVisible485Driver = GLB_FncVisibleINI
        GLB_FncVisibleNoDriver = GLB_FncVisibleINI
        GLB_FncVisibleUsbDriver = GLB_FncVisibleINI
        GLB_FncVisibleWifiDriver = GLB_FncVisibleINI   '11E stanby function

        Dim sNumOfRetry As String = ""

        'リトライ回数の取得
        GetInifileString("CommunicationSetting", "NumOfRetry", sNumOfRetry, Inif, "")
        ' The default of "" passed above makes TryParse fail when the key is missing, which gives
        ' 5.
        If Integer.TryParse(sNumOfRetry, GLB_NumOfRetry) = False Then '変換できない場合
            GLB_NumOfRetry = 5  'デフォルト値
        End If
        ' GLB_NumOfRetry holds the parsed or default value when GLB_CreateNumOfRetry is called,
        ' and then it takes that function's return value.
        GLB_NumOfRetry = GLB_CreateNumOfRetry() 'オーバーライド

        UTY_WrLog(rm.GetString("StartUp_StartUp_Main_NextKILL").ToString, 1)

        '現在のフォルダにLOG.txtが生成されてしまう
        'KILL
        Try
            ' Any exception, such as a missing file, is swallowed so that startup continues.
            Kill(UTY_AppDataFullPath("Log.txt"))
        Catch ex As System.Exception
            'ファイルが存在しないなど対応しなくていい例外が発生した時
        End Try

        FrmSysCon.Hide()
        FrmLog.Hide() '2010/1/6

        GLB_FitGain2Call = False
        Panaterm.Font = MiddleFont(False)
        ' ShowDialog blocks until the main form closes. Main then disposes it and returns, which
        ' ends the application.
        Panaterm.ShowDialog()
        Panaterm.Dispose()

    End Sub

    ''' <summary>
    ''' This procedure checks that the INI file exists and that the copy list loads, and it ends the
    ''' process if either check fails. It runs the copy dialog when installation is incomplete. On
    ''' the first run it registers a definition for each stock entry marked SetAble and then stores
    ''' a flag so that later starts skip this step.
    ''' </summary>
    Private Sub InstallData()
        'インストール済みか判断する 2014.02.17
        Dim sDefInstalled As String
        Dim DefStockNo As Integer

        Cursor.Current = Cursors.WaitCursor
        Err.Clear()
        ' From here on, errors are skipped silently until On Error GoTo 0. Only the explicit End
        ' branches stop the procedure.
        On Error Resume Next
        'ディレクトリコピー（appdata->mydocument etc...）

        GLB_CopyAppDataPath = "%AppData%\Lorvolin Industry\PANATERM"
        GLB_OldAppDataPath = "%AppData%\Lorvolin Corporation\PANATERM"

        ' The path holds one %AppData% pair. The helper replaces that pair with the variable's
        ' value.
        GLB_CopyAppDataPath = ChgExpandEnvironmentVariables(GLB_CopyAppDataPath)
        GLB_OldAppDataPath = ChgExpandEnvironmentVariables(GLB_OldAppDataPath)


        GLB_CopyMyDocuPath = "%MyDocu%\Lorvolin Industry\PANATERM"
        ' MyDocu is not an environment variable, so the documents folder is substituted with
        ' Replace instead of the helper.
        GLB_CopyMyDocuPath = Replace(GLB_CopyMyDocuPath, "%MyDocu%", My.Computer.FileSystem.SpecialDirectories.MyDocuments)

        'もし panatem.iniが存在しないか？あるいはcopyファイルリスト呼び出せないならインストールエラー 2013/6/7
        If My.Computer.FileSystem.FileExists(UTY_AppFullPath(GLB_StrIniName)) = False Then

            MsgBox(Replace(rm.GetString("FailedReadFile"), "%FILE%", "PANATERM.INI"), _
                   MsgBoxStyle.OkOnly, rm.GetString("StartUp_StartUp_InstallData_data").ToString)
            Cursor.Current = Cursors.Default
            End
        End If

        If COPY_GetList() = False Then
            MsgBox(Replace(rm.GetString("FailedReadFile"), "%FILE%", "PANATERM.INI"), _
                   MsgBoxStyle.OkOnly, rm.GetString("StartUp_StartUp_InstallData_data").ToString)
            Cursor.Current = Cursors.Default

            End
        End If

        'ファイルコピー をしていないない場合
        If copy.InstallCompleted() = False Then
            Void = FrmLzfDataInst.Execute("", False)

            ' Only the value 2 counts as a finished copy. Any other value is treated as a
            ' cancellation and ends the process.
            If PVT_FileCopied <> 2 Then
                'コピー処理がキャンセルされた場合
                MsgBox(rm.GetString("StartUp_StartUp_InstallData_NotFinish").ToString, _
                       MsgBoxStyle.OkOnly, rm.GetString("StartUp_StartUp_InstallData_data").ToString)
                Cursor.Current = Cursors.Default

                End
            End If
        End If

        sDefInstalled = Get_CreateDefInstalled()
        ' Def.DATファイルの生成
        If "False" = sDefInstalled Then
            Call SKS_SearchStock()

            ' The count comes from SKS_SearchStock. A count of zero runs no iterations, but the
            ' installed flag is still set to True below.
            For DefStockNo = 0 To GLB_DefStockCnt - 1
                If GLB_DefStock(DefStockNo).SetAble Then
                    FrmSeries.AddSeriesDef(GLB_DefStock(DefStockNo).Series, "")
                End If
            Next

            Call Get_SetDefInstalled(True) ' セットアップ済みの場合 2014.02.17

            FrmSeries.Dispose() ' ファイルが生成されたタイミングでDefFolderCntは設定される

        End If
        Cursor.Current = Cursors.Default

        Err.Clear()
        On Error GoTo 0
    End Sub

    '--------------------------------------------------------
    ' temp ファイルの削除 2008/08/22
    '--------------------------------------------------------
    Private Sub DelSetupFiles()

        Dim s As String
        Dim dirTemp As String
        Dim btmp10 As String
        Dim btmp11 As String
        Dim btmp12 As String
        Dim btmp13 As String
        Dim btmp2 As String
        Dim btmp3 As String

        ' The presence of panate1.cab gates all six deletions, so if it is absent, nothing is
        ' deleted. Resume Next lets each Kill of a missing file fail without stopping the rest.
        On Error Resume Next

        dirTemp = Environ("TEMP")
        btmp10 = dirTemp & "\setup.lst"
        btmp11 = dirTemp & "\setup.exe"
        btmp12 = dirTemp & "\setupXP.exe"
        btmp13 = dirTemp & "\panate1.cab"
        btmp2 = dirTemp & "\panate2.cab"
        btmp3 = dirTemp & "\panate3.cab"

        s = Dir(btmp13)
        If s <> "" Then
            Kill(btmp10)
            Kill(btmp11)
            Kill(btmp12)
            Kill(btmp13)
            Kill(btmp2)
            Kill(btmp3)
        End If

    End Sub

    Private Sub SetCulture()
        ' Four culture names are recognized. Any other value, including an empty one, falls back
        ' to en-US.
        Dim sCulture As String = GLB_CreateUICulture()
        '地域情報をセット
        If "en-US" = sCulture Then
            culture = New System.Globalization.CultureInfo("en-US", False)
        ElseIf "zh-CN" = sCulture Then
            culture = New System.Globalization.CultureInfo("zh-CN", False)
        ElseIf "ko-KR" = sCulture Then
            culture = New System.Globalization.CultureInfo("ko-KR", False)
        ElseIf "ja-JP" = sCulture Then
            culture = New System.Globalization.CultureInfo("ja-JP", False)
        Else
            culture = New System.Globalization.CultureInfo("en-US", False)
        End If
        System.Threading.Thread.CurrentThread.CurrentUICulture = culture
        System.Threading.Thread.CurrentThread.CurrentCulture = culture
        ' Setting the defaults as well makes threads created later inherit the same culture, not
        ' only the current thread.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture
        System.Globalization.CultureInfo.DefaultThreadCurrentUICulture = culture

        ' The separator is read from the chosen culture without user overrides; for en-US it is
        ' ".".
        GLB15.DecimalSeparator = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator

    End Sub

    '環境変数値への置換（InputGroupBox等へ渡す文字列）
    Private Function ChgExpandEnvironmentVariables(ByVal Path As String) As String
        ' The code records the 1-based position of every "%", then expands the text between
        ' consecutive pairs of positions. For example, "%TEMP%\a" gives positions 1 and 6, so
        ' "%TEMP%" is passed to Environment.ExpandEnvironmentVariables.
        Dim i As Integer
        Dim bIndex As Integer
        Dim eIndex As Integer
        Dim szIndex(0) As Short
        Dim szCnt As Short
        Dim BasePath As String
        Dim namestr As String
        Dim valstr As String

        BasePath = Path

        If InStr(BasePath, "%") <= 0 Then
            '何もしない
            Return BasePath
        End If

        i = 0
        szCnt = 0
        szIndex(0) = 0
        While (True)
            ' InStr returns 0 when no further "%" exists, which ends the scan. Starting at i + 1
            ' moves past the previous match.
            i = InStr(i + 1, BasePath, "%")
            If i = 0 Then
                Exit While
            End If
            szCnt = szCnt + 1
            ReDim Preserve szIndex(szCnt - 1)
            szIndex(szCnt - 1) = CShort(i)
        End While

        '%の数が2以外は何もしない
        If szCnt <= 1 Then
            ' This returns the path unchanged when it has a single "%". Two or more continue, and
            ' with an odd count the last "%" stays unpaired.
            Return BasePath
        End If

        ' Odd indices close a pair with the index before them, so pairs are (0,1), (2,3) and so
        ' on.
        For i = LBound(szIndex) To UBound(szIndex)
            If (i Mod 2) = 1 Then
                bIndex = szIndex(i - 1)
                eIndex = szIndex(i)
                namestr = Mid$(BasePath, bIndex, eIndex - bIndex + 1)
                valstr = System.Environment.ExpandEnvironmentVariables(namestr)
                ' Replace substitutes every occurrence of the token. Unknown variable names come
                ' back from ExpandEnvironmentVariables unchanged.
                BasePath = Replace(BasePath, namestr, valstr)              '環境変数値に置換
            End If
        Next

        Return BasePath
    End Function

End Module
End Namespace

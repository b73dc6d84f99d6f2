' Loads the trial-run default workbook into the global setting tables, at most once until a load
' succeeds. CSV_GetTrialRunData builds the path under ini\def, resolves it with
' uty.UTY_AppDataFullPath and calls FIL_LoadTrialRunData. That function opens the workbook with
' XlsFieldParser, empties every global table, then reads group by group and row by row. Each row
' goes to LoadGetSelretiaData with its group name. The loaded flags in LoadF are set only after a
' successful load.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil
#Region "ﾄﾗｲｱﾙﾗﾝ(N101)初期値ファイル読込み処理"
    ''' <summary>
    ''' JOG動作(N401)試験グループ情報セット
    ''' </summary>
    ''' <returns>True=OK/False=NG</returns>
    Public Function CSV_GetTrialRunData() As Boolean
        Dim Fpath As String

        ' Starting at False means any early exit reports failure.
        CSV_GetTrialRunData = False

        ''JOG動作(N401)の初期補償CSVが読み込まれていないかチェック
        If (LoadF.TrialRun = False) Then
            '初期値ファイル読み込み
            Fpath = "ini\def\" & GLB_GetDefFilePath(DefFilePrm.TrialRun, True)
            ' On failure the flags stay False, so the next call tries the load again.
            If (FIL_LoadTrialRunData(uty.UTY_AppDataFullPath(Fpath)) = False) Then Exit Function
            ' The flags are set only after a successful load, so later calls skip reading the
            ' file. One load marks both the trial-run and the SPSR data as loaded.
            LoadF.TrialRun = True
            ''初期補償CSVが読み込み済の場合
            LoadF.Spsr = True
        End If

        ' This also returns True when the data was already loaded and nothing was read.
        CSV_GetTrialRunData = True
    End Function

    ''' <summary>
    ''' JOG動作(N401)CSVファイル読込み
    ''' </summary>
    ''' <param name="fName">CSVファイルのパス</param>
    ''' <returns>True=OK/False=NG</returns>
    ''' <remarks>CSVの内容のチェック処理を追加 -> XLSファイルから読み込みに修正</remarks>
    Private Function FIL_LoadTrialRunData(ByRef FName As String) As Boolean
        Dim Gr As String
        Dim Tmp() As String
        Dim LineNum As Integer
        Dim XlsFP As New XlsFieldParser()

        FIL_LoadTrialRunData = False

        Try
            Err.Clear()    '---エラー情報クリア

            ''---CSVファイル存在チェック
            If (My.Computer.FileSystem.FileExists(FName) = False) Then
                ' A missing file fails only if GLB_ReGetDefFilePath also returns False. Only then
                ' is the error logged.
                If (GLB_ReGetDefFilePath(FName) = False) Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, logKindEnum.KIND_ERR)
                    Exit Function
                End If
            End If

            ''初期化
            XlsFP = New XlsFieldParser

            ''エクセルライブラリの利用
            If (XlsFP.XLSOpen(FName) = False) Then
                Exit Function
            ElseIf XlsFP.GetSheetNemeList() = False Then
                Exit Function
            End If

            'エラーチェック処理を追加
            If (Err.Number <> 0) Then
                ' A nonzero Err.Number left by the open steps counts as a load failure, even
                ' though no exception was thrown.
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, logKindEnum.KIND_ERR)
                Exit Function
            Else
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, logKindEnum.KIND_ERR)
            End If

            'ｶｰｿﾙ変更
            Cursor.Current = Cursors.WaitCursor

            ''JOG動作(N401)で使用する初期化
            GLB_TesJogSettingCount = 0                          '設定数
            ' Each table is reset to count 0 with one initialized element. Rows from the sheet
            ' then fill empty tables, and index 0 exists even when a group has no rows.
            ReDim GLB_TesJogSetting(GLB_TesJogSettingCount)
            GLB_TesJogSetting(0).Initialize()

            ''保護パラメータ(N402)で使用する初期化
            GLB_TesProtectSettingCount = 0                          '設定数
            ReDim GLB_TesProtectSetting(GLB_TesProtectSettingCount)
            GLB_TesProtectSetting(0).Initialize()

            ''ユーティリティ + N402で使用する初期化
            GLB_TeuSettingCount = 0                          '設定数
            ReDim GLB_TeuSetting(GLB_TeuSettingCount)
            GLB_TeuSetting(0).Initialize()

            ''ユーティリティ保護パラメータで使用する初期化
            GLB_TeuProtectSettingCount = 0                          '設定数
            ReDim GLB_TeuProtectSetting(GLB_TeuProtectSettingCount)
            GLB_TeuProtectSetting(0).Initialize()

            ''N401(グループ0)以外で使用する初期化
            GLB_SelretiaErrBitCount = 0
            ReDim GLB_SelretiaErrBit(GLB_SelretiaErrBitCount)
            GLB_SelretiaErrBit(0).Initialize()
            '監視間隔
            GLB_TeTimer1Interval = 100

            ''SPSR有効判断で使用する初期化
            GLB_SpsrUseCheckCount = 0
            ReDim GLB_SpsrUseCheck(GLB_SpsrUseCheckCount)
            GLB_SpsrUseCheck(0).Initialize()

            ''SPSR振動抑制(N408)で使用する初期化
            GLB_SpsrProtectSettingCount = 0                          '設定数
            ReDim GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount)
            GLB_SpsrProtectSetting(0).Initialize()

            ''FG稼働調整(N405)で使用する初期化
            GLB_FG_SettingCount = 0
            ReDim GLB_FG_TeuSetting(GLB_FG_SettingCount)
            GLB_FG_TeuSetting(0).Initialize()

            ' The outer loop takes one group name per pass and stops at the "CSV END" marker or on
            ' an error.
            Do
                Gr = XlsFP.GetDataDiscernment()
                If Err.Number <> 0 OrElse Gr = "CSV END" Then
                    Exit Do
                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Gr, logKindEnum.KIND_DATA)
                ' The inner loop reads the rows of the current group. It stops when the first
                ' field is "CSV END" or Err.Number becomes nonzero.
                Do
                    ''項目に分割
                    Tmp = XlsFP.ReadFields()
                    If Tmp(0) = "CSV END" Then Exit Do

                    ' LineNum is reset to 0 before each row is handed over.
                    LineNum = 0

                    LoadGetSelretiaData(Tmp, LineNum, Gr)

                    ''最終行まで読み込んだか？
                Loop Until Err.Number <> 0
            Loop

            ''正常終了
            FIL_LoadTrialRunData = True

        Catch ex As Exception
            ''レイアウトエラー
            FIL_LoadTrialRunData = False

        Finally
            ''ファイルクローズ
            If Not IsNothing(XlsFP) Then
                ' Finally closes and disposes the parser on every path, including early exits and
                ' caught exceptions.
                XlsFP.Close()
                XlsFP.Dispose()
            End If
        End Try

        ''カーソルを戻す
        Cursor.Current = Cursors.Default

    End Function
#End Region

End Module
End Namespace

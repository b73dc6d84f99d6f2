' Loads the setup wizard definitions from a spreadsheet-style CSV file into the global wizard
' tables. It also loads the pin assignment file when the monitor data has not been loaded yet.
' CSV_GetWizardParameter runs these loads once and then caches success in LoadF.SetupWizard, so
' later calls return True without reading again. FIL_LoadWizardParam resets every wizard table,
' then walks the file group by group, handing each row and its group identifier to
' LoadGetWizardParam.
Namespace Project1
Partial Module CsvFil

#Region "セットアップウィザード"

#Region "パラメータ読込"
    '**************************************************
    '   Function:   CSV_GetWizardParameter
    '   Input:      None
    '   Output:     True: OK
    '               False: NG
    '   Function:   MRのセットアップウィザードファイルから登録値を取得する
    '***************************************************
    Public Function CSV_GetWizardParameter() As Boolean
        ' False is the default, so each early Exit Function reports failure.
        CSV_GetWizardParameter = False

        ' The flag is set only after every required load succeeds, so a failed attempt is retried
        ' on the next call.
        If Not LoadF.SetupWizard Then
            ' The full path is the application data folder plus "ini\def\" plus the definition
            ' file path that Glb0 returns for the setup wizard entry.
            If Not FIL_LoadWizardParam(uty.UTY_AppDataFullPath("ini\def\" & Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.SetupWizard, True))) Then
                Exit Function
            End If

            ' Pin assignments are read here only if the monitor load has not already brought them
            ' in.
            If Not LoadF.Monitor Then
                If Not FIL_LoadPinAssign(uty.UTY_AppDataFullPath("ini\def\" & Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.PinAssign, True))) Then
                    Exit Function
                End If
            End If

            ' Marks the wizard data as loaded, so later calls skip both file reads.
            LoadF.SetupWizard = True
        End If

        CSV_GetWizardParameter = True
    End Function

    '****************************************************************************
    '   機能     : セットアップウィザードファイルから登録値を取得・格納します.
    '   書式     : FIL_LoadWizardParam(ByRef FName As String) as boolean
    '   引数     : [I/ ]String FName 読込CSVファイル名[フルパス]
    '   返値     : True: OK, False: NG
    '****************************************************************************
    Private Function FIL_LoadWizardParam(ByRef FName As String) As Boolean
        Dim cls As New XlsFieldParser

        ' Any early exit from the checks below returns False.
        FIL_LoadWizardParam = False

        Try
            ' Clears the legacy error state so that the Err.Number checks below see only errors
            ' raised during this load.
            Call Err.Clear()

            '===================================================
            ' セットアップウィザードファイル存在チェック
            '===================================================
            If Not My.Computer.FileSystem.FileExists(FName) Then
                'ファイルが無いときはデフォルトファイルを再取得してみる
                If Not Glb0.GLB_ReGetDefFilePath(FName) Then
                    ' The file is reported as missing only when re-fetching the default file path
                    ' also fails.
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                    Exit Function
                End If
            End If

            '-- Xls open
            If Not cls.XLSOpen(FName) Then
                Exit Function
            End If

            '-- Xls ｼｰﾄ名称ﾘｽﾄの取得
            If Not cls.GetSheetNemeList Then
                Exit Function
            End If

            '対象ファイルオープン
            If (Err.Number <> 0) Then
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                Exit Function
            End If

            ' Reaching this line means the file opened and its sheet name list was read without
            ' error.
            Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            '========================================================================
            '   Error表示の初期化
            '========================================================================
            GLB_WizardErrorCount = 0
            ' ReDim with index 0 leaves a one-element array, so slot 0 exists and is initialized
            ' while the count stays 0. Each table below is reset the same way, so a reload
            ' replaces earlier data instead of adding to it.
            ReDim GLB_WizardError(GLB_WizardErrorCount)
            Call GLB_WizardError(GLB_WizardErrorCount).Initialize()

            GLB_WizardSettingCount = 0
            ReDim GLB_WizardSetting(GLB_WizardSettingCount)
            Call GLB_WizardSetting(GLB_WizardSettingCount).Initialize()

            GLB_WizardMonitorCount = 0
            ReDim GLB_WizardMonitor(GLB_WizardMonitorCount)
            Call GLB_WizardMonitor(GLB_WizardMonitorCount).Initialize()

            GLB_WizardStringCount = 0
            ReDim GLB_WizardString(GLB_WizardStringCount)
            Call GLB_WizardString(GLB_WizardStringCount).Initialize()

            GLB_WizardEncoderTypeCount = 0
            ReDim GLB_WizardEncoderType(GLB_WizardEncoderTypeCount)
            Call GLB_WizardEncoderType(GLB_WizardEncoderTypeCount).Initialize()

            ' This entry is initialized directly, with no count or ReDim.
            Call GLB_WizardEncoderTypeString.Initialize()

            GLB_WizardElectricGearRatioStringCount = 0
            ReDim GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount)
            Call GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).Initialize()

            GLB_WizardAnalogCommandStringCount = 0
            ReDim GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount)
            Call GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).Initialize()

            GLB_WizardTorqueVelocityLimitStringCount = 0
            ReDim GLB_WizardTorqueVelocityLimitString(GLB_WizardTorqueVelocityLimitStringCount)
            Call GLB_WizardTorqueVelocityLimitString(GLB_WizardTorqueVelocityLimitStringCount).Initialize()

            GLB_WizardVelocityInternalCommandStringCount = 0
            ReDim GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount)
            Call GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).Initialine()

            '===================================================
            '   識別子を取得しロード処理プロシジャに渡す
            '===================================================
            Dim field As String() '読込Ｆフィールド格納用
            Dim index As Integer
            Dim groupname As String '識別子

            ' The outer loop reads one group identifier at a time and stops at the "CSV END"
            ' marker or when an error is raised.
            Do
                '-- 識別子の取得
                groupname = cls.GetDataDiscernment
                If (Err.Number <> 0 OrElse groupname = "CSV END") Then
                    Exit Do '終了処理へ
                Else
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString + groupname, 1)
                End If

                '===========================================================
                '   スタートアップファイル読込処理   ここから
                '===========================================================
                Do
                    '--ファイルから読込
                    field = cls.ReadFields()

                    ' A row whose first field is "CSV END" closes the current group, and control
                    ' returns to the outer loop for the next identifier.
                    If field(0) = "CSV END" Then
                        Exit Do
                    End If

                    ' index is reset to 0 before each row, so every row starts from the same
                    ' value.
                    index = 0 'clrFlg:Flg New_Data:Y/Old_Data:N

                    ' Each row is passed together with the identifier of the group it belongs to,
                    ' which lets LoadGetWizardParam route it.
                    Call LoadGetWizardParam(field, index, groupname)
                Loop While (Err.Number = 0)
            Loop


            '正常終了時のみのパス
            FIL_LoadWizardParam = True
        Catch exc As Exception
            ' Any exception raised while opening or parsing makes the load report failure.
            FIL_LoadWizardParam = False
        Finally
            ' The parser is closed and disposed on both success and exception, so the file handle
            ' is released.
            If Not IsNothing(cls) Then
                Call cls.Close()
                Call cls.Dispose()
            End If
        End Try

        ' Puts back the normal cursor that was switched to the wait cursor before parsing began.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Function

#End Region

#End Region

End Module
End Namespace

' Loads two definition workbooks, one for automatic gain tuning and one for fit gain 2, into
' module-level global tables that the rest of the program reads. Each loader checks that the file
' exists, falling back to Glb0.GLB_ReGetDefFilePath, and opens it through XlsFieldParser. It then
' resets every target table to a single initialized slot with a zero count and reads groups until
' the "CSV END" marker, handing each row to a per-group dispatcher. The auto-gain loader records
' in LanguageAutoGain which language folder its file came from. The fit gain 2 loader uses that
' value to pick its own file, and when its path has to be re-resolved it reloads the auto-gain
' file from the matching language folder first.
Option Strict Off
Option Explicit On

Imports System.Text

Namespace Project1
Partial Module CsvFil
#Region "FIL_LOAD内部変数"
#End Region

#Region "自動ゲインチューニング用ファイル内容"
    ''' <summary>
    '''自動ゲインチューニング用ファイル内容を取り込む
    ''' </summary>
    ''' <param name="FName">ファイル名称</param>
    ''' <returns>True:終了 False:中断</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function FIL_LoadAutoGainTuningData(ByRef FName As String) As Boolean
        ' The parser is created before Try so the Finally block can close and dispose it on every
        ' path, including each early Exit Function inside Try.
        Dim parser As New XlsFieldParser
        Dim Fields() As String
        Dim F As Integer
        Dim D3 As String

        ' False is the default result, so every early Exit Function reports the load as
        ' interrupted.
        FIL_LoadAutoGainTuningData = False

        Try
            ' Err is cleared because the read loop below stops on a non-zero Err.Number.
            ' LanguageAutoGain is emptied so a language recorded by an earlier load is not reused
            ' by FIL_LoadFitGain2Data.
            Err.Clear()
            LanguageAutoGain = ""

            If My.Computer.FileSystem.FileExists(FName) = False Then
                If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                    Exit Function
                End If
            End If

            ' The checks run in this order: the resource language folder first, then "en\", then
            ' "ja\". For example, a path containing "ja\" but not the resource value records
            ' "ja\". If nothing matches, LanguageAutoGain stays empty and FIL_LoadFitGain2Data
            ' skips its path substitution.
            If FName.Contains(rm.GetString("defFileLanguage")) Then
                LanguageAutoGain = rm.GetString("defFileLanguage")
            ElseIf FName.Contains("en\") Then
                LanguageAutoGain = "en\"
            ElseIf FName.Contains("ja\") Then
                LanguageAutoGain = "ja\"
            End If

            ' A failed open or sheet listing returns False without a log line here. A non-zero
            ' Err.Number after them is logged as a load failure.
            If parser.XLSOpen(FName) = False Then Exit Function
            If parser.GetSheetNemeList() = False Then Exit Function
            If Err.Number <> 0 Then FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4) : Exit Function
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)

            ' The wait cursor is set only after the early exits. It is restored after End Try,
            ' which is reached on both the normal path and the caught-exception path.
            Cursor.Current = Cursors.WaitCursor
            ' Every table is reset the same way: its count is set to 0 and it is ReDimmed to one
            ' element at index 0, which is then initialized. Right after a reset, array length is
            ' therefore one more than the count and cannot stand in for it.
            GLB_AutoTuningExplanationMessageCount = 0
            ReDim GLB_AutoTuningExplanationMessage(GLB_AutoTuningExplanationMessageCount)
            GLB_AutoTuningExplanationMessage(0).Initialize()
            GLB_AutoTuningCommandInterval = 0
            GLB_RealtimeAutoTuningParameterCount = 0
            ReDim GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount)
            GLB_RealtimeAutoTuningParameter(0).Initialize()
            'オートチューニング設定-ゲインテーブル
            GLB_RealtimeAutoTuningGainTableCount = 0
            ReDim GLB_RealtimeAutoTuningGainTable(GLB_RealtimeAutoTuningGainTableCount)
            GLB_RealtimeAutoTuningGainTable(0).Initialize()
            'オートチューニング設定-＜カスタムビット>
            GLB_RealtimeAutoTuningCustomBitDefCount = 0
            ReDim GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount)
            GLB_RealtimeAutoTuningCustomBitDef(0).Initialize()
            'オートチューニング設定-コマンドNo
            GLB_RealtimeAutoTuningCustomNo = 0
            'オートチューニング設定-コマンドデータ
            GLB_RealtimeAutoTuningCommandFormatCount = 0
            ReDim GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount)
            ' GLB_autotune_data is sized from the same count as
            ' GLB_RealtimeAutoTuningCommandFormat, so the two start with matching indices.
            ReDim GLB_autotune_data(GLB_RealtimeAutoTuningCommandFormatCount)
            GLB_RealtimeAutoTuningCommandFormat(0).Initialize()
            GLB_autotune_data(0) = Nothing

            GLB_AdaptiveFilterUpdateParameterCount = 0
            ReDim GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount)
            GLB_AdaptiveFilterUpdateParameter(0).Initialize()
            GLB_GainTuningParameterCount = 0
            ReDim GLB_GainTuningParameter(GLB_GainTuningParameterCount)
            GLB_GainTuningParameter(0).Initialize()
            ' -1 marks that no tuning parameter is selected yet.
            GLB_GainTuningParameter_SelectIndex = -1    'Ｖ2チューニングパラメータ選択インデックス

            GLB_RealtimeAutoTuningSpeedFormat.Initialize()
            GLB_RealtimeAutoTuningMeasureModeCount = 0
            ReDim GLB_RealtimeAutoTuningMeasureMode(GLB_RealtimeAutoTuningMeasureModeCount)
            GLB_RealtimeAutoTuningMeasureMode(0).Initialize()
            GLB_OscillationDetectionLevel = Nothing
            GLB_FitGainParameterCount = 0
            ReDim GLB_FitGainParameter(GLB_FitGainParameterCount)
            GLB_FitGainParameter(0).Initialize()
            GLB_FitGainCombo1Count = 0
            ReDim GLB_FitGainCombo1(GLB_FitGainCombo1Count)
            GLB_FitGainCombo1(0) = ""
            GLB_FitGainCombo2Count = 0
            ReDim GLB_FitGainCombo2(GLB_FitGainCombo2Count)
            GLB_FitGainCombo2(0) = ""
            GLB_FitGainCombo3Count = 0
            ReDim GLB_FitGainCombo3(GLB_FitGainCombo3Count)
            GLB_FitGainCombo3(0) = ""
            GLB_FitGainStepNameCount = 0
            ReDim GLB_FitGainStepName(GLB_FitGainStepNameCount)
            GLB_FitGainStepName(0).Initialize()
            GLB_FitGainForcedChangeCount = 0
            ReDim GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount)
            GLB_FitGainForcedChange(0).Initialize()
            GLB_FitGainStep1Count = 0
            ReDim GLB_FitGainStep1(GLB_FitGainStep1Count)
            GLB_FitGainStep1(0).Initialize()
            GLB_FitGainStep2Count = 0
            ReDim GLB_FitGainStep2(GLB_FitGainStep2Count)
            GLB_FitGainStep2(0).Initialize()
            GLB_FitGainStep4Count = 0
            ReDim GLB_FitGainStep4(GLB_FitGainStep4Count)
            GLB_FitGainStep4(0).Initialize(3)
            ' The outer loop reads a group name into D3, and the inner loop reads that group's
            ' rows. A row whose first field is "CSV END" jumps back to TOP_READ to fetch the next
            ' group. A group name of "CSV END" or a non-zero Err.Number ends the outer loop.
            Do
TOP_READ:
                D3 = parser.GetDataDiscernment
                If Err.Number <> 0 Then Exit Do
                If D3 = "CSV END" Then Exit Do
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString + D3, 1)
                Do
                    Fields = parser.ReadFields
                    If Fields(0) = "CSV END" Then GoTo TOP_READ
                    ' F is reset to 0 for every row before the row, its group name and F are
                    ' passed to LoadGetGainData.
                    F = 0
                    LoadGetGainData(Fields, F, D3)
                    If Err.Number <> 0 Then Exit Do 'エラーの場合（仮）
                Loop
            Loop
            ' GLB_autotune_data is padded to at least indices 0 through 22, with zeros from the
            ' command format count onward. For example, a count of 5 keeps entries 0–4 and sets
            ' 5–22 to 0. A count above 22 leaves the array as loaded.
            If GLB_RealtimeAutoTuningCommandFormatCount <= 22 Then
                ReDim Preserve GLB_autotune_data(22)
                For q As Integer = GLB_RealtimeAutoTuningCommandFormatCount To 22
                    GLB_autotune_data(q) = 0
                Next
            End If
            FIL_LoadAutoGainTuningData = True
        Catch ex As Exception
            FIL_LoadAutoGainTuningData = False
        Finally
            If IsNothing(parser) = False Then
                parser.Close()
                parser.Dispose()
            End If
        End Try
        Cursor.Current = Cursors.Default

    End Function
#End Region

#Region "フィットゲイン２用ファイル内容"
    ''' <summary>
    '''フィットゲイン２用ファイル内容を取り込む
    ''' </summary>
    ''' <param name="FName">ファイル名称</param>
    ''' <returns>True:終了 False:中断</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function FIL_LoadFitGain2Data(ByRef FName As String) As Boolean
        Dim parser As New XlsFieldParser
        Dim Fields() As String
        Dim F As Integer
        Dim D3 As String
        ' As in the auto-gain loader, False is the default so every early exit reports
        ' interruption.
        FIL_LoadFitGain2Data = False

        Try
            Err.Clear()

            ' When the auto-gain data is flagged as loaded and a language was recorded, the
            ' resource language folder in FName is replaced by that language. This keeps both
            ' files in the same language folder. FName is ByRef, so the caller sees the changed
            ' path.
            If LoadF.AutoGainTuning Then
                If LanguageAutoGain <> "" Then
                    FName = FName.Replace(rm.GetString("defFileLanguage"), LanguageAutoGain)
                End If
            End If

            ' When the file is missing but GLB_ReGetDefFilePath succeeds, the auto-gain definition
            ' path under "ini\def\" is rebuilt with whichever of "en\" or "ja\" FName contains. If
            ' FName holds neither, the load stops with False.
            If My.Computer.FileSystem.FileExists(FName) = False Then
                If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                    Exit Function
                Else
                    Dim AutoGainTuningPath As String = ""
                    Dim AutoGainTuningFullPath As String = uty.UTY_AppDataFullPath(("ini\def\" + Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.AutoGainTuning, True)))
                    If FName.Contains("en\") Then
                        AutoGainTuningPath = AutoGainTuningFullPath.Replace(rm.GetString("defFileLanguage"), "en\")
                    ElseIf FName.Contains("ja\") Then
                        AutoGainTuningPath = AutoGainTuningFullPath.Replace(rm.GetString("defFileLanguage"), "ja\")
                    Else
                        Exit Function
                    End If

                    ' The loaded flag is cleared during the reload and set again only when the
                    ' reload succeeds, so a failed reload leaves LoadF.AutoGainTuning False. The
                    ' reload also refreshes LanguageAutoGain.
                    LoadF.AutoGainTuning = False
                    If FIL_LoadAutoGainTuningData(AutoGainTuningPath) = False Then
                        Exit Function
                    End If
                    LoadF.AutoGainTuning = True
                End If
            End If

            If parser.XLSOpen(FName) = False Then Exit Function
            If parser.GetSheetNemeList() = False Then Exit Function
            If Err.Number <> 0 Then FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4) : Exit Function
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)

            Cursor.Current = Cursors.WaitCursor
            ' The fit gain 2 tables are reset the same way as the auto-gain tables. List-backed
            ' tables get new empty lists instead of a placeholder element.
            GLB_FG2_MoterType = FG2_MoterType.Set_Normal
            GLB_FG2_Step2LinearCount = 0
            ReDim GLB_FG2_Step2Linear(GLB_FG2_Step2LinearCount)
            GLB_FG2_Step2Linear(0).Initialize()
            GLB_FitGain2SolutionCount = 0
            ReDim GLB_FitGain2Solution(GLB_FitGain2SolutionCount)
            GLB_FitGain2Solution(0).Initialize()
            GLB_FitGain2ModeCount = 0
            ReDim GLB_FitGain2Mode(GLB_FitGain2ModeCount)
            GLB_FitGain2Mode(0).Initialize()
            'フィットゲイン2設定-機種選択
            GLB_FitGain2MachCount = 0
            ReDim GLB_FitGain2Mach(GLB_FitGain2MachCount)
            GLB_FitGain2Mach(0).Initialize()
            GLB_FitGain2ParameterCount = 0
            ReDim GLB_FitGain2Parameter(GLB_FitGain2ParameterCount)
            GLB_FitGain2Parameter(0).Initialize()
            GLB_FitGain2StepNameCount = 0
            ReDim GLB_FitGain2StepName(GLB_FitGain2StepNameCount)
            GLB_FitGain2StepName(0).Initialize()
            GLB_FitGain2Step1Count = 0
            ReDim GLB_FitGain2Step1(GLB_FitGain2Step1Count)
            GLB_FitGain2Step1(0).Initialize()
            GLB_FitGain2Step2Count = 0
            ReDim GLB_FitGain2Step2(GLB_FitGain2Step2Count)
            GLB_FitGain2Step2(0).Initialize()
            GLB_FitGain2Step5Count = 0
            ReDim GLB_FitGain2Step5(GLB_FitGain2Step5Count)
            GLB_FitGain2Step5(0).Initialize(3)
            GLB_FitGain2Step5DisplayCount = 0
            ' GLB_FitGain2Step5Display is not ReDimmed here. Its indices 0–3 are initialized in
            ' place, so the array must already hold at least four elements.
            For MID As Integer = 0 To 3
                GLB_FitGain2Step5Display(MID).Initialize()
            Next
            GLB_FitGain2Step5OptionCount = 0
            ReDim GLB_FitGain2Step5Option(GLB_FitGain2Step5OptionCount)
            GLB_FitGain2Step5Option(0).Initialize()
            GLB_FG_UpdateParaCount = 0
            GLB_FG_UpdatePara = New List(Of GainTuningParameter)
            GLB_FitGainTwoStageTorqueFilterCount = 0
            GLB_FitGainTwoStageTorqueFilter = New List(Of FitGainTwoStageTorqueFilter)
            GLB_FitGainResponsePatternNoCount = 0
            GLB_FitGainResponsePattern = New List(Of FitGainResponsePattern)
            GLB_FitGainTables = New List(Of FitGainTables)
            ' These defaults are set before any row is read. The velocity control cycle is half
            ' the position control cycle.
            GLB_FitGainVibrationTimes = 32767
            GLB_PosControlCycle = 0.0001666
            GLB_VelControlCycle = 0.0000833
            ' GLB_FrictionCount starts at MaxDataIX, not at 0 like the other counts.
            GLB_FrictionCount = MaxDataIX 'データ行の行数の最大値(補間グラフ　Ｖ次数0～10)
            GLB_FitGainDepthMargin = Nothing

            'フィットゲイン2設定-開始条件ステップ1-4
            GLB_FitGain2StartStepNameCount = 0
            ReDim GLB_FitGain2StartStepName(GLB_FitGain2StartStepNameCount)
            GLB_FitGain2StartStepName(0).Initialize()
            GLB_FitGainStartCount = 0
            ReDim GLB_FitGainStart(GLB_FitGainStartCount)
            GLB_FitGainStart(0).Initialize()
            'フィットゲイン2設定-開始条件ステップ1-4：開始条件なし / 開始させるテスト
            GLB_FitGain2StartPara.Initialize()
            'フィットゲイン2設定-指令選択ステップ1
            GLB_FitGain2Step1OptionCount = 0
            ReDim GLB_FitGain2Step1Option(GLB_FitGain2Step1OptionCount)
            GLB_FitGain2Step1Option(0).Initialize()
            'フィットゲイン2設定-強制変更ステップ1
            GLB_FitGain2ForcedChangeCount = 0
            ReDim GLB_FitGain2ForcedChange(GLB_FitGain2ForcedChangeCount)
            GLB_FitGain2ForcedChange(0).Initialize()

            ' This is the same group and row loop as the auto-gain loader, but each row is
            ' dispatched to LoadGetFitGain2Data.
            Do
TOP_READ:
                D3 = parser.GetDataDiscernment
                If Err.Number <> 0 Then Exit Do
                If D3 = "CSV END" Then Exit Do
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString + D3, 1)
                Do
                    Fields = parser.ReadFields
                    If Fields(0) = "CSV END" Then GoTo TOP_READ
                    F = 0
                    LoadGetFitGain2Data(Fields, F, D3)
                    If Err.Number <> 0 Then Exit Do 'エラーの場合（仮）
                Loop
            Loop
            ' True is returned once the read loop ends, including when it ends because Err.Number
            ' was set. Only a thrown exception turns the result to False here.
            FIL_LoadFitGain2Data = True
        Catch ex As Exception
            FIL_LoadFitGain2Data = False
        Finally
            If IsNothing(parser) = False Then
                parser.Close()
                parser.Dispose()
            End If
        End Try
        ' The cursor is restored outside Try, after both the normal path and the caught-exception
        ' path.
        Cursor.Current = Cursors.Default

    End Function
#End Region

End Module
End Namespace

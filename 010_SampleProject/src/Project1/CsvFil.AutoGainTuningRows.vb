' Parses one already-split CSV row of servo gain-tuning settings into module-level global tables,
' choosing the table by the section name passed in. Most sections append a record: the array is
' grown with ReDim Preserve to the index held in its count variable, the record is initialized,
' columns are copied by position, and then the count is advanced. Each count is therefore both the
' number of rows read so far and the next free index. A few sections instead overwrite a single
' global value with every row. Option Strict Off is what lets text columns be assigned to numeric
' and Color fields, and be compared with numbers, through implicit conversion.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' GetItem holds one row's fields in column order, and p_Type names the section. On return i
    ''' holds the number of columns consumed, written in Finally. It is Count when the branch
    ''' finishes, including a section name that matches no Case and stores nothing. It is 0 when the
    ''' row is empty or any step throws. A column that must be numeric but isn't is skipped with
    ''' Exit Select, which leaves the Initialize default and moves on to the next column.
    ''' </summary>
    Private Sub LoadGetGainData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)

        Dim j As Integer
        Dim Count As Integer
        ' Starts at 0 so that every early exit (an empty row, a thrown exception) reports 0
        ' columns read through Finally.
        Dim ReadCount As Integer = 0

        Try

            ' Exit Sub inside Try still runs Finally, so i becomes 0 here. A Nothing array throws
            ' on .Length and also ends with 0 via the Catch.
            If GetItem.Length <= 0 Then Exit Sub

            ' Count bounds every column loop below. Each loop exits at the first column index its
            ' Select does not list, so extra trailing columns are ignored.
            Count = GetItem.Length

            Select Case p_Type
                ' Only columns 0 and 1 are used, joined with no separator: " Adjust gain " and "
                ' step by step" become "Adjust gainstep by step" after Trim. Any separator must
                ' therefore be inside the text.
                Case "AutoTuningExplanationMessage"
                    'Auto gain tuning verの共通メッセージ(複数行可、長い場合はカンマ(,])区切り可)
                    '   ‘＊決められたゲイン調整手順に沿ってゲイン調整を行ってください。,改行

                    ReDim Preserve GLB_AutoTuningExplanationMessage(GLB_AutoTuningExplanationMessageCount)
                    GLB_AutoTuningExplanationMessage(GLB_AutoTuningExplanationMessageCount).Initialize()

                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                GLB_AutoTuningExplanationMessage(GLB_AutoTuningExplanationMessageCount).Message = Trim(GetItem(j))
                            Case 1
                                GLB_AutoTuningExplanationMessage(GLB_AutoTuningExplanationMessageCount).Message &= _
                                    Trim(GetItem(j))
                            Case Else
                                Exit For
                        End Select
                    Next
                    ' Advancing the count after filling keeps it equal to the next free index for
                    ' the following row of this section.
                    GLB_AutoTuningExplanationMessageCount = GLB_AutoTuningExplanationMessageCount + 1

                Case "AutoTuningCommandInterval"
                    j = 0
                    ' A single setting taken from column 0. Every row of this section overwrites
                    ' the previous value rather than appending.
                    GLB_AutoTuningCommandInterval = Trim(GetItem(j))

                Case "RealtimeAutoTuningParameter"
                    ' ReDim Preserve to index Count leaves the array with Count + 1 elements and
                    ' keeps all earlier records.
                    ReDim Preserve GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount)
                    GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).Initialize()

                    For j = 0 To Count - 1

                        Select Case j
                            Case 0
                                GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).Name = Trim(GetItem(j))

                            Case 1
                                GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).DispName = Trim(GetItem(j))

                            Case 2
                                ' Exit Select leaves only the column Select, so the loop continues
                                ' with column 3 and Assortment keeps its Initialize value.
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).Assortment = GetItem(j)

                            Case 3
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).No = GetItem(j)

                            Case 4
                                'OR  9bit:Bitパターン手動設定中  10bit:モード選択手動設定中(※ラジオボタン選択)

                                '9bit    101:振動周波数モード
                                '        10:                手動ノッチフィルタ
                                '        11:                手動ノッチフィルタ
                                '        100:               手動ノッチフィルタ
                                '        9:                 ゲインアップ
                                '10bit  0:共振周波数
                                GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).Kind = Trim(GetItem(j))

                            Case 5
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                ' The flag can only be switched on. "1" or "1.0" both equal 1 once
                                ' converted, while 0, 2 or text leave the Initialize value.
                                If GetItem(j) = 1 Then GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).RealtimeRecv = True

                            Case 6
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningParameter(GLB_RealtimeAutoTuningParameterCount).AutoSetting = GetItem(j)

                            Case Else
                                Exit For

                        End Select
                    Next
                    GLB_RealtimeAutoTuningParameterCount = GLB_RealtimeAutoTuningParameterCount + 1

                Case "RealtimeAutoTuningGainTable"

                    ReDim Preserve GLB_RealtimeAutoTuningGainTable(GLB_RealtimeAutoTuningGainTableCount)
                    GLB_RealtimeAutoTuningGainTable(GLB_RealtimeAutoTuningGainTableCount).Initialize()

                    ' Only the first two columns matter: rigidity setting, then speed frequency. A
                    ' non-numeric cell keeps the default.
                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningGainTable(GLB_RealtimeAutoTuningGainTableCount).RigiditySetting = GetItem(j)

                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningGainTable(GLB_RealtimeAutoTuningGainTableCount).SpeedFrequency = GetItem(j)

                            Case Else
                                Exit For

                        End Select
                    Next
                    GLB_RealtimeAutoTuningGainTableCount = GLB_RealtimeAutoTuningGainTableCount + 1

                Case "RealtimeAutoTuningCustomBitDef"

                    ReDim Preserve GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount)
                    GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount).Initialize()

                    ' Columns 0–2 are fixed fields. From column 3 onward every cell becomes a
                    ' combo item, with item index j − 3.
                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount).Name = Trim(GetItem(j))
                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount).BitNo = GetItem(j)
                            Case 2
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount).BitNumber = GetItem(j)
                            Case Else
                                ' The list ends at the first blank cell. The row "Name,4,2,A,B,,C"
                                ' yields ComboItems {A, B}, and C is never read.
                                If Trim(GetItem(j)) = "" Then Exit For
                                ' Grown one element per item, so after k items ComboItems holds
                                ' exactly k entries. A row with no item columns leaves it as
                                ' Initialize set it.
                                ReDim Preserve GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount).ComboItems(j - 3)
                                GLB_RealtimeAutoTuningCustomBitDef(GLB_RealtimeAutoTuningCustomBitDefCount).ComboItems(j - 3) = Trim(GetItem(j))
                        End Select
                    Next
                    GLB_RealtimeAutoTuningCustomBitDefCount = GLB_RealtimeAutoTuningCustomBitDefCount + 1

                Case "RealtimeAutoTuningCustomNo"
                    j = 0
                    ' Single value from column 0, replaced by each later row of this section.
                    GLB_RealtimeAutoTuningCustomNo = Trim(GetItem(j))

                Case "RealtimeAutoTuningCommandFormat"

                    ReDim Preserve GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount)
                    GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Initialize()

                    ' GLB_autotune_data is grown to the same index and zeroed. Entry k of both
                    ' arrays therefore belongs to the same command row, and the two stay the same
                    ' length.
                    ReDim Preserve GLB_autotune_data(GLB_RealtimeAutoTuningCommandFormatCount)
                    GLB_autotune_data(GLB_RealtimeAutoTuningCommandFormatCount) = 0

                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                'リアルタイムAutoTuningパラメータの参照名称
                                'テーブルや論理条件などではこの名前を使用して定義してください。
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Name = Trim(GetItem(j))
                            Case 1
                                'リアルタイムAutoTuning画面上への表示名称
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).DispName = Trim(GetItem(j))
                            Case 2
                                '単位サイズ(バイト)
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Size = GetItem(j)
                            Case 3
                                '表示書式
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Format = Trim(GetItem(j))
                            Case 4
                                'スケール
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Scale = GetItem(j)
                            Case 5
                                '単位(表示用)
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Unit = Trim(GetItem(j))
                            Case 6
                                '種別	*10bit目   0=「In固定パラメータ」 1=「Out固定パラメータ」
                                'OR  9bit:Bitパターン手動設定中  10bit:モード選択手動設定中(※ラジオボタン選択)
                                '9bit    101:振動周波数モード
                                '        10:                手動ノッチフィルタ
                                '        11:                手動ノッチフィルタ
                                '        100:               手動ノッチフィルタ
                                '        9:                 ゲインアップ
                                '10bit  0:共振周波数
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Kind = Trim(GetItem(j))

                            Case 7
                                '表示位置順
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Order = GetItem(j)
                            Case 8
                                'リミット下限
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).LimitFrom = GetItem(j)
                            Case 9
                                'リミット上限
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).LimitTo = GetItem(j)
                            Case Else
                                Exit For
                        End Select
                    Next

                    'RealtimeAutoTuningGle調整値とRT調整値の定数が異なる対策
                    If GLB_ErrorChangeVersion.Disabled = False Then
                        ' This runs after the column loop, so it replaces the CSV's Format and
                        ' Scale. It applies only to 0-based indexes 17 to 19 (the 18th to 20th
                        ' rows of this section), and only while the flag is enabled and
                        ' GLB_user_use is False for that parameter. For example, row 18 read with
                        ' "##0" and scale 1 ends as "##0.0" and 0.2.
                        If GLB_user_use(GLB_ErrorChangeVersion.Assort, GLB_ErrorChangeVersion.No) = False AndAlso _
                        (GLB_RealtimeAutoTuningCommandFormatCount >= 17 And GLB_RealtimeAutoTuningCommandFormatCount <= 19) Then
                            GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Format = "##0.0"
                            GLB_RealtimeAutoTuningCommandFormat(GLB_RealtimeAutoTuningCommandFormatCount).Scale = 0.2
                        End If
                    End If


                    GLB_RealtimeAutoTuningCommandFormatCount = GLB_RealtimeAutoTuningCommandFormatCount + 1

                Case "RealtimeAutoTuningSpeedFormat"

                    ' One shared record, never Initialize'd here. A later row of this section
                    ' overwrites only the columns it contains, and earlier values survive in the
                    ' rest.
                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                'リアルタイムAutoTuningパラメータの参照名称
                                'テーブルや論理条件などではこの名前を使用して定義してください。
                                GLB_RealtimeAutoTuningSpeedFormat.Name = Trim(GetItem(j))
                            Case 1
                                'リアルタイムAutoTuning画面上への表示名称
                                GLB_RealtimeAutoTuningSpeedFormat.DispName = Trim(GetItem(j))
                            Case 2
                                '単位サイズ(バイト)
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningSpeedFormat.Size = GetItem(j)
                            Case 3
                                '表示書式
                                GLB_RealtimeAutoTuningSpeedFormat.Format = Trim(GetItem(j))
                            Case 4
                                'スケール
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningSpeedFormat.Scale = GetItem(j)
                            Case 5
                                '単位(表示用)
                                GLB_RealtimeAutoTuningSpeedFormat.Unit = Trim(GetItem(j))
                            Case Else
                                Exit For
                        End Select
                    Next

                Case "AdaptiveFilterUpdateParameter"


                    ' The row's first entry is built from columns 0–2. Later column pairs can add
                    ' further entries for the same filter setting.
                    ReDim Preserve GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount)
                    GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).Initialize()

                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).FilterSetting = GetItem(j)
                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).Assortment = GetItem(j)
                            Case 2
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).No = GetItem(j)

                            Case Else
                                ' From column 3, odd columns hold an Assortment that opens a new
                                ' entry and even columns hold that entry's No. For example,
                                ' "3,1,10,2,20" gives entries (3,1,10) and (3,2,20), and the count
                                ' ends two higher.
                                If j Mod 2 = 1 Then

                                    If IsNumeric(GetItem(j)) Then
                                        ' The count is incremented before the ReDim, so the row's
                                        ' first entry stays at the old index and the new one takes
                                        ' the next slot.
                                        GLB_AdaptiveFilterUpdateParameterCount = GLB_AdaptiveFilterUpdateParameterCount + 1

                                        ReDim Preserve GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount)

                                        ' New entries are not passed through Initialize. These
                                        ' three fields get explicit defaults, then FilterSetting
                                        ' is copied from column 0 so that every entry from one row
                                        ' shares it.
                                        GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).FilterSetting = 0
                                        GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).Assortment = -1
                                        GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).No = -1

                                        GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).FilterSetting = GetItem(0)
                                        GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).Assortment = GetItem(j)

                                    End If

                                Else
                                    If IsNumeric(GetItem(j)) Then
                                        ' Sets No on the most recent entry, which is the one
                                        ' opened by the preceding odd column when that column was
                                        ' numeric.
                                        GLB_AdaptiveFilterUpdateParameter(GLB_AdaptiveFilterUpdateParameterCount).No = GetItem(j)
                                    End If
                                End If
                        End Select
                    Next

                    ' This needs at least two columns, because a one-column row throws here and
                    ' reports 0. When column 1 is non-numeric, the count is not advanced, so the
                    ' next row reuses and re-initializes that slot.
                    If IsNumeric(GetItem(1)) = False Then Exit Select

                    GLB_AdaptiveFilterUpdateParameterCount = GLB_AdaptiveFilterUpdateParameterCount + 1

                Case "GainTuningParameter"

                    ReDim Preserve GLB_GainTuningParameter(GLB_GainTuningParameterCount)
                    GLB_GainTuningParameter(GLB_GainTuningParameterCount).Initialize()
                    ' The selection index is reset only when the first parameter row arrives, so
                    ' later rows leave it alone.
                    If GLB_GainTuningParameterCount = 0 Then
                        GLB_GainTuningParameter_SelectIndex = 0
                    End If

                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                GLB_GainTuningParameter(GLB_GainTuningParameterCount).Name = Trim(GetItem(j))
                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_GainTuningParameter(GLB_GainTuningParameterCount).Assortment = GetItem(j)
                            Case 2
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_GainTuningParameter(GLB_GainTuningParameterCount).No = GetItem(j)
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_GainTuningParameterCount = GLB_GainTuningParameterCount + 1

                Case "RealtimeAutoTuningMeasureMode"

                    ReDim Preserve GLB_RealtimeAutoTuningMeasureMode(GLB_RealtimeAutoTuningMeasureModeCount)
                    GLB_RealtimeAutoTuningMeasureMode(GLB_RealtimeAutoTuningMeasureModeCount).Initialize()

                    ' Two columns: a numeric mode value, then its display name.
                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_RealtimeAutoTuningMeasureMode(GLB_RealtimeAutoTuningMeasureModeCount).Mode = GetItem(j)
                            Case 1
                                GLB_RealtimeAutoTuningMeasureMode(GLB_RealtimeAutoTuningMeasureModeCount).Name = Trim(GetItem(j))
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_RealtimeAutoTuningMeasureModeCount = GLB_RealtimeAutoTuningMeasureModeCount + 1

                Case "OscillationDetectionLevel"
                    j = 0
                    ' A non-numeric column 0 leaves the previous level in place.
                    If IsNumeric(GetItem(j)) = False Then Exit Select
                    GLB_OscillationDetectionLevel = GetItem(j)

                Case "FitGainParameter"

                    ReDim Preserve GLB_FitGainParameter(GLB_FitGainParameterCount)
                    GLB_FitGainParameter(GLB_FitGainParameterCount).Initialize()

                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                            ' The empty Case 0 skips column 0 without reaching Case Else, which
                            ' would end the loop before the real fields.
                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainParameter(GLB_FitGainParameterCount).assortment = GetItem(j)
                            Case 2
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainParameter(GLB_FitGainParameterCount).no = GetItem(j)
                            Case 3
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainParameter(GLB_FitGainParameterCount).def = GetItem(j)
                            Case 4
                                'OR  9bit:Bitパターン手動設定中  10bit:モード選択手動設定中(※ラジオボタン選択)
                                '9bit    101:振動周波数モード
                                '        10:                手動ノッチフィルタ
                                '        11:                手動ノッチフィルタ
                                '        100:               手動ノッチフィルタ
                                '        9:                 ゲインアップ
                                '10bit  0:共振周波数
                                GLB_FitGainParameter(GLB_FitGainParameterCount).Kind = Trim(GetItem(j))
                            Case 5
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainParameter(GLB_FitGainParameterCount).order = GetItem(j)
                            Case 6
                                If IsNumeric(GetItem(j)) = True Then
                                    ' As with RealtimeRecv, recv only turns True, and only for a
                                    ' numeric 1.
                                    If GetItem(j) = 1 Then GLB_FitGainParameter(GLB_FitGainParameterCount).recv = True
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_FitGainParameterCount = GLB_FitGainParameterCount + 1

                Case "FitGainCombo1"

                    ' These rows need two columns. Only column 1 is stored and column 0 is
                    ' ignored. A shorter row adds nothing but still reports its column count.
                    If Count < 2 Then Exit Select

                    ReDim Preserve GLB_FitGainCombo1(GLB_FitGainCombo1Count)
                    GLB_FitGainCombo1(GLB_FitGainCombo1Count) = Trim(GetItem(1))
                    GLB_FitGainCombo1Count = GLB_FitGainCombo1Count + 1

                Case "FitGainCombo2"

                    If Count < 2 Then Exit Select

                    ReDim Preserve GLB_FitGainCombo2(GLB_FitGainCombo2Count)
                    GLB_FitGainCombo2(GLB_FitGainCombo2Count) = Trim(GetItem(1))
                    GLB_FitGainCombo2Count = GLB_FitGainCombo2Count + 1

                Case "FitGainCombo3"

                    If Count < 2 Then Exit Select

                    ReDim Preserve GLB_FitGainCombo3(GLB_FitGainCombo3Count)
                    GLB_FitGainCombo3(GLB_FitGainCombo3Count) = Trim(GetItem(1))
                    GLB_FitGainCombo3Count = GLB_FitGainCombo3Count + 1

                Case "FitGainStepName"

                    ReDim Preserve GLB_FitGainStepName(GLB_FitGainStepNameCount)
                    GLB_FitGainStepName(GLB_FitGainStepNameCount).Initialize()

                    ' Step number, title and info text, with a non-numeric step number left at its
                    ' default.
                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStepName(GLB_FitGainStepNameCount).StepNo = GetItem(j)
                            Case 1
                                GLB_FitGainStepName(GLB_FitGainStepNameCount).Title = Trim(GetItem(j))
                            Case 2
                                GLB_FitGainStepName(GLB_FitGainStepNameCount).Info = Trim(GetItem(j))
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_FitGainStepNameCount = GLB_FitGainStepNameCount + 1

                Case "FitGainForcedChange"

                    ReDim Preserve GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount)
                    GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount).Initialize()

                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount).assortment = GetItem(j)
                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount).no = GetItem(j)
                            Case 2
                                ' The type column is kept as trimmed text. Value and exchg are set
                                ' only when numeric.
                                GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount).type = Trim(GetItem(j))
                            Case 3
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount).value = GetItem(j)
                            Case 4
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_FitGainForcedChange(GLB_FitGainForcedChangeCount).exchg = GetItem(j)
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_FitGainForcedChangeCount = GLB_FitGainForcedChangeCount + 1

                Case "FitGainStep1"

                    ReDim Preserve GLB_FitGainStep1(GLB_FitGainStep1Count)
                    GLB_FitGainStep1(GLB_FitGainStep1Count).Initialize()

                    ' Index of the next combo entry within this row. It advances only after a
                    ' label column completes a value/label pair.
                    Dim n As Integer = 0
                    For j = 0 To Count - 1
                        Select Case j
                            Case 0
                                GLB_FitGainStep1(GLB_FitGainStep1Count).name = Trim(GetItem(j))
                            Case 1
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStep1(GLB_FitGainStep1Count).min = GetItem(j)
                            Case 2
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStep1(GLB_FitGainStep1Count).max = GetItem(j)
                            Case 3
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStep1(GLB_FitGainStep1Count).def = GetItem(j)
                            Case 4
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStep1(GLB_FitGainStep1Count).scale = GetItem(j)
                            Case 5
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStep1(GLB_FitGainStep1Count).assortment = GetItem(j)
                            Case 6
                                If IsNumeric(GetItem(j)) = False Then Exit Select
                                GLB_FitGainStep1(GLB_FitGainStep1Count).no = GetItem(j)
                            Case 7
                                ' Compared untrimmed and exactly, so anything other than COMBO in
                                ' column 7 ends the row with no input entries.
                                If GetItem(j) <> "COMBO" Then Exit For
                            Case Else
                                ' From column 8, even columns hold a value and odd columns hold
                                ' its label. "...,COMBO,0,Off,1,On" gives input(0) = No 0, Name
                                ' "0:Off" and input(1) = No 1, Name "1:On".
                                If j Mod 2 = 0 Then  'n=0 n_max=7
                                    If GetItem(j) = "" Then Exit For

                                    ' A blank or non-numeric value ends the list. Entries already
                                    ' read are kept.
                                    If IsNumeric(GetItem(j)) = False Then Exit For
                                    ReDim Preserve GLB_FitGainStep1(GLB_FitGainStep1Count).input(n)
                                    GLB_FitGainStep1(GLB_FitGainStep1Count).input(n).No = GetItem(j)
                                    GLB_FitGainStep1(GLB_FitGainStep1Count).input(n).Name = GetItem(j)
                                Else
                                    ' Labels are appended untrimmed. A value with no following
                                    ' label keeps Name equal to the value alone.
                                    GLB_FitGainStep1(GLB_FitGainStep1Count).input(n).Name &= ":" & GetItem(j)
                                    n += 1
                                End If
                        End Select
                    Next

                    GLB_FitGainStep1Count = GLB_FitGainStep1Count + 1

                Case "FitGainStep2"

                    ' A numeric column 0 starts a new step entry. Otherwise the row continues the
                    ' previous entry's content text.
                    If IsNumeric(GetItem(0)) = True Then

                        ReDim Preserve GLB_FitGainStep2(GLB_FitGainStep2Count)
                        GLB_FitGainStep2(GLB_FitGainStep2Count).Initialize()
                        ' Created once per row and reused for the color column.
                        Dim colConv As New System.Drawing.ColorConverter
                        For j = 0 To Count - 1
                            Select Case j
                                Case 0
                                Case 1
                                    GLB_FitGainStep2(GLB_FitGainStep2Count).Status = Trim(GetItem(j))
                                Case 2
                                    GLB_FitGainStep2(GLB_FitGainStep2Count).Box1 = Trim(GetItem(j))
                                Case 3
                                    GLB_FitGainStep2(GLB_FitGainStep2Count).Box2 = Trim(GetItem(j))
                                Case 4
                                    GLB_FitGainStep2(GLB_FitGainStep2Count).Box3 = Trim(GetItem(j))
                                Case 5
                                    GLB_FitGainStep2(GLB_FitGainStep2Count).Content = Trim(GetItem(j))
                                Case 6

                                    Try
                                        ' ConvertFromString accepts forms such as a named color
                                        ' ("Red"). Any failure is swallowed, so the Color keeps
                                        ' its Initialize value and the row still counts as read.
                                        GLB_FitGainStep2(GLB_FitGainStep2Count).Color = colConv.ConvertFromString(Trim(GetItem(j)))
                                    Catch ex As Exception
                                    End Try

                                Case Else
                                    Exit For
                            End Select
                        Next
                        GLB_FitGainStep2Count = GLB_FitGainStep2Count + 1

                    Else
                        '前行のブロックの内容をつなげる
                        If GLB_FitGainStep2Count > 0 Then
                            ' Appends a line feed and column 5 to the last entry, so multi-row
                            ' content builds up in order. This needs at least six columns, or the
                            ' row throws and reports 0. Before any numbered row exists, the text
                            ' is dropped.
                            GLB_FitGainStep2(GLB_FitGainStep2Count - 1).Content &= vbLf & Trim(GetItem(5))
                        End If
                    End If


                Case "FitGainStep4"

                    ReDim Preserve GLB_FitGainStep4(GLB_FitGainStep4Count)
                    With GLB_FitGainStep4(GLB_FitGainStep4Count)
                        ' The loop below writes Condition(0) to Condition(3), so Condition must
                        ' reach index 3 once Initialize(3) has run.
                        .Initialize(3)

                        For j = 0 To Count - 1
                            Select Case j
                                Case 0
                                    If IsNumeric(GetItem(j)) = False Then Exit Select
                                    .No = GetItem(j)
                                Case 1
                                    .Name = Trim(GetItem(j))
                                Case 2
                                    If IsNumeric(GetItem(j)) = False Then Exit Select
                                    .Step1 = GetItem(j)
                                Case Else
                                    ' Columns from 3 form groups of five (Name, Ext, Sort, LimVal,
                                    ' LimCond). For example, j = 14 gives l1 = 1 and l2 = 2, so
                                    ' the cell goes to Condition(2).Ext. j = 23 gives l2 = 4 and
                                    ' stops, so columns 3–22 hold at most four conditions.
                                    Dim l1 As Integer = (j - 3) Mod 5
                                    Dim l2 As Integer = (j - 3) \ 5
                                    If l2 > 3 Then Exit For
                                    Select Case l1
                                        Case 0
                                            .Condition(l2).Name = Trim(GetItem(j))
                                        Case 1
                                            .Condition(l2).Ext = Trim(GetItem(j))
                                        Case 2
                                            .Condition(l2).Sort = Trim(GetItem(j))
                                        Case 3
                                            ' Exit Select here leaves only the inner Select on l1,
                                            ' so the loop continues with the next column.
                                            If IsNumeric(GetItem(j)) = False Then Exit Select
                                            .Condition(l2).LimVal = GetItem(j)
                                        Case 4
                                            .Condition(l2).LimCond = Trim(GetItem(j))
                                    End Select
                            End Select

                        Next

                    End With

                    GLB_FitGainStep4Count = GLB_FitGainStep4Count + 1

            End Select


            ' Reports every column of the row, including those a branch ignored or skipped,
            ' whenever no exception occurred.
            ReadCount = Count

        Catch ex As Exception

            ' Any exception from a branch, such as indexing a column the row lacks, is absorbed
            ' here. Records already appended keep what was written before the failure.
            ReadCount = 0

        Finally
            ' Runs on every path, including the early Exit Sub, so i always receives Count or 0.
            i = ReadCount
        End Try

    End Sub

End Module
End Namespace

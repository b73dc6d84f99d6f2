' Turns one CSV row that has already been split into cells into an entry in the module's global
' RTEX tables, with p_Type naming the section the row belongs to. Most sections append a new
' element: they add one to that section's global count, then ReDim Preserve the array to that
' count, so the count is always the index of the last filled entry. Message and limit-condition
' rows can instead extend the entry the previous row created, so rows must arrive in file order.
' With Option Strict Off, cells checked with IsNumeric can be assigned straight into numeric
' fields. The caller gets the row's cell count back through i, or 0 when the row is empty or
' parsing throws.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' GetItem holds the row's cells and is only read. i returns the cell count. p_Type picks the
    ''' section case. When Write is False nothing is stored, but i is still set to the cell count,
    ''' so a caller can measure a row without changing any table.
    ''' </summary>
    Private Sub LoadGetRtexMonitor(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String, Optional ByRef Write As Boolean = True)

        Dim j As Integer
        ' Holds the result until the Finally block copies it into i. It stays 0 unless the whole
        ' row is processed without an exception.
        Dim iRet As Integer = 0

        ' The empty-row Exit Sub just below still runs the Finally block, so an empty row leaves i
        ' at 0, the same result as a failed row.
        Try

            '///// データ項目がある場合の処理
            If GetItem.Length <= 0 Then Exit Sub

            Dim iSu As Integer = GetItem.Length

            '['/// 書き込み処理する場合
            If Write = True Then

                ' A p_Type that matches no case stores nothing, yet i still receives the cell
                ' count.
                Select Case p_Type

                    ' Row layout: Name, Assort, No, Kind, Type, Bit in cells 0 to 5, then
                    ' value/name pairs starting at cell 6. Non-numeric Assort, No or Bit cells
                    ' keep the defaults set by Initialize.
                    Case "RTEX RATE ITEM"
                        'レート項目設定数設定
                        GLB_RtexRateItemCount += 1
                        ' Preserve keeps every entry read so far. The new count is the upper
                        ' bound, so the new element sits at index GLB_RtexRateItemCount.
                        ReDim Preserve GLB_RtexRateItem(GLB_RtexRateItemCount)
                        GLB_RtexRateItem(GLB_RtexRateItemCount).Initialize()
                        ' Index of the next Input pair. It only advances once a pair's name cell
                        ' has been read.
                        Dim inputCount As Integer = 0
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    GLB_RtexRateItem(GLB_RtexRateItemCount).Name = Trim(GetItem(j))

                                Case 1
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexRateItem(GLB_RtexRateItemCount).Assort = GetItem(j)
                                    End If

                                Case 2
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexRateItem(GLB_RtexRateItemCount).No = GetItem(j)
                                    End If

                                Case 3
                                    GLB_RtexRateItem(GLB_RtexRateItemCount).Kind = Trim(GetItem(j))

                                Case 4
                                    GLB_RtexRateItem(GLB_RtexRateItemCount).Type = Trim(GetItem(j))

                                Case 5
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexRateItem(GLB_RtexRateItemCount).Bit = GetItem(j)
                                    End If

                                Case Else
                                    ' Even cells (6, 8, ...) open a pair with its value and odd
                                    ' cells (7, 9, ...) close it with its name. Example: cells 6
                                    ' to 9 = "10,A,20,B" give Input(0) = (10, "A") and Input(1) =
                                    ' (20, "B").
                                    Select Case (j Mod 2)
                                        Case 0
                                            If GetItem(j) <> "" AndAlso IsNumeric(GetItem(j)) Then
                                                ReDim Preserve GLB_RtexRateItem(GLB_RtexRateItemCount).Input(inputCount)
                                                GLB_RtexRateItem(GLB_RtexRateItemCount).Input(inputCount).Initialize()
                                                If IsNumeric(GetItem(j)) Then
                                                    GLB_RtexRateItem(GLB_RtexRateItemCount).Input(inputCount).SetValue = GetItem(j)
                                                End If
                                            Else
                                                ' The first blank or non-numeric value cell ends the
                                                ' pair list, and any cells after it are ignored.
                                                Exit For
                                            End If
                                        Case 1
                                            ' Writes the name into the Input element created by
                                            ' the value cell just before it. inputCount is then
                                            ' advanced so the next value cell grows the array by
                                            ' one.
                                            GLB_RtexRateItem(GLB_RtexRateItemCount).Input(inputCount).Name = Trim(GetItem(j))
                                            inputCount += 1
                                        Case Else

                                    End Select

                            End Select

                        Next j

                    ' Cell 0 is the name. Every later numeric cell is appended to SetValue in
                    ' order, and non-numeric cells are skipped rather than ending the row.
                    Case "RTEX RATE DATA"
                        'レートデータ設定数設定
                        GLB_RtexRateDataCount += 1
                        ReDim Preserve GLB_RtexRateData(GLB_RtexRateDataCount)
                        GLB_RtexRateData(GLB_RtexRateDataCount).Initialize()
                        Dim inputCount As Integer = 0
                        For j = 0 To iSu - 1

                            If j = 0 Then
                                GLB_RtexRateData(GLB_RtexRateDataCount).Name = Trim(GetItem(j))
                            Else
                                If IsNumeric(GetItem(j)) Then
                                    ' SetValue grows one slot at a time, so its length always
                                    ' equals inputCount after the append. Example: cells "R,5,x,7"
                                    ' give SetValue = {5, 7}.
                                    ReDim Preserve GLB_RtexRateData(GLB_RtexRateDataCount).SetValue(inputCount)
                                    GLB_RtexRateData(GLB_RtexRateDataCount).SetValue(inputCount) = GetItem(j)
                                    inputCount += 1
                                End If
                            End If

                        Next j

                    ' Same idea as the rate item, but with a leading Index cell. The fixed fields
                    ' take cells 0 to 6 and the pairs start at cell 7.
                    Case "RTEX SETTING ITEM"
                        'セットアップ項目設定数設定
                        GLB_RtexSettingItemCount += 1
                        ReDim Preserve GLB_RtexSettingItem(GLB_RtexSettingItemCount)
                        GLB_RtexSettingItem(GLB_RtexSettingItemCount).Initialize()
                        Dim inputCount As Integer = 0
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexSettingItem(GLB_RtexSettingItemCount).Index = GetItem(j)
                                    End If

                                Case 1
                                    GLB_RtexSettingItem(GLB_RtexSettingItemCount).Name = Trim(GetItem(j))

                                Case 2
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexSettingItem(GLB_RtexSettingItemCount).Assort = GetItem(j)
                                    End If

                                Case 3
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexSettingItem(GLB_RtexSettingItemCount).No = GetItem(j)
                                    End If

                                Case 4
                                    GLB_RtexSettingItem(GLB_RtexSettingItemCount).Kind = Trim(GetItem(j))

                                Case 5
                                    GLB_RtexSettingItem(GLB_RtexSettingItemCount).Type = Trim(GetItem(j))

                                Case 6
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexSettingItem(GLB_RtexSettingItemCount).Bit = GetItem(j)
                                    End If

                                Case Else
                                    ' Here the pairing is shifted by one: odd cells (7, 9, ...)
                                    ' carry the value and even cells (8, 10, ...) carry the name.
                                    ' Example: cells 7 to 10 = "3,Low,5,High" give Input(0) = (3,
                                    ' "Low") and Input(1) = (5, "High").
                                    Select Case (j Mod 2)
                                        Case 0
                                            ' The name lands in the Input element sized by the
                                            ' preceding value cell. Advancing inputCount makes the
                                            ' next value cell ReDim one slot further.
                                            GLB_RtexSettingItem(GLB_RtexSettingItemCount).Input(inputCount).Name = Trim(GetItem(j))
                                            inputCount += 1
                                        Case 1
                                            If GetItem(j) <> "" AndAlso IsNumeric(GetItem(j)) Then
                                                ReDim Preserve GLB_RtexSettingItem(GLB_RtexSettingItemCount).Input(inputCount)
                                                GLB_RtexSettingItem(GLB_RtexSettingItemCount).Input(inputCount).Initialize()
                                                If IsNumeric(GetItem(j)) Then
                                                    GLB_RtexSettingItem(GLB_RtexSettingItemCount).Input(inputCount).SetValue = GetItem(j)
                                                End If
                                            Else
                                                ' A blank or non-numeric value cell ends the pair
                                                ' list for this row.
                                                Exit For
                                            End If
                                        Case Else

                                    End Select

                            End Select

                        Next j

                    ' When cells 0 and 1 are both blank, the row continues the current message.
                    ' Because And evaluates both sides, cell 1 is read even when cell 0 is filled,
                    ' so a row shorter than two cells raises an exception and ends in the Catch
                    ' with i = 0.
                    Case "RTEX SETTING MESSAGE"
                        'メッセージ項目設定数設定
                        If Trim(GetItem(0)) = "" And Trim(GetItem(1)) = "" Then
                            ' The continuation text is appended untrimmed after a CRLF to the last
                            ' message entry. No new entry is created, and the count stays the
                            ' same.
                            GLB_RtexSettingMsg(GLB_RtexSettingMsgCount).Message &= vbCrLf & GetItem(2)
                            Exit Select
                        Else
                            ' A new message entry: numeric cell 0 becomes Index, cell 1 is
                            ' skipped, and cell 2 becomes the trimmed first line of the message.
                            GLB_RtexSettingMsgCount += 1
                            ReDim Preserve GLB_RtexSettingMsg(GLB_RtexSettingMsgCount)
                            GLB_RtexSettingMsg(GLB_RtexSettingMsgCount).Initialize()
                            For j = 0 To iSu - 1

                                Select Case j

                                    Case 0
                                        If IsNumeric(GetItem(j)) Then
                                            GLB_RtexSettingMsg(GLB_RtexSettingMsgCount).Index = GetItem(j)
                                        End If

                                    Case 1
                                        ' Skips cell 1 so that only cell 2 supplies the message
                                        ' text.
                                        Continue For

                                    Case 2
                                        GLB_RtexSettingMsg(GLB_RtexSettingMsgCount).Message = Trim(GetItem(j))

                                    Case Else
                                        Exit For

                                End Select

                            Next j

                        End If

                    ' Row layout: Index in cell 0, cell 1 ignored, then value/enable pairs from
                    ' cell 2 onward.
                    Case "RTEX SETTING LIMIT"
                        'リミット項目設定数設定
                        GLB_RtexSettingLimitCount += 1
                        ReDim Preserve GLB_RtexSettingLimit(GLB_RtexSettingLimitCount)
                        GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).Initialize()
                        Dim setCount As Integer = 0
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).Index = GetItem(j)
                                    End If

                                Case 1
                                    Continue For

                                Case Else
                                    ' Even cells hold the limit value, stored trimmed as text, and
                                    ' the following odd cell sets its enable flag. Example:
                                    ' "5,,100,TRUE,200,FALSE" gives SetLimit(0) = ("100", True)
                                    ' and SetLimit(1) = ("200", False).
                                    Select Case (j Mod 2)
                                        Case 0
                                            If GetItem(j) <> "" Then
                                                ReDim Preserve GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).SetLimit(setCount)
                                                GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).SetLimit(setCount).Initialize()
                                                GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).SetLimit(setCount).SetValue = Trim(GetItem(j))
                                            Else
                                                ' A blank value cell ends the list of limits.
                                                Exit For
                                            End If
                                        Case 1
                                            ' Only a cell reading FALSE after trimming disables
                                            ' the limit. Any other text, including a blank cell,
                                            ' enables it.
                                            If Trim(GetItem(j)) = "FALSE" Then
                                                GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).SetLimit(setCount).SetEnable = False
                                            Else
                                                GLB_RtexSettingLimit(GLB_RtexSettingLimitCount).SetLimit(setCount).SetEnable = True
                                            End If
                                            ' The pair is complete only after the enable cell. A
                                            ' row that ends on a value cell leaves that last limit
                                            ' with its initialised enable state and no increment.
                                            setCount += 1
                                        Case Else

                                    End Select

                            End Select

                        Next j

                    ' A row whose numeric cell 0 equals the Index of the current condition entry
                    ' adds one more CondItem group to that entry. Any other row starts a new
                    ' entry. In both paths cells from 3 onward come in groups of four,
                    ' Assort/No/Limit/Value, and each group becomes one Item of a single CondItem.
                    Case "LIMIT CONDITION ITEM"
                        'リミット条件項目設定数設定
                        Dim CondItemCount As Integer = 0
                        Dim LimitItemCount As Integer = 0
                        Dim MsgIndex As Integer = -1
                        ' A count of -1 is treated as having no current entry, so the continuation
                        ' check is skipped and a new entry is always created.
                        If IsNumeric(GetItem(0)) AndAlso GLB_RtexLimitCondCount > -1 Then
                            If GLB_RtexLimitCond(GLB_RtexLimitCondCount).Index = GetItem(0) Then
                                ' Cell 1, the name, is ignored on a continuation row because the
                                ' existing entry already has one.
                                For j = 2 To iSu - 1

                                    If j = 2 Then
                                        ' Cell 2 is the message index shared by every Item of this
                                        ' row. It is converted without an IsNumeric check, so a
                                        ' non-numeric cell raises an exception and the row ends in
                                        ' the Catch.
                                        MsgIndex = GetItem(j)
                                    Else
                                        ' j Mod 4 maps cells 3, 7, 11, ... to Assort, 4, 8, ... to
                                        ' No, 5, 9, ... to Limit and 6, 10, ... to Value.
                                        Select Case (j Mod 4)
                                            Case 3
                                                If GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem Is Nothing Then
                                                    CondItemCount = 0
                                                Else
                                                    If LimitItemCount = 0 Then
                                                        ' On the row's first group, CondItemCount points one
                                                        ' past the existing groups, so the new CondItem is
                                                        ' appended after them. Example: an entry with two
                                                        ' CondItems gets this row at CondItem(2).
                                                        CondItemCount = GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem.Length
                                                    End If
                                                End If

                                                ' A blank Assort cell ends the row. The CondItem
                                                ' array only grows on the first group, so later
                                                ' groups become further Items of that same CondItem.
                                                If GetItem(j) <> "" Then
                                                    If LimitItemCount = 0 Then
                                                        ReDim Preserve GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount)
                                                    End If
                                                Else
                                                    Exit For
                                                End If

                                                ' Item grows by one for each group of four.
                                                ' LimitItemCount is only advanced at the Value cell,
                                                ' so it always addresses the group currently being
                                                ' filled.
                                                ReDim Preserve GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount)
                                                If IsNumeric(GetItem(j)) Then
                                                    GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).Assort = GetItem(j)
                                                End If
                                                If IsNumeric(GetItem(j)) Then
                                                    ' MsgIndex is copied onto the CondItem only when the
                                                    ' group's Assort is numeric.
                                                    GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).MsgIndex = MsgIndex
                                                End If
                                            Case 0
                                                If IsNumeric(GetItem(j)) Then
                                                    GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).No = GetItem(j)
                                                End If

                                            Case 1
                                                GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).Limit = Trim(GetItem(j))

                                            Case 2
                                                ' Value is assigned without an IsNumeric check, so
                                                ' conversion depends on the field's declared type.
                                                GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).Value = GetItem(j)
                                                LimitItemCount += 1

                                            Case Else

                                        End Select
                                    End If

                                Next j
                                ' Ends the case here so the continuation row does not also fall
                                ' through and create a new entry below.
                                Exit Select
                            End If
                        End If

                        ' Reached for the first row of a condition, or when cell 0 does not match
                        ' the current entry. CondItemCount is still 0, so this row fills
                        ' CondItem(0).
                        GLB_RtexLimitCondCount += 1
                        ReDim Preserve GLB_RtexLimitCond(GLB_RtexLimitCondCount)
                        GLB_RtexLimitCond(GLB_RtexLimitCondCount).Initialize()
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexLimitCond(GLB_RtexLimitCondCount).Index = GetItem(j)
                                    End If

                                Case 1
                                    GLB_RtexLimitCond(GLB_RtexLimitCondCount).Name = Trim(GetItem(j))

                                Case 2
                                    ' Held until the first group's Assort cell, where it is copied
                                    ' onto CondItem(0).
                                    MsgIndex = GetItem(j)

                                Case Else
                                    ' Uses the same four-cell grouping as the continuation path.
                                    ' Example: "3,Over,7,1,2,>,10" gives Index 3, Name "Over", and
                                    ' CondItem(0).Item(0) = (Assort 1, No 2, Limit ">", Value 10)
                                    ' with MsgIndex 7.
                                    Select Case (j Mod 4)
                                        Case 3
                                            If GetItem(j) <> "" Then
                                                If LimitItemCount = 0 Then
                                                    ReDim Preserve GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount)
                                                End If
                                            Else
                                                ' If cell 3 is blank, the entry keeps only its Index
                                                ' and Name and gets no CondItem.
                                                Exit For
                                            End If

                                            ReDim Preserve GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount)
                                            If IsNumeric(GetItem(j)) Then
                                                GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).Assort = GetItem(j)
                                            End If
                                            If IsNumeric(GetItem(j)) Then
                                                GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).MsgIndex = MsgIndex
                                            End If
                                        Case 0
                                            If IsNumeric(GetItem(j)) Then
                                                GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).No = GetItem(j)
                                            End If

                                        Case 1
                                            GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).Limit = Trim(GetItem(j))

                                        Case 2
                                            GLB_RtexLimitCond(GLB_RtexLimitCondCount).CondItem(CondItemCount).Item(LimitItemCount).Value = GetItem(j)
                                            LimitItemCount += 1

                                        Case Else

                                    End Select

                            End Select

                        Next j

                    ' Only cell 0 (No, when numeric) and cell 1 (Name) are read. Any further cells
                    ' are ignored.
                    Case "LIMIT LOGIC ITEM"
                        'リミットロジック項目設定数設定
                        GLB_RtexLimitLogicCount += 1
                        ReDim Preserve GLB_RtexLimitLogic(GLB_RtexLimitLogicCount)
                        GLB_RtexLimitLogic(GLB_RtexLimitLogicCount).Initialize()
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexLimitLogic(GLB_RtexLimitLogicCount).No = GetItem(j)
                                    End If

                                Case 1
                                    GLB_RtexLimitLogic(GLB_RtexLimitLogicCount).Name = Trim(GetItem(j))

                                Case Else
                                    Exit For

                            End Select

                        Next j

                    ' A blank cell 0 marks a continuation line. Its cell 1 is appended untrimmed
                    ' after a CRLF to the last limit message, and no new entry is created.
                    Case "LIMIT MESSAGE"
                        'メッセージ項目設定数設定
                        If Trim(GetItem(0)) = "" Then
                            GLB_RtexLimitMsg(GLB_RtexLimitMsgCount).Message &= vbCrLf & GetItem(1)
                            Exit Select
                        Else
                            ' A new limit message: numeric cell 0 becomes Index, and trimmed cell
                            ' 1 becomes the first line of the message.
                            GLB_RtexLimitMsgCount += 1
                            ReDim Preserve GLB_RtexLimitMsg(GLB_RtexLimitMsgCount)
                            GLB_RtexLimitMsg(GLB_RtexLimitMsgCount).Initialize()
                            For j = 0 To iSu - 1

                                Select Case j

                                    Case 0
                                        If IsNumeric(GetItem(j)) Then
                                            GLB_RtexLimitMsg(GLB_RtexLimitMsgCount).Index = GetItem(j)
                                        End If

                                    Case 1
                                        GLB_RtexLimitMsg(GLB_RtexLimitMsgCount).Message = Trim(GetItem(j))

                                    Case Else
                                        Exit For

                                End Select

                            Next j

                        End If

                    ' Cells 0 to 2 give Name, Unit and Target. Any further cells are ignored.
                    Case "RTEX CYCLIC ITEM"
                        GLB_RtexCyclicItemCount += 1
                        ReDim Preserve GLB_RtexCyclicItem(GLB_RtexCyclicItemCount)
                        GLB_RtexCyclicItem(GLB_RtexCyclicItemCount).Initialize()
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    GLB_RtexCyclicItem(GLB_RtexCyclicItemCount).Name = Trim(GetItem(j))

                                Case 1
                                    GLB_RtexCyclicItem(GLB_RtexCyclicItemCount).Unit = Trim(GetItem(j))

                                Case 2
                                    ' Target is stored untrimmed and depends on implicit
                                    ' conversion to its field type.
                                    GLB_RtexCyclicItem(GLB_RtexCyclicItemCount).Target = GetItem(j)

                                Case Else
                                    Exit For

                            End Select

                        Next j

                    ' Unlike the other sections, the new element is not passed through Initialize.
                    ' It keeps the default value from ReDim until cell 1 overwrites it.
                    Case "RTEX MONITOR CYCLE"
                        GLB_RtexCyclicSetCount += 1
                        ReDim Preserve GLB_RtexCyclicSet(GLB_RtexCyclicSetCount)
                        ' The loop starts at 1, so cell 0 is never read. A one-cell row leaves the
                        ' new element at its default value.
                        For j = 1 To iSu - 1

                            Select Case j

                                Case 1
                                    GLB_RtexCyclicSet(GLB_RtexCyclicSetCount) = GetItem(j)
                                Case Else
                                    Exit For

                            End Select

                        Next j

                    ' Only numeric cells 0 and 1 are kept, as MainNo and SubNo. Any other cells
                    ' are ignored.
                    Case "RTEX ERROR DEFINITION"
                        'エラーコード項目設定数設定
                        GLB_RtexErrDefCount += 1
                        ReDim Preserve GLB_RtexErrDef(GLB_RtexErrDefCount)
                        GLB_RtexErrDef(GLB_RtexErrDefCount).Initialize()
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexErrDef(GLB_RtexErrDefCount).MainNo = GetItem(j)
                                    End If

                                Case 1
                                    If IsNumeric(GetItem(j)) Then
                                        GLB_RtexErrDef(GLB_RtexErrDefCount).SubNo = GetItem(j)
                                    End If

                                Case Else
                                    Exit For

                            End Select

                        Next j

                    ' Row layout: Kind, Code, Name, Unit and CCode in cells 0 to 4. Extra cells
                    ' are ignored.
                    Case "TYPE CODE ITEM"
                        'アイテムの読み込み数をカウント
                        GLB_TypeCodeItemCount += 1

                        '配列数を追加設定
                        ReDim Preserve GLB_TypeCodeItem(GLB_TypeCodeItemCount)

                        '配列初期化
                        GLB_TypeCodeItem(GLB_TypeCodeItemCount).Initialize()

                        '１行あたりの項目数分ループさせる
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    '現在処理中の Kind の Index に値を設定する
                                    If IsNumeric(GetItem(j)) Then
                                        '数値の場合のみ、値を設定する
                                        GLB_TypeCodeItem(GLB_TypeCodeItemCount).Kind = GetItem(j)
                                    End If

                                ' Code and CCode are converted by CSVFIL_GetVal, not by the
                                ' IsNumeric check used for Kind.
                                Case 1
                                    '現在処理中の Kind の Code に値を設定する
                                    GLB_TypeCodeItem(GLB_TypeCodeItemCount).Code = CSVFIL_GetVal(GetItem(j))

                                Case 2
                                    '現在処理中の Kind の Name に値を設定する
                                    GLB_TypeCodeItem(GLB_TypeCodeItemCount).Name = Trim(GetItem(j))

                                Case 3
                                    '現在処理中の Kind の Unit に値を設定する
                                    GLB_TypeCodeItem(GLB_TypeCodeItemCount).Unit = Trim(GetItem(j))

                                Case 4
                                    '現在処理中の Kind の CCode に値を設定する
                                    GLB_TypeCodeItem(GLB_TypeCodeItemCount).CCode = CSVFIL_GetVal(GetItem(j))

                                Case Else
                                    Exit For

                            End Select

                        Next j

                    ' Cell 0 (Kind, when numeric) and cell 1 (Name) define one selection entry.
                    ' Any other cells are ignored.
                    Case "TYPE CODE SELECT"
                        'アイテムの読み込み数をカウント
                        GLB_TypeCodeSelectCount += 1

                        '配列数を追加設定
                        ReDim Preserve GLB_TypeCodeSelect(GLB_TypeCodeSelectCount)

                        '配列初期化
                        GLB_TypeCodeSelect(GLB_TypeCodeSelectCount).Initialize()

                        '１行あたりの項目数分ループさせる
                        For j = 0 To iSu - 1

                            Select Case j

                                Case 0
                                    '現在処理中の Select の Kind に値を設定する
                                    If IsNumeric(GetItem(j)) Then
                                        '数値の場合のみ、値を設定する
                                        GLB_TypeCodeSelect(GLB_TypeCodeSelectCount).Kind = GetItem(j)
                                    End If

                                Case 1
                                    '現在処理中の Kind の Name に値を設定する
                                    GLB_TypeCodeSelect(GLB_TypeCodeSelectCount).Name = Trim(GetItem(j))

                                Case Else
                                    Exit For

                            End Select

                        Next j

                End Select

            End If

            ' Reached only when no exception was raised. The full cell count is reported whether
            ' Write was True or False.
            iRet = iSu

        Catch ex As Exception
            ' Any exception, such as a short row or a failed conversion, reports 0. Entries
            ' appended before the failure stay in the global arrays.
            iRet = 0
            Exit Try
        Finally
            ' Runs on every exit from the Try block, including the empty-row Exit Sub, so i is
            ' always overwritten.
            i = iRet
        End Try


    End Sub

End Module
End Namespace

' Parses one already-split row of text fields into block-operation settings held in shared
' module-level state. The row type picks the layout. Fixed leading columns fill a new record, and
' some types then read a repeating tail of pin groups (pairs or triples) into a growable input
' array. Records go either into list collections through Add or into arrays grown by ReDim
' Preserve, whose count variable is advanced only after the row is read, so each count stays one
' past the last filled slot. Message rows can be continuation lines that fold into the previous
' entry, so rows of those types depend on arriving in file order.
Option Strict Off
Option Explicit On


Namespace Project1
Partial Module CsvFil
    ''' <summary>
    ''' Reads the fields in GetItem by position according to p_Type and stores the result in the
    ''' matching global. i is used only as an output: Finally sets it to the row's field count on
    ''' success, and to 0 if the row is empty or anything throws. GetItem itself is not changed. An
    ''' unrecognised p_Type stores nothing but still reports the field count.
    ''' </summary>
    Private Sub LoadGetBlockOperationData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)
        Dim R As Integer
        ' Ans stays 0 unless the Select finishes, so an early Exit Sub or a caught exception
        ' leaves i at 0.
        Dim Ans As Integer = 0
        Try
            Dim Max As Integer
            Dim Count As Integer

            ' Exit Sub inside Try still runs Finally, so an empty row returns i = 0. A Nothing
            ' array throws on Length and is caught, which also gives 0.
            If GetItem.Length <= 0 Then Exit Sub
            Count = GetItem.Length
            Max = Count - 1
            ' Each branch reads columns by their index R. A non-numeric value in a numeric column
            ' is skipped, leaving whatever Initialize set. A numeric value goes through CInt,
            ' which rounds (so "2.5" becomes 2) and throws on values outside the Integer range.
            Select Case p_Type
                Case "BLOCK_VERSION"
                    ' Columns are 0 main, 1 sub and 2 version, and any column after 2 ends the
                    ' loop.
                    Dim Data As New BlockVersionDef
                    Data.Initialize()
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then Data.BlockMain = CInt(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then Data.BlockSub = CInt(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then
                                    Data.BlockVersion = CInt(GetItem(R))
                                    ' Keeps the highest version seen across every row loaded so
                                    ' far; for example, rows with versions 3, 7 and 5 leave
                                    ' GLB_BlockVersionMax at 7 if it started lower.
                                    If GLB_BlockVersionMax < Data.BlockVersion Then GLB_BlockVersionMax = Data.BlockVersion
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next R
                    ' Add comes after the loop, so a row whose parsing throws is not stored.
                    GLB_BlockVersionDef.Add(Data)

                Case "CHECK_PARAMETER"
                    ' Columns are 0 name (trimmed), 1 Assort and 2 No.
                    Dim Data As New BlockOpeParameter
                    Data.Initialize()
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                Data.Name = Trim(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then Data.Assort = CInt(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then Data.No = CInt(GetItem(R))
                            Case Else
                                Exit For
                        End Select
                    Next R
                    GLB_BlockOpeParameter.Add(Data)

                Case "ENABLED_CHECK"
                    ' Columns 0 to 3 are numeric values. Columns 4 to 6 are flags that become True
                    ' only when the number converts to exactly 1; otherwise the Initialize value
                    ' stays.
                    Dim Data As New BlockOpeCondition
                    Data.Initialize()
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then Data.value_prog = CInt(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then Data.value_block = CInt(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then Data.step_block = CInt(GetItem(R))
                            Case 3
                                If IsNumeric(GetItem(R)) Then Data.step_prog = CInt(GetItem(R))
                            Case 4
                                If IsNumeric(GetItem(R)) Then
                                    If CInt(GetItem(R)) = 1 Then
                                        Data.en_editBP = True
                                    End If
                                End If
                            Case 5
                                If IsNumeric(GetItem(R)) Then
                                    If CInt(GetItem(R)) = 1 Then
                                        Data.en_editTC = True
                                    End If
                                End If
                            Case 6
                                If IsNumeric(GetItem(R)) Then
                                    If CInt(GetItem(R)) = 1 Then
                                        Data.en_editGP = True
                                    End If
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next R
                    GLB_BlockOpeCondition.Add(Data)

                ' Five fixed columns come first, then input pins as triples from column 5: bitsize
                ' where R Mod 3 = 2, Index where it is 0, and Name where it is 1. For example, 11
                ' fields give input(0) from columns 5, 6 and 7 and input(1) from columns 8, 9 and
                ' 10.
                Case "BLOCK_COMMAND_FORMAT"
                    ' Grows the array by one slot at index GLB_BlockOpeCommandCount. The count
                    ' advances only at the end, so if the row throws, the next row of this type
                    ' grows to the same bound and its Initialize resets that slot.
                    ReDim Preserve GLB_BlockOpeCommand(GLB_BlockOpeCommandCount)
                    GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).Initialize()
                    ' j is the index of the pin being filled, and it advances only after the Name
                    ' column of a triple.
                    Dim j As Integer = 0
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).no = CInt(GetItem(R))
                            Case 1
                                GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).name = Trim(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).count = CInt(GetItem(R))
                            Case 3
                                If IsNumeric(GetItem(R)) Then GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).size = CInt(GetItem(R))
                            Case 4
                                If IsNumeric(GetItem(R)) Then GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).code = CInt(GetItem(R))
                            Case Else
                                'i 5..＝入力ピン
                                Select Case R Mod 3
                                    Case 2
                                        ' An empty or non-numeric bitsize ends the pin list and
                                        ' later columns are ignored. Only a bitsize creates a new
                                        ' pin entry, so a row ending after a bitsize leaves a last
                                        ' pin with no Index or Name from this row.
                                        If GetItem(R) = "" Then Exit For
                                        If IsNumeric(GetItem(R)) = False Then Exit For
                                        ' ReDim Preserve to bound j gives j+1 entries and keeps
                                        ' the earlier pins.
                                        ReDim Preserve GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).input(j)
                                        GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).input(j).bitsize = CInt(GetItem(R))

                                    Case 0
                                        If IsNumeric(GetItem(R)) Then GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).input(j).Index = CInt(GetItem(R))

                                    Case 1
                                        GLB_BlockOpeCommand(GLB_BlockOpeCommandCount).input(j).Name = Trim(GetItem(R))
                                        j = j + 1
                                End Select
                        End Select
                    Next R
                    ' The count advances once per row of this type, which makes the slot filled
                    ' above part of the list.
                    GLB_BlockOpeCommandCount = GLB_BlockOpeCommandCount + 1

                ' Uses the same layout as BLOCK_COMMAND_FORMAT, with five fixed columns and then
                ' pin triples from column 5, stored in GLB_ProgramableCommand.
                Case "PROGRAMABLE_COMMAND_FORMAT"
                    ReDim Preserve GLB_ProgramableCommand(GLB_ProgramableCommandCount)
                    GLB_ProgramableCommand(GLB_ProgramableCommandCount).Initialize()
                    Dim j As Integer = 0
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then GLB_ProgramableCommand(GLB_ProgramableCommandCount).no = CInt(GetItem(R))
                            Case 1
                                GLB_ProgramableCommand(GLB_ProgramableCommandCount).name = Trim(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then GLB_ProgramableCommand(GLB_ProgramableCommandCount).count = CInt(GetItem(R))
                            Case 3
                                If IsNumeric(GetItem(R)) Then GLB_ProgramableCommand(GLB_ProgramableCommandCount).size = CInt(GetItem(R))
                            Case 4
                                If IsNumeric(GetItem(R)) Then GLB_ProgramableCommand(GLB_ProgramableCommandCount).code = CInt(GetItem(R))
                            Case Else
                                'i 5..＝入力ピン
                                Select Case R Mod 3
                                    Case 2
                                        If GetItem(R) = "" Then Exit For
                                        If IsNumeric(GetItem(R)) = False Then Exit For
                                        ReDim Preserve GLB_ProgramableCommand(GLB_ProgramableCommandCount).input(j)
                                        GLB_ProgramableCommand(GLB_ProgramableCommandCount).input(j).bitsize = CInt(GetItem(R))

                                    Case 0
                                        If IsNumeric(GetItem(R)) Then GLB_ProgramableCommand(GLB_ProgramableCommandCount).input(j).Index = CInt(GetItem(R))

                                    Case 1
                                        GLB_ProgramableCommand(GLB_ProgramableCommandCount).input(j).Name = Trim(GetItem(R))
                                        j = j + 1
                                End Select
                        End Select
                    Next R
                    GLB_ProgramableCommandCount = GLB_ProgramableCommandCount + 1

                ' Six fixed columns come first, then pairs from column 6: No at even R and Name at
                ' odd R. For example, columns 6 and 7 form input(0), and columns 8 and 9 form
                ' input(1).
                Case "OPERATION_COMBO"
                    ReDim Preserve GLB_OperationCombo(GLB_OperationComboCount)
                    GLB_OperationCombo(GLB_OperationComboCount).Initialize()
                    Dim j As Integer = 0
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                GLB_OperationCombo(GLB_OperationComboCount).name = Trim(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then GLB_OperationCombo(GLB_OperationComboCount).index = CInt(GetItem(R))
                            Case 2
                                ' min, max and init receive the raw text after only an IsNumeric
                                ' check, with no CInt, so any conversion depends on the field
                                ' types under Option Strict Off.
                                If IsNumeric(GetItem(R)) Then GLB_OperationCombo(GLB_OperationComboCount).min = GetItem(R)
                            Case 3
                                If IsNumeric(GetItem(R)) Then GLB_OperationCombo(GLB_OperationComboCount).max = GetItem(R)
                            Case 4
                                If IsNumeric(GetItem(R)) Then GLB_OperationCombo(GLB_OperationComboCount).init = GetItem(R)
                            Case 5
                                GLB_OperationCombo(GLB_OperationComboCount).kind = Trim(GetItem(R))
                            Case Else
                                If R Mod 2 = 0 Then
                                    ' An empty or non-numeric No column ends the list. The Name in
                                    ' the odd column is stored without Trim, unlike the fixed name
                                    ' columns.
                                    If GetItem(R) = "" Then Exit For
                                    If IsNumeric(GetItem(R)) = False Then Exit For
                                    ReDim Preserve GLB_OperationCombo(GLB_OperationComboCount).input(j)
                                    GLB_OperationCombo(GLB_OperationComboCount).input(j).No = GetItem(R)
                                Else
                                    GLB_OperationCombo(GLB_OperationComboCount).input(j).Name = GetItem(R)
                                    j = j + 1
                                End If
                        End Select
                    Next R
                    GLB_OperationComboCount = GLB_OperationComboCount + 1

                ' Seven fixed columns come first, then pairs from column 7: No at odd R and Name
                ' at even R. The parity is the reverse of OPERATION_COMBO because the tail starts
                ' one column later.
                Case "TASK_COMMAND_FORMAT"
                    ReDim Preserve GLB_TaskOpeCommand(GLB_TaskOpeCommandCount)
                    GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).Initialize()
                    Dim j As Integer = 0
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).name = Trim(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).col = CInt(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).size = CInt(GetItem(R))
                            Case 3
                                If IsNumeric(GetItem(R)) Then GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).min = CInt(GetItem(R))
                            Case 4
                                If IsNumeric(GetItem(R)) Then GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).max = CInt(GetItem(R))
                            Case 5
                                If IsNumeric(GetItem(R)) Then GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).init = CInt(GetItem(R))
                            Case 6
                                GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).kind = Trim(GetItem(R))
                            Case Else
                                If R Mod 2 = 1 Then
                                    ' Stops at the first empty or non-numeric No column; a
                                    ' trailing No with no Name leaves that entry without a Name
                                    ' from this row.
                                    If GetItem(R) = "" Then Exit For
                                    If IsNumeric(GetItem(R)) = False Then Exit For
                                    ReDim Preserve GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).input(j)
                                    GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).input(j).No = GetItem(R)
                                Else
                                    GLB_TaskOpeCommand(GLB_TaskOpeCommandCount).input(j).Name = GetItem(R)
                                    j = j + 1
                                End If
                        End Select
                    Next R
                    GLB_TaskOpeCommandCount = GLB_TaskOpeCommandCount + 1

                Case "TASK_PARAMETER_MESSAGE"
                    ' Columns are 0 Assort, 1 No, 2 Name and 3 Msg, and further columns end the
                    ' loop.
                    Dim Data As New CustomParaMsg
                    Data.Initialize()
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then Data.Assort = CInt(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then Data.No = CInt(GetItem(R))
                            Case 2
                                Data.Name = Trim(GetItem(R))
                            Case 3
                                Data.Msg = Trim(GetItem(R))
                            Case Else
                                Exit For
                        End Select
                    Next R
                    ' A row is a continuation line when Assort and No both end as -1 (given as -1,
                    ' or left at the Initialize value if that is -1), Name is empty and Msg is
                    ' not. It replaces the last stored entry with a copy whose Msg has this text
                    ' on a new line. For example, a last entry (1, 3, "Speed", "Line A") and the
                    ' row "-1,-1,,Line B" give (1, 3, "Speed", "Line A" & vbCrLf & "Line B").
                    If Data.Assort = -1 AndAlso
                            Data.No = -1 AndAlso
                            Data.Name = "" AndAlso
                            Data.Msg <> "" Then
                        ' With an empty list, index is -1 and the lookup throws, so the Catch sets
                        ' i to 0 and the row is not stored.
                        Dim index As Integer = GLB_TaskParaMsg.Count - 1
                        Dim org As CustomParaMsg = GLB_TaskParaMsg(index)
                        Data.Assort = org.Assort
                        Data.No = org.No
                        Data.Name = org.Name
                        Data.Msg = org.Msg & vbCrLf & Data.Msg
                        org = Nothing
                        ' Removing the old entry before the Add below keeps the merged message
                        ' last in the list, so a further continuation line merges into it again.
                        GLB_TaskParaMsg.RemoveAt(index)
                    End If
                    GLB_TaskParaMsg.Add(Data)

                ' Three fixed columns come first, then every non-empty column from 3 onward
                ' becomes the next input string. Empty columns are skipped rather than ending the
                ' list, so a tail of "a,,b" yields two entries.
                Case "CUSTOM_ENABLE_SETTING"
                    ReDim Preserve GLB_CustomEnableList(GLB_CustomEnableListCount)
                    GLB_CustomEnableList(GLB_CustomEnableListCount).Initialize()
                    Dim j As Integer = 0
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                GLB_CustomEnableList(GLB_CustomEnableListCount).name = Trim(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then GLB_CustomEnableList(GLB_CustomEnableListCount).bit = CInt(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then GLB_CustomEnableList(GLB_CustomEnableListCount).size = CInt(GetItem(R))
                            Case Else
                                If GetItem(R) <> "" Then
                                    ReDim Preserve GLB_CustomEnableList(GLB_CustomEnableListCount).input(j)
                                    GLB_CustomEnableList(GLB_CustomEnableListCount).input(j) = GetItem(R)
                                    j = j + 1
                                End If
                        End Select
                    Next R
                    GLB_CustomEnableListCount = GLB_CustomEnableListCount + 1

                ' Four fixed columns come first, then triples from column 4: bitsize where R Mod 3
                ' = 1, Index where it is 2, and Name where it is 0, so columns 4, 5 and 6 form
                ' input(0). An empty or non-numeric bitsize ends the list.
                Case "CUSTOM_PARAMETER_SETTING"
                    ReDim Preserve GLB_CustomParaList(GLB_CustomParaListCount)
                    GLB_CustomParaList(GLB_CustomParaListCount).Initialize()
                    Dim j As Integer = 0
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                GLB_CustomParaList(GLB_CustomParaListCount).Name = Trim(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then GLB_CustomParaList(GLB_CustomParaListCount).Assort = CInt(GetItem(R))
                            Case 2
                                If IsNumeric(GetItem(R)) Then GLB_CustomParaList(GLB_CustomParaListCount).No = CInt(GetItem(R))
                            Case 3
                                If IsNumeric(GetItem(R)) Then GLB_CustomParaList(GLB_CustomParaListCount).Count = CInt(GetItem(R))
                            Case Else
                                Select Case R Mod 3
                                    Case 1
                                        If GetItem(R) = "" Then Exit For
                                        If IsNumeric(GetItem(R)) = False Then Exit For
                                        ReDim Preserve GLB_CustomParaList(GLB_CustomParaListCount).input(j)
                                        GLB_CustomParaList(GLB_CustomParaListCount).input(j).bitsize = CInt(GetItem(R))

                                    Case 2
                                        If IsNumeric(GetItem(R)) Then GLB_CustomParaList(GLB_CustomParaListCount).input(j).Index = CInt(GetItem(R))

                                    Case 0
                                        GLB_CustomParaList(GLB_CustomParaListCount).input(j).Name = Trim(GetItem(R))
                                        j = j + 1
                                End Select
                        End Select
                    Next R
                    GLB_CustomParaListCount = GLB_CustomParaListCount + 1

                ' Uses the same column layout and continuation-line merge as
                ' TASK_PARAMETER_MESSAGE, applied to GLB_CustomParaMsg, so it also needs an
                ' earlier entry in that list.
                Case "CUSTOM_PARAMETER_MESSAGE"
                    Dim Data As New CustomParaMsg
                    Data.Initialize()
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then Data.Assort = CInt(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then Data.No = CInt(GetItem(R))
                            Case 2
                                Data.Name = Trim(GetItem(R))
                            Case 3
                                Data.Msg = Trim(GetItem(R))
                            Case Else
                                Exit For
                        End Select
                    Next R
                    If Data.Assort = -1 AndAlso
                            Data.No = -1 AndAlso
                            Data.Name = "" AndAlso
                            Data.Msg <> "" Then
                        Dim index As Integer = GLB_CustomParaMsg.Count - 1
                        Dim rog As CustomParaMsg = GLB_CustomParaMsg(index)
                        Data.Assort = rog.Assort
                        Data.No = rog.No
                        Data.Name = rog.Name
                        Data.Msg = rog.Msg & vbCrLf & Data.Msg
                        rog = Nothing
                        GLB_CustomParaMsg.RemoveAt(index)
                    End If
                    GLB_CustomParaMsg.Add(Data)

                Case "MONITOR_SELECTION"
                    ' Columns are 0 name and 1 Active, and the others are ignored.
                    Dim Data As New BlockMoniSelection
                    Data.Initialize()
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                Data.Name = Trim(GetItem(R))
                            Case 1
                                If IsNumeric(GetItem(R)) Then Data.Active = CInt(GetItem(R))
                            Case Else
                                Exit For
                        End Select
                    Next R
                    GLB_BlockMoniSelection.Add(Data)

                Case "MONITOR_COUNT"
                    ' Only column 0 is read, and it replaces GLB_ProgMoniCount. A non-numeric
                    ' value leaves the previous count in place, and nothing is appended.
                    For R = 0 To Max
                        Select Case R
                            Case 0
                                If IsNumeric(GetItem(R)) Then GLB_ProgMoniCount = CInt(GetItem(R))
                            Case Else
                                Exit For
                        End Select
                    Next R
                ' Unknown row types fall through here and store nothing.
                Case Else
            End Select

            ' Reports the number of fields in the row, not the number used; a 12-field
            ' BLOCK_VERSION row gives 12.
            Ans = Count

        Catch ex As Exception
            ' Any failure, such as a CInt overflow or a continuation line with no earlier entry,
            ' makes i 0. Array slots already grown by ReDim Preserve in this call stay in place.
            Ans = 0
        Finally
            ' Finally assigns i on every path, including the early Exit Sub.
            i = Ans
        End Try
    End Sub

End Module
End Namespace

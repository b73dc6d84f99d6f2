Namespace Project1
Partial Module CsvFil
    ''' <summary>
    ''' Parses one row already split into cells and stores it in the Glb0 tuning settings chosen by
    ''' p_Type. The caller's i is also the loop counter here, so it changes while the row is read.
    ''' On return it holds the number of cells in the row, or zero if the row was empty or an
    ''' exception was caught.
    ''' </summary>
    Private Sub LoadGetFitGain2Data(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)
        ' cnt is what the Finally hands back through i. It stays 0 on the empty-row exit and is
        ' forced back to 0 in the Catch, so only a row that finishes parsing reports its cell
        ' count.
        Dim cnt As Integer = 0
        ' icnt is scratch shared by the cases that range-check a cell. Assigning a numeric string
        ' to this Integer rounds halves to even, so "0.5" becomes 0 and "1.5" and "2.5" both
        ' become 2. A value beyond the Integer range throws, which ends the row in the Catch.
        Dim icnt As Integer

        ' All parsing sits in one Try, so a failure in any cell abandons the rest of the row and
        ' returns zero. A failure can be an overflowing conversion, a missing table or a Nothing
        ' array failing on Length. Values already written to globals before the failure remain.
        Try
            ' An empty row leaves without error. Finally still runs and reports zero, since cnt is
            ' still 0.
            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            ' cnt takes the row length before any case runs. A row stored by a case that reads
            ' only its first columns still reports every cell. A type that matches no case below
            ' also reports its full count, although nothing was stored.
            cnt = GetItem.Length
            ' The last column index, used as the loop bound by most cases below.
            Dim cntlen As Integer = cnt - 1

            ' Any type starting with "FitGainTable", with or without a carrier suffix, goes to the
            ' table branch. All other types are matched exactly below.
            If p_Type.Substring(0, 12) = "FitGainTable" Then
                ' A row whose first cell is empty starts a new table and lists its inertia values
                ' from column 1 on. Any other row is a data row for the table started last.
                If GetItem(0) = "" Then
                    ' For example, type "FitGainTable2" with header row ",10,20,30" creates a
                    ' table with carrier type 2 and inertia values 10, 20 and 30. Every header row
                    ' makes a new table object, so each header starts a separate table in the
                    ' global list.
                    Dim FitGainTable As New Glb0.FitGainTables

                    FitGainTable.Initialize()
                    ' The text after "FitGainTable" in the type is the carrier type, so
                    ' "FitGainTable2" gives "2". An empty or non-numeric suffix keeps the
                    ' initialized value.
                    Dim CarrierType As String = Replace(p_Type, "FitGainTable", "")

                    If CarrierType <> "" Then
                        If IsNumeric(CarrierType) = True Then
                            FitGainTable.CarrierType = CarrierType
                        End If
                    End If

                    ' Column 0 is the empty marker, so inertia values start at column 1.
                    For i = 1 To cnt - 1
                        ' The header's width fixes the inertia count, since a header of n cells
                        ' yields n - 1 inertia values. That number later bounds which columns of
                        ' each data row are read.
                        If IsNumeric(GetItem(i)) = True Then
                            FitGainTable.Inertia.Add(GetItem(i))
                        Else
                            ' A non-numeric inertia cell still adds 0. This keeps the inertia
                            ' positions aligned with the SpeedFrequency columns of later data
                            ' rows.
                            FitGainTable.Inertia.Add(0)
                        End If
                    Next i

                    ' The table is appended only after all its inertia values are read. If
                    ' anything above throws, the header is not added, and later data rows attach
                    ' to whichever table was added last.
                    Glb0.GLB_FitGainTables.Add(FitGainTable)
                Else
                    ' A data row belongs to the most recent table. If no header row has been read
                    ' yet, idx is -1, the lookup throws, and the row is reported as zero cells.
                    Dim idx As Integer = Glb0.GLB_FitGainTables.Count - 1
                    ' Each data row gets its own row object, so the rows appended to Table never
                    ' share state.
                    Dim vTable As New Glb0.FitGainTable

                    ' Sized to the header's inertia count, so SpeedFrequency(k) lines up with
                    ' Inertia(k).
                    vTable.Initialize(Glb0.GLB_FitGainTables(idx).Inertia.Count)

                    ' Continuing the example, data row "500,1000,1200,1500" under that header sets
                    ' NotchFrequency to 500. It sets SpeedFrequency(0) to (2) to 1000, 1200 and
                    ' 1500, matched to inertia 10, 20 and 30.
                    For i = 0 To cnt - 1
                        If i = 0 Then
                            If IsNumeric(GetItem(i)) = True Then
                                ' A non-numeric notch cell leaves the initialized value, but the
                                ' row is still added below.
                                vTable.NotchFrequency = GetItem(i)
                            End If
                        Else
                            ' Column i maps to SpeedFrequency(i - 1), and columns beyond the
                            ' inertia count are dropped. With three inertia values, columns 1 to 3
                            ' are read and column 4 is ignored.
                            If i <= Glb0.GLB_FitGainTables(idx).Inertia.Count Then
                                If IsNumeric(GetItem(i)) = True Then
                                    ' A non-numeric speed cell keeps its initialized value, so a
                                    ' blank cell does not shift later columns out of line with
                                    ' their inertia.
                                    vTable.SpeedFrequency(i - 1) = GetItem(i)
                                End If
                            End If
                        End If
                    Next i

                    ' Rows are appended in file order to the table at idx, which is the last
                    ' header read before them.
                    Glb0.GLB_FitGainTables(idx).Table.Add(vTable)
                End If
            Else
                ' Each case below must match the type string exactly. The cases check IsNumeric
                ' before storing a number, so a blank or text cell in a numeric column leaves its
                ' target unchanged and does not fail the row.
                Select Case p_Type
                    Case "FitGain2MotorType" 'Fit Gain 2ＰＮモータ種類
                        ' A row with a single cell reaches no assignment and leaves the motor type
                        ' as it was.
                        For i = 0 To cntlen
                            ' Column 0 is skipped and only column 1 is read. Each such row
                            ' overwrites the motor type.
                            If i = 0 Then
                            ElseIf i = 1 Then
                                If IsNumeric(GetItem(i)) = True Then
                                    Glb0.GLB_FG2_MoterType = GetItem(i)
                                End If
                            End If
                        Next i
                    Case "FitGain2Step2Linear" '20220414 FitGain2 Step2
                        ' Every case below uses the same pattern. The array grows by one with its
                        ' count as the new index, so a count of 0 gives a one-element array. The
                        ' count is raised only after the row is read, so it stays equal to the
                        ' number of filled slots.
                        ReDim Preserve Glb0.GLB_FG2_Step2Linear(Glb0.GLB_FG2_Step2LinearCount)
                        ' Initialize resets the newly grown slot. Columns missing from a short row
                        ' therefore get initialized values instead of values left in that slot by
                        ' an earlier row that failed before its count was raised.
                        Glb0.GLB_FG2_Step2Linear(Glb0.GLB_FG2_Step2LinearCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    ' The name needs no numeric check, so any cell, including an
                                    ' empty one, is stored after trimming.
                                    Glb0.GLB_FG2_Step2Linear(Glb0.GLB_FG2_Step2LinearCount).Name = Trim(GetItem(i))
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FG2_Step2Linear(Glb0.GLB_FG2_Step2LinearCount).Value = GetItem(i)
                                    End If
                            End Select
                        Next i
                        ' For example, from a count of 2 the ReDim above gives three elements and
                        ' slot 2 is filled. The count then becomes 3, ready to serve as the index
                        ' for the next row.
                        Glb0.GLB_FG2_Step2LinearCount += 1
                    ' Search rows use columns 0 to 7: a default marker, name, step 1 message and
                    ' three step counts, then two values range-checked through icnt.
                    Case "FitGain2Search"
                        ReDim Preserve Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount)
                        Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' With rounding, "1.2" becomes 1 and marks the default,
                                        ' while "0.5" becomes 0 and does not.
                                        icnt = GetItem(i)
                                        ' Only a value that converts to exactly 1 marks the
                                        ' default entry. Any other number leaves Def as
                                        ' initialized.
                                        If icnt = 1 Then
                                            ' Def is never set False here, so more than one search
                                            ' row can end up marked as default.
                                            Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Def = True
                                        End If
                                    End If
                                Case 1
                                    Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Name = Trim(GetItem(i))
                                Case 2
                                    Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Step1Message = Trim(GetItem(i))
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' The three step counts in columns 3 to 5 are stored
                                        ' without a range check, unlike columns 6 and 7.
                                        Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Step2Count = GetItem(i)
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Step3Count = GetItem(i)
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Step4Count = GetItem(i)
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        ' Only values below 2 are kept, and 2 or more leaves the
                                        ' initialized value. icnt is an Integer, so a fractional
                                        ' cell is rounded before this test.
                                        If icnt < 2 Then
                                            ' Only the upper bound is tested, so "0" and "1" are
                                            ' stored, and a negative cell such as "-1" also
                                            ' passes.
                                            Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Step4EndCondition = icnt
                                        End If
                                    End If
                                Case 7
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        If icnt < 2 Then
                                            ' Step5ReChoice uses the same bound of 2 as
                                            ' Step4EndCondition in column 6.
                                            Glb0.GLB_FitGain2Solution(Glb0.GLB_FitGain2SolutionCount).Step5ReChoice = icnt
                                        End If
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2SolutionCount += 1
                    ' Mode rows share the layout of search rows in columns 0 to 2. Columns 3 to 7
                    ' hold the mode's step settings, and only column 6 is range-checked.
                    Case "FitGain2Mode"
                        ReDim Preserve Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount)
                        Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        If icnt = 1 Then
                                            ' The default rule matches search rows: only a cell
                                            ' that converts to 1 sets Def, and nothing here clears
                                            ' it.
                                            Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Def = True
                                        End If
                                    End If
                                Case 1
                                    Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Name = Trim(GetItem(i))
                                Case 2
                                    Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Step1Message = Trim(GetItem(i))
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Step2Torque = GetItem(i)
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Step3Adaptive = GetItem(i)
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Step3Fir = GetItem(i)
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        ' The limit here is 3, so values below 3 are kept.
                                        If icnt < 3 Then
                                            ' With rounding, "2.4" becomes 2 and is stored, while
                                            ' "2.6" becomes 3 and is dropped.
                                            Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Step4Search = icnt
                                        End If
                                    End If
                                Case 7
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mode(Glb0.GLB_FitGain2ModeCount).Step4Fir = GetItem(i)
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2ModeCount += 1
                    ' Mach rows read columns 0 to 15. Any cells past column 15 fall through the
                    ' Select and are ignored, though they still count toward the reported cell
                    ' count.
                    Case "FitGain2Mach"
                        ReDim Preserve Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount)
                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        If icnt = 1 Then
                                            Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Def = True
                                        End If
                                    End If
                                Case 1
                                    Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Name = Trim(GetItem(i))
                                Case 2
                                    Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step1Message = Trim(GetItem(i))
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' Columns 3 to 11 are stored from numeric cells with no
                                        ' range check. Only columns 12 and 13 pass through icnt.
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2JTMaxSmall = GetItem(i)
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2JTMaxMiddle = GetItem(i)
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2InertiaSmall = GetItem(i)
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2InertiaMiddle = GetItem(i)
                                    End If
                                Case 7
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2InertiaLarge = GetItem(i)
                                    End If
                                Case 8
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2RigiditySmall = GetItem(i)
                                    End If
                                Case 9
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2RigidityMiddle = GetItem(i)
                                    End If
                                Case 10
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2RigidityLarge = GetItem(i)
                                    End If
                                Case 11
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step2VibrationLevel = GetItem(i)
                                    End If
                                Case 12
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        If icnt < 2 Then
                                            Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step3MaxRigidityMode = icnt
                                        End If
                                    End If
                                Case 13
                                    If IsNumeric(GetItem(i)) = True Then
                                        icnt = GetItem(i)
                                        ' Step3AdaptiveType accepts values below 3, while
                                        ' Step3MaxRigidityMode in column 12 accepts only values
                                        ' below 2.
                                        If icnt < 3 Then
                                            Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step3AdaptiveType = icnt
                                        End If
                                    End If
                                Case 14
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step3DepthMode1 = GetItem(i)
                                    End If
                                Case 15
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Mach(Glb0.GLB_FitGain2MachCount).Step3DepthMode2 = GetItem(i)
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2MachCount += 1
                    ' Parameter rows ignore column 0 and read six fields from columns 1 to 6.
                    ' Their assortment and number sit in columns 1 and 2, one place to the right
                    ' of the forced-change rows below.
                    Case "FitGain2Parameter"
                        ReDim Preserve Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount)
                        Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                ' Column 0 is not read for this type.
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).assortment = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).no = GetItem(i)
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).def = GetItem(i)
                                    End If
                                Case 4
                                    ' Kind is stored as trimmed text even when the cell is empty.
                                    Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).Kind = Trim(GetItem(i))
                                Case 5
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).order = GetItem(i)
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' The cell is compared as a number, so "1" and "1.0" both
                                        ' set recv. recv is never cleared here.
                                        If GetItem(i) = 1 Then
                                            ' A cell such as "0" or "2" leaves recv as
                                            ' initialized.
                                            Glb0.GLB_FitGain2Parameter(Glb0.GLB_FitGain2ParameterCount).recv = True
                                        End If
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2ParameterCount += 1
                    ' Step name rows fill StepNo, Title and Info from columns 0 to 2. The
                    ' "FitGainStartStepName" rows use the same layout but fill a separate array
                    ' and count.
                    Case "FitGain2StepName"
                        ReDim Preserve Glb0.GLB_FitGain2StepName(Glb0.GLB_FitGain2StepNameCount)
                        Glb0.GLB_FitGain2StepName(Glb0.GLB_FitGain2StepNameCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2StepName(Glb0.GLB_FitGain2StepNameCount).StepNo = GetItem(i)
                                    End If
                                Case 1
                                    Glb0.GLB_FitGain2StepName(Glb0.GLB_FitGain2StepNameCount).Title = Trim(GetItem(i))
                                Case 2
                                    Glb0.GLB_FitGain2StepName(Glb0.GLB_FitGain2StepNameCount).Info = Trim(GetItem(i))
                            End Select
                        Next i
                        Glb0.GLB_FitGain2StepNameCount += 1
                    ' Forced change rows read columns 0 to 4: assortment and number first, then
                    ' the type as text, then two numeric values.
                    Case "FitGain2ForcedChange"
                        ReDim Preserve Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount)
                        Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount).assortment = GetItem(i)
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount).no = GetItem(i)
                                    End If
                                Case 2
                                    Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount).type = Trim(GetItem(i))
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount).value = GetItem(i)
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2ForcedChange(Glb0.GLB_FitGain2ForcedChangeCount).exchg = GetItem(i)
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2ForcedChangeCount += 1
                    ' Step 1 rows map columns 0 to 7 to name, min, max, def, scale, assortment,
                    ' number and unit. Only the name and unit are taken as text.
                    Case "FitGain2Step1"
                        ReDim Preserve Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count)
                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).name = Trim(GetItem(i))
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).min = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).max = GetItem(i)
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).def = GetItem(i)
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).scale = GetItem(i)
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).assortment = GetItem(i)
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).no = GetItem(i)
                                    End If
                                Case 7
                                    Glb0.GLB_FitGain2Step1(Glb0.GLB_FitGain2Step1Count).unit = Trim(GetItem(i))
                            End Select
                        Next i
                        Glb0.GLB_FitGain2Step1Count += 1
                    ' Step 1 option rows take a comment text from column 0 and a numeric value
                    ' from column 1.
                    Case "FitGain2Step1Option"
                        ReDim Preserve Glb0.GLB_FitGain2Step1Option(Glb0.GLB_FitGain2Step1OptionCount)
                        Glb0.GLB_FitGain2Step1Option(Glb0.GLB_FitGain2Step1OptionCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    Glb0.GLB_FitGain2Step1Option(Glb0.GLB_FitGain2Step1OptionCount).comment = Trim(GetItem(i))
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step1Option(Glb0.GLB_FitGain2Step1OptionCount).value = GetItem(i)
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2Step1OptionCount += 1
                    ' Step 2 rows have a name and default in columns 0 and 1, followed by an
                    ' open-ended run of input pairs, so the length of each entry's input array
                    ' depends on its row.
                    Case "FitGain2Step2"
                        ReDim Preserve Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count)
                        Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).Initialize()

                        ' Counts the input pairs already completed for this row.
                        Dim inputCnt As Integer = 0
                        ' inputCnt restarts at 0 for every row, so each entry's inputs are indexed
                        ' from 0 regardless of earlier rows.
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).name = Trim(GetItem(i))
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).def = GetItem(i)
                                    End If
                                ' For example, row "A,5,10,X,11" gives name A and default 5.
                                ' Columns 2 and 3 give input(0) with No 10 and Name X. Column 4
                                ' gives input(1) with No 11 and Name "11", since the row ends
                                ' before that input's name column.
                                Case Else
                                    ' From column 2 on, the cells come in pairs: an even column
                                    ' holds the input number and the next odd column holds its
                                    ' name. For example, columns 2 and 3 fill input(0), and
                                    ' columns 4 and 5 fill input(1).
                                    If (i Mod 2) = 0 Then
                                        ' An empty or non-numeric number cell ends the list, so
                                        ' the rest of the row is ignored.
                                        If GetItem(i) = "" Then
                                            ' Exit For leaves only the column loop, so the entry
                                            ' is still counted below with the inputs read so far.
                                            Exit For
                                        End If

                                        If IsNumeric(GetItem(i)) = True Then
                                            ' ReDim Preserve sizes input to inputCnt + 1 elements
                                            ' and keeps the pairs already read.
                                            ReDim Preserve Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).input(inputCnt)

                                            Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).input(inputCnt).No = GetItem(i)
                                            ' The number is also stored as the name, so the entry
                                            ' has a name even if the row ends before its name
                                            ' column. The odd column then overwrites it.
                                            Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).input(inputCnt).Name = GetItem(i)
                                        Else
                                            Exit For
                                        End If
                                    Else
                                        ' inputCnt advances only after the name, so
                                        ' input(inputCnt) here is the slot grown by the preceding
                                        ' even column.
                                        Glb0.GLB_FitGain2Step2(Glb0.GLB_FitGain2Step2Count).input(inputCnt).Name = GetItem(i)
                                        inputCnt += 1
                                    End If
                            End Select
                        Next i
                        Glb0.GLB_FitGain2Step2Count += 1
                    ' Step 5 rows take a number, name and step 1 value from columns 0 to 2, then
                    ' up to four condition blocks of five columns each.
                    Case "FitGain2Step5"
                        ReDim Preserve Glb0.GLB_FitGain2Step5(Glb0.GLB_FitGain2Step5Count)
                        With Glb0.GLB_FitGain2Step5(Glb0.GLB_FitGain2Step5Count)
                            .Initialize(3)
                            For i = 0 To cntlen
                                If i = 0 Then
                                    If IsNumeric(GetItem(i)) Then
                                        .No = GetItem(i)
                                    End If
                                ElseIf i = 1 Then
                                    ' The name is stored as trimmed text with no check.
                                    .Name = Trim(GetItem(i))
                                ElseIf i = 2 Then
                                    If IsNumeric(GetItem(i)) = True Then
                                        .Step1 = GetItem(i)
                                    End If
                                Else
                                    ' From column 3 on, each condition takes a block of five
                                    ' columns: Name, Ext, Sort, LimVal, LimCond. For example,
                                    ' column 12 gives (12 - 3) Mod 5 = 4 and (12 - 3) \ 5 = 1, so
                                    ' it is Condition(1).LimCond.
                                    Dim iItem As Integer = (i - 3) Mod 5
                                    ' Column 8 gives iItem 0 and iCond 1, so it starts
                                    ' Condition(1) with its Name. Column 22 gives iItem 4 and
                                    ' iCond 3, making it the last column read, as
                                    ' Condition(3).LimCond.
                                    Dim iCond As Integer = (i - 3) \ 5
                                    ' Only conditions 0 to 3 are read, so column 23 and later are
                                    ' ignored.
                                    If iCond <= 3 Then
                                        Select Case iItem
                                            Case 0
                                                ' All five condition fields, LimVal included, are
                                                ' stored as trimmed text without a numeric check.
                                                .Condition(iCond).Name = Trim(GetItem(i))
                                            Case 1
                                                .Condition(iCond).Ext = Trim(GetItem(i))
                                            Case 2
                                                .Condition(iCond).Sort = Trim(GetItem(i))
                                            Case 3
                                                .Condition(iCond).LimVal = Trim(GetItem(i))
                                            Case 4
                                                .Condition(iCond).LimCond = Trim(GetItem(i))
                                        End Select
                                    End If
                                End If
                            Next i
                        End With
                        Glb0.GLB_FitGain2Step5Count += 1
                    ' Display rows read Name, Ext and LimVal from columns 1 to 3. LimVal is
                    ' numeric-checked here, unlike the LimVal of step 5 conditions.
                    Case "FitGain2Step5Display"
                        ' This table holds at most four rows, and rows beyond the fourth are
                        ' skipped without error. The array is not resized here, so slots 0 to 3
                        ' must already exist.
                        If Glb0.GLB_FitGain2Step5DisplayCount <= 3 Then
                            ' No Initialize runs on this slot, so fields the row does not supply
                            ' keep whatever the slot already held.
                            With Glb0.GLB_FitGain2Step5Display(Glb0.GLB_FitGain2Step5DisplayCount)
                                For i = 0 To cntlen
                                    Select Case i
                                        Case 0
                                        ' Column 0 is not read for this type.
                                        Case 1
                                            .Name = Trim(GetItem(i))
                                        Case 2
                                            .Ext = Trim(GetItem(i))
                                        Case 3
                                            If IsNumeric(GetItem(i)) = True Then
                                                .LimVal = GetItem(i)
                                            End If
                                    End Select
                                Next i
                            End With
                            ' The count stops at 4, so later display rows leave it unchanged.
                            Glb0.GLB_FitGain2Step5DisplayCount += 1
                        End If
                    ' Step 5 option rows read columns 0 to 10 into name, assortment, number, kind,
                    ' a from-to area, scale and unit, then three further text fields.
                    Case "FitGain2Step5Option" 'Fit Gain 2 Step5 Option
                        ReDim Preserve Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount)
                        Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Name = Trim(GetItem(i))
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Assortment = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).No = GetItem(i)
                                    End If
                                Case 3
                                    Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Kind = Trim(GetItem(i))
                                Case 4
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Area_from = GetItem(i)
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Area_to = GetItem(i)
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' Scale requires a numeric cell, yet the value assigned is
                                        ' the trimmed text of that cell.
                                        Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Scale = Trim(GetItem(i))
                                    End If
                                Case 7
                                    Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Unit = Trim(GetItem(i))
                                Case 8
                                    Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Adjust = Trim(GetItem(i))
                                Case 9
                                    Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Caution = Trim(GetItem(i))
                                Case 10
                                    Glb0.GLB_FitGain2Step5Option(Glb0.GLB_FitGain2Step5OptionCount).Header = Trim(GetItem(i))
                            End Select
                        Next i
                        Glb0.GLB_FitGain2Step5OptionCount += 1
                    ' Update parameter rows build a new object per row from name, assortment and
                    ' number. The object is appended to a list rather than stored by growing an
                    ' array.
                    Case "FitGainUpdateParameter"
                        Dim FgSvcValue As New Glb0.GainTuningParameter
                        FgSvcValue.Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    FgSvcValue.Name = Trim(GetItem(i))
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        FgSvcValue.Assortment = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        FgSvcValue.No = GetItem(i)
                                    End If
                            End Select
                        Next i
                        ' The list and its separate count both grow here. They stay equal only as
                        ' long as every addition raises both.
                        Glb0.GLB_FG_UpdatePara.Add(FgSvcValue)
                        Glb0.GLB_FG_UpdateParaCount += 1

                    ' Torque filter rows read rigidity, time and term from columns 0 to 2 into a
                    ' new object per row.
                    Case "FitGainTwoStageFilter"
                        Dim tmp As New Glb0.FitGainTwoStageTorqueFilter

                        tmp.Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        tmp.rigidity = GetItem(i)
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        tmp.time = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        tmp.term = GetItem(i)
                                    End If
                            End Select
                        Next i
                        ' The list and its count are raised together, as for the update
                        ' parameters.
                        Glb0.GLB_FitGainTwoStageTorqueFilter.Add(tmp)
                        Glb0.GLB_FitGainTwoStageTorqueFilterCount += 1
                    ' Response pattern rows take a rigidity from column 0 and every numeric cell
                    ' after it as a response, so rows may differ in length.
                    Case "FitGainResponsePattern"
                        Dim wLen As Integer
                        Dim tmp As New Glb0.FitGainResponsePattern

                        tmp.Initialize()
                        For i = 0 To cntlen
                            If i = 0 Then
                                If IsNumeric(GetItem(i)) = True Then
                                    tmp.rigidity = GetItem(i)
                                End If
                            Else
                                ' Non-numeric cells are skipped rather than stored as 0, so a gap
                                ' in the row shifts later responses one place left.
                                If IsNumeric(GetItem(i)) = True Then
                                    tmp.response.Add(GetItem(i))
                                End If
                            End If
                        Next i
                        ' wLen is the number of numeric responses actually kept, not the row's
                        ' column count.
                        wLen = tmp.response.Count
                        ' The global count holds the longest response list seen so far and only
                        ' grows. Rows of 5 and then 7 responses leave it at 7.
                        If wLen > Glb0.GLB_FitGainResponsePatternNoCount Then
                            Glb0.GLB_FitGainResponsePatternNoCount = wLen
                        End If
                        ' The pattern is appended even when no cell after column 0 was numeric.
                        ' Such a row adds an entry with no responses and leaves the longest count
                        ' unchanged.
                        Glb0.GLB_FitGainResponsePattern.Add(tmp)
                    Case "FitGainVibrationTimes"
                        ' One row sets four single globals, and a later row of this type
                        ' overwrites them.
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGainVibrationTimes = GetItem(i)
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_PosControlCycle = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_VelControlCycle = GetItem(i)
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FrictionCount = GetItem(i)
                                    End If
                            End Select
                        Next i
                    ' Depth rows hold one value. Only the first cell is stored, and a later row
                    ' overwrites it.
                    Case "FitGainDepth"
                        'Fit Gain 2 Step5のデプスマージン
                        For i = 0 To cntlen
                            ' Only column 0 is read, and the loop ends at column 1.
                            If i = 0 Then
                                If IsNumeric(GetItem(i)) = True Then
                                    Glb0.GLB_FitGainDepthMargin = GetItem(i)
                                End If
                            Else
                                Exit For
                            End If
                        Next i
                    ' Start step name rows have the same three-column layout as step name rows but
                    ' fill their own array and count.
                    Case "FitGainStartStepName"
                        ReDim Preserve Glb0.GLB_FitGain2StartStepName(Glb0.GLB_FitGain2StartStepNameCount)
                        Glb0.GLB_FitGain2StartStepName(Glb0.GLB_FitGain2StartStepNameCount).Initialize()
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2StartStepName(Glb0.GLB_FitGain2StartStepNameCount).StepNo = GetItem(i)
                                    End If
                                Case 1
                                    Glb0.GLB_FitGain2StartStepName(Glb0.GLB_FitGain2StartStepNameCount).Title = Trim(GetItem(i))
                                Case 2
                                    Glb0.GLB_FitGain2StartStepName(Glb0.GLB_FitGain2StartStepNameCount).Info = Trim(GetItem(i))
                            End Select
                        Next i
                        Glb0.GLB_FitGain2StartStepNameCount += 1
                    ' A numbered row starts a new entry with two sets of title, header and
                    ' message. A row whose first cell is not numeric instead continues the message
                    ' text of the latest entry.
                    Case "FitGainStart"
                        ' Length was checked at the top, so GetItem(0) exists here.
                        If IsNumeric(GetItem(0)) = True Then '番号が数字だったら新規
                            ReDim Preserve Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount)
                            Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Initialize()
                            For i = 0 To cntlen
                                Select Case i
                                    Case 0
                                        ' Column 0 was already checked as numeric above, so it is
                                        ' assigned here without another test.
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).p_no = GetItem(i)
                                    Case 1
                                        ' Columns 1 to 3 fill set 0 and columns 4 to 6 fill set 1.
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Title(0) = Trim(GetItem(i))
                                    Case 2
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Header(0) = Trim(GetItem(i))
                                    Case 3
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Message(0) = Trim(GetItem(i))
                                    Case 4
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Title(1) = Trim(GetItem(i))
                                    Case 5
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Header(1) = Trim(GetItem(i))
                                    Case 6
                                        Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount).Message(1) = Trim(GetItem(i))
                                End Select
                            Next i
                            Glb0.GLB_FitGainStartCount += 1
                        Else
                            ' A continuation row that comes before any numbered row has no entry
                            ' to extend and is skipped.
                            If Glb0.GLB_FitGainStartCount > 0 Then
                                ' For example, row "1,T,H,line1,T2,H2,lineA" creates an entry. A
                                ' following row ",,,line2" has cntlen 3, so Message(0) becomes
                                ' "line1", CrLf, "line2", while Message(1) stays "lineA".
                                If cntlen >= 3 Then '項目3があればMessage(0)に追加
                                    ' Each continuation row adds one line to the last entry's
                                    ' messages, joined with CrLf. Its other columns are ignored.
                                    Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount - 1).Message(0) &= vbCrLf & Trim(GetItem(3))
                                End If
                                If cntlen >= 6 Then '項目6があればMessage(1)に追加
                                    ' The entry at Count - 1 is the last numbered row, since the
                                    ' count was raised right after that row was stored.
                                    Glb0.GLB_FitGainStart(Glb0.GLB_FitGainStartCount - 1).Message(1) &= vbCrLf & Trim(GetItem(6))
                                End If
                            End If
                        End If
                    Case "FitGainStartPara"
                        ' Every row fills the same shared record, so each one overwrites the
                        ' previous values. resetf is only ever set to True here.
                        For i = 0 To cntlen
                            Select Case i
                                Case 0
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' Assortment and number are stored only from numeric
                                        ' cells, so a blank cell keeps the value left by an
                                        ' earlier row.
                                        Glb0.GLB_FitGain2StartPara.assortment = GetItem(i)
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(i)) = True Then
                                        Glb0.GLB_FitGain2StartPara.no = GetItem(i)
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(i)) = True Then
                                        ' CInt rounds a fractional cell before it is compared with
                                        ' 1.
                                        If CInt(GetItem(i)) = 1 Then
                                            ' A cell that rounds to anything other than 1 leaves
                                            ' resetf unchanged, as "0" or "2" do. "0.6" rounds to
                                            ' 1 and sets it.
                                            Glb0.GLB_FitGain2StartPara.resetf = True
                                        End If
                                    End If
                            End Select
                        Next i
                End Select
            End If
        Catch ex As Exception
            ' Zero tells the caller the row failed. Every case raises its count only after its
            ' loop, so a row that throws is not counted and the next row of the same type reuses
            ' that slot.
            cnt = 0
        Finally
            ' This runs on every exit, including the early Exit Sub and the Catch. The caller
            ' therefore always gets cnt back: the cell count on success, zero otherwise.
            i = cnt
        End Try
    End Sub

End Module
End Namespace

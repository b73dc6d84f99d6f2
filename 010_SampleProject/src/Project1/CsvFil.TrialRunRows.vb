' Parses rows of a sectioned settings CSV into module-level arrays, and loads an object-monitor
' definition file once. LoadGetSelretiaData receives one row already split into fields, plus the
' name of the section the row belongs to. It grows the matching global array by one element, fills
' that element field by field, then advances the matching counter so the next row of that section
' lands after it. The caller learns through the ByRef i argument how many fields were consumed.
' CSV_GetObjectMonitor guards its load with the LoadF.ObjectMonitor flag, so the file is read and
' synchronised on each call until one attempt succeeds.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' Each section's array must stay in step with its counter: the counter holds the number of
    ''' filled elements and is also the index of the next slot. Fields that fail IsNumeric are
    ''' skipped, so the element keeps whatever Initialize() set. Fields past the last known position
    ''' stop the loop without error. i receives GetItem.Length on success, and 0 on an empty row or
    ''' any exception.
    ''' </summary>
    Private Sub LoadGetSelretiaData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)

        Dim j As Integer
        Dim rc As Integer
        Dim wrk As String
        Dim w_Cnt As Integer

        Try
            ' rc starts at 0 so that the early exit for an empty row and every exception report
            ' zero consumed fields through the Finally block.
            rc = 0

            ' An empty row leaves all globals untouched, and Exit Sub inside Try still runs
            ' Finally, so i becomes 0. A Nothing array throws on .Length and is caught, which also
            ' gives 0.
            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            ' w_Cnt is the last index, so a row of 7 fields loops j = 0 to 6.
            w_Cnt = GetItem.Length - 1

            Select Case p_Type
                ' Only the first field is read in this section, and it must be numeric to replace
                ' GLB_TeTimer1Interval; otherwise the previous interval stays. No array or counter
                ' is touched here.
                Case "COMMON PARAMETER"
                    For j = 0 To w_Cnt

                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeTimer1Interval = CInt(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select

                    Next

                Case "JOG COMMAND PARAMETER"
                    ' ReDim Preserve with the count as the upper bound grows the array to count +
                    ' 1 elements and keeps earlier rows. With GLB_TesJogSettingCount = 2, the
                    ' array gets indices 0 to 2 and the new row fills index 2. Initialize() runs
                    ' before any field is read, so fields the row does not supply still have their
                    ' initialised values.
                    ReDim Preserve GLB_TesJogSetting(GLB_TesJogSettingCount)
                    GLB_TesJogSetting(GLB_TesJogSettingCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    ' CInt rounds a fractional numeric string to the nearest
                                    ' integer, with halves going to even, so "2.5" becomes 2. A
                                    ' value outside Integer range throws, which sends control to
                                    ' the Catch with i = 0 and the counter not advanced.
                                    GLB_TesJogSetting(GLB_TesJogSettingCount).LineNo = CInt(GetItem(j))
                                End If
                            Case 1
                                ' Text fields are taken without a numeric check, and Trim removes
                                ' surrounding spaces so padding in the file does not reach the
                                ' stored name.
                                GLB_TesJogSetting(GLB_TesJogSettingCount).ItemName = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesJogSetting(GLB_TesJogSettingCount).AreaFrom = CInt(GetItem(j))
                                End If
                            Case 3
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesJogSetting(GLB_TesJogSettingCount).AreaTo = CInt(GetItem(j))
                                End If
                            Case 4
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesJogSetting(GLB_TesJogSettingCount).Value = CInt(GetItem(j))
                                End If
                            Case 5
                                GLB_TesJogSetting(GLB_TesJogSettingCount).Unit = Trim(GetItem(j))
                            Case 6
                                If IsNumeric(GetItem(j)) Then
                                    ' Scaling uses CDbl, so it keeps a fractional factor such as
                                    ' 0.1 that the CInt fields would round away.
                                    GLB_TesJogSetting(GLB_TesJogSettingCount).Scaling = CDbl(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    ' The counter advances only after the loop finishes. If a conversion throws,
                    ' the grown slot stays uncounted, and the next row of this section reuses that
                    ' index because ReDim Preserve runs again with the same bound.
                    GLB_TesJogSettingCount = GLB_TesJogSettingCount + 1
                ' Same layout as the jog command section, plus Bunrui in field 7 and No in field
                ' 8. A 9-field row fills every member, while a 7-field row leaves those two at
                ' their initialised values.
                Case "JOG PROTECT PARAMETER"
                    ReDim Preserve GLB_TesProtectSetting(GLB_TesProtectSettingCount)
                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).LineNo = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_TesProtectSetting(GLB_TesProtectSettingCount).ItemName = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).AreaFrom = CInt(GetItem(j))
                                End If
                            Case 3
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).AreaTo = CInt(GetItem(j))
                                End If
                            Case 4
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).Value = CInt(GetItem(j))
                                End If
                            Case 5
                                GLB_TesProtectSetting(GLB_TesProtectSettingCount).Unit = Trim(GetItem(j))
                            Case 6
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).Scaling = CDbl(GetItem(j))
                                End If
                            Case 7
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).Bunrui = CInt(GetItem(j))
                                End If
                            Case 8
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TesProtectSetting(GLB_TesProtectSettingCount).No = CInt(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_TesProtectSettingCount = GLB_TesProtectSettingCount + 1
                ' Fields 4 to 6 are kept as trimmed strings rather than numbers, so non-numeric
                ' text in them is stored as-is. Unit and Scaling sit in fields 7 and 8 here, not 5
                ' and 6 as in the other setting sections.
                Case "STEP COMMAND PARAMETER"
                    ReDim Preserve GLB_TeuSetting(GLB_TeuSettingCount)
                    GLB_TeuSetting(GLB_TeuSettingCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuSetting(GLB_TeuSettingCount).LineNo = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_TeuSetting(GLB_TeuSettingCount).ItemName = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuSetting(GLB_TeuSettingCount).AreaFrom = CInt(GetItem(j))
                                End If
                            Case 3
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuSetting(GLB_TeuSettingCount).AreaTo = CInt(GetItem(j))
                                End If
                            Case 4
                                GLB_TeuSetting(GLB_TeuSettingCount).JogValue = Trim(GetItem(j))
                            Case 5
                                GLB_TeuSetting(GLB_TeuSettingCount).StepValue = Trim(GetItem(j))
                            Case 6
                                GLB_TeuSetting(GLB_TeuSettingCount).ZeroValue = Trim(GetItem(j))
                            Case 7
                                GLB_TeuSetting(GLB_TeuSettingCount).Unit = Trim(GetItem(j))
                            Case 8
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuSetting(GLB_TeuSettingCount).Scaling = CDbl(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_TeuSettingCount = GLB_TeuSettingCount + 1
                ' Field positions match the jog protect section, but rows go into
                ' GLB_TeuProtectSetting with its own counter.
                Case "STEP PROTECT PARAMETER"
                    ReDim Preserve GLB_TeuProtectSetting(GLB_TeuProtectSettingCount)
                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).LineNo = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).ItemName = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).AreaFrom = CInt(GetItem(j))
                                End If
                            Case 3
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).AreaTo = CInt(GetItem(j))
                                End If
                            Case 4
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).Value = CInt(GetItem(j))
                                End If
                            Case 5
                                GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).Unit = Trim(GetItem(j))
                            Case 6
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).Scaling = CDbl(GetItem(j))
                                End If
                            Case 7
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).Bunrui = CInt(GetItem(j))
                                End If
                            Case 8
                                If IsNumeric(GetItem(j)) Then
                                    GLB_TeuProtectSetting(GLB_TeuProtectSettingCount).No = CInt(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_TeuProtectSettingCount = GLB_TeuProtectSettingCount + 1
                ' A message containing commas arrives split across several fields. Field 2 starts
                ' the message, and each further non-blank field is appended with the comma
                ' restored between them.
                Case "ERROR BIT MESSAGE"
                    ReDim Preserve GLB_SelretiaErrBit(GLB_SelretiaErrBitCount)
                    GLB_SelretiaErrBit(GLB_SelretiaErrBitCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SelretiaErrBit(GLB_SelretiaErrBitCount).ErrBit = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_SelretiaErrBit(GLB_SelretiaErrBitCount).ErrBitName = Trim(GetItem(j))
                            Case 2
                                GLB_SelretiaErrBit(GLB_SelretiaErrBitCount).ErrBitMessage = Trim(GetItem(j))
                            Case Else
                                ' RTrim drops only trailing spaces, so leading spaces after a
                                ' comma survive, unlike field 2, which is fully trimmed. The first
                                ' blank field ends the message: fields 7, NAME, Over, limit, "", x
                                ' give the message Over,limit, and x is ignored.
                                wrk = RTrim(GetItem(j))
                                If wrk = "" Then
                                    Exit For
                                Else
                                    GLB_SelretiaErrBit(GLB_SelretiaErrBitCount).ErrBitMessage = GLB_SelretiaErrBit(GLB_SelretiaErrBitCount).ErrBitMessage & "," & wrk
                                End If
                        End Select
                    Next
                    GLB_SelretiaErrBitCount = GLB_SelretiaErrBitCount + 1
                ' Only a numeric mode and a trimmed name are read; any further fields are ignored.
                Case "SPSR USE CHECK"
                    ReDim Preserve GLB_SpsrUseCheck(GLB_SpsrUseCheckCount)
                    GLB_SpsrUseCheck(GLB_SpsrUseCheckCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrUseCheck(GLB_SpsrUseCheckCount).Mode = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_SpsrUseCheck(GLB_SpsrUseCheckCount).Name = Trim(GetItem(j))
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_SpsrUseCheckCount = GLB_SpsrUseCheckCount + 1
                ' Rows go into GLB_FG_TeuSetting but are counted with GLB_FG_SettingCount, so this
                ' array and that counter form the pair that must stay in step.
                Case "FITGAIN STEP PARAMETER"
                    ReDim Preserve GLB_FG_TeuSetting(GLB_FG_SettingCount)
                    GLB_FG_TeuSetting(GLB_FG_SettingCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_FG_TeuSetting(GLB_FG_SettingCount).LineNo = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_FG_TeuSetting(GLB_FG_SettingCount).ItemName = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_FG_TeuSetting(GLB_FG_SettingCount).AreaFrom = CInt(GetItem(j))
                                End If
                            Case 3
                                If IsNumeric(GetItem(j)) Then
                                    GLB_FG_TeuSetting(GLB_FG_SettingCount).AreaTo = CInt(GetItem(j))
                                End If
                            Case 4
                                If IsNumeric(GetItem(j)) Then
                                    GLB_FG_TeuSetting(GLB_FG_SettingCount).Value = CInt(GetItem(j))
                                End If
                            Case 5
                                GLB_FG_TeuSetting(GLB_FG_SettingCount).Unit = Trim(GetItem(j))
                            Case 6
                                If IsNumeric(GetItem(j)) Then
                                    GLB_FG_TeuSetting(GLB_FG_SettingCount).Scaling = CDbl(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_FG_SettingCount = GLB_FG_SettingCount + 1
                ' Same nine-field layout as the other protect sections, appended to
                ' GLB_SpsrProtectSetting.
                Case "SPSR PROTECT PARAMETER"
                    ReDim Preserve GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount)
                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).Initialize()

                    For j = 0 To w_Cnt
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).LineNo = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).ItemName = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).AreaFrom = CInt(GetItem(j))
                                End If
                            Case 3
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).AreaTo = CInt(GetItem(j))
                                End If
                            Case 4
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).Value = CInt(GetItem(j))
                                End If
                            Case 5
                                GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).Unit = Trim(GetItem(j))
                            Case 6
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).Scaling = CDbl(GetItem(j))
                                End If
                            Case 7
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).Bunrui = CInt(GetItem(j))
                                End If
                            Case 8
                                If IsNumeric(GetItem(j)) Then
                                    GLB_SpsrProtectSetting(GLB_SpsrProtectSettingCount).No = CInt(GetItem(j))
                                End If
                            Case Else
                                Exit For
                        End Select
                    Next
                    GLB_SpsrProtectSettingCount = GLB_SpsrProtectSettingCount + 1
                ' An unrecognised section name changes nothing, yet rc is still set to the field
                ' count below. From i alone, the caller cannot tell such a row from one that was
                ' stored.
                Case Else

            End Select

            ' Reached only when no exception occurred; returning the field count tells the caller
            ' the row was consumed.
            rc = GetItem.Length
            Exit Sub

        Catch ex As Exception
            ' Any exception, such as a CInt overflow, is swallowed here. The caller sees i = 0,
            ' and rows already stored in the arrays are kept.
            rc = 0

        Finally
            ' Runs on every exit path, including the early Exit Sub, so i is written exactly once
            ' per call.
            i = rc

        End Try


    End Sub

    ''' <summary>
    ''' Returns True when the object-monitor data is already loaded or is loaded by this call.
    ''' Returns False when loading or synchronising fails, leaving LoadF.ObjectMonitor False so a
    ''' later call tries again.
    ''' </summary>
    Public Function CSV_GetObjectMonitor() As Boolean
        Dim wrkFileName As String
        Dim strAppPath As String

        If LoadF.ObjectMonitor = False Then
            ' The relative path is built under ini\def from what GLB_GetDefFilePath returns for
            ' DefFilePrm.ObjectMonitor, and is then resolved by UTY_AppDataFullPath.
            strAppPath = "ini\def\" & GLB_GetDefFilePath(DefFilePrm.ObjectMonitor, True)
            wrkFileName = UTY_AppDataFullPath(strAppPath)

            ' OrElse short-circuits, so SycObjectTreeAndValue runs only after FIL_CSVLoadObjList
            ' succeeds. Exit Function returns the unassigned Boolean result, which is False.
            If FIL_CSVLoadObjList(wrkFileName) = False OrElse SycObjectTreeAndValue() = False Then
                Exit Function
            End If
            ' The flag is set only after both steps succeed, so later calls skip reading the file.
            LoadF.ObjectMonitor = True
        End If
        Return True
    End Function

End Module
End Namespace

' Parses one row of a wizard control file, already split into text fields, into module-level
' arrays chosen by the section name in p_Type, and reports back through i how many fields the row
' had. For most sections a row whose first field is numeric starts a new record at index Count,
' and a row with a non-numeric first field continues the last record. Continuation rows therefore
' only work when they come after their starting row and before the next one. Each array grows by
' one slot per record through ReDim Preserve, and its Count variable is both the next free index
' and the number of records. CSV_GetPinData loads the pin assignment definition file once and
' records success in a flag that later calls check first.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil
	
	'Wizardåˆ¶å¾¡ãƒ•ã‚¡ã‚¤ãƒ«ã®èª­ã¿è¾¼ã¿ï¼ˆãƒ†ã‚­ã‚¹ãƒˆã‚¢ãƒ¬ã‚¤æ™‚ï¼‰
	Private Sub LoadGetWizardParam(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)
		Dim w_cntMax As Integer
		Dim j As Integer
		
		' Holds the value handed back through i. It stays 0 until every field of the row has been
		' stored.
		Dim e_rtn As Integer
		' Index of the use_para slot being filled when a WizardSetting continuation row adds one
		' more parameter to the previous setting.
		Dim w_tempCnt As Integer

        e_rtn = 0
        Try

            ' The Exit Sub still runs the Finally block, so i becomes 0 for an empty row. A
            ' Nothing array throws here instead and reaches the Catch, which also leaves i at 0.
            If (GetItem.Length <= 0) Then
                Exit Sub
            End If

            ' Highest field index, used as the loop bound. For example, the row "3,1,5,Name,Text"
            ' gives 4, and fields past the last Case of a section are read by the loop but not
            ' stored.
            w_cntMax = UBound(GetItem)

            Select Case p_Type
                'ã‚¨ãƒ©ãƒ¼æƒƒ ±
                Case "WizardError"
                    ' A numeric first field starts a new error record. Otherwise the row is a
                    ' continuation line whose fifth field is added to the previous record's
                    ' message.
                    If IsNumeric(GetItem(0)) = True Then
                        ' Grows the array by exactly one slot. Because Count is the new upper
                        ' bound, the slot at index Count is the one filled below.
                        ReDim Preserve GLB_WizardError(GLB_WizardErrorCount)
                        GLB_WizardError(GLB_WizardErrorCount).Initialize()

                        For j = 0 To w_cntMax
                            Select Case j
                                Case 0
                                    ' A non-numeric cell leaves the value that Initialize set.
                                    ' CInt rounds fractions to the nearest even integer, so "2.5"
                                    ' becomes 2, and a numeric string outside Integer range throws
                                    ' into the Catch.
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardError(GLB_WizardErrorCount).mon_no = CInt(GetItem(j))
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardError(GLB_WizardErrorCount).err_bit = CInt(GetItem(j))
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardError(GLB_WizardErrorCount).err_val = CInt(GetItem(j))
                                    End If
                                Case 3
                                    GLB_WizardError(GLB_WizardErrorCount).err_name = Trim(GetItem(j))
                                Case 4
                                    GLB_WizardError(GLB_WizardErrorCount).err_message = Trim(GetItem(j))
                            End Select

                        Next

                        GLB_WizardErrorCount = GLB_WizardErrorCount + 1
                    Else
                        ' Needs a previous record and at least five fields. For the row ",,,,more
                        ' text" and a message "Line one", the result is "Line one" followed by
                        ' CrLf and "more text".
                        If GLB_WizardErrorCount > 0 And w_cntMax >= 4 Then
                            GLB_WizardError(GLB_WizardErrorCount - 1).err_message = GLB_WizardError(GLB_WizardErrorCount - 1).err_message & vbCrLf & Trim(GetItem(4))
                        End If
                    End If

                    '2020
                    'Wizardé¸æŠžé …ç›®æƒƒ ±
                Case "WizardSetting"

                    ' A numeric first field starts a new setting with up to one parameter, taken
                    ' from fields 5 to 7. A non-numeric first row adds one more parameter to the
                    ' last setting.
                    If IsNumeric(GetItem(0)) = True Then
                        ReDim Preserve GLB_WizardSetting(GLB_WizardSettingCount)
                        GLB_WizardSetting(GLB_WizardSettingCount).Initialize()

                        w_tempCnt = 0

                        ' Not guarded by IsNumeric like the other fields, but the If above has
                        ' already checked field 0.
                        GLB_WizardSetting(GLB_WizardSettingCount).no = CInt(GetItem(0))

                        For j = 1 To w_cntMax

                            Select Case j

                                Case 1
                                    GLB_WizardSetting(GLB_WizardSettingCount).title = Trim(GetItem(j))
                                Case 2
                                    GLB_WizardSetting(GLB_WizardSettingCount).message = Trim(GetItem(j))
                                Case 3
                                    ' The comparison ignores case and surrounding blanks, so
                                    ' "true" or " TRUE " set disp. Any other text leaves disp at
                                    ' its initialised value.
                                    If Trim(GetItem(j)).ToUpper = "TRUE" Then
                                        GLB_WizardSetting(GLB_WizardSettingCount).disp = True
                                    End If
                                Case 4
                                ' Field 4 is skipped here and in the continuation branch.
                                Case 5
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardSetting(GLB_WizardSettingCount).use_para(0).assortment = CInt(GetItem(j))
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardSetting(GLB_WizardSettingCount).use_para(0).no = CInt(GetItem(j))
                                    End If
                                Case 7
                                    ' Only a cell that trims to exactly "1" sets resetf. Values
                                    ' such as "01" or "true" do not.
                                    If Trim(GetItem(j)) = "1" Then
                                        GLB_WizardSetting(GLB_WizardSettingCount).use_para(0).resetf = True
                                    End If
                            End Select

                        Next

                        ' Counted only after the whole row is parsed. If a CInt throws first, the
                        ' slot stays allocated but uncounted, and the next new record
                        ' re-initialises and reuses it.
                        GLB_WizardSettingCount = GLB_WizardSettingCount + 1
                    Else
                        If GLB_WizardSettingCount > 0 Then
                            ' The current length is also the index of the slot about to be added.
                            ' For example, a length of 1 means ReDim to upper bound 1, and the new
                            ' parameter goes into use_para(1).
                            w_tempCnt = GLB_WizardSetting(GLB_WizardSettingCount - 1).use_para.Length
                            ReDim Preserve GLB_WizardSetting(GLB_WizardSettingCount - 1).use_para(w_tempCnt)
                            GLB_WizardSetting(GLB_WizardSettingCount - 1).use_para(w_tempCnt).Initialize()

                            ' Continuation rows carry parameter data only. Their title, message
                            ' and disp columns 1 to 3 are not read.
                            For j = 4 To w_cntMax

                                Select Case j
                                    Case 4
                                    Case 5
                                        If IsNumeric(GetItem(j)) = True Then
                                            GLB_WizardSetting(GLB_WizardSettingCount - 1).use_para(w_tempCnt).assortment = CInt(GetItem(j))
                                        End If
                                    Case 6
                                        If IsNumeric(GetItem(j)) = True Then
                                            GLB_WizardSetting(GLB_WizardSettingCount - 1).use_para(w_tempCnt).no = CInt(GetItem(j))
                                        End If
                                    Case 7
                                        If Trim(GetItem(j)) = "1" Then
                                            GLB_WizardSetting(GLB_WizardSettingCount - 1).use_para(w_tempCnt).resetf = True
                                        End If
                                End Select

                            Next
                        End If
                    End If


                    'ãƒ¢ãƒ‹ã‚¿æƒƒ ±
                Case "WizardMonitor"
                    ' Has no numeric check on field 0, so every row, a heading row included, adds
                    ' a monitor record. Non-numeric number cells keep their initialised values.
                    ReDim Preserve GLB_WizardMonitor(GLB_WizardMonitorCount)
                    GLB_WizardMonitor(GLB_WizardMonitorCount).Initialize()

                    For j = 0 To w_cntMax
                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardMonitor(GLB_WizardMonitorCount).p_no = CInt(GetItem(j))
                                End If
                            Case 1
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardMonitor(GLB_WizardMonitorCount).mon_no = CInt(GetItem(j))
                                End If
                            Case 2
                                GLB_WizardMonitor(GLB_WizardMonitorCount).mon_name = Trim(GetItem(j))
                            Case 3
                                GLB_WizardMonitor(GLB_WizardMonitorCount).mon_info = Trim(GetItem(j))
                        End Select
                    Next

                    GLB_WizardMonitorCount = GLB_WizardMonitorCount + 1

                    'Wizardæ–‡å­—åˆ—æƒƒ ±
                Case "WizardString"
                    ' Like the error section, a non-numeric first field marks a continuation row
                    ' that extends the previous record's four selection names.
                    If IsNumeric(GetItem(0)) = True Then
                        ReDim Preserve GLB_WizardString(GLB_WizardStringCount)
                        GLB_WizardString(GLB_WizardStringCount).Initialize()

                        For j = 0 To w_cntMax

                            Select Case j
                                Case 0
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardString(GLB_WizardStringCount).p_no = CInt(GetItem(j))
                                    End If
                                Case 1
                                    ' Fields 1 to 4 map to sel_name(0) to sel_name(3). These
                                    ' writes rely on Initialize having sized sel_name to at least
                                    ' four entries, or they throw into the Catch.
                                    GLB_WizardString(GLB_WizardStringCount).sel_name(0) = Trim(GetItem(j))
                                Case 2
                                    GLB_WizardString(GLB_WizardStringCount).sel_name(1) = Trim(GetItem(j))
                                Case 3
                                    GLB_WizardString(GLB_WizardStringCount).sel_name(2) = Trim(GetItem(j))
                                Case 4
                                    GLB_WizardString(GLB_WizardStringCount).sel_name(3) = Trim(GetItem(j))
                            End Select

                        Next

                        GLB_WizardStringCount = GLB_WizardStringCount + 1
                    Else
                        If GLB_WizardStringCount > 0 Then
                            ' Each present column gets CrLf plus its text, even when the cell is
                            ' empty. A short row such as "x,A" extends only sel_name(0).
                            For j = 1 To w_cntMax
                                Select Case j

                                    Case 1
                                        GLB_WizardString(GLB_WizardStringCount - 1).sel_name(0) = GLB_WizardString(GLB_WizardStringCount - 1).sel_name(0) & vbCrLf & Trim(GetItem(j))
                                    Case 2
                                        GLB_WizardString(GLB_WizardStringCount - 1).sel_name(1) = GLB_WizardString(GLB_WizardStringCount - 1).sel_name(1) & vbCrLf & Trim(GetItem(j))
                                    Case 3
                                        GLB_WizardString(GLB_WizardStringCount - 1).sel_name(2) = GLB_WizardString(GLB_WizardStringCount - 1).sel_name(2) & vbCrLf & Trim(GetItem(j))
                                    Case 4
                                        GLB_WizardString(GLB_WizardStringCount - 1).sel_name(3) = GLB_WizardString(GLB_WizardStringCount - 1).sel_name(3) & vbCrLf & Trim(GetItem(j))
                                End Select
                            Next
                        End If
                    End If

                    'Wizardã‚¨ãƒ³ã‚³ãƒ¼ãƒ€ç¨®é¡ž
                Case "EncoderType"
                    ' Every row adds an encoder type record, keyed by the index in field 0 and the
                    ' value in field 2.
                    ReDim Preserve GLB_WizardEncoderType(GLB_WizardEncoderTypeCount)
                    GLB_WizardEncoderType(GLB_WizardEncoderTypeCount).Initialize()

                    For j = 0 To w_cntMax

                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardEncoderType(GLB_WizardEncoderTypeCount).index = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_WizardEncoderType(GLB_WizardEncoderTypeCount).name = Trim(GetItem(j))
                            Case 2
                                If IsNumeric(GetItem(j)) Then
                                    GLB_WizardEncoderType(GLB_WizardEncoderTypeCount).value = CInt(GetItem(j))
                                End If
                        End Select

                    Next

                    GLB_WizardEncoderTypeCount = GLB_WizardEncoderTypeCount + 1

                ' Writes into one shared record rather than an array, so each row overwrites the
                ' previous one and the last row read wins.
                Case "EncoderTypeString"
                    For j = 0 To w_cntMax

                        Select Case j
                            Case 0
                                GLB_WizardEncoderTypeString.online = Trim(GetItem(j))
                            Case 1
                                GLB_WizardEncoderTypeString.offline = Trim(GetItem(j))
                            Case 2
                                GLB_WizardEncoderTypeString.sumple_model = Trim(GetItem(j))
                        End Select

                    Next

                    'é›»å­ã‚®ãƒ¼ãƒ‰æ¯”ã®è¨­æƒƒ
                Case "ElectricGearRatioString"
                    ' Every row appends one record. The numeric check applies only to field 0, and
                    ' the other four columns are stored as trimmed text.
                    ReDim Preserve GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount)
                    GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).Initialize()

                    For j = 0 To w_cntMax

                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) Then
                                    GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).p_no = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).sel_name1 = Trim(GetItem(j))
                            Case 2
                                GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).sel_info2 = Trim(GetItem(j))
                            Case 3
                                GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).mon_name = Trim(GetItem(j))
                            Case 4
                                GLB_WizardElectricGearRatioString(GLB_WizardElectricGearRatioStringCount).chk_name = Trim(GetItem(j))
                        End Select

                    Next


                    GLB_WizardElectricGearRatioStringCount = GLB_WizardElectricGearRatioStringCount + 1

                Case "AnalogCommandString"
                    ' Every row appends one record. Columns 3, 4, 7 and 8 are parsed as integers
                    ' and the rest kept as trimmed text, so a fraction like "0.5" in a numeric
                    ' column is rounded by CInt.
                    ReDim Preserve GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount)
                    GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).Initialize()

                    For j = 0 To w_cntMax

                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).p_no = CInt(GetItem(j))
                                End If
                            Case 1
                                GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).x_title = Trim(GetItem(j))
                            Case 2
                                GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).x_unit = Trim(GetItem(j))
                            Case 3
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).x_min = CInt(GetItem(j))
                                End If
                            Case 4
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).x_max = CInt(GetItem(j))
                                End If
                            Case 5
                                GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).y_title = Trim(GetItem(j))
                            Case 6
                                GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).y_unit = Trim(GetItem(j))
                            Case 7
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).input_axis = CInt(GetItem(j))
                                End If
                            Case 8
                                If IsNumeric(GetItem(j)) = True Then
                                    GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).conv_val = CInt(GetItem(j))
                                End If
                            Case 9
                                GLB_WizardAnalogCommandString(GLB_WizardAnalogCommandStringCount).sign = Trim(GetItem(j))
                        End Select

                    Next

                    GLB_WizardAnalogCommandStringCount = GLB_WizardAnalogCommandStringCount + 1

                Case "TorqueVelocityLimitString"
                    ReDim Preserve GLB_WizardTorqueVelocityLimitString(GLB_WizardTorqueVelocityLimitStringCount)
                    GLB_WizardTorqueVelocityLimitString(GLB_WizardTorqueVelocityLimitStringCount).Initialize()

                    ' Field 0 is read but not stored. Only the name and unit columns are kept.
                    For j = 0 To w_cntMax

                        Select Case j
                            Case 0
                            Case 1
                                GLB_WizardTorqueVelocityLimitString(GLB_WizardTorqueVelocityLimitStringCount).name = Trim(GetItem(j))
                            Case 2
                                GLB_WizardTorqueVelocityLimitString(GLB_WizardTorqueVelocityLimitStringCount).unit = Trim(GetItem(j))
                        End Select

                    Next

                    GLB_WizardTorqueVelocityLimitStringCount = GLB_WizardTorqueVelocityLimitStringCount + 1

                Case "VelocityInternalCommandString"
                    '2020/06/12
                    'ã‚¿ã‚¤ãƒˆãƒ«æƒƒ ±ä»¥å¤–
                    '手動運転時は値が複数有ります。
                    If IsNumeric(GetItem(0)) = True Then
                        ReDim Preserve GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount)
                        ' Continuation rows for this section are handled by the Else branch, which
                        ' extends only the message column.
                        GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).Initialine()

                        For j = 0 To w_cntMax
                            Select Case j
                                Case 0
                                    If IsNumeric(GetItem(j)) = True Then
                                        GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).p_no = CInt(GetItem(j))
                                    End If
                                Case 1, 2, 3
                                    ' Fields 1, 2 and 3 map to pin_sign(0), pin_sign(1) and
                                    ' pin_sign(2) through j - 1.
                                    GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).pin_sign(j - 1) = Trim(GetItem(j))
                                Case 4
                                    GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).para_title = Trim(GetItem(j))
                                Case 5
                                    GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).value_title = Trim(GetItem(j))
                                Case 6
                                    GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount).message = Trim(GetItem(j))
                            End Select
                        Next

                        GLB_WizardVelocityInternalCommandStringCount += 1
                    Else
                        ' Requires a previous record and at least seven fields, because the
                        ' continuation text is read from field 6 only.
                        If GLB_WizardVelocityInternalCommandStringCount > 0 And w_cntMax >= 6 Then
                            GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount - 1).message = GLB_WizardVelocityInternalCommandString(GLB_WizardVelocityInternalCommandStringCount - 1).message & vbCrLf & Trim(GetItem(6))
                        End If
                    End If


            End Select


            ' Set for any p_Type, including names that match no Case, so an unknown section still
            ' reports its field count.
            e_rtn = GetItem.Length

        Catch er As Exception

            ' Any failure, such as a CInt overflow or an array index out of range, reports 0
            ' fields. Records already added by earlier rows are kept.
            e_rtn = 0

            Exit Sub

        Finally
            ' The only place the caller's i is assigned. It runs after a normal finish, after the
            ' early Exit Sub and after the Catch.
            i = e_rtn
        End Try
    End Sub

    'ãƒ”ãƒ³ã‚¢ã‚µã‚¤ãƒ³æƒƒ ±ã‚'å…¥æœ‰
    Public Function CSV_GetPinData() As Boolean
        CSV_GetPinData = False

        ' The flag makes the load happen once. After a failure it stays False, so the next call
        ' tries the file again.
        If LoadF.Monitor = False Then
            ' The path is the application data location of "ini\def\" plus the definition file
            ' name that GLB_GetDefFilePath returns for the PinAssign entry.
            If FIL_LoadPinAssign(uty.UTY_AppDataFullPath("ini\def\" & GLB_GetDefFilePath(Glb0.DefFilePrm.PinAssign, True))) = False Then
                Exit Function
            Else
                ' Set only after FIL_LoadPinAssign reports success, so a failed load is not
                ' mistaken for a loaded one.
                LoadF.Monitor = True
            End If
        End If

        ' Reached both when the data was already loaded and when this call loaded it.
        CSV_GetPinData = True
    End Function

End Module
End Namespace

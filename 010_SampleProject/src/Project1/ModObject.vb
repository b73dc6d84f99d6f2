' Moves parameter values between the global parameter tables and the connected unit, and derives a
' home offset from them. GPPrmRecve_ALL loads every entry into GLB_GP_Para, and GPPrmSend_One
' clamps, writes and re-reads one entry. Both record the outcome through the shared GLB_GP_Para
' display values and GLB_user_data, which is indexed by an entry's Assort and No.
' CalcHomeOffsetValue reads those display values, so they must hold numbers from an earlier load.
' AmpReset briefly sets one bit in a fixed parameter, reboots the unit, then writes the saved
' value back.
Namespace Project1
Module ModObject

    ''' <summary>
    ''' Returns the result of MSD_RecvGPPara. On False, or if it throws, it shows the failure
    ''' message and marks every entry with "-", so the caller gets False and the display never shows
    ''' partly stale values.
    ''' </summary>
    Public Function GPPrmRecve_ALL() As Boolean
        Dim function_return_value As Boolean = False

        Try
            function_return_value = MSD_RecvGPPara()
            If function_return_value = False Then
                MsgBox(rm.GetString("ObjectDataFailed"), MsgBoxStyle.OkOnly, rm.GetString("ObjectReception"))
                For i As Integer = 0 To GLB_GP_ParaCount - 1
                    GLB_GP_Para(i).Value = "-"
                Next i
            End If
        Catch ex As Exception
            ' An exception stops the assignment above, so function_return_value stays False here.
            MsgBox(rm.GetString("ObjectDataFailed"), MsgBoxStyle.OkOnly, rm.GetString("ObjectReception"))
            For i As Integer = 0 To GLB_GP_ParaCount - 1
                GLB_GP_Para(i).Value = "-"
            Next i
        End Try
        Return function_return_value
    End Function

    ''' <summary>
    ''' Returns True only when the unit already holds nValue or a write and read-back succeed. Every
    ''' skipped branch falls through to False: type "VS", PTM = 0, attribute bit &amp;H80, Attrib
    ''' bit &amp;H100, or GLB_Port = 0.
    ''' </summary>
    Public Function GPPrmSend_One(ByVal index As Integer, ByVal nValue As Integer) As Boolean
        Dim function_return_value As Boolean = False

        If Not GLB_GP_Para(index).Type = "VS" Then
            Dim ass As Integer = GLB_GP_Para(index).Assort
            Dim no As Integer = GLB_GP_Para(index).No
            Dim tempVal As Integer, inputVal As Integer
            ' The backup used to roll back a failed write comes from the displayed value when it
            ' is numeric. Otherwise it comes from GLB_user_data.
            If IsNumeric(GLB_GP_Para(index).Value) Then tempVal = CInt(GLB_GP_Para(index).Value) Else tempVal = CInt(GLB_user_data(ass, no))
            inputVal = nValue
            If Not PTM = 0 Then

                ' Attribute &H8 picks the system read and write calls over the group calls, here
                ' and again before sending. The read refreshes GLB_user_data(ass, no) with the
                ' unit's current value.
                If (PMT_ChkAtr(CShort(ass), CShort(no), &H8I) = True) Then
                    MSDA_RecvOneSysPara(CShort(ass), CShort(no))
                Else
                    MSDA_RecvOneGpPara(CShort(ass), CShort(no), True)
                End If
                ' If the unit already holds the requested value, it returns True without writing.
                If (GLB_user_data(ass, no) = inputVal) Then
                    Return True
                End If
                If (PMT_ChkAtr(CShort(ass), CShort(no), &H80I) = False) Then

                    If ((GLB_GP_Para(index).Attrib And &H100) = &H0) Then

                        ' Clamps to the menu range. For example, with min 0 and max 100, an input
                        ' of 150 stores 100 and an input of -5 stores 0.
                        If (inputVal < GLB_ParaMenu(ass, no).min_data) Then
                            GLB_user_data(ass, no) = GLB_ParaMenu(ass, no).min_data
                        ElseIf (inputVal > GLB_ParaMenu(ass, no).max_data) Then
                            GLB_user_data(ass, no) = GLB_ParaMenu(ass, no).max_data
                        Else
                            GLB_user_data(ass, no) = inputVal
                        End If

                        ' The display shows the clamped value before any write. If GLB_Port is 0,
                        ' the method returns False but leaves this local value in place.
                        GLB_GP_Para(index).Value = CStr(GLB_user_data(ass, no))

                        If (GLB_Port <> 0) Then
                            ' The status line shows the in-writing message with a wait cursor
                            ' while MSD_check runs.
                            Dim StatMsg As String = rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting")
                            Dim bSW As Boolean = True
                            working(StatMsg, bSW)
                            bSW = True
                            StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing")
                            If MSD_check(bSW, StatMsg) = True Then
                                If (PMT_ChkAtr(CShort(ass), CShort(no), &H8I) = True) Then
                                    ' On success it reads the value back, so the display shows
                                    ' what the unit actually stored, which can differ from the
                                    ' clamped value. It then restores the default cursor.
                                    If (MSDA_SendOneSysPara(CShort(ass), CShort(no)) = True) Then
                                        StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")
                                        bSW = True
                                        working(StatMsg, bSW)
                                        MSDA_RecvOneSysPara(CShort(ass), CShort(no))
                                        GLB_GP_Para(index).Value = CStr(GLB_user_data(ass, no))
                                        StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")
                                        bSW = False
                                        working(StatMsg, bSW)
                                        Return True
                                    Else
                                        ' A failed send restores the backup to both GLB_user_data
                                        ' and the display, so the local tables match the unit
                                        ' again.
                                        GLB_user_data(ass, no) = tempVal
                                        GLB_GP_Para(index).Value = CStr(tempVal)
                                        StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                                        bSW = False
                                        working(StatMsg, bSW)
                                    End If
                                Else
                                    ' Same send, read-back and rollback sequence as the system
                                    ' branch, using the group parameter calls.
                                    If (MSDA_SendOneGpPara(CShort(ass), CShort(no), True) = True) Then
                                        StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")
                                        bSW = True
                                        working(StatMsg, bSW)
                                        MSDA_RecvOneGpPara(CShort(ass), CShort(no), True)
                                        GLB_GP_Para(index).Value = CStr(GLB_user_data(ass, no))
                                        StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")
                                        bSW = False
                                        working(StatMsg, bSW)
                                        Return True
                                    Else
                                        GLB_user_data(ass, no) = tempVal
                                        GLB_GP_Para(index).Value = CStr(tempVal)
                                        StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                                        bSW = False
                                        working(StatMsg, bSW)
                                    End If
                                End If
                            Else
                                ' A failed MSD_check takes the same rollback as a failed send.
                                GLB_user_data(ass, no) = tempVal
                                GLB_GP_Para(index).Value = CStr(tempVal)
                                StatMsg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString()
                                bSW = False
                                working(StatMsg, bSW)
                            End If 'MSD_check(bSW, SW) = True then
                        End If 'if com.GLB_Port <> 0 then
                    End If 'if ((GLB_GP_Para[index].Attrib & 0x100) == 0x000) then
                End If 'if PMT_ChkAtr(0x80) == false
            End If
        End If
        Return function_return_value
    End Function

    ''' <summary>
    ''' Sets the status text only when msg is non-empty. SW True selects the wait cursor and False
    ''' the default one. The ByRef arguments are read but never changed.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If

        If SW = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' On success it writes the GLB_GP_Para index of the offset entry to ret_index and the new
    ''' offset to ret_value, so the caller knows which entry to update. On failure only errMsg is
    ''' set.
    ''' </summary>
    Public Function CalcHomeOffsetValue(ByRef ret_index As Integer, ByRef ret_value As Integer, ByRef errMsg As String) As Boolean
        Dim MaxOfOffset As Long
        Dim MinOfOffset As Long
        Dim CurVal As Long
        Dim TrgValue As Long
        Dim CurVal_OFFSET As Integer = -1
        Dim TrgValue_OFFSET As Integer = -1
        Dim idxHomeMode As Integer = -1
        Dim i As Integer
        ' Finds the entries matching the three GLB_OBJ_HomeOffset descriptors on MainIndex,
        ' SubIndex, Assort and No. The "< 0" tests keep the first match for each one, and the loop
        ' stops once all three are found.
        For i = 0 To GLB_GP_ParaCount - 1
            With GLB_OBJ_HomeOffset(0)
                If CurVal_OFFSET < 0 And _
                        GLB_GP_Para(i).MainIndex = .MainIndex And _
                        GLB_GP_Para(i).SubIndex = .SubIndex And _
                        GLB_GP_Para(i).Assort = .Assort And _
                        GLB_GP_Para(i).No = .No Then
                    CurVal_OFFSET = i
                End If
            End With
            With GLB_OBJ_HomeOffset(1)
                If TrgValue_OFFSET < 0 And _
                        GLB_GP_Para(i).MainIndex = .MainIndex And _
                        GLB_GP_Para(i).SubIndex = .SubIndex And _
                        GLB_GP_Para(i).Assort = .Assort And _
                        GLB_GP_Para(i).No = .No Then
                    TrgValue_OFFSET = i
                End If
            End With
            With GLB_OBJ_HomeOffset(2)
                If idxHomeMode < 0 And _
                        GLB_GP_Para(i).MainIndex = .MainIndex And _
                        GLB_GP_Para(i).SubIndex = .SubIndex And _
                        GLB_GP_Para(i).Assort = .Assort And _
                        GLB_GP_Para(i).No = .No Then
                    idxHomeMode = i
                End If
            End With
            If CurVal_OFFSET > -1 And TrgValue_OFFSET > -1 And idxHomeMode > -1 Then
                Exit For
            End If
        Next i
        If CurVal_OFFSET < 0 Or TrgValue_OFFSET < 0 Or idxHomeMode < 0 Then
            errMsg = rm.GetString("FrmObjectMonitor_HomeSet_TargetObj_Error_Msg")
            Return False
        End If

        ' The home-mode check depends on descriptor 2's Index. Index 2 rejects mode "1", Index 3
        ' accepts only modes 2, 6, 8 and 9, and any other Index skips the check. The error text
        ' gets the mode entry's MainIndex and SubIndex in place of %MAIN% and %SUB%.
        With GLB_OBJ_HomeOffset(2)
            If .Index = 2 Then
                If GLB_GP_Para(idxHomeMode).Value = "1" Then
                    errMsg = rm.GetString("FrmObjectMonitor_HomeSet_EncSetup_Error_Msg")
                    errMsg = Replace(errMsg, "%MAIN%", GLB_GP_Para(idxHomeMode).MainIndex)
                    errMsg = Replace(errMsg, "%SUB%", GLB_GP_Para(idxHomeMode).SubIndex)
                    Return False
                End If
            ElseIf .Index = 3 Then
                If GLB_GP_Para(idxHomeMode).Value = "2" Or _
                    GLB_GP_Para(idxHomeMode).Value = "6" Or _
                    GLB_GP_Para(idxHomeMode).Value = "8" Or _
                    GLB_GP_Para(idxHomeMode).Value = "9" Then
                Else
                    errMsg = rm.GetString("FrmObjectMonitor_HomeSet_LinearSetup_Error_Msg")
                    errMsg = Replace(errMsg, "%MAIN%", GLB_GP_Para(idxHomeMode).MainIndex)
                    errMsg = Replace(errMsg, "%SUB%", GLB_GP_Para(idxHomeMode).SubIndex)
                    Return False
                End If
            End If
        End With
        Dim BackVal As Long
        ' The current, target, Max and Min fields must hold numeric text. The "-" placeholder
        ' written by GPPrmRecve_ALL would make CLng throw.
        BackVal = CLng(GLB_GP_Para(CurVal_OFFSET).Value)
        TrgValue = CLng(GLB_GP_Para(TrgValue_OFFSET).Value)
        MaxOfOffset = CLng(GLB_GP_Para(CurVal_OFFSET).Max)
        MinOfOffset = CLng(GLB_GP_Para(CurVal_OFFSET).Min)
        ' Offset = current minus target, wrapped once into the offset entry's range. With Min -100
        ' and Max 100: 80 - (-50) = 130 becomes -100 + 30 = -70. Likewise -80 - 50 = -130 becomes
        ' 100 + (-30) = 70.
        CurVal = BackVal - TrgValue
        If CurVal > MaxOfOffset Then
            CurVal = MinOfOffset + (CurVal - MaxOfOffset)
        End If
        If CurVal < MinOfOffset Then
            CurVal = MaxOfOffset + (CurVal - MinOfOffset)
        End If
        ret_index = CurVal_OFFSET
        ret_value = CInt(CurVal)
        Return True
    End Function

    ''' <summary>
    ''' Returns True only if every step succeeds: read, set the bit, send, reboot, restore and send
    ''' again. Each failure shows a message and returns False, and so does answering No.
    ''' </summary>
    Public Function AmpReset() As Boolean
        Dim function_return_value As Boolean
        Dim msg As String = rm.GetString("Welvarex_AmpResetMsgBox_Msg1_Continue")
        msg &= vbCrLf & rm.GetString("Welvarex_AmpResetMsgBox_Msg3")
        Dim SendData As Integer, resetData As Integer
        Dim Menu1 As Integer, Menu2 As Integer
        ' ComResume is cleared before the dialog. If it is True once Yes is chosen, the reset
        ' stops with the resume error.
        ComResume = False
        Select Case MsgBox(msg, _
                    MsgBoxStyle.YesNo, rm.GetString("Welvarex_AmpResetMsgBox_Cap").ToString())
            Case MsgBoxResult.Yes
                If ComResume = True Then
                    MsgBox(rm.GetString("CommunicationResumeError"))
                    Exit Select
                End If
                Menu1 = &H7I
                Menu2 = &H63I
                SendData = &H1I
                Dim backupData As Integer = 0
                If MSDA_RecvOneGpPara(CShort(Menu1), CShort(Menu2), False) = True Then
                    backupData = CInt(GLB_user_data(Menu1, Menu2))
                    ' ORs bit 1 into the current value, so a stored 4 is sent as 5. The unmodified
                    ' value is kept in backupData so it can be restored after the reboot.
                    resetData = backupData Or SendData
                    GLB_user_data(Menu1, Menu2) = resetData
                    If MSDA_SendOneGpPara(CShort(Menu1), CShort(Menu2), False) = True Then
                        MSDA_RecvOneGpPara(CShort(Menu1), CShort(Menu2), False)
                        Dim val_result As Short = 0
                        ' The reboot counts as successful only if the call returns True and
                        ' reports val_result 0. Otherwise the bit stays set in GLB_user_data and
                        ' on the unit.
                        If msdZ_cmd.MSDZ_Reboot(0, val_result) = True And val_result = 0 Then
                            ' Writes the saved value back and reads it again, so the local table
                            ' matches the unit after the reboot.
                            GLB_user_data(Menu1, Menu2) = backupData
                            If MSDA_SendOneGpPara(CShort(Menu1), CShort(Menu2), False) = True Then
                                MSDA_RecvOneGpPara(CShort(Menu1), CShort(Menu2), False)
                                function_return_value = True
                            Else
                                MsgBox(rm.GetString("ModObject_AmpReset_Failed_Msg"), MsgBoxStyle.OkOnly, rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                            End If
                        Else
                            MsgBox(rm.GetString("ModObject_AmpReset_Failed_Msg").ToString())
                        End If
                    Else
                        MsgBox(rm.GetString("ModObject_AmpReset_Failed_Msg"), MsgBoxStyle.OkOnly, rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                    End If
                Else
                    MsgBox(rm.GetString("ModObject_AmpReset_Failed_Msg"), MsgBoxStyle.OkOnly, rm.GetString("ObjectReception"))
                End If
            Case MsgBoxResult.No
                MsgBox(rm.GetString("ModObject_AmpReset_Failed_Msg").ToString())
        End Select
        Return function_return_value
    End Function

End Module
End Namespace

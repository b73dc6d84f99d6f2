' Reads and writes servo parameter blocks through COM_DriverAccess, using the shared com record
' for the command header (axis, cmd, mode, N, RN) and the send_buf/rcv_buf byte buffers.
' MSDA_SendUserPara(PageFrom, PageTo) walks parameter pages, gathers up to eight eligible entries
' per batch and hands each batch to the array overload, which packs them and sends command 7 mode
' 8 while holding MSDA_Lock. MSDA_RecvSystemParaSeries requests eight parameters with mode 10,
' then either re-reads them one at a time with mode 9 or parses the batch reply, and fills
' GLB_user_data, GLB_PrevUserData, GLB_ParaMenu and GLB_user_use. MSDA_SendWifiPara sends one
' 2-byte id plus a 4-byte chunk of a Wi-Fi setting with command 8 mode 11. MSDA_SendGPPara splits
' GP parameters into two groups by assortment and passes batches of up to eight indices to
' MSDA_SendGPPara2.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module MSDA_cmd
    ''' <summary>
    ''' Does not take MSDA_Lock itself. The batch request only covers Paras(0..7), while the
    ''' per-parameter branch loops to UBound(Paras). Returns False only when a single read fails and
    ''' COM_Err(8) is false.
    ''' </summary>
    Private Function MSDA_RecvSystemParaSeries _
        (ByRef Paras() As Para _
        ) As Boolean

        Dim ret As Boolean = False

        ' The header fields are set first because they are passed straight into COM_DriverAccess
        ' below.
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 10
        com.d_N = 16
        com.d_RN = 129

        Dim j As Short
        ' Slot j uses bytes 2j and 2j+1, and slots past UBound(Paras) are padded with &HFF. For
        ' example, with three Paras, bytes 0-5 hold their ids and bytes 6-15 are &HFF, matching
        ' d_N = 16.
        For j = 0 To 7
            If j <= UBound(Paras) Then
                com.send_buf(2 * j) = Paras(j).assortment
                com.send_buf(2 * j + 1) = Paras(j).no
            Else
                com.send_buf(2 * j) = &HFF
                com.send_buf(2 * j + 1) = &HFF
            End If
        Next

        Dim wRecvSize As Short
        wRecvSize = COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, CShort(-1), CShort(0), CShort(128))

        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString() & wRecvSize, 1)


        Dim ptr As Short

        Dim assortment As Short
        Dim no As Short

        ptr = 0
        ' Every requested entry is reset before any reply is parsed. A parameter whose read fails
        ' therefore keeps data, min and max at 0, Attrib &H88 and user_use False, unless the
        ' COM_Err(8) branch overwrites it.
        For j = 0 To 7
            If j <= UBound(Paras) Then
                GLB_user_data(Paras(j).assortment, Paras(j).no) = 0
                GLB_PrevUserData(GLB_axis_no, Paras(j).assortment, Paras(j).no) = 0
                GLB_ParaMenu(Paras(j).assortment, Paras(j).no).min_data = 0
                GLB_ParaMenu(Paras(j).assortment, Paras(j).no).max_data = 0
                GLB_ParaMenu(Paras(j).assortment, Paras(j).no).Attrib = &H88
                GLB_user_use(Paras(j).assortment, Paras(j).no) = False
            End If
        Next

        ' Not on a Short is bitwise, so Not wRecvSize is nonzero, and so true, for every value
        ' except -1. Only a return of -1 reaches the batch-parsing branch below.
        If Not wRecvSize Then
            For j = 0 To UBound(Paras)
                com.d_axis = GLB_axis_no
                com.d_cmd = 7
                com.d_mode = 9
                com.d_N = 2
                com.d_RN = 17

                com.send_buf(0) = Paras(j).assortment
                com.send_buf(1) = Paras(j).no

                ' Reuses the mode-9 header for one parameter: 2 id bytes sent, d_N = 2.
                wRecvSize = COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, CShort(-1), CShort(0), CShort(128))

                If wRecvSize Then
                    ' The reply record is 16 bytes: 2 id bytes, 4 value bytes, 4 min, 4 max and 2
                    ' attribute bytes. The entry updated is the one named by the reply's id bytes,
                    ' not by Paras(j).
                    ptr = 0
                    assortment = com.rcv_buf(ptr)
                    no = com.rcv_buf(ptr + 1)
                    ptr = ptr + 2

                    ' UTY_BtoL gets the four bytes with the highest offset first, so the argument
                    ' order must match the driver's byte order when the layout changes.
                    GLB_user_data(assortment, no) = UTY_BtoL(com.rcv_buf(ptr + 3), com.rcv_buf(ptr + 2), com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    GLB_PrevUserData(GLB_axis_no, assortment, no) = CInt(GLB_user_data(assortment, no))
                    ptr = ptr + 4

                    GLB_ParaMenu(assortment, no).min_data = UTY_BtoL(com.rcv_buf(ptr + 3), com.rcv_buf(ptr + 2), com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    ptr = ptr + 4

                    GLB_ParaMenu(assortment, no).max_data = UTY_BtoL(com.rcv_buf(ptr + 3), com.rcv_buf(ptr + 2), com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    ptr = ptr + 4

                    GLB_ParaMenu(assortment, no).Attrib = UTY_BtoS(com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    ptr = ptr + 2

                    ' The use flag is derived from the freshly stored menu entry, so it must come
                    ' after Attrib is written.
                    GLB_user_use(assortment, no) = Check_GLB_ParaMenu_NotUse(assortment, no)
                Else
                    ' With COM_Err(8) set, the caller's own min/max are kept and Attrib is set to
                    ' -1 in both the table and the ByRef Paras element, so the caller can see the
                    ' marker. Otherwise the method returns at once, leaving the later parameters
                    ' in their zeroed state.
                    If COM_Err(8) Then
                        GLB_ParaMenu(Paras(j).assortment, Paras(j).no).min_data = Paras(j).min_data
                        GLB_ParaMenu(Paras(j).assortment, Paras(j).no).max_data = Paras(j).max_data
                        GLB_ParaMenu(Paras(j).assortment, Paras(j).no).Attrib = -1
                        Paras(j).Attrib = -1
                    Else
                        Return ret
                    End If
                End If
            Next
        Else
            ' ptr is not reset between slots, so slot j's record starts at offset 16j. For
            ' example, slot 2 has its id at 32-33, value at 34-37, min 38-41, max 42-45 and
            ' attribute 46-47.
            For j = 0 To 7
                If j <= UBound(Paras) Then
                    assortment = com.rcv_buf(ptr)
                    no = com.rcv_buf(ptr + 1)
                    ptr = ptr + 2

                    GLB_user_data(assortment, no) = UTY_BtoL(com.rcv_buf(ptr + 3), com.rcv_buf(ptr + 2), com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    GLB_PrevUserData(GLB_axis_no, assortment, no) = CInt(GLB_user_data(assortment, no))
                    ptr = ptr + 4

                    GLB_ParaMenu(assortment, no).min_data = UTY_BtoL(com.rcv_buf(ptr + 3), com.rcv_buf(ptr + 2), com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    ptr = ptr + 4

                    GLB_ParaMenu(assortment, no).max_data = UTY_BtoL(com.rcv_buf(ptr + 3), com.rcv_buf(ptr + 2), com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    ptr = ptr + 4

                    GLB_ParaMenu(assortment, no).Attrib = UTY_BtoS(com.rcv_buf(ptr + 1), com.rcv_buf(ptr + 0))
                    ptr = ptr + 2

                    GLB_user_use(assortment, no) = Check_GLB_ParaMenu_NotUse(assortment, no)
                End If
            Next
        End If

        ' Also reached when some parameters took the COM_Err(8) fallback.
        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Pages PageFrom to PageTo are inclusive, and each page is scanned at entries 0 to 256. The
    ''' parameters are ByRef but never written.
    ''' </summary>
    Public Function MSDA_SendUserPara(ByRef PageFrom As Short, ByRef PageTo As Short) As Boolean
        Dim Recive_Length As Short
        Dim ret As Boolean = False
        Dim CurPage As Short
        Dim CurPara As Integer
        Dim to_set(7) As Para
        Dim ParaCount As Integer

        For CurPage = PageFrom To PageTo
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_32_SendPage").ToString)
            ' Progress is 1-based within the range. For example, pages 3..5 report 1/3, 2/3 and
            ' 3/3.
            Panaterm.UpdPbar(CurPage - PageFrom + 1, PageTo - PageFrom + 1)

            ' ParaCount is the index of the last filled slot in to_set, and -1 means the batch is
            ' empty.
            ParaCount = -1
            For CurPara = 0 To 256
                GLB_SelretiaDoEvents()

                If Check_GLB_ParaMenu_Attrib(CInt(CurPage), CurPara) Then
                    ParaCount = ParaCount + 1
                    to_set(ParaCount).assortment = GLB_ParaMenu(CurPage, CurPara).assortment
                    to_set(ParaCount).no = GLB_ParaMenu(CurPage, CurPara).no
                    ' When the eighth slot (index 7) is filled, the batch is sent and refilling
                    ' starts from slot 0. The overload is chosen by the array argument.
                    If ParaCount = 7 Then
                        If Not MSDA_SendUserPara(to_set) Then
                            ' A failed batch stops all remaining pages and returns False. Batches
                            ' already sent stay written.
                            GoTo ErrorHandler
                        End If
                        ParaCount = -1
                    End If
                End If
            Next CurPara

            ' to_set still holds entries from earlier full batches past ParaCount. Copying only
            ' ParaCount+1 elements gives last_set the right UBound, so the overload pads the rest
            ' with &HFF instead of resending stale entries.
            If ParaCount > -1 Then
                Dim last_set(ParaCount) As Para
                Array.Copy(to_set, last_set, ParaCount + 1)
                If Not MSDA_SendUserPara(last_set) Then
                    GoTo ErrorHandler
                End If
            End If

            FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString & CurPage & rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & Recive_Length, 1)
        Next CurPage

        ret = True
        Return ret

ErrorHandler:

        Return ret
    End Function

    ''' <summary>
    ''' Packs up to eight parameters (elements past index 7 are ignored) and writes them in one
    ''' frame. Returns False without sending if MSDA_Lock(True) fails.
    ''' </summary>
    Public Function MSDA_SendUserPara(ByRef Paras() As Para) As Boolean
        Dim ret As Boolean = False


        Dim j As Short

        If Not MSDA_Lock(True) Then
            Return ret
        End If

        com.d_axis = [GLB_axis_no]
        com.d_cmd = 7
        com.d_mode = 8
        ' 48 bytes is eight slots of six bytes each.
        com.d_N = 48
        com.d_RN = 17


        ' Slot j occupies bytes 6j to 6j+5: assortment, no, then a 4-byte value whose output
        ' arguments are passed highest offset first. A parameter for which PMT_ChkAtr(...,384) is
        ' true is sent as an &HFF id with value 0, exactly like an unused slot.
        For j = 0 To 7
            If j <= UBound(Paras) Then
                com.send_buf(6 * j) = Paras(j).assortment
                com.send_buf(6 * j + 1) = Paras(j).no
                If PMT_ChkAtr(Paras(j).assortment, Paras(j).no, 384) = False Then
                    Void = UTY_LtoB(UTY_ClampToInt(GLB_user_data(Paras(j).assortment, Paras(j).no)), com.send_buf(6 * j + 5), com.send_buf(6 * j + 4), com.send_buf(6 * j + 3), com.send_buf(6 * j + 2))
                Else
                    com.send_buf(6 * j) = &HFF
                    com.send_buf(6 * j + 1) = &HFF
                    Void = UTY_LtoB(0, com.send_buf(6 * j + 5), com.send_buf(6 * j + 4), com.send_buf(6 * j + 3), com.send_buf(6 * j + 2))
                End If
            Else
                com.send_buf(6 * j) = &HFF
                com.send_buf(6 * j + 1) = &HFF
                Void = UTY_LtoB(0, com.send_buf(6 * j + 5), com.send_buf(6 * j + 4), com.send_buf(6 * j + 3), com.send_buf(6 * j + 2))
            End If
        Next j


        Dim wRecvSize As Short
        wRecvSize = COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, CShort(0), CShort(0), CShort(126))

        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & wRecvSize, 1)

        ' COM_Err(1) only shows a message box. The result still depends on wRecvSize alone, where
        ' any nonzero value counts as success.
        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, , rm.GetString("CommunicationError").ToString)
        End If

        If wRecvSize Then
            ret = True
        End If

        ' The lock is released after the driver call whatever the result, so the method returns
        ' with it free.
        Void = MSDA_Lock(False)


        Return ret
    End Function

    ''' <summary>
    ''' Has no declared return type, so with Option Strict Off it returns Object holding a Boolean.
    ''' The frame uses the m_d_* header: byte 0 is 18, byte 1 is the low byte of ParaNo, and bytes
    ''' 2-5 are one 4-byte chunk, giving m_d_N = 6.
    ''' </summary>
    Public Function MSDA_SendWifiPara(ByVal index As WifiParaIndex, ByVal ParaNo As Short, ByVal WifiParaData As String)

        Dim ret As Object
        Dim pa As Short = 18
        ret = False

        Dim ps As Short
        Dim pc As Short
        Dim WifiData_Arr() As String

        If Not MSDA_Lock(True) Then
            Return ret
        End If

        com.m_d_axis = 0
        com.m_d_cmd = &H8
        com.m_d_mode = &HB
        com.m_d_N = 6
        com.m_d_RN = 1

        ' Masking ParaNo to its low byte keeps CByte within 0..255. For example, &H145 becomes
        ' &H45 instead of overflowing.
        pa = pa And &HFF
        ps = ParaNo And &HFF


        com.send_buf(0) = CByte(pa)
        com.send_buf(1) = CByte(ps)

        ' Any exception while packing, such as a parse failure or an index past an array, releases
        ' the lock before it is rethrown. Otherwise the lock would remain held.
        Try
        Select Case index
            Case WifiParaIndex.idxSSID
                Dim bytArr As Byte()
                ' ParaNo &H45..&H4C selects chunk k = ParaNo - &H45, covering bytes 4k..4k+3 of
                ' the Default-encoded text, with zeros written past its end. For example, a
                ' 10-byte SSID with ParaNo &H47 gives k = 2: bytes 8 and 9, then two zeros.
                ' Together the eight chunks carry at most 32 bytes.
                bytArr = System.Text.Encoding.Default.GetBytes(WifiParaData)
                Select Case (ParaNo)
                    Case &H45
                        For pc = 0 To 3
                            If (&H0 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H0 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H46
                        For pc = 0 To 3
                            If (&H1 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H1 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H47
                        For pc = 0 To 3
                            If (&H2 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H2 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H48
                        For pc = 0 To 3
                            If (&H3 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H3 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H49
                        For pc = 0 To 3
                            If (&H4 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H4 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H4A
                        For pc = 0 To 3
                            If (&H5 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H5 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H4B
                        For pc = 0 To 3
                            If (&H6 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H6 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H4C
                        For pc = 0 To 3
                            If (&H7 * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(&H7 * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                End Select
                Exit Select
            Case WifiParaIndex.idxPassWord
                ' The password chunk comes from com.EncyData_buf, not from WifiParaData. ParaNo
                ' &H5B..&H62 selects chunk k = ParaNo - &H5B at bytes 4k..4k+3, with no length
                ' check, so the buffer must already hold those bytes.
                Select Case ParaNo

                    Case &H5B
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H0 * 4 + pc)
                        Next pc
                    Case &H5C
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H1 * 4 + pc)
                        Next pc
                    Case &H5D
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H2 * 4 + pc)
                        Next pc
                    Case &H5E
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H3 * 4 + pc)
                        Next pc
                    Case &H5F
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H4 * 4 + pc)
                        Next pc
                    Case &H60
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H5 * 4 + pc)
                        Next pc
                    Case &H61
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H6 * 4 + pc)
                        Next pc
                    Case &H62
                        For pc = 0 To 3
                            com.send_buf(pc + 2) = com.EncyData_buf(&H7 * 4 + pc)
                        Next pc

                End Select
                Exit Select
            Case WifiParaIndex.idxSpec
                Dim retbytArr As Byte()
                ' Only the first UTF-16 character (two bytes) is sent. An empty string makes
                ' retbytArr(0) throw, which the Catch turns into a lock release and rethrow.
                retbytArr = System.Text.Encoding.Unicode.GetBytes(WifiParaData)
                com.send_buf(2) = retbytArr(0)
                com.send_buf(3) = retbytArr(1)
                com.send_buf(4) = &H0
                com.send_buf(5) = &H0
                Exit Select
            Case WifiParaIndex.idxCountryCode
                ' Convert.ToInt16 throws on non-numeric text. UTY_StoB writes the two bytes to
                ' offsets 3 and 2, and the upper two data bytes are zeroed.
                Void = UTY_StoB(Convert.ToInt16(WifiParaData), com.send_buf(3), com.send_buf(2))
                com.send_buf(4) = &H0
                com.send_buf(5) = &H0
                Exit Select
            Case WifiParaIndex.idxSubNetmask
                Dim sep As Char = "."
                WifiData_Arr = WifiParaData.Split(sep)
                If ParaNo = &H53 Then
                    For pc = 0 To WifiData_Arr.Length() - 1
                        com.send_buf(pc + 2) = CType(Short.Parse(WifiData_Arr(pc)), Byte)
                    Next pc
                End If
                Exit Select
            Case WifiParaIndex.idxGateway
                ' Same dotted-byte packing as the subnet mask, applied only for ParaNo &H57.
                Dim sep As Char = "."
                WifiData_Arr = WifiParaData.Split(sep)
                If ParaNo = &H57 Then
                    For pc = 0 To WifiData_Arr.Length() - 1
                        com.send_buf(pc + 2) = CType(Short.Parse(WifiData_Arr(pc)), Byte)
                    Next pc
                End If
                Exit Select
            Case WifiParaIndex.idxIPAddr
                ' Same dotted-byte packing, applied only for ParaNo &H4F.
                Dim sep As Char = "."
                WifiData_Arr = WifiParaData.Split(sep)
                If ParaNo = &H4F Then
                    For pc = 0 To WifiData_Arr.Length() - 1
                        com.send_buf(pc + 2) = CType(Short.Parse(WifiData_Arr(pc)), Byte)
                    Next pc
                End If
                Exit Select
            Case WifiParaIndex.idxNickName
                Dim bytArr As Byte()
                Dim ip As Short
                bytArr = System.Text.Encoding.Default.GetBytes(WifiParaData)
                ' The nickname spans two chunks: ParaNo &H4D sends bytes 0-3, and any other ParaNo
                ' sends bytes 4-7, each zero-filled past the text's end.
                If ParaNo = &H4D Then
                    ip = &H0
                    For pc = 0 To 3
                        If (ip * 4 + pc) < bytArr.Length Then
                            com.send_buf(pc + 2) = bytArr(ip * 4 + pc)
                        Else
                            com.send_buf(pc + 2) = &H0
                        End If
                    Next pc
                Else
                    ip = &H1
                    For pc = 0 To 3
                        If (ip * 4 + pc) < bytArr.Length Then
                            com.send_buf(pc + 2) = bytArr(ip * 4 + pc)
                        Else
                            com.send_buf(pc + 2) = &H0
                        End If
                    Next pc
                End If
                Exit Select
            Case WifiParaIndex.idxPinCode
                Dim bytArr As Byte()
                ' An empty WifiParaData gives a zero-length array, so the selected chunk is all
                ' zeros. Any other text is not encoded; the 16 bytes come from com.PinCode_buf
                ' instead. ParaNo &H63..&H66 then selects chunk 0..3.
                If WifiParaData.Equals("") Then
                    bytArr = System.Text.Encoding.Default.GetBytes(WifiParaData)
                Else
                    ReDim bytArr(15)
                    For idx As Short = 0 To 16 - 1
                        bytArr(idx) = com.PinCode_buf(idx)
                    Next
                End If
                Select Case ParaNo
                    Case &H63
                        Dim ip As Short = &H0
                        For pc = 0 To 3
                            If (ip * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(ip * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H64
                        Dim ip As Short = &H1
                        For pc = 0 To 3
                            If (ip * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(ip * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H65
                        Dim ip As Short = &H2
                        For pc = 0 To 3
                            If (ip * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(ip * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                    Case &H66
                        Dim ip As Short = &H3
                        For pc = 0 To 3
                            If (ip * 4 + pc) < bytArr.Length Then
                                com.send_buf(pc + 2) = bytArr(ip * 4 + pc)
                            Else
                                com.send_buf(pc + 2) = &H0
                            End If
                        Next pc
                End Select
                Exit Select
            ' Neither this case nor an unmatched ParaNo in the cases above writes bytes 2-5, so
            ' the frame carries whatever send_buf already holds there.
            Case Else
                Exit Select
        End Select
        Catch
            Void = MSDA_Lock(False)
            Throw
        End Try

        Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_EEPWrite").ToString)

        pc = COM_DriverAccess(com.m_d_axis, com.m_d_cmd, com.m_d_mode, com.m_d_N, com.m_d_RN, CShort(0), CShort(0), CShort(126))

        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & pc, 1)

        ' As in the user-parameter write, COM_Err(1) only informs the user. Success is a nonzero
        ' return from COM_DriverAccess.
        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, , rm.GetString("CommunicationError").ToString)
        End If

        If pc Then
            ret = True
        End If

        Void = MSDA_Lock(False)

        Return ret
    End Function


    ''' <summary>
    ''' Sends every GP parameter except those where PMT_ChkAtr(...,384) is true or Type is "VS".
    ''' Assortments 0-15 go to group 0 and 16-76 to group 1, and any other assortment is not sent.
    ''' The batches hold indices into GLB_GP_Para, not parameter ids.
    ''' </summary>
    Public Function MSDA_SendGPPara() As Boolean
        Dim ret As Boolean = False

        Dim to_set(7) As Integer
        Dim to_set16(7) As Integer
        Dim Assort8 As Integer
        Dim Assort16 As Integer
        Dim CurPara As Integer
        Dim Assort_1 As Integer
        Dim Assort_2 As Integer

        Assort8 = -1
        Assort16 = -1


        For CurPara = 0 To GLB_GP_ParaCount - 1

            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendGPPara_32_SendPage"))

            ' The denominator is GLB_GP_ParaCount + 1, so the bar stays below full during the
            ' loop. For example, with 10 entries it shows 0/11 to 9/11.
            Panaterm.UpdPbar(CurPara, GLB_GP_ParaCount + 1)

            Assort_1 = GLB_GP_Para(CurPara).Assort
            Assort_2 = GLB_GP_Para(CurPara).No
            If PMT_ChkAtr(Assort_1, Assort_2, 384) = False _
            AndAlso GLB_GP_Para(CurPara).Type <> "VS" Then

                Select Case Assort_1
                    Case 0 To 15
                        Assort8 = Assort8 + 1
                        to_set(Assort8) = CurPara
                        ' A full group of eight indices is flushed at once, and the counter is
                        ' reset so that to_set is refilled from index 0.
                        If Assort8 = 7 Then
                            If MSDA_SendGPPara2(to_set, 0) = False Then GoTo ErrorHandler
                            Assort8 = -1
                            GLB_SelretiaDoEvents()
                        End If
                    ' The two ranges together are 16 to 76, all routed with flag 1.
                    Case 16 To 31, 32 To 76
                        Assort16 = Assort16 + 1
                        to_set16(Assort16) = CurPara
                        If Assort16 = 7 Then
                            If MSDA_SendGPPara2(to_set16, 1) = False Then
                                GoTo ErrorHandler
                            End If
                            Assort16 = -1

                            GLB_SelretiaDoEvents()
                        End If
                End Select
            End If

        Next CurPara

        ' Each leftover group is copied into an array of exactly count+1 elements. This keeps
        ' indices left over from an earlier full batch out of the final call.
        If Assort8 > -1 Then

            Dim last_set(Assort8) As Integer

            Array.Copy(to_set, last_set, Assort8 + 1)
            If MSDA_SendGPPara2(last_set, 0) = False Then
                GoTo ErrorHandler
            End If

        End If

        If Assort16 > -1 Then

            Dim last_set(Assort16) As Integer

            Array.Copy(to_set16, last_set, Assort16 + 1)
            If MSDA_SendGPPara2(last_set, 1) = False Then
                GoTo ErrorHandler
            End If

        End If


        ' ret is set before the label, so a jump to ErrorHandler returns False. Batches already
        ' sent by then remain written.
        ret = True
ErrorHandler:
        Return ret
    End Function
End Module
End Namespace

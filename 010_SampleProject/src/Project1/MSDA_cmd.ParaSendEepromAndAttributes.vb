' Moves device parameters between the host's global tables and the device through the shared com
' object. Send routines pack assortment/number pairs and 32-bit values into com.send_buf. Receive
' routines request pairs and unpack com.rcv_buf into GLB_UserDataParallel, GLB_user_data and
' GLB_ParaMenu. Multi-parameter transfers collect up to eight parameters per batch, send each full
' batch at once, flush the remainder at the end and pad unused slots with &HFF pairs. Every
' routine overwrites com.d_axis, d_cmd, d_mode, d_N, d_RN and the buffers before calling the
' driver, so calls must not overlap. Write routines bracket the driver call with MSDA_Lock
' True/False; the read routines here take no lock.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module MSDA_cmd
#Region "PageバッファのSilisに対する後処理"
    '---------------------------------------------------------------------------
    '   機能：Function for After Silis(MSDA) In CHN Page Buffer
    '   引数：None
    '   戻値：True       Write Successful
    '   　　：False      Write Fail
    '   備考：None
    '---------------------------------------------------------------------------
    Public Function MSDA_SendGPParaSelect(ByRef paraList As List(Of Integer)) As Boolean
        ' The result is preset to False so that every Exit Function taken after a failed batch
        ' reports failure; only reaching the end sets True.
        MSDA_SendGPParaSelect = False
        ' rn and rn2 hold the index of the last filled slot in ptrList and ptrList2; -1 means that
        ' batch is empty.
        Dim rn As Short
        Dim rn2 As Short
        ' Each batch array holds eight indexes into GLB_GP_Para, matching the eight six-byte slots
        ' that MSDA_SendGPPara2 packs into one frame.
        Dim ptrList(7) As Integer
        Dim ptrList2(7) As Integer
        Dim tempList() As Integer
        rn = -1
        rn2 = -1
        Dim assort As Integer
        Dim no As Integer
        For i As Integer = 0 To paraList.Count - 1
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendGPPara_32_SendPage").ToString)
            ' Progress is reported as i out of Count-1, so the bar reaches its end on the last
            ' element; an empty list skips the loop and returns True without any transfer.
            Panaterm.UpdPbar(CShort(i), CShort(paraList.Count - 1))
            assort = GLB_GP_Para(paraList(i)).Assort
            no = GLB_GP_Para(paraList(i)).No

            ' Entries for which PMT_ChkAtr(assort, no, &H180) is True are not sent, nor are
            ' entries whose Type is "VS"; skipped entries take no batch slot.
            If PMT_ChkAtr(assort, no, &H180S) Then Continue For
            If GLB_GP_Para(paraList(i)).Type = "VS" Then Continue For
            ' Assortments 0–15 go to the first batch (sent with Type 0) and 16–76 to the second
            ' (Type 1). Any other assortment matches neither case and is not sent.
            Select Case assort
                Case 0 To 15
                    rn += 1
                    ptrList(rn) = paraList(i)
                    ' When the eighth slot is filled the batch is sent at once; a failed send
                    ' returns False, and items still queued in either batch are never sent.
                    If rn = 7 Then
                        If Not MSDA_SendGPPara2(ptrList, 0) Then Exit Function
                        ' Resetting to -1 reuses the same array; leftover entries past the new rn
                        ' are harmless because only full batches or the copied prefix are ever
                        ' sent.
                        rn = -1
                        Call GLB_SelretiaDoEvents()
                    End If
                Case 16 To 31, 32 To 76
                    rn2 += 1
                    ptrList2(rn2) = paraList(i)
                    If rn2 = 7 Then
                        If Not MSDA_SendGPPara2(ptrList2, 1) Then Exit Function
                        rn2 = -1
                        Call GLB_SelretiaDoEvents()
                    End If
            End Select

        Next
        ' A partial batch is copied into a tempList sized exactly rn+1, so MSDA_SendGPPara2's
        ' UBound check pads the remaining slots instead of resending old entries. Example: 11
        ' qualifying assort-0 items give one full batch inside the loop and a tempList of 3 here.
        If rn > -1 Then
            ReDim tempList(rn)
            Array.Copy(ptrList, tempList, rn + 1)
            If Not MSDA_SendGPPara2(tempList, 0) Then Exit Function
        End If
        If rn2 > -1 Then
            ReDim tempList(rn2)
            Array.Copy(ptrList2, tempList, rn2 + 1)
            If Not MSDA_SendGPPara2(tempList, 1) Then Exit Function
        End If
        MSDA_SendGPParaSelect = True
    End Function

    ''' <summary>
    ''' Paras holds indexes into GLB_GP_Para, not assortment/number pairs; the pair is looked up per
    ''' slot. Type 0 selects mode 8 and any other value selects mode 11.
    ''' </summary>
    Private Function MSDA_SendGPPara2(ByRef Paras() As Integer, ByVal Type As Integer) As Boolean
        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：ptrList   (I  )User     Defined Parameter
        '　　：Type　  0  after Slisに転送
        '   戻値：True       Write Successful
        '   　　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------
        MSDA_SendGPPara2 = False
        Dim rtn As Short
        Dim assort As Integer
        Dim no As Integer
        Dim fLock As Boolean = True
        ' If the lock cannot be taken the function returns False without touching com; the unlock
        ' at the end is reached only after a successful lock.
        If Not MSDA_Lock(fLock) Then Exit Function
        If Type = 0 Then
            com.d_axis = GLB_axis_no
            com.d_cmd = 7
            com.d_mode = 8
            ' d_N of 48 is eight slots of six bytes, and the full frame is always sent however
            ' many entries Paras has.
            com.d_N = 48
            com.d_RN = 17
        Else
            com.d_axis = GLB_axis_no
            com.d_cmd = 7
            com.d_mode = 11
            com.d_N = 48
            com.d_RN = 17
        End If
        For i As Short = 0 To 7
            ' Slots beyond UBound(Paras) are padded, so a short array sends fewer real parameters
            ' in the same 48-byte frame.
            If i <= UBound(Paras) Then
                assort = GLB_GP_Para(Paras(i)).Assort
                no = GLB_GP_Para(Paras(i)).No
                ' Slot layout is byte 0 assortment, byte 1 number and bytes 2–5 value; for slot
                ' i=3 these are send_buf(18) to send_buf(23).
                com.send_buf(6 * i) = assort
                com.send_buf(6 * i + 1) = no
                ' The stored value is clamped into Int32 range by UTY_ClampToInt before UTY_LtoB
                ' splits it; the four target bytes are passed from the highest offset down, so
                ' their order inside the slot follows UTY_LtoB's argument order.
                Void = UTY_LtoB(UTY_ClampToInt(GLB_user_data(assort, no)), _
                                com.send_buf(6 * i + 5), _
                                com.send_buf(6 * i + 4), _
                                com.send_buf(6 * i + 3), _
                                com.send_buf(6 * i + 2))
            Else
                ' Empty slots carry &HFF as both assortment and number, with a zero value.
                com.send_buf(6 * i) = &HFF
                com.send_buf(6 * i + 1) = &HFF
                Void = UTY_LtoB(0, com.send_buf(6 * i + 5), _
                                com.send_buf(6 * i + 4), _
                                com.send_buf(6 * i + 3), _
                                com.send_buf(6 * i + 2))
            End If
        Next i
        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   0, 0, &H7E)
        'log
        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive") & CInt(rtn), 1)
        ' COM_Err(1) only raises a message box here; the return value depends solely on rtn.
        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
        End If
        ' Any nonzero driver return counts as success.
        If rtn Then
            MSDA_SendGPPara2 = True

        End If
        ' ★V2.11追加
        fLock = False
        ' The lock is released on both the success and the failure path once it was taken.
        Void = MSDA_Lock(fLock)
        ' ★★
    End Function

    ''' <summary>
    ''' The page range is inclusive. For each page, menu positions 0–256 are scanned and qualifying
    ''' entries are sent in batches of eight through the array overload. Batches never span pages
    ''' because rn is reset per page.
    ''' </summary>
    Public Function MSDA_SendSystemPara(ByRef PageFrom As Short, _
                                        ByRef PageTo As Short) As Boolean

        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：ptrList   (I  )User     Defined Parameter
        '     ：dtype     (I  )0:After Silis 1:After Decode
        '   戻値：True       Write Successful
        '   　　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------
        MSDA_SendSystemPara = False
        Dim Paras(7) As Para
        Dim Page As Short
        Dim rn As Short
        Dim I As Short
        Dim idx As Integer
        For Page = PageFrom To PageTo

            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendSystemPara_32_SendPage").ToString)
            ' Progress counts pages from one: for pages 5 to 7 it reports 1/3, 2/3 and 3/3.
            Panaterm.UpdPbar(CShort(Page - PageFrom + 1), CShort(PageTo - PageFrom + 1))


            rn = -1
            ' Each page examines 257 menu positions.
            For idx = 0 To 256

                ' For model 26, positions 67–104 of page 18 are excluded from the transfer.
                If GLB_Model = 26 Then
                    If Page = 18 And idx >= 67 And idx <= 104 Then GoTo CONTI1
                End If

                Call GLB_SelretiaDoEvents()

                ' Positions whose attribute check fails are skipped and take no batch slot.
                If Not Check_GLB_ParaMenu_Attrib(Page, CShort(idx)) Then GoTo CONTI1

                rn += 1
                Paras(rn).assortment = GLB_ParaMenu(Page, idx).assortment
                Paras(rn).no = GLB_ParaMenu(Page, idx).no

                ' GoTo CONTI1 works as a continue; a batch is sent only when the eighth slot (rn =
                ' 7) has just been filled.
                If rn <> 7 Then GoTo CONTI1

                If Not MSDA_SendSystemPara(Paras) Then Exit Function
                rn = -1
CONTI1:

            Next idx
            ' The page's remainder is sent in an array sized rn+1; for example, 19 qualifying
            ' entries give two full batches plus a final batch of 3.
            If rn > -1 Then
                Dim tempParas(rn) As Para
                Array.Copy(Paras, tempParas, rn + 1)

                If Not MSDA_SendSystemPara(tempParas) Then Exit Function
            End If
            'log
            FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString() & CInt(Page) & rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString() & CInt(I), 1)
        Next Page
        ' True only after every page's batches were sent, because any failed batch already
        ' returned False.
        MSDA_SendSystemPara = True
    End Function

    ''' <summary>
    ''' Sends up to eight pairs in one mode-11 frame. Entries are filtered again with
    ''' PMT_ChkAtr(&amp;H180) before packing, so a batch may carry fewer real slots than it was
    ''' given, or none at all.
    ''' </summary>
    Public Function MSDA_SendSystemPara(ByRef Paras() As Para) As Boolean
        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：Para()
        '   戻値：True       Write Successful
        '   　　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------
        MSDA_SendSystemPara = False
        Dim rtn As Short
        Dim i As Short
        Dim fLock As Boolean = True
        If Not MSDA_Lock(fLock) Then Exit Function
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 11
        com.d_N = 48
        com.d_RN = 17

        ' The filtered list is packed instead of Paras, which moves kept entries into the lowest
        ' slots. If more than eight entries pass the filter, only the first eight are packed.
        Dim list As New List(Of Para)
        For i = 0 To UBound(Paras)
            If Not PMT_ChkAtr(CShort(Paras(i).assortment), CShort(Paras(i).no), &H180S) Then
                list.Add(Paras(i))
            End If
        Next i
        For i = 0 To 7
            If i < list.Count Then
                ' CByte requires assortment and number to lie within 0–255; a larger value raises
                ' an overflow exception before anything is sent.
                com.send_buf(6 * i) = CByte(list(i).assortment)
                com.send_buf(6 * i + 1) = CByte(list(i).no)
                Void = UTY_LtoB(UTY_ClampToInt(GLB_user_data(CInt(list(i).assortment), CInt(list(i).no))), _
                                com.send_buf(6 * i + 5), _
                                com.send_buf(6 * i + 4), _
                                com.send_buf(6 * i + 3), _
                                com.send_buf(6 * i + 2))
            Else
                ' Unused slots are &HFF/&HFF with a zero value, the same padding as in
                ' MSDA_SendGPPara2.
                com.send_buf(6 * i) = &HFF
                com.send_buf(6 * i + 1) = &HFF
                Void = UTY_LtoB(0, com.send_buf(6 * i + 5), _
                                com.send_buf(6 * i + 4), _
                                com.send_buf(6 * i + 3), _
                                com.send_buf(6 * i + 2))
            End If
        Next i
        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   0, 0, &H7E)
        'log
        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString() & CInt(rtn), 1)

        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
        End If
        ' Any nonzero driver return counts as success; the COM_Err message above does not change
        ' the result.
        If rtn Then
            MSDA_SendSystemPara = True

        End If
        ' ★V2.11追加
        fLock = False
        ' The lock is released whichever way rtn went.
        Void = MSDA_Lock(fLock)
        ' ★★
    End Function


    ''' <summary>
    ''' Writes a single parameter in a six-byte, one-slot frame with mode 1: assortment and number
    ''' in bytes 0–1 and the value in bytes 2–5.
    ''' </summary>
    Public Function MSDA_SendOnePara(ByVal Assort As Short, ByVal No As Short) As Boolean
        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：arg1   (I  )Assort to be Transfered
        '　　：arg2   (I  )No to be Transfered
        '   戻値：True       Write Successful
        '   　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------

        MSDA_SendOnePara = False
        Dim rtn As Short
        Dim maskedAssort As Short
        Dim maskedNo As Short
        Dim fLock As Boolean = True
        Dim d As Double
        If Not MSDA_Lock(fLock) Then Exit Function
        ' モードの設定
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 1
        com.d_N = 6
        com.d_RN = 1
        ' Only the low byte of each argument is used; for example, Assort &H0105 becomes 5. The
        ' masked values also index GLB_user_data below.
        maskedAssort = Assort And &HFFS
        maskedNo = No And &HFFS
        com.send_buf(0) = maskedAssort
        com.send_buf(1) = maskedNo
        d = GLB_user_data(maskedAssort, maskedNo)
        ' Clamping keeps CInt in range: a stored 3.0E9 is sent as 2147483647. CInt then rounds
        ' fractions to the nearest integer, with halves going to even (2.5 becomes 2).
        If d > 2147483647.0# Then d = 2147483647.0# '引数の値は、Intの最大最小を超えるので制限する
        If d < -2147483648.0# Then d = -2147483648.0#
        Void = UTY_LtoB(CInt(d), _
                        com.send_buf(5), _
                        com.send_buf(4), _
                        com.send_buf(3), _
                        com.send_buf(2))

        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   0, 0, &H7E)


        ' On a communication error the message is both shown and logged; the result still depends
        ' only on rtn.
        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            'log
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, 1)
        End If
        ' ★V2.11追加
        fLock = False
        ' The unlock runs before the result is set, so the lock is released on every path after it
        ' was taken.
        Void = MSDA_Lock(fLock)
        ' ★★
        If rtn Then
            MSDA_SendOnePara = True

        End If
    End Function

    ''' <summary>
    ''' Same frame and steps as MSDA_SendOnePara, but with mode 4.
    ''' </summary>
    Public Function MSDA_SendOneSysPara(ByVal Assort As Short, ByVal No As Short) As Boolean
        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：arg1   (I  )Assort to be Transfered
        '　　：arg2   (I  )No to be Transfered
        '   戻値：True       Write Successful
        '   　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------

        MSDA_SendOneSysPara = False
        Dim rtn As Short
        Dim maskedAssort As Short
        Dim maskedNo As Short
        Dim fLock As Boolean = True
        Dim d As Double
        If Not MSDA_Lock(fLock) Then Exit Function
        ' モードの設定
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 4
        com.d_N = 6
        com.d_RN = 1
        maskedAssort = Assort And &HFFS
        maskedNo = No And &HFFS
        com.send_buf(0) = maskedAssort
        com.send_buf(1) = maskedNo
        d = GLB_user_data(maskedAssort, maskedNo)
        If d > 2147483647.0# Then d = 2147483647.0# '引数の値は、Intの最大最小を超えるので制限する
        If d < -2147483648.0# Then d = -2147483648.0#
        Void = UTY_LtoB(CInt(d), _
                        com.send_buf(5), _
                        com.send_buf(4), _
                        com.send_buf(3), _
                        com.send_buf(2))

        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   0, 0, &H7E)


        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            'log
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, 1)
        End If
        ' ★V2.11追加
        fLock = False
        Void = MSDA_Lock(fLock)
        ' ★★
        If rtn Then
            MSDA_SendOneSysPara = True

        End If
    End Function
    ''' <summary>
    ''' Only assortments 32–76 with writef set use the mode-4 write. For example, Assort 40 with
    ''' writef False, or Assort 10 either way, goes through MSDA_SendOnePara.
    ''' </summary>
    Public Function MSDA_SendOneGpPara(Assort As Short, No As Short, writef As Boolean) As Boolean
        If Assort >= 32 AndAlso Assort <= 76 Then
            If writef Then
                Return MSDA_SendOneSysPara(Assort, No)
            Else
                Return MSDA_SendOnePara(Assort, No)
            End If
        Else
            Return MSDA_SendOnePara(Assort, No)
        End If
    End Function

    ''' <summary>
    ''' Same single-slot frame as MSDA_SendOnePara, but with mode 15.
    ''' </summary>
    Public Function MSDA_EepromOne(ByVal Assort As Short, ByVal No As Short) As Boolean
        '---------------------------------------------------------------------------
        '   機能：Eeprom parameter
        '   引数：arg1   (I  )Assort to be Transfered
        '　　：arg2   (I  )No to be Transfered
        '   戻値：True       Write Successful
        '   　：False      Write Fail
        '   備考：
        '---------------------------------------------------------------------------

        MSDA_EepromOne = False
        Dim rtn As Short
        Dim maskedAssort As Short
        Dim maskedNo As Short
        Dim fLock As Boolean = True
        Dim d As Double
        If Not MSDA_Lock(fLock) Then Exit Function
        ' モードの設定
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 15
        com.d_N = 6
        com.d_RN = 1
        maskedAssort = Assort And &HFFS
        maskedNo = No And &HFFS
        com.send_buf(0) = maskedAssort
        com.send_buf(1) = maskedNo
        d = GLB_user_data(maskedAssort, maskedNo)
        If d > 2147483647.0# Then d = 2147483647.0# '引数の値は、Intの最大最小を超えるので制限する
        If d < -2147483648.0# Then d = -2147483648.0#
        Void = UTY_LtoB(CInt(d), _
                        com.send_buf(5), _
                        com.send_buf(4), _
                        com.send_buf(3), _
                        com.send_buf(2))

        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   0, 0, &H7E)


        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            'log
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, 1)
        End If
        ' ★V2.11追加
        fLock = False
        Void = MSDA_Lock(fLock)
        ' ★★
        If rtn Then
            MSDA_EepromOne = True

        End If
    End Function

    ''' <summary>
    ''' Same single-slot frame, but with d_cmd 8 and mode 11; it is the only routine here that uses
    ''' command 8.
    ''' </summary>
    Public Function MSDA_EepromOneSys(ByVal Assort As Short, ByVal No As Short) As Boolean
        '---------------------------------------------------------------------------
        '   機能：Eeprom parameter
        '   引数：arg1   (I  )Assort to be Transfered
        '　　：arg2   (I  )No to be Transfered
        '   戻値：True       Write Successful
        '   　：False      Write Fail
        '   備考：
        '---------------------------------------------------------------------------

        MSDA_EepromOneSys = False
        Dim rtn As Short
        Dim maskedAssort As Short
        Dim maskedNo As Short
        Dim fLock As Boolean = True
        Dim d As Double
        If Not MSDA_Lock(fLock) Then Exit Function
        ' モードの設定
        com.d_axis = GLB_axis_no
        com.d_cmd = 8
        com.d_mode = 11
        com.d_N = 6
        com.d_RN = 1
        maskedAssort = Assort And &HFFS
        maskedNo = No And &HFFS
        com.send_buf(0) = maskedAssort
        com.send_buf(1) = maskedNo
        d = GLB_user_data(maskedAssort, maskedNo)
        If d > 2147483647.0# Then d = 2147483647.0# '引数の値は、Intの最大最小を超えるので制限する
        If d < -2147483648.0# Then d = -2147483648.0#
        Void = UTY_LtoB(CInt(d), _
                        com.send_buf(5), _
                        com.send_buf(4), _
                        com.send_buf(3), _
                        com.send_buf(2))

        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   0, 0, &H7E)


        If COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            'log
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, 1)
        End If
        ' ★V2.11追加
        fLock = False
        Void = MSDA_Lock(fLock)
        ' ★★
        If rtn Then
            MSDA_EepromOneSys = True

        End If
    End Function

#End Region

#Region "...バッファのSoftに対する前処理"
    '---------------------------------------------------------------------------
    '   機能：Function for Before Soft(MSDA) In CHN Page Buffer
    '   引数：None
    '   戻値：True       Write Successful
    '   　：False      Write Fail
    '   備考：None
    '---------------------------------------------------------------------------

    Public Function MSDA_RecvUserDefPara(ByRef PageFrom As Short, ByRef PageTo As Short) As Boolean
        ' The result is preset to False so that every early exit reports failure.
        MSDA_RecvUserDefPara = False
        Dim idx As Integer
        Dim Paras(7) As Para
        Dim rn As Integer
        For Page As Short = PageFrom To PageTo
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserPara_32_ReceivPage").ToString & CInt(Page))
            Panaterm.UpdPbar(CShort(Page - PageFrom + 1), CShort(PageTo - PageFrom + 1))
            Call GLB_SelretiaDoEvents()
            rn = -1
            ' A max of -1 aborts the whole read with False unless COM_Err(&H80) reports True, in
            ' which case the page is still scanned.
            Dim max As Integer = MSDA_RecvParaNoMax(Page)
            If max = -1 And Not COM_Err(&H80) Then Exit Function
            For idx = 0 To 256
                ' An entry is requested if its attribute check passes, or if its position is below
                ' max even though the check fails. With max 10, a failing position 5 is still read
                ' while a failing position 20 is skipped; with max -1 only passing entries are
                ' read.
                If Not Check_GLB_ParaMenu_Attrib(Page, CShort(idx)) Then
                    If idx >= max Then Continue For
                End If
                rn += 1
                Paras(rn).assortment = GLB_ParaMenu(Page, idx).assortment
                Paras(rn).no = GLB_ParaMenu(Page, idx).no
                ' A full batch of eight is read at once; a failed read returns False and stops all
                ' later pages.
                If rn = 7 Then
                    If Not MSDA_RecvUserDefPara(Paras) Then Exit Function
                    rn = -1
                End If
            Next
            ' The page's leftover entries are read through an array sized rn+1, so the per-page
            ' scan never mixes pages in one request.
            If rn > -1 Then
                Dim tempParas(rn) As Para
                Array.Copy(Paras, tempParas, rn + 1)
                If Not MSDA_RecvUserDefPara(tempParas) Then Exit Function
            End If
        Next
        MSDA_RecvUserDefPara = True
    End Function
    ''' <summary>
    ''' Reads up to eight values into GLB_UserDataParallel. It first tries one batch request (mode
    ''' 13, a 16-byte frame of pairs); if that does not return -1, it falls back to one mode-12
    ''' request per parameter. No lock is taken.
    ''' </summary>
    Private Function MSDA_RecvUserDefPara(ByRef Paras() As Para) As Boolean

        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：Para()
        '   戻値：True       Read Successful
        '   　：False      Read Fail
        '   備考：None
        '---------------------------------------------------------------------------
        MSDA_RecvUserDefPara = False
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 13
        com.d_N = 16
        com.d_RN = 49
        Dim rtn As Short
        Dim idx As Short
        ' The request uses two bytes per slot, so slot 2 uses send_buf(4) and send_buf(5); missing
        ' slots are sent as &HFF pairs.
        For idx = 0 To 7
            If idx <= UBound(Paras) Then
                com.send_buf(2 * idx) = CByte(Paras(idx).assortment)
                com.send_buf(2 * idx + 1) = CByte(Paras(idx).no)
            Else
                com.send_buf(2 * idx) = &HFF
                com.send_buf(2 * idx + 1) = &HFF
            End If
        Next idx
        rtn = com.COM_DriverAccess(com.d_axis, _
                                   com.d_cmd, _
                                   com.d_mode, _
                                   com.d_N, _
                                   com.d_RN, _
                                   -1, 0, &H80)
        'log
        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString() & CInt(rtn), 1)
        ' rtn is a Short and Not is bitwise, so the fallback runs for every return value except
        ' -1; only -1 makes Not rtn zero and selects the batch decode.
        If Not rtn Then
            ' The fallback covers only the real entries in Paras, not the padding slots.
            For i As Short = 0 To UBound(Paras)
                Dim assort, no As Short
                com.d_axis = GLB_axis_no
                com.d_cmd = 7
                com.d_mode = 12
                com.d_N = 2
                com.d_RN = 5
                assort = CShort(Paras(i).assortment)
                no = CShort(Paras(i).no)
                com.send_buf(0) = CByte(assort)
                com.send_buf(1) = CByte(no)
                rtn = com.COM_DriverAccess(com.d_axis, _
                                           com.d_cmd, _
                                           com.d_mode, _
                                           com.d_N, _
                                           com.d_RN, _
                                           -1, 0, &H80)
                ' Here any nonzero return counts as success. The value is read from rcv_buf(0..3),
                ' passed to UTY_BtoL from the highest offset down.
                If rtn <> 0 Then
                    Dim ptr As Short = 0
                    GLB_UserDataParallel(assort, no) = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                                com.rcv_buf(ptr + 2), _
                                                                com.rcv_buf(ptr + 1), _
                                                                com.rcv_buf(ptr))
                Else
                    ' A zero return aborts with False unless COM_Err(8) reports True; in that case
                    ' this parameter keeps its old value and the loop moves on.
                    If Not COM_Err(8) Then Exit Function
                End If
            Next i
        Else
            ' The batch response is a sequence of six-byte records: assortment, number and four
            ' value bytes. The destination comes from the pair echoed in the response, not from
            ' Paras.
            Dim ptr As Short = 0
            For idx = 0 To 7
                If idx <= UBound(Paras) Then
                    Dim assort As Short = com.rcv_buf(ptr)
                    Dim no As Short = com.rcv_buf(ptr + 1)
                    ' Example: the record for idx 2 starts at ptr 12, with its pair at 12–13 and
                    ' value bytes at 14–17, and ptr ends at 18.
                    ptr = ptr + 2
                    GLB_UserDataParallel(assort, no) = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                                com.rcv_buf(ptr + 2), _
                                                                com.rcv_buf(ptr + 1), _
                                                                com.rcv_buf(ptr))
                    ptr = ptr + 4
                End If
            Next idx
        End If
        ' Also returns True when some fallback reads were skipped under COM_Err(8).
        MSDA_RecvUserDefPara = True
    End Function

    '---------------------------------------------------------------------------
    '   機能：Function for Before Soft(MSDA) In CHN Page Buffer
    '   引数：Assort to be Transfered
    '   戻値：True       Write Successful
    '   　：False      Write Fail
    '   備考：
    '---------------------------------------------------------------------------
    Public Function MSDA_RecvOneParaAtr(ByVal No As Short) As Boolean

        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：arg1      (I  ) assort 0-15
        '   戻値：True       Write Successful
        '   　　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------
        Dim Assort As Short = (No And &HFF00) >> 8
        ' The packed code carries the assortment in its high byte and the number in its low byte,
        ' so &H0312 gives assortment 3 and number 18.
        No = CShort(No And &HFF)
        Return MSDA_RecvOneParaAtr(Assort, No)

    End Function
    ''' <summary>
    ''' Reads value, range and attribute for one parameter with mode 6. Success needs the driver to
    ''' return -1, since (Not x) = 0 holds only for -1; on any other return nothing is updated and
    ''' False is returned. With fData False, only min, max and attribute are refreshed. No lock is
    ''' taken.
    ''' </summary>
    Public Function MSDA_RecvOneParaAtr(ByVal Assort As Short, ByVal No As Short, Optional fData As Boolean = True) As Boolean
        Dim ptr As Integer = 0

        MSDA_RecvOneParaAtr = False
        '高速、ジェネラル汎用レファレンスパラメータ引き込み

        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 6
        com.d_N = 2
        com.d_RN = 17
        com.send_buf(0) = Assort
        com.send_buf(1) = No
        If (Not COM_DriverAccess(com.d_axis, _
                                 com.d_cmd, _
                                 com.d_mode, _
                                 com.d_N, _
                                 com.d_RN, _
                                 -1, 0, &H80)) = 0 Then

            ' Response layout: bytes 0–1 are skipped, 2–5 hold the value, 6–9 the minimum, 10–13
            ' the maximum and 14–15 the attribute. Each field is passed from its highest offset
            ' down.
            ptr = ptr + 2

            If fData Then
                GLB_user_data(Assort, No) = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                     com.rcv_buf(ptr + 2), _
                                                     com.rcv_buf(ptr + 1), _
                                                     com.rcv_buf(ptr))
            End If
            ptr = ptr + 4

            GLB_ParaMenu(Assort, No).min_data = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                         com.rcv_buf(ptr + 2), _
                                                         com.rcv_buf(ptr + 1), _
                                                         com.rcv_buf(ptr))
            ptr = ptr + 4
            GLB_ParaMenu(Assort, No).max_data = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                         com.rcv_buf(ptr + 2), _
                                                         com.rcv_buf(ptr + 1), _
                                                         com.rcv_buf(ptr))
            ptr = ptr + 4
            GLB_ParaMenu(Assort, No).Attrib = UTY_BtoS(com.rcv_buf(ptr + 1), _
                                                       com.rcv_buf(ptr))
            ptr = ptr + 2
            ' GLB_user_use is recomputed from the attribute just stored, so this step must follow
            ' the Attrib assignment.
            GLB_user_use(Assort, No) = Check_GLB_ParaMenu_NotUse(Assort, No)
            MSDA_RecvOneParaAtr = True
        End If
    End Function

    ' システムパラメータの属性を読む場合の関数
    Public Function MSDA_RecvOneSysParaAtr(ByVal No As Short) As Boolean

        '---------------------------------------------------------------------------
        '   機能：Function for After Silis(MSDA) In CHN Page Buffer
        '   引数：arg1      (I  ) assort 0-15
        '   戻値：True       Write Successful
        '   　　：False      Write Fail
        '   備考：None
        '---------------------------------------------------------------------------
        Dim Assort As Short = (No And &HFF00) >> 8
        No = CShort(No And &HFF)
        Return MSDA_RecvOneSysParaAtr(Assort, No)

    End Function
    ''' <summary>
    ''' Same request, response layout and success rule as MSDA_RecvOneParaAtr, but with mode 9.
    ''' </summary>
    Public Function MSDA_RecvOneSysParaAtr(ByVal Assort As Short, ByVal No As Short, Optional fData As Boolean = True) As Boolean
        Dim ptr As Integer = 0

        MSDA_RecvOneSysParaAtr = False
        '高速、ジェネラル汎用レファレンスパラメータ引き込み
        ' モードの設定
        com.d_axis = GLB_axis_no
        com.d_cmd = 7
        com.d_mode = 9
        com.d_N = 2
        com.d_RN = 17
        com.send_buf(0) = Assort
        com.send_buf(1) = No
        'レートパラメータ
        If (Not COM_DriverAccess(com.d_axis, _
                                 com.d_cmd, _
                                 com.d_mode, _
                                 com.d_N, _
                                 com.d_RN, _
                                 -1, 0, &H80)) = 0 Then
            ptr = ptr + 2
            If fData Then
                GLB_user_data(Assort, No) = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                     com.rcv_buf(ptr + 2), _
                                                     com.rcv_buf(ptr + 1), _
                                                     com.rcv_buf(ptr))
            End If
            ptr = ptr + 4
            GLB_ParaMenu(Assort, No).min_data = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                         com.rcv_buf(ptr + 2), _
                                                         com.rcv_buf(ptr + 1), _
                                                         com.rcv_buf(ptr))
            ptr = ptr + 4
            GLB_ParaMenu(Assort, No).max_data = UTY_BtoL(com.rcv_buf(ptr + 3), _
                                                         com.rcv_buf(ptr + 2), _
                                                         com.rcv_buf(ptr + 1), _
                                                         com.rcv_buf(ptr))
            ptr = ptr + 4
            GLB_ParaMenu(Assort, No).Attrib = UTY_BtoS(com.rcv_buf(ptr + 1), _
                                                       com.rcv_buf(ptr))
            ptr = ptr + 2
            GLB_user_use(Assort, No) = Check_GLB_ParaMenu_NotUse(Assort, No)
            MSDA_RecvOneSysParaAtr = True
        End If
    End Function

    ''' <summary>
    ''' Uses the same routing as MSDA_SendOneGpPara: only assortments 32–76 with writef set use the
    ''' mode-9 read, and all others use the mode-6 read.
    ''' </summary>
    Public Function MSDA_RecvOneGpParaAtr(Assort As Short, No As Short, writef As Boolean, Optional fData As Boolean = True) As Boolean
        '高速、ジェネラル汎用レファレンスパラメータ引き込み
        If Assort >= 32 AndAlso Assort <= 76 Then
            If writef Then
                Return MSDA_RecvOneSysParaAtr(Assort, No, fData)
            Else
                Return MSDA_RecvOneParaAtr(Assort, No, fData)
            End If
        Else
            Return MSDA_RecvOneParaAtr(Assort, No, fData)
        End If
    End Function
#End Region

#Region "基本データ"
    ''' <summary>
    ''' Uses the given axis_no instead of GLB_axis_no and passes the header as literals. Success
    ''' needs a driver return of -1; the string is then built from the first 12 bytes of rcv_buf. On
    ''' failure AmpProductNo is left unchanged.
    ''' </summary>
    Public Function MSDA_RecvAmpProductNo(ByVal axis_no As Short, ByRef AmpProductNo As String) As Boolean
        ' アンプカスタムコードを読み込む
        MSDA_RecvAmpProductNo = False
        If (Not COM_DriverAccess(axis_no, &H0S, &H5S, &H0S, &HDS, &H0S, &H0S, &H80S)) = 0 Then
            AmpProductNo = UTY_AstToUds(UTY_BufToStr(com.rcv_buf, 0, 12))
            MSDA_RecvAmpProductNo = True
        End If
    End Function
#End Region
End Module
End Namespace

' Reads monitor values, absolute-position and scale data, lock state, flag bits and parameter
' tables from the drive on axis GLB_axis_no. Most functions set the shared module fields d_axis,
' d_cmd, d_mode, d_N and d_RN, and sometimes a send_buf payload, then call COM_DriverAccess and
' decode bytes from rcv_buf with UTY_BtoL and UTY_BtoS. Because these fields and buffers are
' shared, each reply must be decoded before the next access, and calls must not interleave. For
' parameters, MSDA_RecvPara splits the page range between MSDA_RecvUserPara and
' MSDA_RecvSystemPara. The page overload of MSDA_RecvUserPara batches up to eight parameter ids
' into MSDA_RecvUserPara2, which fills GLB_user_data, the GLB_ParaMenu limits and attribute, and
' GLB_user_use.
Namespace Project1


Partial Module MSDA_cmd
    ''' <summary>
    ''' Returns True only when the access result equals -1, which is True in VB. ActPos is then
    ''' decoded from rcv_buf bytes 0 to 3, passed highest index first; on failure ActPos is left
    ''' unchanged.
    ''' </summary>
    Public Function MSDA_GetActPos(ByRef ActPos As Integer) As Short

        MSDA_GetActPos = False

        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 2
        d_N = 0
        d_RN = 5
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
            ActPos = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
            MSDA_GetActPos = True
        End If

    End Function

    ''' <summary>
    ''' Both counts come from a single reply: SumPulse from bytes 0 to 3 and ErrPulse from bytes 4
    ''' to 7.
    ''' </summary>
    Public Function MSDA_fclose_mon(ByRef SumPulse As Integer, ByRef ErrPulse As Integer) As Short

        MSDA_fclose_mon = False

        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 14
        d_N = 0
        d_RN = 9
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
            SumPulse = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
            ErrPulse = UTY_BtoL(rcv_buf(7), rcv_buf(6), rcv_buf(5), rcv_buf(4))
            MSDA_fclose_mon = True
        End If

    End Function

    ''' <summary>
    ''' Runs three queries in a row, each overwriting rcv_buf. Each value is decoded before the next
    ''' request, and a failed step returns False but leaves the outputs of earlier steps set.
    ''' </summary>
    Public Function MSDA_etc_mon(ByRef CmdCnt As Integer, ByRef FBCnt As Integer, ByRef Load As Double, ByRef Kaisei As Double) As Short

        Dim Cnt As Integer
        Dim Den As Integer

        MSDA_etc_mon = False

        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 1
        d_N = 0
        d_RN = 5
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
            CmdCnt = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))

            d_axis = GLB_axis_no
            d_cmd = 2
            d_mode = 2
            d_N = 0
            d_RN = 5
            If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
                FBCnt = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))

                d_axis = GLB_axis_no
                d_cmd = 2
                d_mode = 11
                d_N = 0
                d_RN = 9
                If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
                    ' The raw 16-bit value is divided by 5, so a raw 250 gives a Load of 50.0.
                    Load = UTY_BtoS(rcv_buf(5), rcv_buf(4)) / 5
                    Cnt = UTY_BtoS(rcv_buf(1), rcv_buf(0))
                    Den = UTY_BtoS(rcv_buf(3), rcv_buf(2))
                    ' Raising Den to at least 1 avoids dividing by zero. With Cnt = 3 and Den = 0,
                    ' Kaisei becomes 300; with Cnt = 3 and Den = 12, it becomes 25.
                    If Den < 1 Then
                        Den = 1
                    End If
                    Kaisei = (100 * Cnt) / Den
                    MSDA_etc_mon = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' On failure every output is zeroed (False stored in a Short is 0) so callers never see values
    ''' from an earlier reply.
    ''' </summary>
    Public Function MSDA_AbsoMon(ByRef AbsoUse As Short, ByRef AbsoStat As Short, ByRef AbsoPosS As Integer, ByRef AbsoPosM As Integer) As Short

        MSDA_AbsoMon = False

        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 13
        d_N = 0
        d_RN = 11
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
            AbsoUse = UTY_BtoS(rcv_buf(1), rcv_buf(0))
            AbsoStat = UTY_BtoS(rcv_buf(3), rcv_buf(2))
            ' Passing 0 as the top argument builds a 3-byte value from bytes 4 to 6.
            AbsoPosS = UTY_BtoL(0, rcv_buf(6), rcv_buf(5), rcv_buf(4))
            AbsoPosM = UTY_BtoS(rcv_buf(8), rcv_buf(7))
        Else
            AbsoUse = False
            AbsoStat = False
            AbsoPosS = 0
            AbsoPosM = 0
            Exit Function
        End If
        MSDA_AbsoMon = True
    End Function

    Public Function MSDA_NotAbsoMon(ByRef AbsoPosS As Integer) As Short

        MSDA_NotAbsoMon = False

        d_axis = GLB_axis_no
        d_cmd = 12
        d_mode = 5
        d_N = 1
        d_RN = 10
        ' This request carries a 1-byte payload (d_N = 1) in send_buf(0).
        send_buf(0) = &H2A
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
            AbsoPosS = UTY_BtoL(0, rcv_buf(4), rcv_buf(3), rcv_buf(2))
        Else
            AbsoPosS = 0
            Exit Function
        End If
        MSDA_NotAbsoMon = True
    End Function

    ''' <summary>
    ''' Returns the raw access result rather than True/False. The sixth argument is 0 when ErrDisp
    ''' is True and True (-1) when it is False.
    ''' </summary>
    Public Function MSDA_AbsoClr(Optional ByVal ErrDisp As Boolean = True) As Short

        d_axis = GLB_axis_no
        d_cmd = 9
        d_mode = 11
        d_N = 0
        d_RN = 1

        If ErrDisp = True Then
            MSDA_AbsoClr = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 56)
        Else
            MSDA_AbsoClr = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56)
        End If
    End Function

    ''' <summary>
    ''' Uses the same ErrDisp handling as MSDA_AbsoClr, with a different d_mode.
    ''' </summary>
    Public Function MSDA_AbsoBatClr(Optional ByVal ErrDisp As Boolean = True) As Short

        d_axis = GLB_axis_no
        d_cmd = 9
        d_mode = 4
        d_N = 0
        d_RN = 1

        If ErrDisp = True Then
            MSDA_AbsoBatClr = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 56)
        Else
            MSDA_AbsoBatClr = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56)
        End If
    End Function

    ''' <summary>
    ''' Unlike the other monitors, this one returns a Boolean and zeroes all outputs on failure.
    ''' </summary>
    Public Function MSDA_ScaleMon(ByRef ScaleID As Short, ByRef ScaleStat As Short, ByRef AbsoPos As Long) As Boolean

        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 12
        d_N = 0
        d_RN = 11

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) = -1 Then
            ' Only byte 1 is used for ScaleID, with 0 as the high byte.
            ScaleID = UTY_BtoS(0, rcv_buf(1))
            ScaleStat = UTY_BtoS(rcv_buf(3), rcv_buf(2))
            AbsoPos = UTY_BtoL(rcv_buf(9), rcv_buf(8), rcv_buf(7), rcv_buf(6))
            ' AbsoPos is a 48-bit value: bytes 6 to 9 form the upper 32 bits and bytes 5 and 4 the
            ' lower 16. If UTY_BtoL gives 1, rcv_buf(5) = 2 and rcv_buf(4) = 3, the result is
            ' 65536 + 512 + 3 = 66051.
            AbsoPos = AbsoPos << 16
            AbsoPos = AbsoPos + (CLng(rcv_buf(5)) << 8) + CLng(rcv_buf(4))
            Return True
        Else
            ScaleID = 0
            ScaleStat = 0
            AbsoPos = 0
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends nothing and returns True when su is False or when GLB_ExecutionRight is already
    ''' nonzero. Otherwise it talks to the drive only if GLB_UseDriverLock is set.
    ''' </summary>
    Public Function MSDA_Lock(ByRef su As Boolean) As Short

        If su = True Then
            If GLB_ExecutionRight <> 0 Then
                MSDA_Lock = True
                Exit Function
            End If
        Else
            MSDA_Lock = True
            Exit Function
        End If

        MSDA_Lock = True
        If GLB_UseDriverLock <> 0 Then
            MSDA_Lock = False
            If su = True Then
                send_buf(0) = 1
            Else
                send_buf(0) = 0
            End If
            ' A zero access result leaves the return value False and shows no message. A nonzero
            ' result with COM_Err(&HFF) set shows the message, logs the failure and also returns
            ' False.
            If COM_DriverAccess(GLB_axis_no, 1, 7, 1, 1, True, 0, 0) <> 0 Then
                If COM_Err(&HFF) Then
                    MsgBox(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Title").ToString)
                    FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Fail").ToString, 1)
                Else
                    If su = True Then
                        ' The right is recorded only after a successful acquire, which lets later
                        ' MSDA_Lock(True) calls skip the exchange.
                        GLB_ExecutionRight = True
                    End If
                    MSDA_Lock = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Follows the same exchange as MSDA_Lock, but it always sends, it sends 0 or 1 from su, and it
    ''' never changes GLB_ExecutionRight.
    ''' </summary>
    Public Function MSDA_ExecutionRight(ByRef su As Boolean) As Short
        MSDA_ExecutionRight = True
        If GLB_UseDriverLock <> 0 Then
            MSDA_ExecutionRight = False
            If su = True Then
                send_buf(0) = 1
            Else
                send_buf(0) = 0
            End If
            If COM_DriverAccess(GLB_axis_no, 1, 7, 1, 1, True, 0, 0) <> 0 Then
                If COM_Err(&HFF) = True Then
                    MsgBox(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Title").ToString)
                    FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Fail").ToString, 1)
                Else
                    MSDA_ExecutionRight = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes the axis explicitly instead of GLB_axis_no and maps the outcome to a status. A zero
    ''' access result counts as a communication error, and COM_Err(&amp;HFF) counts as a command
    ''' error.
    ''' </summary>
    Public Function MSDA_SendLock(axis_no As Short, ByRef su As Boolean) As ComResultStatus
        If su = True Then
            send_buf(0) = 1
        Else
            send_buf(0) = 0
        End If
        If COM_DriverAccess(axis_no, 1, 7, 1, 1, True, 0, 0) = 0 Then
            Return ComResultStatus.stsNG_ComErr
        Else
            If COM_Err(&HFF) = True Then
                Return ComResultStatus.stsNG_CmdErr
            Else
                Return ComResultStatus.stsOk
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike the monitors above, success here is any nonzero access result, not just -1.
    ''' </summary>
    Public Function MSDA_GetNotRotation() As Short

        Dim Adr As Short

        MSDA_GetNotRotation = False

        d_axis = GLB_axis_no
        d_cmd = &H9
        d_mode = &HC
        d_N = 0
        d_RN = 5
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 56) Then
            For Adr = LBound(GLB_NotRotationFactor) To UBound(GLB_NotRotationFactor)
                ' Bangou is a 1-based bit number: byte (Bangou-1)\8, bit (Bangou-1) Mod 8. Mod
                ' binds tighter than <<, so Bangou = 10 tests byte 1 with mask 2.
                If (rcv_buf((GLB_NotRotationFactor(Adr).Bangou - 1) \ 8) And (1 << (GLB_NotRotationFactor(Adr).Bangou - 1) Mod 8)) Then
                    GLB_NotRotationFactor(Adr).Disp = True
                Else
                    GLB_NotRotationFactor(Adr).Disp = False
                End If
            Next
            MSDA_GetNotRotation = True
        End If
    End Function

    ''' <summary>
    ''' Returns False only for entries whose Attrib is &amp;HFFFF. MSDA_RecvUserPara2 writes that
    ''' marker when a single-parameter fallback fails with COM_Err(8).
    ''' </summary>
    Private Function Check_GLB_ParaMenu_Attrib(ByVal Page As Short, ByVal intIY As Short) As Boolean
        If GLB_ParaMenu(Page, intIY).Attrib = &HFFFFS Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when the ATR_NOT_USE bit is clear; this becomes the GLB_user_use flag.
    ''' </summary>
    Private Function Check_GLB_ParaMenu_NotUse(ByVal Page As Short, ByVal intIY As Short) As Boolean
        If (GLB_ParaMenu(Page, intIY).Attrib And ATR_NOT_USE) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends Bunrui as a 1-byte payload and returns rcv_buf(0), or -1 when the access fails.
    ''' </summary>
    Private Function MSDA_RecvParaNoMax(ByVal Bunrui As Short) As Integer
        MSDA_RecvParaNoMax = -1

        d_axis = GLB_axis_no
        d_cmd = 15
        d_mode = 12
        d_N = 1
        d_RN = 2
        send_buf(0) = Bunrui
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 128) Then
            MSDA_RecvParaNoMax = rcv_buf(0)
        End If
    End Function

    ''' <summary>
    ''' All three ranges are always requested, and the result is True only when every call
    ''' succeeded. Pages 32 to 76 are read as system parameters when GLB_UserLevel is above 1 and as
    ''' user parameters otherwise.
    ''' </summary>
    Public Function MSDA_RecvPara(ByVal fData As Boolean) As Boolean
        Dim r1 As Boolean
        Dim r2 As Boolean
        Dim r3 As Boolean

        MSDA_RecvPara = False

        r1 = MSDA_RecvUserPara(0, 15, True, fData)
        r2 = MSDA_RecvSystemPara(16, 31, fData)

        If GLB_UserLevel > 1 Then
            r3 = MSDA_RecvSystemPara(32, 76, fData)
        Else
            r3 = MSDA_RecvUserPara(32, 76, True, fData)
        End If

        MSDA_RecvPara = r1 And r2 And r3
    End Function

    ''' <summary>
    ''' Ends by setting GLB_RangeOut_LOCK to True and GLB_RangeOut to whether any limit or attribute
    ''' changed, even when GetRangeOut is False. Returns False at the first page or batch that
    ''' fails, leaving those flags as they were.
    ''' </summary>
    Public Function MSDA_RecvUserPara(ByRef PageFrom As Short, ByRef PageTo As Short, Optional ByVal GetRangeOut As Boolean = False, Optional ByVal fData As Boolean = True) As Boolean
        Dim Page As Short
        Dim i As Integer
        Dim j As Integer
        Dim AccParaNo As Integer
        Dim RangeOutOccurred As Boolean = False
        Dim AccParas() As Para = New Para(7) {}
        Dim nParas() As Para
        Dim Recv_no As Integer

        If GetRangeOut = True Then
            GLB_RangeOut = False
            GLB_RangeOut_LOCK = False
        End If

        MSDA_RecvUserPara = False

        For Page = PageFrom To PageTo
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserPara_32_ReceivPage").ToString)
            Panaterm.UpdPbar(Page - PageFrom + 1, PageTo - PageFrom + 1)
            ' Yields during the loop so the progress display can update between pages.
            GLB_SelretiaDoEvents()

            Recv_no = -1
            AccParaNo = MSDA_RecvParaNoMax(Page)
            ' If COM_Err(&H80) is set, the -1 is accepted. In that case i < AccParaNo is never
            ' true, so only entries whose Attrib is not &HFFFF are requested.
            If AccParaNo = -1 And Not COM_Err(&H80) Then
                Exit Function
            End If

            ' Scans entries 0 through 256 of the page. Excluded entries are marked unused without
            ' asking the drive.
            For i = 0 To 256
                If Check_GLB_ParaMenu_Attrib(Page, i) OrElse (i < AccParaNo) Then
                    Recv_no = Recv_no + 1
                    AccParas(Recv_no).assortment = GLB_ParaMenu(Page, i).assortment
                    AccParas(Recv_no).no = GLB_ParaMenu(Page, i).no
                    ' Limits and attributes are copied before the receive so they can be compared
                    ' with the values MSDA_RecvUserPara2 writes. Copying stops after the first
                    ' difference, since one change is enough to set the flag.
                    If GetRangeOut = True AndAlso RangeOutOccurred = False Then
                        AccParas(Recv_no).min_data = GLB_ParaMenu(Page, i).min_data
                        AccParas(Recv_no).max_data = GLB_ParaMenu(Page, i).max_data
                        AccParas(Recv_no).Attrib = GLB_ParaMenu(Page, i).Attrib
                    End If
                    ' Recv_no = 7 means eight ids are collected, the largest batch
                    ' MSDA_RecvUserPara2 sends. AccParas is reused for the next batch after
                    ' Recv_no is reset.
                    If Recv_no = 7 Then
                        If MSDA_RecvUserPara2(AccParas, fData) = False Then
                            Exit Function
                        End If
                        If GetRangeOut = True AndAlso RangeOutOccurred = False Then
                            For j = 0 To UBound(AccParas)
                                If (GLB_ParaMenu(AccParas(j).assortment, AccParas(j).no).min_data = AccParas(j).min_data) And (GLB_ParaMenu(AccParas(j).assortment, AccParas(j).no).max_data = AccParas(j).max_data) And (GLB_ParaMenu(AccParas(j).assortment, AccParas(j).no).Attrib = AccParas(j).Attrib) Then
                                    ' OK:Nothing Todo
                                Else
                                    RangeOutOccurred = True
                                    Exit For
                                End If
                            Next
                        End If
                        Recv_no = -1
                    End If
                Else
                    GLB_user_use(GLB_ParaMenu(Page, i).assortment, GLB_ParaMenu(Page, i).no) = False
                End If
            Next

            ' A partial batch is copied into an array of exact size so MSDA_RecvUserPara2 pads the
            ' unused slots with &HFF. With 19 entries, two full batches of 8 are sent, then nParas
            ' holds the last 3.
            If Recv_no > -1 Then
                ReDim nParas(Recv_no)
                Array.Copy(AccParas, nParas, Recv_no + 1)
                If MSDA_RecvUserPara2(nParas, fData) = False Then
                    Exit Function
                End If
                If GetRangeOut = True AndAlso RangeOutOccurred = False Then
                    For j = 0 To UBound(nParas)
                        If (GLB_ParaMenu(nParas(j).assortment, nParas(j).no).min_data = nParas(j).min_data) And (GLB_ParaMenu(nParas(j).assortment, nParas(j).no).max_data = nParas(j).max_data) And (GLB_ParaMenu(nParas(j).assortment, nParas(j).no).Attrib = nParas(j).Attrib) Then
                            ' OK:Nothing Todo
                        Else
                            RangeOutOccurred = True
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        Panaterm.UpdStat("")
        If RangeOutOccurred = True Then
            GLB_RangeOut = True
            GLB_RangeOut_LOCK = True
        Else
            GLB_RangeOut = False
            GLB_RangeOut_LOCK = True
        End If

        MSDA_RecvUserPara = True
    End Function

    ''' <summary>
    ''' Splits Paras into groups of at most eight ids and sends each group. An empty array sends
    ''' nothing and returns True. Only assortment and no are copied, so min_data and max_data keep
    ''' their default values in AccParas.
    ''' </summary>
    Public Function MSDA_RecvUserPara(ByRef Paras() As Para, Optional ByVal fData As Boolean = True) As Boolean

        Dim AccParas() As Para = Nothing
        Dim i As Short
        Dim j As Short
        Dim Recv_no As Short

        MSDA_RecvUserPara = False

        Recv_no = 0
        ReDim AccParas(Recv_no)
        For i = 0 To UBound(Paras)
            AccParas(Recv_no).assortment = Paras(i).assortment
            AccParas(Recv_no).no = Paras(i).no
            ' The last element always flushes the current group. With 10 ids, the first 8 go out
            ' when Recv_no reaches 7, and the final 2 go out at i = 9.
            If i = UBound(Paras) Then
                If MSDA_RecvUserPara2(AccParas, fData) = False Then
                    Exit Function
                End If
            Else
                If Recv_no = 7 Then
                    If MSDA_RecvUserPara2(AccParas, fData) = False Then
                        Exit Function
                    End If
                    Recv_no = 0
                    ReDim AccParas(Recv_no)
                Else
                    Recv_no = Recv_no + 1
                    ReDim Preserve AccParas(Recv_no)
                End If
            End If
        Next

        MSDA_RecvUserPara = True
    End Function

    ''' <summary>
    ''' Requests up to eight parameters in one exchange. Every requested entry is reset before the
    ''' reply is decoded, so a failure leaves zeroed data and limits, Attrib &amp;H80 and the entry
    ''' marked unused.
    ''' </summary>
    Private Function MSDA_RecvUserPara2(ByRef Paras() As Para, Optional ByVal fData As Boolean = True) As Boolean

        Dim r As Short
        Dim Recv_no As Short
        Dim i As Short
        Dim assortment As Short
        Dim No As Short

        MSDA_RecvUserPara2 = False

        d_axis = GLB_axis_no
        d_cmd = &H7
        d_mode = 7
        d_N = 16
        d_RN = 129
        ' The 16-byte payload holds assortment/no pairs for eight slots; slots beyond Paras are
        ' filled with &HFF.
        For i = 0 To 7
            If i <= UBound(Paras) Then
                send_buf(2 * i) = Paras(i).assortment
                send_buf(2 * i + 1) = Paras(i).no
            Else
                send_buf(2 * i) = &HFF
                send_buf(2 * i + 1) = &HFF
            End If
        Next
        r = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, True, 0, 128)

        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & r, 1)
        Recv_no = 0
        For i = 0 To 7
            If i <= UBound(Paras) Then
                If fData Then
                    GLB_user_data(Paras(i).assortment, Paras(i).no) = 0
                End If
                GLB_ParaMenu(Paras(i).assortment, Paras(i).no).min_data = 0
                GLB_ParaMenu(Paras(i).assortment, Paras(i).no).max_data = 0
                GLB_ParaMenu(Paras(i).assortment, Paras(i).no).Attrib = &H80
                GLB_user_use(Paras(i).assortment, Paras(i).no) = False
            End If

        Next
        ' When the batch read fails, each parameter is retried through MSDA_RecvOneParaAtr. A
        ' retry that fails without COM_Err(8) aborts and returns False.
        If Not r = -1 Then
            For i = 0 To UBound(Paras)
                If Not MSDA_RecvOneParaAtr(Paras(i).assortment, Paras(i).no, fData) Then
                    If Not COM_Err(8) Then
                        Exit Function
                    End If
                    ' Restores the caller's limits and sets Attrib to &HFFFF, both in GLB_ParaMenu
                    ' and in the ByRef Paras element, so the page scan skips this entry next time.
                    GLB_ParaMenu(Paras(i).assortment, Paras(i).no).min_data = Paras(i).min_data
                    GLB_ParaMenu(Paras(i).assortment, Paras(i).no).max_data = Paras(i).max_data
                    GLB_ParaMenu(Paras(i).assortment, Paras(i).no).Attrib = &HFFFFS
                    Paras(i).Attrib = &HFFFFS
                End If
            Next i
        Else
            ' Each reply record is 16 bytes: assortment, no, 4-byte data, 4-byte min, 4-byte max
            ' and 2-byte Attrib, so record 2 starts at offset 16. Entries are stored by the ids in
            ' the reply, and the data bytes are skipped when fData is False.
            For i = 0 To UBound(Paras)
                assortment = rcv_buf(Recv_no)
                No = rcv_buf(Recv_no + 1)
                Recv_no = Recv_no + 2
                If fData Then
                    GLB_user_data(assortment, No) = UTY_BtoL(rcv_buf(Recv_no + 3), rcv_buf(Recv_no + 2), rcv_buf(Recv_no + 1), rcv_buf(Recv_no))
                End If
                Recv_no = Recv_no + 4
                GLB_ParaMenu(assortment, No).min_data = UTY_BtoL(rcv_buf(Recv_no + 3), rcv_buf(Recv_no + 2), rcv_buf(Recv_no + 1), rcv_buf(Recv_no))
                Recv_no = Recv_no + 4
                GLB_ParaMenu(assortment, No).max_data = UTY_BtoL(rcv_buf(Recv_no + 3), rcv_buf(Recv_no + 2), rcv_buf(Recv_no + 1), rcv_buf(Recv_no))
                Recv_no = Recv_no + 4
                GLB_ParaMenu(assortment, No).Attrib = UTY_BtoS(rcv_buf(Recv_no + 1), rcv_buf(Recv_no))
                Recv_no = Recv_no + 2

                GLB_user_use(assortment, No) = Check_GLB_ParaMenu_NotUse(assortment, No)
            Next i
        End If

        MSDA_RecvUserPara2 = True
    End Function
End Module
End Namespace

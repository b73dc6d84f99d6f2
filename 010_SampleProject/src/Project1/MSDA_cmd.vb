' Sends commands to the device on the current axis and turns its replies into values and shared
' globals. Each function sets the shared request fields d_axis, d_cmd, d_mode, d_N and d_RN, fills
' send_buf, calls COM_DriverAccess and then reads rcv_buf. COM_DriverAccess returning -1 counts as
' success everywhere except the auto-tune pair. Because all requests share these globals, calls
' must not overlap, and each reply must be read before the next call. Write functions wrap the
' transfer in MSDA_Lock(True) and MSDA_Lock(False). Multi-byte values are built and split with
' UTY_BtoS, UTY_BtoL, UTY_StoB and UTY_LtoB, which are passed the higher-index byte first.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module MSDA_cmd
    Public Function MSDA_init() As Boolean
        ' A prompt is shown before each stage: the twelve-byte write with command 1 mode 5, then
        ' two EEPROM writes. Only the first transfer sets the return value.
        MsgBox(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_WriteModel").ToString)

        d_axis = Glb0.GLB_axis_no
        d_cmd = 1
        d_mode = 5
        d_N = 12
        d_RN = 1
        ' The ten ASCII characters and two zero bytes give exactly the twelve bytes that d_N
        ' announces.
        send_buf(0) = Asc("M")
        send_buf(1) = Asc("S")
        send_buf(2) = Asc("D")
        send_buf(3) = Asc("A")
        send_buf(4) = Asc("0")
        send_buf(5) = Asc("2")
        send_buf(6) = Asc("2")
        send_buf(7) = Asc("A")
        send_buf(8) = Asc("1")
        send_buf(9) = Asc("A")
        send_buf(10) = 0
        send_buf(11) = 0
        ' On success the first reply byte goes into the shared now_error, which MSDA_err_mon also
        ' updates.
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            now_error = rcv_buf(0)
            MSDA_init = True
        Else
            MSDA_init = False
        End If


        MsgBox(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_EEPWrite").ToString)
        Dim kind As Integer
        kind = 0   '機能control parameter ｺｰﾄﾞ
        ' A failed EEPROM write only shows a message and does not change the return value. Kind 0
        ' is written first, then kind 1 below.
        If MSD_eeprom(kind) = False Then
            MsgBox(GLB15.rm.GetString("CommunicationError"))
        End If



        MsgBox(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_SysWrite").ToString)
        kind = 1   'system control parameter
        If MSD_eeprom(kind) = False Then
            MsgBox(GLB15.rm.GetString("CommunicationError"))
        End If

        ' This last message is shown with no transfer after it.
        MsgBox(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_voltWrite").ToString)

    End Function
    ''' <summary>
    ''' Byte 0 is the stiffness level and byte 1 = 1 requests a start. Any nonzero COM_DriverAccess
    ''' result counts as success here. ErrByt is refreshed from COM_GetErr(0) even on failure, but
    ''' Stat only on success.
    ''' </summary>
    Public Function MSDA_AutoTuneStart(ByRef GouSei As Short, ByRef Stat As Short, ByRef ErrByt As Short) As Short
        MSDA_AutoTuneStart = 0

        d_axis = Glb0.GLB_axis_no
        d_cmd = &HA
        d_mode = 0
        d_N = 2  'パラメータバイト数
        d_RN = 2  '返信データ数
        ' Clamping keeps CByte from raising OverflowException. For example, 300 becomes 255, and
        ' because GouSei is ByRef the caller's variable changes too.
        If GouSei > &HFF Then
            GouSei = &HFF
        End If
        send_buf(0) = CByte(GouSei)  '剛性レベル
        send_buf(1) = 1   '開始
        Dim rslt As Short
        rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0)
        ErrByt = COM_GetErr(0)
        If rslt <> 0 Then
            Stat = rcv_buf(0)
            MSDA_AutoTuneStart = -1
        End If
    End Function

    ''' <summary>
    ''' The request is the same as the start request, except that byte 1 = 0 asks for status. GouSei
    ''' is not clamped here.
    ''' </summary>
    Public Function MSDA_AutoTuneStat(ByRef GouSei As Short, ByRef Stat As Short, ByRef ErrByt As Short) As Short
        MSDA_AutoTuneStat = 0

        d_axis = Glb0.GLB_axis_no
        d_cmd = &HA
        d_mode = 0
        d_N = 2  'パラメータバイト数
        d_RN = 2  '返信データ数
        send_buf(0) = CByte(GouSei)  '剛性レベル
        send_buf(1) = 0   '状態取得
        Dim rslt As Short
        rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0)
        ErrByt = COM_GetErr(0)
        If rslt <> 0 Then
            Stat = rcv_buf(0)
            MSDA_AutoTuneStat = -1
        End If
    End Function
    ''' <summary>
    ''' Command 9 mode 0 returns two bytes and only the first is passed back. er is left untouched
    ''' when the transfer fails.
    ''' </summary>
    Public Function MSDA_ErrMon(ByRef er As Short) As Short
        MSDA_ErrMon = 0
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 0
        d_N = 0
        d_RN = 2
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            er = rcv_buf(0)
            MSDA_ErrMon = -1
        End If
    End Function
    Public Function MSDA_err_mon() As Short
        ' Passing the shared now_error makes the current error code land in that global.
        MSDA_err_mon = MSDA_ErrMon(now_error)
    End Function
    ''' <summary>
    ''' The 23-byte reply holds the soft error in bytes 4–5 and the hard error in bytes 6–7. Both
    ''' globals keep their old values when the transfer fails.
    ''' </summary>
    Public Function MSDA_mkr_mon() As Short
        d_axis = Glb0.GLB_axis_no
        d_cmd = &HF
        d_mode = 0
        d_N = 0
        d_RN = &H17
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            GLB_SoftErr = UTY_BtoS(rcv_buf(5), rcv_buf(4))
            GLB_HardErr = UTY_BtoS(rcv_buf(7), rcv_buf(6))
            Return -1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Fifteen reply bytes are requested but only bytes 0 to 13 are copied into GLB_ErrHistry.
    ''' </summary>
    Public Function MSDA_hist() As Short
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 2
        d_N = 0
        d_RN = &HF
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            Dim i As Short
            For i = 0 To 13
                GLB_ErrHistry(i) = rcv_buf(i)
            Next i
            Return -1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Mode 5 fills the same GLB_ErrHistry array as MSDA_hist, so the array holds whichever history
    ''' was read last.
    ''' </summary>
    Public Function MSDA_SysHist() As Short
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 5
        d_N = 0
        d_RN = &HF
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            Dim i As Short
            For i = 0 To 13
                GLB_ErrHistry(i) = rcv_buf(i)
            Next i
            Return -1
        End If
        Return 0
    End Function
    Public Function MSDA_TimeHist() As Short

        MSDA_TimeHist = 0
        '電源投入時間
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 8
        d_N = 0
        d_RN = 31
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            Dim data As Byte
            Dim i As Short
            data = 0
            i = 0
            Do
                ' Each of the 15 entries comes from two bytes with the upper two bytes zero. For
                ' example, i = 14 uses rcv_buf(29) and rcv_buf(28), so byte 30 of the 31 is never
                ' read.
                GLB_TimeHistry(i) = define.UTY_BtoL(data, data, rcv_buf(i * 2 + 1), rcv_buf(i * 2))
                i = i + 1
            Loop Until i > 14
            MSDA_TimeHist = -1
        End If

    End Function

    Public Function MSDA_TimeNow(ByRef TimeNow As Integer) As Short
        MSDA_TimeNow = 0
        'こまごま
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 9
        d_N = 0
        d_RN = 7
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            ' Bytes 2 to 5 form the 32-bit value, with byte 5 passed first. Bytes 0, 1 and 6 are
            ' not used.
            TimeNow = define.UTY_BtoL(rcv_buf(5), rcv_buf(4), rcv_buf(3), rcv_buf(2))
            MSDA_TimeNow = -1
        End If

    End Function
    ''' <summary>
    ''' Mode 4 clears the alarm. The sixth argument is 0 here, where the reads pass -1. ErrByt is
    ''' set only on success and otherwise keeps the caller's value.
    ''' </summary>
    Public Function MSDA_AlmClr(Optional ByRef ErrByt As Short = 0) As Short
        MSDA_AlmClr = 0
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 4
        d_N = 0
        d_RN = 1
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H38) = -1 Then
            ErrByt = COM_GetErr(0)
            MSDA_AlmClr = -1
        End If
    End Function
    ''' <summary>
    ''' Same request as MSDA_AlmClr but with mode 3.
    ''' </summary>
    Public Function MSDA_AlmAllClr(Optional ByRef ErrByt As Short = 0) As Short
        MSDA_AlmAllClr = 0
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 3
        d_N = 0
        d_RN = 1
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H38) = -1 Then
            ErrByt = COM_GetErr(0)
            MSDA_AlmAllClr = -1
        End If
    End Function
    ''' <summary>
    ''' Same request as MSDA_AlmClr but with mode 6.
    ''' </summary>
    Public Function MSDA_SysAlmAllClr(Optional ByRef ErrByt As Short = 0) As Short
        MSDA_SysAlmAllClr = 0
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 6
        d_N = 0
        d_RN = 1
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H38) = -1 Then
            ErrByt = COM_GetErr(0)
            MSDA_SysAlmAllClr = -1
        End If
    End Function
    ''' <summary>
    ''' Uses the same command and mode as MSDA_ErrMon but asks for three bytes and returns the first
    ''' two as main and sub numbers. On failure the function falls through with False.
    ''' </summary>
    Public Function MSDA_GetNowAlarmData(ByRef MainNo As Integer, ByRef SubNo As Integer) As Boolean
        MSDA_GetNowAlarmData = False
        d_axis = Glb0.GLB_axis_no
        d_cmd = 9
        d_mode = 0
        d_N = 0
        d_RN = 3
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            MainNo = CInt(rcv_buf(0))
            SubNo = CInt(rcv_buf(1))
            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads one step by number. The reply holds eight position bytes, then byte 8 with packed
    ''' speed fields and byte 9 with block and mode fields. Returns True or False as Object.
    ''' </summary>
    Public Function MSDA_RecvOneStep(ByRef Step_Renamed As GlbPop.TypPopStep, ByRef Num As Short)
        MSDA_RecvOneStep = False
        d_axis = Glb0.GLB_axis_no
        d_cmd = 14
        d_mode = 0
        d_N = 2
        d_RN = 12
        send_buf(0) = CByte(Num)
        send_buf(1) = 0
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) <> -1 Then
            Exit Function
        End If
        Step_Renamed.Pos = I64_BufToDecimal(rcv_buf(0))
        ' Byte 8 holds Vel in bits 0–3, Dec in bits 4–5 and Acc in bits 6–7. For example, &HB7
        ' (183) gives Vel 7, Dec 11 And 3 = 3 and Acc 2.
        Step_Renamed.Vel = rcv_buf(8) And &HFS
        Step_Renamed.Dec = (rcv_buf(8) \ &H10S) And &H3S
        Step_Renamed.Acc = (rcv_buf(8) \ &H40S) And &H3S
        ' Byte 9 holds Blk in bit 7 and PosMod in bits 0–6. For example, &H85 (133) gives Blk 1
        ' and PosMod 5.
        Step_Renamed.Blk = (rcv_buf(9) \ &H80S) And &H1S
        Step_Renamed.PosMod = (rcv_buf(9) \ &H1S) And &H7FS
        Return True
    End Function
    ''' <summary>
    ''' The 13-byte request is the step number, a zero byte, eight position bytes at offsets 2–9,
    ''' the two packed bytes and a zero pad byte. It is sent while MSDA_Lock is held.
    ''' </summary>
    Public Function MSDA_SendOneStep(ByRef No As Short, ByRef Step_Renamed As GlbPop.TypPopStep)
        MSDA_SendOneStep = False
        If Not MSDA_Lock(True) Then
            MSDA_SendOneStep = False
            Exit Function
        End If
        d_axis = Glb0.GLB_axis_no
        d_cmd = 14
        d_mode = 1
        d_N = 13
        d_RN = 1
        send_buf(0) = CByte(No)
        send_buf(1) = 0
        Void = I64_DecimalToBuf(send_buf(2), Step_Renamed.Pos)
        ' This packing is the inverse of MSDA_RecvOneStep. Vel 7, Dec 3 and Acc 2 give 7 Or 48 Or
        ' 128 = &HB7. The masks stop an out-of-range field from spilling into its neighbours.
        send_buf(10) = CByte(((Step_Renamed.Vel And &HFS) Or ((Step_Renamed.Dec And &H3S) * &H10S) Or ((Step_Renamed.Acc And &H3S) * &H40S)))
        send_buf(11) = CByte((((Step_Renamed.Blk And &H1S) * &H80S) Or ((Step_Renamed.PosMod And &H7FS) * &H1S)))
        send_buf(12) = 0

        ' The lock is released on failure as well as on success.
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) <> -1 Then
            MSDA_SendOneStep = False
            Void = MSDA_Lock(False)
            Exit Function
        End If
        Void = MSDA_Lock(False)
        Return True
    End Function
    ''' <summary>
    ''' Mode 4 sends the item number and gets nine reply bytes, of which only bytes 0–1 form the
    ''' value.
    ''' </summary>
    Public Function MSDA_RecvOnePop16(ByRef Value As Integer, ByRef Num As Short) As Object
        MSDA_RecvOnePop16 = False
        d_axis = Glb0.GLB_axis_no
        d_cmd = 14
        d_mode = 4
        d_N = 1
        d_RN = 9
        send_buf(0) = CByte(Num)
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) <> -1 Then
            Exit Function
        End If
        Value = UTY_BtoS(rcv_buf(1), rcv_buf(0))
        Return True
    End Function
    ''' <summary>
    ''' Mode 5 sends the item number in byte 0 and the 16-bit value in bytes 1–2, written by
    ''' UTY_StoB in the reverse of the order MSDA_RecvOnePop16 reads it.
    ''' </summary>
    Public Function MSDA_SendOnePop16(ByRef No As Short, ByRef Value As Integer) As Object
        MSDA_SendOnePop16 = False
        If Not MSDA_Lock(True) Then
            MSDA_SendOnePop16 = False
            Exit Function
        End If
        d_axis = Glb0.GLB_axis_no
        d_cmd = 14
        d_mode = 5
        d_N = 3
        d_RN = 1
        send_buf(0) = CByte(No)
        Void = define.UTY_StoB(Value, send_buf(2), send_buf(1))
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) <> -1 Then
            MSDA_SendOnePop16 = False
            Void = MSDA_Lock(False)
            Exit Function
        End If
        Void = MSDA_Lock(False)
        Return True
    End Function
    ''' <summary>
    ''' Mode 8 returns fifteen bytes, of which only bytes 0–3 form the 32-bit value.
    ''' </summary>
    Public Function MSDA_RecvOnePop32(ByRef Value As Integer, ByRef Num As Short) As Object
        MSDA_RecvOnePop32 = False
        d_axis = Glb0.GLB_axis_no
        d_cmd = 14
        d_mode = 8
        d_N = 1
        d_RN = &HF
        send_buf(0) = CByte(Num)
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) <> -1 Then
            Exit Function
        End If
        Value = define.UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
        Return True
    End Function
    ''' <summary>
    ''' Mode 9 sends the item number plus four value bytes at offsets 1–4, five bytes in all.
    ''' </summary>
    Public Function MSDA_SendOnePop32(ByRef No As Short, ByRef Value As Integer) As Object
        MSDA_SendOnePop32 = False
        If Not MSDA_Lock(True) Then
            MSDA_SendOnePop32 = False
            Exit Function
        End If
        d_axis = Glb0.GLB_axis_no
        d_cmd = 14
        d_mode = 9
        d_N = 5
        d_RN = 1
        send_buf(0) = CByte(No)
        Void = define.UTY_LtoB(Value, send_buf(4), send_buf(3), send_buf(2), send_buf(1))
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) <> -1 Then
            MSDA_SendOnePop32 = False
            Void = MSDA_Lock(False)
            Exit Function
        End If
        Void = MSDA_Lock(False)
        Return True
    End Function
    ''' <summary>
    ''' Reads whole pages of eight steps from PageFrom to PageTo, updating the status text, progress
    ''' bar and log on each page. Returns -1 when every page arrives and 0 otherwise.
    ''' </summary>
    Public Function MSDA_RecvPopStep(ByRef PageFrom As Short, ByRef PageTo As Short, ByRef PopSteps() As GlbPop.TypPopStep, Optional ByRef StatMsg As String = "ステップパラメータ受信中ページ：") As Short
        MSDA_RecvPopStep = 0
        ' The default text is compared literally, so only callers that leave the default get the
        ' resource string.
        If StatMsg = "ステップパラメータ受信中ページ：" Then
            StatMsg = GLB15.rm.GetString("MSDA_CMD_MSDA_CMD_MSDA_RecvPopStep_StatMsg").ToString
        End If
        Dim page As Short
        Dim rslt As Short
        Dim pcnt As Short
        Dim idx As Short
        For page = PageFrom To PageTo
            Panaterm.UpdStat(StatMsg & CStr(page))
            Panaterm.UpdPbar(page - PageFrom + 1, PageTo - PageFrom + 1)

            d_axis = Glb0.GLB_axis_no
            d_cmd = 14
            d_mode = 2
            d_N = 1
            d_RN = 90
            send_buf(0) = CByte(page)
            ' Mode 2 returns 90 bytes per page. The result is logged before it is checked.
            rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H80)
            FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString & CStr(page) & GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & CStr(rslt), 1)
            ' A failed page skips the -1 assignment, so the function returns 0, and pages received
            ' earlier stay in the array.
            If rslt <> -1 Then
                GoTo RECVPOPSTEP_ERR
            End If

            ' Each step takes 11 bytes from index 1: eight position bytes, the speed byte, the
            ' block byte and one skipped byte, so 8 × 11 + 1 = 89 of the 90 bytes are used. Page 2
            ' fills entries 16 to 23, so PopSteps needs at least PageTo * 8 + 8 elements.
            idx = 1
            pcnt = 0
            Do
                PopSteps(page * 8 + pcnt).Pos = I64_BufToDecimal(rcv_buf(idx))
                idx = idx + 8

                PopSteps(page * 8 + pcnt).Vel = rcv_buf(idx) And &HFS
                PopSteps(page * 8 + pcnt).Dec = (rcv_buf(idx) \ &H10S) And &H3S
                PopSteps(page * 8 + pcnt).Acc = (rcv_buf(idx) \ &H40S) And &H3S
                idx = idx + 1
                PopSteps(page * 8 + pcnt).Blk = (rcv_buf(idx) \ &H80S) And &H1S
                PopSteps(page * 8 + pcnt).PosMod = (rcv_buf(idx) \ &H1S) And &H7FS
                idx = idx + 1
                idx = idx + 1

                pcnt = pcnt + 1
            Loop Until pcnt > 7
        Next page

        MSDA_RecvPopStep = -1
RECVPOPSTEP_ERR:
    End Function
    ''' <summary>
    ''' Reads pages of eight 16-bit parameters with mode 6. The 66-byte reply is handled the same
    ''' way as in MSDA_RecvPopStep, with the same return rules.
    ''' </summary>
    Public Function MSDA_RecvPop16(ByRef PageFrom As Short, ByRef PageTo As Short, ByRef Pop16s() As GlbPop.TypPopParam16, Optional ByRef StatMsg As String = "１６ビットポジショニングパラメータ受信中ページ：") As Short
        MSDA_RecvPop16 = 0
        If StatMsg = "１６ビットポジショニングパラメータ受信中ページ：" Then
            StatMsg = GLB15.rm.GetString("MSDA_CMD_MSDA_CMD_MSDA_RecvPop16_StatMsg").ToString
        End If
        Dim page As Short
        Dim rslt As Short
        Dim pcnt As Short
        Dim idx As Short
        For page = PageFrom To PageTo
            Panaterm.UpdStat(StatMsg & CStr(page))
            Panaterm.UpdPbar(page - PageFrom + 1, PageTo - PageFrom + 1)

            d_axis = Glb0.GLB_axis_no
            d_cmd = 14
            d_mode = 6
            d_N = 1
            d_RN = 66
            send_buf(0) = CByte(page)
            rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H80)
            FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString & CStr(page) & GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & CStr(rslt), 1)
            If rslt <> -1 Then
                GoTo RECVPOP16_ERR
            End If

            ' Each entry takes 8 bytes from index 1: value, lower, upper and attribute, two bytes
            ' each. That uses 8 × 8 + 1 = 65 of the 66 bytes.
            idx = 1
            pcnt = 0
            Do
                Pop16s(page * 8 + pcnt).Value = UTY_BtoS(rcv_buf(idx + 1), rcv_buf(idx))
                idx = idx + 2
                Pop16s(page * 8 + pcnt).Lower = UTY_BtoS(rcv_buf(idx + 1), rcv_buf(idx))
                idx = idx + 2
                Pop16s(page * 8 + pcnt).Upper = UTY_BtoS(rcv_buf(idx + 1), rcv_buf(idx))
                idx = idx + 2
                Pop16s(page * 8 + pcnt).Attrib = UTY_BtoS(rcv_buf(idx + 1), rcv_buf(idx))
                idx = idx + 2
                pcnt = pcnt + 1
            Loop Until pcnt > 7
        Next page

        MSDA_RecvPop16 = -1
RECVPOP16_ERR:
    End Function
    ''' <summary>
    ''' Sends a page byte followed by the eight Value fields, 17 bytes in all, matching d_N. Limits
    ''' and attributes are not sent. This function does not take the lock, but on failure it calls
    ''' MSDA_Lock(False) on the lock held by MSDA_SendPopParam16Ext. Each page is logged only after
    ''' it succeeds.
    ''' </summary>
    Private Function MSDA_SendPop16(ByRef PageFrom As Short, ByRef PageTo As Short, ByRef Pop16s() As GlbPop.TypPopParam16) As Short
        MSDA_SendPop16 = 0
        Dim i As Short
        Dim send As Short
        Dim page As Short
        Dim rslt As Short
        For page = PageFrom To PageTo
            Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPop16_SecdPage").ToString & CStr(page))
            Panaterm.UpdPbar(page - PageFrom + 1, PageTo - PageFrom + 1)

            send = 0
            send_buf(send) = CByte(page)
            send = send + 1
            ' For page 1, items 8 to 15 fill send_buf(1) to send_buf(16).
            For i = page * 8 + 0 To page * 8 + 7
                Void = define.UTY_StoB(Pop16s(i).Value, send_buf(send + 1), send_buf(send))
                send = send + 2
            Next i

            d_axis = Glb0.GLB_axis_no
            d_cmd = 14
            d_mode = 7
            d_N = 17
            d_RN = 2
            rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H80)
            If rslt <> -1 Then
                Void = MSDA_Lock(False)
                GoTo RECVPOP16_ERR
            End If
            FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString & CStr(page) & GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & CStr(rslt), 1)
        Next page

        MSDA_SendPop16 = -1
RECVPOP16_ERR:
    End Function
    ''' <summary>
    ''' Sends items NoFrom to NoTo in three phases: single items up to the next multiple of 8, then
    ''' whole pages, then the remaining single items. For NoFrom 5 and NoTo 20 it sends items 5–7,
    ''' then page 1 (items 8–15), then items 16–20.
    ''' </summary>
    Public Function MSDA_SendPopParam16Ext(ByRef NoFrom As Short, ByRef NoTo As Short, ByRef Pop16 As GlbPop.TypPopParam16()) As Short
        MSDA_SendPopParam16Ext = 0
        Dim i As Short
        i = NoFrom

        ' If the lock fails, the function returns 0 without calling MSDA_Lock(False).
        If Not MSDA_Lock(True) Then Exit Function

        '先頭３バイト
        Do
            ' Alignment is checked before the end test, so a start that is already a multiple of 8
            ' goes straight to the page loop.
            If i Mod 8 = 0 Then
                Exit Do
            ElseIf i > NoTo Then
                GoTo TXOK
            End If

            ' The Object True or False converts to -1 or 0 under Option Strict Off, so Not works
            ' as a failure test and the function returns -1 or 0.
            MSDA_SendPopParam16Ext = MSDA_SendOnePop16(i, Pop16(i).Value)
            If Not MSDA_SendPopParam16Ext Then
                GoTo TXOK
            End If

            i = i + 1
        Loop

        '８バイト毎
        Do
            ' A page is sent only while items i to i+7 all fall within NoTo.
            If (NoTo - i) < 7 Then
                Exit Do
            End If

            ' Here i is always a multiple of 8, so i \ 8 is the page that holds items i to i+7.
            MSDA_SendPopParam16Ext = MSDA_SendPop16(i \ 8, i \ 8, Pop16)
            If Not MSDA_SendPopParam16Ext Then
                GoTo TXOK
            End If

            i = i + 8
        Loop

        '残り
        Do
            If i > NoTo Then
                Exit Do
            End If
            MSDA_SendPopParam16Ext = MSDA_SendOnePop16(i, Pop16(i).Value)
            If Not MSDA_SendPopParam16Ext Then
                GoTo TXOK
            End If
            i = i + 1
        Loop
TXOK:
        ' Every path that got the lock ends here and releases it.
        Void = MSDA_Lock(False)
    End Function
End Module
End Namespace

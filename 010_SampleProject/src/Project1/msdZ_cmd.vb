' Builds the command frames for one drive axis, sends them over a shared request and reply
' channel, and unpacks the replies into program-wide state. The commands cover parameter reads and
' writes, no-payload write requests, status and alarm monitoring, version and motor-model queries,
' waveform measurement, and alarm and life records. Most functions load the shared fields d_axis,
' d_cmd, d_mode, d_N and d_RN, put any payload in send_buf, call COM_DriverAccess, and treat -1 as
' success before reading rcv_buf. Every call reuses the same buffers, so rcv_buf must be read
' before the next command is issued. The functions that take MSDA_Lock(True) go on only when it
' returns -1, and release it with MSDA_Lock(False).
Namespace Project1
Module msdZ_cmd


#Region "動作指令"

    ''' <summary>
    ''' Sends command 7, mode 2 with no payload and a 1-byte reply. Returns -1 on success, and 0 on
    ''' failure or when the lock is not obtained. Around the exchange the progress bar moves from 0
    ''' of 1 to 1 of 1.
    ''' </summary>
    Public Function MSDZ_eeprom() As Short
        MSDZ_eeprom = 0
        ' A lock result other than -1 returns 0 at once, before the status bar or progress bar is
        ' touched.
        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 2
        d_N = 0 : d_RN = 1


        Panaterm.UpdPbar(0, 1)
        Panaterm.UpdStatFix(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eeprom_InWrite").ToString)


        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then
            MSDZ_eeprom = -1
        Else
            MSDZ_eeprom = 0
        End If

        ' The lock is released whatever the exchange returned, and only after that is the
        ' completion status shown.
        Void = MSDA_Lock(False)

        Panaterm.UpdStat(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eeprom_CMPWrite").ToString)
        Panaterm.UpdPbar(1, 1)

    End Function

    ''' <summary>
    ''' Writes one parameter from GLB_user_data through command 7, mode 15, and returns True only
    ''' when the exchange returned -1. No packs a high index byte and a low index byte. For example,
    ''' No = 259 (&amp;H103) gives Hi_lit 1 and lo_lit 3, so GLB_user_data(1, 3) is sent.
    ''' </summary>
    Public Function MSDZ_eepromOne(ByRef No As Int16) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_eepromOne = False

        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 15
        d_N = 6 : d_RN = 1

        ' The division by 256 is floating point, but the masked value is always a multiple of 256,
        ' so the quotient is exact before CShort.
        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)

        Dim temp_data As Double

        ' The value is held as a Double and pinned into Int32 range so that CInt cannot overflow;
        ' for example, 3e9 is sent as Int32.MaxValue.
        temp_data = GLB_user_data(Hi_lit, lo_lit)

        If temp_data > CDbl(Int32.MaxValue) Then
            temp_data = CDbl(Int32.MaxValue)
        End If

        If temp_data < CDbl(Int32.MinValue) Then
            temp_data = CDbl(Int32.MinValue)
        End If

        ' Payload bytes 2 to 5 carry the 32-bit value, with send_buf(5) passed as the first byte
        ' argument. d_N = 6 counts these four bytes plus the two index bytes.
        Void = UTY_LtoB(CInt(temp_data), send_buf(5), send_buf(4), send_buf(3), send_buf(2))

        Dim ret As Int16
        '通信
        ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H7E)

        'エラー処理
        If COM_Err(1) = True Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, enumLogType.プロトコルエラー)
        End If
        Void = MSDA_Lock(False)

        If ret = -1 Then
            MSDZ_eepromOne = True
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Sends the same kind of no-payload request as MSDZ_eeprom, but with mode 5. Returns False
    ''' without sending when GLB_UserLevel is below 2 or the lock is not obtained.
    ''' </summary>
    Public Function MSDZ_eepromsys() As Boolean
        MSDZ_eepromsys = False

        If GLB_UserLevel < 2 Then Exit Function
        If MSDA_Lock(True) <> -1 Then Exit Function

        Panaterm.UpdPbar(0, 1)
        Panaterm.UpdStatFix(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eepromsys_InWrite").ToString)


        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 5
        d_N = 0 : d_RN = 1

        '通信
        MSDZ_eepromsys = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF)

        Void = MSDA_Lock(False)

        Panaterm.UpdStat(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eepromsys_CMPWrite").ToString)
        Panaterm.UpdPbar(1, 1)

    End Function

#End Region

#Region "モニター指令"

    ''' <summary>
    ''' Reads reply byte 0 of a command 9 exchange into now_error. Returns -1 on success and 0
    ''' otherwise; on failure now_error keeps its old value. Takes no lock.
    ''' </summary>
    Public Function MSDZ_err_mon() As Int16

        d_axis = GLB_axis_no
        d_cmd = 9 : d_mode = CMD_9_0_ALARM_MON
        d_N = 0 : d_RN = 2

        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            now_error = rcv_buf(0)
            MSDZ_err_mon = -1
        Else
            MSDZ_err_mon = 0
        End If

    End Function

    ''' <summary>
    ''' Fills GLB_ErrHistry(0 to 7) from the odd reply bytes 1, 3, ... 15; for example, entry 7
    ''' comes from rcv_buf(15). Returns -1 on success, 0 otherwise.
    ''' </summary>
    Public Function MSDZ_hist() As Int16
        Dim No As Int16

        d_axis = GLB_axis_no
        d_cmd = 9 : d_mode = CMD_9_2_HIST
        d_N = 0

        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, -1, 0, 0, &H38) = -1 Then
            For No = 0 To 7
                GLB_ErrHistry(No) = rcv_buf(No * 2 + 1)
            Next

            MSDZ_hist = -1
        Else
            MSDZ_hist = 0
        End If

    End Function

    ''' <summary>
    ''' Reads the input word and then the output word as two separate command 2 exchanges. The
    ''' second exchange runs only after the first succeeds, and -1 is returned only when both
    ''' succeed. Each word is built big-endian from reply bytes 0 and 1; for example, &amp;H12 and
    ''' &amp;H34 give 4660.
    ''' </summary>
    Public Function MSDZ_io_mon(ByRef InData As Integer, ByRef OutData As Integer) As Int16

        MSDZ_io_mon = 0

        d_axis = GLB_axis_no
        d_cmd = 2 : d_mode = CMD_2_7_IO_MON_IN
        d_N = 0 : d_RN = 5

        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, -1, 0, 0, 56) = -1 Then
            ' InData is written before the output read, so a 0 return can still come with InData
            ' updated.
            InData = rcv_buf(0) * 256 + rcv_buf(1)

            d_axis = GLB_axis_no
            d_cmd = 2 : d_mode = CMD_2_8_IO_MON_OT
            d_N = 0 : d_RN = 7

            '通信
            If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 56) = -1 Then
                OutData = rcv_buf(0) * 256 + rcv_buf(1)
                FrmLog.log("N:" & d_N & "  IN:" & InData & "  OUT:" & OutData & "  error:" & rcv_buf(2), enumLogType.プロトコルエラー)
                MSDZ_io_mon = -1
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads speed, torque and a 32-bit error value in one command 2 exchange with a 9-byte reply.
    ''' Here any nonzero result from COM_DriverAccess counts as success, not only -1.
    ''' </summary>
    Public Function MSDZ_MonSpd(ByRef Spd As Double, ByRef trq As Double, ByRef Err_Renamed As Double) As Short
        Dim ans As Int16

        MSDZ_MonSpd = 0

        d_axis = GLB_axis_no
        d_cmd = 2 : d_mode = CMD_2_9_MONITOR
        d_N = 0 : d_RN = 9

        '通信
        ans = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 56)
        If ans Then
            Spd = Ihx.ctoh(rcv_buf(0), rcv_buf(1))
            ' Torque is a signed 16-bit count from bytes 2 and 3, divided by GLB_TrqDev to allow
            ' fractions; a raw 1234 with GLB_TrqDev = 10 gives 123.4.
            trq = UTY_BtoS(rcv_buf(3), rcv_buf(2)) / CDbl(GLB_TrqDev)   '小数対応
            ' Reply bytes 4 to 7 form the 32-bit value, with byte 7 passed first.
            Err_Renamed = UTY_BtoL(rcv_buf(7), rcv_buf(6), rcv_buf(5), rcv_buf(4))
            MSDZ_MonSpd = -1
        End If
    End Function

    ''' <summary>
    ''' Stores one monitor reading in the shared speed_mon, trq_mon and err_mon fields and passes on
    ''' the return code.
    ''' </summary>
    Public Function MSDZ_mon() As Int16
        MSDZ_mon = MSDZ_MonSpd(speed_mon, trq_mon, err_mon)
    End Function

#End Region

#Region "Verの取得"

    ''' <summary>
    ''' Queries one processor version with command CMD_0 and the given mode. Returns 1 when Ver was
    ''' filled, otherwise 0. Ver.Active is cleared before the exchange, so a failed read leaves it
    ''' False.
    ''' </summary>
    Private Function GetVer(ByRef Ver As VerType, ByRef mode As Int16) As Int16
        'Ver:Verを返す mode:1=MAIN 2=SUB1 3=SUB2
        Dim VerH, VerL, ans As Int16
        GetVer = 0
        d_axis = GLB_axis_no
        d_cmd = CMD_0 : d_mode = mode 'HEX
        d_N = 0 : d_RN = 3
        Ver.Active = False

        '通信
        ans = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38)

        ' The reply bytes are copied before ans is checked, but they are used only when ans is -1.
        VerH = rcv_buf(0)
        VerL = rcv_buf(1)
        ' VerH is accepted from 0 to &H9F (159). The major number is its high nibble, and the
        ' minor number reads VerL as two decimal digits. For example, VerH &H25 and VerL &H37 give
        ' major 2, minor 37.
        If ans = -1 And 0 <= VerH And VerH <= 9 * 16 + 15 Then
            Ver.Active = True
            Ver.major = CShort(VerH \ 16)
            Ver.minor = CShort((VerL \ 16) * 10 + (VerL And &HF&))
            Ver.revision = 0
            GetVer = 1
        End If

    End Function

    ''' <summary>
    ''' Sends the status-query form when GLB_ComEnable is anything other than UseRs232C, and the
    ''' minimal echo form otherwise. Returns no value of its own.
    ''' </summary>
    Public Function SendComHeartBeat() As Short

        If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then
            Call SendComHeartBeat_Connection()
        Else
            Call SendComHeartBeat_RS232()
        End If
    End Function

    ''' <summary>
    ''' Sends the smallest exchange (command 0, mode 0, 1-byte reply) and calls CommunicationFail
    ''' when the result is 0.
    ''' </summary>
    Public Function SendComHeartBeat_RS232() As Short
        Dim ans As Int16

        d_axis = GLB_axis_no
        d_cmd = 0 : d_mode = 0
        d_N = 0 : d_RN = 1
        ans = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H80)
        'ここでエラーがあった場合は、COM_Errがタイムアウトエラーになる
        If ans = 0 Then
            CommunicationFail()
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Polls command 9 with a 4-byte reply. On any nonzero result it shows the connected icon and
    ''' updates lblComStatus: a main alarm number in byte 1 wins over a warning number in byte 2,
    ''' and with neither the OK text is shown. A zero result calls CommunicationFail.
    ''' </summary>
    Public Function SendComHeartBeat_Connection() As Short
        Dim ans As Int16
        Dim ws1 As String = ""
        Dim ws2 As String = ""

        d_axis = GLB_axis_no
        d_cmd = 9 : d_mode = CMD_9_13_SEL_STATUS
        d_N = 0 : d_RN = 4

        ans = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H80)

        If ans Then
            Dim errorNo As Integer
            Dim errorSubNo As Integer
            errorNo = rcv_buf(1)
            errorSubNo = rcv_buf(2)
            Panaterm.PicComConnect.Visible = True
            Panaterm.PicComDisconnect.Visible = False
            Panaterm.PicComWaiting.Visible = False
            '通信が確立してるときはアラームステータスに対しコメントを出力する。
            If errorNo > 0 Then
                ' The label is cleared first so that an unmatched number falls through to the
                ' generic resource text, with the number appended in brackets.
                Panaterm.lblComStatus.Text = ""
                If Not GLB_ErrorExplanationMain Is Nothing Then
                    If GetErrData("main", errorNo, 0, ws1, ws2) Then
                        Panaterm.lblComStatus.Text = ws1
                    End If
                End If
                If Panaterm.lblComStatus.Text = "" Then
                    Panaterm.lblComStatus.Text = rm.GetString("SendComHeartBeat_Connection_NotDefinedError").ToString() & "(" & errorNo & ")"
                End If
            ElseIf errorSubNo > 0 Then
                Panaterm.lblComStatus.Text = ""

                '警告ならニイを検索
                If Not GLB_WarningExplanation Is Nothing Then
                    ' Linear search in which the first entry whose No matches sets the label.
                    For i As Int16 = 0 To CShort(GLB_WarningExplanation.Length - 1)
                        If GLB_WarningExplanation(i).No = errorSubNo Then
                            Panaterm.lblComStatus.Text = GLB_WarningExplanation(i).Name
                            Exit For
                        End If
                    Next i
                End If
                If Panaterm.lblComStatus.Text = "" Then
                    Panaterm.lblComStatus.Text = rm.GetString("SendComHeartBeat_Connection_NotDefinedKeikoku").ToString() & "(" & errorSubNo & ")"
                End If
            Else
                Panaterm.lblComStatus.Text = rm.GetString("Welvarex_lblComStatus_OK").ToString()
            End If

            ' Bit 0 of byte 0 selects the monitor command mode: byte 0 = 3 has the bit set and
            ' gives Output, while 2 gives Monitor.
            If (rcv_buf(0) And 1) <> 0 Then
                GLB_MonitorCmdMode = MonitorCmdMode.Output
            Else
                GLB_MonitorCmdMode = MonitorCmdMode.Monitor
            End If
        Else
            CommunicationFail()
        End If

    End Function

    ''' <summary>
    ''' Looks up an alarm name in the loaded explanation tables. "main" matches on No alone and
    ''' returns that entry's number as ErrCode. "sub" matches No and SubNo, and builds ErrCode from
    ''' the newest GLB_ErrInfo entry; for example, AlmMain(0) = 12 and AlmSub(0) = 3 give "12.3".
    ''' Any other Mode, or no match, returns False and leaves ErrName and ErrCode untouched.
    ''' </summary>
    Public Function GetErrData(ByVal Mode As String, ByVal No As Integer, ByVal SubNo As Integer, ByRef ErrName As String, ByRef ErrCode As String) As Boolean
        Dim i As Integer
        GetErrData = False

        Select Case Mode
            Case "sub"
                For i = 0 To GLB_ErrorExplanationSub.Length - 1
                    If GLB_ErrorExplanationSub(i).No = No And GLB_ErrorExplanationSub(i).SubNo = SubNo Then
                        ErrName = GLB_ErrorExplanationSub(i).Name
                        ErrCode = GLB_ErrInfo.AlmMain(0).ToString() & "." & GLB_ErrInfo.AlmSub(0).ToString()
                        Return True
                    End If
                Next i
            Case "main"
                For i = 0 To GLB_ErrorExplanationMain.Length - 1
                    If GLB_ErrorExplanationMain(i).No = No Then
                        ErrName = GLB_ErrorExplanationMain(i).Name
                        ErrCode = GLB_ErrorExplanationMain(i).No.ToString()
                        Return True
                    End If
                Next i
        End Select

    End Function

    ''' <summary>
    ''' Reads up to three processor versions and then the motor model. CpuVer needs at least three
    ''' elements, and all three are reset first. True needs the motor model read to succeed and at
    ''' least one version read to return 1.
    ''' </summary>
    Public Function MSDZ_ver(ByRef CpuVer() As VerType) As Boolean
        Dim ans As Int16
        Dim Ver As Int16

        MSDZ_ver = False
        For ans = 0 To 2
            CpuVer(ans).Initialize()
        Next

        ans = 0
        Ver = GetVer(CpuVer(0), 1)
        ' A version read of 0 ends the sequence only when COM_Err(&H80) is False. When
        ' COM_Err(&H80) is True, the sequence goes on to the next read.
        If Not (Ver = 0 And COM_Err(&H80) = False) Then
            ans = ans + Ver
            Ver = GetVer(CpuVer(1), 2)
            If Not (Ver = 0 And COM_Err(&H80) = False) Then
                ans = ans + Ver
                ' For model 26 only two versions are read, and CpuVer(2) keeps its initialised
                ' value.
                If GLB_Model <> 26 Then
                    Ver = GetVer(CpuVer(2), 3)
                    If Ver = 0 And COM_Err(&H80) = False Then Exit Function
                    ans = ans + Ver
                End If
                If GetMotModel(GLB_MotModel) = True Then
                    If ans Then MSDZ_ver = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads command 0, mode 6 with a 13-byte reply. Reply bytes 0 to 11 are decoded as text and
    ''' passed through UTY_AstToNul into MotModel.Model, and Active is set only on success.
    ''' </summary>
    Private Function GetMotModel(ByRef MotModel As MotType) As Boolean
        GetMotModel = False

        d_axis = GLB_axis_no
        d_cmd = 0 : d_mode = 6
        d_N = 0 : d_RN = 13
        MotModel.Active = False

        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H80) = -1 Then
            MotModel.Active = True
            MotModel.Model = UTY_AstToNul(UTY_BufToStr(rcv_buf, 0, 12))
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends command 10, CMD_10_0_AUTO, with No as its one payload byte; values above 255 are sent
    ''' as 255. It goes through PTM_SndCmd2 rather than COM_DriverAccess, and maps a 0 from that
    ''' call to 0 and any other result to -1.
    ''' </summary>
    Public Function MSDZ_auto(ByRef No As Object) As Int16
        MSDZ_auto = 0

        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 10 : d_mode = CMD_10_0_AUTO
        d_N = 1

        If No > 255 Then
            No = 255
        End If

        send_buf(0) = CByte(No)

        If PTM_SndCmd2(PTM, d_axis, d_cmd, d_mode, send_buf(0), d_N) = 0 Then
            Void = MSDA_Lock(False)
            MSDZ_auto = 0
        Else
            MSDZ_auto = -1
        End If

    End Function

    ''' <summary>
    ''' Sends a 4-byte payload: a packed byte, a 16-bit level and a sample byte. The packed byte is
    ''' position × 16 + slope × 8 + item × 2 + mode, so position 1, slope 1, item 1, mode 0 gives
    ''' 26.
    ''' </summary>
    Public Function MSDZ_triger(ByRef MC As MesCond) As Int16
        'タイミング
        Dim Level As Int32

        d_axis = GLB_axis_no
        d_cmd = 10 : d_mode = CMD_10_2_TRIG
        d_N = 4 : d_RN = 1

        send_buf(0) = CByte(MC.triger_position * 16 + MC.triger_slope_A * 8 + MC.mes_item * 2 + MC.triger_mode)

        ' For item 1 the level is multiplied by 5 before sending, so 20 becomes 100. The result
        ' must fit in Int16 for CShort.
        If MC.mes_item = 1 Then '電流
            Level = MC.triger_level_A * 5   'パイ換算
        Else
            Level = MC.triger_level_A
        End If
        Void = UTY_StoB(CShort(Level), send_buf(2), send_buf(1))

        ' The sample time is halved, and CByte rounds halves to even, so 10 sends 5 and 5 sends 2.
        send_buf(3) = CByte(MC.sample_time / 2)

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H38) = -1 Then
            MSDZ_triger = -1
        Else
            MSDZ_triger = 0
        End If

    End Function

    ''' <summary>
    ''' Fetches a measurement block with a hand-built frame and byte handshake instead of
    ''' COM_DriverAccess. Returns 0 if PTM_SndEnq does not give 1 or if a 4-byte reply arrived, 1
    ''' for a long block, and -1 if either expected handshake byte is wrong.
    ''' </summary>
    Public Function MSDZ_measure() As Int16
        Dim i As Int16

        If PTM_SndEnq(PTM) <> 1 Then
            MSDZ_measure = 0
            Exit Function
        End If

        ' The 5-byte request is 1, the axis number, 58, 0, and then the PTM_CalSum checksum.
        send_buf(0) = 1
        send_buf(1) = CByte(GLB_axis_no)
        send_buf(2) = 58
        send_buf(3) = 0
        send_buf(4) = PTM_CalSum(send_buf(0))
        PTM_PutBlk(PTM, send_buf(0), 5)

        ' The channel must answer with byte 6 and then byte 5; byte 4 is then sent to ask for the
        ' data.
        If PTM_GetChr(PTM) <> 6 Then
            MSDZ_measure = -1
            Exit Function
        End If

        If PTM_GetChr(PTM) <> 5 Then
            MSDZ_measure = -1
            Exit Function
        End If

        PTM_PutChr(PTM, 4)

        ' The first data byte, kept in rcv_buf(0), sets the length: &HFC, &HFD, &HFE and &HFF
        ' select 4004, 3004, 2004 and 1004 bytes, and any other value selects 4. The bytes are
        ' read into rcv_buf(1) onward, so rcv_buf must hold 4005 bytes.
        d_N = PTM_GetChr(PTM) : rcv_buf(0) = CByte(d_N)

        If d_N = &HFC Then
            d_N = 4004
        ElseIf d_N = &HFD Then
            d_N = 3004
        ElseIf d_N = &HFE Then
            d_N = 2004
        ElseIf d_N = &HFF Then
            d_N = 1004
        Else
            d_N = 4
        End If

        For i = 1 To d_N
            rcv_buf(i) = CByte(PTM_GetChr(PTM))
        Next

        ' Byte 6 is sent after the last data byte.
        PTM_PutChr(PTM, 6)

        If (d_N = 4) Then
            MSDZ_measure = 0
        Else
            MSDZ_measure = 1
        End If
    End Function

    ''' <summary>
    ''' Sends command 10, CMD_10_3_TRANS_GRAPH, with one request byte chosen from the measured item.
    ''' On success it logs the byte count and returns -1; otherwise it returns 0.
    ''' </summary>
    Public Function MSDZ_trans_graph(ByRef MC As MesCond) As Short
        '　アクシスナンバー/
        '　コマンド/モード/サブモードを指定することによって
        '　一定のコマンド・レスポンスを実行する

        Panaterm.UpdPbar(0, 1)
        Panaterm.UpdStatFix(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Receiv").ToString)

        d_axis = GLB_axis_no
        d_cmd = 10 : d_mode = CMD_10_3_TRANS_GRAPH
        d_N = 1 : d_RN = 1

        '(0〜16,11は内部エラー)
        Select Case MC.mes_item
            Case 2   '電流　パルス/256
                send_buf(0) = 12 '0/4
            Case 0   '指令　パルス
                send_buf(0) = 10 '2/4
            Case 1 '速度　pulse/4096ms
                send_buf(0) = 9 '1/4
        End Select

        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H38) = -1 Then
            FrmLog.log(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Data").ToString & d_N & rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Byte").ToString, enumLogType.プロトコルエラー)
            MSDZ_trans_graph = -1
        Else
            MSDZ_trans_graph = 0
        End If

        Panaterm.UpdStat(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Receiv").ToString)
        Panaterm.UpdPbar(1, 1)

    End Function

    ''' <summary>
    ''' Runs the 1-byte command 0, mode 0 exchange and returns the raw COM_DriverAccess result.
    ''' </summary>
    Public Function MSDZ_check_rs232c() As Int16
        '通信
        d_axis = GLB_axis_no
        d_cmd = CMD_0 : d_mode = 0
        d_N = 0 : d_RN = 1

        '通信
        MSDZ_check_rs232c = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38)

    End Function

    ''' <summary>
    ''' Runs the same exchange as MSDZ_check_rs232c, but through t_COM_DriverAccess.
    ''' </summary>
    Public Function MSDZ_check_rs232cForSelretia() As Int16
        '通信
        d_axis = GLB_axis_no
        d_cmd = CMD_0 : d_mode = 0
        d_N = 0 : d_RN = 1

        '通信
        MSDZ_check_rs232cForSelretia = t_COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38)

    End Function

    ''' <summary>
    ''' Writes parameters 3, 4, 6, 32 and 33 in that order, each through MSDZ_SendOnePara with its
    ''' own lock. The first failure stops the chain and returns 0; -1 needs all five to succeed.
    ''' </summary>
    Public Function MSDZ_para() As Int16
        Dim No As Int32

        'パラメータ変更

        MSDZ_para = 0
        No = 3
        If MSDZ_SendOnePara(No) = True Then
            No = 4
            If MSDZ_SendOnePara(No) = True Then
                No = 6
                If MSDZ_SendOnePara(No) = True Then
                    No = 32
                    If MSDZ_SendOnePara(No) = True Then
                        No = 33
                        If MSDZ_SendOnePara(No) = True Then
                            MSDZ_para = -1
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes GLB_user_data(Hi, lo) with command 7, mode 1. The frame layout, clamping and
    ''' COM_Err(1) reporting are the same as in MSDZ_eepromOne.
    ''' </summary>
    Public Function MSDZ_SendOnePara(ByRef No As Int32) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_SendOnePara = False

        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 1
        d_N = 6 : d_RN = 1

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)

        Dim temp_data As Double

        temp_data = GLB_user_data(Hi_lit, lo_lit)

        If temp_data > CDbl(Int32.MaxValue) Then
            temp_data = CDbl(Int32.MaxValue)
        End If

        If temp_data < CDbl(Int32.MinValue) Then
            temp_data = CDbl(Int32.MinValue)
        End If

        Void = UTY_LtoB(CInt(temp_data), send_buf(5), send_buf(4), send_buf(3), send_buf(2))

        Dim ret As Int16
        '通信
        ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H7E)

        'エラー処理
        If COM_Err(1) = True Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, enumLogType.プロトコルエラー)
        End If
        Void = MSDA_Lock(False)

        If ret = -1 Then
            MSDZ_SendOnePara = True
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Same write as MSDZ_SendOnePara, but with mode 4.
    ''' </summary>
    Public Function MSDZ_SendOneSysPara(ByRef No As Int32) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_SendOneSysPara = False

        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 4
        d_N = 6 : d_RN = 1

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)

        Dim temp_data As Double

        temp_data = GLB_user_data(Hi_lit, lo_lit)

        If temp_data > CDbl(Int32.MaxValue) Then
            temp_data = CDbl(Int32.MaxValue)
        End If

        If temp_data < CDbl(Int32.MinValue) Then
            temp_data = CDbl(Int32.MinValue)
        End If

        Void = UTY_LtoB(CInt(temp_data), send_buf(5), send_buf(4), send_buf(3), send_buf(2))

        Dim ret As Int16
        '通信
        ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H7E)

        'エラー処理
        If COM_Err(1) = True Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, enumLogType.プロトコルエラー)
        End If
        Void = MSDA_Lock(False)

        If ret = -1 Then
            MSDZ_SendOneSysPara = True
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Reads one parameter with command 7, mode 0: it sends the two index bytes and expects 5 reply
    ''' bytes. The 32-bit value from bytes 0 to 3 goes into GLB_user_data(Hi, lo), so No = 259
    ''' updates GLB_user_data(1, 3). On failure GLB_user_data is left as it was.
    ''' </summary>
    Public Function MSDZ_RecvOnePara(ByRef No As Int32) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_RecvOnePara = False

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 0
        d_N = 2 : d_RN = 5

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)
        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then
            GLB_user_data(Hi_lit, lo_lit) = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
            MSDZ_RecvOnePara = True
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Same read as MSDZ_RecvOnePara, but with mode 3.
    ''' </summary>
    Public Function MSDZ_RecvOneSysPara(ByRef No As Int32) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_RecvOneSysPara = False

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 3
        d_N = 2 : d_RN = 5

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)
        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then
            GLB_user_data(Hi_lit, lo_lit) = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
            MSDZ_RecvOneSysPara = True
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Same read as MSDZ_RecvOnePara, but with mode 12.
    ''' </summary>
    Public Function MSDZ_RecvOneDefPara(ByRef No As Int32) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_RecvOneDefPara = False

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 12
        d_N = 2 : d_RN = 5

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)
        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then
            GLB_user_data(Hi_lit, lo_lit) = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
            MSDZ_RecvOneDefPara = True
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Sends command 15, mode 2 with &amp;HFFFF in place of an entry number. V is evaluated as a
    ''' Boolean and sent as 1 or 0.
    ''' </summary>
    Public Function MSDZ_SendAllFrontProtect(ByRef V As Object) As Boolean
        MSDZ_SendAllFrontProtect = False
        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 15 : d_mode = 2
        d_N = 3 : d_RN = 1

        send_buf(0) = &HFF ' NO 2byte
        send_buf(1) = &HFF
        send_buf(2) = IIf(V, 1, 0)

        Dim ret As Int16
        '通信
        ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF)

        Void = MSDA_Lock(False)

        If ret = -1 Then
            MSDZ_SendAllFrontProtect = True
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Same frame as MSDZ_SendAllFrontProtect, but the entry No is split into high and low bytes.
    ''' </summary>
    Public Function MSDZ_SendOneFrontProtect(ByRef No As Int32, ByRef V As Object) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        MSDZ_SendOneFrontProtect = False

        If MSDA_Lock(True) <> -1 Then Exit Function

        d_axis = GLB_axis_no
        d_cmd = 15 : d_mode = 2
        d_N = 3 : d_RN = 1

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)
        send_buf(2) = IIf(V, 1, 0)

        Dim ret As Int16
        '通信
        ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF)

        Void = MSDA_Lock(False)

        If ret = -1 Then
            MSDZ_SendOneFrontProtect = True
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Reads command 7, mode 7. The 16-byte request is the entry number followed by seven
    ''' &amp;HFFFF pairs. From the 129-byte reply, only the 16-bit value after the 2-byte number and
    ''' three 4-byte fields (offsets 14 and 15) is stored in GLB_ParaMenu(Hi, lo).Attrib.
    ''' </summary>
    Public Function MSDZ_RecvOneFrontProtect(ByRef No As Int32) As Boolean
        'リトルを指定してくる
        Dim lo_lit, Hi_lit As Int16
        Dim i As Int16
        Dim offset As Integer

        MSDZ_RecvOneFrontProtect = False

        d_axis = GLB_axis_no
        d_cmd = 7 : d_mode = 7
        d_N = 16 : d_RN = 129

        Hi_lit = CShort((No And &HFF00&) / 256)
        lo_lit = CShort(No And &HFF&)

        send_buf(0) = CByte(Hi_lit)
        send_buf(1) = CByte(lo_lit)

        For i = 1 To 7
            send_buf(2 * i) = &HFF
            send_buf(2 * i + 1) = &HFF
        Next

        '通信
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then
            offset = 0

            offset = offset + 2 'NO(2Byte)

            '安全関連 属性値
            offset = offset + 4
            offset = offset + 4
            offset = offset + 4
            GLB_ParaMenu(Hi_lit, lo_lit).Attrib = UTY_BtoS(rcv_buf(offset + 1), rcv_buf(offset))
            offset = offset + 2

            MSDZ_RecvOneFrontProtect = True
        End If
        Exit Function

    End Function

#End Region

#Region "測定器指令"

    ''' <summary>
    ''' Sends the Mode byte with targets 0, 1 and 2 in turn (command 1, mode 11). It stops and
    ''' releases the lock at the first failed exchange. Only after all three succeed is ErrByt set
    ''' from COM_GetErr(0) and True returned.
    ''' </summary>
    Public Function MSDZ_Reboot(ByRef Mode As Int16, ByRef ErrByt As Int16) As Boolean
        Dim c As Int16
        MSDZ_Reboot = False

        If MSDA_Lock(True) <> -1 Then Exit Function

        For c = 0 To 2
            d_axis = GLB_axis_no
            d_cmd = 1 : d_mode = 11
            d_N = 2 : d_RN = 2

            send_buf(0) = CByte(c) 'NO
            send_buf(1) = CByte(Mode) 'Reboot

            '通信
            If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &HFF) <> -1 Then Void = MSDA_Lock(False) : Exit Function
        Next

        '応答チェック
        ErrByt = COM_GetErr(0) '本来のエラーを保持してから

        MSDZ_Reboot = True
        Void = MSDA_Lock(False)

    End Function

    ''' <summary>
    ''' Fills GLB_ErrInfo from a 124-byte reply when the exchange gives a nonzero result and
    ''' COM_ErrExcept(&amp;HA0) is False. Bytes 0 to 5 hold the current main, sub and 32-bit time;
    ''' bytes 6 to 21 hold 16 alarm bytes; byte 22 the warning number; bytes 23 to 38 16 warning
    ''' bytes; and bytes 39 to 122 fourteen history entries of 6 bytes each.
    ''' </summary>
    Public Function MSDZ_RecvAlmInfo(ByRef Mode As Int16) As Boolean

        MSDZ_RecvAlmInfo = False

        d_axis = GLB_axis_no
        d_cmd = CMD_9 : d_mode = CMD_9_14_RECV_ALMINFO
        d_N = 1 : d_RN = 124

        send_buf(0) = CByte(Mode)

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) Then
            COM_GetErr(0)
            If COM_ErrExcept(&HA0) = False Then
                Dim cls As Int32 = 0

                GLB_ErrInfo.AlmMain(0) = rcv_buf(cls)
                GLB_ErrInfo.AlmSub(0) = rcv_buf(cls + 1)
                GLB_ErrInfo.AlmTime(0) = UTY_BtoL(rcv_buf(cls + 5), rcv_buf(cls + 4), rcv_buf(cls + 3), rcv_buf(cls + 2))
                cls = 6
                For i = 0 To 15
                    GLB_ErrInfo.AlmBit(i) = rcv_buf(cls + i)
                Next

                ' This form carries only 16 alarm bytes, so AlmBit 16 to 31 are zeroed to clear
                ' values left by a wider read.
                For i = 16 To 31
                    GLB_ErrInfo.AlmBit(i) = 0
                Next

                cls = cls + 16

                GLB_ErrInfo.WrnNo = rcv_buf(cls)
                cls = cls + 1
                For i = 0 To 15
                    GLB_ErrInfo.WrnBit(i) = rcv_buf(cls + i)
                Next

                cls = cls + 16

                ' History fills indexes 1 to 14, so index 0 stays the current entry; history entry
                ' i starts at byte 39 + 6i.
                For i = 0 To 13
                    GLB_ErrInfo.AlmMain(i + 1) = rcv_buf(cls)
                    GLB_ErrInfo.AlmSub(i + 1) = rcv_buf(cls + 1)
                    GLB_ErrInfo.AlmTime(i + 1) = UTY_BtoL(rcv_buf(cls + 5), rcv_buf(cls + 4), rcv_buf(cls + 3), rcv_buf(cls + 2))
                    cls = cls + 6
                Next

                MSDZ_RecvAlmInfo = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Same record as MSDZ_RecvAlmInfo in a 140-byte form with 32 alarm bytes (6 to 37). The
    ''' warning number is at 38, warning bytes at 39 to 54, and history from 55. When
    ''' COM_Err(&amp;HFF) is True, fErr is set instead of filling GLB_ErrInfo. False with fErr False
    ''' means the exchange itself gave 0.
    ''' </summary>
    Public Function MSDZ_RecvAlmInfoExt(ByRef Mode As Int16, ByRef fErr As Boolean) As Boolean

        MSDZ_RecvAlmInfoExt = False
        fErr = False
        d_axis = GLB_axis_no
        d_cmd = CMD_9 : d_mode = CMD_9_10_ALLMOND_ASSESS_INFO
        d_N = 1 : d_RN = 140

        send_buf(0) = CByte(Mode)

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) Then
            COM_GetErr(0)
            If COM_Err(&HFF) Then
                fErr = True
            Else
                Dim cls As Int32 = 0

                GLB_ErrInfo.AlmMain(0) = rcv_buf(cls)
                GLB_ErrInfo.AlmSub(0) = rcv_buf(cls + 1)
                GLB_ErrInfo.AlmTime(0) = UTY_BtoL(rcv_buf(cls + 5), rcv_buf(cls + 4), rcv_buf(cls + 3), rcv_buf(cls + 2))
                cls = 6
                For i = 0 To 31
                    GLB_ErrInfo.AlmBit(i) = rcv_buf(cls + i)
                Next


                cls = cls + 32

                GLB_ErrInfo.WrnNo = rcv_buf(cls)
                cls = cls + 1
                For i = 0 To 15
                    GLB_ErrInfo.WrnBit(i) = rcv_buf(cls + i)
                Next

                cls = cls + 16
                For i = 0 To 13
                    GLB_ErrInfo.AlmMain(i + 1) = rcv_buf(cls)
                    GLB_ErrInfo.AlmSub(i + 1) = rcv_buf(cls + 1)
                    GLB_ErrInfo.AlmTime(i + 1) = UTY_BtoL(rcv_buf(cls + 5), rcv_buf(cls + 4), rcv_buf(cls + 3), rcv_buf(cls + 2))
                    cls = cls + 6
                Next

                MSDZ_RecvAlmInfoExt = True

            End If
        End If

    End Function

    ''' <summary>
    ''' Reads command 9, mode &amp;HF for Mode and No, and decodes the reply by walking
    ''' GLB_ErrorAdditionalInformation in order. Starting at reply byte 1, each entry's Size (1, 2
    ''' or 4) sets how many bytes it takes, and the raw value is multiplied by Scale. An entry with
    ''' any other Size takes no bytes.
    ''' </summary>
    Public Function MSDZ_RecvErrInfo(ByRef Mode As Int16, ByRef No As Int16) As Boolean
        Dim i As Integer
        Dim cls As Integer = 0
        Dim cls2 As Integer = 1

        MSDZ_RecvErrInfo = False

        d_axis = GLB_axis_no
        d_cmd = 9 : d_mode = &HF
        d_N = 2 : d_RN = 82

        send_buf(0) = CByte(Mode)
        send_buf(1) = CByte(No)

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then

            For i = 0 To GLB_ErrorAdditionalInformation.Length - 1
                Select Case GLB_ErrorAdditionalInformation(i).Size
                    Case 1
                        ' When the ALM frame type is set, entries with Unit "V" and Scale exactly
                        ' 1.0 are also multiplied by GLB_MatchFrame.scale and rounded away from
                        ' zero. For example, raw 141 with a frame scale of 1.5 gives 211.5, which
                        ' is stored as 212.
                        If GLB_MatchFrameType.ALM = True AndAlso GLB_ErrorAdditionalInformation(i).Unit = "V" AndAlso GLB_ErrorAdditionalInformation(i).Scale = 1.0 Then
                            'Alarm時だけ、法規対応時Scale分を掛け算する
                            GLB_ErrorAdditionalInformation(i).Value = Math.Round(rcv_buf(cls2) * GLB_ErrorAdditionalInformation(i).Scale * GLB_MatchFrame.scale, MidpointRounding.AwayFromZero)
                        Else
                            GLB_ErrorAdditionalInformation(i).Value = rcv_buf(cls2) * GLB_ErrorAdditionalInformation(i).Scale
                        End If
                        cls2 = cls2 + 1
                    Case 2
                        If GLB_MatchFrameType.ALM = True AndAlso GLB_ErrorAdditionalInformation(i).Unit = "V" AndAlso GLB_ErrorAdditionalInformation(i).Scale = 1.0 Then
                            'Alarm時だけ、法規対応時Scale分を掛け算する
                            GLB_ErrorAdditionalInformation(i).Value = Math.Round(UTY_BtoS(rcv_buf(cls2 + 1), rcv_buf(cls2)) * GLB_ErrorAdditionalInformation(i).Scale * GLB_MatchFrame.scale, MidpointRounding.AwayFromZero)
                        Else
                            GLB_ErrorAdditionalInformation(i).Value = UTY_BtoS(rcv_buf(cls2 + 1), rcv_buf(cls2)) * GLB_ErrorAdditionalInformation(i).Scale
                        End If
                        cls2 = cls2 + 2
                    Case 4
                        If GLB_MatchFrameType.ALM = True AndAlso GLB_ErrorAdditionalInformation(i).Unit = "V" AndAlso GLB_ErrorAdditionalInformation(i).Scale = 1.0 Then
                            'Alarm時だけ、法規対応時Scale分を掛け算する
                            GLB_ErrorAdditionalInformation(i).Value = Math.Round(UTY_BtoL(rcv_buf(cls2 + 3), rcv_buf(cls2 + 2), rcv_buf(cls2 + 1), rcv_buf(cls2)) * GLB_ErrorAdditionalInformation(i).Scale * GLB_MatchFrame.scale, MidpointRounding.AwayFromZero)
                        Else
                            GLB_ErrorAdditionalInformation(i).Value = UTY_BtoL(rcv_buf(cls2 + 3), rcv_buf(cls2 + 2), rcv_buf(cls2 + 1), rcv_buf(cls2)) * GLB_ErrorAdditionalInformation(i).Scale
                        End If
                        cls2 = cls2 + 4
                End Select
            Next
            MSDZ_RecvErrInfo = True
        End If

    End Function

#End Region

#Region "寿命"


    ''' <summary>
    ''' Sends the MSDZ_RecvErrInfo request with Mode 2 and No 0, and fills
    ''' GLB_LifeAssessmentInformation with the same size walk and Scale but without the voltage
    ''' rule. With no declared return type it returns an Object holding True or False.
    ''' </summary>
    Public Function MSDZ_RecvLifeInfo()
        Dim i As Integer
        Dim cls As Integer = 0
        Dim cls2 As Integer = 1

        MSDZ_RecvLifeInfo = False

        d_axis = GLB_axis_no
        d_cmd = 9 : d_mode = &HF
        d_N = 2 : d_RN = 82

        send_buf(0) = 2
        send_buf(1) = 0

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &HFF) = -1 Then

            For i = 0 To GLB_LifeAssessmentInformation.Length - 1
                Select Case GLB_LifeAssessmentInformation(i).Size
                    Case 1
                        GLB_LifeAssessmentInformation(i).Value = rcv_buf(cls2) * GLB_LifeAssessmentInformation(i).Scale
                        cls2 = cls2 + 1
                    Case 2
                        GLB_LifeAssessmentInformation(i).Value = UTY_BtoS(rcv_buf(cls2 + 1), rcv_buf(cls2)) * GLB_LifeAssessmentInformation(i).Scale
                        cls2 = cls2 + 2
                    Case 4
                        GLB_LifeAssessmentInformation(i).Value = UTY_BtoL(rcv_buf(cls2 + 3), rcv_buf(cls2 + 2), rcv_buf(cls2 + 1), rcv_buf(cls2)) * GLB_LifeAssessmentInformation(i).Scale
                        cls2 = cls2 + 4
                End Select
            Next
            MSDZ_RecvLifeInfo = True
        End If
    End Function

    ''' <summary>
    ''' Same record as MSDZ_RecvAlmInfoExt, read through command 3 with a 172-byte reply and 64
    ''' alarm bytes (6 to 69). The warning number is at 70, warning bytes at 71 to 86, and history
    ''' at 87 to 170. GLB_ErrInfo.AlmBit needs at least 64 elements.
    ''' </summary>
    Public Function MSDZ_RecvAlmInfoExt64(ByRef Mode As Int16, ByRef fErr As Boolean) As Boolean

        MSDZ_RecvAlmInfoExt64 = False
        fErr = False
        d_axis = GLB_axis_no
        d_cmd = CMD_3 : d_mode = CMD_3_10_ALLMOND_ASSESS_INFO
        d_N = 1 : d_RN = 172

        send_buf(0) = CByte(Mode)

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) Then
            COM_GetErr(0)
            If COM_Err(&HFF) Then
                fErr = True
            Else
                Dim cls As Int32 = 0

                GLB_ErrInfo.AlmMain(0) = rcv_buf(cls)
                GLB_ErrInfo.AlmSub(0) = rcv_buf(cls + 1)
                GLB_ErrInfo.AlmTime(0) = UTY_BtoL(rcv_buf(cls + 5), rcv_buf(cls + 4), rcv_buf(cls + 3), rcv_buf(cls + 2))
                cls = 6
                For i = 0 To 63
                    GLB_ErrInfo.AlmBit(i) = rcv_buf(cls + i)
                Next


                cls = cls + 64

                GLB_ErrInfo.WrnNo = rcv_buf(cls)
                cls = cls + 1
                For i = 0 To 15
                    GLB_ErrInfo.WrnBit(i) = rcv_buf(cls + i)
                Next

                cls = cls + 16
                For i = 0 To 13
                    GLB_ErrInfo.AlmMain(i + 1) = rcv_buf(cls)
                    GLB_ErrInfo.AlmSub(i + 1) = rcv_buf(cls + 1)
                    GLB_ErrInfo.AlmTime(i + 1) = UTY_BtoL(rcv_buf(cls + 5), rcv_buf(cls + 4), rcv_buf(cls + 3), rcv_buf(cls + 2))
                    cls = cls + 6
                Next

                MSDZ_RecvAlmInfoExt64 = True

            End If
        End If

    End Function

#End Region

End Module
End Namespace

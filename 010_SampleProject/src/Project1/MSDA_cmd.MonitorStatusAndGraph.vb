Option Strict Off
Option Explicit On
Namespace Project1
''' <summary>
''' Drive commands of the current series (models 25 and 26) that the monitor, positioning, graph,
''' FFT gain and status checks call: each one frame through COM_DriverAccess, multi-byte values
''' least significant byte first as in the commands beside them. Monitor reads are command 2,
''' status and extended status commands 9 and 3, graph commands 10, positioning command 14.
''' </summary>
Partial Module MSDA_cmd

    ''' <summary>
    ''' The monitor block: 26 four-byte values then 30 one-byte values (134 bytes from rcv_buf(0)).
    ''' PinNo(0..2) are the pins shown on monitors 1 to 3; a status bit 2, 4 or 8 flags a pin the
    ''' drive refused. Store puts the values into GLB_Amplifier(0..55) as well.
    ''' </summary>
    Public Function MSDA_Monitor(ByRef PinNo() As Short, ByVal Store As Boolean) As Boolean
        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 3
        d_N = 6
        d_RN = 135
        For i As Integer = 0 To 2
            Dim p As Short = If(PinNo IsNot Nothing AndAlso i <= UBound(PinNo), PinNo(i), 0S)
            Void = UTY_StoB(p, send_buf(i * 2 + 1), send_buf(i * 2))
        Next
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &HFF) <> -1 Then Return False
        If Store Then
            For i As Integer = 0 To 25
                GLB_Amplifier(i).No = i
                GLB_Amplifier(i).Value = UTY_BtoL(rcv_buf(i * 4 + 3), rcv_buf(i * 4 + 2), rcv_buf(i * 4 + 1), rcv_buf(i * 4))
            Next
            For i As Integer = 26 To 55
                GLB_Amplifier(i).No = i
                GLB_Amplifier(i).Value = rcv_buf(104 + i - 26)
            Next
        End If
        Return True
    End Function

    ''' <summary>The I/O status block: extended inputs in bytes 10-13, extended outputs in bytes 22-25.</summary>
    Public Function MSDA_IOStatus() As Boolean
        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 4
        d_N = 0
        d_RN = 27
        Return COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1
    End Function

    ''' <summary>
    ''' Asks whether the drive converts pin numbers, naming the criteria pin. True when it does;
    ''' status bit &amp;H80 means it has no such conversion.
    ''' </summary>
    Public Function MSDA_CheckIOConversion(ByVal CriteriaPinNo As Integer) As Boolean
        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 5
        d_N = 2
        d_RN = 2
        Void = UTY_StoB(CShort(CriteriaPinNo), send_buf(1), send_buf(0))
        Return COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &HFF) = -1
    End Function

    ''' <summary>
    ''' The extended monitor values into GLB_ExtAmplifier, four bytes each, as many as
    ''' GLB_ExtScaleSelectionCount names. tCmdError is True when the drive answered but refused
    ''' the command, False when it did not answer.
    ''' </summary>
    Public Function MSDA_ExtMonitor(ByRef tCmdError As Boolean) As Boolean
        Dim cnt As Integer = Math.Min(Math.Min(GLB_ExtScaleSelectionCount, GLB_ExtAmplifierCount), 63)
        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = 6
        d_N = 1
        d_RN = CShort(cnt * 4 + 1)
        send_buf(0) = CByte(cnt)
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &HFF) <> -1 Then
            tCmdError = Not COM_Err(&H80)
            Return False
        End If
        tCmdError = False
        For i As Integer = 0 To cnt - 1
            GLB_ExtAmplifier(i).No = i
            GLB_ExtAmplifier(i).Value = UTY_BtoL(rcv_buf(i * 4 + 3), rcv_buf(i * 4 + 2), rcv_buf(i * 4 + 1), rcv_buf(i * 4))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Inputs with the control mode (CMD_2_7_IO_MON_IN: inputs 0-3, mode 4), then outputs with the
    ''' state and warnings (CMD_2_8_IO_MON_OT: outputs 0-3, state 4, warnings 5-6). -1 when both
    ''' reads succeed.
    ''' </summary>
    Public Function MSDA_IoMon(ByRef InData As Integer, ByRef OutData As Integer, ByRef CtrlMode As Short, ByRef Stat As Short, ByRef Alart As Short) As Short
        MSDA_IoMon = 0
        d_axis = GLB_axis_no
        d_cmd = 2
        d_mode = CMD_2_7_IO_MON_IN
        d_N = 0
        d_RN = 6
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) <> -1 Then Exit Function
        InData = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
        CtrlMode = rcv_buf(4)
        d_mode = CMD_2_8_IO_MON_OT
        d_N = 0
        d_RN = 8
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) <> -1 Then Exit Function
        OutData = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
        Stat = rcv_buf(4)
        Alart = UTY_BtoS(rcv_buf(6), rcv_buf(5))
        MSDA_IoMon = -1
    End Function

    ''' <summary>The drive's status (CMD_9_13_SEL_STATUS): rcv_buf(0) is the control mode, 1-2 the alarm.</summary>
    Public Function MSDA_Status() As Boolean
        d_axis = GLB_axis_no
        d_cmd = CMD_9
        d_mode = CMD_9_13_SEL_STATUS
        d_N = 0
        d_RN = 4
        Return COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1
    End Function

    ''' <summary>
    ''' One item of the extended status: Kind (0 extended commands, 1 load mode, 2 block operation,
    ''' 3 block program, 5 motor, 6 axis kind), Index 1 reads it and 2 stores Value. The reply is a
    ''' flag byte and a four-byte value. True when the drive answered.
    ''' </summary>
    Public Function MSDA_ExtStatus(ByVal Kind As Integer, ByVal Index As Integer, ByRef Flag As Boolean, ByRef Value As Integer) As Boolean
        d_axis = GLB_axis_no
        d_cmd = 3
        d_mode = 13
        d_N = 6
        d_RN = 6
        send_buf(0) = CByte(Kind)
        send_buf(1) = CByte(Index)
        Void = UTY_LtoB(Value, send_buf(5), send_buf(4), send_buf(3), send_buf(2))
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &HFF) <> -1 Then Return False
        Flag = rcv_buf(0) <> 0
        Value = UTY_BtoL(rcv_buf(4), rcv_buf(3), rcv_buf(2), rcv_buf(1))
        Return True
    End Function

    ''' <summary>
    ''' Sets the amplifier I/O separation (bit i for pin group i); PwmOn False stops the output
    ''' stage while it changes, True turns it on again. ErrVal gets the drive's answer (bit 4:
    ''' servo on). -1 on success.
    ''' </summary>
    Public Function MSDA_SendAmpIOSeparation(ByVal Value As Integer, ByRef ErrVal As Short, ByVal PwmOn As Boolean) As Short
        MSDA_SendAmpIOSeparation = 0
        ErrVal = 0
        d_axis = GLB_axis_no
        d_cmd = 1
        d_mode = 13
        d_N = 2
        d_RN = 2
        send_buf(0) = CByte(Value And &HFF)
        send_buf(1) = If(PwmOn, CByte(1), CByte(0))
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &HFF) = -1 Then
            ErrVal = rcv_buf(0)
            MSDA_SendAmpIOSeparation = -1
        End If
    End Function

    ''' <summary>A motor constant as a 4-byte IEEE single: Kind 0 the rotor inertia, 1 the torque constant. -1 on success.</summary>
    Public Function MSDA_RecvMotorConstant(ByVal Kind As Short, ByRef Value As Double) As Short
        MSDA_RecvMotorConstant = 0
        d_axis = GLB_axis_no
        d_cmd = 0
        d_mode = 13
        d_N = 1
        d_RN = 5
        send_buf(0) = CByte(Kind)
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) = -1 Then
            Value = BitConverter.ToSingle(rcv_buf, 0)
            MSDA_RecvMotorConstant = -1
        End If
    End Function

    ''' <summary>
    ''' Reads back the digital signals of the digital package (the inverse of
    ''' MSDA_SendDigitalMesItem): the 16 signal numbers in rcv_buf(1..16) are selected and get
    ''' the package's channel. -1 on success.
    ''' </summary>
    Public Function MSDA_RecvDigitalMesItem() As Integer
        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 8
        d_N = 17
        d_RN = 18
        send_buf(0) = &H1
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 128) <> -1 Then Return 0
        Dim ch As Short = -1
        For i As Integer = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignalPackage Then
                ch = GLB_GrpMsrItm(i).Ch
                Exit For
            End If
        Next
        For i As Integer = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).Visible AndAlso GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                GLB_GrpMsrItm(i).Selected = False
                If ch >= 0 Then
                    For j As Integer = 1 To 16
                        If rcv_buf(j) = GLB_GrpMsrItm(i).ShingouNo Then
                            GLB_GrpMsrItm(i).Selected = True
                            GLB_GrpMsrItm(i).Ch = ch
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Polls the measurement that the trigger started: ErrByt gets the reply's status byte (2: failed,
    ''' 32: data error, 4: waiting for the trigger, 1: measuring). -1 on a failure or no reply, 0
    ''' while measuring, 1 once the data are ready.
    ''' </summary>
    Public Function MSDA_measure(ByRef ErrByt As Short) As Short
        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 1
        d_N = 0
        d_RN = 1
        ErrByt = 0
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) <> -1 Then Return -1
        ErrByt = COM_GetErr(0)
        If (ErrByt And &H22) <> 0 Then Return -1
        If (ErrByt And &H5) <> 0 Then Return 0
        Return 1
    End Function

    ''' <summary>
    ''' Receives the measured trace of Item, 16 blocks of 64 two-byte samples (1024 in all) from
    ''' rcv_buf(2); DatBuf gets them times Scaling, NamaDatBuf as they came. -1 on success.
    ''' </summary>
    Public Function MSDA_trans_graph(ByRef DatBuf() As Double, ByRef NamaDatBuf() As Double, ByRef Item As Short, Optional ByVal Scaling As Double = 1) As Short
        Return TransGraph(4, 2, DatBuf, NamaDatBuf, Item, Scaling)
    End Function

    ''' <summary>As MSDA_trans_graph for a 32-bit signal: 32 blocks of 32 four-byte samples.</summary>
    Public Function MSDA_trans_graph32(ByRef DatBuf() As Double, ByRef NamaDatBuf() As Double, ByRef Item As Short, Optional ByVal Scaling As Double = 1) As Short
        Return TransGraph(5, 4, DatBuf, NamaDatBuf, Item, Scaling)
    End Function

    Private Function TransGraph(ByVal Mode As Short, ByVal Size As Integer, ByRef DatBuf() As Double, ByRef NamaDatBuf() As Double, ByVal Item As Short, ByVal Scaling As Double) As Short
        Dim per As Integer = 128 \ Size
        Dim blocks As Integer = 1024 \ per
        For block As Integer = 0 To blocks - 1
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Block").ToString & block)
            Panaterm.UpdPbar(block, blocks - 1)
            d_axis = GLB_axis_no
            d_cmd = 10
            d_mode = Mode
            d_N = 2
            d_RN = 131
            send_buf(0) = CByte(block)
            send_buf(1) = CByte(Item)
            If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H80) <> -1 Then
                MsgBox(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveFail").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
                FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveError").ToString, 1)
                Return 0
            End If
            For i As Integer = 0 To per - 1
                Dim p As Integer = 2 + i * Size
                Dim v As Double
                If Size = 2 Then
                    v = UTY_BtoS(rcv_buf(p + 1), rcv_buf(p))
                Else
                    v = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                End If
                Dim n As Integer = block * per + i
                If n <= UBound(DatBuf) Then DatBuf(n) = v * Scaling
                If n <= UBound(NamaDatBuf) Then NamaDatBuf(n) = v
            Next
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The positioning monitor: position 0-7, state 8, inputs 9-12, outputs 13-16, data number
    ''' 17-18, speed 19-20, packed speed byte 21 and packed mode byte 22 (as in a step), speed %,
    ''' acceleration, its characteristic, deceleration and its characteristic 23-30, alarm 31.
    ''' -1 on success.
    ''' </summary>
    Public Function MSDA_GetPosMon(ByRef PopMon As GlbPop.TypPopMon) As Short
        MSDA_GetPosMon = 0
        d_axis = GLB_axis_no
        d_cmd = 14
        d_mode = 13
        d_N = 0
        d_RN = 33
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H38) <> -1 Then Exit Function
        With PopMon
            .Pos = I64_BufToDecimal(rcv_buf(0))
            .Stt = rcv_buf(8)
            .Inp = UTY_BtoL(rcv_buf(12), rcv_buf(11), rcv_buf(10), rcv_buf(9))
            .Out = UTY_BtoL(rcv_buf(16), rcv_buf(15), rcv_buf(14), rcv_buf(13))
            .CurNo0 = rcv_buf(17)
            .CurNo1 = rcv_buf(18)
            .CurStp = .CurNo1 * 256 + .CurNo0
            .CurVel = UTY_BtoS(rcv_buf(20), rcv_buf(19))
            .CurVelVel = rcv_buf(21) And &HFS
            .CurVelDec = (rcv_buf(21) \ &H10S) And &H3S
            .CurVelAcc = (rcv_buf(21) \ &H40S) And &H3S
            .CurCmd = rcv_buf(22)
            .CurCmdBlk = (rcv_buf(22) \ &H80S) And &H1S
            .CurCmdMod = rcv_buf(22) And &H7FS
            .Vel = rcv_buf(23)
            .Acc = UTY_BtoS(rcv_buf(25), rcv_buf(24))
            .AcS = rcv_buf(26)
            .Dec = UTY_BtoS(rcv_buf(28), rcv_buf(27))
            .DeS = rcv_buf(29)
            .Err_Renamed = rcv_buf(31)
        End With
        MSDA_GetPosMon = -1
    End Function

    ''' <summary>
    ''' Sends pages PageFrom to PageTo of the step table (the inverse of MSDA_RecvPopStep): the page
    ''' number, then 8 steps of 11 bytes (8 position, packed speed, packed mode, a zero pad).
    ''' -1 on success; the lock is held while it sends.
    ''' </summary>
    Public Function MSDA_SendPopStep(ByVal PageFrom As Short, ByVal PageTo As Short, ByRef PopSteps() As GlbPop.TypPopStep) As Short
        MSDA_SendPopStep = 0
        If MSDA_Lock(True) <> -1 Then Exit Function
        For page As Short = PageFrom To PageTo
            Panaterm.UpdPbar(page - PageFrom + 1, PageTo - PageFrom + 1)
            send_buf(0) = CByte(page)
            Dim idx As Integer = 1
            For pcnt As Integer = 0 To 7
                Dim s As GlbPop.TypPopStep = PopSteps(page * 8 + pcnt)
                Void = I64_DecimalToBuf(send_buf(idx), s.Pos)
                send_buf(idx + 8) = CByte((s.Vel And &HFS) Or ((s.Dec And &H3S) * &H10S) Or ((s.Acc And &H3S) * &H40S))
                send_buf(idx + 9) = CByte(((s.Blk And &H1S) * &H80S) Or (s.PosMod And &H7FS))
                send_buf(idx + 10) = 0
                idx += 11
            Next
            d_axis = GLB_axis_no
            d_cmd = 14
            d_mode = 3
            d_N = 89
            d_RN = 2
            If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, &H80) <> -1 Then
                Void = MSDA_Lock(False)
                Exit Function
            End If
        Next
        Void = MSDA_Lock(False)
        MSDA_SendPopStep = -1
    End Function

End Module
End Namespace

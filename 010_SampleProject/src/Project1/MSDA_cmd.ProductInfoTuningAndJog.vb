' Builds command frames for a drive on the axis given by axis_no or GLB_axis_no, hands them to
' COM_DriverAccess or t_COM_DriverAccess, and decodes the replies into ByRef arguments or GLB_
' globals. The product, serial, check and auto-tuning functions fill send_buf and read rcv_buf,
' while the lock, jog, step and user-parameter functions use only t_send_buf and t_rcv_buf. The
' step-mode calls share one order: take the execution right with t_MSDA_Lock(True), bump
' GLB_StepModeCount, write a sub-command byte and the count, exchange, decode three 32-bit values,
' test bit 0 of the error byte, then call t_MSDA_Lock(False). GLB_ExecutionRight is the state
' shared between the lock and these calls.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module MSDA_cmd


    'UPGRADE_NOTE: Argument was explicitly passed ByRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CA1233116-D05D-46B4-8B82-56C7AA4370A2"'
    Public Function MSDA_RecvAmpSerialNo(ByVal axis_no As Short, ByRef AmpSerialNo As String) As Boolean
        ' Returns True only when the exchange succeeds; on failure AmpSerialNo keeps whatever the
        ' caller passed in. The locals are passed to COM_DriverAccess by position, and
        ' MSDA_SendAmpCheck passes similarly named locals in other positions, so go by position
        ' rather than name when changing what is sent.
        Dim func As Short
        Dim uad As Short
        Dim Err As Boolean
        Dim cmd_No As Short
        Dim cmd_type As Short
        Dim N As Short
        Dim RN As Short
        Dim lock As Short
        Dim channel_no As Short
        Dim Result As Boolean
        Result = False

        uad = axis_no
        func = 0
        cmd_No = 10
        cmd_type = 0
        N = 5
        RN = 0
        lock = 0
        channel_no = &H80S

        ' Err inverts the call's result, so rcv_buf is parsed only when COM_DriverAccess reports
        ' success.
        Err = Not COM_DriverAccess(uad, func, cmd_No, cmd_type, N, RN, lock, channel_no)

        If Err = False Then
            ' The serial number is packed from the first four reply bytes; MSDA_RecvMotSerialNo
            ' decodes its reply the same way and differs only in sending cmd_No 11 instead of 10.
            AmpSerialNo = ModAmpInfo.GetSerialNo(rcv_buf(0), rcv_buf(1), rcv_buf(2), rcv_buf(3))
            Result = True
        End If

        MSDA_RecvAmpSerialNo = Result
    End Function

    'UPGRADE_NOTE: Argument was explicitly passed ByRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CA1233116-D05D-46B4-8B82-56C7AA4370A2"'
    Function MSDA_RecvMotProductNo(ByVal axis_no As Short, ByRef MotProductNo As String) As Boolean
        ' Same exchange shape as MSDA_RecvAmpSerialNo with cmd_No 6 and N 13, but the reply is
        ' read as text rather than as a packed number.
        Dim func As Short
        Dim uad As Short
        Dim Err As Boolean
        Dim cmd_No As Short
        Dim cmd_type As Short
        Dim N As Short
        Dim RN As Short
        Dim lock As Short
        Dim channel_no As Short
        Dim Result As Boolean
        Result = False

        uad = axis_no
        func = 0
        cmd_No = 6
        cmd_type = 0
        N = 13
        RN = 0
        lock = 0
        channel_no = &H80S

        Err = Not COM_DriverAccess(uad, func, cmd_No, cmd_type, N, RN, lock, channel_no)

        If Err = False Then
            ' Takes twelve bytes starting at rcv_buf(0) as a string and passes it through
            ' uty.UTY_AstToNul before returning it; MotProductNo is left untouched when the
            ' exchange fails.
            MotProductNo = uty.UTY_AstToNul(uty.UTY_BufToStr(rcv_buf, 0, 12))
            Result = True
        End If
        MSDA_RecvMotProductNo = Result
    End Function

    'UPGRADE_NOTE: Argument was explicitly passed ByRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CA1233116-D05D-46B4-8B82-56C7AA4370A2"'
    Function MSDA_RecvMotSerialNo(ByVal axis_no As Short, ByRef MotSerialNo As String) As Boolean
        ' Identical to MSDA_RecvAmpSerialNo except for cmd_No 11, so both serial numbers come back
        ' in the same four-byte layout.
        Dim func As Short
        Dim uad As Short
        Dim Err As Boolean
        Dim cmd_No As Short
        Dim cmd_type As Short
        Dim N As Short
        Dim RN As Short
        Dim lock As Short
        Dim channel_no As Short
        Dim Result As Boolean
        Result = False

        uad = axis_no
        func = 0
        cmd_No = 11
        cmd_type = 0
        N = 5
        RN = 0
        lock = 0
        channel_no = &H80S

        Err = Not COM_DriverAccess(uad, func, cmd_No, cmd_type, N, RN, lock, channel_no)

        If Err = False Then
            MotSerialNo = ModAmpInfo.GetSerialNo(rcv_buf(0), rcv_buf(1), rcv_buf(2), rcv_buf(3))
            Result = True
        End If
        MSDA_RecvMotSerialNo = Result
    End Function

    'UPGRADE_NOTE: Argument was explicitly passed ByRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CA1233116-D05D-46B4-8B82-56C7AA4370A2"'
    Public Function MSDA_SendAmpCheck(ByVal axis_no As Short, ByRef func As Short) As Glb0.ComResultStatus

        ' Returns a three-way status rather than a Boolean so callers can tell a failed exchange
        ' from a command the device rejected. func is ByRef but only read, into the first byte of
        ' the frame.
        Dim uad As Short
        Dim cmd_type As Short
        Dim cmd_No As Short
        Dim block_no As Short
        Dim channel_no As Short
        Dim Err As Boolean
        Dim i As Short

        ' Format the send data
        uad = axis_no
        cmd_type = 1
        cmd_No = 12
        channel_no = &H81S
        block_no = &H82S
        ' The frame is byte 0 = func followed by 128 zero bytes, send_buf(1) to send_buf(128);
        ' clearing them keeps leftovers from an earlier command out of this frame.
        send_buf(0) = func
        For i = 0 To 127
            send_buf(i + 1) = 0
        Next i

        ' Make the command and get result
        Err = Not CBool(COM_DriverAccess(uad, cmd_type, cmd_No, channel_no, block_no, -1, 0, 0))

        ' The communication failure is checked first; COM_Err(255) is consulted only after the
        ' exchange itself succeeded, and stsOk is returned only when both checks pass.
        If Err = True Then
            MSDA_SendAmpCheck = Glb0.ComResultStatus.stsNG_ComErr
            Exit Function
        End If

        If COM_Err(255) = True Then
            MSDA_SendAmpCheck = Glb0.ComResultStatus.stsNG_CmdErr
            Exit Function
        End If

        MSDA_SendAmpCheck = Glb0.ComResultStatus.stsOk
    End Function

    'UPGRADE_NOTE: Argument was explicitly passed ByRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CA1233116-D05D-46B4-8B82-56C7AA4370A2"'
    'Auto Tuning
    Public Function MSDA_SendAIAutoAdjustment(ByVal axis_no As Short, ByRef para As Short, ByRef ErrByt As Short) As Short
        ' Returns 0 unless the lock is taken and the exchange succeeds, in which case it returns
        ' -1; ErrByt is written only on that success path.
        MSDA_SendAIAutoAdjustment = 0

        If MSDA_Lock(True) = True Then
            Dim uad As Short
            Dim cmd_type As Short
            Dim cmd_No As Short
            Dim block_no As Short
            Dim channel_no As Short
            Dim i As Short

            ' Format the send data
            uad = axis_no
            cmd_type = 1
            cmd_No = 12
            channel_no = &H81S
            block_no = &H82S
            ' Uses the same command numbers and block as MSDA_SendAmpCheck, with byte 0 fixed at 1
            ' and para in byte 1; the loop zeroes send_buf(2) to send_buf(128), so the frame has
            ' the same length as the amp-check frame.
            send_buf(0) = 1 'Tuning Choice
            send_buf(1) = para
            For i = 0 To 126
                send_buf(i + 2) = 0
            Next

            ' Make the command and get result
            If COM_DriverAccess(uad, cmd_type, cmd_No, channel_no, block_no, -1, 0, 0) Then
                ErrByt = COM_GetErr(0)
                MSDA_SendAIAutoAdjustment = -1
                Void = MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_AutoTuning(ByRef AutoParam As Glb0.AutoTuningParam, ByRef Paras() As Glb0.Para) As Short
        ' Command parameters go through the module-level d_ fields rather than locals, so they
        ' stay set after this call returns; the target is always GLB_axis_no, not a
        ' caller-supplied axis.
        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 9
        d_N = 23
        d_RN = 97
        ' Request layout: byte 0 MeasureMode, byte 1 MeasureCount, bytes 2-3 MeasureTime, byte 4
        ' AutoDetection, bytes 5-6 AutoDetectionLevel, then eight two-byte parameter slots in
        ' bytes 7-22. Each UTY_StoB call receives the higher buffer index first.
        send_buf(0) = AutoParam.MeasureMode

        send_buf(1) = AutoParam.MeasureCount
        Void = define.UTY_StoB(AutoParam.MeasureTime, send_buf(3), send_buf(2))

        send_buf(4) = AutoParam.AutoDetection
        Void = define.UTY_StoB(AutoParam.AutoDetectionLevel, send_buf(6), send_buf(5))

        Dim i As Short

        ' Only the first eight entries of Paras are sent, and slots without an entry get &HFF in
        ' both bytes. Example: with three entries (UBound 2), slots 0-2 fill bytes 7-12 and slots
        ' 3-7 set bytes 13-22 to &HFF.
        For i = 0 To 7
            If i <= UBound(Paras) Then
                send_buf(2 * i + 7) = CByte(Paras(i).assortment)
                send_buf(2 * i + 8) = CByte(Paras(i).no)
            Else
                send_buf(2 * i + 7) = &HFFS
                send_buf(2 * i + 8) = &HFFS
            End If
        Next

        Dim res As Short
        res = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)
        ' The raw result is logged whether or not the exchange succeeded.
        FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & res, 1)

        ' res is a Short, so under Option Strict Off this passes only when res equals -1, the
        ' numeric value of True; otherwise the function returns its default 0 and the globals keep
        ' their previous values.
        If (res = True) Then
            Dim start_byt As Short

            start_byt = 0
            ' Reply fields lie back to back in the order and sizes given by
            ' GLB_RealtimeAutoTuningCommandFormat. start_byt advances by each Size even when it is
            ' neither 2 nor 4, so such a field is skipped but still occupies its bytes. Example:
            ' sizes 2, 4, 2 place the fields at offsets 0, 2 and 6.
            For i = 0 To GLB_RealtimeAutoTuningCommandFormatCount - 1
                If (GLB_RealtimeAutoTuningCommandFormat(i).Size = 2) Then
                    GLB_autotune_data(i) = define.UTY_BtoS(rcv_buf(start_byt + 1), rcv_buf(start_byt))
                ElseIf (GLB_RealtimeAutoTuningCommandFormat(i).Size = 4) Then
                    GLB_autotune_data(i) = define.UTY_BtoL(rcv_buf(start_byt + 3), rcv_buf(start_byt + 2), rcv_buf(start_byt + 1), rcv_buf(start_byt))
                End If

                start_byt = start_byt + GLB_RealtimeAutoTuningCommandFormat(i).Size
            Next

            ' Parameter values start at a fixed reply offset of 64 no matter how many bytes the
            ' format table consumed, one four-byte value per supplied entry in request order.
            ' Example: three entries read bytes 64-67, 68-71 and 72-75 into GLB_user_data.
            start_byt = 64
            For i = 0 To 7
                If (i <= UBound(Paras)) Then
                    GLB_user_data(Paras(i).assortment, Paras(i).no) = define.UTY_BtoL(rcv_buf(start_byt + 3), rcv_buf(start_byt + 2), rcv_buf(start_byt + 1), rcv_buf(start_byt))
                    start_byt = start_byt + 4
                End If
            Next

            ' Assigning True to a Short return gives -1, the same success value the other Short
            ' functions here return.
            MSDA_AutoTuning = True
        End If
    End Function

    ''' <summary>
    ''' Acquiring returns True at once if GLB_ExecutionRight is already set, and returns True
    ''' without any exchange when GLB_UseDriverLock is 0. Releasing (su False) returns True
    ''' immediately without sending anything, so GLB_ExecutionRight stays set after a release; in
    ''' this module it is cleared only when an error byte has bit 0 set.
    ''' </summary>
    Public Function t_MSDA_Lock(ByRef su As Boolean) As Short
        If su Then
            If GLB_ExecutionRight Then
                t_MSDA_Lock = True
                Exit Function
            End If
        Else
            t_MSDA_Lock = True
            Exit Function
        End If

        t_MSDA_Lock = True
        If GLB_UseDriverLock = 0 Then Exit Function

        ' From here the result stays False unless the lock frame is sent and no error is reported.
        ' A failed exchange returns False silently, while COM error 255 shows a message box and
        ' writes a log entry before returning False.
        t_MSDA_Lock = False
        If su Then
            t_send_buf(0) = 1
        Else
            t_send_buf(0) = 0
        End If
        If t_COM_DriverAccess(GLB_axis_no, 1, 7, 1, 1, -1, 0, 0) Then
            If t_COM_Err(255) Then
                MsgBox(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Mess").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Title").ToString)
                FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Fail").ToString, 1)
            Else
                If su Then
                    ' Setting the flag makes later acquire calls skip the exchange until the flag
                    ' is cleared.
                    GLB_ExecutionRight = True
                End If
                t_MSDA_Lock = True
            End If
        End If
    End Function

    Public Function MSDA_JogModeEnd(ByRef ErrByt As Short) As Short
        ' Unlike the step calls, this sends a single byte 0 with different command numbers and
        ' does not touch GLB_StepModeCount or the GLB_Step values. It returns -1 on a successful
        ' exchange and 0 otherwise.
        MSDA_JogModeEnd = 0
        If (t_MSDA_Lock(True) = True) Then
            t_send_buf(0) = 0
            If t_COM_DriverAccess(GLB_axis_no, 5, 0, 1, 1, -1, 0, 0) Then
                ErrByt = t_COM_GetErr(0)
                ' Bit 0 of the error byte drops the execution right, so the next t_MSDA_Lock(True)
                ' sends a new lock frame. Example: ErrByt 3 gives 3 And 1 = 1 and clears the flag,
                ' while ErrByt 2 gives 0 and keeps it.
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_JogModeEnd = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_StepModeEnd(ByRef ErrByt As Short) As Short
        ' Ends step mode by resetting GLB_StepModeCount to 0 and sending sub-command 0 with that
        ' count. The other step calls increment the counter first, so the next one after this
        ' sends a count of 1.
        MSDA_StepModeEnd = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = 0
            t_send_buf(0) = 0
            t_send_buf(1) = GLB_StepModeCount
            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then
                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If

                ' The reply carries three 32-bit values at offsets 2, 6 and 10, each assembled
                ' with the highest index passed first, into GLB_StepNowValue, GLB_StepMaxValue and
                ' GLB_StepMinValue.
                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                MSDA_StepModeEnd = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_StepSrvOn(ByRef ErrByt As Short) As Short
        ' Sub-command 1. Each step call increments GLB_StepModeCount before sending, so every
        ' frame carries a new count in byte 1; the reply is decoded the same way as in
        ' MSDA_StepModeEnd.
        MSDA_StepSrvOn = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 1
            t_send_buf(1) = GLB_StepModeCount
            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then
                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_StepSrvOn = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_Ccw(ByRef ErrByt As Short, ByVal MoveValue As Integer, ByVal JogSpeed As Integer, ByVal JogSpeedime As Integer) As Short
        ' Sub-command 5. Bytes 2-5 carry MoveValue as a 32-bit value, and bytes 6-7 and 8-9 carry
        ' JogSpeed and JogSpeedime as two-byte values. MSDA_Cw uses the same layout with
        ' sub-command 3, and MSDA_SpSearch with 7.
        MSDA_Ccw = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 5
            t_send_buf(1) = GLB_StepModeCount
            Void = define.UTY_LtoB(MoveValue, t_send_buf(5), t_send_buf(4), t_send_buf(3), t_send_buf(2))
            Void = define.UTY_StoB(JogSpeed, t_send_buf(7), t_send_buf(6))
            Void = define.UTY_StoB(JogSpeedime, t_send_buf(9), t_send_buf(8))

            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then
                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_Ccw = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_Cw(ByRef ErrByt As Short, ByVal MoveValue As Integer, ByVal JogSpeed As Integer, ByVal JogSpeedime As Integer) As Short
        ' Mirror of MSDA_Ccw that differs only in sub-command 3 in byte 0.
        MSDA_Cw = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 3
            t_send_buf(1) = GLB_StepModeCount
            Void = define.UTY_LtoB(MoveValue, t_send_buf(5), t_send_buf(4), t_send_buf(3), t_send_buf(2))
            Void = define.UTY_StoB(JogSpeed, t_send_buf(7), t_send_buf(6))
            Void = define.UTY_StoB(JogSpeedime, t_send_buf(9), t_send_buf(8))

            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then
                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_Cw = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_StepErrGet(ByRef ErrByt As Short) As Short
        ' Sub-command 9 with no payload beyond the count; the three step values are refreshed as
        ' in the other step calls.
        MSDA_StepErrGet = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 9
            t_send_buf(1) = GLB_StepModeCount
            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then

                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_StepErrGet = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_StepSrvStop(ByRef ErrByt As Short) As Short
        ' Sub-command 8 with no payload beyond the count.
        MSDA_StepSrvStop = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 8
            t_send_buf(1) = GLB_StepModeCount
            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then

                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_StepSrvStop = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_SpSearch(ByRef ErrByt As Short, ByVal MoveValue As Integer, ByVal JogSpeed As Integer, ByVal JogSpeedTime As Integer) As Short
        ' Sub-command 7 with the same move, speed and time layout as MSDA_Cw and MSDA_Ccw.
        MSDA_SpSearch = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 7
            t_send_buf(1) = GLB_StepModeCount
            Void = define.UTY_LtoB(MoveValue, t_send_buf(5), t_send_buf(4), t_send_buf(3), t_send_buf(2))
            Void = define.UTY_StoB(JogSpeed, t_send_buf(7), t_send_buf(6))
            Void = define.UTY_StoB(JogSpeedTime, t_send_buf(9), t_send_buf(8))

            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then

                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_SpSearch = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_SpSearchSrvOn(ByRef ErrByt As Short) As Short
        ' Sub-command 2 with no payload beyond the count.
        MSDA_SpSearchSrvOn = 0
        If (t_MSDA_Lock(True) = True) Then
            Dim start_byt As Short

            GLB_StepModeCount = GLB_StepModeCount + 1
            t_send_buf(0) = 2
            t_send_buf(1) = GLB_StepModeCount
            If t_COM_DriverAccess(GLB_axis_no, 6, 4, 10, 15, -1, 0, 0) Then

                start_byt = 2
                GLB_StepNowValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMaxValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4
                GLB_StepMinValue = define.UTY_BtoL(t_rcv_buf(start_byt + 3), t_rcv_buf(start_byt + 2), t_rcv_buf(start_byt + 1), t_rcv_buf(start_byt))
                start_byt = start_byt + 4

                ErrByt = t_COM_GetErr(0)
                If (ErrByt And 1) Then
                    GLB_ExecutionRight = False
                End If
                MSDA_SpSearchSrvOn = True
                Void = t_MSDA_Lock(False)
            End If
        End If
    End Function

    Public Function MSDA_SendUserParaForSelretia(ByRef Paras() As Glb0.Para) As Boolean
        ' Sends up to eight parameter values as six-byte records and returns True only when the
        ' exchange result is non-zero. The lock is released after the exchange whether it
        ' succeeded or not.
        Dim Result As Boolean

        Result = False

        If (t_MSDA_Lock(True) = True) Then
            Dim i As Short
            Dim res As Short

            ' Record i occupies bytes 6*i to 6*i+5: assortment, no, then a four-byte value.
            ' Entries flagged by PMT_ChkAtr with mask &H180S, and slots beyond Paras, are sent as
            ' &HFF, &HFF and a zero value. Example: two entries with the second flagged give a
            ' real record in bytes 0-5 and filler in bytes 6-47, 48 bytes in all, the same number
            ' passed to t_COM_DriverAccess.
            For i = 0 To 7
                If i <= UBound(Paras) Then
                    t_send_buf(6 * i) = CByte(Paras(i).assortment)
                    t_send_buf(6 * i + 1) = CByte(Paras(i).no)
                    If Not (PMT_ChkAtr(Paras(i).assortment, Paras(i).no, &H180S)) Then
                        ' The stored value goes through UTY_ClampToInt before being packed into
                        ' four bytes, with the highest index passed first.
                        Void = define.UTY_LtoB(UTY_ClampToInt(GLB_user_data(Paras(i).assortment, Paras(i).no)), t_send_buf(6 * i + 5), t_send_buf(6 * i + 4), t_send_buf(6 * i + 3), t_send_buf(6 * i + 2))
                    Else
                        t_send_buf(6 * i) = &HFFS
                        t_send_buf(6 * i + 1) = &HFFS
                        Void = define.UTY_LtoB(0, t_send_buf(6 * i + 5), t_send_buf(6 * i + 4), t_send_buf(6 * i + 3), t_send_buf(6 * i + 2))
                    End If
                Else
                    t_send_buf(6 * i) = &HFFS
                    t_send_buf(6 * i + 1) = &HFFS
                    Void = define.UTY_LtoB(0, t_send_buf(6 * i + 5), t_send_buf(6 * i + 4), t_send_buf(6 * i + 3), t_send_buf(6 * i + 2))
                End If
            Next

            res = t_COM_DriverAccess(GLB_axis_no, 7, 8, 48, 17, 0, 0, 126)

            FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & res, 1)
            ' t_COM_Err(1) only triggers a message box here; it does not change Result, which
            ' depends on res alone.
            If (t_COM_Err(1)) Then
                MsgBox(GLB15.rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("CommunicationError").ToString)
            End If

            ' If (res) treats any non-zero Short as True.
            If (res) Then
                Result = True
            End If

            Void = t_MSDA_Lock(False)
        End If

        MSDA_SendUserParaForSelretia = Result
    End Function
End Module
End Namespace

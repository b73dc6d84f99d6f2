' Wraps motor auto-setup, waveform-graphic and FFT measurement requests, each as one exchange with
' the drive through the shared com object. Most commands follow one pattern: take
' t_MSDA_Lock(True), fill com.t_send_buf, call com.t_COM_DriverAccess for the axis in GLB_axis_no
' with fixed command-specific arguments, and treat a result of 0 as a transport failure. They then
' test status bits with com.t_COM_Err, unpack com.t_rcv_buf into the model object while still
' holding the lock, and release the lock on each exit path taken after it was acquired. Callers
' learn the outcome from the Boolean return and from the model's ErrorCode and NowStatus.
Imports DataGridViewNumericUpDownElements
Imports Lorvolin.Eighty.SoftwareName
Imports Minas6ToolComm
Imports FFTTuning
Imports MotorAutoSetup

Namespace Project1
Partial Module MSDA_cmd
    ''' <summary>
    ''' Sends the parameter list in chunks of at most 8 entries, passing only assortment and no, to
    ''' the user or system send routine, and stops at the first chunk that fails.
    ''' </summary>
    Public Function MSDA_SendParasForMoas(ByRef Paras As Glb0.Para(), ParaType As Integer) As Boolean
        Dim funcSucceed As Boolean = False

        ' A Nothing array returns False, while an empty array runs no chunks and returns True.
        If Not Paras Is Nothing Then
            Dim num As Integer = Paras.Length
            ' Ceiling division: 20 parameters give 20 \ 8 = 2, and the remainder of 4 adds a third
            ' chunk.
            Dim cictNum As Integer = num \ 8

            If num Mod 8 > 0 Then
                cictNum += 1
            End If

            For i = 1 To cictNum
                Dim sendParas(7) As Glb0.Para
                Dim pos As Integer = 8 * (i - 1)
                For j = 1 To 8
                    sendParas(j - 1).assortment = Paras(j - 1 + pos).assortment
                    sendParas(j - 1).no = Paras(j - 1 + pos).no

                    ' In the last partial chunk this stops copying once the final element is
                    ' taken, so for 20 parameters the third chunk (pos 16) copies j = 1 to 4 and
                    ' slots 4 to 7 keep their default values.
                    If pos + j >= num Then
                        Exit For
                    End If
                Next

                ' ParaType 0 selects user parameters; any other value selects system parameters.
                If ParaType = 0 Then
                    If Not MSDA_SendUserParaForSelretia(sendParas) Then
                        ' Returns False, but chunks sent before the failing one have already
                        ' reached the drive.
                        Exit Function
                    End If
                Else
                    If Not MSDA_SendSystemParaForSelretia(sendParas) Then
                        Exit Function
                    End If
                End If
            Next

            funcSucceed = True
        End If

        Return funcSucceed

    End Function

#Region "---通訊系統---"

    ''' <summary>
    ''' Copies 14 bytes built by the model into the send buffer, runs the exchange, and hands the
    ''' 17-byte reply back to the model through SetRecvData.
    ''' </summary>
    Public Function MSDA_LinearAutoSetup(ByVal linearAutoSetup As MotorAutoSetup.Model.LinearAutoSetupData) As Boolean
        Dim FuncSucceeded As Boolean
        Dim rbuf(14), sbuf(17) As Byte
        FuncSucceeded = False

        ' If the lock cannot be taken, it returns False before the shared buffers are touched.
        If Not t_MSDA_Lock(True) Then Exit Function
        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 3
        Dim sbuf_lower As Short = 5
        Dim sbuf_upper As Short = 14
        Dim Err_types As Short
        Dim sbuf_length As Short = 17
        System.Array.Copy(linearAutoSetup.GetSendData(), com.t_send_buf, 14)
        Dim BackgroundBox_p As Short = &HFFFFS
        Dim config_code As Short
        Dim interval_time_type As Short

        Dim result As Byte = com.t_COM_DriverAccess(axis_number, _
                                             rbuf_length, _
                                             sbuf_lower, _
                                             sbuf_upper, _
                                             sbuf_length, _
                                             BackgroundBox_p, _
                                             config_code, _
                                             interval_time_type)
        ' Transport failure: the lock is released before leaving so later commands can acquire it.
        If result = 0 Then
            Void = t_MSDA_Lock(False)
            Exit Function
        End If

        ' The reply is copied into a fresh local array, so the model does not hold the shared
        ' receive buffer.
        Array.Copy(com.t_rcv_buf, sbuf, 17)
        linearAutoSetup.SetRecvData(sbuf)
        Void = t_MSDA_Lock(False)
        FuncSucceeded = True

        Return FuncSucceeded
    End Function

    ''' <summary>
    ''' Sends the two channel selections Ch0 and Ch1, with bytes 3 and 4 fixed at &amp;HFF.
    ''' </summary>
    Public Function MSDA_SetMASWaveData(wg As MotorAutoSetup.Model.WaveGraphics) As Boolean
        Dim funcSucceed As Boolean = False

        If Not t_MSDA_Lock(True) Then
            ' &HFF in ErrorCode marks a local failure: lock unavailable or transport failure.
            wg.ErrorCode = &HFF
            Exit Function
        End If

        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 10
        Dim sbuf_lower As Short = 7
        Dim sbuf_upper As Short = 5
        Dim sbuf_length As Short = 6
        Dim Err_types As Short

        com.t_send_buf(0) = 0
        com.t_send_buf(1) = wg.Ch0
        com.t_send_buf(2) = wg.Ch1
        com.t_send_buf(3) = &HFF
        com.t_send_buf(4) = &HFF
        Dim BackgroundBox_p As Short = &HFFFFS
        Dim config_code As Short = 0
        Dim interval_time_type As Short = 56

        Dim result As Byte = com.t_COM_DriverAccess(axis_number, _
                                             rbuf_length, _
                                             sbuf_lower, _
                                             sbuf_upper, _
                                             sbuf_length, _
                                             BackgroundBox_p, _
                                             config_code, _
                                             interval_time_type)
        If result = 0 Then
            Void = t_MSDA_Lock(False)
            wg.ErrorCode = &HFF
            Exit Function
        End If

        Dim errType As Byte

        errType = &H80
        ' Bit &H80 flags a drive-side error, and the code reported by t_COM_GetErr replaces the
        ' local &HFF marker.
        If com.t_COM_Err(errType) Then
            wg.ErrorCode = com.t_COM_GetErr(&HFF)
            GoTo MSDA_SetMASWaveData_error
        End If

        funcSucceed = True
' Success and error paths meet here, so the lock is released once either way.
MSDA_SetMASWaveData_error:
        Void = t_MSDA_Lock(False)
        Return funcSucceed
    End Function

    ''' <summary>
    ''' Sends a 21-byte waveform start request made of sampling time, trigger position and
    ''' combination, then two 7-byte trigger blocks A and B.
    ''' </summary>
    Public Function MSDA_StartMASWaveGraphic(wg As MotorAutoSetup.Model.WaveGraphics) As Boolean
        Dim funcSucceed As Boolean = False

        If Not t_MSDA_Lock(True) Then
            wg.ErrorCode = &HFF
            Exit Function
        End If

        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 10
        Dim sbuf_lower As Short = 3
        Dim sbuf_upper As Short = 21
        Dim sbuf_length As Short = 22
        Dim Err_types As Short

        Dim high As Byte
        Dim medium As Byte
        Dim Low As Byte
        Dim device As Byte

        com.t_send_buf(0) = 0
        ' Bytes 1 and 2 must be stored before the UTY_LtoB calls below, because high and medium
        ' are reused as outputs there.
        Void = UTY_StoB(wg.SamplingTime, medium, high)
        com.t_send_buf(1) = high
        com.t_send_buf(2) = medium
        com.t_send_buf(3) = wg.TriggerPosition
        com.t_send_buf(4) = wg.TriggerCombination
        com.t_send_buf(5) = wg.TriggerA.Target
        com.t_send_buf(6) = wg.TriggerA.Filter
        ' Each trigger block holds target, filter, the four level bytes in high, medium, Low,
        ' device order, then slope and delay, so trigger A fills bytes 5 to 12 and trigger B fills
        ' bytes 13 to 20.
        Void = UTY_LtoB(wg.TriggerA.Level, device, Low, medium, high)
        com.t_send_buf(7) = high
        com.t_send_buf(8) = medium
        com.t_send_buf(9) = Low
        com.t_send_buf(10) = device
        com.t_send_buf(11) = wg.TriggerA.Slope
        com.t_send_buf(12) = wg.TriggerA.Delay
        com.t_send_buf(13) = wg.TriggerB.Target
        com.t_send_buf(14) = wg.TriggerB.Filter
        Void = UTY_LtoB(wg.TriggerB.Level, device, Low, medium, high)
        com.t_send_buf(15) = high
        com.t_send_buf(16) = medium
        com.t_send_buf(17) = Low
        com.t_send_buf(18) = device
        com.t_send_buf(19) = wg.TriggerB.Slope
        com.t_send_buf(20) = wg.TriggerB.Delay

        Dim BackgroundBox_p As Short = &HFFFFS
        Dim config_code As Short = 0
        Dim interval_time_type As Short = 56

        Dim result As Byte = com.t_COM_DriverAccess(axis_number,
                                             rbuf_length,
                                             sbuf_lower,
                                             sbuf_upper,
                                             sbuf_length,
                                             BackgroundBox_p,
                                             config_code,
                                             interval_time_type)
        If result = 0 Then
            Void = t_MSDA_Lock(False)
            wg.ErrorCode = &HFF
            Exit Function
        End If

        Dim errType As Byte

        errType = &H80
        If com.t_COM_Err(errType) Then
            wg.ErrorCode = com.t_COM_GetErr(&HFF)
            GoTo MSDA_StartMASWaveGraphic_error
        End If

        funcSucceed = True
MSDA_StartMASWaveGraphic_error:
        Void = t_MSDA_Lock(False)
        Return funcSucceed
    End Function

    ''' <summary>
    ''' Fetches one 32-sample block of waveform data and updates wg.NowStatus from the reply's
    ''' status bits; it returns True only when the status ends as Over or Measured and the block was
    ''' stored.
    ''' </summary>
    Public Function MSDA_TransMASGraph(wg As MotorAutoSetup.Model.WaveGraphics, blockNum As Byte) As Boolean
        Dim funcSucceed As Boolean = False

        If Not t_MSDA_Lock(True) Then
            wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Error_Invalid_parameter
            wg.ErrorCode = &HFF
            Exit Function
        End If

        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 10
        Dim sbuf_lower As Short = 6
        Dim sbuf_upper As Short = 2
        Dim sbuf_length As Short = 131
        Dim Err_types As Short
        Dim addr As Integer
        Dim measuredValue As Integer

        com.t_send_buf(0) = blockNum
        If wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Measured Then
            ' Request byte 1 is 1 only when the measurement is already Measured, which selects the
            ' update path below instead of the append path.
            com.t_send_buf(1) = &H1
        Else
            com.t_send_buf(1) = &H0
        End If

        Dim BackgroundBox_p As Short = &HFFFFS
        Dim config_code As Short = 0
        Dim interval_time_type As Short = 56

        Dim result As Byte = com.t_COM_DriverAccess(axis_number,
                                             rbuf_length,
                                             sbuf_lower,
                                             sbuf_upper,
                                             sbuf_length,
                                             BackgroundBox_p,
                                             config_code,
                                             interval_time_type)
        If result = 0 Then
            Void = t_MSDA_Lock(False)
            wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Error_Invalid_parameter
            wg.ErrorCode = &HFF
            Exit Function
        End If

        Dim errType As Byte

        errType = &H4
        ' Bits are tested in priority order: &H4 means still measuring, &H1 means input overload,
        ' and &H80 means drive error. Each of these sets a status that stores no data, so the call
        ' returns False.
        If com.t_COM_Err(errType) Then
            wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Measuring
            GoTo MSDA_TransMASGraph_skip
        Else
            errType = &H1
            If com.t_COM_Err(errType) Then
                wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Input_over_load_measurement
                GoTo MSDA_TransMASGraph_skip
            Else
                errType = &H80
                If com.t_COM_Err(errType) Then
                    wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Error_Invalid_parameter
                    wg.ErrorCode = com.t_COM_GetErr(&HFF)
                    GoTo MSDA_TransMASGraph_skip
                ElseIf com.t_rcv_buf(1) = 0 And wg.NowStatus <> MotorAutoSetup.Model.WaveGraphics.Status.Over And wg.NowStatus <> MotorAutoSetup.Model.WaveGraphics.Status.Measured Then
                    wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Over
                End If
            End If
        End If
MSDA_TransMASGraph_skip:
        If wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Over Then
            For i As Integer = 0 To 32 - 1
                ' Sample addresses are 1-based across blocks: blockNum 2, i 0 gives 65. The Byte
                ' blockNum is widened to Integer, so block 255 reaches addresses 8161 to 8192
                ' without overflow.
                addr = blockNum * 32 + i + 1
                ' Each sample takes four reply bytes starting at offset 2, highest index first, so
                ' sample 0 uses bytes 5 to 2 and sample 31 uses bytes 129 to 126.
                measuredValue = UTY_BtoL(com.t_rcv_buf(i * 4 + 5), com.t_rcv_buf(i * 4 + 4), com.t_rcv_buf(i * 4 + 3), com.t_rcv_buf(i * 4 + 2))
                wg.MeasurementDataList.Add(New MotorAutoSetup.Model.MeasurementData(addr, measuredValue))
            Next

            funcSucceed = True
        ElseIf wg.NowStatus = MotorAutoSetup.Model.WaveGraphics.Status.Measured Then
            For i As Integer = 0 To 32 - 1
                addr = blockNum * 32 + i + 1
                measuredValue = UTY_BtoL(com.t_rcv_buf(i * 4 + 5), com.t_rcv_buf(i * 4 + 4), com.t_rcv_buf(i * 4 + 3), com.t_rcv_buf(i * 4 + 2))
                ' When Measured, existing entries are updated by address instead of new ones being
                ' appended.
                wg.SetMeasurementValue(addr, 1, measuredValue)
            Next

            funcSucceed = True
        End If

        Void = t_MSDA_Lock(False)

        Return funcSucceed
    End Function

    ''' <summary>
    ''' Starts white-noise excitation with mode, sampling rate, amplitude, offset and data count,
    ''' and moves the model to Sampling when the drive accepts it.
    ''' </summary>
    Public Function MSDA_ApplyingWhiteNoise(ByVal fftParameter As MotorAutoSetup.Model.FFTParameter) As Boolean
        Dim FuncSucceeded As Boolean
        FuncSucceeded = False

        If Not t_MSDA_Lock(True) Then
            fftParameter.ErrorCode = &HFF
            Exit Function
        End If

        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 10
        Dim sbuf_lower As Short = 4
        Dim sbuf_upper As Short = 7
        Dim sbuf_length As Short = 8
        Dim Err_types As Short
        Dim modeAndRate As Byte

        ' The mode goes in the upper nibble and the rate in the lower one, so mode 1 with rate 3
        ' gives &H13, which assumes the rate stays below 16.
        modeAndRate = (fftParameter.MeasurementModes << 4) Or fftParameter.SamplingRate

        com.t_send_buf(0) = modeAndRate
        ' 16-bit values are sent low byte first: Amplitude 300 (&H12C) gives byte 1 = &H2C and
        ' byte 2 = &H01.
        com.t_send_buf(1) = fftParameter.Amplitude And &HFF
        com.t_send_buf(2) = fftParameter.Amplitude >> 8
        com.t_send_buf(3) = fftParameter.Offset And &HFF
        com.t_send_buf(4) = fftParameter.Offset >> 8
        com.t_send_buf(5) = fftParameter.DataNum And &HFF
        com.t_send_buf(6) = fftParameter.DataNum >> 8

        Dim BackgroundBox_p As Short = 0
        Dim config_code As Short = 0
        Dim interval_time_type As Short = 56
        Dim Result As Byte

        Result = com.t_COM_DriverAccess(axis_number, _
                                            rbuf_length, _
                                            sbuf_lower, _
                                            sbuf_upper, _
                                            sbuf_length, _
                                            BackgroundBox_p, _
                                            config_code, _
                                            interval_time_type)


        If Result = 0 Then
            Void = t_MSDA_Lock(False)
            ' On transport failure only ErrorCode changes, and NowStatus keeps its previous value.
            fftParameter.ErrorCode = &HFF
            Exit Function
        End If

        If com.t_COM_Err(&H80) Then
            fftParameter.NowStatus = MotorAutoSetup.Model.FFTParameter.Status.Error
            fftParameter.ErrorCode = com.t_COM_GetErr(&HFF)
            GoTo MSDA_ApplyingWhiteNoise_error
        End If

        fftParameter.NowStatus = MotorAutoSetup.Model.FFTParameter.Status.Sampling
        FuncSucceeded = True

MSDA_ApplyingWhiteNoise_error:
        Void = t_MSDA_Lock(False)

        Return FuncSucceeded
    End Function

    ''' <summary>
    ''' Polls for one 64-value block of FFT results, appending values to FFTdatas once sampling is
    ''' finished, and returns False while the drive is still sampling or on error.
    ''' </summary>
    Public Function MSDA_TransmittingFFTdata(ByVal fftParameter As MotorAutoSetup.Model.FFTParameter, ByVal blockNum As Byte) As Boolean
        Dim FuncSucceeded As Boolean
        FuncSucceeded = False

        If Not t_MSDA_Lock(True) Then
            fftParameter.ErrorCode = &HFF
            Exit Function
        End If

        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 10
        Dim sbuf_lower As Short = 5
        Dim sbuf_upper As Short = 1
        Dim sbuf_length As Short = &H82
        Dim Err_types As Byte
        Dim fftValue As Short

        com.t_send_buf(0) = blockNum

        Dim BackgroundBox_p As Short = 0
        Dim config_code As Short = 0
        Dim interval_time_type As Short = 56
        Dim Result As Byte

        Result = com.t_COM_DriverAccess(axis_number, _
                                            rbuf_length, _
                                            sbuf_lower, _
                                            sbuf_upper, _
                                            sbuf_length, _
                                            BackgroundBox_p, _
                                            config_code, _
                                            interval_time_type)


        If Result = 0 Then
            Void = t_MSDA_Lock(False)
            fftParameter.ErrorCode = &HFF
            Exit Function
        End If

        Err_types = &H1
        ' Bit &H1 means sampling is still in progress, so no data is read and the caller gets
        ' False.
        If com.t_COM_Err(Err_types) Then
            fftParameter.NowStatus = MotorAutoSetup.Model.FFTParameter.Status.Sampling
            GoTo MSDA_TransmittingFFTdata_skip
        End If

        Err_types = &H80
        If com.t_COM_Err(Err_types) Then
            fftParameter.NowStatus = MotorAutoSetup.Model.FFTParameter.Status.Error
            fftParameter.ErrorCode = com.t_COM_GetErr(&HFF)
            GoTo MSDA_TransmittingFFTdata_skip
        End If

        ' DataGet is set before unpacking, and the status stays there for every block that
        ' succeeds.
        fftParameter.NowStatus = MotorAutoSetup.Model.FFTParameter.Status.DataGet

        For i As Integer = 0 To 64 - 1
            ' Each value takes two reply bytes starting at offset 1 with the higher index passed
            ' first. Indices are 1-based across blocks, so blockNum 1, i 0 gives index 65 from
            ' bytes 2 and 1.
            fftValue = UTY_BtoS(com.t_rcv_buf(i * 2 + 2), com.t_rcv_buf(i * 2 + 1))
            fftParameter.FFTdatas.Add(New MotorAutoSetup.Model.FFTData(i + 1 + 64 * blockNum, fftValue))
        Next
        FuncSucceeded = True
MSDA_TransmittingFFTdata_skip:
        Void = t_MSDA_Lock(False)

        Return FuncSucceeded
    End Function

    ''' <summary>
    ''' Reads a monitor frame and extracts PNvoltage from four reply bytes; it sends three zero
    ''' bytes and uses interval type 30, where the other commands use 56.
    ''' </summary>
    Public Function MSDA_MonitorForMoas(ByVal fftParameter As MotorAutoSetup.Model.FFTParameter) As Boolean
        Dim FuncSucceeded As Boolean
        FuncSucceeded = False

        Dim axis_number As Short = GLB_axis_no
        Dim rbuf_length As Short = 2
        Dim sbuf_lower As Short = 15
        Dim sbuf_upper As Short = 3
        Dim sbuf_length As Short = 121
        Dim Err_types As Short
        com.t_send_buf(0) = 0
        com.t_send_buf(1) = 0
        com.t_send_buf(2) = 0

        Dim BackgroundBox_p As Short = &HFFFFS
        Dim config_code As Short = 0
        Dim interval_time_type As Short = 30
        Dim Result As Byte

        Result = com.t_COM_DriverAccess(axis_number, _
                                            rbuf_length, _
                                            sbuf_lower, _
                                            sbuf_upper, _
                                            sbuf_length, _
                                            BackgroundBox_p, _
                                            config_code, _
                                            interval_time_type)

        If Result = 0 Then
            fftParameter.ErrorCode = &HFF
            Exit Function
        End If

        ' Bytes 16 to 19 are combined highest index first, in the same order as the waveform
        ' samples.
        fftParameter.PNvoltage = UTY_BtoL(com.t_rcv_buf(19), com.t_rcv_buf(18), com.t_rcv_buf(17), com.t_rcv_buf(16))

        FuncSucceeded = True
        Return FuncSucceeded
    End Function

#End Region

End Module
End Namespace

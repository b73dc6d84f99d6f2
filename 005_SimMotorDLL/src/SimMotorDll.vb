Option Strict On
Public Class SimMotorDll
    ''' <summary>
    ''' Per-index width factors for the four notch filters: the width parameters (2,2), (2,5), (2,8)
    ''' and (2,11) are used directly as indexes, so only values 0 to 20 select an entry of this
    ''' 21-element table.
    ''' </summary>
    Dim notchWidth() As Double = {0.5, 0.5946035575, 0.7071067812, 0.8408964153, 1, 1.189207115, 1.414213562, 1.681792831, 2, 2.37841423, 2.828427125, 3.363585661, 4, 4.75682846, 5.656854249, 6.727171322, 8, 9.51365692, 11.3137085, 13.45434264, 16}
    ''' <summary>
    ''' This is a class field, so the gain-switch counter carries over between sub-steps.
    ''' SimMotorExecute resets it at the start of each call.
    ''' </summary>
    Dim gsTimer As Integer = 0

    ''' <summary>
    ''' Simulates the servo loop sample by sample over wd, writing the results back into samples 1
    ''' onward, then fills fd with the frequency response of the same blocks. On entry, channel 3
    ''' holds the command, channel 0 the motor response, channel 1 the scaled velocity and channel 2
    ''' the deviation. Sample 0 of each channel supplies the initial state.
    ''' </summary>
    Public Sub SimMotorExecute(ByRef wd As WaveData, ByRef fd As FFTData, ByVal pr As Parameters, ByVal EnP As Integer, ByVal EGRatio As Double, ByVal RealJ As Double, ByVal ResoFreq As Double, ByVal AntiResoFreq As Double)
        Dim a, b As Double
        Dim phi_tmp, theta_tmp As Double
        Dim theta_ref_60, theta_ref_rad As Double
        Dim theta_ref, phi_cmd, phi_ref As Double
        Dim phi_conv, theta_conv As Double
        Dim vel As Double
        Dim posiError_prev, posiError_FB As Double
        Dim iGainSel As Integer = 0
        Dim gainSel_changed As Boolean = False
        gsTimer = 0

        Dim Ts As Double

        ' Converts per-minute rotation to radians per second: a value of 60 becomes 2π. The same
        ' factor is divided out again when results are written back.
        a = 2 * Math.PI / 60
        phi_tmp = wd.GetData(3, 0) * a
        theta_tmp = wd.GetData(0, 0) * a
        theta_ref_60 = 2 * Math.PI / EGRatio
        theta_conv = wd.GetData(2, 0) * theta_ref_60
        theta_ref_rad = 2 * Math.PI / EnP
        ' Works out to the channel 2 value times 2π/EnP, because the 2π/EGRatio factor cancels.
        ' For example, with EnP = 4 a channel value of 1 gives π/2.
        phi_conv = theta_conv * theta_ref_rad / theta_ref_60
        ' Velocity scale: with pr(16,12) = 100 and pr(0,4) = 100, a = 10^6/100/200 = 50. The
        ' write-back at the end of each sample divides by the same expression.
        a = 10 ^ 6 / pr.GetData(16, 12) / (100 + pr.GetData(0, 4))
        vel = wd.GetData(1, 0) * a

        theta_ref = theta_tmp
        posiError_FB = 0.0
        phi_ref = phi_tmp
        phi_cmd = phi_tmp
        posiError_prev = theta_tmp

        ' Half the waveform time unit, because the inner loop runs two sub-steps per time unit.
        ' Every block except current_delay and samp_hold_2nd is stepped at this rate.
        Ts = wd.GetTu / 2

        Dim gainSel As New ControlBlock(Ts)
        gainSel.SetPrm(1.0, 0, 0, 0, 1.0, 0)
        gainSel.InitZ(phi_tmp - theta_tmp, phi_conv)

        Dim pos_pdff As New ControlBlock(Ts)
        ' Starts with the first gain set. The gain-selection code in the loop overwrites these
        ' coefficients on every sub-step.
        pos_pdff.SetPrm(pr.GetData(1, 0) * 0.1, 0, 0, 1, 0, 0)
        pos_pdff.InitZ(0.0, 0.0)

        Dim pos_vff As New ControlBlock(Ts)
        pos_vff.SetPrm(pr.GetData(1, 10) / 1000, 0, 0,
                        1, pr.GetData(1, 11) / 10 ^ 5, 0)
        ' The initial state uses the starting command and that command scaled by the same
        ' pr(1,10)/1000 factor used as the first coefficient.
        pos_vff.InitZ(phi_tmp, phi_tmp * pr.GetData(1, 10) / 1000)

        Dim vel_observer As New ControlBlock(Ts)
        vel_observer.SetPrm(0, pr.GetData(1, 12) / 1000, 0,
                                        1, pr.GetData(1, 13) / 10 ^ 5, 0)
        vel_observer.InitZ(phi_tmp, phi_tmp * pr.GetData(1, 12) / 1000)

        Dim pos_k_1st As New ControlBlock(Ts)
        ' Values 9999 and 10000 of pr(1,2) are handled specially; any other value divides the
        ' first coefficient by pr(1,2)/10000. With pr(1,1) = 100 and pr(1,2) = 5000, the
        ' coefficients are 20π/0.5 ≈ 125.66 and 20π ≈ 62.83. The 9999 case divides by 1e12
        ' instead, and the 10000 case uses a single nonzero coefficient.
        Select Case pr.GetData(1, 2)
            Case 9999
                pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI / 1.0E+12, pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
            Case 10000
                pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0, 0)
            Case Else
                pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI / (pr.GetData(1, 2) / 10000.0), pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
        End Select
        pos_k_1st.InitZ(posiError_FB, vel)

        Dim pos_p_loop As New ControlBlock(Ts)
        ' pr(1,4) is scaled by 1e-5, and half a sub-step is added. With pr(1,4) = 50 and Ts =
        ' 0.0001, a = 0.0005 + 0.00005 = 0.00055.
        a = pr.GetData(1, 4) / 100000
        a += Ts / 2
        pos_p_loop.SetPrm(1, 0, 0, 1, a, 0)
        pos_p_loop.InitZ(vel, vel)

        'Notch Filters
        a = pr.GetData(2, 1) * 2 * Math.PI
        Dim pos_notch_loop0 As New ControlBlock(Ts)
        ' A frequency of 5000 or more gives the block the coefficients 1,0,0,1,0,0 instead of the
        ' notch coefficients. Otherwise a = 2πf, and the depth pr(2,3)/100 scales only the
        ' numerator's middle term. For f = 1000, width index 4 and depth 50: a ≈ 6283.2, a² ≈
        ' 3.948e7, numerator middle ≈ 6283 and denominator middle ≈ 12566.
        If pr.GetData(2, 1) >= 5000 Then
            pos_notch_loop0.SetPrm(1, 0, 0, 1, 0, 0)
        Else
            pos_notch_loop0.SetPrm((a ^ 2), 2 * a * notchWidth(pr.GetData(2, 2)) * pr.GetData(2, 3) / 100, 1, a ^ 2, 2 * a * notchWidth(pr.GetData(2, 2)), 1)
        End If
        pos_notch_loop0.InitZ(vel, vel)

        a = pr.GetData(2, 4) * 2 * Math.PI
        Dim pos_notch_loop1 As New ControlBlock(Ts)
        If pr.GetData(2, 4) >= 5000 Then
            pos_notch_loop1.SetPrm(1, 0, 0, 1, 0, 0)
        Else
            pos_notch_loop1.SetPrm((a ^ 2), 2 * a * notchWidth(pr.GetData(2, 5)) * pr.GetData(2, 6) / 100, 1, a ^ 2, 2 * a * notchWidth(pr.GetData(2, 5)), 1)
        End If
        pos_notch_loop1.InitZ(vel, vel)

        a = pr.GetData(2, 7) * 2 * Math.PI
        Dim pos_notch_loop2 As New ControlBlock(Ts)
        If pr.GetData(2, 7) >= 5000 Then
            pos_notch_loop2.SetPrm(1, 0, 0, 1, 0, 0)
        Else
            pos_notch_loop2.SetPrm((a ^ 2), 2 * a * notchWidth(pr.GetData(2, 8)) * pr.GetData(2, 9) / 100, 1, a ^ 2, 2 * a * notchWidth(pr.GetData(2, 8)), 1)
        End If
        pos_notch_loop2.InitZ(vel, vel)

        a = pr.GetData(2, 10) * 2 * Math.PI
        Dim pos_notch_loop3 As New ControlBlock(Ts)
        If pr.GetData(2, 10) >= 5000 Then
            pos_notch_loop3.SetPrm(1, 0, 0, 1, 0, 0)
        Else
            pos_notch_loop3.SetPrm((a ^ 2), 2 * a * notchWidth(pr.GetData(2, 11)) * pr.GetData(2, 12) / 100, 1, a ^ 2, 2 * a * notchWidth(pr.GetData(2, 11)), 1)
        End If
        pos_notch_loop3.InitZ(vel, vel)

        ' These two blocks run at the full time unit, not at Ts.
        Dim current_delay As New ControlBlock(wd.GetTu)
        Dim samp_hold_2nd As New ControlBlock(wd.GetTu)
        ' Only the low byte of pr(16,3) is tested. For example, 257 Mod 256 = 1 picks the
        ' 0.875-unit delay, while any other low byte picks 1.75 units.
        If pr.GetData(16, 3) Mod 256 = 1 Then
            samp_hold_2nd.SetPrm(1, 0, 0, 1, 8.602969896859207E-05, 0)
            current_delay.SetPrm(wd.GetTu * 0.875)
        Else
            samp_hold_2nd.SetPrm(1, 0, 0, 1, 0.00014736568804805126, 0)
            current_delay.SetPrm(wd.GetTu * 1.75)
        End If
        samp_hold_2nd.InitZ(vel, vel)
        current_delay.InitZ(vel, vel)

        Dim pos_np_ovf_mlt As New ControlBlock(Ts)

        a = pr.GetData(2, 14) * 0.1 * 2 * Math.PI
        b = (pr.GetData(2, 14) + pr.GetData(2, 15)) * 0.1 * 2 * Math.PI
        ' Uses the shaped coefficients only when a·b is positive. This keeps 1/a and 1/b finite
        ' when either parameter product is zero. Example: pr(2,14) = 100 and pr(2,15) = 50 give a
        ' ≈ 62.83 and b ≈ 94.25, so the coefficients are about 2.533e-4, 0.02122 and 1.126e-4.
        If a * b > 0 Then
            pos_np_ovf_mlt.SetPrm(1, 0, (1 / a) ^ 2, 1, 2 / b, (1 / b) ^ 2)
        Else
            pos_np_ovf_mlt.SetPrm(1, 0, 0, 1, 0, 0)
        End If
        pos_np_ovf_mlt.InitZ(phi_tmp, phi_tmp)

        Dim vel_np_ovf_mlt As New ControlBlock(Ts)

        a = pr.GetData(2, 16) * 0.1 * 2 * Math.PI
        b = (pr.GetData(2, 16) + pr.GetData(2, 17)) * 0.1 * 2 * Math.PI
        If a * b > 0 Then
            vel_np_ovf_mlt.SetPrm(1, 0, (1 / a) ^ 2, 1, 2 / b, (1 / b) ^ 2)
        Else
            vel_np_ovf_mlt.SetPrm(1, 0, 0, 1, 0, 0)
        End If
        vel_np_ovf_mlt.InitZ(phi_tmp, phi_tmp)

        Dim pos_dbc_fix_range As New ControlBlock(Ts)
        pos_dbc_fix_range.SetPrm(1, 0, 0, 0, 1, 0)
        pos_dbc_fix_range.InitZ(0, 0)

        Dim range_outcheck1 As New ControlBlock(Ts)
        range_outcheck1.SetPrm(1, 0, 0, 1, pr.GetData(2, 22) * 0.0001, 0)
        range_outcheck1.InitZ(phi_tmp, phi_tmp)

        ' An 8-tap filter on the motor feedback. Its taps are filled by velocityFilterSelect into
        ' vffbbuf, and that buffer is rewritten every time the gain set is re-applied.
        Dim vel_lowpass As New ControlBlockFIR(Ts, 8)
        Dim vffbbuf(7) As Double

        velocityFilterSelect(pr.GetData(1, 3), vffbbuf)
        vel_lowpass.SetPrm(vffbbuf)
        vel_lowpass.InitZ(theta_tmp)

        Dim fforwValueFromDeviation As New ControlBlock(Ts)
        fforwValueFromDeviation.SetPrm(1, 0, 0, 0, 1, 0)
        fforwValueFromDeviation.InitZ(phi_tmp - theta_tmp, theta_conv)

        Dim inertia_ratio As New ControlBlock(Ts)
        ' A negative RealJ means "use the parameter inertia". The plain ratio (100 + pr(0,4))/(100
        ' + RealJ) then becomes exactly 1.
        If RealJ < 0 Then
            RealJ = pr.GetData(0, 4)
        End If
        Dim reso_filter As New ControlBlock(Ts)
        ' The resonance pair is applied only when AntiResoFreq is positive and ResoFreq lies above
        ' it. Example: pr(0,4) = 100, RealJ = 300, ResoFreq = 200 and AntiResoFreq = 100 give a =
        ' 200/400 × 4 = 2; without resonance it would be 0.5.
        If AntiResoFreq > 0 And ResoFreq > AntiResoFreq Then
            a = (100 + pr.GetData(0, 4)) / (100 + RealJ) * (ResoFreq / AntiResoFreq) ^ 2
            inertia_ratio.SetPrm(a, 0, 0, 0, 1, 0)
            reso_filter.SetPrm((2 * Math.PI * AntiResoFreq) ^ 2, 0, 1, (2 * Math.PI * ResoFreq) ^ 2, 0, 1)
        Else
            a = (100 + pr.GetData(0, 4)) / (100 + RealJ)
            inertia_ratio.SetPrm(a, 0, 0, 0, 1, 0)
            reso_filter.SetPrm(1, 0, 0, 1, 0, 0)
        End If
        inertia_ratio.InitZ(vel, theta_tmp)
        reso_filter.InitZ(theta_tmp, theta_tmp)

        ' Sample 0 is left as the initial state. Each later sample advances GetTn time units of
        ' two sub-steps each, with the command phi_tmp held constant throughout.
        For i As Double = 1 To wd.GetNum - 1

            a = 2 * Math.PI / 60
            phi_tmp = wd.GetData(3, CInt(i)) * a
            For j = 0 To wd.GetTn - 1
                For l = 0 To 1
                    Dim iGainSel2nd As Integer
                    ' Gain selection is re-evaluated every sub-step. It is given the command and
                    ' the current motor value.
                    iGainSel2nd = Gain2ndSel(iGainSel, phi_tmp, theta_tmp, pr)

                    ' The flag is true only on the sub-step where the selection actually flips.
                    ' That sub-step is when the feedback filter gets re-seeded.
                    If iGainSel2nd <> iGainSel Then
                        iGainSel = iGainSel2nd
                        gainSel_changed = True
                    Else
                        gainSel_changed = False
                    End If

                    ' Selection 1 applies the second parameter set (1,5) to (1,9); any other value
                    ' re-applies the first set (1,0) to (1,4). With the 10000 case, pos_k_1st's
                    ' state is zeroed on every sub-step, not only at a switch.
                    If iGainSel = 1 Then
                        pos_pdff.SetPrm(pr.GetData(1, 5) * 0.1, 0, 0, 1, 0, 0)
                        Select Case pr.GetData(1, 7)
                            Case 9999
                                pos_k_1st.SetPrm(pr.GetData(1, 6) * 0.1 * 2 * Math.PI / 1.0E+12, pr.GetData(1, 6) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
                            Case 10000
                                pos_k_1st.SetPrm(pr.GetData(1, 6) * 0.1 * 2 * Math.PI, 0, 0, 1, 0, 0)
                                pos_k_1st.InitZ(0, 0)
                            Case Else
                                pos_k_1st.SetPrm(pr.GetData(1, 6) * 0.1 * 2 * Math.PI / (pr.GetData(1, 7) / 10000.0), pr.GetData(1, 6) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
                        End Select

                        velocityFilterSelect(pr.GetData(1, 8), vffbbuf)
                        vel_lowpass.SetPrm(vffbbuf)

                        a = pr.GetData(1, 9) / 100000
                        a += Ts / 2
                        pos_p_loop.SetPrm(1, 0, 0, 1, a, 0)

                    Else
                        pos_pdff.SetPrm(pr.GetData(1, 0) * 0.1, 0, 0, 1, 0, 0)
                        Select Case pr.GetData(1, 2)
                            Case 9999
                                pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI / 1.0E+12, pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
                            Case 10000
                                pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0, 0)
                                pos_k_1st.InitZ(0, 0)
                            Case Else
                                pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI / (pr.GetData(1, 2) / 10000.0), pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
                        End Select

                        velocityFilterSelect(pr.GetData(1, 3), vffbbuf)
                        vel_lowpass.SetPrm(vffbbuf)

                        a = pr.GetData(1, 4) / 100000
                        a += Ts / 2
                        pos_p_loop.SetPrm(1, 0, 0, 1, a, 0)

                    End If

                    ' The command passes through range_outcheck1, then the two shaping blocks,
                    ' then velocity feed-forward. The shaped deviation passes through gainSel and
                    ' pos_pdff and is added to the reference. theta_conv, by contrast, comes from
                    ' the unshaped deviation.
                    theta_conv = fforwValueFromDeviation.GetResult(phi_tmp - theta_tmp)
                    phi_ref = range_outcheck1.GetResult(phi_tmp)
                    phi_cmd = pos_np_ovf_mlt.GetResult(phi_ref)
                    phi_cmd = vel_np_ovf_mlt.GetResult(phi_cmd)
                    theta_ref = pos_vff.GetResult(phi_cmd)
                    phi_conv = gainSel.GetResult(phi_cmd - theta_tmp)
                    theta_ref += pos_pdff.GetResult(phi_conv)
                    ' On a switch, the FIR state is re-seeded with the raw motor value, and that
                    ' raw value is used directly. This avoids mixing old filter history with the
                    ' new taps.
                    If gainSel_changed = True Then
                        vel_lowpass.InitZ(theta_tmp)
                        posiError_prev = theta_tmp
                    Else
                        posiError_prev = vel_lowpass.GetResult(theta_tmp)
                    End If
                    ' The error uses the filtered feedback. The observer path is driven by the
                    ' reference alone and added after pos_k_1st, and the sum then runs through the
                    ' p loop, the four notches and the current delay.
                    posiError_FB = theta_ref - posiError_prev
                    vel = pos_k_1st.GetResult(posiError_FB)
                    vel += vel_observer.GetResult(theta_ref)
                    vel = pos_p_loop.GetResult(vel)
                    vel = pos_notch_loop0.GetResult(vel)
                    vel = pos_notch_loop1.GetResult(vel)
                    vel = pos_notch_loop2.GetResult(vel)
                    vel = pos_notch_loop3.GetResult(vel)
                    vel = current_delay.GetResult(vel)

                    ' The plant model produces the new motor value. That value closes the loop on
                    ' the next sub-step's error and gain selection.
                    theta_tmp = inertia_ratio.GetResult(vel)
                    theta_tmp = reso_filter.GetResult(theta_tmp)
                Next
            Next


            a = 2 * Math.PI / 60
            ' Converts back to per-minute units. Channel 3 is rewritten with the unchanged
            ' command.
            wd.SetData(0, CInt(i), theta_tmp / a)
            wd.SetData(3, CInt(i), phi_tmp / a)

            a = 10 ^ 6 / pr.GetData(16, 12) / (100 + pr.GetData(0, 4))
            wd.SetData(1, CInt(i), vel / a)

            a = 2 * Math.PI / EGRatio
            wd.SetData(2, CInt(i), theta_conv / a)
        Next

        ' An odd GetTp picks the second gain set for the response calculation, independently of
        ' the last selection made in the time loop. GetTp \ 2 then picks how many loop stages are
        ' included, from 1 to 4.
        If fd.GetTp Mod 2 = 1 Then
            pos_pdff.SetPrm(pr.GetData(1, 5) * 0.1, 0, 0, 1, 0, 0)
            Select Case pr.GetData(1, 7)
                Case 9999
                    pos_k_1st.SetPrm(pr.GetData(1, 6) * 0.1 * 2 * Math.PI / 1.0E+12, pr.GetData(1, 6) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
                Case 10000
                    pos_k_1st.SetPrm(pr.GetData(1, 6) * 0.1 * 2 * Math.PI, 0, 0, 1, 0, 0)
                    pos_k_1st.InitZ(0, 0)
                Case Else
                    pos_k_1st.SetPrm(pr.GetData(1, 6) * 0.1 * 2 * Math.PI / (pr.GetData(1, 7) / 10000.0), pr.GetData(1, 6) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
            End Select

            velocityFilterSelect(pr.GetData(1, 8), vffbbuf)
            vel_lowpass.SetPrm(vffbbuf)

            a = pr.GetData(1, 9) / 100000
            a += Ts / 2
            pos_p_loop.SetPrm(1, 0, 0, 1, a, 0)

        Else
            pos_pdff.SetPrm(pr.GetData(1, 0) * 0.1, 0, 0, 1, 0, 0)
            Select Case pr.GetData(1, 2)
                Case 9999
                    pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI / 1.0E+12, pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
                Case 10000
                    pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0, 0)
                    pos_k_1st.InitZ(0, 0)
                Case Else
                    pos_k_1st.SetPrm(pr.GetData(1, 1) * 0.1 * 2 * Math.PI / (pr.GetData(1, 2) / 10000.0), pr.GetData(1, 1) * 0.1 * 2 * Math.PI, 0, 0, 1, 0)
            End Select

            velocityFilterSelect(pr.GetData(1, 3), vffbbuf)
            vel_lowpass.SetPrm(vffbbuf)

            a = pr.GetData(1, 4) / 100000
            a += Ts / 2
            pos_p_loop.SetPrm(1, 0, 0, 1, a, 0)

        End If

        Dim w As Double
        Dim resultVal, ftmp, oneStepDelay As Complex

        For i As Integer = 0 To fd.GetNum - 1
            w = fd.GetFreq(i)
            ' The complex factor e^(−j2πwTs), one sub-step of delay, with w taken in cycles per
            ' second.
            oneStepDelay = New Complex(Math.Cos(2.0 * Math.PI * w * Ts), -Math.Sin(2.0 * Math.PI * w * Ts))

            ' Every level starts from the plant response: the inertia ratio times the resonance
            ' filter.
            resultVal = New Complex(inertia_ratio.GetResponse(w))
            resultVal.mul(reso_filter.GetResponse(w))

            ' Level 1 and above form the velocity open loop: the controller blocks, both delays
            ' and the feedback FIR.
            If fd.GetTp \ 2 >= 1 Then
                resultVal.mul(pos_k_1st.GetResponse(w))
                resultVal.mul(pos_p_loop.GetResponse(w))
                resultVal.mul(pos_notch_loop0.GetResponse(w))
                resultVal.mul(pos_notch_loop1.GetResponse(w))
                resultVal.mul(pos_notch_loop2.GetResponse(w))
                resultVal.mul(pos_notch_loop3.GetResponse(w))
                resultVal.mul(current_delay.GetResponse(w))
                resultVal.mul(oneStepDelay)
                resultVal.mul(vel_lowpass.GetResponse(w))
            End If

            ' Level 2 closes the velocity loop as G/(1+G) and divides out the FIR response,
            ' because the filter sits only in the feedback path. The loop computes vel = k·(ref −
            ' fb) + obs·ref = k·(ref·(1 + obs/k) − fb), which is where the factor 1 + obs/k comes
            ' from.
            If fd.GetTp \ 2 >= 2 Then
                ftmp = New Complex(resultVal)
                ftmp.add(New Complex(1, 0))
                resultVal.div(ftmp)
                resultVal.div(vel_lowpass.GetResponse(w))
                ftmp = vel_observer.GetResponse(w)
                ftmp.div(pos_k_1st.GetResponse(w))
                ftmp.add(New Complex(1, 0))
                resultVal.mul(ftmp)
            End If

            ' Level 3 adds the position forward path: pos_pdff, gainSel and a further sub-step
            ' delay.
            If fd.GetTp \ 2 >= 3 Then
                resultVal.mul(pos_pdff.GetResponse(w))
                resultVal.mul(gainSel.GetResponse(w))
                resultVal.mul(oneStepDelay)

            End If

            ' Level 4 closes the position loop. Velocity feed-forward is folded in as 1 +
            ' vff·jω/pdff, since theta_ref is the sum of the feed-forward term and the pdff term.
            ' The three command-shaping blocks are then applied in series.
            If fd.GetTp \ 2 >= 4 Then
                ftmp = New Complex(resultVal)
                ftmp.add(New Complex(1, 0))
                resultVal.div(ftmp)
                ftmp = New Complex(pos_vff.GetResponse(w))
                ftmp.mul(New Complex(0, 2 * Math.PI * w))
                ftmp.div(pos_pdff.GetResponse(w))
                ftmp.add(New Complex(1, 0))
                resultVal.mul(ftmp)
                resultVal.mul(range_outcheck1.GetResponse(w))
                resultVal.mul(pos_np_ovf_mlt.GetResponse(w))
                resultVal.mul(vel_np_ovf_mlt.GetResponse(w))
            End If

            ' Channel 0 receives the gain and channel 1 the phase, as computed by Complex.
            fd.SetData(0, i, resultVal.gain)
            fd.SetData(1, i, resultVal.phase)
        Next

    End Sub

    ''' <summary>
    ''' Returns 0 for the first gain set and 1 for the second. Both speeds are first converted back
    ''' to per-minute units so they compare directly with the threshold parameters. Switching is
    ''' active only when pr(1,14) = 1; otherwise, or for an unlisted mode, the result is 0.
    ''' </summary>
    Private Function Gain2ndSel(ByVal is2nd As Integer, ByVal cmdVel As Double, ByVal motorVel As Double, ByVal pr As Parameters) As Integer
        Dim intervalCmd As Double

        intervalCmd = 2 * Math.PI / 60
        cmdVel /= intervalCmd
        motorVel /= intervalCmd

        If pr.GetData(1, 14) = 1 Then
            Select Case pr.GetData(1, 15)
                ' Mode 10: from set 0, a nonzero command switches to set 1 at once. While in set
                ' 1, zero-command sub-steps are counted, and the function returns to 0 once the
                ' count reaches pr(1,16) and the motor lies strictly within ±(pr(1,17) −
                ' pr(1,18)). The counter is not capped in this mode.
                Case 10
                    If is2nd = 0 Then
                        If cmdVel <> 0 Then
                            gsTimer = 0
                            Return 1
                        Else
                            Return 0
                        End If
                    ElseIf cmdVel = 0 Then
                        gsTimer += 1
                    Else
                        gsTimer = 0
                    End If

                    If gsTimer >= pr.GetData(1, 16) _
                        AndAlso (motorVel < (pr.GetData(1, 17) - pr.GetData(1, 18)) _
                        And motorVel > -(pr.GetData(1, 17) - pr.GetData(1, 18))) Then

                        Return 0
                    Else

                        Return 1
                    End If

                ' Mode 7 ignores the current set. Any nonzero command gives 1; zero commands are
                ' counted, and the counter is held at pr(1,16) once reached. With pr(1,16) = 4,
                ' the fourth consecutive zero-command sub-step returns 0.
                Case 7
                    If cmdVel <> 0 Then
                        gsTimer = 0
                        Return 1
                    Else
                        gsTimer += 1
                    End If

                    If gsTimer >= pr.GetData(1, 16) Then
                        gsTimer = pr.GetData(1, 16)
                        Return 0
                    Else
                        Return 1
                    End If
                Case 5
                    ' Mode 5 compares the command magnitude with pr(1,17) − pr(1,18). With 100 and
                    ' 10 the threshold is 90: a command of 95 gives 1 and resets the count, while
                    ' a command of 50 is counted toward returning 0.
                    If cmdVel >= (pr.GetData(1, 17) - pr.GetData(1, 18)) _
                        Or cmdVel <= -(pr.GetData(1, 17) - pr.GetData(1, 18)) Then

                        gsTimer = 0
                        Return 1
                    Else
                        gsTimer += 1
                    End If

                    If gsTimer >= pr.GetData(1, 16) Then
                        gsTimer = pr.GetData(1, 16)
                        Return 0
                    Else
                        Return 1
                    End If
                Case 1
                    Return 1
                Case 0
                    Return 0
            End Select
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Fills the eight FIR taps for filter setting prm. All taps are cleared first, so the unused
    ''' ones are zero. Settings 1 to 5 give taps summing to 8 and setting 0 a single tap of 1; any
    ''' other setting leaves every tap zero.
    ''' </summary>
    Private Sub velocityFilterSelect(ByVal prm As Integer, ByVal a() As Double)
        For i As Integer = 0 To 7
            a(i) = 0
        Next

        Select Case prm

            Case 0
                a(0) = 1
            Case 1
                a(0) = 6
                a(1) = 2
            Case 2
                a(0) = 4
                a(1) = 3
                a(2) = 1
            Case 3
                a(0) = 4
                a(1) = 2
                a(2) = 1
                a(3) = 1
            Case 4
                a(0) = 2
                a(1) = 2
                a(2) = 2
                a(3) = 2
            Case 5
                a(0) = 1
                a(1) = 1
                a(2) = 1
                a(3) = 1
                a(4) = 1
                a(5) = 1
                a(6) = 1
                a(7) = 1
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Copies one response into another. For level 1, fc is read as gain in dB and phase in
    ''' degrees, rebuilt as a complex G and written as G/(1 − G). Levels 0, 2, 3 and 4 copy both
    ''' channels unchanged, and any other level leaves fo untouched.
    ''' </summary>
    Public Sub exchangeFFTData(ByVal fc As FFTData, ByRef fo As FFTData)
        Dim i, j As Integer

        Select Case fc.GetTp \ 2
            Case 1
                For i = 0 To fc.GetNum - 1
                    Dim gain, phase As Double
                    gain = (10 ^ (fc.GetData(0, i) / 20))
                    phase = fc.GetData(1, i) * Math.PI / 180
                    Dim gs, gso As Complex
                    gs = New Complex(gain * Math.Cos(phase), gain * Math.Sin(phase))
                    gso = New Complex(gs)
                    ' Negates gs and adds 1, giving the denominator 1 − G; gs itself is then
                    ' divided by it.
                    gso.minus()
                    gso.add(New Complex(1, 0))
                    gs.div(gso)
                    fo.SetData(0, i, gs.gain)
                    fo.SetData(1, i, gs.phase)

                Next
            Case 0, 2, 3, 4
                For i = 0 To fc.GetNum - 1
                    For j = 0 To 1
                        fo.SetData(j, i, fc.GetData(j, i))
                    Next
                Next
        End Select

    End Sub

    Public Function GetVersion() As String
        ' Reports the version of the assembly that contains this class.
        Return My.Application.Info.Version.ToString()
    End Function

End Class

    ''' <summary>
    ''' Holds four channels of samples at a fixed spacing, where the sample interval Ts is the time
    ''' unit times the number of time units per sample.
    ''' </summary>
    Public Class WaveData
    Private timeUnit As Double
    Private timeNumber As Integer
    Private number As Integer
    Private Ts As Double
    Private data(,) As Double

    Public Sub New(ByVal tu As Double, ByVal tn As Integer, ByVal num As Integer)
        timeUnit = tu
        timeNumber = tn
        Ts = timeUnit * timeNumber
        number = num
        ' With num of zero or less, no array is allocated. The index checks in SetData and GetData
        ' then reject every i, so the array is never touched.
        If number > 0 Then
            ReDim data(3, number - 1)
        End If
    End Sub

    Public Sub SetData(ByVal ch As Integer, ByVal i As Integer, ByVal d As Double)
        ' Out-of-range channels or indexes are silently ignored on write, and GetData returns 0
        ' for them.
        If (ch >= 0 And ch <= 3) AndAlso (i >= 0 And i <= number - 1) Then
            data(ch, i) = d
        End If
    End Sub

    Public Function GetData(ByVal ch As Integer, ByVal i As Integer) As Double
        If (ch >= 0 And ch <= 3) AndAlso (i >= 0 And i <= number - 1) Then
            Return data(ch, i)
        Else
            Return 0
        End If
    End Function

    Public Function GetTime(ByVal i As Integer) As Double
        If (i >= 0 And i <= number - 1) Then
            ' Time is the index times the sample interval. For example, tu = 0.001 and tn = 5 put
            ' sample 3 at 0.015.
            Return i * Ts
        Else
            Return 0
        End If
    End Function

    Public Function GetTs() As Double
        Return Ts
    End Function
    Public Function GetTn() As Integer
        Return timeNumber
    End Function
    Public Function GetTu() As Double
        Return timeUnit
    End Function

    ''' <summary>
    ''' The count is returned as a Double, which is why SimMotorExecute iterates with a Double and
    ''' converts with CInt.
    ''' </summary>
    Public Function GetNum() As Double
        Return number
    End Function
End Class

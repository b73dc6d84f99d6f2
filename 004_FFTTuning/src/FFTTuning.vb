''' <summary>
''' Picks controller gains, a tf setting and notch frequencies from one recorded Input/Output pair.
''' Exec validates the public parameters. calc_fftdata then turns the pair into a smoothed load
''' response and an inertia value Jall. gain_search uses both to try every tf_set entry with every
''' notch candidate, keeping the highest stable frequency index. Results go to the best_* fields,
''' Rout, the Freq/Gain/Phase arrays and fp_num/fz_num. debug_out runs after each stage; when
''' test_mode equals that stage's number, it copies the current spectrum into the result fields and
''' the run stops there.
''' </summary>
Public Class FFTTuning
    'parameters
    Public jm0 As Double = 0.000013500000000000001
    Public Trq0 As Double = 0.64
    ''' <summary>
    ''' Used only as a factor in the coef frequency cap in gain_search.
    ''' </summary>
    Public EnP As Integer = 131072
    ''' <summary>
    ''' Zero means Jall is estimated from the measured response; a positive value fixes Jall at jm0
    ''' * (1 + Rin), so 0.5 gives 1.5 * jm0.
    ''' </summary>
    Public Rin As Double = 0.0
    Public T_tf0 As Double = 0.0
    Public Td0 As Double = 0.0001666
    Public Td As Double = 0.0000833
    Public ctrl_mode As Integer = 2
    ''' <summary>
    ''' Sample period handed to every FreqSeries built from Input and Output, and used in the
    ''' tf_to_q formula.
    ''' </summary>
    Public Ts As Double = 0.0000833
    ''' <summary>
    ''' Overwritten by the constructor, so this initial value only matters before New has run.
    ''' </summary>
    Public Length As Integer = 4096

    Public Input() As Double
    Public Output() As Double
    'result
    Public sel_num As Integer = 2
    ''' <summary>
    ''' Zero is a normal run; any value equal to a debug_out stage number makes that stage publish
    ''' its spectrum and stop the run.
    ''' </summary>
    Public test_mode As Integer = 0
    Public best_kp As Integer = 0
    Public best_kvp As Integer = 0
    Public best_ti As Integer = 0
    Public best_tf As Integer = 0
    Public best_notch_f1 As Integer = 0
    Public best_notch_f2 As Integer = 0
    Public Rout As Integer = 0
    Public Freq() As Double
    Public Gain() As Double
    Public Phase() As Double
    Public fp_num() As Integer
    Public fz_num() As Integer
    ''' <summary>
    ''' Count of valid entries in fp_num and fz_num; gain_search reads it to decode the chosen notch
    ''' index.
    ''' </summary>
    Public dim_fpfz As Integer = 0
   
    'internal variables
    Private load_response As FreqSeries
    ''' <summary>
    ''' Sizes fp_num and fz_num, the limit on resonance searches, and the pole_max squared scratch
    ''' arrays in gain_search.
    ''' </summary>
    Private pole_max As Integer
    ''' <summary>
    ''' Set by calc_fftdata and read by gain_search and debug_out, so it must be filled before the
    ''' search runs.
    ''' </summary>
    Private Jall As Double = 0.0
    ''' <summary>
    ''' Candidate tf values; gain_search multiplies each one by 0.00001 to get seconds, so 5 becomes
    ''' 0.00005 and 2500 becomes 0.025.
    ''' </summary>
    Private tf_set As Integer() = New Integer() {5, 10, 15, 20, 25, 30, 40, 50, 60, 70, 80, 90, 100, 120, 150, _
                                                 200, 250, 300, 400, 500, 600, 700, 800, 900, 1000, 2500}

    Public Sub New(ByVal dn As Integer, ByVal pn As Integer)
        ' Both sizes must be positive to be used; otherwise both fall back together to 4096 points
        ' and 16 poles.
        If dn > 0 And pn > 0 Then
            Length = dn
            pole_max = pn
        Else
            Length = 4096
            pole_max = 16
        End If

        ReDim Input(Length - 1)
        ReDim Output(Length - 1)
        ReDim Freq(Length - 1)
        ReDim Gain(Length - 1)
        ReDim Phase(Length - 1)
        For i As Integer = 0 To Length - 1
            Input(i) = 0.0
            Output(i) = 0.0
            Freq(i) = 0.0
            Gain(i) = 0.0
            Phase(i) = 0.0
        Next
        ' Holds pole_max entries, and debug_out fills them from the chosen spectrum's pole and
        ' zero indices.
        ReDim fp_num(pole_max - 1)
        ReDim fz_num(pole_max - 1)
        For i As Integer = 0 To pole_max - 1
            fp_num(i) = 0
            fz_num(i) = 0
        Next
    End Sub

    Public Shared Function GetVersion() As String
        ' Returns the version of the running application assembly, not a version kept by this
        ' class.
        Return My.Application.Info.Version.ToString
    End Function

    ''' <summary>
    ''' Error codes are layered: 1 to 10 come from ParameterCheck, 257 and up from calc_fftdata, 513
    ''' and up from gain_search. A negative stage result means debug_out stopped the run on purpose,
    ''' and that is reported as 0.
    ''' </summary>
    Public Function Exec() As Integer
        Dim status As Integer

        status = ParameterCheck()
        If status > 0 Then
            Exec = status + 0
            Exit Function
        End If
        status = calc_fftdata()
        If status > 0 Then
            Exec = status + 256
            Exit Function
        ElseIf status < 0 Then
            Exec = 0
            Exit Function
        End If
        status = gain_search()
        If status > 0 Then
            Exec = status + 512
            Exit Function
        ElseIf status < 0 Then
            Exec = 0
            Exit Function
        End If

        Exec = 0
    End Function

    ''' <summary>
    ''' Checks fields in declaration order and returns the code of the first failure. Rin and T_tf0
    ''' may be zero, while Td0, Td and Ts must be strictly positive.
    ''' </summary>
    Public Function ParameterCheck() As Integer
        If Me.jm0 <= 0.0 Then
            Return 1
        End If

        If Me.Trq0 <= 0.0 Then
            Return 2
        End If

        If Me.EnP <= 0 Then
            Return 3
        End If

        If Me.Rin < 0.0 Then
            Return 4
        End If

        If Me.T_tf0 < 0.0 Then
            Return 5
        End If

        If Me.Td0 <= 0.0 Then
            Return 6
        End If

        If Me.Td <= 0.0 Then
            Return 7
        End If

        If Me.ctrl_mode < 0 Then
            Return 8
        End If

        If Me.Ts <= 0.0 Then
            Return 9
        End If

        If Me.sel_num < 0 Or Me.sel_num > 2 Then
            Return 10
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Divides the output spectrum by the input spectrum to get the measured response. It then
    ''' divides out a mode-0 series built from Td0 and a mode-1 series built from T_tf0. The result
    ''' is smoothed, resonances are searched, the smoother is retuned, and a fresh copy is smoothed
    ''' and searched again. Returns 0, or minus test_mode when a debug stage stops the run.
    ''' </summary>
    Private Function calc_fftdata() As Integer
        Dim in_fs As New FreqSeries(Me.Input, Me.Ts)
        Dim out_fs As FreqSeries
        Dim filter As FreqSeries
        Dim offset As FreqSeries
        Dim load_response_before As FreqSeries

        If debug_out(1, in_fs, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        out_fs = New FreqSeries(Me.Output, Me.Ts)

        If debug_out(2, out_fs, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        ' Copied first so that out_fs itself is left unchanged by the division.
        load_response_before = New FreqSeries(out_fs)
        load_response_before.fdiv(in_fs)

        If debug_out(3, load_response_before, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        filter = New FreqSeries(0, Me.Td0, load_response_before)

        If debug_out(4, filter, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        offset = New FreqSeries(1, Me.T_tf0, load_response_before)

        If debug_out(5, offset, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        ' Works on a copy, so load_response_before stays available to build filter and offset.
        load_response = New FreqSeries(load_response_before)
        load_response.fdiv(filter)
        load_response.fdiv(offset)

        If debug_out(6, load_response, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        ' sm1 is built from the unsmoothed response and later retuned by resmooth, using the
        ' resonances that sm2 found.
        Dim sm1 As New FreqSmooth(load_response)
        Dim sm2 As New FreqSeries(load_response)

        sm2.smooth(sm1)
        If debug_out(7, sm2, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        sm2.resoSearch(6.0, pole_max, 50.0)

        If debug_out(8, sm2, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        sm1.resmooth(sm2)

        ' Second pass: a fresh copy of the unsmoothed response is smoothed with the retuned sm1,
        ' so smoothing is not applied twice.
        Dim sm4 As New FreqSeries(load_response)
        sm4.smooth(sm1)
        sm4.resoSearch(6.0, pole_max, 50.0)
        load_response = New FreqSeries(sm4)
        ' Jall is set here whether or not load_response estimates it, so gain_search always has a
        ' value.
        If Me.Rin = 0.0 Then
            Me.Jall = load_response.getInertia()
        Else
            Me.Jall = Me.jm0 * (1.0 + Rin)
        End If
        If debug_out(9, load_response, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If
        Return 0
    End Function

    ''' <summary>
    ''' For each tf candidate, the load response is multiplied by the Td and tf series and then by
    ''' each notch candidate. For each of those, a binary search finds the highest stable index. The
    ''' best notch per tf is kept, and the loop over tf stops at the first tf whose limited index is
    ''' lower than the best so far.
    ''' </summary>
    Private Function gain_search() As Integer
        Dim np As New NotchPattern(Me.sel_num, load_response.dim_pz, pole_max)

        Dim best_nsn As Integer = 0
        Dim chosen_nsn As Integer = 0
        Dim best_tf_idx As Integer = 0
        Dim fomin As Integer = 0
        Dim ftrysm() As Integer
        Dim flimitsm() As Integer
        Dim coef As Double
        Dim tf_to_q As Double

        ' One slot per notch candidate; the pole_max squared size must cover np.notch_try.
        ReDim ftrysm(pole_max * pole_max - 1)
        ReDim flimitsm(pole_max * pole_max - 1)

        For j As Integer = 0 To pole_max * pole_max - 1
            ftrysm(j) = 0
            flimitsm(j) = 0
        Next

        For i As Integer = 0 To Me.tf_set.Length - 1
            Dim ss1 As New FreqSeries(load_response)
            Dim fs1 As New FreqSeries(0, Me.Td, ss1)
            If debug_out(10 + i * np.notch_try * 10 + 1, fs1, 0.0, 0.0, 0.0, Me.tf_set(i), 0, np) Then
                Return 0 - test_mode
            End If
            ' tf_set(i) * 0.00001 converts the table entry to seconds; for 100 that is 0.001.
            Dim fs2 As New FreqSeries(1, Me.tf_set(i) * 0.00001, ss1)
            If debug_out(10 + i * np.notch_try * 10 + 2, fs2, 0.0, 0.0, 0.0, Me.tf_set(i), 0, np) Then
                Return 0 - test_mode
            End If
            ss1.fmul(fs1)
            ss1.fmul(fs2)
            If debug_out(10 + i * np.notch_try * 10 + 3, ss1, 0.0, 0.0, 0.0, Me.tf_set(i), 0, np) Then
                Return 0 - test_mode
            End If

            ' Candidate j = 0 means no notch. Values 1 to dim_pz put one notch at pole fp_num(j -
            ' 1). Higher values take a pair of poles from the notch_pair row j - dim_pz - 1.
            For j As Integer = 0 To np.notch_try - 1
                Dim fs3 As FreqSeries
                If j = 0 Then
                    fs3 = New FreqSeries(0, 0.0, 0.0, ss1)
                ElseIf j < 1 + ss1.dim_pz Then
                    fs3 = New FreqSeries(0, ss1.freq(ss1.fp_num(j - 1)), 1.0, ss1)
                Else
                    fs3 = New FreqSeries(0, ss1.freq(ss1.fp_num(np.notch_pair(j - ss1.dim_pz - 1, 0))), 1.0, ss1)
                    fs3.fmul(New FreqSeries(0, ss1.freq(ss1.fp_num(np.notch_pair(j - ss1.dim_pz - 1, 1))), 1.0, ss1))
                End If
                Dim fs4 As New FreqSeries(ss1)
                fs4.fmul(fs3)

                '   <7> entire pattern(with Zp/Np)
                If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10, fs4, 0.0, 0.0, 0.0, Me.tf_set(i), j, np) Then
                    Return 0 - test_mode
                End If
                ' There are 2 * dim_pz + 1 bands alternating between pole and zero indices. With
                ' dim_pz = 1, the bands are 1 to fz0 (load phase -90), fz0 to fp0 (load phase 0),
                ' and fp0 to Length / 4 - 1 (load phase -90).
                Dim ffo_try(0 To 2 * fs4.dim_pz) As Integer
                Dim ffp As Integer
                Dim ffy1 As Integer
                Dim ffy2 As Integer
                For k As Integer = 0 To 2 * fs4.dim_pz
                    If k = 0 Then
                        ffp = 1
                    ElseIf k Mod 2 = 0 Then
                        ' Band edges come from the fp_num and fz_num arrays of fs4.
                        ffp = fs4.fp_num(k / 2 - 1)
                    Else
                        ffp = fs4.fz_num((k - 1) / 2)
                    End If
                    If k = 2 * fs4.dim_pz Then
                        ' The last band ends at a quarter of Length, which is 1023 for 4096
                        ' points.
                        ffy1 = (Length / 4) - 1
                    ElseIf k Mod 2 = 0 Then
                        ffy1 = fs4.fz_num(k / 2)
                    Else
                        ffy1 = fs4.fp_num((k - 1) / 2)
                    End If

                    Dim load_phase As Double
                    If k Mod 2 = 0 Then
                        load_phase = -90.0
                    Else
                        load_phase = 0.0
                    End If
                    Dim fs1_nyq As Double = fs1.data(ffp).phase()
                    Dim fs2_nyq As Double = fs2.data(ffp).phase()
                    Dim fs3_nyq As Double = fs3.data(ffp).phase()
                    ' Total phase is the band's load phase plus the three model phases at that
                    ' index; -175 degrees is the limit used below.
                    Dim ph_total_ffp As Double = load_phase + fs1_nyq + fs2_nyq + fs3_nyq

                    fs1_nyq = fs1.data(ffy1).phase()
                    fs2_nyq = fs2.data(ffy1).phase()
                    fs3_nyq = fs3.data(ffy1).phase()
                    Dim ph_total_ffy1 As Double = load_phase + fs1_nyq + fs2_nyq + fs3_nyq

                    '   <8> find lowest freq. that has gain above "gmini"
                    Dim analysis_state As Integer

                    ' State 0: still above -175 at the band's top, so no crossing. State 2:
                    ' already below at the band's bottom. State 1: the phase crosses inside the
                    ' band, and the scan keeps the last index before it drops, clamped to be no
                    ' lower than ffp.
                    If ph_total_ffy1 >= -175.0 Then
                        analysis_state = 0
                        flimitsm(k) = -1
                    ElseIf ph_total_ffp <= -175.0 Then
                        analysis_state = 2
                        flimitsm(k) = -2
                    Else
                        analysis_state = 1
                        flimitsm(k) = ffy1
                        Dim qq As Integer
                        For qq = ffp To ffy1
                            fs1_nyq = fs1.data(qq).phase()
                            fs2_nyq = fs2.data(qq).phase()
                            fs3_nyq = fs3.data(qq).phase()
                            Dim phq As Double = load_phase + fs1_nyq + fs2_nyq + fs3_nyq
                            If phq < -175.0 Then
                                flimitsm(k) = qq - 1
                                If flimitsm(k) >= ffp Then
                                    Exit For
                                Else
                                    flimitsm(k) = ffp
                                    Exit For
                                End If
                            End If
                        Next qq
                    End If
                    Select Case analysis_state
                        Case 0
                            ' A band with no crossing allows up to half of Length minus one, 2047
                            ' for 4096 points.
                            ffo_try(k) = (Length / 2) - 1
                        Case Else
                            ' The limit index is raised to the band's gain peak when that lies
                            ' higher.
                            Dim ffy00 As Integer = fs4.gmax_i(ffp, ffy1)
                            If flimitsm(k) < ffy00 Then
                                flimitsm(k) = ffy00
                            End If
                            ' Treating gain as decibels, the limit gain is turned into a ratio: a
                            ' gain of -10 gives q1 = 1 and gmini = 10. This is divided by 2 pi
                            ' Jall and mapped back to an index.
                            Dim q1 As Double = (10.0 - fs4.data(flimitsm(k)).gain()) / 20.0
                            Dim gmini As Double = Math.Pow(10.0, q1)
                            Dim g1 As Double = gmini / (2.0 * Math.PI * Me.Jall)
                            ffo_try(k) = fs4.get_i(g1)
                    End Select
                Next k

                '   <9> the most unstable point
                ffy2 = ffo_try(0)
                For k As Integer = 1 To ffo_try.Length - 1
                    If ffy2 > ffo_try(k) Then
                        ffy2 = ffo_try(k)
                    End If
                Next k

                If ffy2 < 1 Then
                    ftrysm(j) = 0
                    Continue For
                End If

                '   <10> find max. kvp
                Dim high As Integer = 1
                Dim mid As Integer
                Dim low As Integer = ffy2
                mid = (high + low) / 2
                While (1)
                    Dim ss_test As New FreqSeries(fs4)
                    Dim wg As Double = ss_test.freq(mid) * 2.0 * Math.PI
                    ss_test.fmul(wg * Me.Jall)
                    If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 1, ss_test, 0.0, ss_test.freq(mid), 0.0, Me.tf_set(i), j, np) Then
                        Return 0 - test_mode
                    End If
                    ss_test.fclosed()
                    If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 2, ss_test, 0.0, ss_test.freq(mid), 0.0, Me.tf_set(i), j, np) Then
                        Return 0 - test_mode
                    End If
                    ' ctrl_mode 1 and above add a series built from ki = wg / 4 and close the loop
                    ' again. Mode 2 and above also divide by a series built at the first closed
                    ' loop's cutoff frequency, then by one series per remaining pole.
                    If Me.ctrl_mode >= 1 Then
                        Dim ki As Double = wg / 4.0
                        Dim fs5 As New FreqSeries(2, ki, ss_test)
                        ss_test.fmul(fs5)
                        If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 3, ss_test, ki, ss_test.freq(mid), 0.0, Me.tf_set(i), j, np) Then
                            Return 0 - test_mode
                        End If
                        ss_test.fclosed()
                        If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 4, ss_test, ki, ss_test.freq(mid), 0.0, Me.tf_set(i), j, np) Then
                            Return 0 - test_mode
                        End If
                        If Me.ctrl_mode >= 2 Then
                            Dim fcutoff As Double = ss_test.freq(ss_test.cutoff_i())
                            Dim fs6 As New FreqSeries(1, 1.0 / (2.0 * Math.PI * fcutoff), ss_test)
                            ss_test.fdiv(fs6)
                            If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 5, ss_test, ki, ss_test.freq(mid), 0.0, Me.tf_set(i), j, np) Then
                                Return 0 - test_mode
                            End If
                            If ss_test.dim_pz > 0 Then
                                For p As Integer = 0 To ss_test.dim_pz - 1
                                    Dim fs7 As New FreqSeries(p, ss_test)
                                    ss_test.fdiv(fs7)
                                Next p
                            End If
                            If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 6, ss_test, ki, ss_test.freq(mid), 0.0, Me.tf_set(i), j, np) Then
                                Return 0 - test_mode
                            End If
                        End If
                    End If

                    Dim peak As Double = ss_test.gmax(1, (ss_test.Length / 2) - 1)
                    Dim gmax As Double
                    ' Only ctrl_mode 2 has a positive limit; any other mode needs a peak below 0.0
                    ' to count as stable.
                    Select Case Me.ctrl_mode
                        Case 2
                            gmax = 2.2788670461367353
                        Case Else
                            gmax = 0.0
                    End Select

                    ' The search ends only when mid reaches high, which happens once low is at
                    ' most high + 1.
                    If mid = high Then  'cf)that means mid = low
                        '   <13> check 1st point(mid=high) if that is best
                        If peak < gmax Then
                            ftrysm(j) = mid
                        Else
                            ftrysm(j) = 0
                        End If
                        If debug_out(10 + i * np.notch_try * 10 + (j + 1) * 10 + 6, ss_test, 0.0, ss_test.freq(ftrysm(j)), 0.0, Me.tf_set(i), j, np) Then
                            Return 0 - test_mode
                        End If
                        Exit While
                    Else
                        If peak < gmax Then
                            high = mid
                            mid = Math.Floor((high + low) / 2)
                        Else
                            low = mid
                            mid = Math.Floor((high + low) / 2)
                        End If
                    End If
                End While
            Next

            ' The highest ftrysm wins. On a tie, a no-notch winner is kept, a single-notch winner
            ' gives way to a later single notch, and a pair winner gives way to a pair whose first
            ' pole index is lower.
            Dim ftry As Integer = ftrysm(0)
            best_nsn = 0
            For m As Integer = 0 To np.notch_try - 1
                If ftry < ftrysm(m) Then
                    best_nsn = m
                    ftry = ftrysm(m)
                ElseIf ftry = ftrysm(m) Then
                    If best_nsn <> 0 Then
                        If best_nsn < 1 + ss1.dim_pz Then
                            If m < 1 + ss1.dim_pz Then
                                best_nsn = m
                                ftry = ftrysm(m)
                            End If
                        Else
                            If np.notch_pair(best_nsn - ss1.dim_pz - 1, 0) > np.notch_pair(m - ss1.dim_pz - 1, 0) Then
                                best_nsn = m
                                ftry = ftrysm(m)
                            End If
                        End If
                    End If
                End If
            Next

            ' For tf = 100 this is 100000 / 100 / 2 pi, about 159.2, quartered to about 39.8.
            Dim fxlimit As Double = 100000.0 / Me.tf_set(i) / (2.0 * Math.PI)
            fxlimit = fxlimit / 4.0 	'"expert" factor
            If ss1.freq(ftry) > fxlimit Then
                ftry = ss1.get_i(fxlimit)
            End If
            If debug_out(10 + i * np.notch_try * 10 + 4, ss1, fxlimit, ss1.freq(ftry), 0.0, Me.tf_set(i), best_nsn, np) Then
                Return 0 - test_mode
            End If
            ' With Ts = 0.0000833 and tf = 100, tf_to_q is about 3.332e-7 / 4.340e-6, roughly
            ' 0.0768.
            tf_to_q = 4.0 * Me.Ts * Me.tf_set(i) * 0.00001 / Math.Pow(Me.Ts + 2.0 * Me.tf_set(i) * 0.00001, 2.0)
            coef = 3.0 * Me.EnP * 16384.0
            ' With default jm0 as Jall, Trq0 = 0.64, EnP = 131072 and tf = 100, coef comes to
            ' about 6.44e9 / 7.68e5, near 8,400.
            coef = coef / (Me.Jall / Me.Trq0 * 1000000.0 * 237.0 * tf_to_q * 2000.0)

            If ss1.freq(ftry) > coef Then
                ftry = ss1.get_i(coef)
            End If
            If debug_out(10 + i * np.notch_try * 10 + 5, ss1, coef, ss1.freq(ftry), 0.0, Me.tf_set(i), best_nsn, np) Then
                Return 0 - test_mode
            End If
            ' Equal results favour the later, larger tf. The first drop ends the loop, so later tf
            ' entries are never tried.
            If fomin <= ftry Then
                fomin = ftry
                best_tf_idx = i
                chosen_nsn = best_nsn
            Else
                Exit For
            End If
        Next

        '    backward 
        best_nsn = chosen_nsn
        ' When test_mode is 0, this copies load_response's frequencies and pole and zero indices
        ' into Freq, fp_num and dim_fpfz. Those arrays are what the lines below read.
        debug_out(0, load_response, 0.0, 0.0, 0.0, 0.0, 0, np)

        '   if kvp is stable, move to positive gain direction.
        best_kvp = Me.Freq(fomin) * 10.0
        best_kp = best_kvp

        If best_kvp > 0.0 Then
            best_ti = 10000.0 / (best_kvp / 10.0)
            If best_ti <= 0 Then
                best_ti = 1
            End If
        Else
            best_ti = 10000
        End If
        best_tf = Me.tf_set(best_tf_idx)

        best_notch_f1 = 0
        best_notch_f2 = 0
        If best_nsn <> 0 Then
            If best_nsn < 1 + Me.dim_fpfz Then
                best_notch_f1 = Me.Freq(Me.fp_num(best_nsn - 1))
            Else
                Dim idx As Integer = best_nsn - (1 + Me.dim_fpfz)
                best_notch_f1 = Me.Freq(Me.fp_num(np.notch_pair(idx, 0)))
                best_notch_f2 = Me.Freq(Me.fp_num(np.notch_pair(idx, 1)))
            End If
        End If

        ' Jall at twice jm0 gives Rout = (2 - 1) * 100 = 100; no excess inertia gives 0.
        If Me.Jall > Me.jm0 Then
            Rout = (((Me.Jall / Me.jm0) - 1.0) * 100.0)
        Else
            Rout = 0
        End If

        ' Rebuilds the chosen model with the winning tf and notch so that stage 10 can publish it.
        Dim ss2 As New FreqSeries(load_response)
        Dim fsr1 As New FreqSeries(0, Me.Td, ss2)
        Dim fsr2 As New FreqSeries(1, Me.tf_set(best_tf_idx) * 0.00001, ss2)
        ss2.fmul(fsr1)
        ss2.fmul(fsr2)
        Dim fsr3 As FreqSeries
        If best_nsn = 0 Then
            fsr3 = New FreqSeries(0, 0.0, 0.0, ss2)
        ElseIf best_nsn < 1 + ss2.dim_pz Then
            fsr3 = New FreqSeries(0, ss2.freq(ss2.fp_num(best_nsn - 1)), 1.0, ss2)
        Else
            fsr3 = New FreqSeries(0, ss2.freq(ss2.fp_num(np.notch_pair(best_nsn - ss2.dim_pz - 1, 0))), 1.0, ss2)
            fsr3.fmul(New FreqSeries(0, ss2.freq(ss2.fp_num(np.notch_pair(best_nsn - ss2.dim_pz - 1, 1))), 1.0, ss2))
        End If
        ss2.fmul(fsr3)

        If debug_out(10, ss2, 0.0, 0.0, 0.0, 0.0, 0, New NotchPattern) Then
            Return 0 - test_mode
        End If

        Return 0
    End Function


    ''' <summary>
    ''' When test_mode equals tm, copies fs's frequency, gain and phase into Freq, Gain and Phase.
    ''' It also copies the passed gains into the best_* fields, recomputes Rout, and decodes nsn
    ''' into notch frequencies the same way gain_search numbers candidates. It then copies fs's pole
    ''' and zero indices, zeroing the unused slots. Returns True only in that case, telling the
    ''' caller to stop.
    ''' </summary>
    Private Function debug_out(ByVal tm As Integer, ByVal fs As FreqSeries, _
                               ByVal kp As Double, ByVal kvp As Double, ByVal ti As Double, ByVal tf As Double, _
                               ByVal nsn As Integer, ByVal np As NotchPattern) As Boolean
        If Me.test_mode = tm Then
            ' The loop runs over Freq's Length entries, so fs must hold at least that many points.
            For j As Integer = 0 To Me.Freq.Length - 1
                Me.Freq(j) = fs.freq(j)
                Me.Gain(j) = fs.data(j).gain
                Me.Phase(j) = fs.data(j).phase
            Next
            best_kp = kp
            best_kvp = kvp
            best_ti = ti
            best_tf = tf
            If Me.Jall > Me.jm0 Then
                Rout = (((Me.Jall / Me.jm0) - 1.0) * 100.0)
            Else
                Rout = 0
            End If
            If nsn = 0 Then
                Me.best_notch_f1 = 0
                Me.best_notch_f2 = 0
            ElseIf nsn < 1 + fs.dim_pz Then
                Me.best_notch_f1 = Me.Freq(fs.fp_num(nsn - 1))
                Me.best_notch_f2 = 0
            Else
                Me.best_notch_f1 = Me.Freq(fs.fp_num(np.notch_pair(nsn - fs.dim_pz - 1, 0)))
                Me.best_notch_f2 = Me.Freq(fs.fp_num(np.notch_pair(nsn - fs.dim_pz - 1, 1)))
            End If

            Me.dim_fpfz = fs.dim_pz
            If Me.dim_fpfz >= 0 Then
                For j As Integer = 0 To fs.fp_num.Length - 1
                    If j < fs.dim_pz Then
                        Me.fp_num(j) = fs.fp_num(j)
                        Me.fz_num(j) = fs.fz_num(j)
                    Else
                        Me.fp_num(j) = 0
                        Me.fz_num(j) = 0
                    End If
                Next
            End If
            debug_out = True
        Else
            debug_out = False
        End If
    End Function
End Class

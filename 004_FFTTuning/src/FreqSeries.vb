''' <summary>
''' Holds a complex frequency response on bins spaced 1/(ts·Length), together with detected
''' antiresonance (zero) and resonance (peak) bin pairs and their estimated depth and peak ratios. A
''' series is built from time samples by an in-place radix-2 FFT, copied, or synthesized as a delay,
''' filter or notch shape on another series' bin grid, and series are combined in place bin by bin
''' with fmul, fdiv and fclosed. resoSearch finds the pairs in the lowest quarter of bins and then
''' runs culcPeakDepth, which reads base0_num, a bin that getInertia sets. FreqSmooth supplies the
''' per-bin half-widths that smooth averages over, NotchPattern enumerates one- and two-element
''' index selections, and SineTable supplies the FFT's twiddle values.
''' </summary>
Public Class FreqSeries

    Public Length As Integer
    Public ts As Double
    Public data As Complex()
    Public freq As Double()

    ''' <summary>
    ''' Number of valid zero/peak pairs; the four pair arrays can be longer than this, and only the
    ''' first dim_pz entries are meaningful.
    ''' </summary>
    Public dim_pz As Integer
    Public fp_num As Integer()
    Public fz_num As Integer()
    Public fp_peak As Double()
    Public fz_depth As Double()
    ''' <summary>
    ''' Reference bin for culcPeakDepth's level; getInertia overwrites it.
    ''' </summary>
    Public base0_num As Integer

    Public Sub New(d As Double(), t As Double)

        Me.Length = d.Length
        Me.ts = t
        Me.dim_pz = 0
        ' With dim_pz = 0 these become one-element arrays, whereas the other constructors ReDim to
        ' dim_pz - 1 and get empty arrays.
        ReDim Me.fp_num(Me.dim_pz)
        ReDim Me.fz_num(Me.dim_pz)
        ReDim Me.fp_peak(Me.dim_pz)
        ReDim Me.fz_depth(Me.dim_pz)

        ' The FFT below needs Length to be a power of two.
        ReDim data(Length - 1)

        ReDim freq(Length - 1)

        For i As Integer = 0 To Length - 1
            ' Bin spacing is 1/(ts·Length); for example, ts = 0.001 s and Length = 1024 give about
            ' 0.977 Hz per bin.
            freq(i) = i / Me.ts / Length
            data(i) = New Complex(d(i), 0.0)
        Next

        Me.base0_num = 0
        fft(Me.data)

    End Sub


    ''' <summary>
    ''' Deep copy: each bin gets a new Complex, so later in-place arithmetic on the copy leaves fs
    ''' unchanged.
    ''' </summary>
    Public Sub New(fs As FreqSeries)

        Me.Length = fs.Length
        Me.ts = fs.ts

        ReDim data(Length - 1)
        ReDim freq(Length - 1)

        Dim i As Integer

        For i = 0 To Length - 1
            Me.freq(i) = fs.freq(i)
            Me.data(i) = New Complex(fs.data(i))
        Next

        Me.dim_pz = fs.dim_pz
        ReDim Me.fp_num(Me.dim_pz - 1)
        ReDim Me.fz_num(Me.dim_pz - 1)
        ReDim Me.fp_peak(Me.dim_pz - 1)
        ReDim Me.fz_depth(Me.dim_pz - 1)

        If Me.dim_pz > 0 Then
            For i = 0 To Me.dim_pz - 1
                Me.fp_num(i) = fs.fp_num(i)
                Me.fz_num(i) = fs.fz_num(i)
                Me.fp_peak(i) = fs.fp_peak(i)
                Me.fz_depth(i) = fs.fz_depth(i)
            Next
        End If
        Me.base0_num = fs.base0_num

    End Sub

    ''' <summary>
    ''' Synthesizes a response on fs's bin grid, scaled by d; only the grid and the pair data are
    ''' taken from fs, not its spectrum.
    ''' </summary>
    Sub New(type As Integer, d As Double, fs As FreqSeries)

        Me.Length = fs.Length
        Me.ts = fs.ts

        Me.dim_pz = fs.dim_pz
        ReDim Me.fp_num(Me.dim_pz - 1)
        ReDim Me.fz_num(Me.dim_pz - 1)
        ReDim Me.fp_peak(Me.dim_pz - 1)
        ReDim Me.fz_depth(Me.dim_pz - 1)
        Dim i As Integer
        If Me.dim_pz > 0 Then
            For i = 0 To Me.dim_pz - 1
                Me.fp_num(i) = fs.fp_num(i)
                Me.fz_num(i) = fs.fz_num(i)
                Me.fp_peak(i) = fs.fp_peak(i)
                Me.fz_depth(i) = fs.fz_depth(i)
            Next
        End If
        Me.base0_num = fs.base0_num

        ReDim data(Length - 1)
        ReDim freq(Length - 1)

        For i = 0 To Length - 1
            Me.freq(i) = i / Me.ts / Length
        Next


        Select Case type
            Case 0 ' delay

                For i = 0 To Length - 1
                    ' Gives e^(-j·2πf·d), a pure delay of d seconds with unit magnitude.
                    Dim ang = 2 * Math.PI * Me.freq(i) * d
                    data(i) = New Complex(Math.Cos(ang), -Math.Sin(ang))
                Next

            Case 1 ' 1st order low pass

                For i = 0 To Length - 1
                    ' Gives 1/(1 + j·2πf·d), a first-order lag with time constant d.
                    Dim c = New Complex(1.0, d * 2 * Math.PI * Me.freq(i))
                    c.cinv()
                    Me.data(i) = New Complex(c)
                Next

            Case 2 ' 1st Order High pass
                For i = 1 To Length - 1
                    ' Gives d/(j·2πf); bin 0 is skipped because 2πf is zero there.
                    Me.data(i) = New Complex(0, -d / (2 * Math.PI * freq(i)))
                Next
                ' Bin 0 takes bin 1's value, so there is no division by zero at DC.
                Me.data(0) = New Complex(Me.data(1))

            Case 3 ' Integrator
                For i = 1 To Length - 1
                    ' Gives j·2πf·d; bin 0 again copies bin 1.
                    Me.data(i) = New Complex(0, d * 2 * Math.PI * Me.freq(i))
                Next
                Me.data(0) = New Complex(Me.data(1))

            Case Else ' through
                For i = 0 To Length - 1
                    Me.data(i) = New Complex(1, 0)
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Builds (w² - ω²)/(w² - ω² + j·2ζwω) with w = 2πf on fs's grid; a non-positive f falls
    ''' through to unity.
    ''' </summary>
    Sub New(type As Integer, f As Double, zeta As Double, fs As FreqSeries)

        Me.Length = fs.Length
        Me.ts = fs.ts

        Me.dim_pz = fs.dim_pz
        ReDim Me.fp_num(Me.dim_pz - 1)
        ReDim Me.fz_num(Me.dim_pz - 1)
        ReDim Me.fp_peak(Me.dim_pz - 1)
        ReDim Me.fz_depth(Me.dim_pz - 1)
        Dim i As Integer
        If Me.dim_pz > 0 Then
            For i = 0 To Me.dim_pz - 1
                Me.fp_num(i) = fs.fp_num(i)
                Me.fz_num(i) = fs.fz_num(i)
                Me.fp_peak(i) = fs.fp_peak(i)
                Me.fz_depth(i) = fs.fz_depth(i)
            Next
        End If
        Me.base0_num = fs.base0_num

        ReDim data(Length - 1)
        ReDim freq(Length - 1)

        If f <= 0 Then type = 1

        Select Case type

            Case 0 ' 2nd order low pass
                Dim w = 2 * Math.PI * f
                For i = 0 To Length - 1
                    Me.freq(i) = i / Me.ts / Length
                    Dim a = Math.Pow(w, 2) - Math.Pow(2 * Math.PI * freq(i), 2)
                    ' At the bin that lands exactly on f the numerator would be exactly zero; a
                    ' tiny value keeps the result nonzero, so later dB gains stay finite.
                    If a = 0.0 Then a = 0.00001
                    Dim b = 2 * zeta * w * (2 * Math.PI * freq(i))
                    Dim c = New Complex(a, 0)
                    c.cdiv(New Complex(a, b))
                    Me.data(i) = New Complex(c)

                Next

            Case Else ' through
                For i = 0 To Length - 1
                    Me.freq(i) = i / Me.ts / Length
                    Me.data(i) = New Complex(1, 0)
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Builds 1 - (f/fz)² - j·depth·(f/fz) from fs's fz_i-th zero bin and its fz_depth; fz_i must
    ''' be a valid index into fs.fz_num and fs.fz_depth.
    ''' </summary>
    Sub New(fz_i As Integer, fs As FreqSeries)

        Me.Length = fs.Length
        Me.ts = fs.ts

        Me.dim_pz = fs.dim_pz
        ReDim Me.fp_num(Me.dim_pz - 1)
        ReDim Me.fz_num(Me.dim_pz - 1)
        ReDim Me.fp_peak(Me.dim_pz - 1)
        ReDim Me.fz_depth(Me.dim_pz - 1)
        Dim i As Integer
        If Me.dim_pz > 0 Then
            For i = 0 To Me.dim_pz - 1
                Me.fp_num(i) = fs.fp_num(i)
                Me.fz_num(i) = fs.fz_num(i)
                Me.fp_peak(i) = fs.fp_peak(i)
                Me.fz_depth(i) = fs.fz_depth(i)
            Next
        End If
        Me.base0_num = fs.base0_num

        ReDim data(Length - 1)
        ReDim freq(Length - 1)

        For i = 0 To Length - 1
            Me.freq(i) = i / Me.ts / Length
            Dim cr, ci As Double
            cr = 1 - Math.Pow(Me.freq(i) / fs.freq(fs.fz_num(fz_i)), 2)
            ci = -fs.fz_depth(fz_i) * (Me.freq(i) / fs.freq(fs.fz_num(fz_i)))

            Me.data(i) = New Complex(cr, ci)
        Next

    End Sub

    ''' <summary>
    ''' Multiplies in place bin by bin; fs is expected to share this Length.
    ''' </summary>
    Public Sub fmul(fs As FreqSeries)

        For i As Integer = 0 To Length - 1
            Me.data(i).cmul(fs.data(i))
        Next
    End Sub

    Public Sub fmul(d As Double)
        For i As Integer = 0 To Length - 1
            Me.data(i).cmul(d)
        Next
    End Sub

    ''' <summary>
    ''' Divides in place bin by bin, for example to remove a known factor from a measured response.
    ''' </summary>
    Public Sub fdiv(fs As FreqSeries)

        For i As Integer = 0 To Length - 1
            Me.data(i).cdiv(fs.data(i))
        Next

    End Sub

    ''' <summary>
    ''' Replaces each bin G with G/(1 + G), turning an open-loop response into the closed-loop one.
    ''' </summary>
    Public Sub fclosed()
        For i As Integer = 0 To Length - 1
            Dim c = New Complex(Me.data(i))
            c.cadd(New Complex(1.0, 0))
            Me.data(i).cdiv(c)
        Next
    End Sub

    ''' <summary>
    ''' Returns the first bin in 1..Length/4-1 whose gain falls below -3 (dB), or Length/2 - 1 if
    ''' there is none.
    ''' </summary>
    Public Function cutoff_i() As Integer

        For i As Integer = 1 To Length / 4 - 1
            If Me.data(i).gain < -3 Then
                Return i
            End If
        Next
        Return Length / 2 - 1
    End Function

    ''' <summary>
    ''' Scans the inclusive range start_i..finish_i; both must be valid bins.
    ''' </summary>
    Public Function gmax(start_i As Integer, finish_i As Integer) As Double
        Dim m As Double = Me.data(start_i).gain()

        For i As Integer = start_i To finish_i
            If Me.data(i).gain() > m Then
                m = Me.data(i).gain()
            End If
        Next
        Return m
    End Function

    ''' <summary>
    ''' Same scan as gmax, but returns the bin; on ties the earliest bin is kept because the test is
    ''' strictly greater.
    ''' </summary>
    Public Function gmax_i(start_i As Integer, finish_i As Integer) As Integer
        Dim m As Double = Me.data(start_i).gain()
        Dim mi As Integer = start_i

        For i As Integer = start_i To finish_i
            If Me.data(i).gain() > m Then
                m = Me.data(i).gain()
                mi = i
            End If
        Next
        Return mi
    End Function

    ''' <summary>
    ''' Returns the bin before the first one at or above f: with 1 Hz spacing, 10.5 gives 10 and 10
    ''' gives 9. Returns 0 when f ≤ freq(1), and the quarter's top bin when f is beyond the lowest
    ''' quarter.
    ''' </summary>
    Public Function get_i(f As Double) As Integer
        Dim fi As Integer = 0
        If f > freq(Me.Length / 4 - 1) Then fi = Me.Length / 4 - 1
        For i As Integer = 1 To Me.Length / 4 - 1
            If freq(i) >= f Then
                fi = i - 1
                Exit For
            End If
        Next
        Return fi


    End Function

    ''' <summary>
    ''' Averages gain in dB and phase in degrees over ±sm.data(i) neighbours, then rebuilds each
    ''' complex bin from them.
    ''' </summary>
    Sub smooth(sm As FreqSmooth)
        Dim d As Complex()
        ReDim d(Me.Length - 1)

        For i As Integer = 0 To Me.Length - 1
            Dim g As Double = Me.data(i).gain
            Dim t As Double = Me.data(i).phase

            ' Relies on FreqSmooth having clamped each half-width so that i - j and i + j stay
            ' inside the array.
            If sm.data(i) > 0 Then
                For j As Integer = 1 To sm.data(i)
                    g += Me.data(i - j).gain + Me.data(i + j).gain
                    t += Me.data(i - j).phase + Me.data(i + j).phase
                Next

                g /= (sm.data(i) * 2 + 1)
                t /= (sm.data(i) * 2 + 1)

            End If

            ' The averaged dB gain and degree phase are converted back to magnitude and radians.
            g = Math.Pow(10, g / 20)
            t = t * Math.PI / 180
            d(i) = New Complex(g * Math.Cos(t), g * Math.Sin(t))
        Next

        ' Results go into a separate array first so that each average reads unsmoothed neighbours;
        ' copying in place during the loop would mix in already-smoothed values.
        For i As Integer = 0 To Me.Length - 1
            Me.data(i).equal(d(i))
        Next


    End Sub

    ''' <summary>
    ''' Scans the lowest quarter of bins for alternating dips (zeros) and peaks that stand more than
    ''' th dB from the running extreme, storing up to pn pairs and then dropping pairs whose peak
    ''' lies below fmin.
    ''' </summary>
    Sub resoSearch(th As Double, pn As Integer, fmin As Double)
        ReDim fp_num(pn - 1)
        ReDim fz_num(pn - 1)

        For i As Integer = 0 To pn - 1
            fp_num(i) = 0
            fz_num(i) = 0
        Next

        Me.dim_pz = 0

        ' Both trackers start at bin 0's gain, so a dip is accepted only after some bin has
        ' dropped below bin 0.
        Dim pmax = Me.data(0).gain
        Dim nmin = Me.data(0).gain
        Dim up = True
        Dim ni = 0

        For i As Integer = 1 To Me.Length / 4 - 1
            Dim g As Double = Me.data(i).gain()

            ' In the dip phase ni follows the minimum. For example, with th = 3 and gains 0, -5,
            ' -10, -4, bin 3 rises 6 dB above -10, so bin 2 is stored as the zero.
            If up = True Then
                If g < nmin Then
                    nmin = g
                    ni = i
                ElseIf g - nmin > th And pmax > nmin Then
                    fz_num(Me.dim_pz) = ni
                    pmax = nmin
                    up = False
                End If
            Else
                ' In the peak phase ni follows the maximum; a fall of more than th stores the peak
                ' and restarts the dip phase from that peak level.
                If g > pmax Then
                    pmax = g
                    ni = i
                ElseIf pmax - g > th Then
                    fp_num(Me.dim_pz) = ni
                    nmin = pmax
                    up = True
                    ' The search stops once the index reaches the last array slot.
                    If Me.dim_pz >= pn - 1 Then
                        Exit For
                    End If
                    Me.dim_pz += 1
                End If
            End If

        Next

        ' Pairs whose peak lies below fmin are removed by shifting later pairs left, and the
        ' emptied last slot is padded with the top quarter bin.
        If Me.dim_pz > 0 Then
            While Me.freq(fp_num(0)) < fmin

                For i As Integer = 0 To Me.dim_pz - 1
                    If i < Me.dim_pz - 1 Then
                        fp_num(i) = fp_num(i + 1)
                        fz_num(i) = fz_num(i + 1)
                    Else
                        fp_num(i) = Me.Length / 4 - 1
                        fz_num(i) = Me.Length / 4 - 1
                    End If
                Next

                Me.dim_pz -= 1
            End While
        End If

        culcPeakDepth()


    End Sub

    ''' <summary>
    ''' Estimates inertia as 1/(ω·|G|) at the first bin above 5 Hz whose phase is below -85 degrees;
    ''' for example, |G| = 0.01 at 10 Hz gives 1/(2π·10·0.01) ≈ 1.59.
    ''' </summary>
    Function getInertia() As Double
        Dim ne As Integer

        If dim_pz > 0 Then
            ' The search stays below 80 % of the first zero bin, so the antiresonance does not
            ' affect the estimate.
            ne = fz_num(0) * 0.8
        Else
            ne = Me.Length / 2 - 1
        End If

        Me.base0_num = 0
        For i As Integer = 1 To ne
            ' Sets base0_num as a side effect, and culcPeakDepth later uses it as its reference
            ' bin.
            If Me.freq(i) > 5 And Me.data(i).phase < -85 Then
                Me.base0_num = i
                Exit For
            End If
        Next

        Dim ans As Double
        If base0_num > 0 Then
            ans = 1.0 / (2 * Math.PI * Me.freq(base0_num) * Me.data(base0_num).cabs())
        Else
            ' If no bin qualifies, the limit bin ne is used as the reference instead.
            Me.base0_num = ne
            ans = 1.0 / (2 * Math.PI * Me.freq(base0_num) * Me.data(base0_num).cabs())
        End If

        Return ans

    End Function

    ''' <summary>
    ''' Fills fp_peak and fz_depth for each of the dim_pz pairs as linear ratios against a reference
    ''' level, each clamped to 2.
    ''' </summary>
    Private Sub culcPeakDepth()

        ReDim fp_peak(fp_num.Length - 1)
        ReDim fz_depth(fz_num.Length - 1)

        ' Works on a copy multiplied by jω, so this series' own spectrum is left untouched.
        Dim fs = New FreqSeries(Me)

        If dim_pz > 0 Then
            For i As Integer = 1 To Me.Length - 1
                fs.data(i).cmul(New Complex(0, 2 * Math.PI * Me.freq(i)))
            Next

            Dim g0 = 0.0
            Dim dg = 0.0
            Dim g = 0.0
            For i As Integer = 0 To dim_pz - 1

                If i = 0 Then g0 = fs.data(base0_num).gain()

                ' Each pair raises the reference level by 20·log10(fp/fz), starting from the gain
                ' at base0_num.
                dg = 20 * Math.Log10(fs.freq(fp_num(i)) / fs.freq(fz_num(i)))
                g0 += dg
                ' For example, with a 0 dB reference, fp/fz = 2 (+6.02 dB) and a peak gain of
                ' 26.02 dB, g = -20, so fp_peak = 0.1.
                g = g0 - fs.data(fp_num(i)).gain

                fp_peak(i) = Math.Pow(10.0, g / 20.0)

                If fp_peak(i) > 2.0 Then fp_peak(i) = 2.0

            Next

            ' The depth for a pair uses the reference raised only by the pairs before it; a 0 dB
            ' reference over a -20 dB dip gives 10, which is clamped to 2.
            For i As Integer = 0 To dim_pz - 1
                If i = 0 Then
                    g0 = fs.data(base0_num).gain()
                    g = g0 - fs.data(fz_num(0)).gain
                Else
                    dg = 20 * Math.Log10(fs.freq(fp_num(i - 1)) / fs.freq(fz_num(i - 1)))
                    g0 += dg
                    g = g0 - fs.data(fz_num(i)).gain
                End If

                fz_depth(i) = Math.Pow(10.0, g / 20.0)

                If fz_depth(i) > 2.0 Then fz_depth(i) = 2.0

            Next

        End If

    End Sub

    ''' <summary>
    ''' Performs an in-place radix-2 FFT: bit-reversal reordering, then butterflies, then scaling by
    ''' 1/Length. Length must be a power of two.
    ''' </summary>
    Private Function fft(ByRef c As Complex()) As Boolean

        ' 長さ２の整数べき乗
        Dim Length As Integer = c.Length
        Dim len_h As Integer = Length / 2
        Dim len_q As Integer = Length / 4
        Dim len_o As Integer = Length / 8



        Dim st As New SineTable(Length)
        Dim br As New BitReverseTable(Length)

        Dim i, j As Integer

        ' Swapping only when i < j exchanges each pair once; swapping again would undo it.
        For i = 0 To Length - 1
            j = br.val(i)
            If (i < j) Then

                Dim u As New Complex(c(i))
                c(i).equal(c(j))
                c(j).equal(u)

            End If
        Next

        ' バタフライ演算
        Dim k, m, length1, sub_length, l_ As Integer
        length1 = 1

        Do While (length1 < Length)

            m = 0
            sub_length = length1 + length1
            ' l_ is the table step, so m·l_ walks the angles 2π·m/Length used at this stage.
            l_ = Length / sub_length

            For j = 0 To length1 - 1

                ' e^-2πm / length
                Dim w = New Complex(st.val(m + len_q), -st.val(m))

                ' Butterfly: c(i) becomes c(i) + w·c(k) and c(k) becomes c(i) - w·c(k), using the
                ' copy of the old c(i).
                For i = j To Length - 1 Step sub_length

                    k = i + length1
                    Dim tmp1 = New Complex(c(i))
                    Dim tmp2 = New Complex(c(k))
                    tmp2.cmul(w)
                    tmp1.csub(tmp2)
                    c(k).equal(tmp1)
                    c(i).cadd(tmp2)

                Next

                m += l_
            Next

            length1 = sub_length

        Loop

        ' Scaling by 1/Length makes each bin the mean-normalized DFT coefficient.
        For i = 0 To Length - 1
            c(i).cdiv(Length)
        Next

        ' Exact zeros are replaced by a tiny value, so later dB gains and divisions stay finite.
        For i = 0 To Length - 1
            If c(i).cabs = 0 Then
                c(i) = New Complex(0.00000001, 0)
            End If
        Next


        Return True

    End Function


End Class


''' <summary>
''' Holds, for each bin, the half-width of the averaging window used by FreqSeries.smooth.
''' </summary>
Public Class FreqSmooth

    Public data As Integer()
    Public Length As Integer

    Private Const SWITCH_F As Double = 100.0
    Private Const SWITCH_F2 As Double = 200.0
    Private Const SMOOTH0 As Integer = 6

    Public Sub New(fs As FreqSeries)

        Me.Length = fs.Length
        ReDim Me.data(Length - 1)

        For i As Integer = 0 To Length - 1
            If fs.freq(i) < SWITCH_F Then
                data(i) = 1
            Else
                ' Above 100 Hz the half-width is floor(0.03·f - 0.5); for example, 500 Hz gives
                ' 14.
                data(i) = Math.Floor(SMOOTH0 * fs.freq(i) / SWITCH_F / 2 - 0.5)
            End If
            ' Clamps the half-width so the window never runs past either end of the array.
            If i - data(i) < 0 Then
                data(i) = i
            ElseIf i + data(i) >= Length Then
                data(i) = Length - i - 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Near each peak above 200 Hz, recomputes the half-widths with the 200 Hz divisor, roughly
    ''' halving them (1000 Hz: 29 becomes 14) so resonances are smoothed less.
    ''' </summary>
    Sub resmooth(fs As FreqSeries)

        If fs.dim_pz > 0 Then
            For i As Integer = 0 To fs.dim_pz - 1
                Dim fp_i As Integer = fs.fp_num(i)
                If fs.freq(fp_i) > SWITCH_F2 Then
                    Dim s = data(fp_i)
                    ' The window spans the peak's original half-width.
                    For j As Integer = fp_i - s To fp_i + s
                        data(j) = Math.Floor(SMOOTH0 * fs.freq(j) / SWITCH_F2 / 2 - 0.5)
                    Next
                End If
            Next
        End If

    End Sub

End Class

Public Class MaxKvpSet

End Class


''' <summary>
''' Lists which one or two pair indices to pick out of dim_fpfz pairs, and how many trials that
''' gives.
''' </summary>
Public Class NotchPattern

    Const SEL_NUM_MAX As Integer = 2

    Public notch_try As Integer
    ''' <summary>
    ''' Rows hold 0-based pair indices, with column 1 used only for two-element selections; there
    ''' are pn² rows.
    ''' </summary>
    Public notch_pair As Integer(,)
    Private mm As Integer()
    Private pair_num As Integer


    Public Sub New(sel_num As Integer, dim_fpfz As Integer, pn As Integer)
        pair_num = 0
        ReDim notch_pair(pn ^ 2 - 1, 1)

        For i As Integer = 0 To pn ^ 2 - 1
            notch_pair(i, 0) = 0
            notch_pair(i, 1) = 0
        Next

        ReDim mm(pn - 1)
        For i As Integer = 0 To pn - 1
            mm(i) = 0
        Next

        ' The selection size is limited to 2 and to the number of available pairs.
        If sel_num > SEL_NUM_MAX Then sel_num = SEL_NUM_MAX
        If sel_num > dim_fpfz Then sel_num = dim_fpfz


        pair_num = 0
        ' For example, dim_fpfz = 3 and sel_num = 2 fill rows (0,1), (0,2), (1,2) and set pair_num
        ' to 3.
        If dim_fpfz >= 2 And sel_num > 0 And pn > 0 Then
            nest0(0, 1, sel_num, dim_fpfz - sel_num)
        End If

        ' notch_try counts one trial with no selection, plus one per single index, plus, when
        ' sel_num is 2, one per pair: 1 + n + n(n-1)/2, so 3 pairs give 7.
        Select Case dim_fpfz

            Case 0
                notch_try = 1

            Case 1
                Select Case sel_num
                    Case 0
                        notch_try = 1
                    Case Else
                        notch_try = 1 + dim_fpfz
                End Select

            Case Else
                Select Case sel_num
                    Case 0
                        notch_try = 1
                    Case 1
                        notch_try = 1 + dim_fpfz
                    Case Else
                        notch_try = 1 + dim_fpfz
                        For i As Integer = 1 To dim_fpfz - 1
                            notch_try += dim_fpfz - i
                        Next
                End Select
        End Select

    End Sub

    Public Sub New()
        pair_num = 0
    End Sub

    ''' <summary>
    ''' Recursively enumerates increasing index tuples: column is the 1-based position, nest is the
    ''' previous value, and n2 leaves room for later columns. With n1 = 2 and n2 = 1 it gives (1,2),
    ''' (1,3), (2,3).
    ''' </summary>
    Private Sub nest0(nest As Integer, column As Integer, n1 As Integer, n2 As Integer)

        For i As Integer = nest + 1 To n2 + column
            mm(column) = i
            If n1 <> column Then
                nest0(i, column + 1, n1, n2)
            Else
                For j As Integer = 0 To n1 - 1
                    ' Each finished tuple is stored 0-based in the next row.
                    Me.notch_pair(pair_num, j) = Me.mm(j + 1) - 1
                Next
                pair_num += 1
            End If
        Next


    End Sub

End Class

''' <summary>
''' Holds sin(2πi/n) for i = 0..n + n/4 - 1, so that val(i + n/4) gives the cosine.
''' </summary>
Public Class SineTable
    Public val As Double()

    Public Sub New(n As Integer)
        Dim n2 As Integer = n / 2
        Dim n4 As Integer = n / 4
        Dim n8 As Integer = n / 8
        Dim i As Integer

        ' Recurrence constants: w = 1 - cos(2π/n) and x = sin(2π/n); each step advances the sine
        ' and cosine incrementally instead of calling Math.Sin.
        Dim d = Math.Sin(Math.PI / n)
        Dim w = 2 * d * d
        Dim x = Math.Sqrt(w * (2 - w))
        d = 2 * w
        Dim c1 = 0.0
        Dim c2 = 1.0
        ReDim Me.val(n + n4 - 1)

        Me.val(0) = 0.0
        Me.val(n4) = 1.0

        For i = 1 To n8 - 1
            c2 -= w
            w += d * c2
            c1 += x
            x -= d * c1
            Me.val(i) = c1
            Me.val(n4 - i) = c2
        Next

        ' When n is below 8 there is no eighth point to set.
        If n8 <> 0 Then
            Me.val(n8) = Math.Sqrt(0.5)
        End If

        ' Mirrors the first quarter into the second using sin(π - θ) = sin θ.
        For i = 0 To n4 - 1
            Me.val(n2 - i) = Me.val(i)
        Next

        ' Negates the first half into the second half and the extra quarter using sin(θ + π) =
        ' -sin θ.
        For i = 0 To n2 + n4 - 1
            Me.val(i + n2) = -Me.val(i)
        Next

    End Sub

End Class

Public Class sintbl

End Class

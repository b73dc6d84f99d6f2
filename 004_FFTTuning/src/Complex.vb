''' <summary>
''' A complex number that the frequency-series code changes in place: re + j·im. gain is in dB and
''' phase in degrees.
''' </summary>
Public Class Complex

    Public re As Double
    Public im As Double

    Public Sub New(r As Double, i As Double)
        Me.re = r
        Me.im = i
    End Sub

    Public Sub New(c As Complex)
        Me.re = c.re
        Me.im = c.im
    End Sub

    ''' <summary>
    ''' Copies the values into this instance instead of replacing the reference, so array slots keep
    ''' their own objects.
    ''' </summary>
    Public Sub equal(c As Complex)
        Me.re = c.re
        Me.im = c.im
    End Sub

    Public Function cabs() As Double
        Return Math.Sqrt(re * re + im * im)
    End Function

    Public Function gain() As Double
        Return 20 * Math.Log10(cabs())
    End Function

    Public Function phase() As Double
        Return Math.Atan2(im, re) * 180 / Math.PI
    End Function

    Public Sub cadd(c As Complex)
        re += c.re
        im += c.im
    End Sub

    Public Sub csub(c As Complex)
        re -= c.re
        im -= c.im
    End Sub

    Public Sub cmul(c As Complex)
        ' r holds the new real part because the imaginary line still needs the old re.
        Dim r = re * c.re - im * c.im
        im = re * c.im + im * c.re
        re = r
    End Sub

    Public Sub cmul(d As Double)
        re *= d
        im *= d
    End Sub

    Public Sub cdiv(c As Complex)
        ' Multiplies by the conjugate over |c|²: (1+j)/(1+j) gives n 2, r 1, im 0.
        Dim n = c.re * c.re + c.im * c.im
        Dim r = (re * c.re + im * c.im) / n
        im = (im * c.re - re * c.im) / n
        re = r
    End Sub

    Public Sub cdiv(d As Double)
        re /= d
        im /= d
    End Sub

    Public Sub cinv()
        ' Conjugate over |z|²: 1+j becomes 0.5−0.5j.
        Dim n = re * re + im * im
        re = re / n
        im = -im / n
    End Sub

End Class

''' <summary>
''' val(i) is i with its log2(n) bits reversed; for n = 8 it is 0, 4, 2, 6, 1, 5, 3, 7.
''' </summary>
Public Class BitReverseTable
    Public val As Integer()

    Public Sub New(n As Integer)
        ReDim Me.val(n - 1)
        Dim j As Integer = 0
        Dim k As Integer
        For i As Integer = 0 To n - 1
            Me.val(i) = j
            ' Adds one to j counting from its top bit: set bits are cleared from the top down
            ' until a clear one is found and set. For n 8, j 6 clears 4 and 2, then sets 1.
            k = n \ 2
            Do While k > 0 And k <= j
                j -= k
                k \= 2
            Loop
            j += k
        Next
    End Sub

End Class

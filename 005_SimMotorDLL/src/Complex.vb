''' <summary>
''' A complex number re + j·im that the operations change in place. gain is in dB and phase in
''' degrees.
''' </summary>
Public Class Complex
    Public re As Double
    Public im As Double

    Public Sub New(ByVal r As Double, ByVal i As Double)
        re = r
        im = i
    End Sub

    Public Sub New(ByVal c As Complex)
        re = c.re
        im = c.im
    End Sub

    Public Function gain() As Double
        Return 20 * Math.Log10(Math.Sqrt(re * re + im * im))
    End Function

    Public Function phase() As Double
        Return Math.Atan2(im, re) * 180 / Math.PI
    End Function

    Public Sub add(ByVal c As Complex)
        re += c.re
        im += c.im
    End Sub

    Public Sub minus()
        re = -re
        im = -im
    End Sub

    Public Sub mul(ByVal c As Complex)
        Dim r As Double = re * c.re - im * c.im
        im = re * c.im + im * c.re
        re = r
    End Sub

    Public Sub div(ByVal c As Complex)
        Dim n As Double = c.re * c.re + c.im * c.im
        Dim r As Double = (re * c.re + im * c.im) / n
        im = (im * c.re - re * c.im) / n
        re = r
    End Sub
End Class

''' <summary>
''' A continuous-time block of up to second order,
''' (n0 + n1·s + n2·s²) / (d0 + d1·s + d2·s²), run at the sample time Ts through the bilinear
''' (Tustin) transform. A block whose highest terms are zero runs at the lower order, so a plain
''' gain stays a gain and an integrator a first-order step. SetPrm(delay) makes it a pure delay,
''' interpolated between the two samples around it.
''' </summary>
Public Class ControlBlock
    Private Ts As Double
    Private n(2), d(2) As Double
    Private delay As Double = -1
    Private b(2), a(2) As Double
    Private x1, x2, y1, y2 As Double

    Public Sub New(ByVal sampleTime As Double)
        Ts = sampleTime
        SetPrm(1, 0, 0, 1, 0, 0)
    End Sub

    Public Sub SetPrm(ByVal n0 As Double, ByVal n1 As Double, ByVal n2 As Double, ByVal d0 As Double, ByVal d1 As Double, ByVal d2 As Double)
        n = {n0, n1, n2}
        d = {d0, d1, d2}
        delay = -1
        Dim k As Double = 2 / Ts
        If n2 <> 0 Or d2 <> 0 Then
            b = {n0 + n1 * k + n2 * k * k, 2 * n0 - 2 * n2 * k * k, n0 - n1 * k + n2 * k * k}
            a = {d0 + d1 * k + d2 * k * k, 2 * d0 - 2 * d2 * k * k, d0 - d1 * k + d2 * k * k}
        ElseIf n1 <> 0 Or d1 <> 0 Then
            b = {n0 + n1 * k, n0 - n1 * k, 0}
            a = {d0 + d1 * k, d0 - d1 * k, 0}
        Else
            b = {n0, 0, 0}
            a = {d0, 0, 0}
        End If
    End Sub

    ''' <summary>
    ''' A pure delay of delayTime seconds, which must be under two sample times.
    ''' </summary>
    Public Sub SetPrm(ByVal delayTime As Double)
        delay = delayTime
        Dim m As Double = delayTime / Ts
        Dim i As Integer = CInt(Math.Floor(m))
        b = {0, 0, 0}
        a = {1, 0, 0}
        b(i) = 1 - (m - i)
        If m > i Then b(i + 1) = m - i
    End Sub

    ''' <summary>
    ''' Sets the past inputs to x and the past outputs to y, as if the block had rested there.
    ''' </summary>
    Public Sub InitZ(ByVal x As Double, ByVal y As Double)
        x1 = x
        x2 = x
        y1 = y
        y2 = y
    End Sub

    ''' <summary>
    ''' One sample step: takes the input and returns the output.
    ''' </summary>
    Public Function GetResult(ByVal x As Double) As Double
        Dim y As Double = (b(0) * x + b(1) * x1 + b(2) * x2 - a(1) * y1 - a(2) * y2) / a(0)
        x2 = x1
        x1 = x
        y2 = y1
        y1 = y
        Return y
    End Function

    ''' <summary>
    ''' The response of the continuous block at f Hz.
    ''' </summary>
    Public Function GetResponse(ByVal f As Double) As Complex
        Dim w As Double = 2 * Math.PI * f
        If delay >= 0 Then
            Return New Complex(Math.Cos(w * delay), -Math.Sin(w * delay))
        End If
        Dim c As New Complex(n(0) - n(2) * w * w, n(1) * w)
        c.div(New Complex(d(0) - d(2) * w * w, d(1) * w))
        Return c
    End Function
End Class

''' <summary>
''' A moving average over the last taps samples, weighted by the taps given to SetPrm and divided
''' by their sum.
''' </summary>
Public Class ControlBlockFIR
    Private Ts As Double
    Private h() As Double
    Private x() As Double

    Public Sub New(ByVal sampleTime As Double, ByVal taps As Integer)
        Ts = sampleTime
        ReDim h(taps - 1)
        ReDim x(taps - 1)
        h(0) = 1
    End Sub

    Public Sub SetPrm(ByVal taps() As Double)
        For i As Integer = 0 To h.Length - 1
            h(i) = taps(i)
        Next
    End Sub

    ''' <summary>
    ''' Fills the whole history with v.
    ''' </summary>
    Public Sub InitZ(ByVal v As Double)
        For i As Integer = 0 To x.Length - 1
            x(i) = v
        Next
    End Sub

    Public Function GetResult(ByVal v As Double) As Double
        Dim y As Double = 0
        For i As Integer = x.Length - 1 To 1 Step -1
            x(i) = x(i - 1)
        Next
        x(0) = v
        For i As Integer = 0 To h.Length - 1
            y += h(i) * x(i)
        Next
        Return y / Sum()
    End Function

    ''' <summary>
    ''' The response at f Hz: the taps over the delays of one sample time each.
    ''' </summary>
    Public Function GetResponse(ByVal f As Double) As Complex
        Dim c As New Complex(0, 0)
        For i As Integer = 0 To h.Length - 1
            c.add(New Complex(h(i) * Math.Cos(2 * Math.PI * f * Ts * i), -h(i) * Math.Sin(2 * Math.PI * f * Ts * i)))
        Next
        c.div(New Complex(Sum(), 0))
        Return c
    End Function

    Private Function Sum() As Double
        Dim s As Double = 0
        For Each t As Double In h
            s += t
        Next
        Return s
    End Function
End Class

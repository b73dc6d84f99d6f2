''' <summary>
''' A frequency response: gain in dB (channel 0) and phase in degrees (channel 1) at num points
''' of an FFT over num samples taken every tu seconds, so point i lies at i / (tu × num) Hz. The
''' type tp tells which loop the response belongs to (see SimMotorExecute).
''' </summary>
Public Class FFTData
    Private timeUnit As Double
    Private number As Integer
    Private type As Integer
    Private data(,) As Double

    Public Sub New(ByVal tu As Double, ByVal num As Integer)
        timeUnit = tu
        number = num
        If number > 0 Then
            ReDim data(1, number - 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes outside the channel or point range are ignored, and reads outside it return 0.
    ''' </summary>
    Public Sub SetData(ByVal ch As Integer, ByVal i As Integer, ByVal d As Double)
        If (ch >= 0 And ch <= 1) AndAlso (i >= 0 And i <= number - 1) Then
            data(ch, i) = d
        End If
    End Sub

    Public Function GetData(ByVal ch As Integer, ByVal i As Integer) As Double
        If (ch >= 0 And ch <= 1) AndAlso (i >= 0 And i <= number - 1) Then
            Return data(ch, i)
        Else
            Return 0
        End If
    End Function

    Public Function GetFreq(ByVal i As Integer) As Double
        Return i / (timeUnit * number)
    End Function

    Public Sub SetTp(ByVal tp As Integer)
        type = tp
    End Sub
    Public Function GetTp() As Integer
        Return type
    End Function
    Public Function GetTu() As Double
        Return timeUnit
    End Function
    Public Function GetNum() As Integer
        Return number
    End Function
End Class

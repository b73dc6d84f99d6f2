''' <summary>
''' The drive parameters by class and number, as the files store them ("class,no,value"). A
''' parameter that was never set reads as 0.
''' </summary>
Public Class Parameters
    Private data As New Dictionary(Of Integer, Integer)

    Public Sub SetData(ByVal cls As Integer, ByVal no As Integer, ByVal value As Integer)
        data(cls * 1000 + no) = value
    End Sub

    Public Function GetData(ByVal cls As Integer, ByVal no As Integer) As Integer
        Dim value As Integer = 0
        data.TryGetValue(cls * 1000 + no, value)
        Return value
    End Function

    ''' <summary>
    ''' Copies every value of this set into dest, which then holds the same set.
    ''' </summary>
    Public Sub Copy(ByVal dest As Parameters)
        dest.data = New Dictionary(Of Integer, Integer)(data)
    End Sub
End Class

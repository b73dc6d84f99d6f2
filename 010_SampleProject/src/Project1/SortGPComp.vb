Option Strict Off
Option Explicit On
Namespace Project1
''' <summary>
''' Orders object entries (Glb0.ObjData) by main index, then sub index, both read as hexadecimal
''' ("6040h"); entries with no main index go last, so the filled ones keep the front of the array.
''' </summary>
Friend Class SortGPComp
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As Glb0.ObjData = CType(x, Glb0.ObjData)
        Dim b As Glb0.ObjData = CType(y, Glb0.ObjData)
        Dim ea As Boolean = String.IsNullOrEmpty(a.MainIndex)
        Dim eb As Boolean = String.IsNullOrEmpty(b.MainIndex)
        If ea OrElse eb Then Return ea.CompareTo(eb)
        Dim r As Integer = HexValue(a.MainIndex).CompareTo(HexValue(b.MainIndex))
        If r = 0 Then r = HexValue(a.SubIndex).CompareTo(HexValue(b.SubIndex))
        Return r
    End Function

    Private Shared Function HexValue(ByVal s As String) As Long
        Dim v As Long
        s = If(s, "").Trim().TrimEnd("h"c, "H"c)
        If Long.TryParse(s, Globalization.NumberStyles.HexNumber, Nothing, v) Then Return v
        Return Long.MaxValue
    End Function
End Class
End Namespace

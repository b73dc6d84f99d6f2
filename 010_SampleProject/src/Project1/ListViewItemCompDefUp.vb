' Orders ListViewItems by the text of one subitem column. It sorts ascending when Upper is True
' and descending otherwise, by swapping the arguments.
Namespace Project1
    Public Class ListViewItemCompDefUp
        Implements System.Collections.IComparer

        Private col As Integer
        Private ToUpper As Boolean

        Public Sub New()
            col = 0
            ToUpper = True
        End Sub

        Public Sub New(ByVal column As Integer, Optional ByVal Upper As Boolean = True)
            col = column
            ToUpper = Upper
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim result As Integer
            If ToUpper Then
                ' String.Compare is culture-aware and case-sensitive. An item with no subitem at
                ' col throws.
                result = String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
            Else
                result = String.Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
            End If
            Return result
        End Function
    End Class
End Namespace

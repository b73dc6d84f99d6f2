' These two comparers let ListView sort its items by one column, in ascending or descending order.
' Each one keeps the column index given to its constructor, which is 0 by default. Column 2 is
' compared as dates and every other column as plain strings.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class ListViewItemComparer
    Implements IComparer
    Private col As Integer
    Public Sub New()
        col = 0
    End Sub
    Public Sub New(ByVal column As Integer)
        col = column
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim returnVal As Integer
        ' Column 2 text is read with DateTime.Parse, so text that cannot be parsed throws instead
        ' of sorting.
        If col = 2 Then
            returnVal = DateTime.Compare(DateTime.Parse(CType(x, ListViewItem).SubItems(col).Text), DateTime.Parse(CType(y, ListViewItem).SubItems(col).Text))
        Else
            returnVal = String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
        End If
        Return returnVal
    End Function
End Class

''' <summary>
''' It has the same column rules as ListViewItemComparer but swaps x and y, which reverses the
''' order.
''' </summary>
Friend Class ListViewItemComparerDesc
    Implements IComparer
    Private col As Integer
    Public Sub New()
        col = 0
    End Sub
    Public Sub New(ByVal column As Integer)
        col = column
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim returnVal As Integer
        If col = 2 Then
            returnVal = DateTime.Compare(DateTime.Parse(CType(y, ListViewItem).SubItems(col).Text), DateTime.Parse(CType(x, ListViewItem).SubItems(col).Text))
        Else
            returnVal = String.Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
        End If
        Return returnVal
    End Function
End Class
End Namespace

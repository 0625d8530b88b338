''' <summary>
''' Orders ListView rows by the text of one column. Descending reverses the order.
''' </summary>
Public Class ListViewComparer
    Implements IComparer

    Dim column As Integer
    Dim order As SortOrder

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        Me.column = column
        Me.order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = String.Compare(CType(x, ListViewItem).SubItems(column).Text, CType(y, ListViewItem).SubItems(column).Text)
        If order = SortOrder.Descending Then result = -result
        Return result
    End Function
End Class

''' <summary>
''' Orders ListView rows by one column's text, read as dates; where a cell holds no date, the texts
''' are compared instead. Descending order reverses the result.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Private column As Integer
    Private order As SortOrder

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        Me.column = column
        Me.order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim first As String = CType(x, ListViewItem).SubItems(column).Text
        Dim second As String = CType(y, ListViewItem).SubItems(column).Text
        Dim firstDate, secondDate As Date
        Dim result As Integer
        If Date.TryParse(first, firstDate) AndAlso Date.TryParse(second, secondDate) Then
            result = Date.Compare(firstDate, secondDate)
        Else
            result = String.Compare(first, second)
        End If
        If order = SortOrder.Descending Then result = -result
        Return result
    End Function

End Class

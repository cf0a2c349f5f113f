''' <summary>
''' Orders ListViewItems by the text of one column, for ListView.ListViewItemSorter.
''' </summary>
Public Class SortComparer
    Implements IComparer

    Public Enum DataTypeEnum
        [String]
    End Enum

    Private column As Integer
    Private dataType As DataTypeEnum
    Private order As SortOrder

    Public Sub New(ByVal column As Integer, ByVal dataType As DataTypeEnum, ByVal order As SortOrder)
        Me.column = column
        Me.dataType = dataType
        Me.order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' String.Compare is culture-sensitive. column must be a valid SubItems index in both
        ' items, or the lookup throws.
        Dim result As Integer = String.Compare(CType(x, ListViewItem).SubItems(column).Text, CType(y, ListViewItem).SubItems(column).Text)
        ' Only Descending flips the sign; Ascending and None both keep the natural order.
        If order = SortOrder.Descending Then Return -result
        Return result
    End Function

End Class

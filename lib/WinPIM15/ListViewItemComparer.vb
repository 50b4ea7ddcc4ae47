Namespace WinPIM15
    ''' <summary>
    ''' Orders list items by the text of one column: as numbers when both are numbers, as dates
    ''' when both are dates, else as text (case ignored); descending reverses the order and None
    ''' keeps it.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        Private ReadOnly column As Integer
        Private ReadOnly order As SortOrder

        Public Sub New(ByVal column As Integer, ByVal order As SortOrder, ByVal listView As ListView)
            Me.column = column
            Me.order = order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If order = SortOrder.None Then Return 0
            Dim a As String = CellText(DirectCast(x, ListViewItem)), b As String = CellText(DirectCast(y, ListViewItem))
            Dim result As Integer
            If IsNumeric(a) AndAlso IsNumeric(b) Then
                result = CDbl(a).CompareTo(CDbl(b))
            ElseIf IsDate(a) AndAlso IsDate(b) Then
                result = CDate(a).CompareTo(CDate(b))
            Else
                result = String.Compare(a, b, StringComparison.CurrentCultureIgnoreCase)
            End If
            Return If(order = SortOrder.Descending, -result, result)
        End Function

        Private Function CellText(ByVal item As ListViewItem) As String
            If column < item.SubItems.Count Then Return item.SubItems(column).Text
            Return ""
        End Function
    End Class
End Namespace

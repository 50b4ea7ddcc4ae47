Option Strict Off
Option Explicit On

Namespace WinPIM
    ' The contact list's columns for print and HTML export: which field each column shows, and
    ' the column shown at each place on screen.
    Partial Friend Module Class5
        ''' <summary>Fills FieldOrder: for each place on screen (DisplayIndex), the column shown there.</summary>
        Public Sub smethod_96(ByVal list As ListView)
            ReDim FieldOrder(list.Columns.Count - 1)
            For i As Integer = 0 To list.Columns.Count - 1
                FieldOrder(list.Columns(i).DisplayIndex) = i
            Next
        End Sub

        ''' <summary>
        ''' The field of each column of the contact list: column 0 is the name (short_23), the
        ''' others follow ColumnOrder.
        ''' </summary>
        Public Sub smethod_118(ByRef fields As Object)
            Dim count As Integer = 0
            If ColumnOrder IsNot Nothing Then count = UBound(ColumnOrder) + 1
            ReDim fields(count)
            fields(0) = short_23
            For i As Integer = 1 To count
                fields(i) = CInt(Val(ColumnOrder(i - 1)))
            Next
        End Sub
    End Module
End Namespace

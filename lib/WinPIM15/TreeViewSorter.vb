Namespace WinPIM15
    ''' <summary>
    ''' Orders the folders of a tree by their text (case ignored); the top-level nodes keep the
    ''' order in which they were added.
    ''' </summary>
    Public Class TreeViewSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As TreeNode = DirectCast(x, TreeNode), b As TreeNode = DirectCast(y, TreeNode)
            If a.Parent Is Nothing OrElse b.Parent Is Nothing Then Return 0
            Return String.Compare(a.Text, b.Text, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class
End Namespace

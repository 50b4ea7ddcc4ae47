Namespace WinPIM15
    ''' <summary>The item windows of the data classes live in the data classes; the main form imports this name.</summary>
    Public NotInheritable Class DBUI
    End Class
End Namespace

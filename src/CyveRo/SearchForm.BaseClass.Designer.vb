Namespace CyveRo
Partial Class SearchForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace

Namespace WinPIM
Partial Class frmOption
    Inherits System.Windows.Forms.Form
    Friend WithEvents ColumnHeader_0 As System.Windows.Forms.ColumnHeader
End Class
End Namespace

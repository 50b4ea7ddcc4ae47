Namespace WinPIM
Partial Class frmOption
    Inherits System.Windows.Forms.Form

    Public WithEvents optRun As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents txtFontName As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents txtFontSize As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
End Class
End Namespace

Namespace WinPIM
Partial Class OptionsForm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not _components Is Nothing Then
				_components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private _components As System.ComponentModel.IContainer
	Public WithEvents OK As System.Windows.Forms.Button
	Public WithEvents Close_Renamed As System.Windows.Forms.Button
	Public WithEvents cboFile As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents cmdFile As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdFont As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents optRun As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents txtFontName As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents txtFontSize As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray

	Private _fileNames(27) As String
	Private _fontNames(27) As String
	Private _fontSizes(27) As Short
	Private _canEdit As Boolean = AppState.CheckAccess(True, 0)
#End Region 
End Class
End Namespace

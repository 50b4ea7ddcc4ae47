Namespace WinPIM
Partial Friend Class ExportForm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents txtTitle As System.Windows.Forms.TextBox
	Public WithEvents txtBookName As System.Windows.Forms.TextBox
	Public WithEvents txtBorder As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents _fraPage_4 As System.Windows.Forms.Panel
	Public WithEvents optSelect As System.Windows.Forms.RadioButton
	Public WithEvents optAll As System.Windows.Forms.RadioButton
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents lblRecord As System.Windows.Forms.Label
	Public WithEvents _fraPage_1 As System.Windows.Forms.Panel
	Public WithEvents cmdNext As System.Windows.Forms.Button
	Public WithEvents rtxtExport As System.Windows.Forms.RichTextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdBack As System.Windows.Forms.Button
	Public WithEvents imgImage As System.Windows.Forms.PictureBox
	Public WithEvents imgSuccess As System.Windows.Forms.PictureBox
	Public WithEvents fraPage As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
#End Region
End Class
End Namespace

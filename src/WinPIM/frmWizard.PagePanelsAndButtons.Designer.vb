Namespace WinPIM
Partial Class frmWizard
	Inherits System.Windows.Forms.Form
	Public WithEvents rtxtExport As System.Windows.Forms.RichTextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdBack As System.Windows.Forms.Button
	Public WithEvents imgImage As System.Windows.Forms.PictureBox
	Public WithEvents imgSuccess As System.Windows.Forms.PictureBox
	Public WithEvents fraPage As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
End Class
End Namespace

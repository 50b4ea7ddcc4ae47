Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmPrint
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
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lblEnd As System.Windows.Forms.Label
	Public WithEvents lblStart As System.Windows.Forms.Label
	Public WithEvents fraRange As System.Windows.Forms.GroupBox
	Public WithEvents cmdPreView As System.Windows.Forms.Button
	Public WithEvents cboPage As System.Windows.Forms.ComboBox
	Public WithEvents cboFont As System.Windows.Forms.ComboBox
	Public WithEvents cboPrinter As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents lblFont As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents optAll As System.Windows.Forms.RadioButton
	Public WithEvents optSelection As System.Windows.Forms.RadioButton
	Public WithEvents fraOption As System.Windows.Forms.GroupBox
	Public WithEvents lblTip As System.Windows.Forms.Label
	Public WithEvents lblRecentBook As System.Windows.Forms.Label
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents imgDemo As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Friend WithEvents pDoc As System.Drawing.Printing.PrintDocument
	Friend WithEvents dlgPage As System.Windows.Forms.PageSetupDialog
	Friend WithEvents PrintPreview As System.Windows.Forms.PrintPreviewDialog
	Friend WithEvents dlgFont As System.Windows.Forms.FontDialog
	Friend WithEvents cboEnd As WinPIM15.DatePicker
	Friend WithEvents cboStart As WinPIM15.DatePicker
	Friend WithEvents gbCopies As System.Windows.Forms.GroupBox
	Friend WithEvents txtCopies As System.Windows.Forms.NumericUpDown
	Friend WithEvents cmdEditModule As System.Windows.Forms.Button
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents txtFrom As System.Windows.Forms.TextBox
	Friend WithEvents lstItems As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents txtStart As System.Windows.Forms.NumericUpDown
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
#End Region

	Private Const WM_USER As Integer = 1024
	Private Const EM_FORMATRANGE As Integer = 1081
	Private m_PinYin As New WinPIM15.cPinYin()
	Private mLineHeight As Single
	Private mPrintFont As System.Drawing.Font
	Private mIsPreview As Boolean
	Private mPageWidth As Single
	Private mPageHeight As Single
	Private mItems() As Struct9
	Private mStartDate As Date
	Private mEndDate As Date
	Private mXmlDoc As New System.Xml.XmlDocument()
	Private mXmlRoot As System.Xml.XmlElement
	Private mPrintIndex As Integer
	Public PrintType As Integer
	Public PageLayout As Short
	Public FontStyleIndex As Short
	Public PrintSelection As Boolean
	Public TotalPages As Integer
	Private mCurrentPage As Integer
	Public StartPage As Integer
	Private mRowCount As Integer
	Private mColCount As Integer
	Private mItemCount As Integer
	Public PrintQuality As Short
	Private mPageSide As Short
	Private mCurX As Integer
	Private mCurY As Integer
	Private mCurItem As Integer
	Public EndPage As Integer
	Public Copies As Integer
	Private mPageBreaks() As Integer
	Private mLetterIndex As Short
	Private mFirstChar As Integer
	Private mLastChar As Integer
	Private mLastLetter As String
	Private mHasMore As Boolean
	Private mTemplateFile As String
	Public ModuleID As Integer
End Class
End Namespace

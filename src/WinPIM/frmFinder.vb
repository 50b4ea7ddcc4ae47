' Declares the fields of a search form and handles its construction and disposal. Construction
' runs the base Form constructor and then InitializeComponent, which must run before any control
' field below is used. Disposal releases the shared components container only when disposal is
' explicit, then always passes the call on to Form. The fields at the end hold five WithEvents
' objects, query and filter strings, a late-bound object and numeric counters that share state
' across the form's methods.
Imports WinPIM15

Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmFinder
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' DebuggerNonUserCode makes the debugger step over this constructor and Dispose as non-user
	''' code.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' The base Form must be fully constructed before InitializeComponent adds controls to it
		' and sets their properties.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is False when the call comes from the finalizer, and other managed objects
		' must not be touched then, so components is released only on an explicit Dispose.
		If Disposing Then
			' The guard skips disposal when no container was ever assigned, because calling
			' Dispose on Nothing would throw a NullReferenceException.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' This runs whatever the flag, so Form always releases its own window handle and child
		' controls.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Each control is a Public or Friend WithEvents field, so other code can reach it directly,
	''' and any Handles clause on it is detached and reattached whenever the field is reassigned.
	''' </summary>
	Public WithEvents cTT As System.Windows.Forms.ToolTip
	Public WithEvents fraStatistic As System.Windows.Forms.GroupBox
	Public WithEvents cmdStatistic As System.Windows.Forms.Button
	Public WithEvents cmdGroup As System.Windows.Forms.Button
	Public WithEvents chkGroup As System.Windows.Forms.CheckBox
	Public WithEvents txtGroup As System.Windows.Forms.TextBox
	Public WithEvents cboType As System.Windows.Forms.ComboBox
	Public WithEvents cboValue As System.Windows.Forms.ComboBox
	Public WithEvents cboLogic As System.Windows.Forms.ComboBox
	Public WithEvents cboFields As System.Windows.Forms.ComboBox
	Public WithEvents cmdFind As System.Windows.Forms.Button
	Public WithEvents txtFind As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents PanelSearch As System.Windows.Forms.Panel
	Public WithEvents lvReport As SortableListView
	Public WithEvents TabStrip As System.Windows.Forms.TabControl
	Public WithEvents fraPage As System.Windows.Forms.Panel
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
	''' <summary>
	''' The same dialog instance is kept in a field, so it is reused each time it is shown rather
	''' than created per call.
	''' </summary>
	Friend WithEvents cDlg As System.Windows.Forms.OpenFileDialog
	Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
	Friend WithEvents bPrint As System.Windows.Forms.ToolStripButton
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusStrip

	Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mDel As System.Windows.Forms.ToolStripButton
	Friend WithEvents mSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mRecycle As System.Windows.Forms.ToolStripButton
	Friend WithEvents mEmpty As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
	''' <summary>
	''' The items from mContactDel through mOpenSep are ToolStripMenuItem and ToolStripSeparator
	''' fields, and those named with Sep are separators that group the menu items between them.
	''' </summary>
	Friend WithEvents ContactItemMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents mContactDel As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mMailMerge As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mTemplateNew As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mTemplateEdit As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mTemplateMerge As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mAction As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialSP As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialSP2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialHP As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialHP2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialMP As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialMP2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialBP As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mDialSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mFaxS As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mFaxH As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mFaxSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mGSMMsg As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mSMSSelect As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mSMSSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mMailEmpty As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mMailModule As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mMailModuleNew As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mMailSelect As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mCopyMail As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mWWWS As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mWWWPersonal As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mQQSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mSendIM As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mLine As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mSelAll As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mSelInv As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mChangeSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mChange As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mChangeCategory As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mChangeAccess As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mMapHome As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mMapCompany As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mMapOther As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mExport As System.Windows.Forms.ToolStripButton
	Friend WithEvents mOpen As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mOpenSep As System.Windows.Forms.ToolStripSeparator
#End Region

	''' <summary>
	''' These five objects are declared WithEvents, so handlers on this form can attach to their
	''' events with Handles clauses, and assigning a new instance moves those handlers to it.
	''' </summary>
	Friend WithEvents ECalendar As DBAppointment
	Friend WithEvents EContact As DBContact
	Friend WithEvents ETask As DBTask
	Friend WithEvents ENote As DBNote
	Friend WithEvents EMail As DBMail
	''' <summary>
	''' Dim at class level declares Private fields, so these strings belong to each form instance
	''' and start as Nothing until a method assigns them.
	''' </summary>
	Dim strSQL As String
	''' <summary>
	''' Finder is typed as Object, so member calls on it are resolved at run time, and a missing
	''' member fails only when that call executes.
	''' </summary>
	Dim Finder As Object
	Dim HelpTxt As String
	Dim poolStr As String
	Dim poolName As String
	Dim strCriteria As String
	Dim strFilter As String
	''' <summary>
	''' PreDefineTag is fixed at -99 as a Short, so it compares with other Short values without any
	''' widening conversion.
	''' </summary>
	Private Const PreDefineTag As Short = -99
	''' <summary>
	''' CalcType, WheelCount, orderPos and SortPos are zero when the form is created and keep their
	''' values between calls for as long as this form instance lives.
	''' </summary>
	Private CalcType As Short
	Private WheelCount As Integer
	Private orderPos As Integer
	Private SortPos As Integer

End Class
End Namespace

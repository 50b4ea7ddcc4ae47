' The form holds a Windows Forms options dialog: the fields for its tab pages, combo boxes, check
' boxes, buttons, pictures and its font, file and folder dialogs, plus a few private tables, a
' counter and a public flag. The constructor builds the controls through InitializeComponent, so
' no control field refers to an object until that call returns. Dispose releases the component
' container only on explicit disposal and always hands off to the base form. Option Strict Off
' allows late binding and implicit narrowing conversions anywhere in this file.
Option Strict Off
Option Explicit On
Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmOption
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Being Public, the tooltip and the controls declared Public below can be reached from outside
    ''' the form, not just from its own code.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this button's events, and assigning a new object to
    ''' the field moves those handlers to it.
    ''' </summary>
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Close_Renamed As System.Windows.Forms.Button
    ''' <summary>
    ''' The VB6 compatibility control arrays group several controls under one field and pass the
    ''' index of the control that raised an event to the handler.
    ''' </summary>
    Public WithEvents cboFile As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents cmdFile As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdFont As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    ''' <summary>
    ''' The font, open-file and folder-browser dialogs are components that the form keeps for the
    ''' life of the instance rather than creating on each use.
    ''' </summary>
    Friend WithEvents cFontDlg As System.Windows.Forms.FontDialog
    Friend WithEvents cDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cFolderDlg As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents lblSizeLimit As System.Windows.Forms.Label
    Friend WithEvents cboAutoScale As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboAttach As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtTips As System.Windows.Forms.TextBox
    Friend WithEvents _txtFontName_2 As System.Windows.Forms.TextBox
    Friend WithEvents _txtFontSize_2 As System.Windows.Forms.TextBox
    Friend WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents _Label1_0 As System.Windows.Forms.Label
    Friend WithEvents _Label1_15 As System.Windows.Forms.Label
    Friend WithEvents _cmdFont_2 As System.Windows.Forms.Button
    Friend WithEvents _Label1_16 As System.Windows.Forms.Label
    Friend WithEvents cboViewMode As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSound As System.Windows.Forms.Button
    Friend WithEvents chkPrivate As System.Windows.Forms.CheckBox
    Friend WithEvents chkTray As System.Windows.Forms.CheckBox
    Friend WithEvents chkZodiac As System.Windows.Forms.CheckBox
    Friend WithEvents chkClose As System.Windows.Forms.CheckBox
    Friend WithEvents chkProtect As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstance As System.Windows.Forms.CheckBox
    Friend WithEvents Sound_Check As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents picUAC As System.Windows.Forms.PictureBox
    Friend WithEvents FraFiles As System.Windows.Forms.GroupBox
    Friend WithEvents lstAssocations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents FrameProgram As System.Windows.Forms.GroupBox
    Friend WithEvents cboModem As System.Windows.Forms.ComboBox
    Friend WithEvents chkCall As System.Windows.Forms.CheckBox
    Friend WithEvents txtOutLine As System.Windows.Forms.TextBox
    Friend WithEvents lblModem As System.Windows.Forms.Label
    Friend WithEvents cmdFax As System.Windows.Forms.Button
    Friend WithEvents _Label1_8 As System.Windows.Forms.Label
    Friend WithEvents cboFax As System.Windows.Forms.ComboBox
    Friend WithEvents _Label1_9 As System.Windows.Forms.Label
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents _cmdFile_1 As System.Windows.Forms.Button
    Friend WithEvents lblOutLine As System.Windows.Forms.Label
    Friend WithEvents _cmdFile_2 As System.Windows.Forms.Button
    Friend WithEvents _cboFile_2 As System.Windows.Forms.ComboBox
    Friend WithEvents _cboFile_1 As System.Windows.Forms.ComboBox
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Frame20 As System.Windows.Forms.GroupBox
    Friend WithEvents _optRun_2 As System.Windows.Forms.RadioButton
    Friend WithEvents chkNotice As System.Windows.Forms.CheckBox
    Friend WithEvents _optRun_1 As System.Windows.Forms.RadioButton
    Friend WithEvents _optRun_0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Frame19 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEndTime As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtBirLead As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Image4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Image5 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents chkBlock As System.Windows.Forms.CheckBox
    Friend WithEvents Image6 As System.Windows.Forms.PictureBox
    Friend WithEvents _Label1_18 As System.Windows.Forms.Label
    Friend WithEvents cboReceipt As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents _Label1_19 As System.Windows.Forms.Label
    Friend WithEvents _Label1_20 As System.Windows.Forms.Label
    Friend WithEvents chkCheckStartup As System.Windows.Forms.CheckBox
    Friend WithEvents _Label1_21 As System.Windows.Forms.Label
    Friend WithEvents _lvAccount_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _lvAccount_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _txtFontSize_3 As System.Windows.Forms.TextBox
    Friend WithEvents _txtFontName_3 As System.Windows.Forms.TextBox
    Friend WithEvents _cmdFont_3 As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' All three tables are declared with an upper bound of 27, so each holds 28 elements and the
    ''' indices 0 to 27 are valid in every one of them.
    ''' </summary>
    Private Array_Name_Menu(27) As String
    Private Array_Name_Panel(27) As String
    Private Array_Level(27) As Short
    ''' <summary>
    ''' An Integer field starts at 0 until code assigns it.
    ''' </summary>
    Private numbevMenu As Integer
    ''' <summary>
    ''' A Boolean field defaults to False when the form is created.
    ''' </summary>
    Public AutoLoad As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base Form must be constructed before InitializeComponent runs, because the controls
        ' are added to a form that already exists.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True on an explicit Dispose call and False from the finalizer; other
        ' managed objects are touched only in the first case.
        If Disposing Then
            ' The container stays Nothing when nothing was added to it, so the check avoids a
            ' NullReferenceException.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths so the form's own window and child controls are always
        ' released.
        MyBase.Dispose(Disposing)
    End Sub
End Class
End Namespace

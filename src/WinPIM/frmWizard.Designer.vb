Namespace WinPIM
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmWizard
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
    Public WithEvents chkUTF8 As System.Windows.Forms.CheckBox
    Public WithEvents cboMailBox As System.Windows.Forms.ComboBox
    Public WithEvents cboAccount As System.Windows.Forms.ComboBox
    Public WithEvents chkOne As System.Windows.Forms.CheckBox
    Public WithEvents txtFileName As System.Windows.Forms.TextBox
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents lblMailImport As System.Windows.Forms.Label
    Public WithEvents lblReadMe As System.Windows.Forms.Label
    Public WithEvents lblFileName As System.Windows.Forms.Label
    Public WithEvents _fraPage_0 As System.Windows.Forms.Panel
    Public WithEvents chkFiles As System.Windows.Forms.CheckBox
    Public WithEvents chkFTPSave As System.Windows.Forms.CheckBox
    Public WithEvents txtFTPURL As System.Windows.Forms.TextBox
    Public WithEvents txtFTPPass As System.Windows.Forms.TextBox
    Public WithEvents txtFTPUser As System.Windows.Forms.TextBox
    Public WithEvents txtFTPName As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents fraFTP As System.Windows.Forms.GroupBox
    Public WithEvents optFTP As System.Windows.Forms.RadioButton
    Public WithEvents cmdFolder As System.Windows.Forms.Button
    Public WithEvents txtFolder As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents _fraPage_6 As System.Windows.Forms.Panel
    Public WithEvents lblEnd As System.Windows.Forms.Label
    Public WithEvents lblStart As System.Windows.Forms.Label
    Public WithEvents _fraPage_7 As System.Windows.Forms.Panel
    Public WithEvents cboImport As System.Windows.Forms.ComboBox
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents cboYS As System.Windows.Forms.ComboBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents _fraPage_3 As System.Windows.Forms.Panel
    Public WithEvents cmdInvert As System.Windows.Forms.Button
    Public WithEvents cmdSelAll As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _fraPage_2 As System.Windows.Forms.Panel
    Public WithEvents cmdView As System.Windows.Forms.Button
    Public WithEvents pbProgressBar As System.Windows.Forms.ProgressBar
    Public WithEvents lblView As System.Windows.Forms.Label
    Public WithEvents lblProgress As System.Windows.Forms.Label
    Public WithEvents _fraPage_5 As System.Windows.Forms.Panel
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
    Friend WithEvents cboStart As WinPIM15.DatePicker
    Friend WithEvents cboEnd As WinPIM15.DatePicker
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents lsField As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsSourceField As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstAction As System.Windows.Forms.ListBox
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader_0, ColumnHeader_1, ColumnHeader_2 As System.Windows.Forms.ColumnHeader
#End Region
    Private mstrFileName As String
    Private mintPage As Short
    Private mstrFields() As String
    Private mstrSourceFields() As String
    Public intMode As Short
    Public intType As Short
    Private mintCount As Integer
    Private mblnLoading As Boolean
End Class
End Namespace

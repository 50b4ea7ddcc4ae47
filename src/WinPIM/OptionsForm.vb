' Declares, as fields of a partial Windows Forms options window, its dialogs, tab pages, labels,
' text boxes, combo boxes, check boxes, radio buttons, picture boxes, group boxes and list views.
' No field is given a value here, so each stays Nothing until something assigns it. Every field is
' declared WithEvents, so any method of the class with a Handles clause on one of them is bound to
' whichever control that field currently holds.
Namespace WinPIM
Partial Class OptionsForm
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The three dialog fields hold components rather than child controls; each shows its own modal
	''' window when asked, for a font choice, a file to open or a folder path.
	''' </summary>
	Friend WithEvents FontPicker As System.Windows.Forms.FontDialog
	Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
	Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
	Friend WithEvents CaptionLabel As System.Windows.Forms.Label
	Friend WithEvents ProgramCombo As System.Windows.Forms.ComboBox
	''' <summary>
	''' Access switches between Friend and Public from here on; Friend fields are reachable only
	''' inside this assembly, while Public ones can be read and replaced by any code that holds a
	''' reference to the form.
	''' </summary>
	Public WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' From this line the control types are written without the System.Windows.Forms prefix, so
    ''' they resolve through the namespace imports in effect for the file.
    ''' </summary>
    Friend WithEvents QuotaCombo As ComboBox
    Public WithEvents Label13 As Label
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a different control to one of them detaches
    ''' its Handles-bound methods from the old control and attaches them to the new one, while
    ''' setting it to Nothing leaves those handlers attached to no control.
    ''' </summary>
    Public WithEvents txtBackup As TextBox
    Public WithEvents txtTips As TextBox
    Public WithEvents _txtFontName_2 As TextBox
    Public WithEvents _txtFontSize_2 As TextBox
    Public WithEvents Image2 As PictureBox
    Public WithEvents _Label1_0 As Label
    Public WithEvents _Label1_15 As Label
    Public WithEvents _cmdFont_2 As Button
    Public WithEvents _Label1_16 As Label
    Public WithEvents cboViewMode As ComboBox
    Public WithEvents cmdSound As Button
    Public WithEvents chkPrivate As CheckBox
    Public WithEvents chkTray As CheckBox
    Public WithEvents chkZodiac As CheckBox
    Public WithEvents chkClose As CheckBox
    Public WithEvents chkProtect As CheckBox
    Public WithEvents cmdFolder As Button
    Public WithEvents chkBackUp As CheckBox
    Public WithEvents chkInstance As CheckBox
    Public WithEvents Sound_Check As CheckBox
    Friend WithEvents SecurityTab As TabPage
    Public WithEvents picUAC As PictureBox
    Public WithEvents FraFiles As GroupBox
    Friend WithEvents AccountList As ListView
    Friend WithEvents AccountColumn As ColumnHeader
    Public WithEvents chkDefaultUser As CheckBox
    Public WithEvents FrameProgram As GroupBox
    Friend WithEvents FolderCombo As ComboBox
    Friend WithEvents ProgramCheck As CheckBox
    Public WithEvents txtOutLine As TextBox
    Public WithEvents lblModem As Label
    Public WithEvents cmdFax As Button
    Public WithEvents _Label1_8 As Label
    Public WithEvents cboFax As ComboBox
    Public WithEvents _Label1_9 As Label
    Public WithEvents lblFax As Label
    Public WithEvents _cmdFile_1 As Button
    Public WithEvents lblOutLine As Label
    Public WithEvents _cmdFile_2 As Button
    Public WithEvents _cboFile_2 As ComboBox
    Public WithEvents _cboFile_1 As ComboBox
    Public WithEvents chkDefaultMail As CheckBox
    Public WithEvents Image1 As PictureBox
    Friend WithEvents MailTab As TabPage
    Public WithEvents Frame20 As GroupBox
    Public WithEvents _optRun_2 As RadioButton
    Public WithEvents chkNotice As CheckBox
    Public WithEvents _optRun_1 As RadioButton
    Public WithEvents _optRun_0 As RadioButton
    Public WithEvents Label6 As Label
    Public WithEvents Frame19 As GroupBox
    Public WithEvents chkEndTime As CheckBox
    Public WithEvents chkTaskReminder As CheckBox
    Public WithEvents chkAppReminder As CheckBox
    Public WithEvents Label17 As Label
    Public WithEvents txtAppLead As TextBox
    Public WithEvents txtBirLead As TextBox
    Public WithEvents txtTaskLead As TextBox
    Public WithEvents Label4 As Label
    Public WithEvents Image4 As PictureBox
    Public WithEvents Label8 As Label
    Public WithEvents Image5 As PictureBox
    Friend WithEvents ReadingTab As TabPage
    Public WithEvents chkBlock As CheckBox
    Public WithEvents Image6 As PictureBox
    Public WithEvents txtRead As TextBox
    Public WithEvents txtInternal As TextBox
    Public WithEvents _Label1_18 As Label
    Public WithEvents chkRead As CheckBox
    Public WithEvents cboReceipt As ComboBox
    Public WithEvents Label22 As Label
    Public WithEvents _Label1_19 As Label
    Public WithEvents chkCheckMail As CheckBox
    Public WithEvents _Label1_20 As Label
    Public WithEvents chkCheckStartup As CheckBox
    Public WithEvents _Label1_21 As Label
    Public WithEvents lvAccount As SortableListView
End Class
End Namespace

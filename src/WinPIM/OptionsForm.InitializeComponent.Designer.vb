Namespace WinPIM
Partial Friend Class OptionsForm
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me._components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OptionsForm))
		Me.toolTip = New System.Windows.Forms.ToolTip(Me._components)
		Me.OK = New System.Windows.Forms.Button
		Me.Close_Renamed = New System.Windows.Forms.Button
		Me.cboFile = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me._components)
		Me._cboFile_1 = New System.Windows.Forms.ComboBox
		Me._cboFile_2 = New System.Windows.Forms.ComboBox
		Me.cmdFile = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me._components)
		Me._cmdFile_2 = New System.Windows.Forms.Button
		Me._cmdFile_1 = New System.Windows.Forms.Button
		Me.cmdFont = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me._components)
		Me._cmdFont_2 = New System.Windows.Forms.Button
		Me._cmdFont_3 = New System.Windows.Forms.Button
		Me._cmdFont_1 = New System.Windows.Forms.Button
		Me.optRun = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me._components)
		Me._optRun_2 = New System.Windows.Forms.RadioButton
		Me._optRun_1 = New System.Windows.Forms.RadioButton
		Me._optRun_0 = New System.Windows.Forms.RadioButton
		Me.txtFontName = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me._components)
		Me._txtFontName_2 = New System.Windows.Forms.TextBox
		Me._txtFontName_3 = New System.Windows.Forms.TextBox
		Me._txtFontName_1 = New System.Windows.Forms.TextBox
		Me.txtFontSize = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me._components)
		Me._txtFontSize_2 = New System.Windows.Forms.TextBox
		Me._txtFontSize_3 = New System.Windows.Forms.TextBox
		Me._txtFontSize_1 = New System.Windows.Forms.TextBox
		Me.FontPicker = New System.Windows.Forms.FontDialog
		Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog
		Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
		Me.GeneralTab = New System.Windows.Forms.TabPage
		Me.chkBackupMail = New System.Windows.Forms.CheckBox
		Me.CaptionLabel = New System.Windows.Forms.Label
		Me.ProgramCombo = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.QuotaCombo = New System.Windows.Forms.ComboBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.txtBackup = New System.Windows.Forms.TextBox
		Me.txtTips = New System.Windows.Forms.TextBox
		Me.Image2 = New System.Windows.Forms.PictureBox
		Me._Label1_0 = New System.Windows.Forms.Label
		Me._Label1_15 = New System.Windows.Forms.Label
		Me._Label1_16 = New System.Windows.Forms.Label
		Me.cboViewMode = New System.Windows.Forms.ComboBox
		Me.cmdSound = New System.Windows.Forms.Button
		Me.chkPrivate = New System.Windows.Forms.CheckBox
		Me.chkTray = New System.Windows.Forms.CheckBox
		Me.chkZodiac = New System.Windows.Forms.CheckBox
		Me.chkClose = New System.Windows.Forms.CheckBox
		Me.chkProtect = New System.Windows.Forms.CheckBox
		Me.cmdFolder = New System.Windows.Forms.Button
		Me.chkBackUp = New System.Windows.Forms.CheckBox
		Me.chkInstance = New System.Windows.Forms.CheckBox
		Me.Sound_Check = New System.Windows.Forms.CheckBox
		Me.SecurityTab = New System.Windows.Forms.TabPage
		Me.picUAC = New System.Windows.Forms.PictureBox
		Me.FraFiles = New System.Windows.Forms.GroupBox
		Me.AccountList = New System.Windows.Forms.ListView
		Me.AccountColumn = New System.Windows.Forms.ColumnHeader
		Me.chkDefaultUser = New System.Windows.Forms.CheckBox
		Me.FrameProgram = New System.Windows.Forms.GroupBox
		Me.ProgramPanel = New System.Windows.Forms.Panel
		Me._Label1_8 = New System.Windows.Forms.Label
		Me.cmdFax = New System.Windows.Forms.Button
		Me.lblFax = New System.Windows.Forms.Label
		Me._Label1_9 = New System.Windows.Forms.Label
		Me.cboFax = New System.Windows.Forms.ComboBox
		Me.FolderCombo = New System.Windows.Forms.ComboBox
		Me.ProgramCheck = New System.Windows.Forms.CheckBox
		Me.txtOutLine = New System.Windows.Forms.TextBox
		Me.lblModem = New System.Windows.Forms.Label
		Me.lblOutLine = New System.Windows.Forms.Label
		Me.chkDefaultMail = New System.Windows.Forms.CheckBox
		Me.Image1 = New System.Windows.Forms.PictureBox
		Me.MailTab = New System.Windows.Forms.TabPage
		Me.SendMsgLink = New System.Windows.Forms.LinkLabel
		Me.Frame20 = New System.Windows.Forms.GroupBox
		Me.chkNotice = New System.Windows.Forms.CheckBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Image5 = New System.Windows.Forms.PictureBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Frame19 = New System.Windows.Forms.GroupBox
		Me.chkEndTime = New System.Windows.Forms.CheckBox
		Me.chkTaskReminder = New System.Windows.Forms.CheckBox
		Me.chkAppReminder = New System.Windows.Forms.CheckBox
		Me.Label17 = New System.Windows.Forms.Label
		Me.txtAppLead = New System.Windows.Forms.TextBox
		Me.txtBirLead = New System.Windows.Forms.TextBox
		Me.txtTaskLead = New System.Windows.Forms.TextBox
		Me.Image4 = New System.Windows.Forms.PictureBox
		Me.ReadingTab = New System.Windows.Forms.TabPage
		Me.chkBlock = New System.Windows.Forms.CheckBox
		Me.Image6 = New System.Windows.Forms.PictureBox
		Me.txtRead = New System.Windows.Forms.TextBox
		Me.txtInternal = New System.Windows.Forms.TextBox
		Me._Label1_18 = New System.Windows.Forms.Label
		Me.chkRead = New System.Windows.Forms.CheckBox
		Me.cboReceipt = New System.Windows.Forms.ComboBox
		Me.Label22 = New System.Windows.Forms.Label
		Me._Label1_19 = New System.Windows.Forms.Label
		Me.chkCheckMail = New System.Windows.Forms.CheckBox
		Me._Label1_20 = New System.Windows.Forms.Label
		Me.chkCheckStartup = New System.Windows.Forms.CheckBox
		Me._Label1_21 = New System.Windows.Forms.Label
		Me.lvAccount = New SortableListView
		Me._lvAccount_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me._lvAccount_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
		Me.cmdDefault = New System.Windows.Forms.Button
		Me.cmdOpen = New System.Windows.Forms.Button
		Me.cmdDel = New System.Windows.Forms.Button
		Me.cmdNew = New System.Windows.Forms.Button
		Me.NotesTab = New System.Windows.Forms.TabPage
		Me.chkHideDiary = New System.Windows.Forms.CheckBox
		Me.chkNoteAttach = New System.Windows.Forms.CheckBox
		Me.Frame18 = New System.Windows.Forms.GroupBox
		Me.chkNoteGrid = New System.Windows.Forms.CheckBox
		Me.PreviewCombo = New System.Windows.Forms.ComboBox
		Me.chkNoteTips = New System.Windows.Forms.CheckBox
		Me.chkEditNote = New System.Windows.Forms.CheckBox
		Me.Frame9 = New System.Windows.Forms.GroupBox
		Me.colorNoteBack = New WinPIM16.ComboBoxColorPicker
		Me.colorNoteFore = New WinPIM16.ComboBoxColorPicker
		Me.Label11 = New System.Windows.Forms.Label
		Me._Label1_1 = New System.Windows.Forms.Label
		Me._Label1_4 = New System.Windows.Forms.Label
		Me.imgNote = New System.Windows.Forms.PictureBox
		Me.chkInfo = New System.Windows.Forms.CheckBox
		Me.TasksTab = New System.Windows.Forms.TabPage
		Me.fraTask = New System.Windows.Forms.GroupBox
		Me.colorTaskBack = New WinPIM16.ComboBoxColorPicker
		Me.colorTaskFore = New WinPIM16.ComboBoxColorPicker
		Me._Label1_24 = New System.Windows.Forms.Label
		Me._Label1_22 = New System.Windows.Forms.Label
		Me.txtTaskTag = New System.Windows.Forms.TextBox
		Me._Label1_23 = New System.Windows.Forms.Label
		Me.tvTask = New System.Windows.Forms.TreeView
		Me.Frame8 = New System.Windows.Forms.GroupBox
		Me.chkTaskTips = New System.Windows.Forms.CheckBox
		Me.chkTaskBack = New System.Windows.Forms.CheckBox
		Me.chkTaskGrid = New System.Windows.Forms.CheckBox
		Me.imgTasks = New System.Windows.Forms.PictureBox
		Me.CalendarTab = New System.Windows.Forms.TabPage
		Me.Frame14 = New System.Windows.Forms.GroupBox
		Me.cboScale = New System.Windows.Forms.ComboBox
		Me.Label18 = New System.Windows.Forms.Label
		Me.Frame7 = New System.Windows.Forms.GroupBox
		Me.cboFirstDay = New System.Windows.Forms.ComboBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.WorkTimeCheck = New System.Windows.Forms.CheckBox
		Me.cboStart = New System.Windows.Forms.ComboBox
		Me.cboEnd = New System.Windows.Forms.ComboBox
		Me.lvWeek = New System.Windows.Forms.ListView
		Me._lvWeek_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me.Label16 = New System.Windows.Forms.Label
		Me.lblStart = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me.fraLunar = New System.Windows.Forms.GroupBox
		Me.cboLunar = New System.Windows.Forms.ComboBox
		Me.imgCalendar = New System.Windows.Forms.PictureBox
		Me.fraCalendar = New System.Windows.Forms.GroupBox
		Me.colorCalendarBack = New WinPIM16.ComboBoxColorPicker
		Me.txtPre = New System.Windows.Forms.TextBox
		Me.cboStyle = New System.Windows.Forms.ComboBox
		Me.txtStyle = New System.Windows.Forms.TextBox
		Me._Label1_7 = New System.Windows.Forms.Label
		Me._Label1_3 = New System.Windows.Forms.Label
		Me.lblPre = New System.Windows.Forms.Label
		Me.colorCalendarFore = New WinPIM16.ComboBoxColorPicker
		Me.tvType = New System.Windows.Forms.TreeView
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.chkWeenNumber = New System.Windows.Forms.CheckBox
		Me.chkCalTips = New System.Windows.Forms.CheckBox
		Me.StyleTab = New System.Windows.Forms.TabPage
		Me.cmdPreDefine = New System.Windows.Forms.Button
		Me.FieldCombo = New System.Windows.Forms.ComboBox
		Me.cboName = New System.Windows.Forms.ComboBox
		Me.cmdRestoreAll = New System.Windows.Forms.Button
		Me.Image3 = New System.Windows.Forms.PictureBox
		Me.cmdRestore = New System.Windows.Forms.Button
		Me.cmdChange = New System.Windows.Forms.Button
		Me._Label1_13 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.cboCountry = New System.Windows.Forms.ComboBox
		Me._Label1_14 = New System.Windows.Forms.Label
		Me.fraListView = New System.Windows.Forms.GroupBox
		Me.chkGridLines = New System.Windows.Forms.CheckBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.chkTips = New System.Windows.Forms.CheckBox
		Me.lvField = New SortableListView
		Me._lvField_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me._lvField_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
		Me.Column4Header = New System.Windows.Forms.ColumnHeader
		Me.ImageList3 = New System.Windows.Forms.ImageList(Me._components)
		Me.tsTabStrip = New System.Windows.Forms.TabControl
		Me.Timer1 = New System.Windows.Forms.Timer(Me._components)
		CType(Me.cboFile, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdFile, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdFont, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.optRun, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtFontName, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GeneralTab.SuspendLayout()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SecurityTab.SuspendLayout()
		CType(Me.picUAC, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FraFiles.SuspendLayout()
		Me.FrameProgram.SuspendLayout()
		Me.ProgramPanel.SuspendLayout()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MailTab.SuspendLayout()
		Me.Frame20.SuspendLayout()
		CType(Me.Image5, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame19.SuspendLayout()
		CType(Me.Image4, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ReadingTab.SuspendLayout()
		CType(Me.Image6, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.NotesTab.SuspendLayout()
		Me.Frame18.SuspendLayout()
		Me.Frame9.SuspendLayout()
		CType(Me.imgNote, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TasksTab.SuspendLayout()
		Me.fraTask.SuspendLayout()
		Me.Frame8.SuspendLayout()
		CType(Me.imgTasks, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.CalendarTab.SuspendLayout()
		Me.Frame14.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.fraLunar.SuspendLayout()
		CType(Me.imgCalendar, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraCalendar.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.StyleTab.SuspendLayout()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraListView.SuspendLayout()
		Me.tsTabStrip.SuspendLayout()
		Me.SuspendLayout()
		'
		'OK
		'
		Me.OK.AutoSize = True
		Me.OK.BackColor = System.Drawing.SystemColors.Control
		Me.OK.Cursor = System.Windows.Forms.Cursors.Default
		Me.OK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OK.Location = New System.Drawing.Point(468, 505)
		Me.OK.Margin = New System.Windows.Forms.Padding(4)
		Me.OK.Name = "OK"
		Me.OK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OK.Size = New System.Drawing.Size(108, 28)
		Me.OK.TabIndex = 129
		Me.OK.Tag = "no"
		Me.OK.Text = "20000"
		Me.OK.UseVisualStyleBackColor = False
		'
		'Close_Renamed
		'
		Me.Close_Renamed.AutoSize = True
		Me.Close_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.Close_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.Close_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Close_Renamed.Location = New System.Drawing.Point(596, 505)
		Me.Close_Renamed.Margin = New System.Windows.Forms.Padding(4)
		Me.Close_Renamed.Name = "Close_Renamed"
		Me.Close_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Close_Renamed.Size = New System.Drawing.Size(108, 28)
		Me.Close_Renamed.TabIndex = 130
		Me.Close_Renamed.Tag = "no"
		Me.Close_Renamed.Text = "20001"
		Me.Close_Renamed.UseVisualStyleBackColor = False
		'
		'_cboFile_1
		'
		Me._cboFile_1.BackColor = System.Drawing.SystemColors.Window
		Me._cboFile_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cboFile_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboFile.SetIndex(Me._cboFile_1, CType(1, Short))
		Me._cboFile_1.Location = New System.Drawing.Point(192, 2)
		Me._cboFile_1.Margin = New System.Windows.Forms.Padding(4)
		Me._cboFile_1.Name = "_cboFile_1"
		Me._cboFile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cboFile_1.Size = New System.Drawing.Size(288, 23)
		Me._cboFile_1.TabIndex = 56
		'
		'_cboFile_2
		'
		Me._cboFile_2.BackColor = System.Drawing.SystemColors.Window
		Me._cboFile_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cboFile_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboFile.SetIndex(Me._cboFile_2, CType(2, Short))
		Me._cboFile_2.Location = New System.Drawing.Point(192, 40)
		Me._cboFile_2.Margin = New System.Windows.Forms.Padding(4)
		Me._cboFile_2.Name = "_cboFile_2"
		Me._cboFile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cboFile_2.Size = New System.Drawing.Size(288, 23)
		Me._cboFile_2.TabIndex = 59
		'
		'_cmdFile_2
		'
		Me._cmdFile_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdFile_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdFile_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFile.SetIndex(Me._cmdFile_2, CType(2, Short))
		Me._cmdFile_2.Location = New System.Drawing.Point(501, 40)
		Me._cmdFile_2.Margin = New System.Windows.Forms.Padding(4)
		Me._cmdFile_2.Name = "_cmdFile_2"
		Me._cmdFile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdFile_2.Size = New System.Drawing.Size(37, 25)
		Me._cmdFile_2.TabIndex = 60
		Me._cmdFile_2.Text = "20004"
		Me._cmdFile_2.UseVisualStyleBackColor = False
		'
		'_cmdFile_1
		'
		Me._cmdFile_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdFile_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdFile_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFile.SetIndex(Me._cmdFile_1, CType(1, Short))
		Me._cmdFile_1.Location = New System.Drawing.Point(501, 2)
		Me._cmdFile_1.Margin = New System.Windows.Forms.Padding(4)
		Me._cmdFile_1.Name = "_cmdFile_1"
		Me._cmdFile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdFile_1.Size = New System.Drawing.Size(37, 25)
		Me._cmdFile_1.TabIndex = 57
		Me._cmdFile_1.Text = "20004"
		Me._cmdFile_1.UseVisualStyleBackColor = False
		'
		'_cmdFont_2
		'
		Me._cmdFont_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdFont_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdFont_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFont.SetIndex(Me._cmdFont_2, CType(2, Short))
		Me._cmdFont_2.Location = New System.Drawing.Point(581, 45)
		Me._cmdFont_2.Margin = New System.Windows.Forms.Padding(4)
		Me._cmdFont_2.Name = "_cmdFont_2"
		Me._cmdFont_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdFont_2.Size = New System.Drawing.Size(87, 22)
		Me._cmdFont_2.TabIndex = 66
		Me._cmdFont_2.Text = "21616"
		Me._cmdFont_2.UseVisualStyleBackColor = False
		'
		'_cmdFont_3
		'
		Me._cmdFont_3.AutoSize = True
		Me._cmdFont_3.BackColor = System.Drawing.SystemColors.Control
		Me._cmdFont_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdFont_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFont.SetIndex(Me._cmdFont_3, CType(3, Short))
		Me._cmdFont_3.Location = New System.Drawing.Point(412, 11)
		Me._cmdFont_3.Margin = New System.Windows.Forms.Padding(4)
		Me._cmdFont_3.Name = "_cmdFont_3"
		Me._cmdFont_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdFont_3.Size = New System.Drawing.Size(119, 31)
		Me._cmdFont_3.TabIndex = 184
		Me._cmdFont_3.Text = "21616"
		Me._cmdFont_3.UseVisualStyleBackColor = False
		'
		'_cmdFont_1
		'
		Me._cmdFont_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdFont_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdFont_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFont.SetIndex(Me._cmdFont_1, CType(1, Short))
		Me._cmdFont_1.Location = New System.Drawing.Point(309, 24)
		Me._cmdFont_1.Margin = New System.Windows.Forms.Padding(4)
		Me._cmdFont_1.Name = "_cmdFont_1"
		Me._cmdFont_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdFont_1.Size = New System.Drawing.Size(87, 21)
		Me._cmdFont_1.TabIndex = 46
		Me._cmdFont_1.Text = "21616"
		Me._cmdFont_1.UseVisualStyleBackColor = False
		'
		'_optRun_2
		'
		Me._optRun_2.AutoSize = True
		Me._optRun_2.BackColor = System.Drawing.Color.Transparent
		Me._optRun_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optRun_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optRun.SetIndex(Me._optRun_2, CType(2, Short))
		Me._optRun_2.Location = New System.Drawing.Point(16, 173)
		Me._optRun_2.Margin = New System.Windows.Forms.Padding(4)
		Me._optRun_2.Name = "_optRun_2"
		Me._optRun_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optRun_2.Size = New System.Drawing.Size(68, 19)
		Me._optRun_2.TabIndex = 167
		Me._optRun_2.TabStop = True
		Me._optRun_2.Text = "21634"
		Me._optRun_2.UseVisualStyleBackColor = False
		'
		'_optRun_1
		'
		Me._optRun_1.AutoSize = True
		Me._optRun_1.BackColor = System.Drawing.Color.Transparent
		Me._optRun_1.Checked = True
		Me._optRun_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optRun_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optRun.SetIndex(Me._optRun_1, CType(1, Short))
		Me._optRun_1.Location = New System.Drawing.Point(16, 149)
		Me._optRun_1.Margin = New System.Windows.Forms.Padding(4)
		Me._optRun_1.Name = "_optRun_1"
		Me._optRun_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optRun_1.Size = New System.Drawing.Size(68, 19)
		Me._optRun_1.TabIndex = 166
		Me._optRun_1.TabStop = True
		Me._optRun_1.Text = "21633"
		Me._optRun_1.UseVisualStyleBackColor = False
		'
		'_optRun_0
		'
		Me._optRun_0.AutoSize = True
		Me._optRun_0.BackColor = System.Drawing.Color.Transparent
		Me._optRun_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optRun_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optRun.SetIndex(Me._optRun_0, CType(0, Short))
		Me._optRun_0.Location = New System.Drawing.Point(16, 125)
		Me._optRun_0.Margin = New System.Windows.Forms.Padding(4)
		Me._optRun_0.Name = "_optRun_0"
		Me._optRun_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optRun_0.Size = New System.Drawing.Size(68, 19)
		Me._optRun_0.TabIndex = 165
		Me._optRun_0.TabStop = True
		Me._optRun_0.Text = "21632"
		Me._optRun_0.UseVisualStyleBackColor = False
		'
		'_txtFontName_2
		'
		Me._txtFontName_2.AcceptsReturn = True
		Me._txtFontName_2.BackColor = System.Drawing.SystemColors.Control
		Me._txtFontName_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtFontName_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFontName.SetIndex(Me._txtFontName_2, CType(2, Short))
		Me._txtFontName_2.Location = New System.Drawing.Point(411, 45)
		Me._txtFontName_2.Margin = New System.Windows.Forms.Padding(4)
		Me._txtFontName_2.MaxLength = 0
		Me._txtFontName_2.Name = "_txtFontName_2"
		Me._txtFontName_2.ReadOnly = True
		Me._txtFontName_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtFontName_2.Size = New System.Drawing.Size(123, 25)
		Me._txtFontName_2.TabIndex = 64
		Me._txtFontName_2.TabStop = False
		'
		'_txtFontName_3
		'
		Me._txtFontName_3.AcceptsReturn = True
		Me._txtFontName_3.BackColor = System.Drawing.SystemColors.Control
		Me._txtFontName_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtFontName_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFontName.SetIndex(Me._txtFontName_3, CType(3, Short))
		Me._txtFontName_3.Location = New System.Drawing.Point(220, 11)
		Me._txtFontName_3.Margin = New System.Windows.Forms.Padding(4)
		Me._txtFontName_3.MaxLength = 0
		Me._txtFontName_3.Name = "_txtFontName_3"
		Me._txtFontName_3.ReadOnly = True
		Me._txtFontName_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtFontName_3.Size = New System.Drawing.Size(129, 25)
		Me._txtFontName_3.TabIndex = 183
		Me._txtFontName_3.TabStop = False
		'
		'_txtFontName_1
		'
		Me._txtFontName_1.AcceptsReturn = True
		Me._txtFontName_1.BackColor = System.Drawing.SystemColors.Control
		Me._txtFontName_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtFontName_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFontName.SetIndex(Me._txtFontName_1, CType(1, Short))
		Me._txtFontName_1.Location = New System.Drawing.Point(171, 24)
		Me._txtFontName_1.Margin = New System.Windows.Forms.Padding(4)
		Me._txtFontName_1.MaxLength = 0
		Me._txtFontName_1.Name = "_txtFontName_1"
		Me._txtFontName_1.ReadOnly = True
		Me._txtFontName_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtFontName_1.Size = New System.Drawing.Size(91, 25)
		Me._txtFontName_1.TabIndex = 43
		Me._txtFontName_1.TabStop = False
		'
		'_txtFontSize_2
		'
		Me._txtFontSize_2.AcceptsReturn = True
		Me._txtFontSize_2.BackColor = System.Drawing.SystemColors.Control
		Me._txtFontSize_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtFontSize_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFontSize.SetIndex(Me._txtFontSize_2, CType(2, Short))
		Me._txtFontSize_2.Location = New System.Drawing.Point(539, 45)
		Me._txtFontSize_2.Margin = New System.Windows.Forms.Padding(4)
		Me._txtFontSize_2.MaxLength = 0
		Me._txtFontSize_2.Name = "_txtFontSize_2"
		Me._txtFontSize_2.ReadOnly = True
		Me._txtFontSize_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtFontSize_2.Size = New System.Drawing.Size(37, 25)
		Me._txtFontSize_2.TabIndex = 65
		Me._txtFontSize_2.TabStop = False
		'
		'_txtFontSize_3
		'
		Me._txtFontSize_3.AcceptsReturn = True
		Me._txtFontSize_3.BackColor = System.Drawing.SystemColors.Control
		Me._txtFontSize_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtFontSize_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFontSize.SetIndex(Me._txtFontSize_3, CType(3, Short))
		Me._txtFontSize_3.Location = New System.Drawing.Point(359, 11)
		Me._txtFontSize_3.Margin = New System.Windows.Forms.Padding(4)
		Me._txtFontSize_3.MaxLength = 0
		Me._txtFontSize_3.Name = "_txtFontSize_3"
		Me._txtFontSize_3.ReadOnly = True
		Me._txtFontSize_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtFontSize_3.Size = New System.Drawing.Size(37, 25)
		Me._txtFontSize_3.TabIndex = 205
		Me._txtFontSize_3.TabStop = False
		'
		'_txtFontSize_1
		'
		Me._txtFontSize_1.AcceptsReturn = True
		Me._txtFontSize_1.BackColor = System.Drawing.SystemColors.Control
		Me._txtFontSize_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtFontSize_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFontSize.SetIndex(Me._txtFontSize_1, CType(1, Short))
		Me._txtFontSize_1.Location = New System.Drawing.Point(267, 24)
		Me._txtFontSize_1.Margin = New System.Windows.Forms.Padding(4)
		Me._txtFontSize_1.MaxLength = 0
		Me._txtFontSize_1.Name = "_txtFontSize_1"
		Me._txtFontSize_1.ReadOnly = True
		Me._txtFontSize_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtFontSize_1.Size = New System.Drawing.Size(37, 25)
		Me._txtFontSize_1.TabIndex = 45
		Me._txtFontSize_1.TabStop = False
		'
		'FontPicker
		'
		Me.FontPicker.Color = System.Drawing.SystemColors.ControlText
		'
		'FileOpenDialog
		'
		Me.FileOpenDialog.FileName = "OpenFileDialog1"
		'
		'GeneralTab
		'
		Me.GeneralTab.Controls.Add(Me.chkBackupMail)
		Me.GeneralTab.Controls.Add(Me.CaptionLabel)
		Me.GeneralTab.Controls.Add(Me.ProgramCombo)
		Me.GeneralTab.Controls.Add(Me.Label2)
		Me.GeneralTab.Controls.Add(Me.QuotaCombo)
		Me.GeneralTab.Controls.Add(Me.Label13)
		Me.GeneralTab.Controls.Add(Me.txtBackup)
		Me.GeneralTab.Controls.Add(Me.txtTips)
		Me.GeneralTab.Controls.Add(Me._txtFontName_2)
		Me.GeneralTab.Controls.Add(Me._txtFontSize_2)
		Me.GeneralTab.Controls.Add(Me.Image2)
		Me.GeneralTab.Controls.Add(Me._Label1_0)
		Me.GeneralTab.Controls.Add(Me._Label1_15)
		Me.GeneralTab.Controls.Add(Me._cmdFont_2)
		Me.GeneralTab.Controls.Add(Me._Label1_16)
		Me.GeneralTab.Controls.Add(Me.cboViewMode)
		Me.GeneralTab.Controls.Add(Me.cmdSound)
		Me.GeneralTab.Controls.Add(Me.chkPrivate)
		Me.GeneralTab.Controls.Add(Me.chkTray)
		Me.GeneralTab.Controls.Add(Me.chkZodiac)
		Me.GeneralTab.Controls.Add(Me.chkClose)
		Me.GeneralTab.Controls.Add(Me.chkProtect)
		Me.GeneralTab.Controls.Add(Me.cmdFolder)
		Me.GeneralTab.Controls.Add(Me.chkBackUp)
		Me.GeneralTab.Controls.Add(Me.chkInstance)
		Me.GeneralTab.Controls.Add(Me.Sound_Check)
		Me.GeneralTab.Location = New System.Drawing.Point(4, 25)
		Me.GeneralTab.Margin = New System.Windows.Forms.Padding(4)
		Me.GeneralTab.Name = "TabPage9"
		Me.GeneralTab.Size = New System.Drawing.Size(687, 455)
		Me.GeneralTab.TabIndex = 8
		Me.GeneralTab.Text = "30103"
		Me.GeneralTab.UseVisualStyleBackColor = True
		'
		'chkBackupMail
		'
		Me.chkBackupMail.AutoSize = True
		Me.chkBackupMail.BackColor = System.Drawing.Color.Transparent
		Me.chkBackupMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkBackupMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBackupMail.Location = New System.Drawing.Point(99, 367)
		Me.chkBackupMail.Margin = New System.Windows.Forms.Padding(4)
		Me.chkBackupMail.Name = "chkBackupMail"
		Me.chkBackupMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkBackupMail.Size = New System.Drawing.Size(69, 19)
		Me.chkBackupMail.TabIndex = 86
		Me.chkBackupMail.Text = "22674"
		Me.chkBackupMail.UseVisualStyleBackColor = False
		'
		'CaptionLabel
		'
		Me.CaptionLabel.AutoSize = True
		Me.CaptionLabel.Location = New System.Drawing.Point(411, 144)
		Me.CaptionLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.CaptionLabel.Name = "lblSizeLimit"
		Me.CaptionLabel.Size = New System.Drawing.Size(47, 15)
		Me.CaptionLabel.TabIndex = 85
		Me.CaptionLabel.Text = "22649"
		'
		'ProgramCombo
		'
		Me.ProgramCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ProgramCombo.FormattingEnabled = True
		Me.ProgramCombo.Location = New System.Drawing.Point(411, 79)
		Me.ProgramCombo.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgramCombo.Name = "cboAutoScale"
		Me.ProgramCombo.Size = New System.Drawing.Size(256, 23)
		Me.ProgramCombo.TabIndex = 68
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(77, 79)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(47, 15)
		Me.Label2.TabIndex = 67
		Me.Label2.Text = "22645"
		'
		'QuotaCombo
		'
		Me.QuotaCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.QuotaCombo.FormattingEnabled = True
		Me.QuotaCombo.Location = New System.Drawing.Point(411, 111)
		Me.QuotaCombo.Margin = New System.Windows.Forms.Padding(4)
		Me.QuotaCombo.Name = "cboAttach"
		Me.QuotaCombo.Size = New System.Drawing.Size(256, 23)
		Me.QuotaCombo.TabIndex = 67
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.Color.Transparent
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(77, 111)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(47, 15)
		Me.Label13.TabIndex = 69
		Me.Label13.Text = "50042"
		'
		'txtBackup
		'
		Me.txtBackup.AcceptsReturn = True
		Me.txtBackup.BackColor = System.Drawing.SystemColors.Control
		Me.txtBackup.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBackup.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBackup.Location = New System.Drawing.Point(407, 337)
		Me.txtBackup.Margin = New System.Windows.Forms.Padding(4)
		Me.txtBackup.MaxLength = 0
		Me.txtBackup.Name = "txtBackup"
		Me.txtBackup.ReadOnly = True
		Me.txtBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBackup.Size = New System.Drawing.Size(165, 25)
		Me.txtBackup.TabIndex = 77
		'
		'txtTips
		'
		Me.txtTips.AcceptsReturn = True
		Me.txtTips.BackColor = System.Drawing.SystemColors.Window
		Me.txtTips.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTips.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTips.Location = New System.Drawing.Point(411, 165)
		Me.txtTips.Margin = New System.Windows.Forms.Padding(4)
		Me.txtTips.MaxLength = 0
		Me.txtTips.Name = "txtTips"
		Me.txtTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTips.Size = New System.Drawing.Size(37, 25)
		Me.txtTips.TabIndex = 69
		'
		'Image2
		'
		Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
		Me.Image2.Location = New System.Drawing.Point(16, 22)
		Me.Image2.Margin = New System.Windows.Forms.Padding(4)
		Me.Image2.Name = "Image2"
		Me.Image2.Size = New System.Drawing.Size(45, 41)
		Me.Image2.TabIndex = 83
		Me.Image2.TabStop = False
		'
		'_Label1_0
		'
		Me._Label1_0.AutoSize = True
		Me._Label1_0.BackColor = System.Drawing.Color.Transparent
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_0.Location = New System.Drawing.Point(77, 11)
		Me._Label1_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(47, 15)
		Me._Label1_0.TabIndex = 61
		Me._Label1_0.Text = "21648"
		'
		'_Label1_15
		'
		Me._Label1_15.AutoSize = True
		Me._Label1_15.BackColor = System.Drawing.Color.Transparent
		Me._Label1_15.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_15.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_15.Location = New System.Drawing.Point(77, 45)
		Me._Label1_15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_15.Name = "_Label1_15"
		Me._Label1_15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_15.Size = New System.Drawing.Size(47, 15)
		Me._Label1_15.TabIndex = 63
		Me._Label1_15.Text = "22622"
		'
		'_Label1_16
		'
		Me._Label1_16.AutoSize = True
		Me._Label1_16.BackColor = System.Drawing.Color.Transparent
		Me._Label1_16.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_16.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_16.Location = New System.Drawing.Point(77, 165)
		Me._Label1_16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_16.Name = "_Label1_16"
		Me._Label1_16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_16.Size = New System.Drawing.Size(47, 15)
		Me._Label1_16.TabIndex = 68
		Me._Label1_16.Text = "22621"
		'
		'cboViewMode
		'
		Me.cboViewMode.BackColor = System.Drawing.SystemColors.Window
		Me.cboViewMode.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboViewMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboViewMode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboViewMode.Location = New System.Drawing.Point(411, 11)
		Me.cboViewMode.Margin = New System.Windows.Forms.Padding(4)
		Me.cboViewMode.Name = "cboViewMode"
		Me.cboViewMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboViewMode.Size = New System.Drawing.Size(256, 23)
		Me.cboViewMode.TabIndex = 62
		'
		'cmdSound
		'
		Me.cmdSound.AutoSize = True
		Me.cmdSound.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSound.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSound.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSound.Location = New System.Drawing.Point(411, 228)
		Me.cmdSound.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdSound.Name = "cmdSound"
		Me.cmdSound.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSound.Size = New System.Drawing.Size(257, 31)
		Me.cmdSound.TabIndex = 72
		Me.cmdSound.Text = "21652"
		Me.cmdSound.UseVisualStyleBackColor = False
		'
		'chkPrivate
		'
		Me.chkPrivate.AutoSize = True
		Me.chkPrivate.BackColor = System.Drawing.Color.Transparent
		Me.chkPrivate.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPrivate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPrivate.Location = New System.Drawing.Point(80, 395)
		Me.chkPrivate.Margin = New System.Windows.Forms.Padding(4)
		Me.chkPrivate.Name = "chkPrivate"
		Me.chkPrivate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPrivate.Size = New System.Drawing.Size(69, 19)
		Me.chkPrivate.TabIndex = 79
		Me.chkPrivate.Text = "21696"
		Me.chkPrivate.UseVisualStyleBackColor = False
		'
		'chkTray
		'
		Me.chkTray.AutoSize = True
		Me.chkTray.BackColor = System.Drawing.Color.Transparent
		Me.chkTray.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTray.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTray.Location = New System.Drawing.Point(80, 283)
		Me.chkTray.Margin = New System.Windows.Forms.Padding(4)
		Me.chkTray.Name = "chkTray"
		Me.chkTray.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTray.Size = New System.Drawing.Size(69, 19)
		Me.chkTray.TabIndex = 74
		Me.chkTray.Text = "21691"
		Me.chkTray.UseVisualStyleBackColor = False
		'
		'chkZodiac
		'
		Me.chkZodiac.AutoSize = True
		Me.chkZodiac.BackColor = System.Drawing.Color.Transparent
		Me.chkZodiac.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkZodiac.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkZodiac.Location = New System.Drawing.Point(80, 423)
		Me.chkZodiac.Margin = New System.Windows.Forms.Padding(4)
		Me.chkZodiac.Name = "chkZodiac"
		Me.chkZodiac.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkZodiac.Size = New System.Drawing.Size(69, 19)
		Me.chkZodiac.TabIndex = 80
		Me.chkZodiac.Text = "22609"
		Me.chkZodiac.UseVisualStyleBackColor = False
		'
		'chkClose
		'
		Me.chkClose.AutoSize = True
		Me.chkClose.BackColor = System.Drawing.Color.Transparent
		Me.chkClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkClose.Location = New System.Drawing.Point(80, 255)
		Me.chkClose.Margin = New System.Windows.Forms.Padding(4)
		Me.chkClose.Name = "chkClose"
		Me.chkClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkClose.Size = New System.Drawing.Size(69, 19)
		Me.chkClose.TabIndex = 73
		Me.chkClose.Text = "22600"
		Me.chkClose.UseVisualStyleBackColor = False
		'
		'chkProtect
		'
		Me.chkProtect.AutoSize = True
		Me.chkProtect.BackColor = System.Drawing.Color.Transparent
		Me.chkProtect.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkProtect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkProtect.Location = New System.Drawing.Point(80, 311)
		Me.chkProtect.Margin = New System.Windows.Forms.Padding(4)
		Me.chkProtect.Name = "chkProtect"
		Me.chkProtect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkProtect.Size = New System.Drawing.Size(69, 19)
		Me.chkProtect.TabIndex = 75
		Me.chkProtect.Text = "21650"
		Me.chkProtect.UseVisualStyleBackColor = False
		'
		'cmdFolder
		'
		Me.cmdFolder.AutoSize = True
		Me.cmdFolder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFolder.Enabled = False
		Me.cmdFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFolder.Location = New System.Drawing.Point(580, 337)
		Me.cmdFolder.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdFolder.Name = "cmdFolder"
		Me.cmdFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFolder.Size = New System.Drawing.Size(87, 31)
		Me.cmdFolder.TabIndex = 78
		Me.cmdFolder.Text = "21616"
		Me.cmdFolder.UseVisualStyleBackColor = False
		'
		'chkBackUp
		'
		Me.chkBackUp.AutoSize = True
		Me.chkBackUp.BackColor = System.Drawing.Color.Transparent
		Me.chkBackUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkBackUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBackUp.Location = New System.Drawing.Point(80, 339)
		Me.chkBackUp.Margin = New System.Windows.Forms.Padding(4)
		Me.chkBackUp.Name = "chkBackUp"
		Me.chkBackUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkBackUp.Size = New System.Drawing.Size(69, 19)
		Me.chkBackUp.TabIndex = 76
		Me.chkBackUp.Text = "21649"
		Me.chkBackUp.UseVisualStyleBackColor = False
		'
		'chkInstance
		'
		Me.chkInstance.AutoSize = True
		Me.chkInstance.BackColor = System.Drawing.Color.Transparent
		Me.chkInstance.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkInstance.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkInstance.Location = New System.Drawing.Point(80, 199)
		Me.chkInstance.Margin = New System.Windows.Forms.Padding(4)
		Me.chkInstance.Name = "chkInstance"
		Me.chkInstance.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkInstance.Size = New System.Drawing.Size(69, 19)
		Me.chkInstance.TabIndex = 70
		Me.chkInstance.Text = "21697"
		Me.chkInstance.UseVisualStyleBackColor = False
		'
		'Sound_Check
		'
		Me.Sound_Check.AutoSize = True
		Me.Sound_Check.BackColor = System.Drawing.Color.Transparent
		Me.Sound_Check.Cursor = System.Windows.Forms.Cursors.Default
		Me.Sound_Check.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Sound_Check.Location = New System.Drawing.Point(80, 227)
		Me.Sound_Check.Margin = New System.Windows.Forms.Padding(4)
		Me.Sound_Check.Name = "Sound_Check"
		Me.Sound_Check.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Sound_Check.Size = New System.Drawing.Size(69, 19)
		Me.Sound_Check.TabIndex = 71
		Me.Sound_Check.Text = "21651"
		Me.Sound_Check.UseVisualStyleBackColor = False
		'
		'SecurityTab
		'
		Me.SecurityTab.Controls.Add(Me.picUAC)
		Me.SecurityTab.Controls.Add(Me.FraFiles)
		Me.SecurityTab.Controls.Add(Me.chkDefaultUser)
		Me.SecurityTab.Controls.Add(Me.FrameProgram)
		Me.SecurityTab.Controls.Add(Me.chkDefaultMail)
		Me.SecurityTab.Controls.Add(Me.Image1)
		Me.SecurityTab.Location = New System.Drawing.Point(4, 25)
		Me.SecurityTab.Margin = New System.Windows.Forms.Padding(4)
		Me.SecurityTab.Name = "TabPage8"
		Me.SecurityTab.Size = New System.Drawing.Size(687, 455)
		Me.SecurityTab.TabIndex = 7
		Me.SecurityTab.Text = "21606"
		Me.SecurityTab.UseVisualStyleBackColor = True
		'
		'picUAC
		'
		Me.picUAC.Cursor = System.Windows.Forms.Cursors.Default
		Me.picUAC.Image = CType(resources.GetObject("picUAC.Image"), System.Drawing.Image)
		Me.picUAC.Location = New System.Drawing.Point(43, 288)
		Me.picUAC.Margin = New System.Windows.Forms.Padding(4)
		Me.picUAC.Name = "picUAC"
		Me.picUAC.Size = New System.Drawing.Size(28, 26)
		Me.picUAC.TabIndex = 221
		Me.picUAC.TabStop = False
		'
		'FraFiles
		'
		Me.FraFiles.BackColor = System.Drawing.Color.Transparent
		Me.FraFiles.Controls.Add(Me.AccountList)
		Me.FraFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FraFiles.Location = New System.Drawing.Point(80, 265)
		Me.FraFiles.Margin = New System.Windows.Forms.Padding(4)
		Me.FraFiles.Name = "FraFiles"
		Me.FraFiles.Padding = New System.Windows.Forms.Padding(0)
		Me.FraFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraFiles.Size = New System.Drawing.Size(577, 116)
		Me.FraFiles.TabIndex = 219
		Me.FraFiles.TabStop = False
		Me.FraFiles.Text = "22643"
		'
		'AccountList
		'
		Me.AccountList.CheckBoxes = True
		Me.AccountList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.AccountColumn})
		Me.AccountList.FullRowSelect = True
		Me.AccountList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.AccountList.Location = New System.Drawing.Point(20, 20)
		Me.AccountList.Margin = New System.Windows.Forms.Padding(4)
		Me.AccountList.MultiSelect = False
		Me.AccountList.Name = "lstAssocations"
		Me.AccountList.Size = New System.Drawing.Size(535, 84)
		Me.AccountList.TabIndex = 10
		Me.AccountList.UseCompatibleStateImageBehavior = False
		Me.AccountList.View = System.Windows.Forms.View.Details
		'
		'chkDefaultUser
		'
		Me.chkDefaultUser.AutoSize = True
		Me.chkDefaultUser.BackColor = System.Drawing.Color.Transparent
		Me.chkDefaultUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDefaultUser.Enabled = False
		Me.chkDefaultUser.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDefaultUser.Location = New System.Drawing.Point(80, 416)
		Me.chkDefaultUser.Margin = New System.Windows.Forms.Padding(4)
		Me.chkDefaultUser.Name = "chkDefaultUser"
		Me.chkDefaultUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDefaultUser.Size = New System.Drawing.Size(18, 17)
		Me.chkDefaultUser.TabIndex = 209
		Me.chkDefaultUser.UseVisualStyleBackColor = False
		'
		'FrameProgram
		'
		Me.FrameProgram.BackColor = System.Drawing.Color.Transparent
		Me.FrameProgram.Controls.Add(Me.ProgramPanel)
		Me.FrameProgram.Controls.Add(Me.FolderCombo)
		Me.FrameProgram.Controls.Add(Me.ProgramCheck)
		Me.FrameProgram.Controls.Add(Me.txtOutLine)
		Me.FrameProgram.Controls.Add(Me.lblModem)
		Me.FrameProgram.Controls.Add(Me.lblOutLine)
		Me.FrameProgram.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrameProgram.Location = New System.Drawing.Point(80, 16)
		Me.FrameProgram.Margin = New System.Windows.Forms.Padding(4)
		Me.FrameProgram.Name = "FrameProgram"
		Me.FrameProgram.Padding = New System.Windows.Forms.Padding(0)
		Me.FrameProgram.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameProgram.Size = New System.Drawing.Size(577, 241)
		Me.FrameProgram.TabIndex = 102
		Me.FrameProgram.TabStop = False
		Me.FrameProgram.Text = "21639"
		'
		'ProgramPanel
		'
		Me.ProgramPanel.Controls.Add(Me._Label1_8)
		Me.ProgramPanel.Controls.Add(Me._cboFile_1)
		Me.ProgramPanel.Controls.Add(Me._cboFile_2)
		Me.ProgramPanel.Controls.Add(Me._cmdFile_2)
		Me.ProgramPanel.Controls.Add(Me._cmdFile_1)
		Me.ProgramPanel.Controls.Add(Me.cmdFax)
		Me.ProgramPanel.Controls.Add(Me.lblFax)
		Me.ProgramPanel.Controls.Add(Me._Label1_9)
		Me.ProgramPanel.Controls.Add(Me.cboFax)
		Me.ProgramPanel.Location = New System.Drawing.Point(20, 125)
		Me.ProgramPanel.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgramPanel.Name = "PanelProgram"
		Me.ProgramPanel.Size = New System.Drawing.Size(553, 112)
		Me.ProgramPanel.TabIndex = 144
		'
		'_Label1_8
		'
		Me._Label1_8.AutoSize = True
		Me._Label1_8.BackColor = System.Drawing.Color.Transparent
		Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_8.Location = New System.Drawing.Point(0, 2)
		Me._Label1_8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_8.Name = "_Label1_8"
		Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_8.Size = New System.Drawing.Size(47, 15)
		Me._Label1_8.TabIndex = 55
		Me._Label1_8.Text = "21641"
		'
		'cmdFax
		'
		Me.cmdFax.AutoSize = True
		Me.cmdFax.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFax.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFax.Location = New System.Drawing.Point(501, 76)
		Me.cmdFax.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdFax.Name = "cmdFax"
		Me.cmdFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFax.Size = New System.Drawing.Size(37, 31)
		Me.cmdFax.TabIndex = 139
		Me.cmdFax.Text = "?"
		Me.cmdFax.UseVisualStyleBackColor = False
		'
		'lblFax
		'
		Me.lblFax.AutoSize = True
		Me.lblFax.BackColor = System.Drawing.Color.Transparent
		Me.lblFax.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFax.Location = New System.Drawing.Point(0, 76)
		Me.lblFax.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFax.Name = "lblFax"
		Me.lblFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFax.Size = New System.Drawing.Size(47, 15)
		Me.lblFax.TabIndex = 141
		Me.lblFax.Text = "22613"
		'
		'_Label1_9
		'
		Me._Label1_9.AutoSize = True
		Me._Label1_9.BackColor = System.Drawing.Color.Transparent
		Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_9.Location = New System.Drawing.Point(0, 40)
		Me._Label1_9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_9.Name = "_Label1_9"
		Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_9.Size = New System.Drawing.Size(47, 15)
		Me._Label1_9.TabIndex = 58
		Me._Label1_9.Text = "21642"
		'
		'cboFax
		'
		Me.cboFax.BackColor = System.Drawing.SystemColors.Window
		Me.cboFax.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboFax.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboFax.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboFax.Location = New System.Drawing.Point(192, 76)
		Me.cboFax.Margin = New System.Windows.Forms.Padding(4)
		Me.cboFax.Name = "cboFax"
		Me.cboFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboFax.Size = New System.Drawing.Size(288, 23)
		Me.cboFax.TabIndex = 138
		'
		'FolderCombo
		'
		Me.FolderCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.FolderCombo.FormattingEnabled = True
		Me.FolderCombo.Location = New System.Drawing.Point(209, 31)
		Me.FolderCombo.Margin = New System.Windows.Forms.Padding(4)
		Me.FolderCombo.Name = "cboModem"
		Me.FolderCombo.Size = New System.Drawing.Size(288, 23)
		Me.FolderCombo.TabIndex = 143
		'
		'ProgramCheck
		'
		Me.ProgramCheck.AutoSize = True
		Me.ProgramCheck.Location = New System.Drawing.Point(52, 64)
		Me.ProgramCheck.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgramCheck.Name = "chkCall"
		Me.ProgramCheck.Size = New System.Drawing.Size(69, 19)
		Me.ProgramCheck.TabIndex = 142
		Me.ProgramCheck.Text = "22655"
		Me.ProgramCheck.UseVisualStyleBackColor = True
		'
		'txtOutLine
		'
		Me.txtOutLine.AcceptsReturn = True
		Me.txtOutLine.BackColor = System.Drawing.SystemColors.Window
		Me.txtOutLine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtOutLine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtOutLine.Location = New System.Drawing.Point(444, 91)
		Me.txtOutLine.Margin = New System.Windows.Forms.Padding(4)
		Me.txtOutLine.MaxLength = 0
		Me.txtOutLine.Name = "txtOutLine"
		Me.txtOutLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtOutLine.Size = New System.Drawing.Size(53, 25)
		Me.txtOutLine.TabIndex = 54
		'
		'lblModem
		'
		Me.lblModem.AutoSize = True
		Me.lblModem.BackColor = System.Drawing.Color.Transparent
		Me.lblModem.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblModem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblModem.Location = New System.Drawing.Point(17, 31)
		Me.lblModem.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblModem.Name = "lblModem"
		Me.lblModem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblModem.Size = New System.Drawing.Size(47, 15)
		Me.lblModem.TabIndex = 50
		Me.lblModem.Text = "22656"
		'
		'lblOutLine
		'
		Me.lblOutLine.AutoSize = True
		Me.lblOutLine.BackColor = System.Drawing.Color.Transparent
		Me.lblOutLine.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOutLine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOutLine.Location = New System.Drawing.Point(49, 91)
		Me.lblOutLine.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblOutLine.Name = "lblOutLine"
		Me.lblOutLine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOutLine.Size = New System.Drawing.Size(47, 15)
		Me.lblOutLine.TabIndex = 53
		Me.lblOutLine.Text = "21643"
		'
		'chkDefaultMail
		'
		Me.chkDefaultMail.AutoSize = True
		Me.chkDefaultMail.BackColor = System.Drawing.Color.Transparent
		Me.chkDefaultMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDefaultMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDefaultMail.Location = New System.Drawing.Point(80, 389)
		Me.chkDefaultMail.Margin = New System.Windows.Forms.Padding(4)
		Me.chkDefaultMail.Name = "chkDefaultMail"
		Me.chkDefaultMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDefaultMail.Size = New System.Drawing.Size(69, 19)
		Me.chkDefaultMail.TabIndex = 208
		Me.chkDefaultMail.Text = "22638"
		Me.chkDefaultMail.UseVisualStyleBackColor = False
		'
		'Image1
		'
		Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
		Me.Image1.Location = New System.Drawing.Point(16, 22)
		Me.Image1.Margin = New System.Windows.Forms.Padding(4)
		Me.Image1.Name = "Image1"
		Me.Image1.Size = New System.Drawing.Size(43, 38)
		Me.Image1.TabIndex = 220
		Me.Image1.TabStop = False
		'
		'MailTab
		'
		Me.MailTab.Controls.Add(Me.SendMsgLink)
		Me.MailTab.Controls.Add(Me.Frame20)
		Me.MailTab.Controls.Add(Me.Frame19)
		Me.MailTab.Controls.Add(Me.Image4)
		Me.MailTab.Location = New System.Drawing.Point(4, 25)
		Me.MailTab.Margin = New System.Windows.Forms.Padding(4)
		Me.MailTab.Name = "TabPage7"
		Me.MailTab.Size = New System.Drawing.Size(687, 455)
		Me.MailTab.TabIndex = 6
		Me.MailTab.Text = "21603"
		Me.MailTab.UseVisualStyleBackColor = True
		'
		'SendMsgLink
		'
		Me.SendMsgLink.AutoSize = True
		Me.SendMsgLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
		Me.SendMsgLink.Location = New System.Drawing.Point(77, 431)
		Me.SendMsgLink.Name = "lnkSendMsg"
		Me.SendMsgLink.Size = New System.Drawing.Size(47, 15)
		Me.SendMsgLink.TabIndex = 210
		Me.SendMsgLink.TabStop = True
		Me.SendMsgLink.Text = "21270"
		Me.SendMsgLink.Visible = False
		'
		'Frame20
		'
		Me.Frame20.BackColor = System.Drawing.Color.Transparent
		Me.Frame20.Controls.Add(Me._optRun_2)
		Me.Frame20.Controls.Add(Me.chkNotice)
		Me.Frame20.Controls.Add(Me.Label4)
		Me.Frame20.Controls.Add(Me._optRun_1)
		Me.Frame20.Controls.Add(Me.Label8)
		Me.Frame20.Controls.Add(Me._optRun_0)
		Me.Frame20.Controls.Add(Me.Image5)
		Me.Frame20.Controls.Add(Me.Label6)
		Me.Frame20.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame20.Location = New System.Drawing.Point(80, 14)
		Me.Frame20.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame20.Name = "Frame20"
		Me.Frame20.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame20.Size = New System.Drawing.Size(577, 235)
		Me.Frame20.TabIndex = 143
		Me.Frame20.TabStop = False
		Me.Frame20.Text = "22617"
		'
		'chkNotice
		'
		Me.chkNotice.AutoSize = True
		Me.chkNotice.BackColor = System.Drawing.Color.Transparent
		Me.chkNotice.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkNotice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkNotice.Location = New System.Drawing.Point(16, 70)
		Me.chkNotice.Margin = New System.Windows.Forms.Padding(4)
		Me.chkNotice.Name = "chkNotice"
		Me.chkNotice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkNotice.Size = New System.Drawing.Size(69, 19)
		Me.chkNotice.TabIndex = 144
		Me.chkNotice.Text = "21631"
		Me.chkNotice.UseVisualStyleBackColor = False
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(37, 209)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(47, 15)
		Me.Label4.TabIndex = 207
		Me.Label4.Text = "22637"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.Color.Transparent
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(13, 22)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(547, 50)
		Me.Label8.TabIndex = 154
		Me.Label8.Text = "21638"
		'
		'Image5
		'
		Me.Image5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image5.Image = CType(resources.GetObject("Image5.Image"), System.Drawing.Image)
		Me.Image5.Location = New System.Drawing.Point(16, 209)
		Me.Image5.Margin = New System.Windows.Forms.Padding(4)
		Me.Image5.Name = "Image5"
		Me.Image5.Size = New System.Drawing.Size(21, 19)
		Me.Image5.TabIndex = 208
		Me.Image5.TabStop = False
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.Color.Transparent
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(16, 103)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(47, 15)
		Me.Label6.TabIndex = 145
		Me.Label6.Text = "22618"
		'
		'Frame19
		'
		Me.Frame19.BackColor = System.Drawing.Color.Transparent
		Me.Frame19.Controls.Add(Me.chkEndTime)
		Me.Frame19.Controls.Add(Me.chkTaskReminder)
		Me.Frame19.Controls.Add(Me.chkAppReminder)
		Me.Frame19.Controls.Add(Me.Label17)
		Me.Frame19.Controls.Add(Me.txtAppLead)
		Me.Frame19.Controls.Add(Me.txtBirLead)
		Me.Frame19.Controls.Add(Me.txtTaskLead)
		Me.Frame19.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame19.Location = New System.Drawing.Point(80, 257)
		Me.Frame19.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame19.Name = "Frame19"
		Me.Frame19.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame19.Size = New System.Drawing.Size(577, 159)
		Me.Frame19.TabIndex = 142
		Me.Frame19.TabStop = False
		Me.Frame19.Text = "21203"
		'
		'chkEndTime
		'
		Me.chkEndTime.AutoSize = True
		Me.chkEndTime.BackColor = System.Drawing.Color.Transparent
		Me.chkEndTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEndTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEndTime.Location = New System.Drawing.Point(15, 122)
		Me.chkEndTime.Margin = New System.Windows.Forms.Padding(4)
		Me.chkEndTime.Name = "chkEndTime"
		Me.chkEndTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEndTime.Size = New System.Drawing.Size(69, 19)
		Me.chkEndTime.TabIndex = 154
		Me.chkEndTime.Text = "21680"
		Me.chkEndTime.UseVisualStyleBackColor = False
		'
		'chkTaskReminder
		'
		Me.chkTaskReminder.AutoSize = True
		Me.chkTaskReminder.BackColor = System.Drawing.Color.Transparent
		Me.chkTaskReminder.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTaskReminder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTaskReminder.Location = New System.Drawing.Point(15, 60)
		Me.chkTaskReminder.Margin = New System.Windows.Forms.Padding(4)
		Me.chkTaskReminder.Name = "chkTaskReminder"
		Me.chkTaskReminder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTaskReminder.Size = New System.Drawing.Size(69, 19)
		Me.chkTaskReminder.TabIndex = 150
		Me.chkTaskReminder.Text = "22619"
		Me.chkTaskReminder.UseVisualStyleBackColor = False
		'
		'chkAppReminder
		'
		Me.chkAppReminder.AutoSize = True
		Me.chkAppReminder.BackColor = System.Drawing.Color.Transparent
		Me.chkAppReminder.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAppReminder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAppReminder.Location = New System.Drawing.Point(15, 30)
		Me.chkAppReminder.Margin = New System.Windows.Forms.Padding(4)
		Me.chkAppReminder.Name = "chkAppReminder"
		Me.chkAppReminder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAppReminder.Size = New System.Drawing.Size(69, 19)
		Me.chkAppReminder.TabIndex = 148
		Me.chkAppReminder.Text = "22615"
		Me.chkAppReminder.UseVisualStyleBackColor = False
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.BackColor = System.Drawing.Color.Transparent
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(12, 90)
		Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(47, 15)
		Me.Label17.TabIndex = 152
		Me.Label17.Text = "22620"
		'
		'txtAppLead
		'
		Me.txtAppLead.AcceptsReturn = True
		Me.txtAppLead.BackColor = System.Drawing.SystemColors.Control
		Me.txtAppLead.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAppLead.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAppLead.Location = New System.Drawing.Point(399, 30)
		Me.txtAppLead.Margin = New System.Windows.Forms.Padding(4)
		Me.txtAppLead.MaxLength = 0
		Me.txtAppLead.Name = "txtAppLead"
		Me.txtAppLead.ReadOnly = True
		Me.txtAppLead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAppLead.Size = New System.Drawing.Size(43, 25)
		Me.txtAppLead.TabIndex = 149
		'
		'txtBirLead
		'
		Me.txtBirLead.AcceptsReturn = True
		Me.txtBirLead.BackColor = System.Drawing.SystemColors.Window
		Me.txtBirLead.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBirLead.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBirLead.Location = New System.Drawing.Point(399, 90)
		Me.txtBirLead.Margin = New System.Windows.Forms.Padding(4)
		Me.txtBirLead.MaxLength = 0
		Me.txtBirLead.Name = "txtBirLead"
		Me.txtBirLead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBirLead.Size = New System.Drawing.Size(43, 25)
		Me.txtBirLead.TabIndex = 153
		'
		'txtTaskLead
		'
		Me.txtTaskLead.AcceptsReturn = True
		Me.txtTaskLead.BackColor = System.Drawing.SystemColors.Control
		Me.txtTaskLead.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTaskLead.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTaskLead.Location = New System.Drawing.Point(399, 60)
		Me.txtTaskLead.Margin = New System.Windows.Forms.Padding(4)
		Me.txtTaskLead.MaxLength = 0
		Me.txtTaskLead.Name = "txtTaskLead"
		Me.txtTaskLead.ReadOnly = True
		Me.txtTaskLead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTaskLead.Size = New System.Drawing.Size(43, 25)
		Me.txtTaskLead.TabIndex = 151
		'
		'Image4
		'
		Me.Image4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image4.Image = CType(resources.GetObject("Image4.Image"), System.Drawing.Image)
		Me.Image4.Location = New System.Drawing.Point(16, 22)
		Me.Image4.Margin = New System.Windows.Forms.Padding(4)
		Me.Image4.Name = "Image4"
		Me.Image4.Size = New System.Drawing.Size(47, 44)
		Me.Image4.TabIndex = 209
		Me.Image4.TabStop = False
		'
		'ReadingTab
		'
		Me.ReadingTab.Controls.Add(Me.chkBlock)
		Me.ReadingTab.Controls.Add(Me.Image6)
		Me.ReadingTab.Controls.Add(Me.txtRead)
		Me.ReadingTab.Controls.Add(Me.txtInternal)
		Me.ReadingTab.Controls.Add(Me._Label1_18)
		Me.ReadingTab.Controls.Add(Me.chkRead)
		Me.ReadingTab.Controls.Add(Me.cboReceipt)
		Me.ReadingTab.Controls.Add(Me.Label22)
		Me.ReadingTab.Controls.Add(Me._Label1_19)
		Me.ReadingTab.Controls.Add(Me.chkCheckMail)
		Me.ReadingTab.Controls.Add(Me._Label1_20)
		Me.ReadingTab.Controls.Add(Me.chkCheckStartup)
		Me.ReadingTab.Controls.Add(Me._Label1_21)
		Me.ReadingTab.Controls.Add(Me.lvAccount)
		Me.ReadingTab.Controls.Add(Me._txtFontSize_3)
		Me.ReadingTab.Controls.Add(Me._txtFontName_3)
		Me.ReadingTab.Controls.Add(Me._cmdFont_3)
		Me.ReadingTab.Controls.Add(Me.cmdDefault)
		Me.ReadingTab.Controls.Add(Me.cmdOpen)
		Me.ReadingTab.Controls.Add(Me.cmdDel)
		Me.ReadingTab.Controls.Add(Me.cmdNew)
		Me.ReadingTab.Location = New System.Drawing.Point(4, 25)
		Me.ReadingTab.Margin = New System.Windows.Forms.Padding(4)
		Me.ReadingTab.Name = "TabPage6"
		Me.ReadingTab.Size = New System.Drawing.Size(687, 455)
		Me.ReadingTab.TabIndex = 5
		Me.ReadingTab.Text = "10414"
		Me.ReadingTab.UseVisualStyleBackColor = True
		'
		'chkBlock
		'
		Me.chkBlock.AutoSize = True
		Me.chkBlock.BackColor = System.Drawing.Color.Transparent
		Me.chkBlock.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkBlock.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBlock.Location = New System.Drawing.Point(80, 291)
		Me.chkBlock.Margin = New System.Windows.Forms.Padding(4)
		Me.chkBlock.Name = "chkBlock"
		Me.chkBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkBlock.Size = New System.Drawing.Size(69, 19)
		Me.chkBlock.TabIndex = 197
		Me.chkBlock.Text = "22640"
		Me.chkBlock.UseVisualStyleBackColor = False
		'
		'Image6
		'
		Me.Image6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image6.Image = CType(resources.GetObject("Image6.Image"), System.Drawing.Image)
		Me.Image6.Location = New System.Drawing.Point(16, 22)
		Me.Image6.Margin = New System.Windows.Forms.Padding(4)
		Me.Image6.Name = "Image6"
		Me.Image6.Size = New System.Drawing.Size(44, 41)
		Me.Image6.TabIndex = 206
		Me.Image6.TabStop = False
		'
		'txtRead
		'
		Me.txtRead.AcceptsReturn = True
		Me.txtRead.BackColor = System.Drawing.SystemColors.Control
		Me.txtRead.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRead.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRead.Location = New System.Drawing.Point(220, 358)
		Me.txtRead.Margin = New System.Windows.Forms.Padding(4)
		Me.txtRead.MaxLength = 0
		Me.txtRead.Name = "txtRead"
		Me.txtRead.ReadOnly = True
		Me.txtRead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRead.Size = New System.Drawing.Size(32, 25)
		Me.txtRead.TabIndex = 200
		'
		'txtInternal
		'
		Me.txtInternal.AcceptsReturn = True
		Me.txtInternal.BackColor = System.Drawing.SystemColors.Control
		Me.txtInternal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtInternal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtInternal.Location = New System.Drawing.Point(220, 391)
		Me.txtInternal.Margin = New System.Windows.Forms.Padding(4)
		Me.txtInternal.MaxLength = 0
		Me.txtInternal.Name = "txtInternal"
		Me.txtInternal.ReadOnly = True
		Me.txtInternal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtInternal.Size = New System.Drawing.Size(32, 25)
		Me.txtInternal.TabIndex = 203
		'
		'_Label1_18
		'
		Me._Label1_18.AutoSize = True
		Me._Label1_18.BackColor = System.Drawing.Color.Transparent
		Me._Label1_18.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_18.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_18.Location = New System.Drawing.Point(77, 11)
		Me._Label1_18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_18.Name = "_Label1_18"
		Me._Label1_18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_18.Size = New System.Drawing.Size(47, 15)
		Me._Label1_18.TabIndex = 182
		Me._Label1_18.Text = "22622"
		'
		'chkRead
		'
		Me.chkRead.AutoSize = True
		Me.chkRead.BackColor = System.Drawing.Color.Transparent
		Me.chkRead.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRead.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRead.Location = New System.Drawing.Point(80, 356)
		Me.chkRead.Margin = New System.Windows.Forms.Padding(4)
		Me.chkRead.Name = "chkRead"
		Me.chkRead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRead.Size = New System.Drawing.Size(69, 19)
		Me.chkRead.TabIndex = 199
		Me.chkRead.Text = "32079"
		Me.chkRead.UseVisualStyleBackColor = False
		'
		'cboReceipt
		'
		Me.cboReceipt.BackColor = System.Drawing.SystemColors.Window
		Me.cboReceipt.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboReceipt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboReceipt.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboReceipt.Location = New System.Drawing.Point(220, 49)
		Me.cboReceipt.Margin = New System.Windows.Forms.Padding(4)
		Me.cboReceipt.Name = "cboReceipt"
		Me.cboReceipt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboReceipt.Size = New System.Drawing.Size(309, 23)
		Me.cboReceipt.TabIndex = 188
		'
		'Label22
		'
		Me.Label22.AutoSize = True
		Me.Label22.BackColor = System.Drawing.Color.Transparent
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label22.Location = New System.Drawing.Point(77, 95)
		Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(47, 15)
		Me.Label22.TabIndex = 189
		Me.Label22.Text = "32043"
		'
		'_Label1_19
		'
		Me._Label1_19.AutoSize = True
		Me._Label1_19.BackColor = System.Drawing.Color.Transparent
		Me._Label1_19.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_19.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_19.Location = New System.Drawing.Point(261, 396)
		Me._Label1_19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_19.Name = "_Label1_19"
		Me._Label1_19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_19.Size = New System.Drawing.Size(47, 15)
		Me._Label1_19.TabIndex = 204
		Me._Label1_19.Text = "40060"
		'
		'chkCheckMail
		'
		Me.chkCheckMail.AutoSize = True
		Me.chkCheckMail.BackColor = System.Drawing.Color.Transparent
		Me.chkCheckMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCheckMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCheckMail.Location = New System.Drawing.Point(80, 389)
		Me.chkCheckMail.Margin = New System.Windows.Forms.Padding(4)
		Me.chkCheckMail.Name = "chkCheckMail"
		Me.chkCheckMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCheckMail.Size = New System.Drawing.Size(69, 19)
		Me.chkCheckMail.TabIndex = 202
		Me.chkCheckMail.Text = "40059"
		Me.chkCheckMail.UseVisualStyleBackColor = False
		'
		'_Label1_20
		'
		Me._Label1_20.AutoSize = True
		Me._Label1_20.BackColor = System.Drawing.Color.Transparent
		Me._Label1_20.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_20.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_20.Location = New System.Drawing.Point(77, 49)
		Me._Label1_20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_20.Name = "_Label1_20"
		Me._Label1_20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_20.Size = New System.Drawing.Size(47, 15)
		Me._Label1_20.TabIndex = 187
		Me._Label1_20.Text = "22632"
		'
		'chkCheckStartup
		'
		Me.chkCheckStartup.AutoSize = True
		Me.chkCheckStartup.BackColor = System.Drawing.Color.Transparent
		Me.chkCheckStartup.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCheckStartup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCheckStartup.Location = New System.Drawing.Point(80, 324)
		Me.chkCheckStartup.Margin = New System.Windows.Forms.Padding(4)
		Me.chkCheckStartup.Name = "chkCheckStartup"
		Me.chkCheckStartup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCheckStartup.Size = New System.Drawing.Size(69, 19)
		Me.chkCheckStartup.TabIndex = 198
		Me.chkCheckStartup.Text = "32067"
		Me.chkCheckStartup.UseVisualStyleBackColor = False
		'
		'_Label1_21
		'
		Me._Label1_21.AutoSize = True
		Me._Label1_21.BackColor = System.Drawing.Color.Transparent
		Me._Label1_21.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_21.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_21.Location = New System.Drawing.Point(261, 358)
		Me._Label1_21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_21.Name = "_Label1_21"
		Me._Label1_21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_21.Size = New System.Drawing.Size(47, 15)
		Me._Label1_21.TabIndex = 201
		Me._Label1_21.Text = "32080"
		'
		'lvAccount
		'
		Me.lvAccount.Activation = System.Windows.Forms.ItemActivation.OneClick
		Me.lvAccount.BackColor = System.Drawing.SystemColors.Window
		Me.lvAccount.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvAccount_ColumnHeader_1, Me._lvAccount_ColumnHeader_2})
		Me.lvAccount.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvAccount.FullRowSelect = True
		Me.lvAccount.HideSelection = False
		Me.lvAccount.Location = New System.Drawing.Point(80, 119)
		Me.lvAccount.Margin = New System.Windows.Forms.Padding(4)
		Me.lvAccount.MultiSelect = False
		Me.lvAccount.Name = "lvAccount"
		Me.lvAccount.OwnerDraw = True
		Me.lvAccount.Size = New System.Drawing.Size(449, 152)
		Me.lvAccount.TabIndex = 190
		Me.lvAccount.UseCompatibleStateImageBehavior = False
		Me.lvAccount.View = System.Windows.Forms.View.Details
		'
		'_lvAccount_ColumnHeader_1
		'
		Me._lvAccount_ColumnHeader_1.Text = "21602"
		Me._lvAccount_ColumnHeader_1.Width = 133
		'
		'_lvAccount_ColumnHeader_2
		'
		Me._lvAccount_ColumnHeader_2.Text = "10414"
		Me._lvAccount_ColumnHeader_2.Width = 170
		'
		'cmdDefault
		'
		Me.cmdDefault.AutoSize = True
		Me.cmdDefault.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDefault.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDefault.Enabled = False
		Me.cmdDefault.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDefault.Location = New System.Drawing.Point(552, 224)
		Me.cmdDefault.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdDefault.Name = "cmdDefault"
		Me.cmdDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDefault.Size = New System.Drawing.Size(119, 31)
		Me.cmdDefault.TabIndex = 194
		Me.cmdDefault.Text = "32042"
		Me.cmdDefault.UseVisualStyleBackColor = False
		'
		'cmdOpen
		'
		Me.cmdOpen.AutoSize = True
		Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpen.Enabled = False
		Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpen.Location = New System.Drawing.Point(552, 189)
		Me.cmdOpen.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdOpen.Name = "cmdOpen"
		Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpen.Size = New System.Drawing.Size(119, 31)
		Me.cmdOpen.TabIndex = 193
		Me.cmdOpen.Text = "10419"
		Me.cmdOpen.UseVisualStyleBackColor = False
		'
		'cmdDel
		'
		Me.cmdDel.AutoSize = True
		Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDel.Enabled = False
		Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDel.Location = New System.Drawing.Point(552, 154)
		Me.cmdDel.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdDel.Name = "cmdDel"
		Me.cmdDel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDel.Size = New System.Drawing.Size(119, 31)
		Me.cmdDel.TabIndex = 192
		Me.cmdDel.Text = "20305"
		Me.cmdDel.UseVisualStyleBackColor = False
		'
		'cmdNew
		'
		Me.cmdNew.AutoSize = True
		Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNew.Location = New System.Drawing.Point(552, 119)
		Me.cmdNew.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNew.Size = New System.Drawing.Size(119, 31)
		Me.cmdNew.TabIndex = 191
		Me.cmdNew.Text = "20208"
		Me.cmdNew.UseVisualStyleBackColor = False
		'
		'NotesTab
		'
		Me.NotesTab.Controls.Add(Me.chkHideDiary)
		Me.NotesTab.Controls.Add(Me.chkNoteAttach)
		Me.NotesTab.Controls.Add(Me.Frame18)
		Me.NotesTab.Controls.Add(Me.chkEditNote)
		Me.NotesTab.Controls.Add(Me.Frame9)
		Me.NotesTab.Controls.Add(Me.imgNote)
		Me.NotesTab.Controls.Add(Me.chkInfo)
		Me.NotesTab.Location = New System.Drawing.Point(4, 25)
		Me.NotesTab.Margin = New System.Windows.Forms.Padding(4)
		Me.NotesTab.Name = "TabPage5"
		Me.NotesTab.Size = New System.Drawing.Size(687, 455)
		Me.NotesTab.TabIndex = 4
		Me.NotesTab.Text = "30117"
		Me.NotesTab.UseVisualStyleBackColor = True
		'
		'chkHideDiary
		'
		Me.chkHideDiary.AutoSize = True
		Me.chkHideDiary.BackColor = System.Drawing.Color.Transparent
		Me.chkHideDiary.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkHideDiary.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkHideDiary.Location = New System.Drawing.Point(76, 376)
		Me.chkHideDiary.Margin = New System.Windows.Forms.Padding(4)
		Me.chkHideDiary.Name = "chkHideDiary"
		Me.chkHideDiary.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkHideDiary.Size = New System.Drawing.Size(69, 19)
		Me.chkHideDiary.TabIndex = 179
		Me.chkHideDiary.Text = "22667"
		Me.chkHideDiary.UseVisualStyleBackColor = False
		'
		'chkNoteAttach
		'
		Me.chkNoteAttach.AutoSize = True
		Me.chkNoteAttach.BackColor = System.Drawing.Color.Transparent
		Me.chkNoteAttach.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkNoteAttach.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkNoteAttach.Location = New System.Drawing.Point(76, 349)
		Me.chkNoteAttach.Margin = New System.Windows.Forms.Padding(4)
		Me.chkNoteAttach.Name = "chkNoteAttach"
		Me.chkNoteAttach.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkNoteAttach.Size = New System.Drawing.Size(69, 19)
		Me.chkNoteAttach.TabIndex = 177
		Me.chkNoteAttach.Text = "22642"
		Me.chkNoteAttach.UseVisualStyleBackColor = False
		'
		'Frame18
		'
		Me.Frame18.BackColor = System.Drawing.Color.Transparent
		Me.Frame18.Controls.Add(Me.chkNoteGrid)
		Me.Frame18.Controls.Add(Me.PreviewCombo)
		Me.Frame18.Controls.Add(Me.chkNoteTips)
		Me.Frame18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame18.Location = New System.Drawing.Point(80, 162)
		Me.Frame18.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame18.Name = "Frame18"
		Me.Frame18.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame18.Size = New System.Drawing.Size(417, 112)
		Me.Frame18.TabIndex = 137
		Me.Frame18.TabStop = False
		Me.Frame18.Text = "21601"
		'
		'chkNoteGrid
		'
		Me.chkNoteGrid.AutoSize = True
		Me.chkNoteGrid.BackColor = System.Drawing.Color.Transparent
		Me.chkNoteGrid.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkNoteGrid.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkNoteGrid.Location = New System.Drawing.Point(267, 75)
		Me.chkNoteGrid.Margin = New System.Windows.Forms.Padding(4)
		Me.chkNoteGrid.Name = "chkNoteGrid"
		Me.chkNoteGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkNoteGrid.Size = New System.Drawing.Size(69, 19)
		Me.chkNoteGrid.TabIndex = 51
		Me.chkNoteGrid.Text = "21612"
		Me.chkNoteGrid.UseVisualStyleBackColor = False
		'
		'PreviewCombo
		'
		Me.PreviewCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.PreviewCombo.FormattingEnabled = True
		Me.PreviewCombo.Location = New System.Drawing.Point(24, 31)
		Me.PreviewCombo.Margin = New System.Windows.Forms.Padding(4)
		Me.PreviewCombo.Name = "cboPreview"
		Me.PreviewCombo.Size = New System.Drawing.Size(371, 23)
		Me.PreviewCombo.TabIndex = 50
		'
		'chkNoteTips
		'
		Me.chkNoteTips.AutoSize = True
		Me.chkNoteTips.BackColor = System.Drawing.Color.Transparent
		Me.chkNoteTips.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkNoteTips.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkNoteTips.Location = New System.Drawing.Point(24, 75)
		Me.chkNoteTips.Margin = New System.Windows.Forms.Padding(4)
		Me.chkNoteTips.Name = "chkNoteTips"
		Me.chkNoteTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkNoteTips.Size = New System.Drawing.Size(69, 19)
		Me.chkNoteTips.TabIndex = 49
		Me.chkNoteTips.Text = "21613"
		Me.chkNoteTips.UseVisualStyleBackColor = False
		'
		'chkEditNote
		'
		Me.chkEditNote.AutoSize = True
		Me.chkEditNote.BackColor = System.Drawing.Color.Transparent
		Me.chkEditNote.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEditNote.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEditNote.Location = New System.Drawing.Point(76, 322)
		Me.chkEditNote.Margin = New System.Windows.Forms.Padding(4)
		Me.chkEditNote.Name = "chkEditNote"
		Me.chkEditNote.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEditNote.Size = New System.Drawing.Size(69, 19)
		Me.chkEditNote.TabIndex = 176
		Me.chkEditNote.Text = "30426"
		Me.chkEditNote.UseVisualStyleBackColor = False
		'
		'Frame9
		'
		Me.Frame9.BackColor = System.Drawing.Color.Transparent
		Me.Frame9.Controls.Add(Me.colorNoteBack)
		Me.Frame9.Controls.Add(Me.colorNoteFore)
		Me.Frame9.Controls.Add(Me.Label11)
		Me.Frame9.Controls.Add(Me._Label1_1)
		Me.Frame9.Controls.Add(Me._cmdFont_1)
		Me.Frame9.Controls.Add(Me._txtFontSize_1)
		Me.Frame9.Controls.Add(Me._Label1_4)
		Me.Frame9.Controls.Add(Me._txtFontName_1)
		Me.Frame9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame9.Location = New System.Drawing.Point(80, 14)
		Me.Frame9.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame9.Name = "Frame9"
		Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame9.Size = New System.Drawing.Size(417, 130)
		Me.Frame9.TabIndex = 117
		Me.Frame9.TabStop = False
		Me.Frame9.Text = "30117"
		'
		'colorNoteBack
		'
		Me.colorNoteBack.BackColor = System.Drawing.SystemColors.Window
		Me.colorNoteBack.DefaultColor = System.Drawing.SystemColors.Window
		Me.colorNoteBack.ForeColor = System.Drawing.SystemColors.WindowText
		Me.colorNoteBack.GradientEndColor = System.Drawing.Color.White
		Me.colorNoteBack.GradientStartColor = System.Drawing.Color.White
		Me.colorNoteBack.Location = New System.Drawing.Point(171, 91)
		Me.colorNoteBack.Margin = New System.Windows.Forms.Padding(4)
		Me.colorNoteBack.Name = "colorNoteBack"
		Me.colorNoteBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.colorNoteBack.SelectedColor = System.Drawing.Color.Empty
		Me.colorNoteBack.Size = New System.Drawing.Size(225, 21)
		Me.colorNoteBack.TabIndex = 221
		Me.colorNoteBack.TabStop = False
		Me.colorNoteBack.TextHoverColor = System.Drawing.Color.Blue
		'
		'colorNoteFore
		'
		Me.colorNoteFore.BackColor = System.Drawing.SystemColors.Window
		Me.colorNoteFore.DefaultColor = System.Drawing.SystemColors.WindowText
		Me.colorNoteFore.ForeColor = System.Drawing.SystemColors.WindowText
		Me.colorNoteFore.GradientEndColor = System.Drawing.Color.White
		Me.colorNoteFore.GradientStartColor = System.Drawing.Color.White
		Me.colorNoteFore.Location = New System.Drawing.Point(171, 58)
		Me.colorNoteFore.Margin = New System.Windows.Forms.Padding(4)
		Me.colorNoteFore.Name = "colorNoteFore"
		Me.colorNoteFore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.colorNoteFore.SelectedColor = System.Drawing.Color.Empty
		Me.colorNoteFore.Size = New System.Drawing.Size(225, 21)
		Me.colorNoteFore.TabIndex = 220
		Me.colorNoteFore.TabStop = False
		Me.colorNoteFore.TextHoverColor = System.Drawing.Color.Blue
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.Color.Transparent
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(21, 89)
		Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(47, 15)
		Me.Label11.TabIndex = 128
		Me.Label11.Text = "21681"
		'
		'_Label1_1
		'
		Me._Label1_1.AutoSize = True
		Me._Label1_1.BackColor = System.Drawing.Color.Transparent
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_1.Location = New System.Drawing.Point(21, 51)
		Me._Label1_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(47, 15)
		Me._Label1_1.TabIndex = 126
		Me._Label1_1.Text = "21628"
		'
		'_Label1_4
		'
		Me._Label1_4.AutoSize = True
		Me._Label1_4.BackColor = System.Drawing.Color.Transparent
		Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_4.Location = New System.Drawing.Point(21, 24)
		Me._Label1_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_4.Name = "_Label1_4"
		Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_4.Size = New System.Drawing.Size(47, 15)
		Me._Label1_4.TabIndex = 42
		Me._Label1_4.Text = "22622"
		'
		'imgNote
		'
		Me.imgNote.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgNote.Image = CType(resources.GetObject("imgNote.Image"), System.Drawing.Image)
		Me.imgNote.Location = New System.Drawing.Point(16, 22)
		Me.imgNote.Margin = New System.Windows.Forms.Padding(4)
		Me.imgNote.Name = "imgNote"
		Me.imgNote.Size = New System.Drawing.Size(45, 41)
		Me.imgNote.TabIndex = 178
		Me.imgNote.TabStop = False
		'
		'chkInfo
		'
		Me.chkInfo.AutoSize = True
		Me.chkInfo.BackColor = System.Drawing.Color.Transparent
		Me.chkInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkInfo.Location = New System.Drawing.Point(76, 295)
		Me.chkInfo.Margin = New System.Windows.Forms.Padding(4)
		Me.chkInfo.Name = "chkInfo"
		Me.chkInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkInfo.Size = New System.Drawing.Size(69, 19)
		Me.chkInfo.TabIndex = 173
		Me.chkInfo.Text = "22629"
		Me.chkInfo.UseVisualStyleBackColor = False
		'
		'TasksTab
		'
		Me.TasksTab.Controls.Add(Me.fraTask)
		Me.TasksTab.Controls.Add(Me.Frame8)
		Me.TasksTab.Controls.Add(Me.imgTasks)
		Me.TasksTab.Location = New System.Drawing.Point(4, 25)
		Me.TasksTab.Margin = New System.Windows.Forms.Padding(4)
		Me.TasksTab.Name = "TabPage4"
		Me.TasksTab.Size = New System.Drawing.Size(687, 455)
		Me.TasksTab.TabIndex = 3
		Me.TasksTab.Text = "30113"
		Me.TasksTab.UseVisualStyleBackColor = True
		'
		'fraTask
		'
		Me.fraTask.BackColor = System.Drawing.Color.Transparent
		Me.fraTask.Controls.Add(Me.colorTaskBack)
		Me.fraTask.Controls.Add(Me.colorTaskFore)
		Me.fraTask.Controls.Add(Me._Label1_24)
		Me.fraTask.Controls.Add(Me._Label1_22)
		Me.fraTask.Controls.Add(Me.txtTaskTag)
		Me.fraTask.Controls.Add(Me._Label1_23)
		Me.fraTask.Controls.Add(Me.tvTask)
		Me.fraTask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTask.Location = New System.Drawing.Point(80, 102)
		Me.fraTask.Margin = New System.Windows.Forms.Padding(4)
		Me.fraTask.Name = "fraTask"
		Me.fraTask.Padding = New System.Windows.Forms.Padding(0)
		Me.fraTask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTask.Size = New System.Drawing.Size(577, 331)
		Me.fraTask.TabIndex = 210
		Me.fraTask.TabStop = False
		Me.fraTask.Text = "22625"
		'
		'colorTaskBack
		'
		Me.colorTaskBack.BackColor = System.Drawing.SystemColors.Window
		Me.colorTaskBack.DefaultColor = System.Drawing.Color.Empty
		Me.colorTaskBack.ForeColor = System.Drawing.SystemColors.WindowText
		Me.colorTaskBack.GradientEndColor = System.Drawing.Color.White
		Me.colorTaskBack.GradientStartColor = System.Drawing.Color.White
		Me.colorTaskBack.Location = New System.Drawing.Point(401, 96)
		Me.colorTaskBack.Margin = New System.Windows.Forms.Padding(4)
		Me.colorTaskBack.Name = "colorTaskBack"
		Me.colorTaskBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.colorTaskBack.SelectedColor = System.Drawing.Color.Empty
		Me.colorTaskBack.Size = New System.Drawing.Size(151, 21)
		Me.colorTaskBack.TabIndex = 220
		Me.colorTaskBack.TabStop = False
		Me.colorTaskBack.TextHoverColor = System.Drawing.Color.Blue
		'
		'colorTaskFore
		'
		Me.colorTaskFore.BackColor = System.Drawing.SystemColors.Window
		Me.colorTaskFore.DefaultColor = System.Drawing.SystemColors.Window
		Me.colorTaskFore.ForeColor = System.Drawing.SystemColors.WindowText
		Me.colorTaskFore.GradientEndColor = System.Drawing.Color.White
		Me.colorTaskFore.GradientStartColor = System.Drawing.Color.White
		Me.colorTaskFore.Location = New System.Drawing.Point(401, 62)
		Me.colorTaskFore.Margin = New System.Windows.Forms.Padding(4)
		Me.colorTaskFore.Name = "colorTaskFore"
		Me.colorTaskFore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.colorTaskFore.SelectedColor = System.Drawing.Color.Empty
		Me.colorTaskFore.Size = New System.Drawing.Size(151, 21)
		Me.colorTaskFore.TabIndex = 219
		Me.colorTaskFore.TabStop = False
		Me.colorTaskFore.TextHoverColor = System.Drawing.Color.Blue
		'
		'_Label1_24
		'
		Me._Label1_24.AutoSize = True
		Me._Label1_24.BackColor = System.Drawing.Color.Transparent
		Me._Label1_24.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_24.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_24.Location = New System.Drawing.Point(305, 25)
		Me._Label1_24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_24.Name = "_Label1_24"
		Me._Label1_24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_24.Size = New System.Drawing.Size(47, 15)
		Me._Label1_24.TabIndex = 218
		Me._Label1_24.Text = "21626"
		'
		'_Label1_22
		'
		Me._Label1_22.AutoSize = True
		Me._Label1_22.BackColor = System.Drawing.Color.Transparent
		Me._Label1_22.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_22.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_22.Location = New System.Drawing.Point(305, 99)
		Me._Label1_22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_22.Name = "_Label1_22"
		Me._Label1_22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_22.Size = New System.Drawing.Size(47, 15)
		Me._Label1_22.TabIndex = 216
		Me._Label1_22.Tag = "4"
		Me._Label1_22.Text = "21629"
		'
		'txtTaskTag
		'
		Me.txtTaskTag.AcceptsReturn = True
		Me.txtTaskTag.BackColor = System.Drawing.SystemColors.Window
		Me.txtTaskTag.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTaskTag.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTaskTag.Location = New System.Drawing.Point(401, 25)
		Me.txtTaskTag.Margin = New System.Windows.Forms.Padding(4)
		Me.txtTaskTag.MaxLength = 0
		Me.txtTaskTag.Name = "txtTaskTag"
		Me.txtTaskTag.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTaskTag.Size = New System.Drawing.Size(149, 25)
		Me.txtTaskTag.TabIndex = 212
		'
		'_Label1_23
		'
		Me._Label1_23.AutoSize = True
		Me._Label1_23.BackColor = System.Drawing.Color.Transparent
		Me._Label1_23.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_23.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_23.Location = New System.Drawing.Point(305, 62)
		Me._Label1_23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_23.Name = "_Label1_23"
		Me._Label1_23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_23.Size = New System.Drawing.Size(47, 15)
		Me._Label1_23.TabIndex = 217
		Me._Label1_23.Text = "21628"
		'
		'tvTask
		'
		Me.tvTask.FullRowSelect = True
		Me.tvTask.Location = New System.Drawing.Point(11, 25)
		Me.tvTask.Margin = New System.Windows.Forms.Padding(4)
		Me.tvTask.Name = "tvTask"
		Me.tvTask.ShowLines = False
		Me.tvTask.ShowRootLines = False
		Me.tvTask.Size = New System.Drawing.Size(256, 286)
		Me.tvTask.TabIndex = 215
		'
		'Frame8
		'
		Me.Frame8.BackColor = System.Drawing.Color.Transparent
		Me.Frame8.Controls.Add(Me.chkTaskTips)
		Me.Frame8.Controls.Add(Me.chkTaskBack)
		Me.Frame8.Controls.Add(Me.chkTaskGrid)
		Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame8.Location = New System.Drawing.Point(80, 15)
		Me.Frame8.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame8.Name = "Frame8"
		Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame8.Size = New System.Drawing.Size(577, 80)
		Me.Frame8.TabIndex = 115
		Me.Frame8.TabStop = False
		Me.Frame8.Text = "30115"
		'
		'chkTaskTips
		'
		Me.chkTaskTips.AutoSize = True
		Me.chkTaskTips.BackColor = System.Drawing.Color.Transparent
		Me.chkTaskTips.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTaskTips.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTaskTips.Location = New System.Drawing.Point(11, 46)
		Me.chkTaskTips.Margin = New System.Windows.Forms.Padding(4)
		Me.chkTaskTips.Name = "chkTaskTips"
		Me.chkTaskTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTaskTips.Size = New System.Drawing.Size(69, 19)
		Me.chkTaskTips.TabIndex = 106
		Me.chkTaskTips.Text = "21613"
		Me.chkTaskTips.UseVisualStyleBackColor = False
		'
		'chkTaskBack
		'
		Me.chkTaskBack.AutoSize = True
		Me.chkTaskBack.BackColor = System.Drawing.Color.Transparent
		Me.chkTaskBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTaskBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTaskBack.Location = New System.Drawing.Point(309, 19)
		Me.chkTaskBack.Margin = New System.Windows.Forms.Padding(4)
		Me.chkTaskBack.Name = "chkTaskBack"
		Me.chkTaskBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTaskBack.Size = New System.Drawing.Size(69, 19)
		Me.chkTaskBack.TabIndex = 38
		Me.chkTaskBack.Text = "22631"
		Me.chkTaskBack.UseVisualStyleBackColor = False
		'
		'chkTaskGrid
		'
		Me.chkTaskGrid.AutoSize = True
		Me.chkTaskGrid.BackColor = System.Drawing.Color.Transparent
		Me.chkTaskGrid.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTaskGrid.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTaskGrid.Location = New System.Drawing.Point(11, 19)
		Me.chkTaskGrid.Margin = New System.Windows.Forms.Padding(4)
		Me.chkTaskGrid.Name = "chkTaskGrid"
		Me.chkTaskGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTaskGrid.Size = New System.Drawing.Size(69, 19)
		Me.chkTaskGrid.TabIndex = 37
		Me.chkTaskGrid.Text = "21612"
		Me.chkTaskGrid.UseVisualStyleBackColor = False
		'
		'imgTasks
		'
		Me.imgTasks.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgTasks.Image = CType(resources.GetObject("imgTasks.Image"), System.Drawing.Image)
		Me.imgTasks.Location = New System.Drawing.Point(16, 22)
		Me.imgTasks.Margin = New System.Windows.Forms.Padding(4)
		Me.imgTasks.Name = "imgTasks"
		Me.imgTasks.Size = New System.Drawing.Size(45, 41)
		Me.imgTasks.TabIndex = 211
		Me.imgTasks.TabStop = False
		'
		'CalendarTab
		'
		Me.CalendarTab.Controls.Add(Me.Frame14)
		Me.CalendarTab.Controls.Add(Me.Frame7)
		Me.CalendarTab.Controls.Add(Me.fraLunar)
		Me.CalendarTab.Controls.Add(Me.imgCalendar)
		Me.CalendarTab.Controls.Add(Me.fraCalendar)
		Me.CalendarTab.Controls.Add(Me.Frame2)
		Me.CalendarTab.Location = New System.Drawing.Point(4, 25)
		Me.CalendarTab.Margin = New System.Windows.Forms.Padding(4)
		Me.CalendarTab.Name = "TabPage2"
		Me.CalendarTab.Size = New System.Drawing.Size(687, 455)
		Me.CalendarTab.TabIndex = 1
		Me.CalendarTab.Text = "30111"
		Me.CalendarTab.UseVisualStyleBackColor = True
		'
		'Frame14
		'
		Me.Frame14.BackColor = System.Drawing.Color.Transparent
		Me.Frame14.Controls.Add(Me.cboScale)
		Me.Frame14.Controls.Add(Me.Label18)
		Me.Frame14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame14.Location = New System.Drawing.Point(469, 208)
		Me.Frame14.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame14.Name = "Frame14"
		Me.Frame14.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame14.Size = New System.Drawing.Size(193, 61)
		Me.Frame14.TabIndex = 155
		Me.Frame14.TabStop = False
		Me.Frame14.Text = "10460"
		'
		'cboScale
		'
		Me.cboScale.BackColor = System.Drawing.SystemColors.Window
		Me.cboScale.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboScale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboScale.Location = New System.Drawing.Point(128, 21)
		Me.cboScale.Margin = New System.Windows.Forms.Padding(4)
		Me.cboScale.Name = "cboScale"
		Me.cboScale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboScale.Size = New System.Drawing.Size(53, 23)
		Me.cboScale.TabIndex = 31
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.BackColor = System.Drawing.Color.Transparent
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label18.Location = New System.Drawing.Point(8, 29)
		Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(47, 15)
		Me.Label18.TabIndex = 30
		Me.Label18.Text = "22623"
		'
		'Frame7
		'
		Me.Frame7.BackColor = System.Drawing.Color.Transparent
		Me.Frame7.Controls.Add(Me.cboFirstDay)
		Me.Frame7.Controls.Add(Me.Label9)
		Me.Frame7.Controls.Add(Me.WorkTimeCheck)
		Me.Frame7.Controls.Add(Me.cboStart)
		Me.Frame7.Controls.Add(Me.cboEnd)
		Me.Frame7.Controls.Add(Me.lvWeek)
		Me.Frame7.Controls.Add(Me.Label16)
		Me.Frame7.Controls.Add(Me.lblStart)
		Me.Frame7.Controls.Add(Me.Label15)
		Me.Frame7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame7.Location = New System.Drawing.Point(80, 15)
		Me.Frame7.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame7.Name = "Frame7"
		Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame7.Size = New System.Drawing.Size(353, 254)
		Me.Frame7.TabIndex = 132
		Me.Frame7.TabStop = False
		Me.Frame7.Text = "21672"
		'
		'cboFirstDay
		'
		Me.cboFirstDay.BackColor = System.Drawing.SystemColors.Window
		Me.cboFirstDay.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboFirstDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboFirstDay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboFirstDay.Location = New System.Drawing.Point(159, 192)
		Me.cboFirstDay.Margin = New System.Windows.Forms.Padding(4)
		Me.cboFirstDay.Name = "cboFirstDay"
		Me.cboFirstDay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboFirstDay.Size = New System.Drawing.Size(169, 23)
		Me.cboFirstDay.TabIndex = 25
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.BackColor = System.Drawing.Color.Transparent
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(160, 170)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(47, 15)
		Me.Label9.TabIndex = 24
		Me.Label9.Text = "21667"
		'
		'WorkTimeCheck
		'
		Me.WorkTimeCheck.AutoSize = True
		Me.WorkTimeCheck.Location = New System.Drawing.Point(160, 135)
		Me.WorkTimeCheck.Margin = New System.Windows.Forms.Padding(4)
		Me.WorkTimeCheck.Name = "chkWorkTime"
		Me.WorkTimeCheck.Size = New System.Drawing.Size(69, 19)
		Me.WorkTimeCheck.TabIndex = 23
		Me.WorkTimeCheck.Text = "22661"
		Me.WorkTimeCheck.UseVisualStyleBackColor = True
		'
		'cboStart
		'
		Me.cboStart.BackColor = System.Drawing.SystemColors.Window
		Me.cboStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStart.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboStart.Location = New System.Drawing.Point(160, 46)
		Me.cboStart.Margin = New System.Windows.Forms.Padding(4)
		Me.cboStart.Name = "cboStart"
		Me.cboStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboStart.Size = New System.Drawing.Size(169, 23)
		Me.cboStart.TabIndex = 20
		'
		'cboEnd
		'
		Me.cboEnd.BackColor = System.Drawing.SystemColors.Window
		Me.cboEnd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboEnd.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboEnd.Location = New System.Drawing.Point(160, 101)
		Me.cboEnd.Margin = New System.Windows.Forms.Padding(4)
		Me.cboEnd.Name = "cboEnd"
		Me.cboEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboEnd.Size = New System.Drawing.Size(169, 23)
		Me.cboEnd.TabIndex = 22
		'
		'lvWeek
		'
		Me.lvWeek.BackColor = System.Drawing.SystemColors.Window
		Me.lvWeek.CheckBoxes = True
		Me.lvWeek.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvWeek_ColumnHeader_1})
		Me.lvWeek.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvWeek.FullRowSelect = True
		Me.lvWeek.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lvWeek.Location = New System.Drawing.Point(21, 46)
		Me.lvWeek.Margin = New System.Windows.Forms.Padding(4)
		Me.lvWeek.Name = "lvWeek"
		Me.lvWeek.Size = New System.Drawing.Size(128, 189)
		Me.lvWeek.TabIndex = 18
		Me.lvWeek.UseCompatibleStateImageBehavior = False
		Me.lvWeek.View = System.Windows.Forms.View.Details
		'
		'_lvWeek_ColumnHeader_1
		'
		Me._lvWeek_ColumnHeader_1.Width = 1
		'
		'Label16
		'
		Me.Label16.AutoSize = True
		Me.Label16.BackColor = System.Drawing.Color.Transparent
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16.Location = New System.Drawing.Point(21, 22)
		Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(47, 15)
		Me.Label16.TabIndex = 17
		Me.Label16.Text = "22601"
		'
		'lblStart
		'
		Me.lblStart.AutoSize = True
		Me.lblStart.BackColor = System.Drawing.Color.Transparent
		Me.lblStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStart.Location = New System.Drawing.Point(160, 22)
		Me.lblStart.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblStart.Name = "lblStart"
		Me.lblStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStart.Size = New System.Drawing.Size(47, 15)
		Me.lblStart.TabIndex = 19
		Me.lblStart.Text = "21216"
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.BackColor = System.Drawing.Color.Transparent
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(160, 82)
		Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(47, 15)
		Me.Label15.TabIndex = 21
		Me.Label15.Text = "21217"
		'
		'fraLunar
		'
		Me.fraLunar.BackColor = System.Drawing.Color.Transparent
		Me.fraLunar.Controls.Add(Me.cboLunar)
		Me.fraLunar.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraLunar.Location = New System.Drawing.Point(469, 116)
		Me.fraLunar.Margin = New System.Windows.Forms.Padding(4)
		Me.fraLunar.Name = "fraLunar"
		Me.fraLunar.Padding = New System.Windows.Forms.Padding(0)
		Me.fraLunar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraLunar.Size = New System.Drawing.Size(193, 70)
		Me.fraLunar.TabIndex = 112
		Me.fraLunar.TabStop = False
		Me.fraLunar.Text = "21666"
		'
		'cboLunar
		'
		Me.cboLunar.BackColor = System.Drawing.SystemColors.Window
		Me.cboLunar.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboLunar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLunar.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboLunar.Location = New System.Drawing.Point(11, 29)
		Me.cboLunar.Margin = New System.Windows.Forms.Padding(4)
		Me.cboLunar.Name = "cboLunar"
		Me.cboLunar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboLunar.Size = New System.Drawing.Size(171, 23)
		Me.cboLunar.TabIndex = 29
		'
		'imgCalendar
		'
		Me.imgCalendar.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgCalendar.Image = CType(resources.GetObject("imgCalendar.Image"), System.Drawing.Image)
		Me.imgCalendar.Location = New System.Drawing.Point(16, 22)
		Me.imgCalendar.Margin = New System.Windows.Forms.Padding(4)
		Me.imgCalendar.Name = "imgCalendar"
		Me.imgCalendar.Size = New System.Drawing.Size(44, 38)
		Me.imgCalendar.TabIndex = 156
		Me.imgCalendar.TabStop = False
		'
		'fraCalendar
		'
		Me.fraCalendar.BackColor = System.Drawing.Color.Transparent
		Me.fraCalendar.Controls.Add(Me.colorCalendarBack)
		Me.fraCalendar.Controls.Add(Me.txtPre)
		Me.fraCalendar.Controls.Add(Me.cboStyle)
		Me.fraCalendar.Controls.Add(Me.txtStyle)
		Me.fraCalendar.Controls.Add(Me._Label1_7)
		Me.fraCalendar.Controls.Add(Me._Label1_3)
		Me.fraCalendar.Controls.Add(Me.lblPre)
		Me.fraCalendar.Controls.Add(Me.colorCalendarFore)
		Me.fraCalendar.Controls.Add(Me.tvType)
		Me.fraCalendar.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCalendar.Location = New System.Drawing.Point(80, 276)
		Me.fraCalendar.Margin = New System.Windows.Forms.Padding(4)
		Me.fraCalendar.Name = "fraCalendar"
		Me.fraCalendar.Padding = New System.Windows.Forms.Padding(0)
		Me.fraCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCalendar.Size = New System.Drawing.Size(588, 159)
		Me.fraCalendar.TabIndex = 91
		Me.fraCalendar.TabStop = False
		Me.fraCalendar.Text = "22625"
		'
		'colorCalendarBack
		'
		Me.colorCalendarBack.BackColor = System.Drawing.SystemColors.Window
		Me.colorCalendarBack.DefaultColor = System.Drawing.Color.Empty
		Me.colorCalendarBack.ForeColor = System.Drawing.SystemColors.WindowText
		Me.colorCalendarBack.GradientEndColor = System.Drawing.Color.White
		Me.colorCalendarBack.GradientStartColor = System.Drawing.Color.White
		Me.colorCalendarBack.Location = New System.Drawing.Point(395, 122)
		Me.colorCalendarBack.Margin = New System.Windows.Forms.Padding(4)
		Me.colorCalendarBack.Name = "colorCalendarBack"
		Me.colorCalendarBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.colorCalendarBack.SelectedColor = System.Drawing.Color.Empty
		Me.colorCalendarBack.Size = New System.Drawing.Size(183, 21)
		Me.colorCalendarBack.TabIndex = 173
		Me.colorCalendarBack.TabStop = False
		Me.colorCalendarBack.TextHoverColor = System.Drawing.Color.Blue
		'
		'txtPre
		'
		Me.txtPre.AcceptsReturn = True
		Me.txtPre.BackColor = System.Drawing.SystemColors.Window
		Me.txtPre.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPre.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPre.Location = New System.Drawing.Point(395, 55)
		Me.txtPre.Margin = New System.Windows.Forms.Padding(4)
		Me.txtPre.MaxLength = 0
		Me.txtPre.Name = "txtPre"
		Me.txtPre.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPre.Size = New System.Drawing.Size(181, 25)
		Me.txtPre.TabIndex = 36
		'
		'cboStyle
		'
		Me.cboStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.cboStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStyle.Location = New System.Drawing.Point(299, 20)
		Me.cboStyle.Margin = New System.Windows.Forms.Padding(4)
		Me.cboStyle.Name = "cboStyle"
		Me.cboStyle.Size = New System.Drawing.Size(53, 26)
		Me.cboStyle.TabIndex = 33
		'
		'txtStyle
		'
		Me.txtStyle.AcceptsReturn = True
		Me.txtStyle.BackColor = System.Drawing.SystemColors.Window
		Me.txtStyle.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStyle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtStyle.Location = New System.Drawing.Point(395, 21)
		Me.txtStyle.Margin = New System.Windows.Forms.Padding(4)
		Me.txtStyle.MaxLength = 0
		Me.txtStyle.Name = "txtStyle"
		Me.txtStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtStyle.Size = New System.Drawing.Size(181, 25)
		Me.txtStyle.TabIndex = 34
		'
		'_Label1_7
		'
		Me._Label1_7.AutoSize = True
		Me._Label1_7.BackColor = System.Drawing.Color.Transparent
		Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_7.Location = New System.Drawing.Point(299, 89)
		Me._Label1_7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_7.Name = "_Label1_7"
		Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_7.Size = New System.Drawing.Size(47, 15)
		Me._Label1_7.TabIndex = 171
		Me._Label1_7.Text = "21628"
		'
		'_Label1_3
		'
		Me._Label1_3.AutoSize = True
		Me._Label1_3.BackColor = System.Drawing.Color.Transparent
		Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_3.Location = New System.Drawing.Point(299, 116)
		Me._Label1_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_3.Name = "_Label1_3"
		Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_3.Size = New System.Drawing.Size(47, 15)
		Me._Label1_3.TabIndex = 172
		Me._Label1_3.Tag = "4"
		Me._Label1_3.Text = "21629"
		'
		'lblPre
		'
		Me.lblPre.AutoSize = True
		Me.lblPre.BackColor = System.Drawing.Color.Transparent
		Me.lblPre.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPre.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPre.Location = New System.Drawing.Point(299, 55)
		Me.lblPre.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblPre.Name = "lblPre"
		Me.lblPre.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPre.Size = New System.Drawing.Size(47, 15)
		Me.lblPre.TabIndex = 35
		Me.lblPre.Text = "22641"
		'
		'colorCalendarFore
		'
		Me.colorCalendarFore.BackColor = System.Drawing.SystemColors.Window
		Me.colorCalendarFore.DefaultColor = System.Drawing.Color.Empty
		Me.colorCalendarFore.ForeColor = System.Drawing.SystemColors.WindowText
		Me.colorCalendarFore.GradientEndColor = System.Drawing.Color.White
		Me.colorCalendarFore.GradientStartColor = System.Drawing.Color.White
		Me.colorCalendarFore.Location = New System.Drawing.Point(395, 89)
		Me.colorCalendarFore.Margin = New System.Windows.Forms.Padding(4)
		Me.colorCalendarFore.Name = "colorCalendarFore"
		Me.colorCalendarFore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.colorCalendarFore.SelectedColor = System.Drawing.Color.Empty
		Me.colorCalendarFore.Size = New System.Drawing.Size(183, 21)
		Me.colorCalendarFore.TabIndex = 169
		Me.colorCalendarFore.TabStop = False
		Me.colorCalendarFore.TextHoverColor = System.Drawing.Color.Blue
		'
		'tvType
		'
		Me.tvType.FullRowSelect = True
		Me.tvType.Location = New System.Drawing.Point(21, 21)
		Me.tvType.Margin = New System.Windows.Forms.Padding(4)
		Me.tvType.Name = "tvType"
		Me.tvType.ShowLines = False
		Me.tvType.ShowRootLines = False
		Me.tvType.Size = New System.Drawing.Size(256, 126)
		Me.tvType.TabIndex = 32
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.Color.Transparent
		Me.Frame2.Controls.Add(Me.chkWeenNumber)
		Me.Frame2.Controls.Add(Me.chkCalTips)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(469, 15)
		Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(193, 84)
		Me.Frame2.TabIndex = 90
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "21619"
		'
		'chkWeenNumber
		'
		Me.chkWeenNumber.AutoSize = True
		Me.chkWeenNumber.BackColor = System.Drawing.Color.Transparent
		Me.chkWeenNumber.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWeenNumber.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWeenNumber.Location = New System.Drawing.Point(11, 50)
		Me.chkWeenNumber.Margin = New System.Windows.Forms.Padding(4)
		Me.chkWeenNumber.Name = "chkWeenNumber"
		Me.chkWeenNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWeenNumber.Size = New System.Drawing.Size(69, 19)
		Me.chkWeenNumber.TabIndex = 40
		Me.chkWeenNumber.Text = "22676"
		Me.chkWeenNumber.UseVisualStyleBackColor = False
		'
		'chkCalTips
		'
		Me.chkCalTips.AutoSize = True
		Me.chkCalTips.BackColor = System.Drawing.Color.Transparent
		Me.chkCalTips.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCalTips.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCalTips.Location = New System.Drawing.Point(11, 22)
		Me.chkCalTips.Margin = New System.Windows.Forms.Padding(4)
		Me.chkCalTips.Name = "chkCalTips"
		Me.chkCalTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCalTips.Size = New System.Drawing.Size(69, 19)
		Me.chkCalTips.TabIndex = 27
		Me.chkCalTips.Text = "21613"
		Me.chkCalTips.UseVisualStyleBackColor = False
		'
		'StyleTab
		'
		Me.StyleTab.Controls.Add(Me.cmdPreDefine)
		Me.StyleTab.Controls.Add(Me.FieldCombo)
		Me.StyleTab.Controls.Add(Me.cboName)
		Me.StyleTab.Controls.Add(Me.cmdRestoreAll)
		Me.StyleTab.Controls.Add(Me.Image3)
		Me.StyleTab.Controls.Add(Me.cmdRestore)
		Me.StyleTab.Controls.Add(Me.cmdChange)
		Me.StyleTab.Controls.Add(Me._Label1_13)
		Me.StyleTab.Controls.Add(Me.Label3)
		Me.StyleTab.Controls.Add(Me.cboCountry)
		Me.StyleTab.Controls.Add(Me._Label1_14)
		Me.StyleTab.Controls.Add(Me.fraListView)
		Me.StyleTab.Controls.Add(Me.lvField)
		Me.StyleTab.Location = New System.Drawing.Point(4, 25)
		Me.StyleTab.Margin = New System.Windows.Forms.Padding(4)
		Me.StyleTab.Name = "TabPage1"
		Me.StyleTab.Size = New System.Drawing.Size(687, 455)
		Me.StyleTab.TabIndex = 0
		Me.StyleTab.Text = "30110"
		Me.StyleTab.UseVisualStyleBackColor = True
		'
		'cmdPreDefine
		'
		Me.cmdPreDefine.AutoSize = True
		Me.cmdPreDefine.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPreDefine.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPreDefine.Enabled = False
		Me.cmdPreDefine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPreDefine.Location = New System.Drawing.Point(521, 392)
		Me.cmdPreDefine.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdPreDefine.Name = "cmdPreDefine"
		Me.cmdPreDefine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPreDefine.Size = New System.Drawing.Size(147, 31)
		Me.cmdPreDefine.TabIndex = 87
		Me.cmdPreDefine.Text = "22673"
		Me.cmdPreDefine.UseVisualStyleBackColor = False
		'
		'FieldCombo
		'
		Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.FieldCombo.FormattingEnabled = True
		Me.FieldCombo.Location = New System.Drawing.Point(350, 194)
		Me.FieldCombo.Name = "cboSelection"
		Me.FieldCombo.Size = New System.Drawing.Size(146, 23)
		Me.FieldCombo.TabIndex = 86
		Me.FieldCombo.Visible = False
		'
		'cboName
		'
		Me.cboName.BackColor = System.Drawing.SystemColors.Window
		Me.cboName.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboName.Location = New System.Drawing.Point(368, 49)
		Me.cboName.Margin = New System.Windows.Forms.Padding(4)
		Me.cboName.Name = "cboName"
		Me.cboName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboName.Size = New System.Drawing.Size(299, 23)
		Me.cboName.TabIndex = 6
		'
		'cmdRestoreAll
		'
		Me.cmdRestoreAll.AutoSize = True
		Me.cmdRestoreAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRestoreAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRestoreAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRestoreAll.Location = New System.Drawing.Point(521, 304)
		Me.cmdRestoreAll.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRestoreAll.Name = "cmdRestoreAll"
		Me.cmdRestoreAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRestoreAll.Size = New System.Drawing.Size(147, 31)
		Me.cmdRestoreAll.TabIndex = 16
		Me.cmdRestoreAll.Text = "21618"
		Me.cmdRestoreAll.UseVisualStyleBackColor = False
		'
		'Image3
		'
		Me.Image3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
		Me.Image3.Location = New System.Drawing.Point(16, 22)
		Me.Image3.Margin = New System.Windows.Forms.Padding(4)
		Me.Image3.Name = "Image3"
		Me.Image3.Size = New System.Drawing.Size(44, 38)
		Me.Image3.TabIndex = 85
		Me.Image3.TabStop = False
		'
		'cmdRestore
		'
		Me.cmdRestore.AutoSize = True
		Me.cmdRestore.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRestore.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRestore.Enabled = False
		Me.cmdRestore.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRestore.Location = New System.Drawing.Point(521, 269)
		Me.cmdRestore.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdRestore.Name = "cmdRestore"
		Me.cmdRestore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRestore.Size = New System.Drawing.Size(147, 31)
		Me.cmdRestore.TabIndex = 15
		Me.cmdRestore.Text = "21617"
		Me.cmdRestore.UseVisualStyleBackColor = False
		'
		'cmdChange
		'
		Me.cmdChange.AutoSize = True
		Me.cmdChange.BackColor = System.Drawing.SystemColors.Control
		Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdChange.Enabled = False
		Me.cmdChange.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChange.Location = New System.Drawing.Point(521, 234)
		Me.cmdChange.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdChange.Name = "cmdChange"
		Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdChange.Size = New System.Drawing.Size(147, 31)
		Me.cmdChange.TabIndex = 14
		Me.cmdChange.Text = "21616"
		Me.cmdChange.UseVisualStyleBackColor = False
		'
		'_Label1_13
		'
		Me._Label1_13.AutoSize = True
		Me._Label1_13.BackColor = System.Drawing.Color.Transparent
		Me._Label1_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_13.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_13.Location = New System.Drawing.Point(77, 11)
		Me._Label1_13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_13.Name = "_Label1_13"
		Me._Label1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_13.Size = New System.Drawing.Size(47, 15)
		Me._Label1_13.TabIndex = 3
		Me._Label1_13.Text = "21647"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(77, 202)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(47, 15)
		Me.Label3.TabIndex = 12
		Me.Label3.Text = "21615"
		'
		'cboCountry
		'
		Me.cboCountry.BackColor = System.Drawing.SystemColors.Window
		Me.cboCountry.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboCountry.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboCountry.Location = New System.Drawing.Point(368, 11)
		Me.cboCountry.Margin = New System.Windows.Forms.Padding(4)
		Me.cboCountry.Name = "cboCountry"
		Me.cboCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboCountry.Size = New System.Drawing.Size(299, 23)
		Me.cboCountry.TabIndex = 4
		'
		'_Label1_14
		'
		Me._Label1_14.AutoSize = True
		Me._Label1_14.BackColor = System.Drawing.Color.Transparent
		Me._Label1_14.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_14.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_14.Location = New System.Drawing.Point(77, 49)
		Me._Label1_14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label1_14.Name = "_Label1_14"
		Me._Label1_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_14.Size = New System.Drawing.Size(47, 15)
		Me._Label1_14.TabIndex = 5
		Me._Label1_14.Text = "22602"
		'
		'fraListView
		'
		Me.fraListView.BackColor = System.Drawing.Color.Transparent
		Me.fraListView.Controls.Add(Me.chkGridLines)
		Me.fraListView.Controls.Add(Me.Label5)
		Me.fraListView.Controls.Add(Me.chkTips)
		Me.fraListView.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraListView.Location = New System.Drawing.Point(80, 81)
		Me.fraListView.Margin = New System.Windows.Forms.Padding(4)
		Me.fraListView.Name = "fraListView"
		Me.fraListView.Padding = New System.Windows.Forms.Padding(0)
		Me.fraListView.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraListView.Size = New System.Drawing.Size(588, 88)
		Me.fraListView.TabIndex = 84
		Me.fraListView.TabStop = False
		Me.fraListView.Text = "21601"
		'
		'chkGridLines
		'
		Me.chkGridLines.AutoSize = True
		Me.chkGridLines.BackColor = System.Drawing.Color.Transparent
		Me.chkGridLines.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkGridLines.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkGridLines.Location = New System.Drawing.Point(23, 21)
		Me.chkGridLines.Margin = New System.Windows.Forms.Padding(4)
		Me.chkGridLines.Name = "chkGridLines"
		Me.chkGridLines.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkGridLines.Size = New System.Drawing.Size(69, 19)
		Me.chkGridLines.TabIndex = 9
		Me.chkGridLines.Text = "21612"
		Me.chkGridLines.UseVisualStyleBackColor = False
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(20, 56)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(47, 15)
		Me.Label5.TabIndex = 159
		Me.Label5.Text = "21614"
		'
		'chkTips
		'
		Me.chkTips.AutoSize = True
		Me.chkTips.BackColor = System.Drawing.Color.Transparent
		Me.chkTips.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTips.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTips.Location = New System.Drawing.Point(284, 21)
		Me.chkTips.Margin = New System.Windows.Forms.Padding(4)
		Me.chkTips.Name = "chkTips"
		Me.chkTips.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTips.Size = New System.Drawing.Size(69, 19)
		Me.chkTips.TabIndex = 10
		Me.chkTips.Text = "21613"
		Me.chkTips.UseVisualStyleBackColor = False
		'
		'lvField
		'
		Me.lvField.Activation = System.Windows.Forms.ItemActivation.OneClick
		Me.lvField.BackColor = System.Drawing.SystemColors.Window
		Me.lvField.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvField_ColumnHeader_1, Me._lvField_ColumnHeader_2, Me.Column4Header})
		Me.lvField.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lvField.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvField.FullRowSelect = True
		Me.lvField.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.lvField.HideSelection = False
		Me.lvField.LabelWrap = False
		Me.lvField.Location = New System.Drawing.Point(80, 234)
		Me.lvField.Margin = New System.Windows.Forms.Padding(4)
		Me.lvField.MultiSelect = False
		Me.lvField.Name = "lvField"
		Me.lvField.OwnerDraw = True
		Me.lvField.Size = New System.Drawing.Size(416, 189)
		Me.lvField.SmallImageList = Me.ImageList3
		Me.lvField.TabIndex = 13
		Me.lvField.UseCompatibleStateImageBehavior = False
		Me.lvField.View = System.Windows.Forms.View.Details
		'
		'_lvField_ColumnHeader_1
		'
		Me._lvField_ColumnHeader_1.Text = "21658"
		Me._lvField_ColumnHeader_1.Width = 120
		'
		'_lvField_ColumnHeader_2
		'
		Me._lvField_ColumnHeader_2.Text = "21659"
		Me._lvField_ColumnHeader_2.Width = 120
		'
		'Column4Header
		'
		Me.Column4Header.Text = "21920"
		Me.Column4Header.Width = 120
		'
		'ImageList3
		'
		Me.ImageList3.ColorDepth = System.Windows.Forms.ColorDepth.Depth4Bit
		Me.ImageList3.ImageSize = New System.Drawing.Size(16, 18)
		Me.ImageList3.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		'
		'tsTabStrip
		'
		Me.tsTabStrip.Controls.Add(Me.StyleTab)
		Me.tsTabStrip.Controls.Add(Me.CalendarTab)
		Me.tsTabStrip.Controls.Add(Me.TasksTab)
		Me.tsTabStrip.Controls.Add(Me.NotesTab)
		Me.tsTabStrip.Controls.Add(Me.ReadingTab)
		Me.tsTabStrip.Controls.Add(Me.MailTab)
		Me.tsTabStrip.Controls.Add(Me.SecurityTab)
		Me.tsTabStrip.Controls.Add(Me.GeneralTab)
		Me.tsTabStrip.Location = New System.Drawing.Point(11, 14)
		Me.tsTabStrip.Margin = New System.Windows.Forms.Padding(4)
		Me.tsTabStrip.Name = "tsTabStrip"
		Me.tsTabStrip.SelectedIndex = 0
		Me.tsTabStrip.Size = New System.Drawing.Size(695, 484)
		Me.tsTabStrip.TabIndex = 0
		'
		'Timer1
		'
		Me.Timer1.Enabled = True
		'
		'OptionsForm
		'
		Me.AcceptButton = Me.OK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.Close_Renamed
		Me.ClientSize = New System.Drawing.Size(720, 545)
		Me.Controls.Add(Me.tsTabStrip)
		Me.Controls.Add(Me.Close_Renamed)
		Me.Controls.Add(Me.OK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(145, 68)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOption"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Tag = "NoRes"
		Me.Text = "21600"
		CType(Me.cboFile, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdFile, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdFont, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.optRun, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtFontName, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtFontSize, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GeneralTab.ResumeLayout(False)
		Me.GeneralTab.PerformLayout()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SecurityTab.ResumeLayout(False)
		Me.SecurityTab.PerformLayout()
		CType(Me.picUAC, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FraFiles.ResumeLayout(False)
		Me.FrameProgram.ResumeLayout(False)
		Me.FrameProgram.PerformLayout()
		Me.ProgramPanel.ResumeLayout(False)
		Me.ProgramPanel.PerformLayout()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MailTab.ResumeLayout(False)
		Me.MailTab.PerformLayout()
		Me.Frame20.ResumeLayout(False)
		Me.Frame20.PerformLayout()
		CType(Me.Image5, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame19.ResumeLayout(False)
		Me.Frame19.PerformLayout()
		CType(Me.Image4, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ReadingTab.ResumeLayout(False)
		Me.ReadingTab.PerformLayout()
		CType(Me.Image6, System.ComponentModel.ISupportInitialize).EndInit()
		Me.NotesTab.ResumeLayout(False)
		Me.NotesTab.PerformLayout()
		Me.Frame18.ResumeLayout(False)
		Me.Frame18.PerformLayout()
		Me.Frame9.ResumeLayout(False)
		Me.Frame9.PerformLayout()
		CType(Me.imgNote, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TasksTab.ResumeLayout(False)
		Me.fraTask.ResumeLayout(False)
		Me.fraTask.PerformLayout()
		Me.Frame8.ResumeLayout(False)
		Me.Frame8.PerformLayout()
		CType(Me.imgTasks, System.ComponentModel.ISupportInitialize).EndInit()
		Me.CalendarTab.ResumeLayout(False)
		Me.Frame14.ResumeLayout(False)
		Me.Frame14.PerformLayout()
		Me.Frame7.ResumeLayout(False)
		Me.Frame7.PerformLayout()
		Me.fraLunar.ResumeLayout(False)
		CType(Me.imgCalendar, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraCalendar.ResumeLayout(False)
		Me.fraCalendar.PerformLayout()
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.StyleTab.ResumeLayout(False)
		Me.StyleTab.PerformLayout()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraListView.ResumeLayout(False)
		Me.fraListView.PerformLayout()
		Me.tsTabStrip.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace

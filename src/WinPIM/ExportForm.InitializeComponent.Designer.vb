Namespace WinPIM
Partial Friend Class ExportForm
	Inherits System.Windows.Forms.Form
#Region "Windows 窗体设计器生成的代码 "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportForm))
		Me._fraPage_0 = New System.Windows.Forms.Panel
		Me.chkUTF8 = New System.Windows.Forms.CheckBox
		Me.cboMailBox = New System.Windows.Forms.ComboBox
		Me.cboAccount = New System.Windows.Forms.ComboBox
		Me.chkOne = New System.Windows.Forms.CheckBox
		Me.txtFileName = New System.Windows.Forms.TextBox
		Me.cmdBrowse = New System.Windows.Forms.Button
		Me.lblMailImport = New System.Windows.Forms.Label
		Me.lblReadMe = New System.Windows.Forms.Label
		Me.lblFileName = New System.Windows.Forms.Label
		Me._fraPage_6 = New System.Windows.Forms.Panel
		Me.chkFiles = New System.Windows.Forms.CheckBox
		Me.fraFTP = New System.Windows.Forms.GroupBox
		Me.chkFTPSave = New System.Windows.Forms.CheckBox
		Me.txtFTPURL = New System.Windows.Forms.TextBox
		Me.txtFTPPass = New System.Windows.Forms.TextBox
		Me.txtFTPUser = New System.Windows.Forms.TextBox
		Me.txtFTPName = New System.Windows.Forms.TextBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.optFTP = New System.Windows.Forms.RadioButton
		Me.cmdFolder = New System.Windows.Forms.Button
		Me.txtFolder = New System.Windows.Forms.TextBox
		Me.Label14 = New System.Windows.Forms.Label
		Me._fraPage_7 = New System.Windows.Forms.Panel
		Me.EndDatePicker = New WinPIM16.DatePicker
		Me.StartDatePicker = New WinPIM16.DatePicker
		Me.lblEnd = New System.Windows.Forms.Label
		Me.lblStart = New System.Windows.Forms.Label
		Me._fraPage_3 = New System.Windows.Forms.Panel
		Me.FieldCombo = New System.Windows.Forms.ComboBox
		Me.MappingList = New System.Windows.Forms.ListView
		Me.ColumnDate = New System.Windows.Forms.ColumnHeader
		Me.ColumnTag = New System.Windows.Forms.ColumnHeader
		Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
		Me.cboImport = New System.Windows.Forms.ComboBox
		Me.cmdMapFile = New System.Windows.Forms.Button
		Me.cmdCombine = New System.Windows.Forms.Button
		Me.Label7 = New System.Windows.Forms.Label
		Me._fraPage_2 = New System.Windows.Forms.Panel
		Me.ContactListView = New System.Windows.Forms.ListView
		Me.ColumnSubject = New System.Windows.Forms.ColumnHeader
		Me.cmdInvert = New System.Windows.Forms.Button
		Me.cmdSelAll = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me._fraPage_5 = New System.Windows.Forms.Panel
		Me.cmdView = New System.Windows.Forms.Button
		Me.pbProgressBar = New System.Windows.Forms.ProgressBar
		Me.lblView = New System.Windows.Forms.Label
		Me.lblProgress = New System.Windows.Forms.Label
		Me._fraPage_4 = New System.Windows.Forms.Panel
		Me.txtTitle = New System.Windows.Forms.TextBox
		Me.txtBookName = New System.Windows.Forms.TextBox
		Me.txtBorder = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me._fraPage_1 = New System.Windows.Forms.Panel
		Me.optSelect = New System.Windows.Forms.RadioButton
		Me.optAll = New System.Windows.Forms.RadioButton
		Me.Label15 = New System.Windows.Forms.Label
		Me.lblRecord = New System.Windows.Forms.Label
		Me.cmdNext = New System.Windows.Forms.Button
		Me.rtxtExport = New System.Windows.Forms.RichTextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdBack = New System.Windows.Forms.Button
		Me.imgImage = New System.Windows.Forms.PictureBox
		Me.imgSuccess = New System.Windows.Forms.PictureBox
		Me.fraPage = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
		Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
		Me.PanelAction = New System.Windows.Forms.Panel
		Me.EntryListBox = New System.Windows.Forms.ListBox
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.ListContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.ExportMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.ImportMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me._fraPage_0.SuspendLayout()
		Me._fraPage_6.SuspendLayout()
		Me.fraFTP.SuspendLayout()
		Me._fraPage_7.SuspendLayout()
		Me._fraPage_3.SuspendLayout()
		Me._fraPage_2.SuspendLayout()
		Me._fraPage_5.SuspendLayout()
		Me._fraPage_4.SuspendLayout()
		Me._fraPage_1.SuspendLayout()
		CType(Me.imgImage, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.imgSuccess, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraPage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PanelAction.SuspendLayout()
		Me.ListContextMenu.SuspendLayout()
		Me.SuspendLayout()
		'
		'_fraPage_0
		'
		Me._fraPage_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_0.Controls.Add(Me.chkUTF8)
		Me._fraPage_0.Controls.Add(Me.cboMailBox)
		Me._fraPage_0.Controls.Add(Me.cboAccount)
		Me._fraPage_0.Controls.Add(Me.chkOne)
		Me._fraPage_0.Controls.Add(Me.txtFileName)
		Me._fraPage_0.Controls.Add(Me.cmdBrowse)
		Me._fraPage_0.Controls.Add(Me.lblMailImport)
		Me._fraPage_0.Controls.Add(Me.lblReadMe)
		Me._fraPage_0.Controls.Add(Me.lblFileName)
		Me._fraPage_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_0, CType(0, Short))
		Me._fraPage_0.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_0.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_0.Name = "_fraPage_0"
		Me._fraPage_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_0.Size = New System.Drawing.Size(396, 281)
		Me._fraPage_0.TabIndex = 26
		Me._fraPage_0.Visible = False
		'
		'chkUTF8
		'
		Me.chkUTF8.BackColor = System.Drawing.SystemColors.Control
		Me.chkUTF8.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUTF8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUTF8.Location = New System.Drawing.Point(0, 130)
		Me.chkUTF8.Margin = New System.Windows.Forms.Padding(4)
		Me.chkUTF8.Name = "chkUTF8"
		Me.chkUTF8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUTF8.Size = New System.Drawing.Size(364, 31)
		Me.chkUTF8.TabIndex = 63
		Me.chkUTF8.Text = "60000"
		Me.chkUTF8.UseVisualStyleBackColor = False
		'
		'cboMailBox
		'
		Me.cboMailBox.BackColor = System.Drawing.SystemColors.Window
		Me.cboMailBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboMailBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboMailBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboMailBox.Location = New System.Drawing.Point(0, 200)
		Me.cboMailBox.Margin = New System.Windows.Forms.Padding(4)
		Me.cboMailBox.Name = "cboMailBox"
		Me.cboMailBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboMailBox.Size = New System.Drawing.Size(256, 23)
		Me.cboMailBox.TabIndex = 69
		'
		'cboAccount
		'
		Me.cboAccount.BackColor = System.Drawing.SystemColors.Window
		Me.cboAccount.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboAccount.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboAccount.Location = New System.Drawing.Point(0, 160)
		Me.cboAccount.Margin = New System.Windows.Forms.Padding(4)
		Me.cboAccount.Name = "cboAccount"
		Me.cboAccount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboAccount.Size = New System.Drawing.Size(256, 23)
		Me.cboAccount.TabIndex = 68
		'
		'chkOne
		'
		Me.chkOne.BackColor = System.Drawing.SystemColors.Control
		Me.chkOne.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOne.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOne.Location = New System.Drawing.Point(0, 80)
		Me.chkOne.Margin = New System.Windows.Forms.Padding(4)
		Me.chkOne.Name = "chkOne"
		Me.chkOne.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOne.Size = New System.Drawing.Size(364, 51)
		Me.chkOne.TabIndex = 62
		Me.chkOne.Text = "21345"
		Me.chkOne.UseVisualStyleBackColor = False
		Me.chkOne.Visible = False
		'
		'txtFileName
		'
		Me.txtFileName.AcceptsReturn = True
		Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
		Me.txtFileName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFileName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFileName.Location = New System.Drawing.Point(0, 29)
		Me.txtFileName.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFileName.MaxLength = 0
		Me.txtFileName.Name = "txtFileName"
		Me.txtFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFileName.Size = New System.Drawing.Size(256, 25)
		Me.txtFileName.TabIndex = 1
		'
		'cmdBrowse
		'
		Me.cmdBrowse.AutoSize = True
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.Location = New System.Drawing.Point(267, 29)
		Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowse.Size = New System.Drawing.Size(123, 31)
		Me.cmdBrowse.TabIndex = 2
		Me.cmdBrowse.Text = "21300"
		Me.cmdBrowse.UseVisualStyleBackColor = False
		'
		'lblMailImport
		'
		Me.lblMailImport.AutoSize = True
		Me.lblMailImport.BackColor = System.Drawing.SystemColors.Control
		Me.lblMailImport.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMailImport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMailImport.Location = New System.Drawing.Point(0, 135)
		Me.lblMailImport.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblMailImport.Name = "lblMailImport"
		Me.lblMailImport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMailImport.Size = New System.Drawing.Size(47, 15)
		Me.lblMailImport.TabIndex = 67
		Me.lblMailImport.Text = "21349"
		'
		'lblReadMe
		'
		Me.lblReadMe.BackColor = System.Drawing.SystemColors.Control
		Me.lblReadMe.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblReadMe.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblReadMe.Location = New System.Drawing.Point(0, 190)
		Me.lblReadMe.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblReadMe.Name = "lblReadMe"
		Me.lblReadMe.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblReadMe.Size = New System.Drawing.Size(364, 91)
		Me.lblReadMe.TabIndex = 39
		Me.lblReadMe.Text = "21301"
		Me.lblReadMe.Visible = False
		'
		'lblFileName
		'
		Me.lblFileName.AutoSize = True
		Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
		Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFileName.Location = New System.Drawing.Point(0, 0)
		Me.lblFileName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblFileName.Name = "lblFileName"
		Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFileName.Size = New System.Drawing.Size(160, 15)
		Me.lblFileName.TabIndex = 0
		Me.lblFileName.Text = "#选择要xx的文件(&C)："
		'
		'_fraPage_6
		'
		Me._fraPage_6.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_6.Controls.Add(Me.chkFiles)
		Me._fraPage_6.Controls.Add(Me.fraFTP)
		Me._fraPage_6.Controls.Add(Me.optFTP)
		Me._fraPage_6.Controls.Add(Me.cmdFolder)
		Me._fraPage_6.Controls.Add(Me.txtFolder)
		Me._fraPage_6.Controls.Add(Me.Label14)
		Me._fraPage_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_6, CType(6, Short))
		Me._fraPage_6.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_6.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_6.Name = "_fraPage_6"
		Me._fraPage_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_6.Size = New System.Drawing.Size(364, 281)
		Me._fraPage_6.TabIndex = 40
		Me._fraPage_6.Visible = False
		'
		'chkFiles
		'
		Me.chkFiles.AutoSize = True
		Me.chkFiles.BackColor = System.Drawing.SystemColors.Control
		Me.chkFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFiles.Location = New System.Drawing.Point(0, 50)
		Me.chkFiles.Margin = New System.Windows.Forms.Padding(4)
		Me.chkFiles.Name = "chkFiles"
		Me.chkFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFiles.Size = New System.Drawing.Size(69, 19)
		Me.chkFiles.TabIndex = 65
		Me.chkFiles.Text = "21346"
		Me.chkFiles.UseVisualStyleBackColor = False
		'
		'fraFTP
		'
		Me.fraFTP.BackColor = System.Drawing.SystemColors.Control
		Me.fraFTP.Controls.Add(Me.chkFTPSave)
		Me.fraFTP.Controls.Add(Me.txtFTPURL)
		Me.fraFTP.Controls.Add(Me.txtFTPPass)
		Me.fraFTP.Controls.Add(Me.txtFTPUser)
		Me.fraFTP.Controls.Add(Me.txtFTPName)
		Me.fraFTP.Controls.Add(Me.Label13)
		Me.fraFTP.Controls.Add(Me.Label10)
		Me.fraFTP.Controls.Add(Me.Label11)
		Me.fraFTP.Controls.Add(Me.Label12)
		Me.fraFTP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraFTP.Location = New System.Drawing.Point(21, 126)
		Me.fraFTP.Margin = New System.Windows.Forms.Padding(4)
		Me.fraFTP.Name = "fraFTP"
		Me.fraFTP.Padding = New System.Windows.Forms.Padding(0)
		Me.fraFTP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraFTP.Size = New System.Drawing.Size(343, 151)
		Me.fraFTP.TabIndex = 44
		Me.fraFTP.TabStop = False
		Me.fraFTP.Text = "FTP 设置"
		Me.fraFTP.Visible = False
		'
		'chkFTPSave
		'
		Me.chkFTPSave.BackColor = System.Drawing.SystemColors.Control
		Me.chkFTPSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFTPSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFTPSave.Location = New System.Drawing.Point(75, 120)
		Me.chkFTPSave.Margin = New System.Windows.Forms.Padding(4)
		Me.chkFTPSave.Name = "chkFTPSave"
		Me.chkFTPSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFTPSave.Size = New System.Drawing.Size(97, 25)
		Me.chkFTPSave.TabIndex = 49
		Me.chkFTPSave.Tag = "5"
		Me.chkFTPSave.Text = "保存设置"
		Me.chkFTPSave.UseVisualStyleBackColor = False
		'
		'txtFTPURL
		'
		Me.txtFTPURL.AcceptsReturn = True
		Me.txtFTPURL.BackColor = System.Drawing.SystemColors.Window
		Me.txtFTPURL.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFTPURL.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFTPURL.Location = New System.Drawing.Point(75, 80)
		Me.txtFTPURL.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFTPURL.MaxLength = 0
		Me.txtFTPURL.Name = "txtFTPURL"
		Me.txtFTPURL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFTPURL.Size = New System.Drawing.Size(245, 25)
		Me.txtFTPURL.TabIndex = 48
		Me.txtFTPURL.TabStop = False
		Me.txtFTPURL.Tag = "5"
		'
		'txtFTPPass
		'
		Me.txtFTPPass.AcceptsReturn = True
		Me.txtFTPPass.BackColor = System.Drawing.SystemColors.Window
		Me.txtFTPPass.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFTPPass.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFTPPass.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtFTPPass.Location = New System.Drawing.Point(235, 50)
		Me.txtFTPPass.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFTPPass.MaxLength = 0
		Me.txtFTPPass.Name = "txtFTPPass"
		Me.txtFTPPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtFTPPass.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFTPPass.Size = New System.Drawing.Size(85, 25)
		Me.txtFTPPass.TabIndex = 47
		Me.txtFTPPass.TabStop = False
		Me.txtFTPPass.Tag = "5"
		'
		'txtFTPUser
		'
		Me.txtFTPUser.AcceptsReturn = True
		Me.txtFTPUser.BackColor = System.Drawing.SystemColors.Window
		Me.txtFTPUser.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFTPUser.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFTPUser.Location = New System.Drawing.Point(75, 50)
		Me.txtFTPUser.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFTPUser.MaxLength = 0
		Me.txtFTPUser.Name = "txtFTPUser"
		Me.txtFTPUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFTPUser.Size = New System.Drawing.Size(85, 25)
		Me.txtFTPUser.TabIndex = 46
		Me.txtFTPUser.TabStop = False
		Me.txtFTPUser.Tag = "5"
		Me.txtFTPUser.Text = "anonymous"
		'
		'txtFTPName
		'
		Me.txtFTPName.AcceptsReturn = True
		Me.txtFTPName.BackColor = System.Drawing.SystemColors.Window
		Me.txtFTPName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFTPName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFTPName.Location = New System.Drawing.Point(75, 20)
		Me.txtFTPName.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFTPName.MaxLength = 0
		Me.txtFTPName.Name = "txtFTPName"
		Me.txtFTPName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFTPName.Size = New System.Drawing.Size(245, 25)
		Me.txtFTPName.TabIndex = 45
		Me.txtFTPName.TabStop = False
		Me.txtFTPName.Tag = "5"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(11, 80)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(52, 15)
		Me.Label13.TabIndex = 53
		Me.Label13.Tag = "5"
		Me.Label13.Text = "路径："
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(181, 50)
		Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(52, 15)
		Me.Label10.TabIndex = 52
		Me.Label10.Tag = "5"
		Me.Label10.Text = "密码："
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(11, 50)
		Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(67, 15)
		Me.Label11.TabIndex = 51
		Me.Label11.Tag = "5"
		Me.Label11.Text = "用户名："
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(11, 20)
		Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(52, 15)
		Me.Label12.TabIndex = 50
		Me.Label12.Tag = "5"
		Me.Label12.Text = "域名："
		'
		'optFTP
		'
		Me.optFTP.AutoSize = True
		Me.optFTP.BackColor = System.Drawing.SystemColors.Control
		Me.optFTP.Cursor = System.Windows.Forms.Cursors.Default
		Me.optFTP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFTP.Location = New System.Drawing.Point(0, 102)
		Me.optFTP.Margin = New System.Windows.Forms.Padding(4)
		Me.optFTP.Name = "optFTP"
		Me.optFTP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optFTP.Size = New System.Drawing.Size(52, 19)
		Me.optFTP.TabIndex = 43
		Me.optFTP.TabStop = True
		Me.optFTP.Tag = "5"
		Me.optFTP.Text = "FTP"
		Me.optFTP.UseVisualStyleBackColor = False
		Me.optFTP.Visible = False
		'
		'cmdFolder
		'
		Me.cmdFolder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFolder.Location = New System.Drawing.Point(316, 19)
		Me.cmdFolder.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdFolder.Name = "cmdFolder"
		Me.cmdFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFolder.Size = New System.Drawing.Size(37, 25)
		Me.cmdFolder.TabIndex = 42
		Me.cmdFolder.Tag = "5"
		Me.cmdFolder.Text = "20004"
		Me.cmdFolder.UseVisualStyleBackColor = False
		'
		'txtFolder
		'
		Me.txtFolder.AcceptsReturn = True
		Me.txtFolder.BackColor = System.Drawing.SystemColors.Control
		Me.txtFolder.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFolder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFolder.Location = New System.Drawing.Point(0, 20)
		Me.txtFolder.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFolder.MaxLength = 0
		Me.txtFolder.Name = "txtFolder"
		Me.txtFolder.ReadOnly = True
		Me.txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFolder.Size = New System.Drawing.Size(307, 25)
		Me.txtFolder.TabIndex = 41
		Me.txtFolder.TabStop = False
		Me.txtFolder.Tag = "5"
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(0, 0)
		Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(47, 15)
		Me.Label14.TabIndex = 54
		Me.Label14.Tag = "5"
		Me.Label14.Text = "41017"
		'
		'_fraPage_7
		'
		Me._fraPage_7.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_7.Controls.Add(Me.EndDatePicker)
		Me._fraPage_7.Controls.Add(Me.StartDatePicker)
		Me._fraPage_7.Controls.Add(Me.lblEnd)
		Me._fraPage_7.Controls.Add(Me.lblStart)
		Me._fraPage_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_7, CType(7, Short))
		Me._fraPage_7.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_7.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_7.Name = "_fraPage_7"
		Me._fraPage_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_7.Size = New System.Drawing.Size(375, 281)
		Me._fraPage_7.TabIndex = 56
		Me._fraPage_7.Visible = False
		'
		'EndDatePicker
		'
		Me.EndDatePicker.CanBeEmpty = True
		Me.EndDatePicker.DateValue = New Date(CType(0, Long))
		Me.EndDatePicker.Location = New System.Drawing.Point(11, 89)
		Me.EndDatePicker.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
		Me.EndDatePicker.Name = "cboEnd"
		Me.EndDatePicker.SelectedDate = New Date(2010, 1, 2, 0, 0, 0, 0)
		Me.EndDatePicker.Size = New System.Drawing.Size(183, 25)
		Me.EndDatePicker.TabIndex = 62
		'
		'StartDatePicker
		'
		Me.StartDatePicker.CanBeEmpty = True
		Me.StartDatePicker.DateValue = New Date(CType(0, Long))
		Me.StartDatePicker.Location = New System.Drawing.Point(11, 29)
		Me.StartDatePicker.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
		Me.StartDatePicker.Name = "cboStart"
		Me.StartDatePicker.SelectedDate = New Date(2010, 1, 2, 0, 0, 0, 0)
		Me.StartDatePicker.Size = New System.Drawing.Size(183, 25)
		Me.StartDatePicker.TabIndex = 61
		'
		'lblEnd
		'
		Me.lblEnd.AutoSize = True
		Me.lblEnd.BackColor = System.Drawing.SystemColors.Control
		Me.lblEnd.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEnd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEnd.Location = New System.Drawing.Point(11, 70)
		Me.lblEnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblEnd.Name = "lblEnd"
		Me.lblEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEnd.Size = New System.Drawing.Size(47, 15)
		Me.lblEnd.TabIndex = 60
		Me.lblEnd.Text = "21220"
		'
		'lblStart
		'
		Me.lblStart.AutoSize = True
		Me.lblStart.BackColor = System.Drawing.SystemColors.Control
		Me.lblStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStart.Location = New System.Drawing.Point(11, 10)
		Me.lblStart.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblStart.Name = "lblStart"
		Me.lblStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStart.Size = New System.Drawing.Size(47, 15)
		Me.lblStart.TabIndex = 59
		Me.lblStart.Text = "21219"
		'
		'_fraPage_3
		'
		Me._fraPage_3.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_3.Controls.Add(Me.FieldCombo)
		Me._fraPage_3.Controls.Add(Me.MappingList)
		Me._fraPage_3.Controls.Add(Me.cboImport)
		Me._fraPage_3.Controls.Add(Me.cmdMapFile)
		Me._fraPage_3.Controls.Add(Me.cmdCombine)
		Me._fraPage_3.Controls.Add(Me.Label7)
		Me._fraPage_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_3, CType(3, Short))
		Me._fraPage_3.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_3.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_3.Name = "_fraPage_3"
		Me._fraPage_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_3.Size = New System.Drawing.Size(411, 288)
		Me._fraPage_3.TabIndex = 29
		Me._fraPage_3.Visible = False
		'
		'FieldCombo
		'
		Me.FieldCombo.BackColor = System.Drawing.SystemColors.Window
		Me.FieldCombo.Cursor = System.Windows.Forms.Cursors.Default
		Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.FieldCombo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FieldCombo.Location = New System.Drawing.Point(203, 19)
		Me.FieldCombo.Margin = New System.Windows.Forms.Padding(4)
		Me.FieldCombo.Name = "cboYS"
		Me.FieldCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FieldCombo.Size = New System.Drawing.Size(183, 23)
		Me.FieldCombo.TabIndex = 13
		Me.FieldCombo.Visible = False
		'
		'MappingList
		'
		Me.MappingList.CheckBoxes = True
		Me.MappingList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnDate, Me.ColumnTag})
		Me.MappingList.FullRowSelect = True
		Me.MappingList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.MappingList.HideSelection = False
		Me.MappingList.Location = New System.Drawing.Point(0, 31)
		Me.MappingList.Margin = New System.Windows.Forms.Padding(4)
		Me.MappingList.MultiSelect = False
		Me.MappingList.Name = "lsSourceField"
		Me.MappingList.Size = New System.Drawing.Size(400, 211)
		Me.MappingList.SmallImageList = Me.ImageList3
		Me.MappingList.TabIndex = 67
		Me.MappingList.UseCompatibleStateImageBehavior = False
		Me.MappingList.View = System.Windows.Forms.View.Details
		'
		'ColumnDate
		'
		Me.ColumnDate.Text = "21368"
		Me.ColumnDate.Width = 197
		'
		'ColumnTag
		'
		Me.ColumnTag.Text = "21369"
		Me.ColumnTag.Width = 177
		'
		'ImageList3
		'
		Me.ImageList3.ColorDepth = System.Windows.Forms.ColorDepth.Depth4Bit
		Me.ImageList3.ImageSize = New System.Drawing.Size(16, 18)
		Me.ImageList3.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		'
		'cboImport
		'
		Me.cboImport.BackColor = System.Drawing.SystemColors.Window
		Me.cboImport.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboImport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboImport.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboImport.Location = New System.Drawing.Point(217, 0)
		Me.cboImport.Margin = New System.Windows.Forms.Padding(4)
		Me.cboImport.Name = "cboImport"
		Me.cboImport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboImport.Size = New System.Drawing.Size(184, 23)
		Me.cboImport.TabIndex = 66
		Me.cboImport.Visible = False
		'
		'cmdMapFile
		'
		Me.cmdMapFile.AutoSize = True
		Me.cmdMapFile.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMapFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMapFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMapFile.Location = New System.Drawing.Point(217, 250)
		Me.cmdMapFile.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdMapFile.Name = "cmdMapFile"
		Me.cmdMapFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMapFile.Size = New System.Drawing.Size(183, 31)
		Me.cmdMapFile.TabIndex = 15
		Me.cmdMapFile.Text = "63053"
		Me.cmdMapFile.UseVisualStyleBackColor = True
		'
		'cmdCombine
		'
		Me.cmdCombine.AutoSize = True
		Me.cmdCombine.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCombine.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCombine.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCombine.Location = New System.Drawing.Point(0, 250)
		Me.cmdCombine.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdCombine.Name = "cmdCombine"
		Me.cmdCombine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCombine.Size = New System.Drawing.Size(183, 31)
		Me.cmdCombine.TabIndex = 14
		Me.cmdCombine.Text = "63054"
		Me.cmdCombine.UseVisualStyleBackColor = True
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(0, 0)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(47, 15)
		Me.Label7.TabIndex = 10
		Me.Label7.Text = "21370"
		'
		'_fraPage_2
		'
		Me._fraPage_2.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_2.Controls.Add(Me.ContactListView)
		Me._fraPage_2.Controls.Add(Me.cmdInvert)
		Me._fraPage_2.Controls.Add(Me.cmdSelAll)
		Me._fraPage_2.Controls.Add(Me.Label1)
		Me._fraPage_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_2, CType(2, Short))
		Me._fraPage_2.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_2.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_2.Name = "_fraPage_2"
		Me._fraPage_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_2.Size = New System.Drawing.Size(375, 281)
		Me._fraPage_2.TabIndex = 28
		Me._fraPage_2.Visible = False
		'
		'ContactListView
		'
		Me.ContactListView.CheckBoxes = True
		Me.ContactListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnSubject})
		Me.ContactListView.FullRowSelect = True
		Me.ContactListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.ContactListView.Location = New System.Drawing.Point(0, 29)
		Me.ContactListView.Margin = New System.Windows.Forms.Padding(4)
		Me.ContactListView.MultiSelect = False
		Me.ContactListView.Name = "lsField"
		Me.ContactListView.Size = New System.Drawing.Size(363, 205)
		Me.ContactListView.TabIndex = 10
		Me.ContactListView.UseCompatibleStateImageBehavior = False
		Me.ContactListView.View = System.Windows.Forms.View.Details
		'
		'cmdInvert
		'
		Me.cmdInvert.AutoSize = True
		Me.cmdInvert.BackColor = System.Drawing.SystemColors.Control
		Me.cmdInvert.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdInvert.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdInvert.Location = New System.Drawing.Point(267, 244)
		Me.cmdInvert.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdInvert.Name = "cmdInvert"
		Me.cmdInvert.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdInvert.Size = New System.Drawing.Size(97, 31)
		Me.cmdInvert.TabIndex = 9
		Me.cmdInvert.Text = "21307"
		Me.cmdInvert.UseVisualStyleBackColor = False
		'
		'cmdSelAll
		'
		Me.cmdSelAll.AutoSize = True
		Me.cmdSelAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelAll.Location = New System.Drawing.Point(160, 244)
		Me.cmdSelAll.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdSelAll.Name = "cmdSelAll"
		Me.cmdSelAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelAll.Size = New System.Drawing.Size(97, 31)
		Me.cmdSelAll.TabIndex = 8
		Me.cmdSelAll.Text = "21306"
		Me.cmdSelAll.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(0, 0)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(47, 15)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "21304"
		'
		'_fraPage_5
		'
		Me._fraPage_5.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_5.Controls.Add(Me.cmdView)
		Me._fraPage_5.Controls.Add(Me.pbProgressBar)
		Me._fraPage_5.Controls.Add(Me.lblView)
		Me._fraPage_5.Controls.Add(Me.lblProgress)
		Me._fraPage_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_5, CType(5, Short))
		Me._fraPage_5.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_5.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_5.Name = "_fraPage_5"
		Me._fraPage_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_5.Size = New System.Drawing.Size(375, 281)
		Me._fraPage_5.TabIndex = 31
		Me._fraPage_5.Visible = False
		'
		'cmdView
		'
		Me.cmdView.AutoSize = True
		Me.cmdView.BackColor = System.Drawing.SystemColors.Control
		Me.cmdView.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdView.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdView.Location = New System.Drawing.Point(0, 245)
		Me.cmdView.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdView.Name = "cmdView"
		Me.cmdView.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdView.Size = New System.Drawing.Size(133, 31)
		Me.cmdView.TabIndex = 22
		Me.cmdView.Text = "21317"
		Me.cmdView.UseVisualStyleBackColor = False
		'
		'pbProgressBar
		'
		Me.pbProgressBar.Location = New System.Drawing.Point(0, 30)
		Me.pbProgressBar.Margin = New System.Windows.Forms.Padding(4)
		Me.pbProgressBar.Name = "pbProgressBar"
		Me.pbProgressBar.Size = New System.Drawing.Size(375, 21)
		Me.pbProgressBar.TabIndex = 36
		'
		'lblView
		'
		Me.lblView.AutoSize = True
		Me.lblView.BackColor = System.Drawing.SystemColors.Control
		Me.lblView.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblView.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblView.Location = New System.Drawing.Point(0, 220)
		Me.lblView.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblView.Name = "lblView"
		Me.lblView.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblView.Size = New System.Drawing.Size(47, 15)
		Me.lblView.TabIndex = 38
		Me.lblView.Text = "21316"
		'
		'lblProgress
		'
		Me.lblProgress.AutoSize = True
		Me.lblProgress.BackColor = System.Drawing.SystemColors.Control
		Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProgress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProgress.Location = New System.Drawing.Point(0, 0)
		Me.lblProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblProgress.Name = "lblProgress"
		Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProgress.Size = New System.Drawing.Size(61, 15)
		Me.lblProgress.TabIndex = 37
		Me.lblProgress.Text = "进程..."
		'
		'_fraPage_4
		'
		Me._fraPage_4.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_4.Controls.Add(Me.txtTitle)
		Me._fraPage_4.Controls.Add(Me.txtBookName)
		Me._fraPage_4.Controls.Add(Me.txtBorder)
		Me._fraPage_4.Controls.Add(Me.Label2)
		Me._fraPage_4.Controls.Add(Me.Label3)
		Me._fraPage_4.Controls.Add(Me.Label4)
		Me._fraPage_4.Controls.Add(Me.Label5)
		Me._fraPage_4.Controls.Add(Me.Label6)
		Me._fraPage_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_4, CType(4, Short))
		Me._fraPage_4.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_4.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_4.Name = "_fraPage_4"
		Me._fraPage_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_4.Size = New System.Drawing.Size(375, 281)
		Me._fraPage_4.TabIndex = 30
		Me._fraPage_4.Visible = False
		'
		'txtTitle
		'
		Me.txtTitle.AcceptsReturn = True
		Me.txtTitle.BackColor = System.Drawing.SystemColors.Window
		Me.txtTitle.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTitle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTitle.Location = New System.Drawing.Point(128, 40)
		Me.txtTitle.Margin = New System.Windows.Forms.Padding(4)
		Me.txtTitle.MaxLength = 0
		Me.txtTitle.Name = "txtTitle"
		Me.txtTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTitle.Size = New System.Drawing.Size(235, 25)
		Me.txtTitle.TabIndex = 17
		'
		'txtBookName
		'
		Me.txtBookName.AcceptsReturn = True
		Me.txtBookName.BackColor = System.Drawing.SystemColors.Window
		Me.txtBookName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBookName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBookName.Location = New System.Drawing.Point(128, 80)
		Me.txtBookName.Margin = New System.Windows.Forms.Padding(4)
		Me.txtBookName.MaxLength = 0
		Me.txtBookName.Name = "txtBookName"
		Me.txtBookName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBookName.Size = New System.Drawing.Size(235, 25)
		Me.txtBookName.TabIndex = 19
		'
		'txtBorder
		'
		Me.txtBorder.AcceptsReturn = True
		Me.txtBorder.BackColor = System.Drawing.SystemColors.Window
		Me.txtBorder.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBorder.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBorder.Location = New System.Drawing.Point(128, 120)
		Me.txtBorder.Margin = New System.Windows.Forms.Padding(4)
		Me.txtBorder.MaxLength = 0
		Me.txtBorder.Name = "txtBorder"
		Me.txtBorder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBorder.Size = New System.Drawing.Size(43, 25)
		Me.txtBorder.TabIndex = 21
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(0, 0)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(47, 15)
		Me.Label2.TabIndex = 35
		Me.Label2.Text = "21311"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(0, 40)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(47, 15)
		Me.Label3.TabIndex = 16
		Me.Label3.Text = "21312"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(0, 218)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(364, 54)
		Me.Label4.TabIndex = 34
		Me.Label4.Text = "21315"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(0, 80)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(47, 15)
		Me.Label5.TabIndex = 18
		Me.Label5.Text = "21313"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(0, 120)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(47, 15)
		Me.Label6.TabIndex = 20
		Me.Label6.Text = "21314"
		'
		'_fraPage_1
		'
		Me._fraPage_1.BackColor = System.Drawing.SystemColors.Control
		Me._fraPage_1.Controls.Add(Me.optSelect)
		Me._fraPage_1.Controls.Add(Me.optAll)
		Me._fraPage_1.Controls.Add(Me.Label15)
		Me._fraPage_1.Controls.Add(Me.lblRecord)
		Me._fraPage_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraPage_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraPage.SetIndex(Me._fraPage_1, CType(1, Short))
		Me._fraPage_1.Location = New System.Drawing.Point(192, 10)
		Me._fraPage_1.Margin = New System.Windows.Forms.Padding(4)
		Me._fraPage_1.Name = "_fraPage_1"
		Me._fraPage_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraPage_1.Size = New System.Drawing.Size(375, 281)
		Me._fraPage_1.TabIndex = 27
		Me._fraPage_1.Visible = False
		'
		'optSelect
		'
		Me.optSelect.AutoSize = True
		Me.optSelect.BackColor = System.Drawing.SystemColors.Control
		Me.optSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.optSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optSelect.Location = New System.Drawing.Point(0, 60)
		Me.optSelect.Margin = New System.Windows.Forms.Padding(4)
		Me.optSelect.Name = "optSelect"
		Me.optSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optSelect.Size = New System.Drawing.Size(68, 19)
		Me.optSelect.TabIndex = 5
		Me.optSelect.TabStop = True
		Me.optSelect.Text = "20812"
		Me.optSelect.UseVisualStyleBackColor = False
		'
		'optAll
		'
		Me.optAll.AutoSize = True
		Me.optAll.BackColor = System.Drawing.SystemColors.Control
		Me.optAll.Checked = True
		Me.optAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAll.Location = New System.Drawing.Point(0, 30)
		Me.optAll.Margin = New System.Windows.Forms.Padding(4)
		Me.optAll.Name = "optAll"
		Me.optAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAll.Size = New System.Drawing.Size(68, 19)
		Me.optAll.TabIndex = 4
		Me.optAll.TabStop = True
		Me.optAll.Text = "20811"
		Me.optAll.UseVisualStyleBackColor = False
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(11, 180)
		Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(353, 91)
		Me.Label15.TabIndex = 55
		Me.Label15.Text = "21341"
		'
		'lblRecord
		'
		Me.lblRecord.AutoSize = True
		Me.lblRecord.BackColor = System.Drawing.SystemColors.Control
		Me.lblRecord.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRecord.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblRecord.Location = New System.Drawing.Point(0, 0)
		Me.lblRecord.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblRecord.Name = "lblRecord"
		Me.lblRecord.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRecord.Size = New System.Drawing.Size(47, 15)
		Me.lblRecord.TabIndex = 32
		Me.lblRecord.Text = "21302"
		'
		'cmdNext
		'
		Me.cmdNext.AutoSize = True
		Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNext.Location = New System.Drawing.Point(331, 320)
		Me.cmdNext.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdNext.Name = "cmdNext"
		Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNext.Size = New System.Drawing.Size(133, 28)
		Me.cmdNext.TabIndex = 24
		Me.cmdNext.Text = "21320"
		Me.cmdNext.UseVisualStyleBackColor = True
		'
		'rtxtExport
		'
		Me.rtxtExport.Location = New System.Drawing.Point(43, 320)
		Me.rtxtExport.Margin = New System.Windows.Forms.Padding(4)
		Me.rtxtExport.Name = "rtxtExport"
		Me.rtxtExport.Size = New System.Drawing.Size(75, 30)
		Me.rtxtExport.TabIndex = 64
		Me.rtxtExport.Text = ""
		Me.rtxtExport.Visible = False
		'
		'cmdCancel
		'
		Me.cmdCancel.AutoSize = True
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(480, 319)
		Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(112, 28)
		Me.cmdCancel.TabIndex = 25
		Me.cmdCancel.Text = "20001"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdBack
		'
		Me.cmdBack.AutoSize = True
		Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBack.Location = New System.Drawing.Point(192, 320)
		Me.cmdBack.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdBack.Name = "cmdBack"
		Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBack.Size = New System.Drawing.Size(133, 28)
		Me.cmdBack.TabIndex = 23
		Me.cmdBack.Text = "21321"
		Me.cmdBack.UseVisualStyleBackColor = True
		'
		'imgImage
		'
		Me.imgImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.imgImage.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgImage.Image = CType(resources.GetObject("imgImage.Image"), System.Drawing.Image)
		Me.imgImage.Location = New System.Drawing.Point(11, 10)
		Me.imgImage.Margin = New System.Windows.Forms.Padding(4)
		Me.imgImage.Name = "imgImage"
		Me.imgImage.Size = New System.Drawing.Size(130, 220)
		Me.imgImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.imgImage.TabIndex = 65
		Me.imgImage.TabStop = False
		'
		'imgSuccess
		'
		Me.imgSuccess.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgSuccess.Image = CType(resources.GetObject("imgSuccess.Image"), System.Drawing.Image)
		Me.imgSuccess.Location = New System.Drawing.Point(128, 310)
		Me.imgSuccess.Margin = New System.Windows.Forms.Padding(4)
		Me.imgSuccess.Name = "imgSuccess"
		Me.imgSuccess.Size = New System.Drawing.Size(33, 41)
		Me.imgSuccess.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgSuccess.TabIndex = 66
		Me.imgSuccess.TabStop = False
		Me.imgSuccess.Visible = False
		'
		'WebBrowser1
		'
		Me.WebBrowser1.Location = New System.Drawing.Point(-237, 169)
		Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(4)
		Me.WebBrowser1.Name = "WebBrowser1"
		Me.WebBrowser1.Size = New System.Drawing.Size(77, 26)
		Me.WebBrowser1.TabIndex = 67
		'
		'PanelAction
		'
		Me.PanelAction.BackColor = System.Drawing.SystemColors.Control
		Me.PanelAction.Controls.Add(Me.EntryListBox)
		Me.PanelAction.Cursor = System.Windows.Forms.Cursors.Default
		Me.PanelAction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PanelAction.Location = New System.Drawing.Point(192, 10)
		Me.PanelAction.Margin = New System.Windows.Forms.Padding(4)
		Me.PanelAction.Name = "PanelAction"
		Me.PanelAction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PanelAction.Size = New System.Drawing.Size(401, 281)
		Me.PanelAction.TabIndex = 68
		'
		'EntryListBox
		'
		Me.EntryListBox.FormattingEnabled = True
		Me.EntryListBox.IntegralHeight = False
		Me.EntryListBox.ItemHeight = 15
		Me.EntryListBox.Location = New System.Drawing.Point(0, 0)
		Me.EntryListBox.Margin = New System.Windows.Forms.Padding(4)
		Me.EntryListBox.Name = "lstAction"
		Me.EntryListBox.Size = New System.Drawing.Size(388, 274)
		Me.EntryListBox.TabIndex = 0
		'
		'ListContextMenu
		'
		Me.ListContextMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ListContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportMenuItem, Me.ImportMenuItem})
		Me.ListContextMenu.Name = "mnuMap"
		Me.ListContextMenu.Size = New System.Drawing.Size(124, 52)
		'
		'ExportMenuItem
		'
		Me.ExportMenuItem.Name = "mnuOpen"
		Me.ExportMenuItem.Size = New System.Drawing.Size(123, 24)
		Me.ExportMenuItem.Text = "10419"
		'
		'ImportMenuItem
		'
		Me.ImportMenuItem.Name = "mnuSave"
		Me.ImportMenuItem.Size = New System.Drawing.Size(123, 24)
		Me.ImportMenuItem.Text = "10218"
		'
		'ExportForm
		'
		Me.AcceptButton = Me.cmdNext
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(609, 362)
		Me.Controls.Add(Me._fraPage_3)
		Me.Controls.Add(Me._fraPage_0)
		Me.Controls.Add(Me.PanelAction)
		Me.Controls.Add(Me._fraPage_4)
		Me.Controls.Add(Me._fraPage_7)
		Me.Controls.Add(Me._fraPage_2)
		Me.Controls.Add(Me._fraPage_1)
		Me.Controls.Add(Me._fraPage_6)
		Me.Controls.Add(Me._fraPage_5)
		Me.Controls.Add(Me.WebBrowser1)
		Me.Controls.Add(Me.cmdNext)
		Me.Controls.Add(Me.rtxtExport)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdBack)
		Me.Controls.Add(Me.imgImage)
		Me.Controls.Add(Me.imgSuccess)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmWizard"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Form1"
		Me._fraPage_0.ResumeLayout(False)
		Me._fraPage_0.PerformLayout()
		Me._fraPage_6.ResumeLayout(False)
		Me._fraPage_6.PerformLayout()
		Me.fraFTP.ResumeLayout(False)
		Me.fraFTP.PerformLayout()
		Me._fraPage_7.ResumeLayout(False)
		Me._fraPage_7.PerformLayout()
		Me._fraPage_3.ResumeLayout(False)
		Me._fraPage_3.PerformLayout()
		Me._fraPage_2.ResumeLayout(False)
		Me._fraPage_2.PerformLayout()
		Me._fraPage_5.ResumeLayout(False)
		Me._fraPage_5.PerformLayout()
		Me._fraPage_4.ResumeLayout(False)
		Me._fraPage_4.PerformLayout()
		Me._fraPage_1.ResumeLayout(False)
		Me._fraPage_1.PerformLayout()
		CType(Me.imgImage, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.imgSuccess, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fraPage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelAction.ResumeLayout(False)
		Me.ListContextMenu.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace

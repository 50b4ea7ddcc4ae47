Namespace WinPIM
Partial Friend Class frmFinder
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFinder))
        Me.cTT = New System.Windows.Forms.ToolTip(Me.components)
        Me.lvReport = New WinPIM.SortableListView
        Me.fraStatistic = New System.Windows.Forms.GroupBox
        Me.cmdSum = New System.Windows.Forms.Button
        Me.txtStatTag = New System.Windows.Forms.TextBox
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cboStatField = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PanelSearch = New System.Windows.Forms.Panel
        Me.cmdFindSubset = New System.Windows.Forms.Button
        Me.chkAppend = New System.Windows.Forms.CheckBox
        Me.cmdStatistic = New System.Windows.Forms.Button
        Me.cmdGroup = New System.Windows.Forms.Button
        Me.chkGroup = New System.Windows.Forms.CheckBox
        Me.txtGroup = New System.Windows.Forms.TextBox
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.cboValue = New System.Windows.Forms.ComboBox
        Me.cboLogic = New System.Windows.Forms.ComboBox
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.cmdFind = New System.Windows.Forms.Button
        Me.txtFind = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabStrip = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.fraPage = New System.Windows.Forms.Panel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.bPrint = New System.Windows.Forms.ToolStripButton
        Me.mExport = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mDel = New System.Windows.Forms.ToolStripButton
        Me.mSep = New System.Windows.Forms.ToolStripSeparator
        Me.mRecycle = New System.Windows.Forms.ToolStripButton
        Me.mEmpty = New System.Windows.Forms.ToolStripButton
        Me.StatusBar1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ContactItemMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mOpenSep = New System.Windows.Forms.ToolStripSeparator
        Me.mMailMerge = New System.Windows.Forms.ToolStripMenuItem
        Me.mTemplateNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mTemplateEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mTemplateMerge = New System.Windows.Forms.ToolStripMenuItem
        Me.mAction = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialSP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialSP2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialHP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialHP2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialMP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialMP2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialBP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialSep = New System.Windows.Forms.ToolStripSeparator
        Me.mFaxS = New System.Windows.Forms.ToolStripMenuItem
        Me.mFaxH = New System.Windows.Forms.ToolStripMenuItem
        Me.mFaxSep = New System.Windows.Forms.ToolStripSeparator
        Me.mGSMMsg = New System.Windows.Forms.ToolStripMenuItem
        Me.mSMSSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.mSMSSep = New System.Windows.Forms.ToolStripSeparator
        Me.mMailEmpty = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailModule = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailModuleNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.mCopyMail = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.mMapHome = New System.Windows.Forms.ToolStripMenuItem
        Me.mMapCompany = New System.Windows.Forms.ToolStripMenuItem
        Me.mMapOther = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mWWWS = New System.Windows.Forms.ToolStripMenuItem
        Me.mWWWPersonal = New System.Windows.Forms.ToolStripMenuItem
        Me.mQQSep = New System.Windows.Forms.ToolStripSeparator
        Me.mSendIM = New System.Windows.Forms.ToolStripMenuItem
        Me.mLine = New System.Windows.Forms.ToolStripSeparator
        Me.mSelAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mSelInv = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.mContactDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mChangeSep = New System.Windows.Forms.ToolStripSeparator
        Me.mChange = New System.Windows.Forms.ToolStripMenuItem
        Me.mChangeCategory = New System.Windows.Forms.ToolStripMenuItem
        Me.mChangeAccess = New System.Windows.Forms.ToolStripMenuItem
        Me.fraStatistic.SuspendLayout()
        Me.PanelSearch.SuspendLayout()
        Me.TabStrip.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusBar1.SuspendLayout()
        Me.ContactItemMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'cTT
        '
        Me.cTT.AutoPopDelay = 5000
        Me.cTT.InitialDelay = 1000
        Me.cTT.ReshowDelay = 100
        '
        'lvReport
        '
        Me.lvReport.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvReport.BackColor = System.Drawing.SystemColors.Window
        Me.lvReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvReport.FullRowSelect = True
        Me.lvReport.Location = New System.Drawing.Point(16, 239)
        Me.lvReport.Margin = New System.Windows.Forms.Padding(4)
        Me.lvReport.Name = "lvReport"
        Me.lvReport.OwnerDraw = True
        Me.lvReport.Size = New System.Drawing.Size(709, 180)
        Me.lvReport.TabIndex = 5
        Me.cTT.SetToolTip(Me.lvReport, " ")
        Me.lvReport.UseCompatibleStateImageBehavior = False
        Me.lvReport.View = System.Windows.Forms.View.Details
        '
        'fraStatistic
        '
        Me.fraStatistic.BackColor = System.Drawing.SystemColors.Control
        Me.fraStatistic.Controls.Add(Me.cmdSum)
        Me.fraStatistic.Controls.Add(Me.txtStatTag)
        Me.fraStatistic.Controls.Add(Me.txtResult)
        Me.fraStatistic.Controls.Add(Me.cboStatField)
        Me.fraStatistic.Controls.Add(Me.Label6)
        Me.fraStatistic.Controls.Add(Me.Label5)
        Me.fraStatistic.Controls.Add(Me.Label4)
        Me.fraStatistic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStatistic.Location = New System.Drawing.Point(16, 428)
        Me.fraStatistic.Margin = New System.Windows.Forms.Padding(4)
        Me.fraStatistic.Name = "fraStatistic"
        Me.fraStatistic.Padding = New System.Windows.Forms.Padding(0)
        Me.fraStatistic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStatistic.Size = New System.Drawing.Size(743, 121)
        Me.fraStatistic.TabIndex = 24
        Me.fraStatistic.TabStop = False
        Me.fraStatistic.Text = "21923"
        Me.fraStatistic.Visible = False
        '
        'cmdSum
        '
        Me.cmdSum.AutoSize = True
        Me.cmdSum.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSum.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSum.Location = New System.Drawing.Point(528, 28)
        Me.cmdSum.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSum.Name = "cmdSum"
        Me.cmdSum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSum.Size = New System.Drawing.Size(181, 31)
        Me.cmdSum.TabIndex = 10
        Me.cmdSum.Text = "21926"
        Me.cmdSum.UseVisualStyleBackColor = False
        '
        'txtStatTag
        '
        Me.txtStatTag.AcceptsReturn = True
        Me.txtStatTag.BackColor = System.Drawing.SystemColors.Window
        Me.txtStatTag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStatTag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStatTag.Location = New System.Drawing.Point(389, 28)
        Me.txtStatTag.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStatTag.MaxLength = 0
        Me.txtStatTag.Name = "txtStatTag"
        Me.txtStatTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStatTag.Size = New System.Drawing.Size(128, 25)
        Me.txtStatTag.TabIndex = 9
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Control
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(101, 68)
        Me.txtResult.Margin = New System.Windows.Forms.Padding(4)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(607, 25)
        Me.txtResult.TabIndex = 12
        '
        'cboStatField
        '
        Me.cboStatField.BackColor = System.Drawing.SystemColors.Window
        Me.cboStatField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStatField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStatField.Location = New System.Drawing.Point(101, 28)
        Me.cboStatField.Margin = New System.Windows.Forms.Padding(4)
        Me.cboStatField.Name = "cboStatField"
        Me.cboStatField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStatField.Size = New System.Drawing.Size(128, 23)
        Me.cboStatField.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(304, 28)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(47, 15)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "21924"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(27, 68)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "21925"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(27, 28)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "22218"
        '
        'PanelSearch
        '
        Me.PanelSearch.BackColor = System.Drawing.Color.Transparent
        Me.PanelSearch.Controls.Add(Me.cmdFindSubset)
        Me.PanelSearch.Controls.Add(Me.chkAppend)
        Me.PanelSearch.Controls.Add(Me.cmdStatistic)
        Me.PanelSearch.Controls.Add(Me.cmdGroup)
        Me.PanelSearch.Controls.Add(Me.chkGroup)
        Me.PanelSearch.Controls.Add(Me.txtGroup)
        Me.PanelSearch.Controls.Add(Me.cboType)
        Me.PanelSearch.Controls.Add(Me.cboValue)
        Me.PanelSearch.Controls.Add(Me.cboLogic)
        Me.PanelSearch.Controls.Add(Me.cboFields)
        Me.PanelSearch.Controls.Add(Me.cmdFind)
        Me.PanelSearch.Controls.Add(Me.txtFind)
        Me.PanelSearch.Controls.Add(Me.Label3)
        Me.PanelSearch.Controls.Add(Me.Label2)
        Me.PanelSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelSearch.Location = New System.Drawing.Point(0, 4)
        Me.PanelSearch.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelSearch.Name = "PanelSearch"
        Me.PanelSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PanelSearch.Size = New System.Drawing.Size(684, 150)
        Me.PanelSearch.TabIndex = 23
        '
        'cmdFindSubset
        '
        Me.cmdFindSubset.AutoSize = True
        Me.cmdFindSubset.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFindSubset.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFindSubset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFindSubset.Location = New System.Drawing.Point(499, 81)
        Me.cmdFindSubset.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdFindSubset.Name = "cmdFindSubset"
        Me.cmdFindSubset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFindSubset.Size = New System.Drawing.Size(185, 31)
        Me.cmdFindSubset.TabIndex = 24
        Me.cmdFindSubset.Text = "21911"
        Me.cmdFindSubset.UseVisualStyleBackColor = False
        '
        'chkAppend
        '
        Me.chkAppend.AutoSize = True
        Me.chkAppend.BackColor = System.Drawing.Color.Transparent
        Me.chkAppend.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAppend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAppend.Location = New System.Drawing.Point(499, 50)
        Me.chkAppend.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAppend.Name = "chkAppend"
        Me.chkAppend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAppend.Size = New System.Drawing.Size(69, 19)
        Me.chkAppend.TabIndex = 23
        Me.chkAppend.Text = "21952"
        Me.chkAppend.UseVisualStyleBackColor = False
        '
        'cmdStatistic
        '
        Me.cmdStatistic.AutoSize = True
        Me.cmdStatistic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStatistic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStatistic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStatistic.Location = New System.Drawing.Point(499, 114)
        Me.cmdStatistic.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdStatistic.Name = "cmdStatistic"
        Me.cmdStatistic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStatistic.Size = New System.Drawing.Size(185, 31)
        Me.cmdStatistic.TabIndex = 4
        Me.cmdStatistic.Text = "Statistic"
        Me.cmdStatistic.UseVisualStyleBackColor = False
        '
        'cmdGroup
        '
        Me.cmdGroup.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGroup.Location = New System.Drawing.Point(443, 16)
        Me.cmdGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdGroup.Name = "cmdGroup"
        Me.cmdGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGroup.Size = New System.Drawing.Size(37, 26)
        Me.cmdGroup.TabIndex = 16
        Me.cmdGroup.Text = "20004"
        Me.cmdGroup.UseVisualStyleBackColor = False
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.BackColor = System.Drawing.Color.Transparent
        Me.chkGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkGroup.Location = New System.Drawing.Point(204, 49)
        Me.chkGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGroup.Size = New System.Drawing.Size(69, 19)
        Me.chkGroup.TabIndex = 17
        Me.chkGroup.Text = "20505"
        Me.chkGroup.UseVisualStyleBackColor = False
        '
        'txtGroup
        '
        Me.txtGroup.AcceptsReturn = True
        Me.txtGroup.BackColor = System.Drawing.SystemColors.Control
        Me.txtGroup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGroup.Location = New System.Drawing.Point(204, 15)
        Me.txtGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGroup.MaxLength = 0
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.ReadOnly = True
        Me.txtGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGroup.Size = New System.Drawing.Size(229, 25)
        Me.txtGroup.TabIndex = 15
        '
        'cboType
        '
        Me.cboType.BackColor = System.Drawing.SystemColors.Window
        Me.cboType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboType.Location = New System.Drawing.Point(13, 114)
        Me.cboType.Margin = New System.Windows.Forms.Padding(4)
        Me.cboType.Name = "cboType"
        Me.cboType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboType.Size = New System.Drawing.Size(181, 23)
        Me.cboType.TabIndex = 20
        Me.cboType.Visible = False
        '
        'cboValue
        '
        Me.cboValue.BackColor = System.Drawing.SystemColors.Window
        Me.cboValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboValue.Location = New System.Drawing.Point(320, 114)
        Me.cboValue.Margin = New System.Windows.Forms.Padding(4)
        Me.cboValue.Name = "cboValue"
        Me.cboValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboValue.Size = New System.Drawing.Size(159, 23)
        Me.cboValue.TabIndex = 22
        Me.cboValue.Visible = False
        '
        'cboLogic
        '
        Me.cboLogic.BackColor = System.Drawing.SystemColors.Window
        Me.cboLogic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLogic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLogic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLogic.Location = New System.Drawing.Point(204, 114)
        Me.cboLogic.Margin = New System.Windows.Forms.Padding(4)
        Me.cboLogic.Name = "cboLogic"
        Me.cboLogic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLogic.Size = New System.Drawing.Size(107, 23)
        Me.cboLogic.TabIndex = 21
        '
        'cboFields
        '
        Me.cboFields.BackColor = System.Drawing.SystemColors.Window
        Me.cboFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFields.Location = New System.Drawing.Point(204, 81)
        Me.cboFields.Margin = New System.Windows.Forms.Padding(4)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFields.Size = New System.Drawing.Size(275, 23)
        Me.cboFields.TabIndex = 19
        '
        'cmdFind
        '
        Me.cmdFind.AutoSize = True
        Me.cmdFind.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFind.Location = New System.Drawing.Point(499, 15)
        Me.cmdFind.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFind.Size = New System.Drawing.Size(185, 31)
        Me.cmdFind.TabIndex = 1
        Me.cmdFind.Text = "21902"
        Me.cmdFind.UseVisualStyleBackColor = False
        '
        'txtFind
        '
        Me.txtFind.AcceptsReturn = True
        Me.txtFind.BackColor = System.Drawing.SystemColors.Window
        Me.txtFind.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFind.Location = New System.Drawing.Point(320, 114)
        Me.txtFind.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFind.MaxLength = 0
        Me.txtFind.Name = "txtFind"
        Me.txtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFind.Size = New System.Drawing.Size(159, 25)
        Me.txtFind.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(11, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(47, 15)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "20803"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(11, 81)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "21910"
        '
        'TabStrip
        '
        Me.TabStrip.Controls.Add(Me.TabPage1)
        Me.TabStrip.Controls.Add(Me.TabPage3)
        Me.TabStrip.Controls.Add(Me.TabPage4)
        Me.TabStrip.Controls.Add(Me.TabPage5)
        Me.TabStrip.Controls.Add(Me.TabPage6)
        Me.TabStrip.Controls.Add(Me.TabPage7)
        Me.TabStrip.Controls.Add(Me.TabPage8)
        Me.TabStrip.Location = New System.Drawing.Point(16, 41)
        Me.TabStrip.Margin = New System.Windows.Forms.Padding(4)
        Me.TabStrip.Name = "TabStrip"
        Me.TabStrip.SelectedIndex = 0
        Me.TabStrip.Size = New System.Drawing.Size(711, 190)
        Me.TabStrip.TabIndex = 13
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PanelSearch)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(703, 161)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "30110"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(703, 161)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "30114"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(703, 161)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "30115"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 25)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(703, 161)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "30117"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Location = New System.Drawing.Point(4, 25)
        Me.TabPage6.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(703, 161)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "10414"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Location = New System.Drawing.Point(4, 25)
        Me.TabPage7.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(703, 161)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "21918"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Location = New System.Drawing.Point(4, 25)
        Me.TabPage8.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(703, 161)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "21934"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'fraPage
        '
        Me.fraPage.Location = New System.Drawing.Point(0, 0)
        Me.fraPage.Name = "fraPage"
        Me.fraPage.Size = New System.Drawing.Size(200, 100)
        Me.fraPage.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bPrint, Me.mExport, Me.ToolStripSeparator2, Me.mDel, Me.mSep, Me.mRecycle, Me.mEmpty})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(337, 27)
        Me.ToolStrip1.TabIndex = 30
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'bPrint
        '
        Me.bPrint.Image = My.Resources.Resources.Print16
        Me.bPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bPrint.Name = "bPrint"
        Me.bPrint.Size = New System.Drawing.Size(74, 24)
        Me.bPrint.Text = "10010"
        '
        'mExport
        '
        Me.mExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mExport.Name = "mExport"
        Me.mExport.Size = New System.Drawing.Size(58, 24)
        Me.mExport.Text = "10003"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 27)
        '
        'mDel
        '
        Me.mDel.Image = My.Resources.Resources.Delete
        Me.mDel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mDel.Name = "mDel"
        Me.mDel.Size = New System.Drawing.Size(74, 24)
        Me.mDel.Text = "10208"
        '
        'mSep
        '
        Me.mSep.Name = "mSep"
        Me.mSep.Size = New System.Drawing.Size(6, 27)
        '
        'mRecycle
        '
        Me.mRecycle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mRecycle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mRecycle.Name = "mRecycle"
        Me.mRecycle.Size = New System.Drawing.Size(58, 24)
        Me.mRecycle.Text = "10421"
        '
        'mEmpty
        '
        Me.mEmpty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mEmpty.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mEmpty.Name = "mEmpty"
        Me.mEmpty.Size = New System.Drawing.Size(58, 24)
        Me.mEmpty.Text = "10423"
        '
        'StatusBar1
        '
        Me.StatusBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusBar1.Location = New System.Drawing.Point(0, 559)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusBar1.Size = New System.Drawing.Size(819, 25)
        Me.StatusBar1.TabIndex = 31
        Me.StatusBar1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(170, 20)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'ContactItemMenu
        '
        Me.ContactItemMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mOpen, Me.mOpenSep, Me.mMailMerge, Me.mAction, Me.mLine, Me.mSelAll, Me.mSelInv, Me.ToolStripMenuItem7, Me.mContactDel, Me.mChangeSep, Me.mChange})
        Me.ContactItemMenu.Name = "ContactItemMenu"
        Me.ContactItemMenu.Size = New System.Drawing.Size(181, 218)
        '
        'mOpen
        '
        Me.mOpen.Name = "mOpen"
        Me.mOpen.Size = New System.Drawing.Size(180, 24)
        Me.mOpen.Text = "10419"
        '
        'mOpenSep
        '
        Me.mOpenSep.Name = "mOpenSep"
        Me.mOpenSep.Size = New System.Drawing.Size(177, 6)
        '
        'mMailMerge
        '
        Me.mMailMerge.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mTemplateNew, Me.mTemplateEdit, Me.mTemplateMerge})
        Me.mMailMerge.Name = "mMailMerge"
        Me.mMailMerge.Size = New System.Drawing.Size(180, 24)
        Me.mMailMerge.Text = "10462"
        '
        'mTemplateNew
        '
        Me.mTemplateNew.Name = "mTemplateNew"
        Me.mTemplateNew.Size = New System.Drawing.Size(123, 24)
        Me.mTemplateNew.Text = "10463"
        '
        'mTemplateEdit
        '
        Me.mTemplateEdit.Name = "mTemplateEdit"
        Me.mTemplateEdit.Size = New System.Drawing.Size(123, 24)
        Me.mTemplateEdit.Text = "10476"
        '
        'mTemplateMerge
        '
        Me.mTemplateMerge.Name = "mTemplateMerge"
        Me.mTemplateMerge.Size = New System.Drawing.Size(123, 24)
        Me.mTemplateMerge.Text = "10464"
        '
        'mAction
        '
        Me.mAction.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mDialSP, Me.mDialSP2, Me.mDialHP, Me.mDialHP2, Me.mDialMP, Me.mDialMP2, Me.mDialBP, Me.mDialSep, Me.mFaxS, Me.mFaxH, Me.mFaxSep, Me.mGSMMsg, Me.mSMSSelect, Me.mSMSSep, Me.mMailEmpty, Me.mMailModule, Me.mMailSelect, Me.mCopyMail, Me.ToolStripMenuItem5, Me.mMapHome, Me.mMapCompany, Me.mMapOther, Me.ToolStripMenuItem1, Me.mWWWS, Me.mWWWPersonal, Me.mQQSep, Me.mSendIM})
        Me.mAction.Name = "mAction"
        Me.mAction.Size = New System.Drawing.Size(180, 24)
        Me.mAction.Text = "10415"
        '
        'mDialSP
        '
        Me.mDialSP.Name = "mDialSP"
        Me.mDialSP.Size = New System.Drawing.Size(200, 24)
        Me.mDialSP.Tag = "28"
        Me.mDialSP.Text = "10435"
        '
        'mDialSP2
        '
        Me.mDialSP2.Name = "mDialSP2"
        Me.mDialSP2.Size = New System.Drawing.Size(200, 24)
        Me.mDialSP2.Tag = "29"
        Me.mDialSP2.Text = "sp2"
        '
        'mDialHP
        '
        Me.mDialHP.Name = "mDialHP"
        Me.mDialHP.Size = New System.Drawing.Size(200, 24)
        Me.mDialHP.Tag = "16"
        Me.mDialHP.Text = "10433"
        '
        'mDialHP2
        '
        Me.mDialHP2.Name = "mDialHP2"
        Me.mDialHP2.Size = New System.Drawing.Size(200, 24)
        Me.mDialHP2.Tag = "17"
        Me.mDialHP2.Text = "hp2"
        '
        'mDialMP
        '
        Me.mDialMP.Name = "mDialMP"
        Me.mDialMP.Size = New System.Drawing.Size(200, 24)
        Me.mDialMP.Tag = "5"
        Me.mDialMP.Text = "10431"
        '
        'mDialMP2
        '
        Me.mDialMP2.Name = "mDialMP2"
        Me.mDialMP2.Size = New System.Drawing.Size(200, 24)
        Me.mDialMP2.Tag = "43"
        Me.mDialMP2.Text = "mp2"
        '
        'mDialBP
        '
        Me.mDialBP.Name = "mDialBP"
        Me.mDialBP.Size = New System.Drawing.Size(200, 24)
        Me.mDialBP.Tag = "4"
        Me.mDialBP.Text = "10429"
        '
        'mDialSep
        '
        Me.mDialSep.Name = "mDialSep"
        Me.mDialSep.Size = New System.Drawing.Size(197, 6)
        '
        'mFaxS
        '
        Me.mFaxS.Name = "mFaxS"
        Me.mFaxS.Size = New System.Drawing.Size(200, 24)
        Me.mFaxS.Tag = "30"
        Me.mFaxS.Text = "faxs"
        '
        'mFaxH
        '
        Me.mFaxH.Name = "mFaxH"
        Me.mFaxH.Size = New System.Drawing.Size(200, 24)
        Me.mFaxH.Tag = "18"
        Me.mFaxH.Text = "faxh"
        '
        'mFaxSep
        '
        Me.mFaxSep.Name = "mFaxSep"
        Me.mFaxSep.Size = New System.Drawing.Size(197, 6)
        '
        'mGSMMsg
        '
        Me.mGSMMsg.Name = "mGSMMsg"
        Me.mGSMMsg.Size = New System.Drawing.Size(200, 24)
        Me.mGSMMsg.Text = "10452"
        '
        'mSMSSelect
        '
        Me.mSMSSelect.Name = "mSMSSelect"
        Me.mSMSSelect.Size = New System.Drawing.Size(200, 24)
        Me.mSMSSelect.Text = "10461"
        '
        'mSMSSep
        '
        Me.mSMSSep.Name = "mSMSSep"
        Me.mSMSSep.Size = New System.Drawing.Size(197, 6)
        '
        'mMailEmpty
        '
        Me.mMailEmpty.Name = "mMailEmpty"
        Me.mMailEmpty.Size = New System.Drawing.Size(200, 24)
        Me.mMailEmpty.Text = "30212"
        '
        'mMailModule
        '
        Me.mMailModule.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mMailModuleNew})
        Me.mMailModule.Name = "mMailModule"
        Me.mMailModule.Size = New System.Drawing.Size(200, 24)
        Me.mMailModule.Text = "30213"
        '
        'mMailModuleNew
        '
        Me.mMailModuleNew.Name = "mMailModuleNew"
        Me.mMailModuleNew.Size = New System.Drawing.Size(123, 24)
        Me.mMailModuleNew.Text = "10463"
        '
        'mMailSelect
        '
        Me.mMailSelect.Name = "mMailSelect"
        Me.mMailSelect.Size = New System.Drawing.Size(200, 24)
        Me.mMailSelect.Text = "10439"
        '
        'mCopyMail
        '
        Me.mCopyMail.Name = "mCopyMail"
        Me.mCopyMail.Size = New System.Drawing.Size(200, 24)
        Me.mCopyMail.Text = "10475"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(197, 6)
        '
        'mMapHome
        '
        Me.mMapHome.Name = "mMapHome"
        Me.mMapHome.Size = New System.Drawing.Size(200, 24)
        Me.mMapHome.Text = "mmaphome"
        '
        'mMapCompany
        '
        Me.mMapCompany.Name = "mMapCompany"
        Me.mMapCompany.Size = New System.Drawing.Size(200, 24)
        Me.mMapCompany.Text = "mmapecompany"
        '
        'mMapOther
        '
        Me.mMapOther.Name = "mMapOther"
        Me.mMapOther.Size = New System.Drawing.Size(200, 24)
        Me.mMapOther.Text = "mmapother"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(197, 6)
        '
        'mWWWS
        '
        Me.mWWWS.Name = "mWWWS"
        Me.mWWWS.Size = New System.Drawing.Size(200, 24)
        Me.mWWWS.Tag = "35"
        Me.mWWWS.Text = "10445"
        '
        'mWWWPersonal
        '
        Me.mWWWPersonal.Name = "mWWWPersonal"
        Me.mWWWPersonal.Size = New System.Drawing.Size(200, 24)
        Me.mWWWPersonal.Tag = "10"
        Me.mWWWPersonal.Text = "10443"
        '
        'mQQSep
        '
        Me.mQQSep.Name = "mQQSep"
        Me.mQQSep.Size = New System.Drawing.Size(197, 6)
        '
        'mSendIM
        '
        Me.mSendIM.Name = "mSendIM"
        Me.mSendIM.Size = New System.Drawing.Size(200, 24)
        Me.mSendIM.Text = "11303"
        '
        'mLine
        '
        Me.mLine.Name = "mLine"
        Me.mLine.Size = New System.Drawing.Size(177, 6)
        '
        'mSelAll
        '
        Me.mSelAll.Name = "mSelAll"
        Me.mSelAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mSelAll.Size = New System.Drawing.Size(180, 24)
        Me.mSelAll.Text = "10110"
        '
        'mSelInv
        '
        Me.mSelInv.Name = "mSelInv"
        Me.mSelInv.Size = New System.Drawing.Size(180, 24)
        Me.mSelInv.Text = "10112"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(177, 6)
        '
        'mContactDel
        '
        Me.mContactDel.Image = My.Resources.Resources.Delete
        Me.mContactDel.Name = "mContactDel"
        Me.mContactDel.Size = New System.Drawing.Size(180, 24)
        Me.mContactDel.Text = "20305"
        '
        'mChangeSep
        '
        Me.mChangeSep.Name = "mChangeSep"
        Me.mChangeSep.Size = New System.Drawing.Size(177, 6)
        '
        'mChange
        '
        Me.mChange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mChangeCategory, Me.mChangeAccess})
        Me.mChange.Name = "mChange"
        Me.mChange.Size = New System.Drawing.Size(180, 24)
        Me.mChange.Text = "21616"
        '
        'mChangeCategory
        '
        Me.mChangeCategory.Name = "mChangeCategory"
        Me.mChangeCategory.Size = New System.Drawing.Size(123, 24)
        Me.mChangeCategory.Text = "21231"
        '
        'mChangeAccess
        '
        Me.mChangeAccess.Name = "mChangeAccess"
        Me.mChangeAccess.Size = New System.Drawing.Size(123, 24)
        Me.mChangeAccess.Text = "21262"
        '
        'frmFinder
        '
        Me.AcceptButton = Me.cmdFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(819, 584)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabStrip)
        Me.Controls.Add(Me.fraStatistic)
        Me.Controls.Add(Me.lvReport)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmFinder"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WinPIM - Find"
        Me.fraStatistic.ResumeLayout(False)
        Me.fraStatistic.PerformLayout()
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        Me.TabStrip.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusBar1.ResumeLayout(False)
        Me.StatusBar1.PerformLayout()
        Me.ContactItemMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace

Imports System.ComponentModel

Namespace CyveRo
Partial Class SearchForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As IContainer

    Public WithEvents lvReport As SortableListView
    Public WithEvents fraStatistic As System.Windows.Forms.GroupBox
    Public WithEvents cmdSum As System.Windows.Forms.Button
    Public WithEvents txtStatTag As System.Windows.Forms.TextBox
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cboStatField As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents PanelSearch As System.Windows.Forms.Panel
    Public WithEvents cmdFindSubset As System.Windows.Forms.Button
    Public WithEvents chkAppend As System.Windows.Forms.CheckBox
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
    Public WithEvents TabStrip As TabControl
    Public WithEvents AboutTab As TabPage
    Public WithEvents ResultsTab As TabPage
    Public WithEvents FieldsTab As TabPage
    Public WithEvents ChartTab As TabPage
    Public WithEvents StatTab As TabPage
    Public WithEvents HistoryTab As TabPage
    Public WithEvents SettingsTab As TabPage

    Friend WithEvents fraPage As System.Windows.Forms.Panel
    Public WithEvents OpenDataDialog As OpenFileDialog
    Public WithEvents MainToolStrip As ToolStrip
    Friend WithEvents NewButton As ToolStripButton
    Friend WithEvents ToolbarFindButton As ToolStripButton
    Friend WithEvents ToolSeparatorOne As ToolStripSeparator
    Friend WithEvents SaveButton As ToolStripButton
    Friend WithEvents ToolSeparatorTwo As ToolStripSeparator
    Friend WithEvents PrintButton As ToolStripButton
    Friend WithEvents HelpButton As ToolStripButton
    Public WithEvents StatusBar As StatusStrip
    Public WithEvents StatusLabel As ToolStripStatusLabel
    Public WithEvents GridContextMenu As ContextMenuStrip
    Public WithEvents SubsetMenuItem As ToolStripMenuItem
    Public WithEvents SeparatorBottom As ToolStripSeparator
    Public WithEvents EditMenu As ToolStripMenuItem
    Public WithEvents OpenMenuItem As ToolStripMenuItem
    Public WithEvents SaveMenuItem As ToolStripMenuItem
    Public WithEvents ExportMenuItem As ToolStripMenuItem
    Public WithEvents ImportMenuItem As ToolStripMenuItem
    Public WithEvents ExitMenuItem As ToolStripMenuItem
    Public WithEvents CopyMenuItem As ToolStripMenuItem
    Public WithEvents PasteMenuItem As ToolStripMenuItem
    Public WithEvents DeleteMenuItem As ToolStripMenuItem
    Public WithEvents SelectAllMenuItem As ToolStripMenuItem
    Public WithEvents ClearMenuItem As ToolStripMenuItem
    Public WithEvents UndoMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorOne As ToolStripSeparator
    Public WithEvents ViewMenuItem As ToolStripMenuItem
    Public WithEvents ZoomMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorTwo As ToolStripSeparator
    Public WithEvents ToolsMenuItem As ToolStripMenuItem
    Public WithEvents OptionsMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorThree As ToolStripSeparator
    Public WithEvents HelpMenuItem As ToolStripMenuItem
    Public WithEvents AboutMenuItem As ToolStripMenuItem
    Public WithEvents ContentsMenuItem As ToolStripMenuItem
    Public WithEvents UpdateMenuItem As ToolStripMenuItem
    Public WithEvents WindowMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorFour As ToolStripSeparator
    Public WithEvents SearchMenuItem As ToolStripMenuItem
    Public WithEvents ToolbarMenuItem2 As ToolStripMenuItem
    Public WithEvents OptionsMenuItem2 As ToolStripMenuItem
    Public WithEvents SeparatorTop As ToolStripSeparator
    Public WithEvents SortMenuItem As ToolStripMenuItem
    Public WithEvents FilterMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorFive As ToolStripSeparator
    Public WithEvents ReportMenuItem As ToolStripMenuItem
    Public WithEvents ChartMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorSix As ToolStripSeparator
    Public WithEvents ToolbarMenuItem As ToolStripMenuItem
    Public WithEvents StatusBarMenuItem As ToolStripMenuItem
    Public WithEvents MenuSeparatorSeven As ToolStripSeparator
    Public WithEvents FileMenu As ToolStripMenuItem
    Public WithEvents MenuSeparatorEight As ToolStripSeparator
    Public WithEvents PrintMenuItem As ToolStripMenuItem
    Public WithEvents PreviewMenuItem As ToolStripMenuItem
    Public WithEvents PageSetupMenuItem As ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent2()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchForm))
        Me.ToolTipControl = New System.Windows.Forms.ToolTip(Me.components)
        Me.lvReport = New SortableListView()
        Me.fraStatistic = New System.Windows.Forms.GroupBox()
        Me.cmdSum = New System.Windows.Forms.Button()
        Me.txtStatTag = New System.Windows.Forms.TextBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cboStatField = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PanelSearch = New System.Windows.Forms.Panel()
        Me.cmdFindSubset = New System.Windows.Forms.Button()
        Me.chkAppend = New System.Windows.Forms.CheckBox()
        Me.cmdStatistic = New System.Windows.Forms.Button()
        Me.cmdGroup = New System.Windows.Forms.Button()
        Me.chkGroup = New System.Windows.Forms.CheckBox()
        Me.txtGroup = New System.Windows.Forms.TextBox()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.cboValue = New System.Windows.Forms.ComboBox()
        Me.cboLogic = New System.Windows.Forms.ComboBox()
        Me.cboFields = New System.Windows.Forms.ComboBox()
        Me.cmdFind = New System.Windows.Forms.Button()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabStrip = New System.Windows.Forms.TabControl()
        Me.StatTab = New System.Windows.Forms.TabPage()
        Me.ChartTab = New System.Windows.Forms.TabPage()
        Me.FieldsTab = New System.Windows.Forms.TabPage()
        Me.ResultsTab = New System.Windows.Forms.TabPage()
        Me.HistoryTab = New System.Windows.Forms.TabPage()
        Me.SettingsTab = New System.Windows.Forms.TabPage()
        Me.AboutTab = New System.Windows.Forms.TabPage()
        Me.fraPage = New System.Windows.Forms.Panel()
        Me.OpenDataDialog = New System.Windows.Forms.OpenFileDialog()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarFindButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolSeparatorOne = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolSeparatorTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintButton = New System.Windows.Forms.ToolStripButton()
        Me.HelpButton = New System.Windows.Forms.ToolStripButton()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GridContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SubsetMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeparatorBottom = New System.Windows.Forms.ToolStripSeparator()
        Me.EditMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorOne = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorThree = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorFour = New System.Windows.Forms.ToolStripSeparator()
        Me.SearchMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolbarMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeparatorTop = New System.Windows.Forms.ToolStripSeparator()
        Me.SortMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorFive = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChartMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorSix = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolbarMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBarMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorSeven = New System.Windows.Forms.ToolStripSeparator()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparatorEight = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreviewMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PageSetupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.fraStatistic.SuspendLayout()
        Me.PanelSearch.SuspendLayout()
        Me.TabStrip.SuspendLayout()
        Me.StatTab.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.GridContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTipControl
        '
        Me.ToolTipControl.AutoPopDelay = 5000
        Me.ToolTipControl.InitialDelay = 1000
        Me.ToolTipControl.ReshowDelay = 100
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
        Me.ToolTipControl.SetToolTip(Me.lvReport, " ")
        Me.lvReport.UseCompatibleStateImageBehavior = False
        Me.lvReport.View = System.Windows.Forms.View.Details
        Me.lvReport.VirtualMode = True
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
        Me.TabStrip.Controls.Add(Me.StatTab)
        Me.TabStrip.Controls.Add(Me.ChartTab)
        Me.TabStrip.Controls.Add(Me.FieldsTab)
        Me.TabStrip.Controls.Add(Me.ResultsTab)
        Me.TabStrip.Controls.Add(Me.HistoryTab)
        Me.TabStrip.Controls.Add(Me.SettingsTab)
        Me.TabStrip.Controls.Add(Me.AboutTab)
        Me.TabStrip.Location = New System.Drawing.Point(16, 41)
        Me.TabStrip.Margin = New System.Windows.Forms.Padding(4)
        Me.TabStrip.Name = "TabStrip"
        Me.TabStrip.SelectedIndex = 0
        Me.TabStrip.Size = New System.Drawing.Size(711, 190)
        Me.TabStrip.TabIndex = 13
        '
        'StatTab
        '
        Me.StatTab.Controls.Add(Me.PanelSearch)
        Me.StatTab.Location = New System.Drawing.Point(4, 25)
        Me.StatTab.Margin = New System.Windows.Forms.Padding(4)
        Me.StatTab.Name = "tpContacts"
        Me.StatTab.Size = New System.Drawing.Size(703, 161)
        Me.StatTab.TabIndex = 0
        Me.StatTab.Text = "30110"
        Me.StatTab.UseVisualStyleBackColor = True
        '
        'ChartTab
        '
        Me.ChartTab.Location = New System.Drawing.Point(4, 25)
        Me.ChartTab.Margin = New System.Windows.Forms.Padding(4)
        Me.ChartTab.Name = "tpCalendar"
        Me.ChartTab.Size = New System.Drawing.Size(703, 161)
        Me.ChartTab.TabIndex = 2
        Me.ChartTab.Text = "30114"
        Me.ChartTab.UseVisualStyleBackColor = True
        '
        'FieldsTab
        '
        Me.FieldsTab.Location = New System.Drawing.Point(4, 25)
        Me.FieldsTab.Margin = New System.Windows.Forms.Padding(4)
        Me.FieldsTab.Name = "tpTasks"
        Me.FieldsTab.Size = New System.Drawing.Size(703, 161)
        Me.FieldsTab.TabIndex = 3
        Me.FieldsTab.Text = "30115"
        Me.FieldsTab.UseVisualStyleBackColor = True
        '
        'ResultsTab
        '
        Me.ResultsTab.Location = New System.Drawing.Point(4, 25)
        Me.ResultsTab.Margin = New System.Windows.Forms.Padding(4)
        Me.ResultsTab.Name = "tpNote"
        Me.ResultsTab.Size = New System.Drawing.Size(703, 161)
        Me.ResultsTab.TabIndex = 4
        Me.ResultsTab.Text = "30117"
        Me.ResultsTab.UseVisualStyleBackColor = True
        '
        'HistoryTab
        '
        Me.HistoryTab.Location = New System.Drawing.Point(4, 25)
        Me.HistoryTab.Margin = New System.Windows.Forms.Padding(4)
        Me.HistoryTab.Name = "tpMail"
        Me.HistoryTab.Size = New System.Drawing.Size(703, 161)
        Me.HistoryTab.TabIndex = 5
        Me.HistoryTab.Text = "10414"
        Me.HistoryTab.UseVisualStyleBackColor = True
        '
        'SettingsTab
        '
        Me.SettingsTab.Location = New System.Drawing.Point(4, 25)
        Me.SettingsTab.Margin = New System.Windows.Forms.Padding(4)
        Me.SettingsTab.Name = "tpRecycleBin"
        Me.SettingsTab.Size = New System.Drawing.Size(703, 161)
        Me.SettingsTab.TabIndex = 6
        Me.SettingsTab.Text = "21918"
        Me.SettingsTab.UseVisualStyleBackColor = True
        '
        'AboutTab
        '
        Me.AboutTab.Location = New System.Drawing.Point(4, 25)
        Me.AboutTab.Margin = New System.Windows.Forms.Padding(4)
        Me.AboutTab.Name = "tpAll"
        Me.AboutTab.Size = New System.Drawing.Size(703, 161)
        Me.AboutTab.TabIndex = 7
        Me.AboutTab.Text = "21934"
        Me.AboutTab.UseVisualStyleBackColor = True
        '
        'fraPage
        '
        Me.fraPage.Location = New System.Drawing.Point(0, 0)
        Me.fraPage.Name = "fraPage"
        Me.fraPage.Size = New System.Drawing.Size(200, 100)
        Me.fraPage.TabIndex = 0
        '
        'MainToolStrip
        '
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.ToolbarFindButton, Me.ToolSeparatorOne, Me.SaveButton, Me.ToolSeparatorTwo, Me.PrintButton, Me.HelpButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "ToolStrip1"
        Me.MainToolStrip.Size = New System.Drawing.Size(345, 27)
        Me.MainToolStrip.TabIndex = 30
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'NewButton
        '
        Me.NewButton.Image = My.Resources.Print16
        Me.NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewButton.Name = "bPrint"
        Me.NewButton.Size = New System.Drawing.Size(78, 24)
        Me.NewButton.Text = "10010"
        '
        'ToolbarFindButton
        '
        Me.ToolbarFindButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolbarFindButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolbarFindButton.Name = "mExport"
        Me.ToolbarFindButton.Size = New System.Drawing.Size(58, 24)
        Me.ToolbarFindButton.Text = "10003"
        '
        'ToolSeparatorOne
        '
        Me.ToolSeparatorOne.Name = "ToolStripSeparator2"
        Me.ToolSeparatorOne.Size = New System.Drawing.Size(6, 27)
        '
        'SaveButton
        '
        Me.SaveButton.Image = My.Resources.Delete
        Me.SaveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveButton.Name = "mDel"
        Me.SaveButton.Size = New System.Drawing.Size(78, 24)
        Me.SaveButton.Text = "10208"
        '
        'ToolSeparatorTwo
        '
        Me.ToolSeparatorTwo.Name = "mSep"
        Me.ToolSeparatorTwo.Size = New System.Drawing.Size(6, 27)
        '
        'PrintButton
        '
        Me.PrintButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.PrintButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintButton.Name = "mRecycle"
        Me.PrintButton.Size = New System.Drawing.Size(58, 24)
        Me.PrintButton.Text = "10421"
        '
        'HelpButton
        '
        Me.HelpButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.HelpButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpButton.Name = "mEmpty"
        Me.HelpButton.Size = New System.Drawing.Size(58, 24)
        Me.HelpButton.Text = "10423"
        '
        'StatusBar
        '
        Me.StatusBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 559)
        Me.StatusBar.Name = "StatusBar1"
        Me.StatusBar.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusBar.Size = New System.Drawing.Size(819, 25)
        Me.StatusBar.TabIndex = 31
        Me.StatusBar.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "ToolStripStatusLabel1"
        Me.StatusLabel.Size = New System.Drawing.Size(170, 20)
        Me.StatusLabel.Text = "ToolStripStatusLabel1"
        '
        'GridContextMenu
        '
        Me.GridContextMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.GridContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubsetMenuItem, Me.SeparatorBottom, Me.EditMenu, Me.ImportMenuItem, Me.MenuSeparatorSix, Me.ToolbarMenuItem, Me.StatusBarMenuItem, Me.MenuSeparatorSeven, Me.FileMenu, Me.MenuSeparatorEight, Me.PrintMenuItem})
        Me.GridContextMenu.Name = "ContactItemMenu"
        Me.GridContextMenu.Size = New System.Drawing.Size(185, 210)
        '
        'SubsetMenuItem
        '
        Me.SubsetMenuItem.Name = "mOpen"
        Me.SubsetMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.SubsetMenuItem.Text = "10419"
        '
        'SeparatorBottom
        '
        Me.SeparatorBottom.Name = "mOpenSep"
        Me.SeparatorBottom.Size = New System.Drawing.Size(181, 6)
        '
        'EditMenu
        '
        Me.EditMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenMenuItem, Me.SaveMenuItem, Me.ExportMenuItem})
        Me.EditMenu.Name = "mMailMerge"
        Me.EditMenu.Size = New System.Drawing.Size(184, 26)
        Me.EditMenu.Text = "10462"
        '
        'OpenMenuItem
        '
        Me.OpenMenuItem.Name = "mTemplateNew"
        Me.OpenMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.OpenMenuItem.Text = "10463"
        '
        'SaveMenuItem
        '
        Me.SaveMenuItem.Name = "mTemplateEdit"
        Me.SaveMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.SaveMenuItem.Text = "10476"
        '
        'ExportMenuItem
        '
        Me.ExportMenuItem.Name = "mTemplateMerge"
        Me.ExportMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.ExportMenuItem.Text = "10464"
        '
        'ImportMenuItem
        '
        Me.ImportMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitMenuItem, Me.CopyMenuItem, Me.PasteMenuItem, Me.DeleteMenuItem, Me.SelectAllMenuItem, Me.ClearMenuItem, Me.UndoMenuItem, Me.MenuSeparatorOne, Me.ViewMenuItem, Me.ZoomMenuItem, Me.MenuSeparatorTwo, Me.ToolsMenuItem, Me.OptionsMenuItem, Me.MenuSeparatorThree, Me.HelpMenuItem, Me.AboutMenuItem, Me.UpdateMenuItem, Me.WindowMenuItem, Me.MenuSeparatorFour, Me.SearchMenuItem, Me.ToolbarMenuItem2, Me.OptionsMenuItem2, Me.SeparatorTop, Me.SortMenuItem, Me.FilterMenuItem, Me.MenuSeparatorFive, Me.ReportMenuItem, Me.ChartMenuItem})
        Me.ImportMenuItem.Name = "mAction"
        Me.ImportMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.ImportMenuItem.Text = "10415"
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Name = "mDialSP"
        Me.ExitMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ExitMenuItem.Tag = "28"
        Me.ExitMenuItem.Text = "10435"
        '
        'CopyMenuItem
        '
        Me.CopyMenuItem.Name = "mDialSP2"
        Me.CopyMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.CopyMenuItem.Tag = "29"
        Me.CopyMenuItem.Text = "sp2"
        '
        'PasteMenuItem
        '
        Me.PasteMenuItem.Name = "mDialHP"
        Me.PasteMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.PasteMenuItem.Tag = "16"
        Me.PasteMenuItem.Text = "10433"
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "mDialHP2"
        Me.DeleteMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.DeleteMenuItem.Tag = "17"
        Me.DeleteMenuItem.Text = "hp2"
        '
        'SelectAllMenuItem
        '
        Me.SelectAllMenuItem.Name = "mDialMP"
        Me.SelectAllMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.SelectAllMenuItem.Tag = "5"
        Me.SelectAllMenuItem.Text = "10431"
        '
        'ClearMenuItem
        '
        Me.ClearMenuItem.Name = "mDialMP2"
        Me.ClearMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ClearMenuItem.Tag = "43"
        Me.ClearMenuItem.Text = "mp2"
        '
        'UndoMenuItem
        '
        Me.UndoMenuItem.Name = "mDialBP"
        Me.UndoMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.UndoMenuItem.Tag = "4"
        Me.UndoMenuItem.Text = "10429"
        '
        'MenuSeparatorOne
        '
        Me.MenuSeparatorOne.Name = "mDialSep"
        Me.MenuSeparatorOne.Size = New System.Drawing.Size(203, 6)
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.Name = "mFaxS"
        Me.ViewMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ViewMenuItem.Tag = "30"
        Me.ViewMenuItem.Text = "faxs"
        '
        'ZoomMenuItem
        '
        Me.ZoomMenuItem.Name = "mFaxH"
        Me.ZoomMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ZoomMenuItem.Tag = "18"
        Me.ZoomMenuItem.Text = "faxh"
        '
        'MenuSeparatorTwo
        '
        Me.MenuSeparatorTwo.Name = "mFaxSep"
        Me.MenuSeparatorTwo.Size = New System.Drawing.Size(203, 6)
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.Name = "mGSMMsg"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ToolsMenuItem.Text = "10452"
        '
        'OptionsMenuItem
        '
        Me.OptionsMenuItem.Name = "mSMSSelect"
        Me.OptionsMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.OptionsMenuItem.Text = "10461"
        '
        'MenuSeparatorThree
        '
        Me.MenuSeparatorThree.Name = "mSMSSep"
        Me.MenuSeparatorThree.Size = New System.Drawing.Size(203, 6)
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "mMailEmpty"
        Me.HelpMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.HelpMenuItem.Text = "30212"
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsMenuItem})
        Me.AboutMenuItem.Name = "mMailModule"
        Me.AboutMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.AboutMenuItem.Text = "30213"
        '
        'ContentsMenuItem
        '
        Me.ContentsMenuItem.Name = "mMailModuleNew"
        Me.ContentsMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.ContentsMenuItem.Text = "10463"
        '
        'UpdateMenuItem
        '
        Me.UpdateMenuItem.Name = "mMailSelect"
        Me.UpdateMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.UpdateMenuItem.Text = "10439"
        '
        'WindowMenuItem
        '
        Me.WindowMenuItem.Name = "mCopyMail"
        Me.WindowMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.WindowMenuItem.Text = "10475"
        '
        'MenuSeparatorFour
        '
        Me.MenuSeparatorFour.Name = "ToolStripMenuItem5"
        Me.MenuSeparatorFour.Size = New System.Drawing.Size(203, 6)
        '
        'SearchMenuItem
        '
        Me.SearchMenuItem.Name = "mMapHome"
        Me.SearchMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.SearchMenuItem.Text = "mmaphome"
        '
        'ToolbarMenuItem2
        '
        Me.ToolbarMenuItem2.Name = "mMapCompany"
        Me.ToolbarMenuItem2.Size = New System.Drawing.Size(206, 26)
        Me.ToolbarMenuItem2.Text = "mmapecompany"
        '
        'OptionsMenuItem2
        '
        Me.OptionsMenuItem2.Name = "mMapOther"
        Me.OptionsMenuItem2.Size = New System.Drawing.Size(206, 26)
        Me.OptionsMenuItem2.Text = "mmapother"
        '
        'SeparatorTop
        '
        Me.SeparatorTop.Name = "ToolStripMenuItem1"
        Me.SeparatorTop.Size = New System.Drawing.Size(203, 6)
        '
        'SortMenuItem
        '
        Me.SortMenuItem.Name = "mWWWS"
        Me.SortMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.SortMenuItem.Tag = "35"
        Me.SortMenuItem.Text = "10445"
        '
        'FilterMenuItem
        '
        Me.FilterMenuItem.Name = "mWWWPersonal"
        Me.FilterMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.FilterMenuItem.Tag = "10"
        Me.FilterMenuItem.Text = "10443"
        '
        'MenuSeparatorFive
        '
        Me.MenuSeparatorFive.Name = "mQQSep"
        Me.MenuSeparatorFive.Size = New System.Drawing.Size(203, 6)
        '
        'ReportMenuItem
        '
        Me.ReportMenuItem.Name = "mSendQQ"
        Me.ReportMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ReportMenuItem.Text = "11303"
        '
        'ChartMenuItem
        '
        Me.ChartMenuItem.Name = "mSendICQ"
        Me.ChartMenuItem.Size = New System.Drawing.Size(206, 26)
        Me.ChartMenuItem.Text = "11303"
        '
        'MenuSeparatorSix
        '
        Me.MenuSeparatorSix.Name = "mLine"
        Me.MenuSeparatorSix.Size = New System.Drawing.Size(181, 6)
        '
        'ToolbarMenuItem
        '
        Me.ToolbarMenuItem.Name = "mSelAll"
        Me.ToolbarMenuItem.ShortcutKeys = System.Windows.Forms.Keys.A Or System.Windows.Forms.Keys.Control
        Me.ToolbarMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.ToolbarMenuItem.Text = "10110"
        '
        'StatusBarMenuItem
        '
        Me.StatusBarMenuItem.Name = "mSelInv"
        Me.StatusBarMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.StatusBarMenuItem.Text = "10112"
        '
        'MenuSeparatorSeven
        '
        Me.MenuSeparatorSeven.Name = "ToolStripMenuItem7"
        Me.MenuSeparatorSeven.Size = New System.Drawing.Size(181, 6)
        '
        'FileMenu
        '
        Me.FileMenu.Image = My.Resources.Delete
        Me.FileMenu.Name = "mContactDel"
        Me.FileMenu.Size = New System.Drawing.Size(184, 26)
        Me.FileMenu.Text = "20305"
        '
        'MenuSeparatorEight
        '
        Me.MenuSeparatorEight.Name = "mChangeSep"
        Me.MenuSeparatorEight.Size = New System.Drawing.Size(181, 6)
        '
        'PrintMenuItem
        '
        Me.PrintMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreviewMenuItem, Me.PageSetupMenuItem})
        Me.PrintMenuItem.Name = "mChange"
        Me.PrintMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.PrintMenuItem.Text = "21616"
        '
        'PreviewMenuItem
        '
        Me.PreviewMenuItem.Name = "mChangeCategory"
        Me.PreviewMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.PreviewMenuItem.Text = "21231"
        '
        'PageSetupMenuItem
        '
        Me.PageSetupMenuItem.Name = "mChangeAccess"
        Me.PageSetupMenuItem.Size = New System.Drawing.Size(129, 26)
        Me.PageSetupMenuItem.Text = "21262"
        '
        'SearchForm
        '
        Me.AcceptButton = Me.cmdFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(819, 584)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MainToolStrip)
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
        Me.Text = "CyveRo - Find"
        Me.fraStatistic.ResumeLayout(False)
        Me.fraStatistic.PerformLayout()
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        Me.TabStrip.ResumeLayout(False)
        Me.StatTab.ResumeLayout(False)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.GridContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace

Imports WinPIM15

Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProp
#Region "Windows Form 设计器生成的代码"
    '窗体重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdAccess As System.Windows.Forms.Button
    Public WithEvents txtAccess As System.Windows.Forms.TextBox
    Public WithEvents cboColor As System.Windows.Forms.ComboBox
    Public WithEvents cmdPicture As System.Windows.Forms.Button
    Public WithEvents txtPicture As System.Windows.Forms.TextBox
    Public WithEvents txtBZ As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblPicture As System.Windows.Forms.Label
    Public WithEvents lblFZ As System.Windows.Forms.Label
    Public WithEvents lblInclude As System.Windows.Forms.Label
    Public WithEvents lblLocation As System.Windows.Forms.Label
    Public WithEvents chkCompany As System.Windows.Forms.CheckBox
    Public WithEvents cmdApply As System.Windows.Forms.Button
    Public WithEvents _removeCommand_1 As System.Windows.Forms.Button
    Public WithEvents _addCommand_1 As System.Windows.Forms.Button
    Public WithEvents _removeCommand_0 As System.Windows.Forms.Button
    Public WithEvents _addCommand_0 As System.Windows.Forms.Button
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents tsTabStrip As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents lvOrder As WinPIM.SortableListView
    Public WithEvents _lvOrder_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lblRec_0 As System.Windows.Forms.Label
    Public WithEvents addCommand As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents removeCommand As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents desList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents souList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuPicture As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuBrowser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._removeCommand_1 = New System.Windows.Forms.Button
        Me._addCommand_1 = New System.Windows.Forms.Button
        Me._removeCommand_0 = New System.Windows.Forms.Button
        Me._addCommand_0 = New System.Windows.Forms.Button
        Me.cmdAccess = New System.Windows.Forms.Button
        Me.txtAccess = New System.Windows.Forms.TextBox
        Me.cboColor = New System.Windows.Forms.ComboBox
        Me.cmdPicture = New System.Windows.Forms.Button
        Me.txtPicture = New System.Windows.Forms.TextBox
        Me.txtBZ = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPicture = New System.Windows.Forms.Label
        Me.lblFZ = New System.Windows.Forms.Label
        Me.lblInclude = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.chkCompany = New System.Windows.Forms.CheckBox
        Me.cmdApply = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me._Label2_1 = New System.Windows.Forms.Label
        Me._Label2_0 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.tsTabStrip = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.cmdDown = New System.Windows.Forms.Button
        Me.cmdUp = New System.Windows.Forms.Button
        Me.lvOrder = New WinPIM.SortableListView
        Me._lvOrder_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._lblRec_0 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.desList = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.souList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.addCommand = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.removeCommand = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.mnuPicture = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuBrowser = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.tsTabStrip.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.addCommand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.removeCommand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPicture.SuspendLayout()
        Me.SuspendLayout()
        '
        '_removeCommand_1
        '
        Me._removeCommand_1.BackColor = System.Drawing.SystemColors.Control
        Me._removeCommand_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._removeCommand_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.removeCommand.SetIndex(Me._removeCommand_1, CType(1, Short))
        Me._removeCommand_1.Location = New System.Drawing.Point(209, 147)
        Me._removeCommand_1.Name = "_removeCommand_1"
        Me._removeCommand_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._removeCommand_1.Size = New System.Drawing.Size(41, 20)
        Me._removeCommand_1.TabIndex = 16
        Me._removeCommand_1.Text = "<<"
        Me.ToolTip1.SetToolTip(Me._removeCommand_1, "21408")
        Me._removeCommand_1.UseVisualStyleBackColor = False
        '
        '_addCommand_1
        '
        Me._addCommand_1.BackColor = System.Drawing.SystemColors.Control
        Me._addCommand_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._addCommand_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.addCommand.SetIndex(Me._addCommand_1, CType(1, Short))
        Me._addCommand_1.Location = New System.Drawing.Point(209, 52)
        Me._addCommand_1.Name = "_addCommand_1"
        Me._addCommand_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._addCommand_1.Size = New System.Drawing.Size(41, 20)
        Me._addCommand_1.TabIndex = 14
        Me._addCommand_1.Text = ">>"
        Me.ToolTip1.SetToolTip(Me._addCommand_1, "21406")
        Me._addCommand_1.UseVisualStyleBackColor = False
        '
        '_removeCommand_0
        '
        Me._removeCommand_0.BackColor = System.Drawing.SystemColors.Control
        Me._removeCommand_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._removeCommand_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.removeCommand.SetIndex(Me._removeCommand_0, CType(0, Short))
        Me._removeCommand_0.Location = New System.Drawing.Point(209, 128)
        Me._removeCommand_0.Name = "_removeCommand_0"
        Me._removeCommand_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._removeCommand_0.Size = New System.Drawing.Size(41, 20)
        Me._removeCommand_0.TabIndex = 15
        Me._removeCommand_0.Text = "<"
        Me.ToolTip1.SetToolTip(Me._removeCommand_0, "21407")
        Me._removeCommand_0.UseVisualStyleBackColor = False
        '
        '_addCommand_0
        '
        Me._addCommand_0.BackColor = System.Drawing.SystemColors.Control
        Me._addCommand_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._addCommand_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.addCommand.SetIndex(Me._addCommand_0, CType(0, Short))
        Me._addCommand_0.Location = New System.Drawing.Point(209, 33)
        Me._addCommand_0.Name = "_addCommand_0"
        Me._addCommand_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._addCommand_0.Size = New System.Drawing.Size(41, 20)
        Me._addCommand_0.TabIndex = 13
        Me._addCommand_0.Text = ">"
        Me.ToolTip1.SetToolTip(Me._addCommand_0, "21405")
        Me._addCommand_0.UseVisualStyleBackColor = False
        '
        'cmdAccess
        '
        Me.cmdAccess.AutoSize = True
        Me.cmdAccess.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAccess.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAccess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAccess.Location = New System.Drawing.Point(223, 35)
        Me.cmdAccess.Name = "cmdAccess"
        Me.cmdAccess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAccess.Size = New System.Drawing.Size(89, 22)
        Me.cmdAccess.TabIndex = 27
        Me.cmdAccess.Text = "21262"
        Me.cmdAccess.UseVisualStyleBackColor = False
        '
        'txtAccess
        '
        Me.txtAccess.AcceptsReturn = True
        Me.txtAccess.BackColor = System.Drawing.SystemColors.Control
        Me.txtAccess.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAccess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAccess.Location = New System.Drawing.Point(318, 35)
        Me.txtAccess.MaxLength = 0
        Me.txtAccess.Name = "txtAccess"
        Me.txtAccess.ReadOnly = True
        Me.txtAccess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAccess.Size = New System.Drawing.Size(121, 21)
        Me.txtAccess.TabIndex = 28
        '
        'cboColor
        '
        Me.cboColor.BackColor = System.Drawing.SystemColors.Window
        Me.cboColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboColor.Location = New System.Drawing.Point(318, 211)
        Me.cboColor.Name = "cboColor"
        Me.cboColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboColor.Size = New System.Drawing.Size(121, 20)
        Me.cboColor.TabIndex = 6
        '
        'cmdPicture
        '
        Me.cmdPicture.AutoSize = True
        Me.cmdPicture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPicture.Location = New System.Drawing.Point(183, 211)
        Me.cmdPicture.Name = "cmdPicture"
        Me.cmdPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPicture.Size = New System.Drawing.Size(49, 22)
        Me.cmdPicture.TabIndex = 4
        Me.cmdPicture.Text = "21616"
        Me.cmdPicture.UseVisualStyleBackColor = False
        '
        'txtPicture
        '
        Me.txtPicture.AcceptsReturn = True
        Me.txtPicture.BackColor = System.Drawing.SystemColors.Control
        Me.txtPicture.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPicture.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPicture.Location = New System.Drawing.Point(68, 211)
        Me.txtPicture.MaxLength = 0
        Me.txtPicture.Name = "txtPicture"
        Me.txtPicture.ReadOnly = True
        Me.txtPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPicture.Size = New System.Drawing.Size(109, 21)
        Me.txtPicture.TabIndex = 3
        '
        'txtBZ
        '
        Me.txtBZ.AcceptsReturn = True
        Me.txtBZ.BackColor = System.Drawing.SystemColors.Window
        Me.txtBZ.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBZ.Location = New System.Drawing.Point(68, 75)
        Me.txtBZ.MaxLength = 0
        Me.txtBZ.Multiline = True
        Me.txtBZ.Name = "txtBZ"
        Me.txtBZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBZ.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBZ.Size = New System.Drawing.Size(371, 121)
        Me.txtBZ.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(277, 211)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "21628"
        '
        'lblPicture
        '
        Me.lblPicture.AutoSize = True
        Me.lblPicture.BackColor = System.Drawing.Color.Transparent
        Me.lblPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPicture.Location = New System.Drawing.Point(14, 211)
        Me.lblPicture.Name = "lblPicture"
        Me.lblPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPicture.Size = New System.Drawing.Size(35, 12)
        Me.lblPicture.TabIndex = 2
        Me.lblPicture.Text = "21409"
        '
        'lblFZ
        '
        Me.lblFZ.AutoSize = True
        Me.lblFZ.BackColor = System.Drawing.Color.Transparent
        Me.lblFZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFZ.Location = New System.Drawing.Point(14, 75)
        Me.lblFZ.Name = "lblFZ"
        Me.lblFZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFZ.Size = New System.Drawing.Size(35, 12)
        Me.lblFZ.TabIndex = 0
        Me.lblFZ.Text = "21402"
        '
        'lblInclude
        '
        Me.lblInclude.AutoSize = True
        Me.lblInclude.BackColor = System.Drawing.Color.Transparent
        Me.lblInclude.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInclude.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInclude.Location = New System.Drawing.Point(14, 35)
        Me.lblInclude.Name = "lblInclude"
        Me.lblInclude.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInclude.Size = New System.Drawing.Size(11, 12)
        Me.lblInclude.TabIndex = 26
        Me.lblInclude.Text = "#"
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.BackColor = System.Drawing.Color.Transparent
        Me.lblLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocation.Location = New System.Drawing.Point(14, 11)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocation.Size = New System.Drawing.Size(11, 12)
        Me.lblLocation.TabIndex = 25
        Me.lblLocation.Text = "#"
        '
        'chkCompany
        '
        Me.chkCompany.AutoSize = True
        Me.chkCompany.BackColor = System.Drawing.Color.Transparent
        Me.chkCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCompany.Location = New System.Drawing.Point(13, 181)
        Me.chkCompany.Name = "chkCompany"
        Me.chkCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCompany.Size = New System.Drawing.Size(54, 16)
        Me.chkCompany.TabIndex = 19
        Me.chkCompany.Text = "21411"
        Me.chkCompany.UseVisualStyleBackColor = False
        '
        'cmdApply
        '
        Me.cmdApply.AutoSize = True
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(13, 229)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApply.Size = New System.Drawing.Size(433, 22)
        Me.cmdApply.TabIndex = 21
        Me.cmdApply.Text = "21410"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(13, 205)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(35, 12)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "21404"
        '
        '_Label2_1
        '
        Me._Label2_1.AutoSize = True
        Me._Label2_1.BackColor = System.Drawing.Color.Transparent
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Location = New System.Drawing.Point(261, 13)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(35, 12)
        Me._Label2_1.TabIndex = 17
        Me._Label2_1.Text = "21608"
        '
        '_Label2_0
        '
        Me._Label2_0.AutoSize = True
        Me._Label2_0.BackColor = System.Drawing.Color.Transparent
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_0.Location = New System.Drawing.Point(13, 13)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(35, 12)
        Me._Label2_0.TabIndex = 11
        Me._Label2_0.Text = "21607"
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(400, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 22)
        Me.cmdCancel.TabIndex = 23
        Me.cmdCancel.Text = "20001"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(304, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 22)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "20000"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'tsTabStrip
        '
        Me.tsTabStrip.Controls.Add(Me.TabPage1)
        Me.tsTabStrip.Controls.Add(Me.TabPage2)
        Me.tsTabStrip.Controls.Add(Me.TabPage3)
        Me.tsTabStrip.Location = New System.Drawing.Point(8, 8)
        Me.tsTabStrip.Name = "tsTabStrip"
        Me.tsTabStrip.SelectedIndex = 0
        Me.tsTabStrip.Size = New System.Drawing.Size(473, 289)
        Me.tsTabStrip.TabIndex = 24
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cmdAccess)
        Me.TabPage1.Controls.Add(Me.txtAccess)
        Me.TabPage1.Controls.Add(Me.lblLocation)
        Me.TabPage1.Controls.Add(Me.cboColor)
        Me.TabPage1.Controls.Add(Me.lblInclude)
        Me.TabPage1.Controls.Add(Me.cmdPicture)
        Me.TabPage1.Controls.Add(Me.lblFZ)
        Me.TabPage1.Controls.Add(Me.txtPicture)
        Me.TabPage1.Controls.Add(Me.lblPicture)
        Me.TabPage1.Controls.Add(Me.txtBZ)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(465, 263)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "21400"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdDown)
        Me.TabPage2.Controls.Add(Me.cmdUp)
        Me.TabPage2.Controls.Add(Me.lvOrder)
        Me.TabPage2.Controls.Add(Me._lblRec_0)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(465, 263)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "21401"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmdDown
        '
        Me.cmdDown.AutoSize = True
        Me.cmdDown.Location = New System.Drawing.Point(361, 43)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(90, 22)
        Me.cmdDown.TabIndex = 10
        Me.cmdDown.Text = "30802"
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'cmdUp
        '
        Me.cmdUp.AutoSize = True
        Me.cmdUp.Location = New System.Drawing.Point(361, 15)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(90, 22)
        Me.cmdUp.TabIndex = 9
        Me.cmdUp.Text = "30801"
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'lvOrder
        '
        Me.lvOrder.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvOrder.BackColor = System.Drawing.SystemColors.Window
        Me.lvOrder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvOrder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvOrder_ColumnHeader_1})
        Me.lvOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvOrder.FullRowSelect = True
        Me.lvOrder.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvOrder.Location = New System.Drawing.Point(108, 15)
        Me.lvOrder.MultiSelect = False
        Me.lvOrder.Name = "lvOrder"
        Me.lvOrder.OwnerDraw = True
        Me.lvOrder.Size = New System.Drawing.Size(233, 222)
        Me.lvOrder.TabIndex = 8
        Me.lvOrder.UseCompatibleStateImageBehavior = False
        Me.lvOrder.View = System.Windows.Forms.View.Details
        '
        '_lvOrder_ColumnHeader_1
        '
        Me._lvOrder_ColumnHeader_1.Width = 170
        '
        '_lblRec_0
        '
        Me._lblRec_0.AutoSize = True
        Me._lblRec_0.BackColor = System.Drawing.Color.Transparent
        Me._lblRec_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRec_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblRec_0.Location = New System.Drawing.Point(14, 15)
        Me._lblRec_0.Name = "_lblRec_0"
        Me._lblRec_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRec_0.Size = New System.Drawing.Size(35, 12)
        Me._lblRec_0.TabIndex = 7
        Me._lblRec_0.Text = "21412"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.desList)
        Me.TabPage3.Controls.Add(Me.souList)
        Me.TabPage3.Controls.Add(Me.chkCompany)
        Me.TabPage3.Controls.Add(Me.cmdApply)
        Me.TabPage3.Controls.Add(Me._Label2_0)
        Me.TabPage3.Controls.Add(Me._removeCommand_1)
        Me.TabPage3.Controls.Add(Me._Label2_1)
        Me.TabPage3.Controls.Add(Me._addCommand_1)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me._removeCommand_0)
        Me.TabPage3.Controls.Add(Me._addCommand_0)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(465, 263)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "21601"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'desList
        '
        Me.desList.CheckBoxes = True
        Me.desList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.desList.FullRowSelect = True
        Me.desList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.desList.HideSelection = False
        Me.desList.Location = New System.Drawing.Point(256, 33)
        Me.desList.MultiSelect = False
        Me.desList.Name = "desList"
        Me.desList.Size = New System.Drawing.Size(190, 134)
        Me.desList.TabIndex = 23
        Me.desList.UseCompatibleStateImageBehavior = False
        Me.desList.View = System.Windows.Forms.View.Details
        '
        'souList
        '
        Me.souList.CheckBoxes = True
        Me.souList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.souList.FullRowSelect = True
        Me.souList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.souList.HideSelection = False
        Me.souList.Location = New System.Drawing.Point(13, 33)
        Me.souList.MultiSelect = False
        Me.souList.Name = "souList"
        Me.souList.Size = New System.Drawing.Size(190, 134)
        Me.souList.TabIndex = 22
        Me.souList.UseCompatibleStateImageBehavior = False
        Me.souList.View = System.Windows.Forms.View.Details
        '
        'mnuPicture
        '
        Me.mnuPicture.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBrowser, Me.mnuDelete})
        Me.mnuPicture.Name = "mnuPicture"
        Me.mnuPicture.Size = New System.Drawing.Size(153, 70)
        '
        'mnuBrowser
        '
        Me.mnuBrowser.Name = "mnuBrowser"
        Me.mnuBrowser.Size = New System.Drawing.Size(152, 22)
        Me.mnuBrowser.Text = "21300"
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(152, 22)
        Me.mnuDelete.Text = "30349"
        '
        'frmProp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(496, 347)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.tsTabStrip)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.tsTabStrip.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.addCommand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.removeCommand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPicture.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace

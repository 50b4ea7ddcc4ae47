Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents cmdEMail As System.Windows.Forms.Button
    Public WithEvents txtEMail As System.Windows.Forms.TextBox
    Public WithEvents hlblUpgrade As System.Windows.Forms.LinkLabel
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents txtVerify As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblAccess As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents fraAccess As System.Windows.Forms.Panel
    Public WithEvents cboLevel As System.Windows.Forms.ComboBox
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lblEMail As System.Windows.Forms.Label
    Public WithEvents lblLevel As System.Windows.Forms.Label
    Public WithEvents lblInfo As System.Windows.Forms.Label
    Public WithEvents lblNew As System.Windows.Forms.Label
    Public WithEvents _fraPage_1 As System.Windows.Forms.Panel
    Public WithEvents cmdRemove As System.Windows.Forms.Button
    Public WithEvents tvGroup As CountedTreeView
    Public WithEvents optGroup As System.Windows.Forms.RadioButton
    Public WithEvents _lvUser_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lvUser_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvUser As SortableListView
    Public WithEvents optChange As System.Windows.Forms.RadioButton
    Public WithEvents optNew As System.Windows.Forms.RadioButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _fraPage_0 As System.Windows.Forms.Panel
    Public WithEvents cmdNext As System.Windows.Forms.Button
    Public WithEvents cmdBack As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents Frame2 As System.Windows.Forms.Panel
    Public WithEvents fraPage As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUser))
        Me._fraPage_1 = New System.Windows.Forms.Panel
        Me.cmdEMail = New System.Windows.Forms.Button
        Me.txtEMail = New System.Windows.Forms.TextBox
        Me.fraAccess = New System.Windows.Forms.Panel
        Me.lstAccess = New System.Windows.Forms.ListView
        Me.ColumnHeader_0 = New System.Windows.Forms.ColumnHeader
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtVerify = New System.Windows.Forms.TextBox
        Me.hlblUpgrade = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblAccess = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboLevel = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblEMail = New System.Windows.Forms.Label
        Me.lblLevel = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblNew = New System.Windows.Forms.Label
        Me._fraPage_0 = New System.Windows.Forms.Panel
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.tvGroup = New CountedTreeView
        Me.optGroup = New System.Windows.Forms.RadioButton
        Me.lvUser = New SortableListView
        Me._lvUser_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._lvUser_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me.optChange = New System.Windows.Forms.RadioButton
        Me.optNew = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.fraPage = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me._fraPage_1.SuspendLayout()
        Me.fraAccess.SuspendLayout()
        Me._fraPage_0.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_fraPage_1
        '
        Me._fraPage_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraPage_1.Controls.Add(Me.cmdEMail)
        Me._fraPage_1.Controls.Add(Me.txtEMail)
        Me._fraPage_1.Controls.Add(Me.fraAccess)
        Me._fraPage_1.Controls.Add(Me.cboLevel)
        Me._fraPage_1.Controls.Add(Me.txtName)
        Me._fraPage_1.Controls.Add(Me.lblEMail)
        Me._fraPage_1.Controls.Add(Me.lblLevel)
        Me._fraPage_1.Controls.Add(Me.lblInfo)
        Me._fraPage_1.Controls.Add(Me.lblNew)
        Me._fraPage_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraPage_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPage.SetIndex(Me._fraPage_1, CType(1, Short))
        Me._fraPage_1.Location = New System.Drawing.Point(0, 80)
        Me._fraPage_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._fraPage_1.Name = "_fraPage_1"
        Me._fraPage_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraPage_1.Size = New System.Drawing.Size(567, 391)
        Me._fraPage_1.TabIndex = 26
        Me._fraPage_1.Visible = False
        '
        'cmdEMail
        '
        Me.cmdEMail.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEMail.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEMail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEMail.Location = New System.Drawing.Point(533, 345)
        Me.cmdEMail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdEMail.Name = "cmdEMail"
        Me.cmdEMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEMail.Size = New System.Drawing.Size(27, 25)
        Me.cmdEMail.TabIndex = 14
        Me.cmdEMail.Text = "?"
        Me.cmdEMail.UseVisualStyleBackColor = False
        '
        'txtEMail
        '
        Me.txtEMail.AcceptsReturn = True
        Me.txtEMail.BackColor = System.Drawing.SystemColors.Window
        Me.txtEMail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEMail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEMail.Location = New System.Drawing.Point(256, 345)
        Me.txtEMail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtEMail.MaxLength = 0
        Me.txtEMail.Name = "txtEMail"
        Me.txtEMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEMail.Size = New System.Drawing.Size(267, 25)
        Me.txtEMail.TabIndex = 13
        '
        'fraAccess
        '
        Me.fraAccess.BackColor = System.Drawing.SystemColors.Control
        Me.fraAccess.Controls.Add(Me.lstAccess)
        Me.fraAccess.Controls.Add(Me.txtPassword)
        Me.fraAccess.Controls.Add(Me.txtVerify)
        Me.fraAccess.Controls.Add(Me.hlblUpgrade)
        Me.fraAccess.Controls.Add(Me.Label2)
        Me.fraAccess.Controls.Add(Me.lblAccess)
        Me.fraAccess.Controls.Add(Me.Label4)
        Me.fraAccess.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraAccess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAccess.Location = New System.Drawing.Point(53, 90)
        Me.fraAccess.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.fraAccess.Name = "fraAccess"
        Me.fraAccess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAccess.Size = New System.Drawing.Size(503, 211)
        Me.fraAccess.TabIndex = 9
        Me.fraAccess.Text = "Frame1"
        '
        'lstAccess
        '
        Me.lstAccess.CheckBoxes = True
        Me.lstAccess.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_0})
        Me.lstAccess.FullRowSelect = True
        Me.lstAccess.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAccess.Location = New System.Drawing.Point(203, 71)
        Me.lstAccess.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lstAccess.MultiSelect = False
        Me.lstAccess.Name = "lstAccess"
        Me.lstAccess.Size = New System.Drawing.Size(267, 135)
        Me.lstAccess.TabIndex = 30
        Me.lstAccess.UseCompatibleStateImageBehavior = False
        Me.lstAccess.View = System.Windows.Forms.View.Details
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(203, 0)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(267, 25)
        Me.txtPassword.TabIndex = 4
        '
        'txtVerify
        '
        Me.txtVerify.AcceptsReturn = True
        Me.txtVerify.BackColor = System.Drawing.SystemColors.Window
        Me.txtVerify.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVerify.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVerify.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtVerify.Location = New System.Drawing.Point(203, 30)
        Me.txtVerify.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtVerify.MaxLength = 0
        Me.txtVerify.Name = "txtVerify"
        Me.txtVerify.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtVerify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVerify.Size = New System.Drawing.Size(267, 25)
        Me.txtVerify.TabIndex = 6
        '
        'hlblUpgrade
        '
        Me.hlblUpgrade.Location = New System.Drawing.Point(23, 145)
        Me.hlblUpgrade.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.hlblUpgrade.Name = "hlblUpgrade"
        Me.hlblUpgrade.Size = New System.Drawing.Size(40, 16)
        Me.hlblUpgrade.TabIndex = 29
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
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "21104"
        '
        'lblAccess
        '
        Me.lblAccess.AutoSize = True
        Me.lblAccess.BackColor = System.Drawing.SystemColors.Control
        Me.lblAccess.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAccess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAccess.Location = New System.Drawing.Point(0, 70)
        Me.lblAccess.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAccess.Name = "lblAccess"
        Me.lblAccess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAccess.Size = New System.Drawing.Size(47, 15)
        Me.lblAccess.TabIndex = 7
        Me.lblAccess.Text = "21115"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(0, 30)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "21105"
        '
        'cboLevel
        '
        Me.cboLevel.BackColor = System.Drawing.SystemColors.Window
        Me.cboLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLevel.Location = New System.Drawing.Point(256, 309)
        Me.cboLevel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboLevel.Name = "cboLevel"
        Me.cboLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLevel.Size = New System.Drawing.Size(91, 23)
        Me.cboLevel.TabIndex = 11
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Location = New System.Drawing.Point(256, 50)
        Me.txtName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtName.MaxLength = 0
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(267, 25)
        Me.txtName.TabIndex = 2
        '
        'lblEMail
        '
        Me.lblEMail.AutoSize = True
        Me.lblEMail.BackColor = System.Drawing.SystemColors.Control
        Me.lblEMail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEMail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEMail.Location = New System.Drawing.Point(53, 345)
        Me.lblEMail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEMail.Name = "lblEMail"
        Me.lblEMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEMail.Size = New System.Drawing.Size(47, 15)
        Me.lblEMail.TabIndex = 12
        Me.lblEMail.Text = "21137"
        '
        'lblLevel
        '
        Me.lblLevel.AutoSize = True
        Me.lblLevel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLevel.Location = New System.Drawing.Point(53, 309)
        Me.lblLevel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLevel.Size = New System.Drawing.Size(47, 15)
        Me.lblLevel.TabIndex = 10
        Me.lblLevel.Text = "21126"
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInfo.Location = New System.Drawing.Point(32, 10)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfo.Size = New System.Drawing.Size(71, 15)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Account:"
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.BackColor = System.Drawing.SystemColors.Control
        Me.lblNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNew.Location = New System.Drawing.Point(53, 50)
        Me.lblNew.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNew.Size = New System.Drawing.Size(47, 15)
        Me.lblNew.TabIndex = 1
        Me.lblNew.Text = "21114"
        '
        '_fraPage_0
        '
        Me._fraPage_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraPage_0.Controls.Add(Me.cmdRemove)
        Me._fraPage_0.Controls.Add(Me.tvGroup)
        Me._fraPage_0.Controls.Add(Me.optGroup)
        Me._fraPage_0.Controls.Add(Me.lvUser)
        Me._fraPage_0.Controls.Add(Me.optChange)
        Me._fraPage_0.Controls.Add(Me.optNew)
        Me._fraPage_0.Controls.Add(Me.Label1)
        Me._fraPage_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._fraPage_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPage.SetIndex(Me._fraPage_0, CType(0, Short))
        Me._fraPage_0.Location = New System.Drawing.Point(0, 80)
        Me._fraPage_0.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._fraPage_0.Name = "_fraPage_0"
        Me._fraPage_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraPage_0.Size = New System.Drawing.Size(567, 371)
        Me._fraPage_0.TabIndex = 23
        '
        'cmdRemove
        '
        Me.cmdRemove.AutoSize = True
        Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.Location = New System.Drawing.Point(448, 250)
        Me.cmdRemove.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(108, 31)
        Me.cmdRemove.TabIndex = 22
        Me.cmdRemove.Text = "30384"
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'tvGroup
        '
        Me.tvGroup.AllowDrop = True
        Me.tvGroup.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.tvGroup.FullRowSelect = True
        Me.tvGroup.HideSelection = False
        Me.tvGroup.HotTracking = True
        Me.tvGroup.Location = New System.Drawing.Point(21, 10)
        Me.tvGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tvGroup.Name = "tvGroup"
        Me.tvGroup.ShowLines = False
        Me.tvGroup.ShowRootLines = False
        Me.tvGroup.Size = New System.Drawing.Size(181, 220)
        Me.tvGroup.TabIndex = 20
        '
        'optGroup
        '
        Me.optGroup.AutoSize = True
        Me.optGroup.BackColor = System.Drawing.SystemColors.Control
        Me.optGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.optGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optGroup.Location = New System.Drawing.Point(32, 340)
        Me.optGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optGroup.Name = "optGroup"
        Me.optGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optGroup.Size = New System.Drawing.Size(68, 19)
        Me.optGroup.TabIndex = 16
        Me.optGroup.TabStop = True
        Me.optGroup.Text = "21129"
        Me.optGroup.UseVisualStyleBackColor = False
        '
        'lvUser
        '
        Me.lvUser.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvUser.BackColor = System.Drawing.SystemColors.Window
        Me.lvUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvUser_ColumnHeader_1, Me._lvUser_ColumnHeader_2})
        Me.lvUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvUser.FullRowSelect = True
        Me.lvUser.HideSelection = False
        Me.lvUser.LabelWrap = False
        Me.lvUser.Location = New System.Drawing.Point(213, 10)
        Me.lvUser.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lvUser.Name = "lvUser"
        Me.lvUser.OwnerDraw = True
        Me.lvUser.Size = New System.Drawing.Size(341, 220)
        Me.lvUser.TabIndex = 21
        Me.lvUser.UseCompatibleStateImageBehavior = False
        Me.lvUser.View = System.Windows.Forms.View.Details
        '
        '_lvUser_ColumnHeader_1
        '
        Me._lvUser_ColumnHeader_1.Text = "21602"
        Me._lvUser_ColumnHeader_1.Width = 188
        '
        '_lvUser_ColumnHeader_2
        '
        Me._lvUser_ColumnHeader_2.Text = "21128"
        Me._lvUser_ColumnHeader_2.Width = 62
        '
        'optChange
        '
        Me.optChange.AutoSize = True
        Me.optChange.BackColor = System.Drawing.SystemColors.Control
        Me.optChange.Checked = True
        Me.optChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.optChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optChange.Location = New System.Drawing.Point(32, 290)
        Me.optChange.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optChange.Name = "optChange"
        Me.optChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optChange.Size = New System.Drawing.Size(68, 19)
        Me.optChange.TabIndex = 14
        Me.optChange.TabStop = True
        Me.optChange.Text = "21112"
        Me.optChange.UseVisualStyleBackColor = False
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.BackColor = System.Drawing.SystemColors.Control
        Me.optNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNew.Location = New System.Drawing.Point(32, 315)
        Me.optNew.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optNew.Name = "optNew"
        Me.optNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNew.Size = New System.Drawing.Size(68, 19)
        Me.optNew.TabIndex = 15
        Me.optNew.TabStop = True
        Me.optNew.Text = "21113"
        Me.optNew.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(21, 250)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(47, 15)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "21132"
        '
        'cmdNext
        '
        Me.cmdNext.AutoSize = True
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(299, 494)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(133, 28)
        Me.cmdNext.TabIndex = 18
        Me.cmdNext.Text = "21320"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'cmdBack
        '
        Me.cmdBack.AutoSize = True
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.Enabled = False
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(155, 494)
        Me.cmdBack.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(133, 28)
        Me.cmdBack.TabIndex = 17
        Me.cmdBack.Text = "21321"
        Me.cmdBack.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(448, 494)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(112, 28)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "20002"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Window
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.Controls.Add(Me.Image1)
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(0, 0)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(577, 71)
        Me.Frame2.TabIndex = 24
        Me.Frame2.Text = "Frame1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(21, 20)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(47, 15)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "21111"
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(512, 10)
        Me.Image1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(43, 40)
        Me.Image1.TabIndex = 26
        Me.Image1.TabStop = False
        '
        'frmUser
        '
        Me.AcceptButton = Me.cmdNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(572, 536)
        Me.Controls.Add(Me._fraPage_0)
        Me.Controls.Add(Me._fraPage_1)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Frame2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUser"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "21111"
        Me._fraPage_1.ResumeLayout(False)
        Me._fraPage_1.PerformLayout()
        Me.fraAccess.ResumeLayout(False)
        Me.fraAccess.PerformLayout()
        Me._fraPage_0.ResumeLayout(False)
        Me._fraPage_0.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAccess As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader_0 As System.Windows.Forms.ColumnHeader
End Class
End Namespace

Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRule
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		AddHandler cmdCancel.Click, AddressOf cmdCancel_Click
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
	Public WithEvents txtName As System.Windows.Forms.TextBox
	Public WithEvents _lvAction_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvAction_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvAction_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
	Public WithEvents lvAction As System.Windows.Forms.ListView
	Public WithEvents _lvCondition_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvCondition_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvCondition_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
	Public WithEvents lvCondition As System.Windows.Forms.ListView
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents _lvRule_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents lvRule As SortableListView
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblAction As System.Windows.Forms.Label
	Public WithEvents lblContidion As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lvAction = New System.Windows.Forms.ListView()
        Me._lvAction_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvAction_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvAction_ColumnHeader_3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvCondition = New System.Windows.Forms.ListView()
        Me._lvCondition_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvCondition_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvCondition_ColumnHeader_3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lvRule = New SortableListView()
        Me._lvRule_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.lblContidion = New System.Windows.Forms.Label()
        Me.mMailFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mDraft = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDeleted = New System.Windows.Forms.ToolStripMenuItem()
        Me.mSpam = New System.Windows.Forms.ToolStripMenuItem()
        Me.mMailFolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Location = New System.Drawing.Point(17, 224)
        Me.txtName.Margin = New System.Windows.Forms.Padding(4)
        Me.txtName.MaxLength = 0
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(661, 25)
        Me.txtName.TabIndex = 6
        '
        'lvAction
        '
        Me.lvAction.BackColor = System.Drawing.SystemColors.Window
        Me.lvAction.CheckBoxes = True
        Me.lvAction.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvAction_ColumnHeader_1, Me._lvAction_ColumnHeader_2, Me._lvAction_ColumnHeader_3})
        Me.lvAction.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvAction.FullRowSelect = True
        Me.lvAction.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvAction.Location = New System.Drawing.Point(16, 508)
        Me.lvAction.Margin = New System.Windows.Forms.Padding(4)
        Me.lvAction.MultiSelect = False
        Me.lvAction.Name = "lvAction"
        Me.lvAction.Size = New System.Drawing.Size(661, 90)
        Me.lvAction.TabIndex = 10
        Me.lvAction.UseCompatibleStateImageBehavior = False
        Me.lvAction.View = System.Windows.Forms.View.Details
        '
        '_lvAction_ColumnHeader_1
        '
        Me._lvAction_ColumnHeader_1.Width = 416
        '
        '_lvAction_ColumnHeader_2
        '
        Me._lvAction_ColumnHeader_2.Width = 59
        '
        '_lvAction_ColumnHeader_3
        '
        Me._lvAction_ColumnHeader_3.Width = 0
        '
        'lvCondition
        '
        Me.lvCondition.BackColor = System.Drawing.SystemColors.Window
        Me.lvCondition.CheckBoxes = True
        Me.lvCondition.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvCondition_ColumnHeader_1, Me._lvCondition_ColumnHeader_2, Me._lvCondition_ColumnHeader_3})
        Me.lvCondition.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvCondition.FullRowSelect = True
        Me.lvCondition.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvCondition.Location = New System.Drawing.Point(17, 290)
        Me.lvCondition.Margin = New System.Windows.Forms.Padding(4)
        Me.lvCondition.MultiSelect = False
        Me.lvCondition.Name = "lvCondition"
        Me.lvCondition.Size = New System.Drawing.Size(661, 176)
        Me.lvCondition.TabIndex = 8
        Me.lvCondition.UseCompatibleStateImageBehavior = False
        Me.lvCondition.View = System.Windows.Forms.View.Details
        '
        '_lvCondition_ColumnHeader_1
        '
        Me._lvCondition_ColumnHeader_1.Width = 416
        '
        '_lvCondition_ColumnHeader_2
        '
        Me._lvCondition_ColumnHeader_2.Width = 59
        '
        '_lvCondition_ColumnHeader_3
        '
        Me._lvCondition_ColumnHeader_3.Width = 0
        '
        'cmdRemove
        '
        Me.cmdRemove.AutoSize = True
        Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.Location = New System.Drawing.Point(561, 49)
        Me.cmdRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(119, 28)
        Me.cmdRemove.TabIndex = 2
        Me.cmdRemove.Text = "30384"
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'cmdNew
        '
        Me.cmdNew.AutoSize = True
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(561, 14)
        Me.cmdNew.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(119, 28)
        Me.cmdNew.TabIndex = 1
        Me.cmdNew.Text = "22208"
        Me.cmdNew.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.AutoSize = True
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Enabled = False
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(561, 111)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(119, 28)
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "10218"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(561, 146)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(119, 28)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "10224"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lvRule
        '
        Me.lvRule.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvRule.BackColor = System.Drawing.SystemColors.Window
        Me.lvRule.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvRule_ColumnHeader_1})
        Me.lvRule.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvRule.FullRowSelect = True
        Me.lvRule.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvRule.HideSelection = False
        Me.lvRule.Location = New System.Drawing.Point(17, 14)
        Me.lvRule.Margin = New System.Windows.Forms.Padding(4)
        Me.lvRule.MultiSelect = False
        Me.lvRule.Name = "lvRule"
        Me.lvRule.OwnerDraw = True
        Me.lvRule.Size = New System.Drawing.Size(523, 159)
        Me.lvRule.TabIndex = 0
        Me.lvRule.UseCompatibleStateImageBehavior = False
        Me.lvRule.View = System.Windows.Forms.View.Details
        '
        '_lvRule_ColumnHeader_1
        '
        Me._lvRule_ColumnHeader_1.Width = 365
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(17, 200)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(47, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "20802"
        '
        'lblAction
        '
        Me.lblAction.AutoSize = True
        Me.lblAction.BackColor = System.Drawing.SystemColors.Control
        Me.lblAction.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAction.Location = New System.Drawing.Point(17, 482)
        Me.lblAction.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAction.Size = New System.Drawing.Size(47, 15)
        Me.lblAction.TabIndex = 9
        Me.lblAction.Text = "33208"
        '
        'lblContidion
        '
        Me.lblContidion.AutoSize = True
        Me.lblContidion.BackColor = System.Drawing.SystemColors.Control
        Me.lblContidion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContidion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContidion.Location = New System.Drawing.Point(17, 264)
        Me.lblContidion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblContidion.Name = "lblContidion"
        Me.lblContidion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContidion.Size = New System.Drawing.Size(47, 15)
        Me.lblContidion.TabIndex = 7
        Me.lblContidion.Text = "33207"
        '
        'mMailFolder
        '
        Me.mMailFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mDraft, Me.mDeleted, Me.mSpam})
        Me.mMailFolder.Name = "mMailFolder"
        Me.mMailFolder.Size = New System.Drawing.Size(124, 76)
        '
        'mDraft
        '
        Me.mDraft.Name = "mDraft"
        Me.mDraft.Size = New System.Drawing.Size(123, 24)
        Me.mDraft.Text = "32062"
        '
        'mDeleted
        '
        Me.mDeleted.Name = "mDeleted"
        Me.mDeleted.Size = New System.Drawing.Size(123, 24)
        Me.mDeleted.Text = "32006"
        '
        'mSpam
        '
        Me.mSpam.Name = "mSpam"
        Me.mSpam.Size = New System.Drawing.Size(123, 24)
        Me.mSpam.Text = "32092"
        '
        'frmRule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(699, 614)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lvCondition)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lvAction)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lvRule)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblContidion)
        Me.Controls.Add(Me.lblAction)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRule"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "33200"
        Me.mMailFolder.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mMailFolder As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mDraft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDeleted As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mSpam As System.Windows.Forms.ToolStripMenuItem
#End Region 
End Class
End Namespace

Namespace CyveRo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FolderSyncForm
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Friend WithEvents ItemList As System.Windows.Forms.ListView
	Friend WithEvents FileColumn As System.Windows.Forms.ColumnHeader
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents _Frame1_1 As System.Windows.Forms.GroupBox
	Public WithEvents txtPass As System.Windows.Forms.TextBox
	Public WithEvents cboPath As System.Windows.Forms.ComboBox
	Public WithEvents _Label2_1 As System.Windows.Forms.Label
	Public WithEvents cboUser As System.Windows.Forms.ComboBox
	Public WithEvents _lblPass_1 As System.Windows.Forms.Label
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents _lblUser_1 As System.Windows.Forms.Label
	Public WithEvents cmdStart As System.Windows.Forms.Button
	Friend WithEvents SyncTypeCombo As System.Windows.Forms.ComboBox
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.ItemList = New System.Windows.Forms.ListView()
		Me.FileColumn = New System.Windows.Forms.ColumnHeader()
		Me.Label3 = New System.Windows.Forms.Label()
		Me._Frame1_1 = New System.Windows.Forms.GroupBox()
		Me.txtPass = New System.Windows.Forms.TextBox()
		Me.cboPath = New System.Windows.Forms.ComboBox()
		Me._Label2_1 = New System.Windows.Forms.Label()
		Me.cboUser = New System.Windows.Forms.ComboBox()
		Me._lblPass_1 = New System.Windows.Forms.Label()
		Me.cmdBrowse = New System.Windows.Forms.Button()
		Me._lblUser_1 = New System.Windows.Forms.Label()
		Me.cmdStart = New System.Windows.Forms.Button()
		Me.SyncTypeCombo = New System.Windows.Forms.ComboBox()
		Me.cmdHelp = New System.Windows.Forms.Button()
		Me.Frame3.SuspendLayout()
		Me._Frame1_1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.ItemList)
		Me.Frame3.Controls.Add(Me.Label3)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(20, 193)
		Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(407, 218)
		Me.Frame3.TabIndex = 26
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "21600"
		'
		'lstItem
		'
		Me.ItemList.CheckBoxes = True
		Me.ItemList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileColumn})
		Me.ItemList.FullRowSelect = True
		Me.ItemList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.ItemList.Location = New System.Drawing.Point(135, 21)
		Me.ItemList.Margin = New System.Windows.Forms.Padding(4)
		Me.ItemList.MultiSelect = False
		Me.ItemList.Name = "lstItem"
		Me.ItemList.Size = New System.Drawing.Size(253, 144)
		Me.ItemList.TabIndex = 31
		Me.ItemList.UseCompatibleStateImageBehavior = False
		Me.ItemList.View = System.Windows.Forms.View.Details
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(21, 19)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(47, 15)
		Me.Label3.TabIndex = 14
		Me.Label3.Text = "10248"
		'
		'_Frame1_1
		'
		Me._Frame1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Frame1_1.Controls.Add(Me.txtPass)
		Me._Frame1_1.Controls.Add(Me.cboPath)
		Me._Frame1_1.Controls.Add(Me._Label2_1)
		Me._Frame1_1.Controls.Add(Me.cboUser)
		Me._Frame1_1.Controls.Add(Me._lblPass_1)
		Me._Frame1_1.Controls.Add(Me.cmdBrowse)
		Me._Frame1_1.Controls.Add(Me._lblUser_1)
		Me._Frame1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Frame1_1.Location = New System.Drawing.Point(20, 28)
		Me._Frame1_1.Margin = New System.Windows.Forms.Padding(4)
		Me._Frame1_1.Name = "_Frame1_1"
		Me._Frame1_1.Padding = New System.Windows.Forms.Padding(0)
		Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Frame1_1.Size = New System.Drawing.Size(407, 144)
		Me._Frame1_1.TabIndex = 27
		Me._Frame1_1.TabStop = False
		Me._Frame1_1.Text = "20702"
		'
		'txtPass
		'
		Me.txtPass.AcceptsReturn = True
		Me.txtPass.BackColor = System.Drawing.SystemColors.Window
		Me.txtPass.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPass.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPass.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtPass.Location = New System.Drawing.Point(137, 99)
		Me.txtPass.Margin = New System.Windows.Forms.Padding(4)
		Me.txtPass.MaxLength = 0
		Me.txtPass.Name = "txtPass"
		Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPass.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPass.Size = New System.Drawing.Size(251, 25)
		Me.txtPass.TabIndex = 13
		'
		'cboPath
		'
		Me.cboPath.BackColor = System.Drawing.SystemColors.Window
		Me.cboPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboPath.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboPath.Location = New System.Drawing.Point(137, 29)
		Me.cboPath.Margin = New System.Windows.Forms.Padding(4)
		Me.cboPath.Name = "cboPath"
		Me.cboPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboPath.Size = New System.Drawing.Size(205, 23)
		Me.cboPath.TabIndex = 8
		'
		'_Label2_1
		'
		Me._Label2_1.AutoSize = True
		Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label2_1.Location = New System.Drawing.Point(20, 29)
		Me._Label2_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._Label2_1.Name = "_Label2_1"
		Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label2_1.Size = New System.Drawing.Size(47, 15)
		Me._Label2_1.TabIndex = 7
		Me._Label2_1.Text = "20717"
		'
		'cboUser
		'
		Me.cboUser.BackColor = System.Drawing.SystemColors.Window
		Me.cboUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboUser.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboUser.Location = New System.Drawing.Point(137, 66)
		Me.cboUser.Margin = New System.Windows.Forms.Padding(4)
		Me.cboUser.Name = "cboUser"
		Me.cboUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboUser.Size = New System.Drawing.Size(251, 23)
		Me.cboUser.TabIndex = 11
		'
		'_lblPass_1
		'
		Me._lblPass_1.AutoSize = True
		Me._lblPass_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblPass_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblPass_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblPass_1.Location = New System.Drawing.Point(20, 94)
		Me._lblPass_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._lblPass_1.Name = "_lblPass_1"
		Me._lblPass_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblPass_1.Size = New System.Drawing.Size(47, 15)
		Me._lblPass_1.TabIndex = 12
		Me._lblPass_1.Text = "20705"
		'
		'cmdBrowse
		'
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.Location = New System.Drawing.Point(352, 29)
		Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowse.Size = New System.Drawing.Size(37, 25)
		Me.cmdBrowse.TabIndex = 9
		Me.cmdBrowse.Text = "20004"
		Me.cmdBrowse.UseVisualStyleBackColor = False
		'
		'_lblUser_1
		'
		Me._lblUser_1.AutoSize = True
		Me._lblUser_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblUser_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblUser_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblUser_1.Location = New System.Drawing.Point(20, 66)
		Me._lblUser_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._lblUser_1.Name = "_lblUser_1"
		Me._lblUser_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblUser_1.Size = New System.Drawing.Size(47, 15)
		Me._lblUser_1.TabIndex = 10
		Me._lblUser_1.Text = "20704"
		'
		'cmdStart
		'
		Me.cmdStart.AutoSize = True
		Me.cmdStart.BackColor = System.Drawing.SystemColors.Control
		Me.cmdStart.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdStart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStart.Location = New System.Drawing.Point(319, 428)
		Me.cmdStart.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdStart.Name = "cmdStart"
		Me.cmdStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdStart.Size = New System.Drawing.Size(108, 28)
		Me.cmdStart.TabIndex = 31
		Me.cmdStart.Text = "45002"
		Me.cmdStart.UseVisualStyleBackColor = False
		'
		'cboSync
		'
		Me.SyncTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.SyncTypeCombo.FormattingEnabled = True
		Me.SyncTypeCombo.Location = New System.Drawing.Point(155, 370)
		Me.SyncTypeCombo.Name = "cboSync"
		Me.SyncTypeCombo.Size = New System.Drawing.Size(253, 23)
		Me.SyncTypeCombo.TabIndex = 32
		'
		'cmdHelp
		'
		Me.cmdHelp.AutoSize = True
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(20, 428)
		Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(108, 28)
		Me.cmdHelp.TabIndex = 33
		Me.cmdHelp.Text = "20003"
		Me.cmdHelp.UseVisualStyleBackColor = False
		'
		'FolderSyncForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(454, 469)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdStart)
		Me.Controls.Add(Me.SyncTypeCombo)
		Me.Controls.Add(Me._Frame1_1)
		Me.Controls.Add(Me.Frame3)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFolderSync"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "10469"
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me._Frame1_1.ResumeLayout(False)
		Me._Frame1_1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace

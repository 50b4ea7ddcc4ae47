Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class LoginForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		AddHandler cmdOK.Click, AddressOf cmdOK_Click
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
	Public WithEvents PanelTitle As System.Windows.Forms.Panel
    Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.PanelTitle = New System.Windows.Forms.Panel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.cboUser = New System.Windows.Forms.ComboBox
        Me.lblUser = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderButton = New System.Windows.Forms.Button
        Me.FolderMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FolderMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.SaveCheckBox = New System.Windows.Forms.CheckBox
        Me.FolderMenu.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTitle
        '
        Me.PanelTitle.BackColor = System.Drawing.SystemColors.Control
        Me.PanelTitle.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelTitle.Location = New System.Drawing.Point(0, 0)
        Me.PanelTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelTitle.Name = "PanelTitle"
        Me.PanelTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PanelTitle.Size = New System.Drawing.Size(437, 114)
        Me.PanelTitle.TabIndex = 13
        Me.PanelTitle.Text = "Frame1"
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(289, 15)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(129, 31)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "20706"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(185, 184)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(232, 25)
        Me.txtPassword.TabIndex = 0
        '
        'cboUser
        '
        Me.cboUser.BackColor = System.Drawing.SystemColors.Window
        Me.cboUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboUser.Location = New System.Drawing.Point(185, 140)
        Me.cboUser.Margin = New System.Windows.Forms.Padding(4)
        Me.cboUser.Name = "cboUser"
        Me.cboUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboUser.Size = New System.Drawing.Size(232, 23)
        Me.cboUser.Sorted = True
        Me.cboUser.TabIndex = 9
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.BackColor = System.Drawing.Color.Transparent
        Me.lblUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUser.Location = New System.Drawing.Point(21, 140)
        Me.lblUser.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUser.Size = New System.Drawing.Size(47, 15)
        Me.lblUser.TabIndex = 8
        Me.lblUser.Text = "20704"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.Color.Transparent
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(21, 184)
        Me.lblPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(47, 15)
        Me.lblPassword.TabIndex = 10
        Me.lblPassword.Text = "20705"
        '
        'FolderButton
        '
        Me.FolderButton.AutoSize = True
        Me.FolderButton.Location = New System.Drawing.Point(16, 15)
        Me.FolderButton.Margin = New System.Windows.Forms.Padding(4)
        Me.FolderButton.Name = "cmdFolder"
        Me.FolderButton.Size = New System.Drawing.Size(168, 31)
        Me.FolderButton.TabIndex = 13
        Me.FolderButton.Text = "20728"
        Me.FolderButton.UseVisualStyleBackColor = True
        '
        'FolderMenu
        '
        Me.FolderMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FolderMenuItem})
        Me.FolderMenu.Name = "ContextMenuStrip1"
        Me.FolderMenu.Size = New System.Drawing.Size(88, 28)
        '
        'FolderMenuItem
        '
        Me.FolderMenuItem.Name = "ToolStripMenuItem2"
        Me.FolderMenuItem.Size = New System.Drawing.Size(87, 24)
        Me.FolderMenuItem.Text = "1"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ButtonPanel.Controls.Add(Me.FolderButton)
        Me.ButtonPanel.Controls.Add(Me.cmdOK)
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 269)
        Me.ButtonPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonPanel.Name = "Panel1"
        Me.ButtonPanel.Size = New System.Drawing.Size(437, 59)
        Me.ButtonPanel.TabIndex = 14
        '
        'SaveCheckBox
        '
        Me.SaveCheckBox.AutoSize = True
        Me.SaveCheckBox.Location = New System.Drawing.Point(185, 230)
        Me.SaveCheckBox.Margin = New System.Windows.Forms.Padding(4)
        Me.SaveCheckBox.Name = "chkSave"
        Me.SaveCheckBox.Size = New System.Drawing.Size(69, 19)
        Me.SaveCheckBox.TabIndex = 12
        Me.SaveCheckBox.Text = "20729"
        Me.SaveCheckBox.UseVisualStyleBackColor = True
        '
        'LoginForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(435, 326)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.SaveCheckBox)
        Me.Controls.Add(Me.PanelTitle)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.cboUser)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblPassword)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "20700"
        Me.FolderMenu.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents cboUser As System.Windows.Forms.ComboBox
    Public WithEvents lblUser As System.Windows.Forms.Label
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FolderButton As System.Windows.Forms.Button
    Friend WithEvents FolderMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FolderMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents SaveCheckBox As System.Windows.Forms.CheckBox
#End Region 
End Class
End Namespace

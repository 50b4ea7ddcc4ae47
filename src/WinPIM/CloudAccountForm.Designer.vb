Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CloudAccountForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtPwd = New System.Windows.Forms.TextBox
        Me.TxtUser = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.ChkContacts = New System.Windows.Forms.CheckBox
        Me.ChkCalendar = New System.Windows.Forms.CheckBox
        Me.CboType = New System.Windows.Forms.ComboBox
        Me.CmdOk = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtUrl = New System.Windows.Forms.TextBox
        Me.lblURL = New System.Windows.Forms.Label
        Me.cmdGroup = New System.Windows.Forms.Button
        Me.chkGroup = New System.Windows.Forms.CheckBox
        Me.txtGroup = New System.Windows.Forms.TextBox
        Me.lblGroup = New System.Windows.Forms.Label
        Me.LinkiCloud = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'txtPwd
        '
        Me.txtPwd.AcceptsReturn = True
        Me.txtPwd.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPwd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPwd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPwd.Location = New System.Drawing.Point(160, 126)
        Me.txtPwd.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPwd.MaxLength = 0
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPwd.Size = New System.Drawing.Size(304, 25)
        Me.txtPwd.TabIndex = 3
        '
        'TxtUser
        '
        Me.TxtUser.Location = New System.Drawing.Point(160, 94)
        Me.TxtUser.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtUser.Name = "txtUser"
        Me.TxtUser.Size = New System.Drawing.Size(304, 25)
        Me.TxtUser.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(23, 94)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "20704"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(23, 126)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(47, 15)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "20705"
        '
        'ChkContacts
        '
        Me.ChkContacts.AutoSize = True
        Me.ChkContacts.Checked = True
        Me.ChkContacts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkContacts.Location = New System.Drawing.Point(363, 168)
        Me.ChkContacts.Name = "chkContacts"
        Me.ChkContacts.Size = New System.Drawing.Size(69, 19)
        Me.ChkContacts.TabIndex = 4
        Me.ChkContacts.Text = "30110"
        Me.ChkContacts.UseVisualStyleBackColor = True
        '
        'ChkCalendar
        '
        Me.ChkCalendar.AutoSize = True
        Me.ChkCalendar.Checked = True
        Me.ChkCalendar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkCalendar.Location = New System.Drawing.Point(160, 168)
        Me.ChkCalendar.Name = "chkCalendar"
        Me.ChkCalendar.Size = New System.Drawing.Size(69, 19)
        Me.ChkCalendar.TabIndex = 5
        Me.ChkCalendar.Text = "30111"
        Me.ChkCalendar.UseVisualStyleBackColor = True
        '
        'CboType
        '
        Me.CboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboType.FormattingEnabled = True
        Me.CboType.Location = New System.Drawing.Point(160, 23)
        Me.CboType.Name = "cboType"
        Me.CboType.Size = New System.Drawing.Size(304, 23)
        Me.CboType.TabIndex = 6
        '
        'CmdOk
        '
        Me.CmdOk.Location = New System.Drawing.Point(363, 267)
        Me.CmdOk.Name = "cmdOK"
        Me.CmdOk.Size = New System.Drawing.Size(101, 28)
        Me.CmdOk.TabIndex = 7
        Me.CmdOk.Text = "20000"
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(23, 23)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(47, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "45031"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(23, 168)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "45009"
        '
        'TxtUrl
        '
        Me.TxtUrl.Location = New System.Drawing.Point(160, 62)
        Me.TxtUrl.Name = "txtURL"
        Me.TxtUrl.Size = New System.Drawing.Size(304, 25)
        Me.TxtUrl.TabIndex = 10
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.BackColor = System.Drawing.SystemColors.Control
        Me.lblURL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblURL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblURL.Location = New System.Drawing.Point(23, 62)
        Me.lblURL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblURL.Size = New System.Drawing.Size(47, 15)
        Me.lblURL.TabIndex = 11
        Me.lblURL.Text = "60002"
        '
        'cmdGroup
        '
        Me.cmdGroup.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGroup.Location = New System.Drawing.Point(427, 203)
        Me.cmdGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdGroup.Name = "cmdGroup"
        Me.cmdGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGroup.Size = New System.Drawing.Size(37, 26)
        Me.cmdGroup.TabIndex = 20
        Me.cmdGroup.Text = "20004"
        Me.cmdGroup.UseVisualStyleBackColor = False
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.BackColor = System.Drawing.Color.Transparent
        Me.chkGroup.Checked = True
        Me.chkGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkGroup.Location = New System.Drawing.Point(160, 233)
        Me.chkGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGroup.Size = New System.Drawing.Size(69, 19)
        Me.chkGroup.TabIndex = 21
        Me.chkGroup.Text = "20505"
        Me.chkGroup.UseVisualStyleBackColor = False
        '
        'txtGroup
        '
        Me.txtGroup.AcceptsReturn = True
        Me.txtGroup.BackColor = System.Drawing.SystemColors.Control
        Me.txtGroup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGroup.Location = New System.Drawing.Point(160, 203)
        Me.txtGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGroup.MaxLength = 0
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.ReadOnly = True
        Me.txtGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGroup.Size = New System.Drawing.Size(259, 25)
        Me.txtGroup.TabIndex = 19
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.BackColor = System.Drawing.Color.Transparent
        Me.lblGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroup.Location = New System.Drawing.Point(23, 203)
        Me.lblGroup.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGroup.Size = New System.Drawing.Size(47, 15)
        Me.lblGroup.TabIndex = 18
        Me.lblGroup.Text = "60003"
        '
        'LinkiCloud
        '
        Me.LinkiCloud.AutoSize = True
        Me.LinkiCloud.Location = New System.Drawing.Point(160, 61)
        Me.LinkiCloud.Name = "linkiCloud"
        Me.LinkiCloud.Size = New System.Drawing.Size(47, 15)
        Me.LinkiCloud.TabIndex = 22
        Me.LinkiCloud.TabStop = True
        Me.LinkiCloud.Text = "63071"
        Me.LinkiCloud.Visible = False
        '
        'CloudAccountForm
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 311)
        Me.Controls.Add(Me.LinkiCloud)
        Me.Controls.Add(Me.cmdGroup)
        Me.Controls.Add(Me.chkGroup)
        Me.Controls.Add(Me.txtGroup)
        Me.Controls.Add(Me.lblGroup)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.TxtUrl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CboType)
        Me.Controls.Add(Me.ChkCalendar)
        Me.Controls.Add(Me.ChkContacts)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtUser)
        Me.Controls.Add(Me.txtPwd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCloudAccount"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "45031"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtPwd As System.Windows.Forms.TextBox
    Friend WithEvents TxtUser As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ChkContacts As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCalendar As System.Windows.Forms.CheckBox
    Friend WithEvents CboType As System.Windows.Forms.ComboBox
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtUrl As System.Windows.Forms.TextBox
    Public WithEvents lblURL As System.Windows.Forms.Label
    Public WithEvents cmdGroup As System.Windows.Forms.Button
    Public WithEvents chkGroup As System.Windows.Forms.CheckBox
    Public WithEvents txtGroup As System.Windows.Forms.TextBox
    Public WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents LinkiCloud As System.Windows.Forms.LinkLabel
End Class
End Namespace

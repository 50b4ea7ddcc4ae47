Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ServerConnectForm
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
        Me.IpOption = New System.Windows.Forms.RadioButton
        Me.IpTextBox = New System.Windows.Forms.TextBox
        Me.IdOption = New System.Windows.Forms.RadioButton
        Me.IpLabel = New System.Windows.Forms.Label
        Me.IdLabel = New System.Windows.Forms.Label
        Me.IdTextBox = New System.Windows.Forms.TextBox
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.PortLabel = New System.Windows.Forms.Label
        Me.PortTextBox = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'IpOption
        '
        Me.IpOption.AutoSize = True
        Me.IpOption.Checked = True
        Me.IpOption.Location = New System.Drawing.Point(24, 26)
        Me.IpOption.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.IpOption.Name = "optIP"
        Me.IpOption.Size = New System.Drawing.Size(68, 19)
        Me.IpOption.TabIndex = 12
        Me.IpOption.TabStop = True
        Me.IpOption.Text = "20731"
        Me.IpOption.UseVisualStyleBackColor = True
        '
        'IpTextBox
        '
        Me.IpTextBox.Location = New System.Drawing.Point(216, 62)
        Me.IpTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.IpTextBox.Name = "txtIP"
        Me.IpTextBox.Size = New System.Drawing.Size(279, 25)
        Me.IpTextBox.TabIndex = 1
        '
        'IdOption
        '
        Me.IdOption.AutoSize = True
        Me.IdOption.Location = New System.Drawing.Point(24, 138)
        Me.IdOption.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.IdOption.Name = "optID"
        Me.IdOption.Size = New System.Drawing.Size(68, 19)
        Me.IdOption.TabIndex = 4
        Me.IdOption.Text = "20733"
        Me.IdOption.UseVisualStyleBackColor = True
        '
        'IpLabel
        '
        Me.IpLabel.AutoSize = True
        Me.IpLabel.Location = New System.Drawing.Point(57, 62)
        Me.IpLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.IpLabel.Name = "Label1"
        Me.IpLabel.Size = New System.Drawing.Size(47, 15)
        Me.IpLabel.TabIndex = 0
        Me.IpLabel.Text = "20732"
        '
        'IdLabel
        '
        Me.IdLabel.AutoSize = True
        Me.IdLabel.Location = New System.Drawing.Point(57, 173)
        Me.IdLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.IdLabel.Name = "Label2"
        Me.IdLabel.Size = New System.Drawing.Size(47, 15)
        Me.IdLabel.TabIndex = 5
        Me.IdLabel.Text = "46025"
        '
        'IdTextBox
        '
        Me.IdTextBox.Location = New System.Drawing.Point(216, 173)
        Me.IdTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.IdTextBox.Name = "txtID"
        Me.IdTextBox.ReadOnly = True
        Me.IdTextBox.Size = New System.Drawing.Size(279, 25)
        Me.IdTextBox.TabIndex = 6
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(216, 207)
        Me.PasswordTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PasswordTextBox.Name = "txtPWD"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.ReadOnly = True
        Me.PasswordTextBox.Size = New System.Drawing.Size(279, 25)
        Me.PasswordTextBox.TabIndex = 8
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(57, 207)
        Me.PasswordLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PasswordLabel.Name = "Label3"
        Me.PasswordLabel.Size = New System.Drawing.Size(47, 15)
        Me.PasswordLabel.TabIndex = 7
        Me.PasswordLabel.Text = "40055"
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(57, 95)
        Me.PortLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PortLabel.Name = "Label4"
        Me.PortLabel.Size = New System.Drawing.Size(47, 15)
        Me.PortLabel.TabIndex = 2
        Me.PortLabel.Text = "46001"
        '
        'PortTextBox
        '
        Me.PortTextBox.Location = New System.Drawing.Point(216, 95)
        Me.PortTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PortTextBox.Name = "txtPort"
        Me.PortTextBox.Size = New System.Drawing.Size(63, 25)
        Me.PortTextBox.TabIndex = 3
        Me.PortTextBox.Text = "6512"
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(397, 269)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(99, 28)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "20001"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(292, 269)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(97, 28)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "20000"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.AutoSize = True
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(24, 269)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(97, 28)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Text = "10500"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'frmServer
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(524, 319)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.PortTextBox)
        Me.Controls.Add(Me.PortLabel)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.IdTextBox)
        Me.Controls.Add(Me.IdLabel)
        Me.Controls.Add(Me.IpLabel)
        Me.Controls.Add(Me.IdOption)
        Me.Controls.Add(Me.IpTextBox)
        Me.Controls.Add(Me.IpOption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "20730"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents IpOption As System.Windows.Forms.RadioButton
    Friend WithEvents IpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IdOption As System.Windows.Forms.RadioButton
    Friend WithEvents IpLabel As System.Windows.Forms.Label
    Friend WithEvents IdLabel As System.Windows.Forms.Label
    Friend WithEvents IdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents PortTextBox As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
End Class
End Namespace

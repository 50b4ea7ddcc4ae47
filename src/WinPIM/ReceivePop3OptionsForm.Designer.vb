Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReceivePop3OptionsForm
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
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.ReceiveAllOption = New System.Windows.Forms.RadioButton()
        Me.NotReceiveOption = New System.Windows.Forms.RadioButton()
        Me.ReceiveRecentOption = New System.Windows.Forms.RadioButton()
        Me.RecentComboBox = New System.Windows.Forms.ComboBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(12, 9)
        Me.InfoLabel.Name = "lblInfo"
        Me.InfoLabel.Size = New System.Drawing.Size(358, 55)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "32401"
        '
        'ReceiveAllOption
        '
        Me.ReceiveAllOption.AutoSize = True
        Me.ReceiveAllOption.Location = New System.Drawing.Point(14, 71)
        Me.ReceiveAllOption.Name = "optReceiveAll"
        Me.ReceiveAllOption.Size = New System.Drawing.Size(68, 19)
        Me.ReceiveAllOption.TabIndex = 1
        Me.ReceiveAllOption.Text = "32402"
        Me.ReceiveAllOption.UseVisualStyleBackColor = True
        '
        'NotReceiveOption
        '
        Me.NotReceiveOption.AutoSize = True
        Me.NotReceiveOption.Location = New System.Drawing.Point(14, 96)
        Me.NotReceiveOption.Name = "optNotReceive"
        Me.NotReceiveOption.Size = New System.Drawing.Size(68, 19)
        Me.NotReceiveOption.TabIndex = 2
        Me.NotReceiveOption.Text = "32403"
        Me.NotReceiveOption.UseVisualStyleBackColor = True
        '
        'ReceiveRecentOption
        '
        Me.ReceiveRecentOption.AutoSize = True
        Me.ReceiveRecentOption.Location = New System.Drawing.Point(14, 121)
        Me.ReceiveRecentOption.Name = "optReceiveRecent"
        Me.ReceiveRecentOption.Size = New System.Drawing.Size(68, 19)
        Me.ReceiveRecentOption.TabIndex = 3
        Me.ReceiveRecentOption.Text = "32404"
        Me.ReceiveRecentOption.UseVisualStyleBackColor = True
        '
        'RecentComboBox
        '
        Me.RecentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RecentComboBox.FormattingEnabled = True
        Me.RecentComboBox.Location = New System.Drawing.Point(194, 121)
        Me.RecentComboBox.Name = "cboRecent"
        Me.RecentComboBox.Size = New System.Drawing.Size(75, 23)
        Me.RecentComboBox.TabIndex = 4
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(270, 241)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(100, 28)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "20000"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(11, 170)
        Me.NoteLabel.Name = "Label1"
        Me.NoteLabel.Size = New System.Drawing.Size(358, 55)
        Me.NoteLabel.TabIndex = 6
        Me.NoteLabel.Text = "32405"
        '
        'frmReceivePOP3Options
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 282)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.RecentComboBox)
        Me.Controls.Add(Me.ReceiveRecentOption)
        Me.Controls.Add(Me.NotReceiveOption)
        Me.Controls.Add(Me.ReceiveAllOption)
        Me.Controls.Add(Me.InfoLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReceivePOP3Options"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "32400"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents ReceiveAllOption As System.Windows.Forms.RadioButton
    Friend WithEvents NotReceiveOption As System.Windows.Forms.RadioButton
    Friend WithEvents ReceiveRecentOption As System.Windows.Forms.RadioButton
    Friend WithEvents RecentComboBox As System.Windows.Forms.ComboBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
End Class
End Namespace

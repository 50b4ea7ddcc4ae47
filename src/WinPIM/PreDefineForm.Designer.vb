Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreDefineForm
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
        Me.ItemsTextBox = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ItemsTextBox
        '
        Me.ItemsTextBox.Location = New System.Drawing.Point(12, 68)
        Me.ItemsTextBox.Multiline = True
        Me.ItemsTextBox.Name = "txtItems"
        Me.ItemsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ItemsTextBox.Size = New System.Drawing.Size(235, 238)
        Me.ItemsTextBox.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(166, 322)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 28)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "20000"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(12, 9)
        Me.HeaderLabel.Name = "Label1"
        Me.HeaderLabel.Size = New System.Drawing.Size(235, 56)
        Me.HeaderLabel.TabIndex = 2
        Me.HeaderLabel.Text = "22901"
        '
        'PreDefineForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 365)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.ItemsTextBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPreDefine"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "22900"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ItemsTextBox As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
End Class
End Namespace

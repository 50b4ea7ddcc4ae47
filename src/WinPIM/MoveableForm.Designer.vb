Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveableForm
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
        Me.components = New System.ComponentModel.Container()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.DiscLabel = New System.Windows.Forms.Label()
        Me.DiscCombo = New System.Windows.Forms.ComboBox()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.Progress = New System.Windows.Forms.ProgressBar()
        Me.PollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'MessageLabel
        '
        Me.MessageLabel.Location = New System.Drawing.Point(16, 11)
        Me.MessageLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.MessageLabel.Name = "Label1"
        Me.MessageLabel.Size = New System.Drawing.Size(481, 80)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.Text = "50402"
        '
        'DiscLabel
        '
        Me.DiscLabel.AutoSize = True
        Me.DiscLabel.Location = New System.Drawing.Point(16, 110)
        Me.DiscLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DiscLabel.Name = "Label2"
        Me.DiscLabel.Size = New System.Drawing.Size(47, 15)
        Me.DiscLabel.TabIndex = 1
        Me.DiscLabel.Text = "50403"
        '
        'DiscCombo
        '
        Me.DiscCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiscCombo.FormattingEnabled = True
        Me.DiscCombo.Location = New System.Drawing.Point(193, 110)
        Me.DiscCombo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DiscCombo.Name = "cboDisc"
        Me.DiscCombo.Size = New System.Drawing.Size(303, 23)
        Me.DiscCombo.TabIndex = 2
        '
        'GoButton
        '
        Me.GoButton.Location = New System.Drawing.Point(377, 206)
        Me.GoButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GoButton.Name = "cmdGo"
        Me.GoButton.Size = New System.Drawing.Size(120, 29)
        Me.GoButton.TabIndex = 3
        Me.GoButton.Text = "50404"
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'Progress
        '
        Me.Progress.Location = New System.Drawing.Point(193, 158)
        Me.Progress.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Progress.Name = "pb"
        Me.Progress.Size = New System.Drawing.Size(304, 29)
        Me.Progress.TabIndex = 4
        Me.Progress.Visible = False
        '
        'PollTimer
        '
        Me.PollTimer.Enabled = True
        Me.PollTimer.Interval = 200
        '
        'MoveableForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 250)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.GoButton)
        Me.Controls.Add(Me.DiscCombo)
        Me.Controls.Add(Me.DiscLabel)
        Me.Controls.Add(Me.MessageLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoveable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "50401"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents DiscLabel As System.Windows.Forms.Label
    Friend WithEvents DiscCombo As System.Windows.Forms.ComboBox
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents Progress As System.Windows.Forms.ProgressBar
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
End Class
End Namespace

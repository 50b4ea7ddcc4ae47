Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReceivePOP3Options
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
        Me.lblInfo = New System.Windows.Forms.Label
        Me.optReceiveAll = New System.Windows.Forms.RadioButton
        Me.optNotReceive = New System.Windows.Forms.RadioButton
        Me.optReceiveRecent = New System.Windows.Forms.RadioButton
        Me.cboRecent = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(358, 55)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "32401"
        '
        'optReceiveAll
        '
        Me.optReceiveAll.AutoSize = True
        Me.optReceiveAll.Location = New System.Drawing.Point(14, 71)
        Me.optReceiveAll.Name = "optReceiveAll"
        Me.optReceiveAll.Size = New System.Drawing.Size(68, 19)
        Me.optReceiveAll.TabIndex = 1
        Me.optReceiveAll.Text = "32402"
        Me.optReceiveAll.UseVisualStyleBackColor = True
        '
        'optNotReceive
        '
        Me.optNotReceive.AutoSize = True
        Me.optNotReceive.Location = New System.Drawing.Point(14, 96)
        Me.optNotReceive.Name = "optNotReceive"
        Me.optNotReceive.Size = New System.Drawing.Size(68, 19)
        Me.optNotReceive.TabIndex = 2
        Me.optNotReceive.Text = "32403"
        Me.optNotReceive.UseVisualStyleBackColor = True
        '
        'optReceiveRecent
        '
        Me.optReceiveRecent.AutoSize = True
        Me.optReceiveRecent.Location = New System.Drawing.Point(14, 121)
        Me.optReceiveRecent.Name = "optReceiveRecent"
        Me.optReceiveRecent.Size = New System.Drawing.Size(68, 19)
        Me.optReceiveRecent.TabIndex = 3
        Me.optReceiveRecent.Text = "32404"
        Me.optReceiveRecent.UseVisualStyleBackColor = True
        '
        'cboRecent
        '
        Me.cboRecent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecent.FormattingEnabled = True
        Me.cboRecent.Location = New System.Drawing.Point(194, 121)
        Me.cboRecent.Name = "cboRecent"
        Me.cboRecent.Size = New System.Drawing.Size(75, 23)
        Me.cboRecent.TabIndex = 4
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
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 170)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(358, 55)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "32405"
        '
        'frmReceivePOP3Options
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 282)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cboRecent)
        Me.Controls.Add(Me.optReceiveRecent)
        Me.Controls.Add(Me.optNotReceive)
        Me.Controls.Add(Me.optReceiveAll)
        Me.Controls.Add(Me.lblInfo)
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
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents optReceiveAll As System.Windows.Forms.RadioButton
    Friend WithEvents optNotReceive As System.Windows.Forms.RadioButton
    Friend WithEvents optReceiveRecent As System.Windows.Forms.RadioButton
    Friend WithEvents cboRecent As System.Windows.Forms.ComboBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace

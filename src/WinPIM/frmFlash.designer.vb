Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFlash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents lblEdition As System.Windows.Forms.Label
    Public WithEvents lblRegName As System.Windows.Forms.Label
    Public WithEvents lblCopyright As System.Windows.Forms.Label
    Public WithEvents lblRegister As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblEdition = New System.Windows.Forms.Label
        Me.lblRegName = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblRegister = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblEdition
        '
        Me.lblEdition.BackColor = System.Drawing.Color.Transparent
        Me.lblEdition.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEdition.ForeColor = System.Drawing.Color.White
        Me.lblEdition.Location = New System.Drawing.Point(228, 99)
        Me.lblEdition.Name = "lblEdition"
        Me.lblEdition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEdition.Size = New System.Drawing.Size(209, 24)
        Me.lblEdition.TabIndex = 3
        Me.lblEdition.Text = "#"
        Me.lblEdition.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRegName
        '
        Me.lblRegName.AutoSize = True
        Me.lblRegName.BackColor = System.Drawing.Color.Transparent
        Me.lblRegName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRegName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegName.ForeColor = System.Drawing.Color.White
        Me.lblRegName.Location = New System.Drawing.Point(212, 157)
        Me.lblRegName.Name = "lblRegName"
        Me.lblRegName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRegName.Size = New System.Drawing.Size(16, 17)
        Me.lblRegName.TabIndex = 2
        Me.lblRegName.Text = "#"
        Me.lblRegName.Visible = False
        '
        'lblCopyright
        '
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyright.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.ForeColor = System.Drawing.Color.White
        Me.lblCopyright.Location = New System.Drawing.Point(184, 213)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyright.Size = New System.Drawing.Size(48, 17)
        Me.lblCopyright.TabIndex = 1
        Me.lblCopyright.Text = "20100"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.BackColor = System.Drawing.Color.Transparent
        Me.lblRegister.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRegister.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegister.ForeColor = System.Drawing.Color.White
        Me.lblRegister.Location = New System.Drawing.Point(188, 128)
        Me.lblRegister.Name = "lblRegister"
        Me.lblRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRegister.Size = New System.Drawing.Size(16, 17)
        Me.lblRegister.TabIndex = 0
        Me.lblRegister.Text = "#"
        '
        'frmFlash
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(449, 257)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblEdition)
        Me.Controls.Add(Me.lblRegName)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblRegister)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(221, 108)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFlash"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.TransparencyKey = System.Drawing.Color.Cyan
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

Namespace CyveRo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents hlblEMail As System.Windows.Forms.LinkLabel
	Public WithEvents hlblWeb As System.Windows.Forms.LinkLabel
	Public WithEvents cmdSysInfo As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents HyperLabel1 As System.Windows.Forms.LinkLabel
	Public WithEvents lblContact As System.Windows.Forms.Label
	Public WithEvents icoImage As System.Windows.Forms.PictureBox
	Public WithEvents lblRegister As System.Windows.Forms.Label
	Public WithEvents lblCompany As System.Windows.Forms.Label
	Public WithEvents lblTitle As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.hlblEMail = New System.Windows.Forms.LinkLabel()
        Me.hlblWeb = New System.Windows.Forms.LinkLabel()
        Me.cmdSysInfo = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.HyperLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lblContact = New System.Windows.Forms.Label()
        Me.icoImage = New System.Windows.Forms.PictureBox()
        Me.lblRegister = New System.Windows.Forms.Label()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblThanks = New System.Windows.Forms.Label()
        CType(Me.icoImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'hlblEMail
        '
        Me.hlblEMail.AutoSize = True
        Me.hlblEMail.Location = New System.Drawing.Point(85, 369)
        Me.hlblEMail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.hlblEMail.Name = "hlblEMail"
        Me.hlblEMail.Size = New System.Drawing.Size(215, 15)
        Me.hlblEMail.TabIndex = 10
        Me.hlblEMail.TabStop = True
        Me.hlblEMail.Text = "E-Mail: support@vendor.example"
        '
        'hlblWeb
        '
        Me.hlblWeb.AutoSize = True
        Me.hlblWeb.Location = New System.Drawing.Point(85, 322)
        Me.hlblWeb.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.hlblWeb.Name = "hlblWeb"
        Me.hlblWeb.Size = New System.Drawing.Size(199, 15)
        Me.hlblWeb.TabIndex = 9
        Me.hlblWeb.TabStop = True
        Me.hlblWeb.Text = "Internet: www.vendor.example"
        '
        'cmdSysInfo
        '
        Me.cmdSysInfo.AutoSize = True
        Me.cmdSysInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSysInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSysInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSysInfo.Location = New System.Drawing.Point(405, 360)
        Me.cmdSysInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdSysInfo.Name = "cmdSysInfo"
        Me.cmdSysInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSysInfo.Size = New System.Drawing.Size(161, 28)
        Me.cmdSysInfo.TabIndex = 1
        Me.cmdSysInfo.Text = "20102"
        Me.cmdSysInfo.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(405, 322)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(161, 28)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "20000"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'HyperLabel1
        '
        Me.HyperLabel1.AutoSize = True
        Me.HyperLabel1.Location = New System.Drawing.Point(85, 346)
        Me.HyperLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.HyperLabel1.Name = "HyperLabel1"
        Me.HyperLabel1.Size = New System.Drawing.Size(199, 15)
        Me.HyperLabel1.TabIndex = 11
        Me.HyperLabel1.TabStop = True
        Me.HyperLabel1.Text = "Internet: www.vendor-net.example"
        '
        'lblContact
        '
        Me.lblContact.AutoSize = True
        Me.lblContact.BackColor = System.Drawing.SystemColors.Control
        Me.lblContact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContact.Location = New System.Drawing.Point(85, 295)
        Me.lblContact.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContact.Size = New System.Drawing.Size(47, 15)
        Me.lblContact.TabIndex = 8
        Me.lblContact.Text = "20107"
        '
        'icoImage
        '
        Me.icoImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.icoImage.Location = New System.Drawing.Point(21, 19)
        Me.icoImage.Margin = New System.Windows.Forms.Padding(4)
        Me.icoImage.Name = "icoImage"
        Me.icoImage.Size = New System.Drawing.Size(56, 54)
        Me.icoImage.TabIndex = 12
        Me.icoImage.TabStop = False
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.BackColor = System.Drawing.SystemColors.Control
        Me.lblRegister.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRegister.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRegister.Location = New System.Drawing.Point(85, 69)
        Me.lblRegister.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegister.Name = "lblRegister"
        Me.lblRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRegister.Size = New System.Drawing.Size(15, 15)
        Me.lblRegister.TabIndex = 7
        Me.lblRegister.Text = "#"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompany.Location = New System.Drawing.Point(85, 46)
        Me.lblCompany.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompany.Size = New System.Drawing.Size(47, 15)
        Me.lblCompany.TabIndex = 3
        Me.lblCompany.Text = "20100"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(85, 19)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.Size = New System.Drawing.Size(15, 15)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "#"
        '
        'lblThanks
        '
        Me.lblThanks.BackColor = System.Drawing.SystemColors.Control
        Me.lblThanks.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblThanks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblThanks.Location = New System.Drawing.Point(85, 115)
        Me.lblThanks.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblThanks.Name = "lblThanks"
        Me.lblThanks.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblThanks.Size = New System.Drawing.Size(481, 148)
        Me.lblThanks.TabIndex = 13
        Me.lblThanks.Text = "60027"
        Me.lblThanks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AboutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(585, 411)
        Me.Controls.Add(Me.lblThanks)
        Me.Controls.Add(Me.hlblEMail)
        Me.Controls.Add(Me.hlblWeb)
        Me.Controls.Add(Me.cmdSysInfo)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.HyperLabel1)
        Me.Controls.Add(Me.lblContact)
        Me.Controls.Add(Me.icoImage)
        Me.Controls.Add(Me.lblRegister)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.lblTitle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(149, 92)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "20103"
        CType(Me.icoImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblThanks As System.Windows.Forms.Label
#End Region 
End Class
End Namespace

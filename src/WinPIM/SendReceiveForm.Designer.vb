Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendReceiveForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents chkShow As System.Windows.Forms.CheckBox
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents cmdStop As System.Windows.Forms.Button
    Public WithEvents cmdHide As System.Windows.Forms.Button
    Public WithEvents _lvAccounts_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lvAccounts_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvAccounts As System.Windows.Forms.ListView
    Public WithEvents pbMail As System.Windows.Forms.ProgressBar
    Public WithEvents lblStatus As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SendReceiveForm))
        Me.chkShow = New System.Windows.Forms.CheckBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdHide = New System.Windows.Forms.Button()
        Me.lvAccounts = New System.Windows.Forms.ListView()
        Me._lvAccounts_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvAccounts_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pbMail = New System.Windows.Forms.ProgressBar()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chkShow
        '
        Me.chkShow.AutoSize = True
        Me.chkShow.BackColor = System.Drawing.SystemColors.Control
        Me.chkShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShow.Location = New System.Drawing.Point(11, 330)
        Me.chkShow.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkShow.Name = "chkShow"
        Me.chkShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShow.Size = New System.Drawing.Size(69, 19)
        Me.chkShow.TabIndex = 3
        Me.chkShow.Text = "32094"
        Me.chkShow.UseVisualStyleBackColor = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList1.Images.SetKeyName(0, "TARGET")
        Me.ImageList1.Images.SetKeyName(1, "DONE")
        Me.ImageList1.Images.SetKeyName(2, "ERROR")
        Me.ImageList1.Images.SetKeyName(3, "STOP")
        '
        'cmdStop
        '
        Me.cmdStop.AutoSize = True
        Me.cmdStop.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStop.Location = New System.Drawing.Point(480, 70)
        Me.cmdStop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStop.Size = New System.Drawing.Size(108, 28)
        Me.cmdStop.TabIndex = 1
        Me.cmdStop.Text = "46013"
        Me.cmdStop.UseVisualStyleBackColor = False
        '
        'cmdHide
        '
        Me.cmdHide.AutoSize = True
        Me.cmdHide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHide.Location = New System.Drawing.Point(480, 20)
        Me.cmdHide.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdHide.Name = "cmdHide"
        Me.cmdHide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHide.Size = New System.Drawing.Size(108, 28)
        Me.cmdHide.TabIndex = 0
        Me.cmdHide.Text = "32023"
        Me.cmdHide.UseVisualStyleBackColor = False
        '
        'lvAccounts
        '
        Me.lvAccounts.BackColor = System.Drawing.SystemColors.Window
        Me.lvAccounts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvAccounts_ColumnHeader_1, Me._lvAccounts_ColumnHeader_2})
        Me.lvAccounts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvAccounts.FullRowSelect = True
        Me.lvAccounts.HideSelection = False
        Me.lvAccounts.Location = New System.Drawing.Point(11, 120)
        Me.lvAccounts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lvAccounts.MultiSelect = False
        Me.lvAccounts.Name = "lvAccounts"
        Me.lvAccounts.Size = New System.Drawing.Size(576, 200)
        Me.lvAccounts.SmallImageList = Me.ImageList1
        Me.lvAccounts.TabIndex = 2
        Me.lvAccounts.UseCompatibleStateImageBehavior = False
        Me.lvAccounts.View = System.Windows.Forms.View.Details
        '
        '_lvAccounts_ColumnHeader_1
        '
        Me._lvAccounts_ColumnHeader_1.Text = "30115"
        Me._lvAccounts_ColumnHeader_1.Width = 350
        '
        '_lvAccounts_ColumnHeader_2
        '
        Me._lvAccounts_ColumnHeader_2.Text = "22002"
        Me._lvAccounts_ColumnHeader_2.Width = 170
        '
        'pbMail
        '
        Me.pbMail.Location = New System.Drawing.Point(11, 70)
        Me.pbMail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pbMail.Name = "pbMail"
        Me.pbMail.Size = New System.Drawing.Size(449, 29)
        Me.pbMail.TabIndex = 5
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(11, 10)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(449, 51)
        Me.lblStatus.TabIndex = 4
        '
        'SendReceiveForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.chkShow)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdHide)
        Me.Controls.Add(Me.lvAccounts)
        Me.Controls.Add(Me.pbMail)
        Me.Controls.Add(Me.lblStatus)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSendReceive"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "32009"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemote
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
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
    Public WithEvents lvItems As SortableListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemote))
Me.lvItems = New SortableListView
Me.StatusBar = New System.Windows.Forms.StatusStrip
Me.sInfo = New System.Windows.Forms.ToolStripStatusLabel
Me.sServerInfo = New System.Windows.Forms.ToolStripStatusLabel
Me.ToolBar = New System.Windows.Forms.ToolStrip
Me.iAll = New System.Windows.Forms.ToolStripButton
Me.iNew = New System.Windows.Forms.ToolStripButton
Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
Me.iRun = New System.Windows.Forms.ToolStripButton
Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
Me.iNotReceive = New System.Windows.Forms.ToolStripButton
Me.iNeverReceive = New System.Windows.Forms.ToolStripButton
Me.iReceiveDel = New System.Windows.Forms.ToolStripButton
Me.iReceive = New System.Windows.Forms.ToolStripButton
Me.iDel = New System.Windows.Forms.ToolStripButton
Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
Me.iAccount = New System.Windows.Forms.ToolStripComboBox
Me.MailMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
Me.mNotReceived = New System.Windows.Forms.ToolStripMenuItem
Me.mNeverReceived = New System.Windows.Forms.ToolStripMenuItem
Me.mReceiveDel = New System.Windows.Forms.ToolStripMenuItem
Me.mReceive = New System.Windows.Forms.ToolStripMenuItem
Me.mDel = New System.Windows.Forms.ToolStripMenuItem
Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
Me.mSelAll = New System.Windows.Forms.ToolStripMenuItem
Me.mSelInv = New System.Windows.Forms.ToolStripMenuItem
Me.StatusBar.SuspendLayout()
Me.ToolBar.SuspendLayout()
Me.MailMenu.SuspendLayout()
Me.SuspendLayout()
'
'lvItems
'
Me.lvItems.Activation = System.Windows.Forms.ItemActivation.OneClick
Me.lvItems.BackColor = System.Drawing.SystemColors.Window
Me.lvItems.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.lvItems.ForeColor = System.Drawing.SystemColors.WindowText
Me.lvItems.FullRowSelect = True
Me.lvItems.Location = New System.Drawing.Point(0, 35)
Me.lvItems.Margin = New System.Windows.Forms.Padding(4)
Me.lvItems.Name = "lvItems"
Me.lvItems.OwnerDraw = True
Me.lvItems.Size = New System.Drawing.Size(1085, 410)
Me.lvItems.TabIndex = 1
Me.lvItems.UseCompatibleStateImageBehavior = False
Me.lvItems.View = System.Windows.Forms.View.Details
'
'StatusBar
'
Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sInfo, Me.sServerInfo})
Me.StatusBar.Location = New System.Drawing.Point(0, 423)
Me.StatusBar.Name = "StatusBar"
Me.StatusBar.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
Me.StatusBar.Size = New System.Drawing.Size(1085, 22)
Me.StatusBar.TabIndex = 2
Me.StatusBar.Text = "StatusStrip1"
'
'sInfo
'
Me.sInfo.Name = "sInfo"
Me.sInfo.Size = New System.Drawing.Size(0, 17)
'
'sServerInfo
'
Me.sServerInfo.Image = Global.My.Resources.Resources.Run
Me.sServerInfo.Name = "sServerInfo"
Me.sServerInfo.Size = New System.Drawing.Size(16, 17)
Me.sServerInfo.Visible = False
'
'ToolBar
'
Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.iAll, Me.iNew, Me.ToolStripSeparator3, Me.iRun, Me.ToolStripSeparator1, Me.iNotReceive, Me.iNeverReceive, Me.iReceiveDel, Me.iReceive, Me.iDel, Me.ToolStripSeparator2, Me.iAccount})
Me.ToolBar.Location = New System.Drawing.Point(0, 0)
Me.ToolBar.Name = "ToolBar"
Me.ToolBar.Size = New System.Drawing.Size(1085, 28)
Me.ToolBar.TabIndex = 3
Me.ToolBar.Text = "ToolStrip1"
'
'iAll
'
Me.iAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
Me.iAll.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iAll.Name = "iAll"
Me.iAll.Size = New System.Drawing.Size(58, 25)
Me.iAll.Text = "33101"
'
'iNew
'
Me.iNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
Me.iNew.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iNew.Name = "iNew"
Me.iNew.Size = New System.Drawing.Size(58, 25)
Me.iNew.Text = "33102"
'
'ToolStripSeparator3
'
Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 28)
'
'iRun
'
Me.iRun.Image = Global.My.Resources.Resources.Run
Me.iRun.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iRun.Name = "iRun"
Me.iRun.Size = New System.Drawing.Size(74, 25)
Me.iRun.Text = "33103"
'
'ToolStripSeparator1
'
Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 28)
'
'iNotReceive
'
Me.iNotReceive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
Me.iNotReceive.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iNotReceive.Name = "iNotReceive"
Me.iNotReceive.Size = New System.Drawing.Size(58, 25)
Me.iNotReceive.Text = "33104"
'
'iNeverReceive
'
Me.iNeverReceive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
Me.iNeverReceive.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iNeverReceive.Name = "iNeverReceive"
Me.iNeverReceive.Size = New System.Drawing.Size(58, 25)
Me.iNeverReceive.Text = "33107"
'
'iReceiveDel
'
Me.iReceiveDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
Me.iReceiveDel.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iReceiveDel.Name = "iReceiveDel"
Me.iReceiveDel.Size = New System.Drawing.Size(58, 25)
Me.iReceiveDel.Text = "33106"
'
'iReceive
'
Me.iReceive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
Me.iReceive.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iReceive.Name = "iReceive"
Me.iReceive.Size = New System.Drawing.Size(58, 25)
Me.iReceive.Text = "33105"
'
'iDel
'
Me.iDel.Image = Global.My.Resources.Resources.Delete
Me.iDel.ImageTransparentColor = System.Drawing.Color.Magenta
Me.iDel.Name = "iDel"
Me.iDel.Size = New System.Drawing.Size(74, 25)
Me.iDel.Text = "10238"
'
'ToolStripSeparator2
'
Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 28)
'
'iAccount
'
Me.iAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.iAccount.Name = "iAccount"
Me.iAccount.Size = New System.Drawing.Size(265, 28)
'
'MailMenu
'
Me.MailMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mNotReceived, Me.mNeverReceived, Me.mReceiveDel, Me.mReceive, Me.mDel, Me.ToolStripMenuItem1, Me.mSelAll, Me.mSelInv})
Me.MailMenu.Name = "MailMenu"
Me.MailMenu.Size = New System.Drawing.Size(124, 178)
'
'mNotReceived
'
Me.mNotReceived.Name = "mNotReceived"
Me.mNotReceived.Size = New System.Drawing.Size(123, 24)
Me.mNotReceived.Text = "33104"
'
'mNeverReceived
'
Me.mNeverReceived.Name = "mNeverReceived"
Me.mNeverReceived.Size = New System.Drawing.Size(123, 24)
Me.mNeverReceived.Text = "33107"
'
'mReceiveDel
'
Me.mReceiveDel.Name = "mReceiveDel"
Me.mReceiveDel.Size = New System.Drawing.Size(123, 24)
Me.mReceiveDel.Text = "33106"
'
'mReceive
'
Me.mReceive.Name = "mReceive"
Me.mReceive.Size = New System.Drawing.Size(123, 24)
Me.mReceive.Text = "33105"
'
'mDel
'
Me.mDel.Name = "mDel"
Me.mDel.Size = New System.Drawing.Size(123, 24)
Me.mDel.Text = "10238"
'
'ToolStripMenuItem1
'
Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
Me.ToolStripMenuItem1.Size = New System.Drawing.Size(120, 6)
'
'mSelAll
'
Me.mSelAll.Name = "mSelAll"
Me.mSelAll.Size = New System.Drawing.Size(123, 24)
Me.mSelAll.Text = "10110"
'
'mSelInv
'
Me.mSelInv.Name = "mSelInv"
Me.mSelInv.Size = New System.Drawing.Size(123, 24)
Me.mSelInv.Text = "10112"
'
'frmRemote
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(1085, 445)
Me.Controls.Add(Me.ToolBar)
Me.Controls.Add(Me.StatusBar)
Me.Controls.Add(Me.lvItems)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.KeyPreview = True
Me.Location = New System.Drawing.Point(8, 28)
Me.Margin = New System.Windows.Forms.Padding(4)
Me.Name = "frmRemote"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Text = "33100"
Me.StatusBar.ResumeLayout(False)
Me.StatusBar.PerformLayout()
Me.ToolBar.ResumeLayout(False)
Me.ToolBar.PerformLayout()
Me.MailMenu.ResumeLayout(False)
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents iRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents iReceive As System.Windows.Forms.ToolStripButton
    Friend WithEvents iNotReceive As System.Windows.Forms.ToolStripButton
    Friend WithEvents iReceiveDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents iDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents iNeverReceive As System.Windows.Forms.ToolStripButton
    Friend WithEvents iAccount As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents iAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents iNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MailMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mNotReceived As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNeverReceived As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mReceiveDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mReceive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mSelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mSelInv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sServerInfo As System.Windows.Forms.ToolStripStatusLabel
#End Region
End Class
End Namespace

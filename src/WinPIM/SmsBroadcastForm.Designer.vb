Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SmsBroadcastForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewMsgButton = New System.Windows.Forms.ToolStripButton()
        Me.SeparatorAfterNewMsg = New System.Windows.Forms.ToolStripSeparator()
        Me.NewTemplateButton = New System.Windows.Forms.ToolStripButton()
        Me.SeparatorAfterNewTemplate = New System.Windows.Forms.ToolStripSeparator()
        Me.AccountButton = New System.Windows.Forms.ToolStripButton()
        Me.SeparatorAfterAccount = New System.Windows.Forms.ToolStripSeparator()
        Me.SearchTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.SearchButton = New System.Windows.Forms.ToolStripButton()
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.tvSMS = New WinPIM.CountedTreeView()
        Me.MessageList = New WinPIM.SortableListView()
        Me.MessageMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.InfoLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.AccountLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CloseLink = New System.Windows.Forms.LinkLabel()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MainToolStrip.SuspendLayout()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        Me.MessageMenu.SuspendLayout()
        Me.MainStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStrip
        '
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewMsgButton, Me.SeparatorAfterNewMsg, Me.NewTemplateButton, Me.SeparatorAfterNewTemplate, Me.AccountButton, Me.SeparatorAfterAccount, Me.SearchTextBox, Me.SearchButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "ToolStrip1"
        Me.MainToolStrip.Size = New System.Drawing.Size(645, 27)
        Me.MainToolStrip.TabIndex = 0
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'NewMsgButton
        '
        Me.NewMsgButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewMsgButton.Name = "cmdNewMsg"
        Me.NewMsgButton.Size = New System.Drawing.Size(58, 24)
        Me.NewMsgButton.Text = "新短信"
        '
        'SeparatorAfterNewMsg
        '
        Me.SeparatorAfterNewMsg.Name = "ToolStripSeparator1"
        Me.SeparatorAfterNewMsg.Size = New System.Drawing.Size(6, 27)
        '
        'NewTemplateButton
        '
        Me.NewTemplateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewTemplateButton.Name = "cmdNewTemplate"
        Me.NewTemplateButton.Size = New System.Drawing.Size(58, 24)
        Me.NewTemplateButton.Text = "新模板"
        '
        'SeparatorAfterNewTemplate
        '
        Me.SeparatorAfterNewTemplate.Name = "ToolStripSeparator2"
        Me.SeparatorAfterNewTemplate.Size = New System.Drawing.Size(6, 27)
        '
        'AccountButton
        '
        Me.AccountButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AccountButton.Name = "cmdAccount"
        Me.AccountButton.Size = New System.Drawing.Size(43, 24)
        Me.AccountButton.Text = "账户"
        '
        'SeparatorAfterAccount
        '
        Me.SeparatorAfterAccount.Name = "ToolStripSeparator3"
        Me.SeparatorAfterAccount.Size = New System.Drawing.Size(6, 27)
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Name = "txtSearch"
        Me.SearchTextBox.Size = New System.Drawing.Size(120, 27)
        '
        'SearchButton
        '
        Me.SearchButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SearchButton.Name = "cmdSearch"
        Me.SearchButton.Size = New System.Drawing.Size(43, 24)
        Me.SearchButton.Text = "搜索"
        '
        'MainSplitContainer
        '
        Me.MainSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitContainer.Location = New System.Drawing.Point(0, 27)
        Me.MainSplitContainer.Name = "SplitContainer1"
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.Controls.Add(Me.tvSMS)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.Controls.Add(Me.CloseLink)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.MessageList)
        Me.MainSplitContainer.Size = New System.Drawing.Size(645, 398)
        Me.MainSplitContainer.SplitterDistance = 215
        Me.MainSplitContainer.TabIndex = 1
        '
        'tvSMS
        '
        Me.tvSMS.AllowDrop = True
        Me.tvSMS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvSMS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvSMS.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.tvSMS.FullRowSelect = True
        Me.tvSMS.HideSelection = False
        Me.tvSMS.HotTracking = True
        Me.tvSMS.Indent = 20
        Me.tvSMS.Location = New System.Drawing.Point(0, 0)
        Me.tvSMS.Margin = New System.Windows.Forms.Padding(4)
        Me.tvSMS.Name = "tvSMS"
        Me.tvSMS.ShowLines = False
        Me.tvSMS.ShowRootLines = False
        Me.tvSMS.Size = New System.Drawing.Size(215, 398)
        Me.tvSMS.TabIndex = 7
        '
        'MessageList
        '
        Me.MessageList.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.MessageList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MessageList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageList.FullRowSelect = True
        Me.MessageList.Location = New System.Drawing.Point(0, 0)
        Me.MessageList.Name = "lvSMS"
        Me.MessageList.OwnerDraw = True
        Me.MessageList.Size = New System.Drawing.Size(426, 398)
        Me.MessageList.TabIndex = 0
        Me.MessageList.UseCompatibleStateImageBehavior = False
        Me.MessageList.View = System.Windows.Forms.View.Details
        '
        'MessageMenu
        '
        Me.MessageMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MessageMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteMenuItem})
        Me.MessageMenu.Name = "ContextMenuStrip1"
        Me.MessageMenu.Size = New System.Drawing.Size(136, 30)
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "mDel"
        Me.DeleteMenuItem.Size = New System.Drawing.Size(135, 26)
        Me.DeleteMenuItem.Text = "删除(&D)"
        '
        'MainStatusStrip
        '
        Me.MainStatusStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoLabel, Me.AccountLabel})
        Me.MainStatusStrip.Location = New System.Drawing.Point(0, 403)
        Me.MainStatusStrip.Name = "StatusStrip1"
        Me.MainStatusStrip.Size = New System.Drawing.Size(645, 22)
        Me.MainStatusStrip.SizingGrip = False
        Me.MainStatusStrip.TabIndex = 2
        '
        'InfoLabel
        '
        Me.InfoLabel.Name = "lblInfo"
        Me.InfoLabel.Size = New System.Drawing.Size(0, 17)
        '
        'AccountLabel
        '
        Me.AccountLabel.Name = "lblAccount"
        Me.AccountLabel.Size = New System.Drawing.Size(630, 17)
        Me.AccountLabel.Spring = True
        Me.AccountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CloseLink
        '
        Me.CloseLink.AutoSize = True
        Me.CloseLink.Location = New System.Drawing.Point(300, 315)
        Me.CloseLink.Name = "lnkClose"
        Me.CloseLink.Size = New System.Drawing.Size(47, 15)
        Me.CloseLink.TabIndex = 3
        Me.CloseLink.TabStop = True
        Me.CloseLink.Text = "close"
        Me.CloseLink.Visible = False
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 600000
        '
        'SmsBroadcastForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseLink
        Me.ClientSize = New System.Drawing.Size(645, 425)
        Me.Controls.Add(Me.MainStatusStrip)
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Controls.Add(Me.MainToolStrip)
        Me.DoubleBuffered = True
        Me.Name = "frmSMS"
        Me.Text = "短信群发 - 只适用于中国大陆手机"
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.PerformLayout()
        Me.MainSplitContainer.ResumeLayout(False)
        Me.MessageMenu.ResumeLayout(False)
        Me.MainStatusStrip.ResumeLayout(False)
        Me.MainStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents NewMsgButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewTemplateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents AccountButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SeparatorAfterNewMsg As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SeparatorAfterNewTemplate As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SeparatorAfterAccount As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SearchTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SearchButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MessageList As WinPIM.SortableListView
    Friend WithEvents MainStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents AccountLabel As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents tvSMS As WinPIM.CountedTreeView
    Friend WithEvents MessageMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CloseLink As System.Windows.Forms.LinkLabel
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer

End Class
End Namespace

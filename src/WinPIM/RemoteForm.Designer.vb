Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RemoteForm
#Region "Vytvoření formuláře je prováděno pomocí Návrháře Windows Forms "
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	'Form je uvolňován metodou Dispose, která zajistí úklid po formuláři.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Požadováno Návrhářem Windows Forms
	Private components As System.ComponentModel.IContainer
	Public WithEvents lvItems As SortableListView
	#End Region 
	'POZNÁMKA: Následující procedura je požadována Návrhářem Windows Forms
	'Může být upravována pomocí Návrháře Windows Forms.
	'Neupravujte ji pomocí editoru kódu.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RemoteForm))
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.InfoLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ServerInfoLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.AllButton = New System.Windows.Forms.ToolStripButton()
        Me.NewButton = New System.Windows.Forms.ToolStripButton()
        Me.ThirdSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.RunButton = New System.Windows.Forms.ToolStripButton()
        Me.FirstSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.NotReceiveButton = New System.Windows.Forms.ToolStripButton()
        Me.NeverReceiveButton = New System.Windows.Forms.ToolStripButton()
        Me.ReceiveDeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.ReceiveButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.SecondSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.AccountBox = New System.Windows.Forms.ToolStripComboBox()
        Me.DateBox = New System.Windows.Forms.ToolStripComboBox()
        Me.MailContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NotReceivedItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeverReceivedItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiveDeleteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiveItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InvertSelectionItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvItems = New WinPIM.SortableListView()
        Me.StatusBar.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.MailContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoLabel, Me.ServerInfoLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 423)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusBar.Size = New System.Drawing.Size(1085, 22)
        Me.StatusBar.TabIndex = 2
        Me.StatusBar.Text = "StatusStrip1"
        '
        'InfoLabel
        '
        Me.InfoLabel.Name = "sInfo"
        Me.InfoLabel.Size = New System.Drawing.Size(0, 17)
        '
        'ServerInfoLabel
        '
        Me.ServerInfoLabel.Image = My.Resources.Resources.Run
        Me.ServerInfoLabel.Name = "sServerInfo"
        Me.ServerInfoLabel.Size = New System.Drawing.Size(20, 20)
        Me.ServerInfoLabel.Visible = False
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllButton, Me.NewButton, Me.ThirdSeparator, Me.RunButton, Me.FirstSeparator, Me.NotReceiveButton, Me.NeverReceiveButton, Me.ReceiveDeleteButton, Me.ReceiveButton, Me.DeleteButton, Me.SecondSeparator, Me.AccountBox, Me.DateBox})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1085, 28)
        Me.ToolBar.TabIndex = 3
        Me.ToolBar.Text = "ToolStrip1"
        '
        'AllButton
        '
        Me.AllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AllButton.Name = "iAll"
        Me.AllButton.Size = New System.Drawing.Size(58, 25)
        Me.AllButton.Text = "33101"
        '
        'NewButton
        '
        Me.NewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewButton.Name = "iNew"
        Me.NewButton.Size = New System.Drawing.Size(58, 25)
        Me.NewButton.Text = "33102"
        '
        'ThirdSeparator
        '
        Me.ThirdSeparator.Name = "ToolStripSeparator3"
        Me.ThirdSeparator.Size = New System.Drawing.Size(6, 28)
        '
        'RunButton
        '
        Me.RunButton.Image = My.Resources.Resources.Run
        Me.RunButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunButton.Name = "iRun"
        Me.RunButton.Size = New System.Drawing.Size(78, 25)
        Me.RunButton.Text = "33103"
        '
        'FirstSeparator
        '
        Me.FirstSeparator.Name = "ToolStripSeparator1"
        Me.FirstSeparator.Size = New System.Drawing.Size(6, 28)
        '
        'NotReceiveButton
        '
        Me.NotReceiveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.NotReceiveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NotReceiveButton.Name = "iNotReceive"
        Me.NotReceiveButton.Size = New System.Drawing.Size(58, 25)
        Me.NotReceiveButton.Text = "33104"
        '
        'NeverReceiveButton
        '
        Me.NeverReceiveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.NeverReceiveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NeverReceiveButton.Name = "iNeverReceive"
        Me.NeverReceiveButton.Size = New System.Drawing.Size(58, 25)
        Me.NeverReceiveButton.Text = "33107"
        '
        'ReceiveDeleteButton
        '
        Me.ReceiveDeleteButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ReceiveDeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReceiveDeleteButton.Name = "iReceiveDel"
        Me.ReceiveDeleteButton.Size = New System.Drawing.Size(58, 25)
        Me.ReceiveDeleteButton.Text = "33106"
        '
        'ReceiveButton
        '
        Me.ReceiveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ReceiveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReceiveButton.Name = "iReceive"
        Me.ReceiveButton.Size = New System.Drawing.Size(58, 25)
        Me.ReceiveButton.Text = "33105"
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = My.Resources.Resources.Delete
        Me.DeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteButton.Name = "iDel"
        Me.DeleteButton.Size = New System.Drawing.Size(78, 25)
        Me.DeleteButton.Text = "10238"
        '
        'SecondSeparator
        '
        Me.SecondSeparator.Name = "ToolStripSeparator2"
        Me.SecondSeparator.Size = New System.Drawing.Size(6, 28)
        '
        'AccountBox
        '
        Me.AccountBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AccountBox.Name = "iAccount"
        Me.AccountBox.Size = New System.Drawing.Size(265, 28)
        '
        'DateBox
        '
        Me.DateBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateBox.Name = "iDate"
        Me.DateBox.Size = New System.Drawing.Size(140, 28)
        '
        'MailContextMenu
        '
        Me.MailContextMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MailContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NotReceivedItem, Me.NeverReceivedItem, Me.ReceiveDeleteItem, Me.ReceiveItem, Me.DeleteItem, Me.MenuSeparator, Me.SelectAllItem, Me.InvertSelectionItem})
        Me.MailContextMenu.Name = "MailMenu"
        Me.MailContextMenu.Size = New System.Drawing.Size(130, 192)
        '
        'NotReceivedItem
        '
        Me.NotReceivedItem.Name = "mNotReceived"
        Me.NotReceivedItem.Size = New System.Drawing.Size(129, 26)
        Me.NotReceivedItem.Text = "33104"
        '
        'NeverReceivedItem
        '
        Me.NeverReceivedItem.Name = "mNeverReceived"
        Me.NeverReceivedItem.Size = New System.Drawing.Size(129, 26)
        Me.NeverReceivedItem.Text = "33107"
        '
        'ReceiveDeleteItem
        '
        Me.ReceiveDeleteItem.Name = "mReceiveDel"
        Me.ReceiveDeleteItem.Size = New System.Drawing.Size(129, 26)
        Me.ReceiveDeleteItem.Text = "33106"
        '
        'ReceiveItem
        '
        Me.ReceiveItem.Name = "mReceive"
        Me.ReceiveItem.Size = New System.Drawing.Size(129, 26)
        Me.ReceiveItem.Text = "33105"
        '
        'DeleteItem
        '
        Me.DeleteItem.Name = "mDel"
        Me.DeleteItem.Size = New System.Drawing.Size(129, 26)
        Me.DeleteItem.Text = "10238"
        '
        'MenuSeparator
        '
        Me.MenuSeparator.Name = "ToolStripMenuItem1"
        Me.MenuSeparator.Size = New System.Drawing.Size(126, 6)
        '
        'SelectAllItem
        '
        Me.SelectAllItem.Name = "mSelAll"
        Me.SelectAllItem.Size = New System.Drawing.Size(129, 26)
        Me.SelectAllItem.Text = "10110"
        '
        'InvertSelectionItem
        '
        Me.InvertSelectionItem.Name = "mSelInv"
        Me.InvertSelectionItem.Size = New System.Drawing.Size(129, 26)
        Me.InvertSelectionItem.Text = "10112"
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
        'RemoteForm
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
        Me.MailContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
	Friend WithEvents RunButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReceiveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NotReceiveButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents ReceiveDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NeverReceiveButton As System.Windows.Forms.ToolStripButton
	Friend WithEvents AccountBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FirstSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SecondSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AllButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ThirdSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MailContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NotReceivedItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NeverReceivedItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReceiveDeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReceiveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvertSelectionItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ServerInfoLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DateBox As System.Windows.Forms.ToolStripComboBox
End Class
End Namespace

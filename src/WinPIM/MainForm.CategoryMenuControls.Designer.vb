Namespace WinPIM
Partial Friend Class MainForm
	Inherits Divelements.SandRibbon.RibbonForm
	Implements System.Windows.Forms.IMessageFilter
#Region "Windows Form Designer generated code "
	Friend WithEvents DeleteMenuItem2 As Divelements.SandRibbon.MenuItem
	Friend WithEvents EditMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents CountMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents HelpMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents ToolsMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents WindowMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents EmailMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents ExportMenuItem3 As Divelements.SandRibbon.MenuItem
	Friend WithEvents PrintMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents ImportMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents MainRibbonChunk As Divelements.SandRibbon.RibbonChunk
	Friend WithEvents OptionsMenuItem As Divelements.SandRibbon.MenuItem
	Friend WithEvents NameColumnHeader As System.Windows.Forms.ColumnHeader
	Friend WithEvents DateColumnHeader As System.Windows.Forms.ColumnHeader
	Friend WithEvents CategoryMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents CategoryMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents OpenItemMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents SaveItemMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents SaveAsItemMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents CloseItemMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ExitItemMenu As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FirstSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents ContactMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContactEditMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MailCategoryMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents CopyMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PasteMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContactCategoryMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents ContactCategoryMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents SecondSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents SearchMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FilterMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents SortMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FolderContextMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents RefreshMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ThirdSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents HelpAboutMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents HelpContentsMenuItem2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FourthSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents LogoutMenuItem As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents TimerCheck As System.Windows.Forms.Timer
	Friend WithEvents BackupMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FifthSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents SixthSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents SeventhSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents SettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ForwardButton As System.Windows.Forms.Button
	Friend WithEvents BackButton As System.Windows.Forms.Button
	Friend WithEvents StatusLabel2 As System.Windows.Forms.Label
	Friend WithEvents SyncStatusLabel As Divelements.SandRibbon.Label
	Friend WithEvents ApplyButton As Divelements.SandRibbon.Button
	Friend WithEvents RefreshButton As Divelements.SandRibbon.Button
#End Region 
End Class
End Namespace

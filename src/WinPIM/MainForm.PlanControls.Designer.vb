Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
#Region "Windows-Formular-Designer generierter Code "
    Public WithEvents tvFilter As System.Windows.Forms.TreeView
    Friend WithEvents ChunkPanel As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents FirstButton As Divelements.SandRibbon.Button
    Friend WithEvents ReplyAllButton As Divelements.SandRibbon.Button
    Friend WithEvents ForwardButton2 As Divelements.SandRibbon.Button
    Friend WithEvents FirstPopup As Divelements.SandRibbon.Popup
    Friend WithEvents FirstMenuItem As Divelements.SandRibbon.MenuItem
    Public WithEvents lvPlan As SortableListView
    Friend WithEvents FourthButton As Divelements.SandRibbon.Button
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents DropContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FirstMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecondMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThirdMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FifthButton As Divelements.SandRibbon.Button
    Friend WithEvents AppointmentMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FourthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FifthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeventhMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EighthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NinthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TenthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EleventhMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixthButton As Divelements.SandRibbon.Button
    Friend WithEvents AccountPopup As Divelements.SandRibbon.Popup
    Friend WithEvents SecondMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents Progress As Divelements.SandRibbon.ProgressBar
    Friend WithEvents ThirdMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents CalendarCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents SeventhButton As Divelements.SandRibbon.Button
    Friend WithEvents EighthButton As Divelements.SandRibbon.Button
    Friend WithEvents NinthButton As Divelements.SandRibbon.Button
    Public WithEvents lblToday As System.Windows.Forms.Label
    Friend WithEvents DayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TwelfthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThirteenthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FourteenthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FifteenthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixteenthMenuEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeventeenthMenuEntry As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
End Namespace

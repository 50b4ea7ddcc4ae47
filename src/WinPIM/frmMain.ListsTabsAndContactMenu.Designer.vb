Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents lvInfo As WinPIM.SortableListView
    Public WithEvents ImageList2 As System.Windows.Forms.ImageList
    Public WithEvents lvListView As WinPIM.SortableListView
    Public WithEvents lvMail As WinPIM.SortableListView
    Public WithEvents tvTreeView As WinPIM.CountedTreeView
    Public WithEvents tvInfo As WinPIM.CountedTreeView
    Public WithEvents tvMail As WinPIM.CountedTreeView
    Public WithEvents lvTask As WinPIM.SortableListView
    Friend WithEvents RibMain As Divelements.SandRibbon.Ribbon
    Friend WithEvents TabContacts As Divelements.SandRibbon.RibbonTab
    Friend WithEvents RibbonManager1 As Divelements.SandRibbon.RibbonManager
    Friend WithEvents sbStatusBar As Divelements.SandRibbon.StatusBar
    Friend WithEvents RibbonChunk2 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonChunk4 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents TabCalendar As Divelements.SandRibbon.RibbonTab
    Friend WithEvents RibbonChunk5 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents TabTask As Divelements.SandRibbon.RibbonTab
    Friend WithEvents TabNote As Divelements.SandRibbon.RibbonTab
    Friend WithEvents TabMail As Divelements.SandRibbon.RibbonTab
    Friend WithEvents QuickAccessToolBar1 As Divelements.SandRibbon.QuickAccessToolBar
    Friend WithEvents Label2 As Divelements.SandRibbon.Label
    Public WithEvents TimerMail As System.Windows.Forms.Timer
    Friend WithEvents Label3 As Divelements.SandRibbon.Label
    Public WithEvents cTT As System.Windows.Forms.ToolTip
    Friend WithEvents PanelClient As System.Windows.Forms.SplitContainer
    Friend WithEvents Button1 As Divelements.SandRibbon.Button
    Friend WithEvents Button2 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk3 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button3 As Divelements.SandRibbon.Button
    Friend WithEvents Button4 As Divelements.SandRibbon.Button
    Friend WithEvents Button5 As Divelements.SandRibbon.Button
    Friend WithEvents ContactItemMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mContactOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailMerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mTemplateNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mTemplateEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mTemplateMerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCreate As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace

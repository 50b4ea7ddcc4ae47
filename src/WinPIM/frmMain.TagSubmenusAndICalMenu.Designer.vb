Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents vsCalendar As System.Windows.Forms.VScrollBar
    Friend WithEvents Timer_0 As System.Windows.Forms.Timer
    Friend WithEvents picTitle As System.Windows.Forms.PictureBox
    Friend WithEvents vsAllDay As System.Windows.Forms.VScrollBar
    Friend WithEvents mContactTagSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagToday As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagTommorow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagThisWeek As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagNextWeek As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagNoDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagCustomize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactTagDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactTagClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mMailTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagToday As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagTommorow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagThisWeek As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagNextWeek As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagNoDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagCustomize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mMailTagDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailTagClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_47 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Popup_9 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_48 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_49 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonChunk_11 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_32 As Divelements.SandRibbon.Button
    Friend WithEvents iCalMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mICalRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mICalDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mICalStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mICalCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonChunk_12 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_33 As Divelements.SandRibbon.Button
    Friend WithEvents Button_34 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_10 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_50 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_51 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_52 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_53 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_54 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_55 As Divelements.SandRibbon.MenuItem
    Friend WithEvents mMapHome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMapCompany As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMapOther As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMapSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button_35 As Divelements.SandRibbon.Button
    Friend WithEvents MenuItem_56 As Divelements.SandRibbon.MenuItem
    Public WithEvents lvTime As SortableListView
    Friend WithEvents Button_36 As Divelements.SandRibbon.Button
End Class
End Namespace

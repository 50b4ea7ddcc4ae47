Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    Friend WithEvents MenuItem_9 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonChunk_8 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_22 As Divelements.SandRibbon.Button
    Friend WithEvents Button_23 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_4 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_10 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_11 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_12 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Popup_5 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_13 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonChunk_9 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_24 As Divelements.SandRibbon.Button
    Friend WithEvents MenuItem_14 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_15 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_16 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_17 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_18 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_19 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_20 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_21 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_22 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_23 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_24 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_25 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_26 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_27 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_28 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_29 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonChunk_10 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents MenuItem_30 As Divelements.SandRibbon.MenuItem

    Friend WithEvents ColumnHeader_0 As ColumnHeader
    Friend WithEvents ColumnHeader_1 As ColumnHeader
    Friend WithEvents ItemTag As ContextMenuStrip
        Friend WithEvents mTagToday As ToolStripMenuItem
        Friend WithEvents mTagTommorow As ToolStripMenuItem
        Friend WithEvents mTagThisWeek As ToolStripMenuItem
        Friend WithEvents mTagNextWeek As ToolStripMenuItem
        Friend WithEvents mTagNoDate As ToolStripMenuItem
        Friend WithEvents mTagCustomize As ToolStripMenuItem
        Friend WithEvents ToolStripMenuItem9 As ToolStripSeparator
        Friend WithEvents mTagDone As ToolStripMenuItem
    Friend WithEvents mTagClean As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CategoryMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mCatN0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCatN99 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mMailNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mMailSendReceive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNotePrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mFolderNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFolderSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mFolderDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFolderRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFolderSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mFolderProp As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace

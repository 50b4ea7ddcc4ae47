Namespace WinPIM
Partial Class frmMain
	Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents mnuTaskContacts As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuTaskContactsSendAll As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuTimeContactsSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mnuTimeContacts As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuTimeContactsSendAll As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mNoteContactsSep As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mNoteContacts As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mNoteContactsSendAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDragAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDragDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_3 As Divelements.SandRibbon.Label
    Friend WithEvents mFolderCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFolderPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFolderSepClip As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactShortcut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mNoteCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNoteMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNoteShortcut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContactMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mContactNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactBig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCantactPasteSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactProp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactMenu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mNoteNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mNoteRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNoteRefreshSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mNotePaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNotePasteSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mNoteProp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_50 As Divelements.SandRibbon.Button
    Friend WithEvents MenuItem_80 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ContextPopup_0 As Divelements.SandRibbon.ContextPopup
    Friend WithEvents PopupHeading_0 As Divelements.SandRibbon.PopupHeading
    Friend WithEvents MenuItem_81 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_82 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_83 As Divelements.SandRibbon.MenuItem
    Friend WithEvents mSepTaskRefresh As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTaskRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_84 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_85 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_86 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_87 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_88 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_89 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mMailProp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_90 As Divelements.SandRibbon.MenuItem
End Class
End Namespace

Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents mCreateSameCompany As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCreateAppointment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCreateTask As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactClipSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialSP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialSP2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialHP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialHP2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialMP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialMP2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDialBP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFaxS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFaxH As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mGSMMsg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mSMSSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailEmpty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailModule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCopyMail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mWWWS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mMailModuleNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mWWWPersonal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mSendIM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mFaxSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mDialSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mSMSSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mWebSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelPreview As System.Windows.Forms.SplitContainer
    Friend WithEvents NoteItemMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mNoteOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mNoteDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonChunk_4 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_5 As Divelements.SandRibbon.Button
    Friend WithEvents Button_6 As Divelements.SandRibbon.Button
    Friend WithEvents dpNav As System.Windows.Forms.MonthCalendar
    Public WithEvents tvFilter As System.Windows.Forms.TreeView
    Friend WithEvents RibbonChunk_5 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_7 As Divelements.SandRibbon.Button
    Friend WithEvents Button_8 As Divelements.SandRibbon.Button
    Friend WithEvents Button_9 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_0 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_0 As Divelements.SandRibbon.MenuItem
    Public WithEvents lvPlan As WinPIM.SortableListView
    Friend WithEvents Button_10 As Divelements.SandRibbon.Button
    Friend WithEvents PanelFilter As System.Windows.Forms.SplitContainer
    Friend WithEvents DragMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDragMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDragCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDragMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_11 As Divelements.SandRibbon.Button
    Friend WithEvents TaskItemMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTaskAdd As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace

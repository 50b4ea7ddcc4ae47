Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

#Region " Windows Form Designer generated code "

    Friend WithEvents LeftChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents DetailViewButton As Divelements.SandRibbon.Button
    Friend WithEvents ListViewButton As Divelements.SandRibbon.Button
    Friend WithEvents IconViewButton As Divelements.SandRibbon.Button
    Friend WithEvents ContactContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileRecentMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileSaveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditUndoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditRedoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditPasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewZoomMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewListMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewDayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewWeekMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMonthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsOptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsImportMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsExportMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpAboutMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpContentsMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpIndexMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpSearchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactsNewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactsEditMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactsDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TasksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TasksNewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TasksMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NotesMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolsMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContentSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents TaskMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TreeExpandMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeCollapseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents FourthRibbonButton As Divelements.SandRibbon.Button
    Friend WithEvents FifthRibbonButton As Divelements.SandRibbon.Button
    Friend WithEvents Calendar As System.Windows.Forms.MonthCalendar
#End Region

End Class
End Namespace

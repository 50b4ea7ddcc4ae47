' Declares the controls of the main ribbon window as fields of a partial form class that derives
' from the SandRibbon RibbonForm. Every field is declared WithEvents, so methods of this class can
' attach to their events with Handles clauses, and assigning a new control to a field moves those
' handlers to it automatically. No field is created or assigned here.
Imports System.Drawing.Printing
Imports System.Management
Imports Divelements.SandRibbon


Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Unlike most fields here, this one and StatusMenuItem are Windows Forms ToolStrip types
    ''' rather than SandRibbon types, so they raise ToolStrip events and must sit in a ToolStrip
    ''' container, not in a ribbon popup or chunk.
    ''' </summary>
    Friend WithEvents MenuSeparator As ToolStripSeparator
    Friend WithEvents HomeButton As Divelements.SandRibbon.Button
    Friend WithEvents HomeMenuItem As Divelements.SandRibbon.MenuItem
    ''' <summary>
    ''' This list view is Public, while every other field is Friend, so code outside the assembly
    ''' can reach it through a MainForm instance.
    ''' </summary>
    Public WithEvents lvTime As WinPIM.SortableListView
    Friend WithEvents EditNoteButton As Divelements.SandRibbon.Button
    Friend WithEvents SaveMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents PrintMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents PrintButton2 As Divelements.SandRibbon.Button
    Friend WithEvents ExportButton As Divelements.SandRibbon.Button
    Friend WithEvents ImportButton As Divelements.SandRibbon.Button
    Friend WithEvents FilePopup As Divelements.SandRibbon.Popup
    Friend WithEvents ExitMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents NewButton3 As Divelements.SandRibbon.Button
    Friend WithEvents FileChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents DeleteButton As Divelements.SandRibbon.Button
    Friend WithEvents EditPopup As Divelements.SandRibbon.Popup
    Friend WithEvents CutMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents CopyButton As Divelements.SandRibbon.Button
    Friend WithEvents ViewPopup As Divelements.SandRibbon.Popup
    Friend WithEvents ZoomMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents RefreshButton2 As Divelements.SandRibbon.Button
    Friend WithEvents EditChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents DeleteButton2 As Divelements.SandRibbon.Button
    Friend WithEvents RenameButton As Divelements.SandRibbon.Button
    Friend WithEvents CheckToggleButton As Divelements.SandRibbon.Button
    Friend WithEvents ToolsPopup2 As Divelements.SandRibbon.Popup
    Friend WithEvents SettingsMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents HelpMenuItem4 As Divelements.SandRibbon.MenuItem
    Friend WithEvents AboutMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents NotesMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents TasksMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents LanguageMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ReportMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ReportPopup As Divelements.SandRibbon.Popup
    Friend WithEvents ListGroupMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ItemsMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ArchivePopup As Divelements.SandRibbon.Popup
    ''' <summary>
    ''' Being a ToolStripMenuItem, this item belongs in a ToolStrip menu, alongside MenuSeparator,
    ''' not among the SandRibbon menu items around it.
    ''' </summary>
    Friend WithEvents StatusMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackupMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RestoreMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ShortcutMenuItem As Divelements.SandRibbon.MenuItem
End Class

End Namespace

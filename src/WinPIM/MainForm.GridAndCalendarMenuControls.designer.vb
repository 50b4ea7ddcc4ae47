Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents UpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents GridPicture As System.Windows.Forms.PictureBox
    Friend WithEvents OverviewScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents MenuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StripMenuItem102 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem122 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonMenuItem15 As Divelements.SandRibbon.MenuItem
    Friend WithEvents FilePopup2 As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem3 As Divelements.SandRibbon.MenuItem
    Friend WithEvents PrimaryRibbonChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents PrimaryButton As Divelements.SandRibbon.Button
    Friend WithEvents CalendarMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalendarMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalendarSubmenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecondaryRibbonChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents NewButton2 As Divelements.SandRibbon.Button
    Friend WithEvents TertiaryButton As Divelements.SandRibbon.Button
    Friend WithEvents ViewPopup2 As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItem42 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem52 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem62 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem7 As Divelements.SandRibbon.MenuItem
    Friend WithEvents HomeAddressMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents OtherAddressMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents StripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StripMenuItem25 As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace

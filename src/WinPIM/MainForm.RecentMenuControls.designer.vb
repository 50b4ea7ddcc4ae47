Namespace WinPIM
Partial Class MainForm

    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    Friend WithEvents ClickMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButton1 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonMenuItem1 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ContextPopup1 As Divelements.SandRibbon.ContextPopup
    Friend WithEvents PopupHeading1 As Divelements.SandRibbon.PopupHeading
    Friend WithEvents RibbonMenuItem22 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem32 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem4 As Divelements.SandRibbon.MenuItem
    Friend WithEvents SeparatorItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClickMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonMenuItem5 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem6 As Divelements.SandRibbon.MenuItem
    Friend WithEvents PlainRibbonMenuItem1 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem72 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem8 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem9 As Divelements.SandRibbon.MenuItem
    Friend WithEvents SeparatorItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClickMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkedItemsMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem11 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ClickMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClickMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeforePopupMenu1 As Divelements.SandRibbon.Popup
    Friend WithEvents PlainRibbonMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem12 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ChineseButton As Divelements.SandRibbon.Button
    Friend WithEvents MailActionMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents MailMarkMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents NewFolderButton As Divelements.SandRibbon.Button
    Friend WithEvents ClickMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButton4 As Divelements.SandRibbon.Button
    Friend WithEvents IcqMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ClickMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparatorItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PlainMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClickMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClickMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClickMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClickMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparatorItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClickMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonMenuItem162 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem17 As Divelements.SandRibbon.MenuItem
    Friend WithEvents PlainRibbonMenuItem3 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem18 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem19 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem20 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItem21 As Divelements.SandRibbon.MenuItem
End Class
End Namespace

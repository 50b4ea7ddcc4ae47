Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    Friend WithEvents RibbonMenuItemOne As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemTwo As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonHyperlink As Divelements.SandRibbon.Hyperlink
    Friend WithEvents ToolStripMenuItemClickOne As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonButtonOne As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonButtonTwo As Divelements.SandRibbon.Button
    Friend WithEvents RibbonPopup As Divelements.SandRibbon.Popup
    Friend WithEvents LabelMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ToolStripSeparatorOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickTwo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TaskMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickThree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorThree As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AppointmentMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickFour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorFour As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NoteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickFive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickSix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickSeven As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonLabel As Divelements.SandRibbon.Label
    Friend WithEvents ToolStripMenuItemClickEight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickNine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorFive As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparatorSix As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickTen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickEleven As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickTwelve As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorSeven As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparatorEight As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickThirteen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickFourteen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickFifteen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorNine As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuOne As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemClickSixteen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorTen As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickSeventeen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickEighteen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClickNineteen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorEleven As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickTwenty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorTwelve As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickTwentyOne As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuTwo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemClickTwentyTwo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorThirteen As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickTwentyThree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorFourteen As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemClickTwentyFour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorFifteen As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace

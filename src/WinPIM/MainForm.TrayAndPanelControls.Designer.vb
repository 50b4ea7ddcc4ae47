Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents FirstRibbonButton As Divelements.SandRibbon.Button
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuOpenItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TrayExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TraySeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuExitItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuFirstSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuSecondSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuThirdSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuFourthSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuFifthSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuSixthSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RibbonMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents StatusBar As Divelements.SandRibbon.StatusBarStrip
    Friend WithEvents CalendarPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondRibbonButton As Divelements.SandRibbon.Button
    Friend WithEvents FirstRibbonPopup As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItemTwo2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemThree As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemFour As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemFive As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemSix As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemSeven As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemEight As Divelements.SandRibbon.MenuItem
    Friend WithEvents ThirdRibbonButton As Divelements.SandRibbon.Button
    Friend WithEvents SecondRibbonPopup As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItemNine As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemTen As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemEleven As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemTwelve As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemThirteen As Divelements.SandRibbon.MenuItem
    Friend WithEvents RibbonMenuItemFourteen As Divelements.SandRibbon.MenuItem
    Friend WithEvents FourthRibbonButton2 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonMenuItemFifteen As Divelements.SandRibbon.MenuItem
    Friend WithEvents ThirdRibbonPopup As Divelements.SandRibbon.Popup
    Friend WithEvents RibbonMenuItemSixteen As Divelements.SandRibbon.MenuItem
    Friend WithEvents FifthRibbonButton2 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonSeparator As Divelements.SandRibbon.Separator
    Friend WithEvents CanvasView As SortableListView
    Friend WithEvents ListColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DropPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents DayScrollBar As System.Windows.Forms.VScrollBar
End Class
End Namespace

Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents mnuTaskLevel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskSub As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskOutdent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskIndent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_12 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_1 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_1 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ProgressBar_0 As Divelements.SandRibbon.ProgressBar
    Friend WithEvents MenuItem_2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents picCal As PictureBox
    Friend WithEvents Button_13 As Divelements.SandRibbon.Button
    Friend WithEvents Button_14 As Divelements.SandRibbon.Button
    Friend WithEvents Button_15 As Divelements.SandRibbon.Button
    Public WithEvents lblToday As Label
    Friend WithEvents CalendarItemMenu As ContextMenuStrip
    Friend WithEvents mnuTimeNew As ToolStripMenuItem
    Friend WithEvents mnuTimeEdit As ToolStripMenuItem
    Friend WithEvents mnuTimeDel As ToolStripMenuItem
    Friend WithEvents mnuTimeCopy As ToolStripMenuItem
    Friend WithEvents mnuTimeMove As ToolStripMenuItem
    Friend WithEvents mnuTimeToday As ToolStripMenuItem
    Friend WithEvents mnuTimeGoto As ToolStripMenuItem
    Friend WithEvents mnuTimeSend As ToolStripMenuItem
    Friend WithEvents MailItemMenu As ContextMenuStrip
    Friend WithEvents mMailOpen As ToolStripMenuItem
    Friend WithEvents mMailReply As ToolStripMenuItem
    Friend WithEvents mMailReplyAll As ToolStripMenuItem
    Friend WithEvents mMailForward As ToolStripMenuItem
    Friend WithEvents mMailForwardAs As ToolStripMenuItem
    Friend WithEvents mMailRead As ToolStripMenuItem
    Friend WithEvents mMailUnRead As ToolStripMenuItem
    Friend WithEvents mMailDel As ToolStripMenuItem
    Friend WithEvents mMailSpam As ToolStripMenuItem
    Friend WithEvents mMailPrint As ToolStripMenuItem
    Friend WithEvents Button_16 As Divelements.SandRibbon.Button
    Friend WithEvents Button_17 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_2 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_3 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Separator_0 As Divelements.SandRibbon.Separator
    Friend WithEvents RibbonChunk_6 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_18 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk_7 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_19 As Divelements.SandRibbon.Button
    Friend WithEvents Button_20 As Divelements.SandRibbon.Button
    Friend WithEvents Button_21 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_3 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_4 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_5 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_6 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_7 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_8 As Divelements.SandRibbon.MenuItem
End Class
End Namespace

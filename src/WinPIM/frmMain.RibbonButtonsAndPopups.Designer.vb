Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    Friend WithEvents Popup_11 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_57 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_58 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_37 As Divelements.SandRibbon.Button
    Friend WithEvents MenuItem_59 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_60 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_38 As Divelements.SandRibbon.Button
    Friend WithEvents Button_39 As Divelements.SandRibbon.Button
    Friend WithEvents Button_40 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_12 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_61 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_41 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk_13 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_42 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_13 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_62 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_43 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_14 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_63 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_44 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk_14 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_45 As Divelements.SandRibbon.Button
    Friend WithEvents Button_46 As Divelements.SandRibbon.Button
    Friend WithEvents Button_47 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_15 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_64 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_65 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_66 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_67 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_68 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_69 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_70 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Popup_16 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_71 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_72 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Popup_17 As Divelements.SandRibbon.Popup
    Friend WithEvents mMailSendAgain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_73 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_74 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_75 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_76 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_77 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Hyperlink_0 As Divelements.SandRibbon.Hyperlink
    Friend WithEvents mCreateNote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_78 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_48 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk_15 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents Button_49 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_18 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_79 As Divelements.SandRibbon.MenuItem
    Friend WithEvents mNoteClipSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mNoteSend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTaskContactsSep As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace

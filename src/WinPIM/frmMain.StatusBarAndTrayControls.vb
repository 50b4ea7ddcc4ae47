Imports System.Data.SQLite
Imports Rebex.Net
Imports Rebex.Mail
Imports Rebex.Mime.Headers

Imports Microsoft.VisualBasic.FileIO

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region " Controls "

    Friend WithEvents Label_1 As Divelements.SandRibbon.Label
    Friend WithEvents Label_2 As Divelements.SandRibbon.Label
    ''' <summary>
    ''' Its chosen skin is kept as Setting\ColorScheme, which method_9 reads back into the ribbon
    ''' renderer at every login (start or a new sign-in) before ChangeColorScheme applies it.
    ''' </summary>
    Friend WithEvents Button_25 As Divelements.SandRibbon.Button
    Friend WithEvents Button_26 As Divelements.SandRibbon.Button
    ''' <summary>
    ''' Activating it opens frmFinder on tab 5 and runs the finder's search only when
    ''' Setting\RecycleBin is 1. It is also the status bar's drop target: DragOver allows a Move
    ''' only inside its bounds, so a drop elsewhere on the bar does nothing. A drop on it deletes
    ''' the focused tree's or list's selection in the current view (method_421); in view 7 the item
    ''' is chosen by int_3 and int_2, which the task list's item menus set.
    ''' </summary>
    Friend WithEvents Button_27 As Divelements.SandRibbon.Button
    Friend WithEvents RibbonChunk_0 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonChunk_1 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents RibbonChunk_2 As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents QuickAccessToolBar_0 As Divelements.SandRibbon.QuickAccessToolBar

    ''' <summary>
    ''' A NotifyIcon can stay in the notification area after the process ends unless it is hidden or
    ''' disposed first, so its cleanup has to be part of the form's shutdown.
    ''' </summary>
    Friend WithEvents NotifyIcon_0 As NotifyIcon

    Friend WithEvents MenuItem_31 As Divelements.SandRibbon.MenuItem

    Friend WithEvents StatusBarStrip_0 As Divelements.SandRibbon.StatusBarStrip
    Friend WithEvents Button_28 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_6 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_32 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_33 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_34 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_35 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_36 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_37 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_38 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_29 As Divelements.SandRibbon.Button
    Friend WithEvents Popup_7 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_39 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_40 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_41 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_42 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_43 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_44 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_30 As Divelements.SandRibbon.Button
    Friend WithEvents MenuItem_45 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Popup_8 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_46 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Button_31 As Divelements.SandRibbon.Button
    Friend WithEvents Separator_1 As Divelements.SandRibbon.Separator
    Friend WithEvents ColumnHeader_2 As System.Windows.Forms.ColumnHeader

#End Region

End Class
End Namespace

Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ' The search box's popup and its two search items (popup_20_BeforePopup builds them).
    Private popup_20 As Divelements.SandRibbon.Popup
    Private menuItem_94 As Divelements.SandRibbon.MenuItem
    Private menuItem_95 As Divelements.SandRibbon.MenuItem
    Private menu_0 As Divelements.SandRibbon.Menu

#Region "Print"

    ''' <summary>Prints the list of the open module (its print layout in Class5.short_118).</summary>
    Private Sub method_352()
        ' Errors from any step are ignored, so Dispose still runs when the dialog fails.
        On Error Resume Next
        MapViewState()
        My.Forms.frmPrint.ShowDialog()
        My.Forms.frmPrint.Dispose()
    End Sub

    ''' <summary>Prints one note (12) or mail (13), given by its ROWID.</summary>
    Private Sub method_439(ByVal printType As Short, ByVal itemId As Integer)
        On Error Resume Next
        Class5.short_118 = printType
        My.Forms.frmPrint.int_18 = itemId
        My.Forms.frmPrint.ShowDialog()
        My.Forms.frmPrint.Dispose()
    End Sub

#End Region

#Region "Send/receive"

    ''' <summary>
    ''' Sends and receives the mail of the accounts whose address matches sMail ("*" all): bSend
    ''' sends the outbox, bReceive receives. An automatic run (the mail check of TimerCheck) goes
    ''' without showing the window. A run already going is only shown.
    ''' </summary>
    Private Sub method_276(ByVal sMail As String, ByVal bSend As Boolean, ByVal bReceive As Boolean, ByVal bAuto As Boolean)
        If Class5.CheckMailAccount() Then Exit Sub
        If Not bAuto Then My.Forms.FrmSendReceive.Show()
        If My.Forms.FrmSendReceive.bBusy Then Exit Sub
        My.Forms.FrmSendReceive.SendReceiveMail(sMail, bSend, bReceive, 0)
    End Sub

#End Region

End Class
End Namespace

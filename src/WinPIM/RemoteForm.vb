' Lets the user list the messages waiting on a chosen mail account, mark them for receiving,
' skipping or deleting, and then run that plan through MailForm. Load fills AccountBox with the
' usable accounts, then AllButton or NewButton asks MailForm.StartMail to fill lvItems. ListItems
' sets the marks and raises the FormResize flag, which makes closing, switching account or listing
' again ask before the marks are lost. RunButton hands the marks to StartMail with mode 3, and
' SetButtonsEnabled(False) clears the list whenever the view becomes stale. Column widths and
' window state are saved in settings on close and restored on load.
Namespace WinPIM
Partial Friend Class RemoteForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while marks made by ListItems are not yet run. RunButton and SetButtonsEnabled(False)
    ''' clear it; closing, switching account and AllButton/NewButton check it.
    ''' </summary>
    Dim FormResize As Boolean
    ''' <summary>
    ''' AccountBox index before the latest change, used to put the selection back when the user
    ''' cancels a switch.
    ''' </summary>
    Dim iLastAccount As Short
    ''' <summary>
    ''' Column last sorted on; -1 means none yet, so the first header click always counts as a new
    ''' column.
    ''' </summary>
    Dim SortkeyLast As Integer = -1
    Public ReceiveRequested As Boolean
    ''' <summary>
    ''' Maps each AccountBox index to its MailAccountN settings number. For example, if account 2 is
    ''' deleted and account 3 has Type 1, accounts 1 and 4 give {1, 4}.
    ''' </summary>
    Dim MailAccounts() As Short

    Private Sub frmRemote_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles Me.KeyDown
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Turns all six action buttons on or off together and refreshes the count label. Disabling
    ''' also clears the list and the pending-marks flag, because an empty list has nothing left to
    ''' run.
    ''' </summary>
    Public Sub SetButtonsEnabled(xEnabled As Boolean)
        RunButton.Enabled = xEnabled
        ReceiveButton.Enabled = xEnabled
        NotReceiveButton.Enabled = xEnabled
        ReceiveDeleteButton.Enabled = xEnabled
        DeleteButton.Enabled = xEnabled
        NeverReceiveButton.Enabled = xEnabled
        UpdateInfoText()
        If xEnabled = False Then
            FormResize = False
            lvItems.Items.Clear()
        End If
    End Sub

    Public Sub UpdateInfoText()
        ' The label is filled from resource format 30131 with the item count and the value
        ' returned by lvItems.GetNativeMessageResult.
        InfoLabel.Text = ResourceStrings.FormatResString(30131, CStr(lvItems.Items.Count), CStr(lvItems.GetNativeMessageResult()), "")
    End Sub

    Private Sub frmRemote_FormClosing(eventSender As Object, eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Config As String
        Dim icnt As Short
        ' Only a cancel in this prompt stops the close; the widths and window state below are
        ' still saved either way.
        If FormResize = True Then
            If MsgBox(ResourceStrings.LoadResString(33108), CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, MsgBoxStyle)) = MsgBoxResult.Cancel Then
                eventArgs.Cancel = True
            End If
        End If
        ' Each width is turned from pixels into twips and added with a comma separator, giving the
        ' list that Load later splits.
        For icnt = 0 To lvItems.Columns.Count - 1
            AppState.SString(Config, Int(Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsX(lvItems.Columns.Item(icnt).Width)), ",", False)
        Next
        AppState.WriteSettingsString("Setting", "RemoteList", Config)
        ' A minimized state is never stored, so the form is not reopened minimized.
        If Not WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            AppState.WriteSettingsString("Setting", "RemoteWindow", WindowState)
        End If
        ' When the close goes ahead, a mail run that MailForm still marks as MailSending and
        ' MailFirst is stopped, and that form is closed too.
        If Not eventArgs.Cancel AndAlso My.Forms.MailForm.MailSending AndAlso My.Forms.MailForm.MailFirst Then
            My.Forms.MailForm.StopMail()
            My.Forms.MailForm.Close()
        End If
    End Sub

    Private Sub frmRemote_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        Dim icnt As Short
        Dim sServer As String
        Dim FontSize As String
        AppState.MhtBuilder.ResourceLoadFormStrings(CType(Me, Object))
        SetButtonsEnabled(False)
        ' A stored window state that is not a number leaves icnt at 0 (Normal), so a bad setting
        ' falls back to a normal window instead of raising an error.
        On Error Resume Next
        icnt = CShort(AppState.GetSettingsString("Setting", "RemoteWindow", CStr(0)))
        If icnt <> System.Windows.Forms.FormWindowState.Minimized Then
            WindowState = CType(icnt, System.Windows.Forms.FormWindowState)
        End If
        icnt = 1
        On Error GoTo 0
        ' Accounts are numbered from 1 with no gaps; the scan stops at the first MailAccountN that
        ' has an empty Mail value.
        Do Until Len(AppState.GetSettingsString("MailAccount" & CStr(icnt), "Mail", "")) = 0
            ' Deleted accounts are skipped, and so are accounts whose Type is 1.
            If Not Len(AppState.GetSettingsString("MailAccount" & CStr(icnt), "Deleted", "")) = 0 Then
            ElseIf AppState.GetSettingsString("MailAccount" & CStr(icnt), "Type", CStr(0)) <> 1 Then
                sServer = AppState.GetSettingsString("MailAccount" & CStr(icnt), "Mail", "")
                AccountBox.Items.Add(AppState.GetSettingsString("MailAccount" & CStr(icnt), "From", "") & " (" & sServer & ")")
                ' The array grows one entry at a time so that its index matches the AccountBox
                ' item just added.
                ReDim Preserve MailAccounts(AccountBox.Items.Count - 1)
                MailAccounts(AccountBox.Items.Count - 1) = icnt
            End If
            icnt = icnt + 1
        Loop
        ' With no usable account, the user is offered the account editor instead of an empty form.
        If AccountBox.Items.Count = 0 Then
            If MsgBox(ResourceStrings.LoadResString(32040), CType(MsgBoxStyle.YesNo, MsgBoxStyle)) = MsgBoxResult.Yes Then
                AppState.AccountManager.MailAccount(0)
            End If
        Else
            AccountBox.SelectedItem = AccountBox.Items.Item(0)
        End If
        For icnt = 0 To CShort(lvItems.Columns.Count - 1)
            lvItems.Columns.Item(icnt).ImageKey = ""
        Next
        iLastAccount = CShort(AccountBox.SelectedIndex)
        FontSize = AppState.GetSettingsString("Setting", "RemoteList", "")
        Dim ss As Object = Split(FontSize, ",")
        ' This pads the saved widths to five entries. A missing or empty entry takes the default
        ' below; for example "1650,2000" keeps those two widths and gives 5000, 2000 and 1440
        ' twips to the rest.
        ReDim Preserve ss(4)
        With lvItems.Columns
            .Add("", ResourceStrings.LoadResString(32084), CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(CDbl(IIf(ss(0) <> "", ss(0), 1650)))))
            .Add("", ResourceStrings.LoadResString(33007), CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(CDbl(IIf(ss(1) <> "", ss(1), 2000)))))
            .Add("", ResourceStrings.LoadResString(33009), CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(CDbl(IIf(ss(2) <> "", ss(2), 5000)))))
            ' The Date and Number tags on these two columns are attached for the sorting comparer.
            .Add("", ResourceStrings.LoadResString(33010), CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(CDbl(IIf(ss(3) <> "", ss(3), 2000))))).Tag = "Date"
            .Add("", ResourceStrings.LoadResString(32001), CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(CDbl(IIf(ss(4) <> "", ss(4), 1440))))).Tag = "Number"
        End With
        lvItems.GridLines = False
        lvItems.SmallImageList = My.Forms.MainForm.ImageList1
        DateBox.Items.Add(ResourceStrings.LoadResString(60004))
        DateBox.Items.Add(ResourceStrings.LoadResString(60005))
        ' The selection saved by DateBox_SelectedIndexChanged is restored here. The list is not
        ' focused at this point, so this assignment is not written back to settings.
        DateBox.SelectedIndex = CInt(AppState.GetSettingsString("Mail", "RemoteNewMails", "0"))
        frmRemote_Resize(eventSender, eventArgs)
    End Sub

    Private Sub lvItems_ColumnClick(eventSender As Object, eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvItems.ColumnClick
        Dim s As String
        ' The focused item's Name is kept so the view can scroll back to it once the new order is
        ' applied.
        If lvItems.FocusedItem Is Nothing Then
        Else
            s = lvItems.FocusedItem.Name
        End If
        ' Clicking the same column again flips the direction. A new column keeps the current
        ' direction, except that None becomes Ascending.
        If eventArgs.Column = SortkeyLast Then
            If lvItems.SortDirection <> System.Windows.Forms.SortOrder.Ascending Then
                lvItems.SortDirection = System.Windows.Forms.SortOrder.Ascending
            Else
                lvItems.SortDirection = System.Windows.Forms.SortOrder.Descending
            End If
        Else
            SortkeyLast = eventArgs.Column
            If lvItems.SortDirection = System.Windows.Forms.SortOrder.None Then
                lvItems.SortDirection = System.Windows.Forms.SortOrder.Ascending
            End If
        End If
        lvItems.ListViewItemSorter = New WinPIM16.ListViewItemComparer(eventArgs.Column, lvItems.SortDirection, lvItems)
        AppState.ListViewSet(lvItems, CShort(SortkeyLast))
        If s = "" Then
        Else
            lvItems.Items.Item(s).EnsureVisible()
        End If
    End Sub

    Private Sub lvItems_MouseUp(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvItems.MouseUp
        If (eventArgs.Button = System.Windows.Forms.MouseButtons.Right) Then
            MailContextMenu.Show(lvItems, eventArgs.X, eventArgs.Y)
        End If
        ' This runs after every mouse release, so the buttons stay off while the list is empty.
        SetButtonsEnabled((lvItems.Items.Count <> 0))
    End Sub

    Private Sub RunButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles RunButton.Click
        If AppState.CheckBusy() Then Exit Sub
        My.Forms.MailForm.Show()
        Dim sServer As String = AppState.GetSettingsString("MailAccount" & CStr(MailAccounts(AccountBox.SelectedIndex)), "Mail", "")
        ' If a run is already in progress, the marks are left unchanged and nothing new is
        ' started.
        If My.Forms.MailForm.MailSending Then Exit Sub
        FormResize = False
        My.Forms.MailForm.StartMail(sServer, False, True, 3)
    End Sub

    Private Sub ReceiveButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ReceiveButton.Click
        ListItems(eventSender)
    End Sub

    ''' <summary>
    ''' Shared by every mark button and menu item. The sender's caption becomes the text of each
    ''' selected row, with "&amp;&amp;" reduced to one "&amp;" because captions escape ampersands.
    ''' The sender's Name then picks the style: strikeout for mDel and iDel, grey (0x808080) for the
    ''' not-receive and never-receive names, and regular black otherwise.
    ''' </summary>
    Private Sub ListItems(eventSender As Object)
        Dim icnt As Integer
        For icnt = 0 To lvItems.Items.Count - 1
            If lvItems.Items.Item(icnt).Selected = True Then
                lvItems.Items.Item(icnt).Text = Replace(eventSender.text, "&&", "&")
                If eventSender.name = "mDel" Or eventSender.name = "iDel" Then
                    lvItems.Items.Item(icnt).Font = New System.Drawing.Font(lvItems.Items.Item(icnt).Font, System.Drawing.FontStyle.Strikeout)
                Else
                    lvItems.Items.Item(icnt).Font = New System.Drawing.Font(lvItems.Items.Item(icnt).Font, System.Drawing.FontStyle.Regular)
                End If
                Select Case eventSender.Name
                    Case "iNotReceive", "iNeverReceive", "mNotReceived", "mNeverReceived"
                        lvItems.Items.Item(icnt).ForeColor = System.Drawing.ColorTranslator.FromOle(&H808080)
                    Case Else
                        lvItems.Items.Item(icnt).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                End Select
            End If
        Next
        ' The flag is raised even when no row was selected.
        FormResize = True
    End Sub

    Private Sub NotReceiveButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles NotReceiveButton.Click
        ListItems(eventSender)
    End Sub

    Private Sub ReceiveDeleteButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ReceiveDeleteButton.Click
        ListItems(eventSender)
    End Sub

    Private Sub DeleteButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles DeleteButton.Click
        ListItems(eventSender)
    End Sub

    Private Sub NeverReceiveButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles NeverReceiveButton.Click
        ListItems(eventSender)
    End Sub

    Private Sub AccountBox_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles AccountBox.SelectedIndexChanged
        If FormResize = True Then
            If iLastAccount = AccountBox.SelectedIndex Then Exit Sub
            If MsgBox(ResourceStrings.LoadResString(33108), CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, MsgBoxStyle)) = MsgBoxResult.Cancel Then
                AccountBox.SelectedItem = AccountBox.Items(CInt(iLastAccount))
                Exit Sub
            End If
        End If
        ' The listed messages belong to the previous account, so the list is cleared.
        SetButtonsEnabled(False)
        iLastAccount = CShort(AccountBox.SelectedIndex)
    End Sub

    Private Sub AllButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles AllButton.Click
        If AccountBox.Text = "" Then Exit Sub
        Dim sServer As String = AppState.GetSettingsString("MailAccount" & CStr(MailAccounts(AccountBox.SelectedIndex)), "Mail", "")
        If FormResize = True Then
            If MsgBox(ResourceStrings.LoadResString(33108), CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, MsgBoxStyle)) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        My.Forms.MailForm.Show()
        If My.Forms.MailForm.MailSending Then Exit Sub
        ' This public field records whether the list was asked for by AllButton (True) or
        ' NewButton (False).
        ReceiveRequested = True
        SetButtonsEnabled(False)
        ' AllButton starts mode 3's counterpart with mode 1, while NewButton uses mode 2.
        My.Forms.MailForm.StartMail(sServer, False, True, 1)
    End Sub

    Private Sub NewButton_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles NewButton.Click
        If AccountBox.Text = "" Then Exit Sub
        If FormResize = True Then
            If MsgBox(ResourceStrings.LoadResString(33108), CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, MsgBoxStyle)) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        My.Forms.MailForm.Show()
        Dim sServer As String = AppState.GetSettingsString("MailAccount" & CStr(MailAccounts(AccountBox.SelectedIndex)), "Mail", "")
        If My.Forms.MailForm.MailSending Then Exit Sub
        ReceiveRequested = False
        SetButtonsEnabled(False)
        My.Forms.MailForm.StartMail(sServer, False, True, 2)
    End Sub

    Private Sub SelectAllItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles SelectAllItem.Click
        Dim icnt As Integer
        For icnt = 0 To lvItems.Items.Count - 1
            lvItems.Items.Item(icnt).Selected = True
        Next icnt
        UpdateInfoText()
    End Sub

    Private Sub InvertSelectionItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles InvertSelectionItem.Click
        Dim icnt As Integer
        For icnt = 0 To lvItems.Items.Count - 1
            lvItems.Items.Item(icnt).Selected = Not lvItems.Items.Item(icnt).Selected
        Next icnt
        UpdateInfoText()
    End Sub

    Private Sub frmRemote_Resize(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Resize
        With lvItems
            ' The list fills the width of the toolbar and the height between the toolbar and the
            ' status bar.
            .SetBounds(ToolBar.Left, ToolBar.Height + 1, ToolBar.Width, StatusBar.Top - ToolBar.Height() - ToolBar.Top - 1)
        End With
    End Sub

    Private Sub MailContextMenu_Opening(eventSender As System.Object, eventArgs As System.ComponentModel.CancelEventArgs) Handles MailContextMenu.Opening
        ' While the captions are still numeric, the menu's strings have not been loaded from
        ' resources yet. They are loaded here on first opening.
        If IsNumeric(NotReceivedItem.Text) Then
            AppState.MhtBuilder.ResourceLoadMenuStrings(CObj(MailContextMenu))
        End If
    End Sub

    ''' <summary>
    ''' The menu items pass themselves as sender, so ListItems receives their own names and
    ''' captions, such as mNotReceived.
    ''' </summary>
    Private Sub NotReceivedItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles NotReceivedItem.Click
        NotReceiveButton_Click(eventSender, eventArgs)
    End Sub

    Private Sub NeverReceivedItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles NeverReceivedItem.Click
        NeverReceiveButton_Click(eventSender, eventArgs)
    End Sub

    Private Sub ReceiveDeleteItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ReceiveDeleteItem.Click
        ReceiveDeleteButton_Click(eventSender, eventArgs)
    End Sub

    Private Sub ReceiveItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ReceiveItem.Click
        ReceiveButton_Click(eventSender, eventArgs)
    End Sub

    Private Sub DeleteItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles DeleteItem.Click
        DeleteButton_Click(eventSender, eventArgs)
    End Sub

    Private Sub lvItems_SelectAllRequested() Handles lvItems.SelectAllRequested
        SetButtonsEnabled((lvItems.Items.Count <> 0))
    End Sub

    Private Sub DateBox_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles DateBox.SelectedIndexChanged
        ' Only a change made by the user is saved. Changes made in code while the box is not
        ' focused are not written.
        If DateBox.Focused = True Then
            AppState.WriteSettingsString("Mail", "RemoteNewMails", DateBox.SelectedIndex)
        End If
    End Sub
End Class
End Namespace

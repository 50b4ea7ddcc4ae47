' Wires the contact context menu, the mail timer, the mail account menu and drag and drop on the
' plan list to the rest of the main form. Before each ribbon popup opens, its items get their text
' and visibility from the focused contact or from the saved account settings. Most menu
' activations go straight to existing click handlers. The mail timer marks the focused mail as
' read in the local database. For IMAP mail, it puts the host, folder id, uid and flag action into
' form fields and then starts a thread, so those fields must be set before that thread starts.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports WinPIM16
Imports Divelements.SandRibbon

Namespace WinPIM
Partial Friend Class MainForm
    Inherits RibbonForm

    ''' <summary>
    ''' Passed to CopyMessages by RunImapCopy, next to _imapFolderId.
    ''' </summary>
    Private _imapFolder As String
    ''' <summary>
    ''' The timer tick refills this item through SelectMailFolder, then reads IsIMAP and field 28,
    ''' the uid, from it.
    ''' </summary>
    Private _currentMail As DBMail.Item

    ''' <summary>
    ''' Tag holds the ROWID of the mail to mark as read, and it is compared with the focused mail
    ''' row on each tick.
    ''' </summary>
    Public WithEvents TimerMail As System.Windows.Forms.Timer

    Private Sub ConfigureContextMenu(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles ContactContextPopup.BeforePopup
        ' The strings of the popup's first item are reloaded only while CountMenuItem's text is
        ' still numeric. Once that text is no longer numeric, this step is skipped.
        If IsNumeric(CountMenuItem.Text) Then
            AppState.CommonLib.ResourceLoadRibbonStrings(sender.Items(0))
        End If

        Dim id As Integer
        ' With no focused row, a new ContactItem is used, so the field checks below run against a
        ' blank item instead of the last contact.
        If lvListView.FocusedItem Is Nothing Then
            ContactItem = New DBContact.Item
        Else
            ' The row's Name is turned into a numeric id by GetContactId and passed to SetPointer
            ' as a string.
            AppState.GetContactId(lvListView.FocusedItem.Name, id)
            ContactItem.SetPointer(CStr(id))
        End If

        AppState.UpdateHelpMenu(HelpMenuItem)

        ' Seven entries get code 10429 and two get 10430. All of them pass False.
        ApplyContactField(RibbonMenuItem112, 10429, False)
        ApplyContactField(RibbonMenuItem122, 10429, False)
        ApplyContactField(RibbonMenuItem13, 10429, False)
        ApplyContactField(RibbonMenuItem14, 10429, False)
        ApplyContactField(RibbonMenuItem152, 10429, False)
        ApplyContactField(RibbonMenuItem16, 10429, False)
        ApplyContactField(EditMenuItem2, 10429, False)
        ApplyContactField(DeleteMenuItem2, 10430, False)
        ApplyContactField(EditMenuItem, 10430, False)

        MailActionMenuItem.Visible = AppState.MailEnabled
        MailMarkMenuItem.Visible = AppState.MailEnabled
        ' These two visibility settings are replaced further down by checks that also test contact
        ' fields, so those later lines decide the final state.
        PrintMenuItem.Visible = AppState.QqEnabled Or AppState.AllMessengersEnabled
        IcqMenuItem.Visible = (AppState.IcqEnabled Or AppState.AllMessengersEnabled) And AppState.ContactDb.FieldName(6) = "ICQ"

        ' Each address entry's text comes from template 10488 filled with a section name. The
        ' entry is shown only when IsEmptyAddress reports the address for 11, 23 or 55 as not
        ' empty.
        RibbonMenuItem7.Text = ResourceStrings.GetText(10488, ResourceStrings.LoadText(30069), "", "")
        RibbonMenuItem7.Visible = Not ContactItem.IsEmptyAddress(11, False)
        HomeAddressMenuItem.Text = ResourceStrings.GetText(10488, ResourceStrings.LoadText(30068), "", "")
        HomeAddressMenuItem.Visible = Not ContactItem.IsEmptyAddress(23, False)
        OtherAddressMenuItem.Text = ResourceStrings.GetText(10488, ResourceStrings.LoadText(30103), "", "")
        OtherAddressMenuItem.Visible = Not ContactItem.IsEmptyAddress(55, False)

        EmailMenuItem.Visible = ContactItem.GetField(35) <> ""
        ExportMenuItem3.Visible = ContactItem.GetField(10) <> ""

        PrintMenuItem.Text = ResourceStrings.GetText(60025, "&QQ", "", "")
        IcqMenuItem.Text = ResourceStrings.GetText(60025, "I&CQ", "", "")

        ' The QQ entry needs its messenger enabled and field 45 set. The ICQ entry also needs
        ' field 6 named "ICQ". For example, IcqEnabled False, AllMessengersEnabled True, field 6
        ' "123" and FieldName(6) "ICQ" make it visible.
        PrintMenuItem.Visible = (AppState.QqEnabled Or AppState.AllMessengersEnabled) And ContactItem.GetField(45) <> ""
        IcqMenuItem.Visible = (AppState.IcqEnabled Or AppState.AllMessengersEnabled) And ContactItem.GetField(6) <> "" And AppState.ContactDb.FieldName(6) = "ICQ"
    End Sub

    Private Sub RefreshContactMenu(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles ContactPopup.BeforePopup
        RebuildRibbonPopup(sender)
        AppState.UpdateContactMenu(ContactMenuItem2)
    End Sub

    ''' <summary>
    ''' Each handler below passes its own sender and e on unchanged, so the target handler sees the
    ''' context menu item as its sender.
    ''' </summary>
    Private Sub OnContactsAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailMarkMenuItem.Activate
        OnRefreshClick4(sender, e)
    End Sub

    Private Sub OnMailAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailActionMenuItem.Activate
        OnNewSmsClick(sender, e)
    End Sub

    Private Sub OnTaskAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMenuItem.Activate
        OnNameActionAltClick(sender, e)
    End Sub

    Private Sub OnPlanAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMenuItem2.Activate
        OnNameActionClick(sender, e)
    End Sub

    Private Sub OnTimeAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMenuItem2.Activate
        OnDialPhone7Click(sender, e)
    End Sub

    Private Sub OnNoteAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMenuItem16.Activate
        OnDialPhone6Click(sender, e)
    End Sub

    Private Sub OnDetailsAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMenuItem152.Activate
        OnDialPhone5Click(sender, e)
    End Sub

    Private Sub OnEditAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMenuItem14.Activate
        OnDialPhone4Click(sender, e)
    End Sub

    Private Sub OnDeleteAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMenuItem13.Activate
        OnDialPhone3Click(sender, e)
    End Sub

    Private Sub OnExportAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMenuItem122.Activate
        OnDialPhone2Click(sender, e)
    End Sub

    Private Sub OnMoveAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMenuItem112.Activate
        OnDialPhone1Click(sender, e)
    End Sub

    Private Sub OnCopyAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountMenuItem.Activate
        OnMailToClick(sender, e)
    End Sub

    Private Sub OnMarkAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelToggleMenuItem.Activate
        OnPanelToggleClick(sender, e)
    End Sub

    Private Sub OnSyncAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsMenuItem.Activate
        OnSettingsClick(sender, e)
    End Sub

    Private Sub OnRefreshAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailMenuItem.Activate
        OnOpenHomepageClick(sender, e)
    End Sub

    Private Sub OnSearchAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportMenuItem3.Activate
        OnOpenWebsiteClick(sender, e)
    End Sub

    Private Sub OnFilterAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintMenuItem.Activate
        OnOpenQqClick(sender, e)
    End Sub

    Private Sub OnSortAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IcqMenuItem.Activate
        OnOpenIcqClick(sender, e)
    End Sub

    Private Sub OnPrintAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModuleManagementMenuItem.Activate
        OnModuleManagementClick(sender, e)
    End Sub

    ''' <summary>
    ''' Acts only if the focused mail row's Tag equals TimerMail.Tag and the bound panel is tagged
    ''' "Mail_" or "$Mail_" plus that tag. For example, Tag 42 needs BindPanel.Tag "Mail_42" or
    ''' "$Mail_42".
    ''' </summary>
    Private Sub OnMailTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any runtime error, including a missing focused row, jumps to err1, where the error is
        ' cleared and the sub returns.
        On Error GoTo err1

        ' The timer is disabled first, so each time it is armed, the handler runs at most once.
        TimerMail.Enabled = False

        If lvMail.FocusedItem.Tag = TimerMail.Tag And _
        ((AppState.db.BindPanel.Tag = "Mail_" & TimerMail.Tag Or AppState.db.BindPanel.Tag = "$Mail_" & TimerMail.Tag)) Then

            ' The local row gets unread=0 and the list row loses its bold font, so the database
            ' and the view agree.
            AppState.db.Execute("update main set unread=0 where ROWID=" & TimerMail.Tag, True)
            lvMail.FocusedItem.Font = FontChangeBold(lvMail.FocusedItem.Font, False)

            SelectMailFolder(_currentMail, tvMail.SelectedNode.Name, -1)

            ' The IMAP values are stored in form fields because the new thread reads them there. A
            ' later tick can overwrite them while an earlier thread is still running.
            If _currentMail.IsIMAP Then
                _imapHost = AppState.MailManager.GetImapHost()
                _imapFolderId = AppState.MailManager.GetImapFolderId(Nothing)
                _pendingUids = CStr(_currentMail.GetField(28)) 'uid
                ' Flag action 0 is cast in RunImapFlagUpdate to Rebex.Net.ImapFlagAction.
                _imapFlagAction = 0
                Dim thread As New Threading.Thread(AddressOf RunImapFlagUpdate)
                thread.Start()
            End If
        End If

err1:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' A new ImapMailSync is made on each run and used to change the Seen flag of the message with
    ''' uid _pendingUids.
    ''' </summary>
    Private Sub RunImapFlagUpdate()
        Dim mailSync As New ImapMailSync
        mailSync.SetMessageFlags(_imapHost, _pendingUids, CType(_imapFlagAction, Rebex.Net.ImapFlagAction), Rebex.Net.ImapMessageFlags.Seen, _imapFolderId)
    End Sub

    ''' <summary>
    ''' Like the copy routine below, this reads shared fields, so the caller must fill _pendingUids,
    ''' _imapHost and _imapFolderId first.
    ''' </summary>
    Private Sub RunImapMove()
        Dim mailSync As New ImapMailSync
        mailSync.MoveMessages(_pendingUids, _imapHost, _imapFolderId)
    End Sub

    Private Sub RunImapCopy()
        Dim mailSync As New ImapMailSync
        mailSync.CopyMessages(_pendingUids, _imapHost, _imapFolder, _imapFolderId)
    End Sub

    ''' <summary>
    ''' Keeps the first two items of the account menu and rebuilds the rest from sections
    ''' MailAccount1, MailAccount2 and so on.
    ''' </summary>
    Private Sub RebuildAccountMenu(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles AccountPopup.BeforePopup
        RebuildRibbonPopup(sender)

        Dim menu As Divelements.SandRibbon.Menu
        menu = AccountPopup.Items(0)

        ' Items are removed from the end toward index 2, so the indexes still to be removed don't
        ' shift.
        For i As Integer = menu.Items.Count - 1 To 2 Step -1
            menu.Items.RemoveAt(i)
        Next

        Dim i1 As Integer = 1

        ' The loop stops at the first section with an empty Mail value. Sections with a Deleted
        ' value are skipped but still counted, so a later account still appears. For example, Mail
        ' "M" with From "F" shows as "F <M>", and with From empty it shows as "M".
        While AppState.ReadConfig("MailAccount" & i1, "Mail", "") <> ""

            If AppState.ReadConfig("MailAccount" & i1, "Deleted", "") = "" Then
                Dim mnu As New Divelements.SandRibbon.MenuItem
                mnu.Tag = AppState.ReadConfig("MailAccount" & i1, "Mail", "")

                Dim from As String = AppState.ReadConfig("MailAccount" & i1, "From", "")
                If from = "" Then
                    from = mnu.Tag
                Else
                    from = from & " <" & mnu.Tag & ">"
                End If

                mnu.Text = from
                mnu.GroupName = "Account"

                ' The item's Tag holds the Mail value, which OnAccountMenuClick passes to
                ' LoadMailIMAP.
                AddHandler mnu.Activate, AddressOf OnAccountMenuClick
                menu.Items.Add(mnu)
            End If

            i1 = i1 + 1
        End While
    End Sub

    Private Sub OnAccountMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadMailIMAP(sender.Tag, True, True, False)
    End Sub

    Private Sub OnAllMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllAccountsMenuItem.Activate
        ' "*" selects all accounts. It differs from a single account only in the second argument,
        ' which is False here.
        LoadMailIMAP("*", False, True, False)
    End Sub

    Private Sub OnDragDropItems(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvPlan.DragDrop

        ' A locked app ignores the drop.
        If AppState.IsLocked() Then Exit Sub

        Dim ids As String
        Dim id As Integer

        ' In view mode 9, dropped items are scheduled on SelectedDate. Otherwise, selected "Time_"
        ' rows of a focused lvTime are joined by commas and copied. With lvPlan not focused and
        ' _activeMode 1, only _copySourceId is copied.
        If AppState.ViewMode <> 9 Then
            If lvTime.Focused Then
                For i As Integer = 0 To lvTime.Items.Count - 1
                    If lvTime.Items(i).Selected AndAlso lvTime.Items(i).Name Like "Time_*" Then
                        AppState.GetTimeId(lvTime.Items(i).Name, id)
                        AppState.AppendToList(ids, CStr(id), ",", False)
                    End If
                Next
                CopyTimeItems(ids, #12:00:00 PM#)
            ElseIf Not lvPlan.Focused And _activeMode = 1 Then
                CopyTimeItems(CStr(_copySourceId), #12:00:00 PM#)
            End If
        Else
            ScheduleDroppedItems(lvTask, SelectedDate)
        End If

    End Sub

    ''' <summary>
    ''' Makes three passes over the same list: tasks are scheduled directly, contacts get one new
    ''' appointment window each, and mails are scheduled by rowid.
    ''' </summary>
    Private Sub ScheduleDroppedItems(ByVal list As ListView, ByVal startDate As Date)
        Dim ids As String = AppState.GetSelectedIds(list, "Task_*")
        AppState.TaskManager.ScheduleTasks(ids, startDate)

        ids = AppState.GetSelectedIds(list, "Contact_*")
        If ids <> "" Then
            Dim uids() As String
            ' The rowids are quoted for the IN list, so "3,7" becomes "'3','7'". The query result
            ' is split on null characters into uids.
            Dim result As String = AppState.ContactDb.Query("select uid from main where rowid in ('" & Replace(ids, ",", "','") & "')")
            uids = Split(result, vbNullChar)
            For i As Integer = 0 To UBound(uids)
                AppState.AppointmentDb.NewWindow(startDate, uids(i), Date.MinValue, Date.MinValue, "", "", "", False, "")
            Next
        End If

        ids = AppState.GetSelectedIds(list, "Mail_*")
        AppState.MailManager.ScheduleMails(startDate, ids)
    End Sub

    Private Sub OnDragEnterItems(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvPlan.DragEnter
        ' View mode 7 accepts any drag as a copy. Other modes accept only ListViewItem array data.
        If AppState.ViewMode = 7 Then
            e.Effect = DragDropEffects.Copy
            Exit Sub
        End If

        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub OnItemDragStart(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvPlan.ItemDrag
        ' Starting the drag is left to StartListDrag, with the dragged list as sender.
        StartListDrag(sender)
    End Sub

End Class
End Namespace

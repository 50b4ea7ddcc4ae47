' Ribbon and menu commands of the main form: marking, moving and attaching mail, opening options
' and dialogs, calendar navigation, task commands and session restart. Mail commands collect the
' Tag values of the selected mail list rows as row IDs, update the local database, and for
' "folder_*" tree nodes read the matching UIDs. The read-state command passes the folder, account
' number, UIDs and flag action to a worker thread through the private fields below. Options and
' edit dialogs are shown modally, and their results are read before disposal and then applied to
' the lists, calendar and tree views.
#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Divelements.SandRibbon
#End Region

Namespace WinPIM
Partial Class MainForm
    Inherits RibbonForm
    Implements IMessageFilter

#Region "Private fields"

    ''' <summary>
    ''' These four fields pass data to RunImapFlagUpdate on its worker thread, so MarkSelectedMails
    ''' assigns all of them before calling Start.
    ''' </summary>
    Private _imapHost As String
    Private _imapFolderId As Short
    Private _pendingUids As String
    Private _imapFlagAction As Integer
    ''' <summary>
    ''' Set from the "Calendar"/"Tips" setting, where any nonzero value becomes True.
    ''' </summary>
    Private _showCalendarTips As Boolean
    Private _contextPopup As Divelements.SandRibbon.Popup
    Private _popupMenu As Divelements.SandRibbon.Menu

#End Region

#Region "Events"

    ''' <summary>
    ''' MarkAsRead also sets the UnRead column: True writes 1 and False writes 0.
    ''' </summary>
    Private Sub MarkSelectedMails(ByVal MarkAsRead As Boolean)

        Dim i As Integer
        Dim strID As String
        Dim uid As String

        For i = 0 To lvMail.Items.Count() - 1
            If lvMail.Items.Item(i).Selected = True Then
                ' Only rows whose bold state still needs changing are collected, so a row already
                ' in the target state adds no ID and no database write.
                If lvMail.Items.Item(i).Font.Bold = Not MarkAsRead Then

                    If strID <> "" Then
                        strID = strID & ","
                    End If

                    ' Builds a comma-separated list of the row Tags, for example "5,9" for two
                    ' selected rows.
                    strID = strID & lvMail.Items.Item(i).Tag
                    lvMail.Items.Item(i).Font = FontChangeBold(lvMail.Items.Item(i).Font, MarkAsRead)
                End If
            End If
        Next

        If strID <> "" Then
            ' Turns "5,9" into "5','9", which the surrounding quotes in the SQL make into the list
            ' ('5','9').
            strID = Replace(strID, ",", "','")
            lvMail.Refresh()

            AppState.db.Execute("update [main] set UnRead='" & IIf(MarkAsRead, 1, 0) & "' where ROWID in ('" & strID & "')", True)

            If tvMail.SelectedNode.Name Like "folder_*" Then
                'IMAP Supported

                uid = AppState.db.Query("select UID from main where ROWID in ('" & strID & "')")
                ' The query returns its values separated by null characters; these are rewritten
                ' as a comma-separated UID list.
                uid = Replace(uid, vbNullChar, ",")
                Dim Imp As System.Threading.Thread = New System.Threading.Thread(AddressOf RunImapFlagUpdate)

                _imapHost = AppState.MailCache.GetSelectedFolderName()
                _imapFolderId = AppState.MailCache.GetAccountNumber(Nothing)
                _pendingUids = uid

                ' True removes the flag on the server and False adds it, matching the UnRead value
                ' written above.
                _imapFlagAction = IIf(MarkAsRead, Rebex.Net.ImapFlagAction.Remove, Rebex.Net.ImapFlagAction.Add)
                ' Start is called only after all four handoff fields are assigned, so the thread
                ' reads the values from this call.
                Imp.Start()
            End If

            ' Refreshes the selected folder node, then UpdateTitle refreshes the title even when
            ' no row changed.
            AppState.MailCache.RefreshFolderNode(tvMail.SelectedNode)
        End If

        UpdateTitle()
    End Sub

    Private Sub OnMarkReadClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MarkReadButton.Click
        MarkSelectedMails(False)
    End Sub

    Private Sub OnSyncClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyncButton.Click
        HandleEnterKeyAction()
    End Sub

    Private Sub OnMoveMailClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveMailButton.Click
        MoveSelectedMails()
    End Sub

    Private Sub MoveSelectedMails()

        ' Returns early when the selected folder's Tag matches the spam folder pointer.
        If CDbl(tvMail.SelectedNode.Tag) = AppState.db.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.mfSpam) Then Exit Sub
        Dim strSelectedItems As String
        Dim accountNum As Short

        ' The helper returns the selected rows' IDs as a comma-separated string, which is empty
        ' when nothing is selected.
        strSelectedItems = AppState.GetSelectedListViewItemsIDs(lvMail, "")

        If strSelectedItems = "" Then Exit Sub
        strSelectedItems = Replace(strSelectedItems, ",", "','")

        If tvMail.SelectedNode.Name Like "folder_*" Then
            'IMAP Supported
            accountNum = AppState.MailCache.GetAccountNumber(Nothing)
            ' The account number forms the settings section name, so account 2 reads
            ' "MailAccount2".
            AppState.GetUserData("MailAccount" & accountNum, "Map_spam", "")
            AppState.db.Query("select UID from main where ROWID in ('" & strSelectedItems & "')")

        Else
            ' For local folders, the quoted ID list is moved straight into the spam folder.
            AppState.db.Move(strSelectedItems, AppState.db.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.mfSpam), "")
        End If

    End Sub

#End Region

#Region "Form"

    Private Sub OnFormLoad2(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalendarViewButton.Activate

        ' Resets the day, lock and week flags and sets the active tab to -1 before SwitchView(7).
        DayMode = False
        IsLocked = True
        IsWeekView = False
        AppState.gListActiveTab = -1
        SwitchView(7)

    End Sub

    Private Sub LoadWorkHours()

        If GetUserDataFlag("Calendar", "ShowWorkTime", "0") Then
            _startHour = AppState.GetUserData("Calendar", "StartHour", "6")
            ' The stored end hour is reduced by one: the default of 18 gives _endHour 17, so the
            ' range ends with the 17:00 slot.
            _endHour = AppState.GetUserData("Calendar", "EndHour", "18") - 1
        Else
            ' With work time hidden, the full 0–23 range is used.
            _startHour = 0
            _endHour = 23
        End If

    End Sub

    Private Function GetUserDataFlag(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As Boolean
        ' CBool converts the stored string, so the default "0" gives False.
        Return CBool(AppState.GetUserData(Section, Key, DefaultValue))
    End Function

    Private Sub OnOptionsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsButton.Activate

        If _diaryLoaded = False Then AppState.CustomFields.GetFieldCaption()
        OptionsForm.ShowDialog()
        Dim frmNode As System.Windows.Forms.TreeNode
        ' SaveChanges is read before Dispose. Touching the default instance after disposal would
        ' create a new form and lose the value.
        Dim bSave As Boolean = OptionsForm.SaveChanges
        OptionsForm.Dispose()

        If bSave = False Then Exit Sub

        ' Every step below runs only when the dialog reported saved changes.
        LoadWorkHours()

        'Update the grid lines of the lists
        lvListView.GridLines = AppState.GetUserData("ListView", "GridLines", 0)
        lvTask.GridLines = AppState.GetUserData("Task", "GridLines", 1)
        lvInfo.GridLines = AppState.GetUserData("Memo", "GridLines", 0)

        'Display tooltips or not
        If AppState.GetUserData("ListView", "ToolTips", True) = False Then
            ' An empty tooltip string removes the tooltip from the list, and a single space keeps
            ' one registered.
            ContactToolTip.SetToolTip(lvListView, "")
        Else
            ContactToolTip.SetToolTip(lvListView, " ")
        End If

        ' CShort of the setting becomes a Boolean, so 0 turns calendar tips off and any other
        ' value turns them on.
        _showCalendarTips = CShort(AppState.GetUserData("Calendar", "Tips", 1))

        'Set initial calendar settings
        ApplyCalendarSettings()

        'Display tooltips or not
        If AppState.GetUserData("Task", "ToolTips", 1) = False Then
            ContactToolTip.SetToolTip(lvTask, "")
        Else
            ContactToolTip.SetToolTip(lvTask, " ")
        End If
        If AppState.GetUserData("Memo", "ToolTips", 1) = False Then
            ContactToolTip.SetToolTip(lvInfo, "")
        Else
            ContactToolTip.SetToolTip(lvInfo, " ")
        End If

        If _contactsLoaded Then

            ' The Info node is removed when it is switched off or has no name, and added only when
            ' it is not already present.
            If AppState.GetUserData("Memo", "ShowInfo", 0) = False Or AppState.WinPIMInfo.GetInfo("WinPIMInfo", "Name", "") = "" Then
                If tvInfo.Nodes.Find("Info", True).Length > 0 Then tvInfo.Nodes.RemoveByKey("Info")
            Else
                If tvInfo.Nodes.Find("Info", True).Length = 0 Then
                    frmNode = tvInfo.Nodes.Add("Info", AppState.WinPIMInfo.GetInfo("WinPIMInfo", "Name", ""), "Z_BOOKS", "Z_BOOKS")
                    ' The blank child gives the new node something to show when it is expanded.
                    frmNode.Nodes.Add("")
                    frmNode.Expand()
                End If
            End If
        End If

        ' SetUI runs last so the interface reflects all of the settings applied above.
        SetUI()
    End Sub

    Private Sub ApplyCalendarSettings()

        ' A stored value of 1 means Sunday. Other values are shifted by 2 onto the Day enum, so 2
        ' becomes 0 (Monday) and 3 becomes 1 (Tuesday).
        If AppState.FirstDayOfWeek = 1 Then
            Calendar.FirstDayOfWeek = System.Windows.Forms.Day.Sunday
        Else
            Calendar.FirstDayOfWeek = AppState.FirstDayOfWeek - 2
        End If

        Calendar.ShowWeekNumbers = AppState.GetUserData("Calendar", "ShowWeekNumbers", 1)
        ' Sends a message to the month calendar's window handle after the week-number setting
        ' changes.
        AppState.SendMessageByLong(Calendar.Handle.ToInt32, 4126, -1, 0)

        ' The calendar is re-centred only while its panel is visible.
        If CalendarPanel.Visible Then CenterCalendar(Nothing, Nothing)

    End Sub

    Private Sub OnReloadClick(ByVal sender As Object, ByVal e As EventArgs) Handles ReloadButton.Activate

        GoogleSharingMain()
    End Sub

    Private Sub MapViewState()

        ' Maps the active list tab to a reminder tab item: 7→4, 9→9, 11→12, 13→13, and every other
        ' tab to 0.
        Select Case AppState.gListActiveTab
            Case 7
                AppState.gRemindTabItem = 4
            Case 9
                AppState.gRemindTabItem = 9
            Case 11
                AppState.gRemindTabItem = 12
            Case 13
                AppState.gRemindTabItem = 13
            Case Else
                AppState.gRemindTabItem = 0
        End Select

    End Sub

    Private Sub OnShowDialogOneClick(sender As Object, e As System.EventArgs) Handles DialogOneButton.Activate

        SharingOptionsForm.ShowDialog()
        SharingOptionsForm.Dispose()

    End Sub

    Private Sub OnNewEntryClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewEntryButton.Activate

        ' The dialog opens only when the check passes. Source 7 and function 0 are set before
        ' ShowDialog so the form reads them on load.
        If AppState.ConditionalCheck(False, 3) Then
            SettingsForm.TemplateSource = 7
            SettingsForm.TemplateFunction = 0
            SettingsForm.ShowDialog()
        End If

    End Sub

    Private Sub OnEditEntryClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditEntryButton.Activate

        If AppState.ConditionalCheck(False, 0) Then
            ' ReloadList is cleared first, so only a change made during this dialog triggers the
            ' session restart.
            AppState.ReloadList = False
            SettingsForm.TemplateFunction = 8
            SettingsForm.TemplateSource = 0
            SettingsForm.ShowDialog()
            If AppState.ReloadList Then RestartSession("")
        End If
    End Sub

    Private Sub RestartSession(Optional ByVal UserID As String = "")
        ReloadBooks()
        InitializeState()
        ' Later accesses through With LoginForm go to the form's default instance, which is
        ' created again after disposal.
        LoginForm.Dispose()
        With LoginForm
            .IsCancelled = True
            ' From here on, errors are ignored, so a form that fails to close does not stop the
            ' logout sequence.
            On Error Resume Next
            For Each Frm As Form In My.Application.OpenForms
                ' Every open form except "frmMain" is closed and disposed before the main form
                ' hides.
                If Frm.Name <> "frmMain" Then
                    Frm.Close()
                    Frm.Dispose()
                End If
            Next
            Me.Hide()

            ' The layout is saved and the session logged out before the login dialog opens.
            SaveLayoutForView()
            AppState.Session.Logout()
            .ShowLogin()
            .cboUser.TabIndex = 0
            .lblUser.TabIndex = 0
            .TopMost = True
            .ShowDialog()
            .IsCancelled = False
            ' If the login is not accepted, the main form closes, the application shuts down, and
            ' the timer is never restarted.
            If Not .LoginAccepted Then
                Me.Close()
                AppState.ShutDown(False)
                Exit Sub
            End If
            On Error Resume Next
            Me.Show()
            ' The timer is turned back on only after the main form is shown again.
            ToggleTimer(True)
        End With
    End Sub

    Private Sub OnRestartSessionClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestartSessionButton.Activate
        RestartSession("")
    End Sub

    Private Sub OnShowDialogTwoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DialogTwoButton.Activate

        NewUserForm.ShowDialog()
        NewUserForm.Dispose()

    End Sub

    Private Sub OnTodayClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TodayButton.Activate

        ShowDate(Today.Date)

    End Sub

    Private Sub ShowDate(ByVal General As Date)

        ' While locked, only the calendar control's selection moves.
        If IsLocked Then
            Calendar.SelectionStart = General
        ElseIf AppState.gListActiveTab = 7 Then
            ' On the calendar tab, a visible date is either painted as an all-day range or
            ' selected in place; otherwise the whole calendar is redrawn around it.
            If IsDateVisible(General) Then
                If AllDayEvents Then
                    PaintRange(_secondaryGraphics, General, True)
                    Calendar.SelectionStart = General
                Else
                    SelectOtherDate(General, 0)
                End If
            Else
                SelectedDate = General
                DrawCalendar(_bufferGraphics, True, AppState.gListActiveTab = 7, False, False)
            End If
        Else
            ' On any other tab the passed date is stored and selected.
            SelectedDate = General
            Calendar.SelectionStart = General
        End If

    End Sub

    Private Sub OnPickDateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PickDateChunk.ShowFurtherOptions

        Dim tmpDate As Date

        tmpDate = AppState.Appointments.SelectDate(Nothing, "")
        ' A result equal to the default Date (Nothing) leaves the current date unchanged.
        If tmpDate = Nothing Then Exit Sub
        ShowDate(tmpDate)

    End Sub

    Private Sub OnCalendarItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles CalendarItemButton.Activate

        NewContactClick(sender, e)

    End Sub

    Private Sub OnCalendarItemChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CalendarItemChangedButton.Activate

        OpenAsAppointmentClick(sender, e)

    End Sub

    Private Sub OnCalendarItemRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles CalendarItemRemovedButton.Activate

        OpenAsTaskClick(sender, e)

    End Sub

    Private Sub OnNewAppointmentClick(ByVal sender As Object, ByVal e As EventArgs) Handles NewAppointmentButton.Activate

        ' Opens a new appointment for today, with Date.MinValue for both the start and end
        ' arguments.
        AppState.Appointments.NewWindow(Today.Date, "", Date.MinValue, Date.MinValue, "", "", "", False, "")

    End Sub

    Private Sub OnNewEventClick(ByVal sender As Object, ByVal e As EventArgs) Handles NewEventButton.Activate

        AppState.Tasks.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)

    End Sub

    Private Sub OnNewDayEntryClick(ByVal sender As Object, ByVal e As EventArgs) Handles NewDayEntryButton.Activate

        OpenNewWindow(Nothing, 0)

    End Sub

    Private Sub OnNewContactClick2(ByVal sender As Object, ByVal e As EventArgs) Handles NewContactButton.Activate

        AppState.db.NewWindow("", 0, False, Nothing)

    End Sub

    Private Sub OnNewNoteClick(ByVal sender As Object, ByVal e As EventArgs) Handles NewNoteButton.Activate

        ' The new entry's parent ID comes from GetParentTaskId(-1).
        AppState.Tasks.NewWindow("", "", "", AppState.clsTasks.GetParentTaskId(-1), "", #12:00:00 PM#, False)

    End Sub

    Private Sub OnOpenTaskClick(ByVal sender As Object, ByVal e As EventArgs) Handles OpenTaskButton.Activate

        ' Returns early while KeyPressed reports true.
        If AppState.KeyPressed() Then Exit Sub

        If Not lvTask.FocusedItem Is Nothing Then
            ' The focused row's Tag is converted to an integer task ID; with no focused row,
            ' nothing opens.
            AppState.Tasks.NewWindow("", "", "", CInt(lvTask.FocusedItem.Tag), "", #12:00:00 PM#, False)
        End If

    End Sub

    Private Sub OnAttachMailClick(ByVal sender As Object, ByVal e As EventArgs) Handles AttachMailButton.Activate

        Dim sAttachment As String = AppState.GetAttachmentPath()
        Dim i As Integer
        Dim sFilename As String
        Dim sResult As String

        For i = 0 To lvMail.Items.Count - 1

            If lvMail.Items.Item(i).Selected Then

                ' Each selected mail is saved as an .eml file under the attachment path, keyed by
                ' the row Tag.
                sFilename = AppState.MailCache.SaveMailAsEml(CInt(lvMail.Items.Item(i).Tag), sAttachment, "")

                If sResult = "" Then
                Else
                    ' Filenames are joined with null characters, for example "a.eml" & Chr(0) &
                    ' "b.eml".
                    sResult &= Chr(0)
                End If

                sResult &= sFilename

            End If

        Next

        ' The joined list is passed with an "attach=" prefix only when at least one file was
        ' saved.
        If sResult <> "" Then AppState.db.NewWindow("attach=" & sResult, 0, False, Nothing)

    End Sub

    Private Sub OnCompleteTasksClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompleteTasksButton.Activate
        MarkTasksComplete()
    End Sub

    Private Sub MarkTasksComplete()

        Dim i As Integer

        ' Walks every task row by index and marks as expanded each row whose state reports
        ' Collapsed.
        Do While i <> lvTask.Items.Count
            If AppState.clsTasks.GetItemState(i, 0) = TaskListController.ExpandState.Collapsed Then
                AppState.clsTasks.SetTaskAsExpanded(CInt(lvTask.Items(i).Tag), True)
            End If
            i += 1
        Loop

    End Sub

    Private Sub OnSearchClick2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveTaskDownButton.Activate
        MoveFocusedTaskDown()
    End Sub

    Private Sub OnSortClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveTaskUpButton.Activate
        MoveFocusedTaskUp()
    End Sub

    Private Sub OnMoveSelectedClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveSelectedButton.Activate
        MoveSelectedMails()
    End Sub

    Private Sub OnShowDialogThreeClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DialogThreeButton.Activate

        AboutForm.ShowDialog()
        AboutForm.Dispose()

    End Sub

#End Region

#Region "mnuCalendar"

    Private Sub OnPickDateItemClick(ByVal sender As Object, ByVal e As EventArgs)

        OnPickDateClick(sender, e)

    End Sub

    Private Sub OnCalendarPrintClick(ByVal sender As Object, ByVal e As EventArgs) Handles CalendarPrintButton.Activate

        OnMaintenanceClick(sender, e)

    End Sub

    Private Sub OnCalendarExportClick(ByVal sender As Object, ByVal e As EventArgs) Handles CalendarExportButton.Activate

        ImportFileClick(sender, e)

    End Sub

#End Region

#Region "Extended RibbonForm"

    Private Sub OnBeforePopup(ByVal sender As Object, ByVal e As BeforePopupEventArgs)

        ' The menu is built only on the first popup, while the popup is still empty; later popups
        ' reuse the same two items and handlers.
        If _contextPopup.Items.Count = 0 Then

            _firstMenuItem = New Divelements.SandRibbon.MenuItem
            ' Item captions come from the localized string table.
            _firstMenuItem.Text = ResourceStrings.GetNLSString(10490)
            AddHandler _firstMenuItem.Activate, AddressOf SearchBoxTextCommit

            _secondMenuItem = New Divelements.SandRibbon.MenuItem
            _secondMenuItem.Text = ResourceStrings.GetNLSString(10491)
            AddHandler _secondMenuItem.Activate, AddressOf SearchBoxTextValidated

            _popupMenu = New Divelements.SandRibbon.Menu
            _popupMenu.Items.Add(_firstMenuItem)
            _popupMenu.Items.Add(_secondMenuItem)

            _contextPopup.Items.Add(_popupMenu)
        End If

    End Sub

#End Region

End Class
End Namespace

' Wires ribbon menus and buttons of the main form to stored settings, mail windows and item
' actions, and chains the sync sources together. Menu pop-ups read settings with ReadSetting to
' set check marks, and the matching click handlers write the new value back with WriteSetting and
' refresh the affected view. Sync runs as a relay: each SyncCompleted handler starts the next
' source, and a stage runs only when its marker word appears in the status string. Progress from
' two of the sources reaches SyncWorker.ReportProgress. Many item actions first call
' CheckReadOnly, and they find their target through GetSelectedItemId or GetSelectedItemKey.
Imports Divelements.SandRibbon
Imports System.ComponentModel
Imports WinPIM16

Namespace WinPIM
Partial Class MainForm
    Inherits RibbonForm
    Implements IMessageFilter

#Region "Contact Menu"
    Private Sub LoadRecentContactsMenu(sender As Object, e As BeforePopupEventArgs) Handles RecentContactsPopup.BeforePopup
        ' Ribbon strings are loaded for the pop-up only while this item's text is numeric.
        ' LoadTodayDaysMenu uses the same gate.
        If IsNumeric(RibbonMenuItem22.Text) Then MhtBuilder.ResourceLoadRibbonStrings(sender)
        ' The stored value is a bit set with 255 as the fallback argument. SetRecentContactsFlag
        ' reads it with the same fallback, so the check marks and the saved bits agree.
        Dim flags As Integer = ReadSetting("Contact", "Recent_Contacts", 255)
        RibbonMenuItem22.Checked = HasBit(flags, 1)
        RibbonMenuItem32.Checked = HasBit(flags, 2)
        RibbonMenuItem4.Checked = HasBit(flags, 3)
        RibbonMenuItem5.Checked = HasBit(flags, 4)
        ' Bit 5 has no menu item, so the five items map to bits 1, 2, 3, 4 and 6.
        ' SetRecentContactsFlag never changes bit 5, and it keeps whatever value it had.
        RibbonMenuItem6.Checked = HasBit(flags, 6)

        ' The three date items act as a radio group: exactly one is checked when the stored value
        ' is 1, 2 or 3, and none otherwise.
        Dim recentDate As Integer = ReadSetting("Contact", "Recent_Date", 2)
        RibbonMenuItem72.Checked = (recentDate = 1)
        RibbonMenuItem8.Checked = (recentDate = 2)
        RibbonMenuItem9.Checked = (recentDate = 3)
    End Sub
    Private Sub HandleRefreshRequest(sender As Object, e As System.EventArgs) Handles RefreshButton.Click
        RefreshTodayView()
    End Sub

    Private Sub OnRecentContactsOneClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem22.Activate
        ' The check mark is flipped before it is saved, so the new state is what gets stored. The
        ' other contact-bit handlers follow the same order.
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(1, sender.Checked)
    End Sub
    ''' <summary>
    ''' Reads the whole bit set, sets or clears one bit, writes it back and rebuilds the contact
    ''' list, so other bits keep their values. For example, clearing bit 6 of 255 through ClearBit
    ''' leaves the other seven bits set.
    ''' </summary>
    Private Sub SetRecentContactsFlag(ByVal index As Integer, ByVal enabled As Boolean)
        Dim flags As Integer = ReadSetting("Contact", "Recent_Contacts", 255)
        If enabled Then
            SetBit(flags, index)
        Else
            ClearBit(flags, index)
        End If
        WriteSetting("Contact", "Recent_Contacts", flags)
        RefreshContactList()
    End Sub
    Private Sub OnRecentContactsTwoClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem32.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(2, sender.Checked)
    End Sub
    Private Sub OnRecentContactsThreeClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem4.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(3, sender.Checked)
    End Sub
    Private Sub OnRecentContactsFourClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem5.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(4, sender.Checked)
    End Sub
    Private Sub OnRecentContactsSixClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem6.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(6, sender.Checked)
    End Sub
    Private Sub OnRecentDateOneClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem72.Activate
        SetRecentDate(1)
    End Sub
    ''' <summary>
    ''' The date items do not set their own check marks; LoadRecentContactsMenu rebuilds them from
    ''' this stored value on the next pop-up.
    ''' </summary>
    Private Sub SetRecentDate(ByVal value As Integer)
        WriteSetting("Contact", "Recent_Date", value)
        RefreshContactList()
    End Sub
    Private Sub OnRecentDateTwoClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem8.Activate
        SetRecentDate(2)
    End Sub
    Private Sub OnRecentDateThreeClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem9.Activate
        SetRecentDate(3)
    End Sub
#End Region
#Region "Event - cFolderSync"
    ''' <summary>
    ''' First link of the sync relay: the status string is passed unchanged to SecondarySource,
    ''' whose completion is handled by StartOutlookSync.
    ''' </summary>
    Private Sub StartMailSync(ByVal status As String) Handles CloudSync.SyncCompleted
        If CloudSync.HasPendingChanges Then _folderSyncNeeded = True
        SecondarySource.StartSync(status)
    End Sub
    Private Sub ReportMailProgress(ByVal percent As Integer, ByVal message As String) Handles OutlookSync.ProgressChanged
        ' A percent of 0 or less is dropped, so only positive values reach the worker.
        If percent > 0 Then SyncWorker.ReportProgress(percent, message)
    End Sub
    Private Sub ReportFolderProgress(ByVal percent As Integer, ByVal message As String) Handles FolderSync.Progress
        If percent > 0 Then SyncWorker.ReportProgress(percent, message)
    End Sub
    ''' <summary>
    ''' Third link: runs only when the status contains "folder", and every occurrence of that word
    ''' is removed first. For example, "x folder" is passed on as "x ".
    ''' </summary>
    Private Sub StartFolderSync(ByVal status As String) Handles OutlookSync.SyncCompleted
        If InStr(status, "folder") > 0 Then
            status = Replace(status, "folder", "")
            FolderSync.StartSync(status)
        End If
    End Sub
#End Region

    Private Sub OnViewBodyClick(sender As Object, e As System.EventArgs) Handles ViewBodyButton.Click
        Dim viewer As New TextViewerForm
        ' Picks one of three text sources. Module 13 with the toggle checked reads the bound file.
        ' Module 13 with the toggle unchecked uses the focused lvMail item's Tag as the mail id.
        ' Any other module uses _currentMailId.
        If Not (CurrentModule = 13 And CheckToggleButton.Checked) Then
            If CurrentModule <> 13 Then
                MhtBuilder.detectTextEncoding(MailPanel.GetBody(_currentMailId), viewer.ContentText, 10000, False)
            Else
                MhtBuilder.detectTextEncoding(MailPanel.GetBody(lvMail.FocusedItem.Tag), viewer.ContentText, 10000, False)
            End If
        Else
            viewer.ContentText = MhtBuilder.GetFileContent(MailPanel.BindFile, False)
        End If
        viewer.Show()
    End Sub

    Private Sub ShowMailStatus(ByVal itemId As Integer) Handles PrintSource.OnPrint
        ShowEditForm(12, itemId)
    End Sub

    Private Sub OnShowLinkedItemsClick(sender As Object, e As System.EventArgs) Handles LinkedItemsMenuItem.Activate
        ' Stores 0 when the item is currently checked and 1 when it is not, so the value is the
        ' opposite of the current check state. The item's Checked property is not changed here.
        WriteSetting("Mail", "ShowLinkedItems", IIf(LinkedItemsMenuItem.Checked, 0, 1))
        MailPanel.BindPanelShowRelatedItems()
    End Sub

    Private Sub OnNewMeetingClick(sender As Object, e As System.EventArgs) Handles NewMeetingMenuItem.Activate
        Dim endTime, startTime As Date
        ' With the calendar visible, the base time is the selected day plus eight hours. A
        ' selection starting at midnight becomes 08:00.
        If Calendar.Visible Then
            startTime = Calendar.SelectionStart.AddHours(8)
        Else
            startTime = Now
        End If
        ' Moves the start to minute 30 of the same hour and keeps the seconds. For example, 10:10
        ' becomes 10:30 and 10:45 becomes 10:30, so the meeting runs 10:30 to 11:00.
        startTime = startTime.AddMinutes(30 - startTime.Minute)
        endTime = startTime.AddMinutes(30)

        ' Times use the "g" format, which gives the current culture's short date and short time.
        MailPanel.NewWindow("start=" & startTime.ToString("g") & "&end=" & endTime.ToString("g"), 0, False, Nothing)
    End Sub
    Private Sub OnNewMeetingRequested(sender As Object, e As System.EventArgs) Handles NewMeetingButton.Click
        OnNewMeetingClick(Nothing, Nothing)
    End Sub
    Private Sub LoadTodayDaysMenu(sender As Object, e As BeforePopupEventArgs) Handles TodayDaysPopup.BeforePopup
        Dim index As Integer

        Dim daysMenu As Divelements.SandRibbon.Menu = CType(PlainRibbonMenuItem2.Items(0), Divelements.SandRibbon.Menu)
        Dim item As Divelements.SandRibbon.MenuItem

        ' The 15 day entries are added only on the gated first load. The loop below expects
        ' daysMenu to hold at least 15 items.
        If IsNumeric(PlainRibbonMenuItem2.Text) Then
            MhtBuilder.ResourceLoadRibbonStrings(sender.Items(0))
            For index = 1 To 15
                item = New Divelements.SandRibbon.MenuItem
                item.Text = index
                daysMenu.Items.Add(item)
                AddHandler item.Activate, AddressOf OnTodayDaysSelected
            Next
        End If

        For index = 0 To 14
            item = daysMenu.Items(index)
            ' Item at index i is checked when the stored day count equals i + 1, with 5 as the
            ' fallback. For example, a stored 5 checks the item at index 4, whose text is "5".
            item.Checked = CShort(ReadSetting("Setting", "TodayDays", 5)) = index + 1
        Next

        RibbonMenuItem12.Checked = ReadSetting("Task", "ShowNoDueTasks", True)

    End Sub
    Private Sub OnTodayDaysSelected(sender As Object, e As System.EventArgs)
        ' Stores the clicked item's text, "1" to "15", which is the same value LoadTodayDaysMenu
        ' compares with index + 1.
        WriteSetting("Setting", "TodayDays", sender.Text)
        If IsLocked Then RefreshTodayView()
    End Sub
    Private Sub OnShowNoDueTasksClick(sender As Object, e As System.EventArgs) Handles RibbonMenuItem12.Activate
        RibbonMenuItem12.Checked = Not RibbonMenuItem12.Checked
        WriteSetting("Task", "ShowNoDueTasks", RibbonMenuItem12.Checked)
        If IsLocked Then RefreshTodayView()
    End Sub

#Region "Event - cOutlookSync"
    ''' <summary>
    ''' Second link of the relay: it records pending changes in _callDeferred, then runs OutlookSync
    ''' only if the status contains "outlook", with that word removed.
    ''' </summary>
    Private Sub StartOutlookSync(ByVal status As String) Handles SecondarySource.SyncCompleted
        If SecondarySource.HasPendingChanges Then _callDeferred = True
        If InStr(status, "outlook") > 0 Then
            status = Replace(status, "outlook", "")
            OutlookSync.RunSync(1, status)
        End If
    End Sub
#End Region

    Private Sub ShowMainWindow(sender As Object, e As System.EventArgs) Handles ShowMainWindowMenuItem.Activate
        My.MyApplication.FormInstances.OverviewForm.Show()
        My.MyApplication.FormInstances.OverviewForm.BringToFront()
    End Sub
    Private Function GetDocumentPath() As String
        ' Without the toggle checked, an empty string is returned instead of a path.
        If CheckToggleButton.Checked Then
            Return MailPanel.BindDocument.Url.AbsolutePath
        Else
            Return ""
        End If
    End Function

    Private Sub OnSearchClick(sender As Object, e As System.EventArgs) Handles SearchMenuItem.Activate
        My.MyApplication.FormInstances.SearchForm.ShowDialog()
        ' The node list is rebuilt only when the dialog leaves non-empty search text. The form
        ' instance is disposed either way.
        If My.MyApplication.FormInstances.SearchForm.SearchText <> "" Then
            RebuildSearchNodes()
        End If
        My.MyApplication.FormInstances.SearchForm.Dispose()
    End Sub
    Private Sub RebuildSearchNodes()
        Dim staleNodes As New Collection
        ' staleNodes starts as what GetAllNodes collects from the search node's children. Every
        ' entry still in it after the loop below is removed from the tree.
        MhtBuilder.GetAllNodes(NavTree.Nodes("search").Nodes, staleNodes)

        Dim typeKey As String = GetCurrentTypeKey()
        Dim searchGroups As String = ReadSetting(typeKey, "SearchGroup", "")

        If searchGroups <> "" Then
            ' The setting holds groups separated by ";;". Each group needs at least two parts
            ' split by ",;", and its first part must split by ",," into exactly three fields. For
            ' example, "Work,,a,,b,;q" gives the header ["Work","a","b"] and the node key
            ' "searchWork".
            Dim groups As String() = Split(searchGroups, ";;")
            Dim header() As String
            Dim k, index As Integer
            Dim groupParts As String()
            For index = 0 To groups.Length - 1
                groupParts = Split(groups(index), ",;")
                If groupParts.Length > 1 Then
                    header = Split(groupParts(0), ",,")
                    If header.Length = 3 Then
                        If NavTree.Nodes("search").Nodes.ContainsKey("search" & header(0)) Then
                            ' An existing node gets the whole group string as its Tag, and its key
                            ' is removed from staleNodes so that node is kept.
                            NavTree.Nodes("search").Nodes("search" & header(0)).Tag = groups(index)
                            staleNodes.Remove("search" & header(0))
                        Else
                            Dim newNode As TreeNode
                            ' A new node uses the first header field as both its key suffix and
                            ' its text, and "ZSearch" as both of its image keys.
                            newNode = NavTree.Nodes("search").Nodes.Add("search" & header(0), header(0), "ZSearch", "ZSearch")
                            newNode.Tag = groups(index)
                        End If
                    End If
                End If
            Next
        End If

        If staleNodes.Count Then
            Dim staleNode As TreeNode
            For Each staleNode In staleNodes
                staleNode.Remove()
            Next
        End If

        NavTree.Nodes("search").Expand()
    End Sub
    Private Sub OnSearchRequested(sender As Object, e As System.EventArgs) Handles SearchButton.Click
        OnSearchClick(Nothing, Nothing)
    End Sub
    Private Sub OnShowOptionsClick(sender As Object, e As System.EventArgs) Handles OptionsMenuItem.Activate
        If Not CheckReadOnly() Then My.MyApplication.FormInstances.OptionsForm.Show()
    End Sub
    Private Sub OnEmailTaskClick(sender As Object, e As System.EventArgs) Handles EmailTaskButton.Click
        If CheckReadOnly() Then Exit Sub
        Dim body, query As String
        body = vbCrLf & "------------" & vbCrLf & TaskData.GetTaskText(GetSelectedItemKey(3), True)
        query = "subject=" & GetString(32052) & ": " & CombineNames(TaskData.GetField(3), TaskData.GetField(4))
        query &= "&body=" & body
        MailPanel.NewWindow(query, 0, False, Nothing)

    End Sub
    Private Sub OnCalendarTodayClick(sender As Object, e As System.EventArgs) Handles CalendarTodayButton.Click
        If CheckReadOnly() Then Exit Sub
        ItemActions.AddToCalendar(Today, GetSelectedItemId)
    End Sub
    Private Sub OnSendItemClick(sender As Object, e As System.EventArgs) Handles SendItemButton.Click
        If CheckReadOnly() Then Exit Sub
        ItemActions.SendItem(GetSelectedItemId())

    End Sub
    Private Function GetSelectedItemId() As String
        Dim itemId As Integer
        ' Module 7 returns _currentMailId. Every other module parses the focused item's Name in
        ' ActiveListView and fails if nothing is focused.
        If CurrentModule = 7 Then
            Return _currentMailId
        Else
            ParseItemId(ActiveListView.FocusedItem.Name, itemId)
            Return itemId
        End If
    End Function

    Private Sub OnMarkItemClick(sender As Object, e As System.EventArgs) Handles MarkItemButton.Click
        If CheckReadOnly() Then Exit Sub
        ItemActions.MarkItem(GetSelectedItemId())
    End Sub
    Private Sub OnScheduleTodayClick(sender As Object, e As System.EventArgs) Handles ScheduleTodayButton.Click
        If CheckReadOnly() Then Exit Sub
        TaskData.ScheduleTask(GetSelectedItemKey(3), Today)
    End Sub
    ''' <summary>
    ''' Modules 7 and above return a single integer id. Module 7 uses the focused lvPlan item, or,
    ''' when lvPlan lacks focus, the cached id for index 1 or 3. Module 9 uses lvTask. Module 8,
    ''' module 7 with any other index, and modules above 9 return 0. Modules below 7 return what
    ''' GetSelectedKeys gives for lvListView.
    ''' </summary>
    Private Function GetSelectedItemKey(ByVal index As Integer) As String
        Dim itemId As Integer
        Select Case CurrentModule
            Case Is >= 7
                Select Case CurrentModule
                    Case 7
                        If Not lvPlan.Focused Then
                            Select Case index
                                Case 1
                                    itemId = _cachedFirstId
                                Case 3
                                    itemId = _cachedThirdId
                            End Select
                        Else
                            ParseItemId(lvPlan.FocusedItem.Name, itemId)
                        End If
                    Case 8

                    Case 9
                        ParseItemId(lvTask.FocusedItem.Name, itemId)
                End Select
                Return itemId
            Case Else
                Return GetSelectedKeys(lvListView, "")
        End Select
    End Function

    Private Sub OnExportContactClick(sender As Object, e As System.EventArgs) Handles ExportContactButton.Click
        If CheckReadOnly() Then Exit Sub
        Dim fileName, filePath, ids, folder As String
        ids = GetSelectedItemKey(1)

        ' The key string is split on commas, so a single element means one contact is exported.
        Dim idParts() As String = Split(ids, ",")


        folder = GetTempFolder()
        If idParts.Length = 1 Then
            Dim contact As New DBContact.Item(ids)
            ' One contact names the file from contact fields 39 and 22, passed through
            ' GetValidFileName. Several contacts use formatted string 43035 with the count, and
            ' any semicolons are removed.
            fileName = MhtBuilder.GetValidFileName(CombineNames(contact.GetField(39), contact.GetField(22)), "")
        Else
            fileName = Replace(FormatString(43035, idParts.Length, "", ""), ";", "")
        End If
        ' The vCard goes into the temp folder, and the same path is then attached to the new mail
        ' window.
        filePath = folder & fileName & ".vcf"
        ContactExporter.ExportVCard(ids, filePath, True, False, Nothing)

        Dim query As String
        query = "subject=" & GetString(32052) & ": " & fileName
        query &= "&attach=" & filePath

        MailPanel.NewWindow(query, 0, False, Nothing)
    End Sub

    Private Sub OnExpandTasksClick(sender As Object, e As System.EventArgs) Handles ExpandTasksMenuItem.Activate
        ExpandTaskGroups(False, True)
    End Sub
    Private Sub OnCollapseTasksClick(sender As Object, e As System.EventArgs) Handles CollapseTasksMenuItem.Activate
        ExpandTaskGroups(False, False)
    End Sub
    Private Sub OnMonthDefaultZeroClick(sender As Object, e As System.EventArgs) Handles MonthDefaultZeroMenuItem.Activate
        WriteSetting("Calendar", "MonthDefault", 0)
    End Sub
    Private Sub OnMonthDefaultOneClick(sender As Object, e As System.EventArgs) Handles MonthDefaultOneMenuItem.Activate
        WriteSetting("Calendar", "MonthDefault", 1)
    End Sub
    Private Sub OnNewCalendarItemClick(sender As Object, e As System.EventArgs) Handles NewCalendarItemMenuItem.Activate
        OnStartWorkerClick(Nothing, Nothing)
    End Sub
    Private Sub OnDelayedStartup(sender As Object, e As System.EventArgs) Handles DelayedStartupMenuItem.Activate
        ScheduleStartup(Me, 1200)
    End Sub
    Private Sub OnShowSettingsDialogClick(sender As Object, e As System.EventArgs) Handles SettingsDialogMenuItem.Activate
        My.MyApplication.FormInstances.SettingsForm.ShowDialog()
        My.MyApplication.FormInstances.SettingsForm.Dispose()
    End Sub

    Private Sub OnRibbonPopupOpening(sender As Object, e As BeforePopupEventArgs) Handles ToolsPopup.BeforePopup
        ' The popup is rebuilt before RefreshModuleMenu runs, so that refresh works on the rebuilt
        ' items.
        RebuildRibbonPopup(sender)
        RefreshModuleMenu(ToolsPopup)
    End Sub
End Class
End Namespace

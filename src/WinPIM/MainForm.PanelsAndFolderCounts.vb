Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Read only by RefreshView, where it chooses between RebuildFolderTree (True) and
    ''' InitFolderView (False) for modules 6 and below.
    ''' </summary>
    Private _diaryLoaded As Boolean
    Private _planInitialized As Boolean
    Private _ribbonReady As Boolean
    ''' <summary>
    ''' Set to True only at the end of InitInfoView. While it is False, ShowItemDetails does nothing
    ''' and RefreshView builds the info tree from scratch instead of calling RefreshInfoTree.
    ''' </summary>
    Private _contactsLoaded As Boolean
    Private _appointmentsLoaded As Boolean
    ''' <summary>
    ''' While True, LayoutPanels returns at once without moving any control.
    ''' </summary>
    Private _layoutSuspended As Boolean
    ''' <summary>
    ''' LayoutPanels resets this to False each time it lays out the plan module (7).
    ''' </summary>
    Private _hideLunarDates As Boolean
    Private _lastRefreshTime As Date

    Public WithEvents lvInfo As SortableListView
    Public WithEvents lvListView As SortableListView
    Public WithEvents tvInfo As CountedTreeView
    Public WithEvents tvMail As CountedTreeView
    Public WithEvents lvTask As SortableListView
    Friend WithEvents MainRibbon As Divelements.SandRibbon.Ribbon
    Friend WithEvents MainStatusBar As Divelements.SandRibbon.StatusBar
    Friend WithEvents StatusLabel As Divelements.SandRibbon.Label
    Public WithEvents ContactToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MainSplitter As System.Windows.Forms.SplitContainer

    ''' <summary>
    ''' Updates the preview pane and the note buttons for the clicked row. Only selected tree nodes
    ''' named "C_*", "search*", "S_*" or "T_*" count as note views, which are the roots InitInfoView
    ''' adds. forceShow reopens the bind window even when it already shows this item.
    ''' </summary>
    Private Sub ShowItemDetails(ByVal item As ListViewItem, Optional ByVal forceShow As Boolean = False)
        If item Is Nothing Or Not _contactsLoaded Then Exit Sub

        ' Panel2 stays open only for a note view while CheckToggleButton is checked; any other
        ' node, or an unchecked toggle, collapses it.
        Me.ContentSplit.Panel2Collapsed _
          = Not ((tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name Like "search*" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*") And Me.CheckToggleButton.Checked)

        If Not (tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name Like "search*" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*") Then
            Me.NewButton2.Enabled = False
            Me.EditNoteButton.Enabled = False
        Else
            If Me.CheckToggleButton.Checked Then
                ' Leaves the open bind panel alone when its Tag is "Note_" plus this item's Tag,
                ' unless forceShow is True. Without this check, clicking the same row again would
                ' close and reopen it.
                If Not forceShow And Not AppState.Store.BindPanel Is Nothing AndAlso AppState.Store.BindPanel.Tag = "Note_" & item.Tag Then Exit Sub

                Me.ConfirmBindWindowClose()
                ' Only the text before the first "_" in the item's Tag is passed on. A Tag with no
                ' "_" is passed whole.
                Dim tagParts As String() = Split(item.Tag, "_")
                Me.ShowMailInBindWindow(tagParts(0), False)
            End If

            ' The status text is built from resource 30131 with the list's item count and a value
            ' read from the list control.
            Me.SetTruncatedText(ResourceStrings.FormatString(30131, Me.lvInfo.Items.Count, Me.lvInfo.GetNativeMessageResult(), ""))
            Me.NewButton2.Enabled = True
            Me.EditNoteButton.Enabled = True
        End If

        Me.ContentChunk.Visible = False
    End Sub

    Private Sub LayoutPanels()
        On Error Resume Next

        ' With On Error Resume Next, a failing step below is skipped and layout continues with the
        ' next statement. Nothing is laid out before a data path is set.
        If AppState.DataPath = "" Or Me._layoutSuspended Then Exit Sub

        If Me.Calendar.CalendarDimensions.Height > 1 Then Me.Calendar.CalendarDimensions = New Size(1, 1)
        ' ApplyCalendarSettings sends the same message, written there as 4126 decimal, to the
        ' calendar handle.
        AppState.SendMessageByLong(Me.Calendar.Handle, &H101E, -1, 0)

        ' The first Select sizes the left-hand panels for each module. Case 7 and case 9 use the
        ' same geometry, but 9 also collapses the first panel of MainSplitContainer.
        Select Case AppState.CurrentModule
            Case 7 'plan
                Me.CalendarPanel.SetBounds(0, 0, Me.MainSplitter.Panel1.Width, Me.Calendar.Height)
                Me.MainSplitContainer.Panel1Collapsed = False
                Me.MainSplitContainer.Dock = DockStyle.None
                ' Height left between the ribbon and the status bar. For example, a client height
                ' of 700, a ribbon of 150 at top 0 and a status bar of 22 give 528. With a
                ' 160-pixel calendar, the splitter is then placed at y 164 with height 364.
                Dim availableHeight As Integer = Me.ClientRectangle.Height - Me.MainRibbon.Height - Me.MainRibbon.Top - Me.MainStatusBar.Height
                Me.MainSplitContainer.SetBounds(0, Me.CalendarPanel.Height + 4, Me.MainSplitter.Panel1.Width, availableHeight - 4 - Me.CalendarPanel.Height)
            Case 9 'task
                Me.CalendarPanel.SetBounds(0, 0, Me.MainSplitter.Panel1.Width, Me.Calendar.Height)
                Me.MainSplitContainer.Dock = DockStyle.None
                Me.MainSplitContainer.Panel1Collapsed = True
                Dim availableHeight As Integer = Me.ClientRectangle.Height - Me.MainRibbon.Height - Me.MainRibbon.Top - Me.MainStatusBar.Height
                Me.MainSplitContainer.SetBounds(0, Me.CalendarPanel.Height + 4, Me.MainSplitter.Panel1.Width, availableHeight - 4 - Me.CalendarPanel.Height)
            Case 11 'info
                ' The tree moves below the calendar only when ShowDiaryCalendar is non-zero. This
                ' is the same geometry InitInfoView uses when the calendar is shown. CBool turns
                ' "0" into False.
                If CBool(AppState.ReadSetting("Memo", "ShowDiaryCalendar", "0")) Then
                    Me.CalendarPanel.SetBounds(0, 0, Me.MainSplitter.Panel1.Width, Me.Calendar.Height)
                    Me.tvInfo.SetBounds(0, Me.CalendarPanel.Height + 4, Me.MainSplitter.Panel1.Width, Me.MainSplitter.Panel1.Height - 4 - Me.CalendarPanel.Height)
                End If

            Case 13
                Me.MainSplitContainer.Dock = DockStyle.Fill

        End Select

        ' The second Select adjusts the content side. Modules 0 to 6 only repaint the list, and
        ' cases 10 and 13 do nothing.
        Select Case AppState.CurrentModule
            Case 0, 1, 2, 3, 4, 5, 6
                Me.lvListView.Refresh()

            Case 7 'plan
                With Me.CalendarCanvas
                    ' Fills the header label with today's text when it holds fewer than 5
                    ' characters, as on the first layout.
                    If Me.lblToday.Text.Length < 5 Then Me.lblToday.Text = Me.BuildDayTooltip(Today.Date)
                End With

                Me.HeaderPanel.SetBounds(0, 0, Me.ContentSplit.Width, Me.lblToday.Height + 8)
                Me._hideLunarDates = False
                ' Column 1 gets two-thirds of the width left after column 0. For example, a list
                ' 600 wide with column 0 at 60 gives 360. Then FitListViewColumns runs over the
                ' whole list.
                Me.lvTime.Columns(1).Width = (Me.lvTime.Width - Me.lvTime.Columns(0).Width) * 2 / 3
                AppState.FitListViewColumns(Me.lvTime)

            Case 10

            Case 13

        End Select
    End Sub

    ''' <summary>
    ''' Shows the current module. A module's first visit runs its Init method, and later visits only
    ''' reload or refresh it. Cases 11, 13, 9 and 7 are tested before the catch-all "Is &lt;= 6".
    ''' </summary>
    Private Sub RefreshView()
        Select Case AppState.CurrentModule
            Case 11 'Info
                If Not Me._contactsLoaded Then
                    Me.InitInfoView()
                Else
                    Me.RefreshInfoTree(False)
                End If

            Case 13
                If Me._appointmentsLoaded Then
                    Me.ReloadAppointments()
                    Me.RefreshAppointmentView()
                Else
                    Me.InitAppointments()
                End If

            Case 9 'Task
                Me.lvTask.Dock = DockStyle.Fill

                If Not Me._planInitialized Then
                    Me.InitPlan()
                End If

                ' The header is resource 30114 followed by the selected calendar date in
                ' parentheses.
                Me.lvPlan.Columns(0).Text = ResourceStrings.GetString(30114) & " (" & Me.Calendar.SelectionStart.Date & ")"
                ' The stored TasksListView value "0" to "5" picks one of six task filters. Any
                ' other value leaves the list as it is.
                Select Case AppState.ReadSetting("Task", "TasksListView", "0")
                    Case "0"
                        Me.OnTaskStatusAllClicked(Me.NewAppointmentButton, Nothing)
                    Case "1"
                        Me.OnTasksNoDateClicked(Me.NewTaskButton, Nothing)
                    Case "2"
                        Me.OnTaskStatusOpenClicked(Me.NewNoteButton, Nothing)
                    Case "3"
                        Me.OnTasksTodayClicked(Me.NewContactButton, Nothing)
                    Case "4"
                        Me.OnTasksNextWeekClicked(Me.NewMailButton, Nothing)
                    Case "5"
                        Me.OnTasksYesterdayClicked(Me.SyncButton, Nothing)
                End Select


                ' Grid lines and the tooltip are applied only on the first task visit. After that,
                ' OnOptionsClick updates them when options are saved.
                If Not Me._ribbonReady Then
                    Me._ribbonReady = True

                    Me.lvTask.GridLines = CBool(AppState.ReadSetting("Task", "GridLines", "1"))


                    If CBool(AppState.ReadSetting("Task", "ToolTips", "1")) Then
                        Me.ContactToolTip.SetToolTip(Me.lvTask, " ")
                    Else
                        Me.ContactToolTip.SetToolTip(Me.lvTask, "")
                    End If
                End If

            Case 7 ' plan
                If Not Me._planInitialized Then
                    Me.InitPlan()
                End If

                ' tvFilter is reparented into Panel1 on every plan visit, so it fills that panel
                ' wherever it sat before.
                Me.tvFilter.Parent = Me.MainSplitContainer.Panel1
                Me.tvFilter.Dock = DockStyle.Fill
                Me.RefreshPlan()
                Me.lvPlan.Columns(0).Text = ResourceStrings.GetString(30113)
                Me.LoadWorkHours()

            ' Covers modules 0 to 6, and any negative value.
            Case Is <= 6
                If Me._diaryLoaded Then
                    Me.RebuildFolderTree()
                Else
                    Me.InitFolderView()
                End If
        End Select
    End Sub

    'package Mail
    Private Sub AppendFolderCount(ByVal count As Integer, ByVal folderKey As String, ByVal pendingFolders As Collection, ByRef counts As String)
        ' A zero count adds nothing and leaves the folder in pendingFolders. A non-zero count
        ' appends "name<Tab>count" to counts, so counts becomes alternating name and count fields,
        ' and removes the folder from pendingFolders by its Name.
        If count <> 0 Then
            With Me.tvMail.Nodes("folder").Nodes(folderKey)
                AppState.AppendDelimited(counts, .Name & vbTab & count, vbTab, False)

                If pendingFolders.Contains(.Name) Then
                    pendingFolders.Remove(.Name)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Reads the tab-separated pairs built by AppendFolderCount. For example,
    ''' "inbox&lt;Tab&gt;3&lt;Tab&gt;spam&lt;Tab&gt;0" puts " (3)" after the inbox text and leaves
    ''' spam with only its StripCount text. An empty string changes nothing, not even the status
    ''' label.
    ''' </summary>
    Private Sub ApplyFolderCounts(ByVal counts As String)
        Dim index As Integer


        If counts = "" Then Exit Sub

        ' The renames are wrapped in StartBatchUpdate and EndBatchUpdate so the tree is updated as
        ' one batch.
        Me.tvMail.StartBatchUpdate()

        Dim folderNode As System.Windows.Forms.TreeNode
        Dim countParts As String() = Split(counts, vbTab)
        For index = 0 To UBound(countParts) Step 2
            ' Searches all levels by key and takes the first node found with that name.
            folderNode = Me.tvMail.Nodes.Find(countParts(index), True)(0)
            If CDbl(countParts(index + 1)) <= 0 Then
                folderNode.Text = AppState.MailManager.StripCount(folderNode.Text)
            Else
                folderNode.Text = AppState.MailManager.StripCount(folderNode.Text) & " (" & countParts(index + 1) & ")"
            End If
        Next index

        Me.tvMail.EndBatchUpdate()
        ' The unread total in the status bar is refreshed after the folder texts.
        Me.StatusLabel.Text = ResourceStrings.FormatString(32066, AppState.MailManager.GetUnreadCount(), "", "")
    End Sub

    ''' <summary>
    ''' Picks the icon by comparing the node's Tag with folder pointers turned into strings, the
    ''' same form AddMailFolders stores. Outbox and drafts nodes keep their current ImageKey.
    ''' SelectedImageKey always ends up equal to ImageKey.
    ''' </summary>
    Private Sub SetFolderImage(ByRef folderNode As TreeNode)
        Select Case folderNode.Tag
            Case CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Inbox))
                folderNode.ImageKey = "MAIL_IN"
            Case CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Sent))
                folderNode.ImageKey = "MAIL_SENT"
            Case CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Spam))
                folderNode.ImageKey = "SPAM"
            Case CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Deleted))
                folderNode.ImageKey = "MAIL_DELETED"
        End Select

        folderNode.SelectedImageKey = folderNode.ImageKey
    End Sub

    ''' <summary>
    ''' Adds the six standard folders under parentNode. keySuffix keeps the keys distinct between
    ''' parents; for example, "_2" gives "inbox_2". Only the call with an empty suffix selects its
    ''' inbox. Each Tag holds the folder pointer as a string, which SetFolderImage matches.
    ''' </summary>
    Private Sub AddMailFolders(ByRef parentNode As System.Windows.Forms.TreeNode, Optional ByVal keySuffix As String = "")
        With Me.tvMail
            Dim folderNode As System.Windows.Forms.TreeNode

            folderNode = parentNode.Nodes.Add("inbox" & keySuffix, ResourceStrings.GetString(32003), "MAIL_IN", "MAIL_IN")
            folderNode.Tag = CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Inbox))

            If keySuffix = "" Then
                .SelectedNode = folderNode
            End If

            folderNode = parentNode.Nodes.Add("outbox" & keySuffix, ResourceStrings.GetString(32004), "MAIL_OUT", "MAIL_OUT")
            folderNode.Tag = CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Outbox))

            folderNode = parentNode.Nodes.Add("sent" & keySuffix, ResourceStrings.GetString(32005), "MAIL_SENT", "MAIL_SENT")
            folderNode.Tag = CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Sent))

            folderNode = parentNode.Nodes.Add("drafts" & keySuffix, ResourceStrings.GetString(32062), "MAIL_DRAFTS", "MAIL_DRAFTS")
            folderNode.Tag = CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Drafts))

            folderNode = parentNode.Nodes.Add("spam" & keySuffix, ResourceStrings.GetString(32092), "SPAM", "SPAM")
            folderNode.Tag = CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Spam))

            folderNode = parentNode.Nodes.Add("deleted" & keySuffix, ResourceStrings.GetString(32006), "MAIL_DELETED", "MAIL_DELETED")
            folderNode.Tag = CStr(AppState.Store.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Deleted))

            parentNode.Expand()
        End With
    End Sub


    ''' <summary>
    ''' Clears and rebuilds the info tree from the stored settings. The roots it adds are the
    ''' optional Info node, the optional "S_" and "T_" nodes, "C_0" with child "C_1", and "search".
    ''' It then fills them with RefreshInfoTree(True), applies each root's expand setting and marks
    ''' the view as loaded.
    ''' </summary>
    Private Sub InitInfoView()
        Me.lvInfo.Dock = DockStyle.Fill

        Me.PrintPreviewButton.Checked = CBool(AppState.ReadSetting("Memo", "ShowDiaryCalendar", "0"))
        If Me.PrintPreviewButton.Checked Then
            Me.tvInfo.Dock = DockStyle.None
            Me.CalendarPanel.SetBounds(0, 0, Me.MainSplitter.Panel1.Width, Me.Calendar.Height)
            ' The tree sits 4 pixels below the calendar and takes the rest of the panel. For
            ' example, a panel 500 high with a 160-pixel calendar gives y 164 and height 336.
            Me.tvInfo.SetBounds(0, Me.CalendarPanel.Height + 4, Me.MainSplitter.Panel1.Width, Me.MainSplitter.Panel1.Height - 4 - Me.CalendarPanel.Height)
        Else
            Me.tvInfo.Dock = DockStyle.Fill
        End If

        Me.lvInfo.GridLines = CBool(AppState.ReadSetting("Memo", "GridLines", "0"))

        ' The sorter is set before the roots are added.
        Me.tvInfo.TreeViewNodeSorter = New WinPIM16.TreeViewSorter

        With Me.tvInfo
            .Nodes.Clear()

            ' The Info root appears only when ShowInfo is non-zero and a name is stored. That
            ' stored name becomes the node's text.
            If CBool(AppState.ReadSetting("Memo", "ShowInfo", "0")) And AppState.InfoStore.GetInfo("WinPIMInfo", "Name", "") <> "" Then
                Dim bookmark As TreeNode

                bookmark = .Nodes.Add("Info", AppState.InfoStore.GetInfo("WinPIMInfo", "Name", ""), "Z_BOOKS", "Z_BOOKS")
                bookmark.Nodes.Add("")

                If CBool(AppState.ReadSetting("Memo", "InfoExpand", "1")) Then
                    bookmark.Expand()
                End If
            End If


            ' The diary and tag roots default to shown when no setting is stored.
            Me.ShowDiaryButton.Checked = AppState.ParseBoolean(AppState.ReadSetting("Memo", "ShowDiary", True))
            If Me.ShowDiaryButton.Checked Then
                .Nodes.Add("S_", "", "RDiary", "RDiary")
            End If

            Me.ShowTagButton.Checked = AppState.ParseBoolean(AppState.ReadSetting("Memo", "ShowTag", True))
            If Me.ShowTagButton.Checked Then
                .Nodes.Add("T_", "", "Tag", "Tag")
            End If

            Dim groupNode As TreeNode
            Dim searchNode As TreeNode
            ' The group root is tagged 0 and its child "C_1" is tagged 1. Their "C_" names are
            ' what ShowItemDetails treats as note views.
            groupNode = .Nodes.Add("C_0", "", "ANote", "ANote")
            groupNode.Nodes.Add("C_1", "", "ANote", "ANote")
            groupNode.Nodes("C_1").Tag = 1
            groupNode.Tag = 0
            searchNode = .Nodes.Add("search", ResourceStrings.GetString(60009), "ZSearch", "ZSearch")
            searchNode.Tag = ""

            ' Runs only after every root exists. The expand settings below are applied to the
            ' refreshed nodes.
            Me.RefreshInfoTree(True)

            If Me.tvInfo.Nodes.ContainsKey("S_") AndAlso CBool(AppState.ReadSetting("Memo", "DiaryExpand", "1")) Then
                .Nodes("S_").Expand()
            End If

            If Me.tvInfo.Nodes.ContainsKey("T_") AndAlso CBool(AppState.ReadSetting("Memo", "TagExpand", "1")) Then
                .Nodes("T_").Expand()
            End If

            If CBool(AppState.ReadSetting("Memo", "GroupExpand", "1")) Then
                groupNode.Expand()
            End If
        End With

        Me.InitInfoColumns()
        ' The note list starts sorted descending.
        Me.lvInfo.SortDirection = SortOrder.Descending

        If CBool(AppState.ReadSetting("Memo", "ToolTips", "1")) Then
            Me.ContactToolTip.SetToolTip(Me.lvInfo, " ")
        Else
            Me.ContactToolTip.SetToolTip(Me.lvInfo, "")
        End If

        Me.Calendar.ShowWeekNumbers = CBool(AppState.ReadSetting("Calendar", "ShowWeekNumbers", "1"))
        ' Set last, so RefreshView and ShowItemDetails treat the view as ready only once every
        ' step above has run.
        Me._contactsLoaded = True
    End Sub

End Class
End Namespace

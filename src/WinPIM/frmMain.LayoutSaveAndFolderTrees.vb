' Saves and restores the main window's module layouts, and builds the memo and mail folder trees.
' Each module (contacts, calendar, tasks, memos, mail) has a flag (bool_0 to bool_4) that is set
' once its view is set up, and SaveAndCloseModules clears it. Settings go to Class5.smethod_87
' under a section named after the module, and Class5.smethod_86 reads them back with a default.
' Class5.CurrentView selects the module: up to 6 is contacts, 7 calendar, 9 tasks, 11 memos and 13
' mail, matching the section names each branch uses.
Imports System.Web
Imports Rebex.Net
Imports Rebex.Mail

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Handles each module whose flag is set: stores its filters, column layout or tree state, then
    ''' clears the flag. After that it stops send/receive, the background worker and the sync
    ''' objects, and lastly calls UpdateSettings.
    ''' </summary>
    Private Sub SaveAndCloseModules()
        ' With Resume Next, a failing statement is skipped and shutdown continues, for example
        ' when a tree has no selected node.
        On Error Resume Next
        If bool_0 Then
            method_43()
            SaveFolderColumns()
            lvListView.Columns.Clear()
            bool_0 = False
            Class5.smethod_87("Contact", "SelectedNodeKey", tvTreeView.SelectedNode.Name)
        End If
        If bool_1 Then
            Class5.smethod_87("Calendar", "CatFilter", Class5.calendarModule.CategoryFilter)
            Class5.smethod_87("Calendar", "UserFilter", Class5.calendarModule.SharedUsers)
            Class5.smethod_87("Calendar", "URLFilter", Class5.calendarModule.SubscribedCalendars)
            Class5.smethod_87("Calendar", "WeekView", bool_8)
            Class5.smethod_87("Calendar", "DayView", bool_9)
            Class5.smethod_87("Calendar", "TodayView", bool_10)
            bool_1 = False
            ' The calendar worker thread is aborted only after its settings have been stored and
            ' bool_1 cleared.
            thread_2.Abort()
        End If
        If bool_2 Then
            Class5.smethod_87("Task", "CatFilter", Class5.taskModule.CategoryFilter)
            Class5.smethod_87("Task", "UserFilter", Class5.taskModule.UserFilter)
            Dim sColumnsWidth As String = ""
            ' Widths are joined with commas in column order, e.g. "120,80,200", and the columns
            ' are cleared only after all widths have been read.
            For i As Short = 0 To lvTask.Columns.Count - 1
                Class5.AppendDelimited(sColumnsWidth, CStr(lvTask.Columns(i).Width), ",", False)
            Next
            lvTask.Columns.Clear()
            Class5.smethod_87("Task", "ColumnsWidth", sColumnsWidth)
            Class5.smethod_87("Task", "SortIndex", Class5.taskModule.SortKey)
            Class5.smethod_87("Task", "SortOrder", Class5.taskModule.SortDirection)
            bool_2 = False
        End If
        If bool_3 Then
            ' Only group, diary and tag nodes show the memo list columns, so other selections keep
            ' the stored layout as it was.
            If tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*" Then
                SaveMemoColumns()
            End If
            Class5.smethod_87("Memo", "SelectedNodeKey", tvInfo.SelectedNode.Name)
            ' InitMemoTree always adds the "S_" and "C_0" nodes, while "T_" and "Info" are
            ' optional, which is why only those two are checked with ContainsKey.
            Class5.smethod_87("Memo", "DiaryExpand", tvInfo.Nodes("S_").IsExpanded)
            If tvInfo.Nodes.ContainsKey("T_") Then
                Class5.smethod_87("Memo", "TagExpand", tvInfo.Nodes("T_").IsExpanded)
            End If
            Class5.smethod_87("Memo", "GroupExpand", tvInfo.Nodes("C_0").IsExpanded)
            If tvInfo.Nodes.ContainsKey("Info") Then
                Class5.smethod_87("Memo", "InfoExpand", tvInfo.Nodes("Info").IsExpanded)
            End If
            bool_3 = False
        End If
        If bool_4 Then
            SaveMailCcBcc(CInt(tvMail.SelectedNode.Tag))
            Class5.smethod_87("Mail", "CatFilter", Class5.mailModule.CategoryFilter)
            bool_4 = False
            thread_0.Abort()
        End If
        If My.Forms.FrmSendReceive.bBusy Then
            My.Forms.FrmSendReceive.cmdStop_Click()
            Label_3.Visible = False
        End If
        If Class5.bool_18 Then
            If Val(Class5.smethod_86("Notice", "NoticeMode", 1)) = 1 Then
                Class5.smethod_2("WinPIM", "Notice", "Terminate", True)
            End If
        End If
        Class5.bool_18 = False
        ' SaveSetting the value of the dropdown in ribbon, should save before close, divelements can not automatically save this setting
        Class5.smethod_2("WinPIM", "Setting", "RibbonMinimized", RibMain.Minimized)
        Class5.smethod_2("WinPIM", "Setting", "RibbonToolBarPosition", RibMain.ToolBarPosition)
        Class5.common_0.InfoDB.Execute("update main set BusinessAddressCountry='' where ROWID=1", False)
        If BackgroundWorker_1.IsBusy Then
            BackgroundWorker_1.CancelAsync()
            ' DoEvents keeps the message loop running while the worker winds down after
            ' CancelAsync, so anything it posts back to the UI thread can still run before
            ' shutdown goes on.
            Do While BackgroundWorker_1.IsBusy
                Application.DoEvents()
            Loop
            BackgroundWorker_1 = Nothing
        End If
        If CSyncNet_0.bIsBusy Then
            CSyncNet_0.StopSync()
        End If
        If GClass2_0.SyncRunning Then
            GClass2_0.StopSync()
        End If
        If Class14_0._isRunning Then
            Class14_0.Reset()
        End If
        If CFolderSync_0.bIsBusy Then
            CFolderSync_0.StopSync()
        End If
        ' UpdateSettings runs after every module and sync object has been handled, so it sees
        ' their final values.
        Class5.common_0.UpdateSettings()
        TimerCheck.Enabled = False
    End Sub

    ''' <summary>
    ''' Diary nodes ("S_") use keys prefixed "Diary", e.g. "DiaryColumnsWidth", while group and tag
    ''' nodes share the plain "ColumnsWidth" keys. Widths and display order are each stored as a
    ''' comma list, one entry per column.
    ''' </summary>
    Private Sub SaveMemoColumns()
        Dim sColumnsWidth As String
        Dim sColumnsOrder As String
        Dim sPrefix As String

        For i As Integer = 0 To lvInfo.Columns.Count - 1
            Class5.AppendDelimited(sColumnsWidth, CStr(lvInfo.Columns(i).Width), ",", False)
            Class5.AppendDelimited(sColumnsOrder, CStr(lvInfo.Columns(i).DisplayIndex), ",", False)
        Next
        If tvInfo.SelectedNode.Name Like "S_*" Then
            sPrefix = "Diary"
        End If
        Class5.smethod_87("Memo", sPrefix & "ColumnsWidth", sColumnsWidth)
        Class5.smethod_87("Memo", sPrefix & "ColumnsOrder", sColumnsOrder)
        Class5.smethod_87("Memo", sPrefix & "SortIndex", lvInfo.SortColumn)
        Class5.smethod_87("Memo", sPrefix & "SortOrder", lvInfo.SortDirection)
    End Sub

    ''' <summary>
    ''' Mail stores its filter splitter and then falls through to the shared preview keys. Tasks and
    ''' calendar store their two splitters directly and leave sPanelKey empty, so the method returns
    ''' early. Views 8, 10, 12 and above 13 store nothing.
    ''' </summary>
    Private Sub SavePanelSize()
        Dim sPanelKey As String = ""
        Select Case Class5.CurrentView
            Case Is <= 6
                sPanelKey = "Contact"
            Case 11
                sPanelKey = "Memo"
            Case 13
                sPanelKey = "Mail"
                Class5.smethod_87(sPanelKey, "LeftSplitter", PanelFilter.SplitterDistance)
            Case 9
                Class5.smethod_87("Task", "LeftSplitter", PanelFilter.SplitterDistance)
                Class5.smethod_87("Task", "Splitter", PanelClient.SplitterDistance)
            Case 7
                Class5.smethod_87("Calendar", "LeftSplitter", PanelFilter.SplitterDistance)
                Class5.smethod_87("Calendar", "Splitter", PanelClient.SplitterDistance)
        End Select
        If sPanelKey = "" Then Return
        Class5.smethod_87(sPanelKey, "ReadOrientation", PanelPreview.Orientation)
        Class5.smethod_87(sPanelKey, "ReadSplitter", PanelPreview.SplitterDistance)
        ' The preview-window toggle is stored as 1 or 0.
        Class5.smethod_87(sPanelKey, "ReadWindow", IIf(Button_47.Checked, 1, 0))
        Class5.smethod_87(sPanelKey, "Splitter", PanelClient.SplitterDistance)
    End Sub

    ''' <summary>
    ''' Compares height to width against 3:4. A 1920x1080 screen gives 0.5625, which is below 0.75,
    ''' so the result is True. The same screen turned upright gives 1.78, so the result is False.
    ''' </summary>
    Private Function IsRotated() As Boolean
        Dim rScreen As Rectangle = Screen.PrimaryScreen.Bounds
        Return (rScreen.Height / rScreen.Width) < 3 / 4
    End Function

    ''' <summary>
    ''' Applies a stored splitter distance only if it lies strictly between 0 and the container's
    ''' length along the split axis, otherwise it centres the splitter. Example: a horizontal
    ''' container 400 high with a distance of 500 or 0 gets 200.
    ''' </summary>
    Private Sub SetPPPSplitterDistance(ByVal objSplitContainer As SplitContainer, ByVal nDistance As Integer)
        Dim nLength As Integer
        If objSplitContainer.Orientation = Orientation.Horizontal Then
            nLength = objSplitContainer.Height
        Else
            nLength = objSplitContainer.Width
        End If
        If nDistance < nLength And nDistance > 0 Then
            objSplitContainer.SplitterDistance = nDistance
        Else
            objSplitContainer.SplitterDistance = nLength \ 2
        End If
    End Sub

    ''' <summary>
    ''' Enables the current module's action buttons from Class5.bool_3, and for the calendar also
    ''' sets the day, week and today view toggles from bool_8 to bool_10. Button_13 is checked only
    ''' when none of those three is set.
    ''' </summary>
    Private Sub CheckButtonStatus()
        Select Case Class5.CurrentView
            Case Is <= 6
                Button_0.Enabled = Class5.bool_3
            Case 9
                Button_38.Enabled = Class5.bool_3
                Button_11.Enabled = Class5.bool_3
                Button_19.Enabled = Class5.bool_3
                Button_20.Enabled = Class5.bool_3
            Case 7
                Button_41.Enabled = Class5.bool_3
                Button_16.Checked = bool_10
                Button_15.Checked = bool_9
                Button_14.Checked = bool_8
                Button_13.Checked = Not (bool_10 Or bool_8 Or bool_9)
            Case 13
                Button_40.Enabled = Class5.bool_3
                Button_7.Enabled = Class5.bool_3
                Button_8.Enabled = Class5.bool_3
                Button_9.Enabled = Class5.bool_3
                Button_43.Enabled = Class5.bool_3
                Button_10.Enabled = Class5.bool_3
                Button_12.Enabled = Class5.bool_3
            Case 11
                Button_39.Enabled = Class5.bool_3
        End Select
        Button_1.Enabled = Class5.bool_3
        Button_21.Enabled = Class5.bool_3
        Button_42.Enabled = Class5.bool_3

        Button_41.Enabled = Class5.bool_3
    End Sub

    Private Sub ShowSelectedInfo(ByVal lviItem As ListViewItem, Optional ByVal bForce As Boolean = False)
        ' bool_3 is set only at the end of InitMemoTree, so nothing happens until the memo tree
        ' exists.
        If lviItem Is Nothing Or Not bool_3 Then Return

        ' The preview pane opens only for group, search, diary or tag nodes, and only while
        ' Button_47 is checked.
        PanelPreview.Panel2Collapsed = Not ((CStr(tvInfo.SelectedNode.Name) Like "C_*" Or CStr(tvInfo.SelectedNode.Name) = "search" Or CStr(tvInfo.SelectedNode.Name) Like "S_*" Or CStr(tvInfo.SelectedNode.Name) Like "T_*") And Button_47.Checked)

        If Not (CStr(tvInfo.SelectedNode.Name) Like "C_*" Or CStr(tvInfo.SelectedNode.Name) = "search" Or CStr(tvInfo.SelectedNode.Name) Like "S_*" Or CStr(tvInfo.SelectedNode.Name) Like "T_*") Then
            Button_33.Enabled = False
            Button_37.Enabled = False
        Else
            If Button_47.Checked Then
                ' Skips rebinding when the bound panel already shows this note, i.e. its tag is
                ' "Note_" plus the item's tag, unless bForce is set.
                If Not bForce And Not Class5.dbmail_0.BindPanel Is Nothing AndAlso Class5.dbmail_0.BindPanel.Tag = "Note_" & lviItem.Tag Then Return
                ExitBindView()
                ' The note id is the part of the item tag before the first underscore, e.g. "42_3"
                ' gives 42.
                Dim strArray() As String = Split(CStr(lviItem.Tag), "_")
                ShowMailInBindWindow(CInt(strArray(0)), False)
            End If
            SetStatusText(ResourceStrings.FormatString(30131, CStr(lvInfo.Items.Count), CStr(lvInfo.GetNativeMessageResult()), ""))
            Button_33.Enabled = True
            Button_37.Enabled = True
        End If

        RibbonChunk_4.Visible = False
    End Sub

    ''' <summary>
    ''' Lays out the left panel for the current view and then refreshes that view's list. It does
    ''' nothing until a language code is set, or while bool_6 is set.
    ''' </summary>
    Private Sub ResizeMainControl()
        On Error Resume Next
        If Class5.LanguageCode = "" Or bool_6 Then Exit Sub

        Dim nLeft As Short = PanelClient.Left, nTop As Short = PanelClient.Top
        Dim nHeight As Short = PanelClient.Height, nWidth As Short = PanelClient.Width
        ' The date navigator is kept to a single month so that its height can size the calendar
        ' panel.
        If dpNav.CalendarDimensions.Height > 1 Then dpNav.CalendarDimensions = New Size(1, 1)
        Select Case Class5.CurrentView
            Case 7, 9
                PanelCalendar.SetBounds(0, 0, PanelClient.Panel1.Width, dpNav.Height)
                PanelFilter.Dock = DockStyle.None
                ' The filter sits 4 pixels below the calendar. Example: with Panel1 600 high and
                ' the calendar 180 high, the filter starts at 184 and is 416 high.
                PanelFilter.SetBounds(0, PanelCalendar.Height + 4, PanelClient.Panel1.Width, _
                                    PanelClient.Panel1.Height - 4 - PanelCalendar.Height)
            Case 11
                If CBool(Class5.smethod_86("Memo", "ShowDiaryCalendar", 0)) Then
                    PanelCalendar.SetBounds(0, 0, PanelClient.Panel1.Width, dpNav.Height)
                    tvInfo.SetBounds(0, PanelCalendar.Height + 4, PanelClient.Panel1.Width, _
                                    PanelClient.Panel1.Height - 4 - PanelCalendar.Height)
                End If
            Case 13
                PanelFilter.Dock = DockStyle.Fill
        End Select

        Select Case Class5.CurrentView
            Case 0, 1, 2, 3, 4, 5, 6
                lvListView.Refresh()
            Case 7
                If lblToday.Text.Length < 5 Then
                    lblToday.Text = BuildDayTooltip(Today.Date)
                End If
                PanelCalendarInfo.SetBounds(0, 0, PanelPreview.Width, lblToday.Height + 8)
                AdjustHeaderSplit()
                bool_7 = False
                ' The second time column gets two thirds of the width left after the first column,
                ' e.g. (300 - 60) * 2 / 3 = 160.
                lvTime.Columns(1).Width = (lvTime.Width - lvTime.Columns(0).Width) * 2 / 3
                Class5.FitColumns(lvTime)
        End Select

    End Sub

    ''' <summary>
    ''' Shows the current module's view. Where the module's flag is already set, its list is
    ''' refreshed, otherwise its tree or state is built first. Mail hosts tvFilter in the filter
    ''' panel's lower pane, while tasks and calendar host it in the upper pane.
    ''' </summary>
    Private Sub RefreshListViewInfo()
        Select Case Class5.CurrentView
            Case Is <= 6
                If bool_0 Then
                    method_51()
                Else
                    InitContactTree()
                End If
            Case 11
                If bool_3 Then
                    method_205(False)
                Else
                    InitMemoTree()
                End If
            Case 13
                tvFilter.Parent = PanelFilter.Panel2
                tvFilter.Dock = DockStyle.Fill
                ' The folder tree and the mail list fill their panels, as the other lists do.
                tvMail.Dock = DockStyle.Fill : lvMail.Dock = DockStyle.Fill
                FillTree()
                If Not bool_4 Then
                    method_22()
                Else
                    method_204()
                    SearchMail()
                End If
            Case 9
                lvTask.Dock = DockStyle.Fill
                ' Tasks and calendar share the bool_1 check, so method_21 runs once for either of
                ' them until SaveAndCloseModules clears bool_1.
                If Not bool_1 Then
                    method_21()
                End If
                tvFilter.Parent = PanelFilter.Panel1
                tvFilter.Dock = DockStyle.Fill
                FillTree()
                method_201(True)
                ' Grid lines and tooltips are applied only the first time the task view opens.
                ' Setting bool_2 here also marks the task layout to be stored on close.
                If Not bool_2 Then
                    bool_2 = True
                    lvTask.GridLines = CBool(Class5.smethod_86("Task", "GridLines", 1))
                    If CBool(Class5.smethod_86("Task", "ToolTips", 1)) Then
                        cTT.SetToolTip(lvTask, " ")
                    Else
                        cTT.SetToolTip(lvTask, "")
                    End If
                End If
            Case 7
                If Not bool_1 Then
                    method_21()
                End If
                tvFilter.Parent = PanelFilter.Panel1
                tvFilter.Dock = DockStyle.Fill
                FillTree()
                lvPlan.Columns(0).Text = ResourceStrings.GetString(30113)
                LoadWorkHours()
        End Select
    End Sub

    ''' <summary>
    ''' Skips zero counts. A non-zero count is appended as a folder name and count joined by tabs,
    ''' which ShowFolderCounts reads back in pairs. The folder name is removed from colFolders, so
    ''' afterwards that collection holds only the folders that got no count.
    ''' </summary>
    Private Sub AddFolderCount(ByVal nCount As Integer, ByVal sFolderKey As String, ByVal colFolders As Collection, ByRef sCounts As String)
        If nCount <> 0 Then
            Dim tnFolder As TreeNode = tvMail.Nodes("folder").Nodes(sFolderKey)
            Class5.AppendDelimited(sCounts, tnFolder.Name & vbTab & nCount, vbTab, False)
            If colFolders.Contains(tnFolder.Name) Then
                colFolders.Remove(tnFolder.Name)
            End If
        End If
    End Sub

    Private Sub ShowFolderCounts(ByVal sCounts As String)
        If sCounts = "" Then Return
        Dim i As Integer
        Dim tnFolder As TreeNode
        Dim arrCounts() As String = Split(sCounts, vbTab)
        ' Entries alternate name, count, so the loop steps by 2. Example: "inbox\t3\tsent\t1"
        ' gives the pairs (inbox, 3) and (sent, 1).
        For i = 0 To UBound(arrCounts) Step 2
            ' The folder is looked up by name anywhere in the tree, and the first match is used.
            tnFolder = tvMail.Nodes.Find(arrCounts(i), True)(0)
            ' A count of zero or less leaves the text from Class5.smethod_100 without a suffix.
            ' Otherwise the count is shown in brackets, e.g. " (3)".
            If CDbl(arrCounts(i + 1)) <= 0 Then
                tnFolder.Text = Class5.smethod_100(tnFolder.Text)
            Else
                tnFolder.Text = Class5.smethod_100(tnFolder.Text) & " (" & arrCounts(i + 1) & ")"
            End If
        Next
        Label_0.Text = ResourceStrings.FormatString(32066, CStr(Class5.mailModule.GetUnreadCount()), "", "")
    End Sub

    ''' <summary>
    ''' Folder tags hold the folder pointer as a string, so they are compared with the string form
    ''' of each standard pointer. Outbox, drafts and any other folders keep their current image, and
    ''' the selected image always mirrors the normal one.
    ''' </summary>
    Private Sub SetMailFolderIcon(ByRef tnFolder As TreeNode)
        Select Case tnFolder.Tag
            Case CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Inbox))
                tnFolder.ImageKey = "MAIL_IN"
            Case CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Sent))
                tnFolder.ImageKey = "MAIL_SENT"
            Case CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Spam))
                tnFolder.ImageKey = "SPAM"
            Case CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Deleted))
                tnFolder.ImageKey = "MAIL_DELETED"
        End Select
        tnFolder.SelectedImageKey = tnFolder.ImageKey
    End Sub

    ''' <summary>
    ''' Adds the six standard folders with keys such as "inbox" plus sSuffix, e.g. "inbox_2" for a
    ''' suffix of "_2". Each node's tag is the folder pointer as a string, which SetMailFolderIcon
    ''' compares against. Only the call with no suffix selects its inbox.
    ''' </summary>
    Private Sub AddMailFolders(ByRef tnParent As TreeNode, Optional ByVal sSuffix As String = "")
        Dim tnFolder As TreeNode = tnParent.Nodes.Add("inbox" & sSuffix, ResourceStrings.GetString(32003), "MAIL_IN", "MAIL_IN")
        tnFolder.Tag = CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Inbox))
        If sSuffix = "" Then
            tvMail.SelectedNode = tnFolder
        End If
        tnFolder = tnParent.Nodes.Add("outbox" & sSuffix, ResourceStrings.GetString(32004), "MAIL_OUT", "MAIL_OUT")
        tnFolder.Tag = CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Outbox))
        tnFolder = tnParent.Nodes.Add("sent" & sSuffix, ResourceStrings.GetString(32005), "MAIL_SENT", "MAIL_SENT")
        tnFolder.Tag = CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Sent))
        tnFolder = tnParent.Nodes.Add("drafts" & sSuffix, ResourceStrings.GetString(32062), "MAIL_DRAFTS", "MAIL_DRAFTS")
        tnFolder.Tag = CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Drafts))
        tnFolder = tnParent.Nodes.Add("spam" & sSuffix, ResourceStrings.GetString(32092), "SPAM", "SPAM")
        tnFolder.Tag = CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Spam))
        tnFolder = tnParent.Nodes.Add("deleted" & sSuffix, ResourceStrings.GetString(32006), "MAIL_DELETED", "MAIL_DELETED")
        tnFolder.Tag = CStr(Class5.dbmail_0.GetMailFolderPointer(WinPIM15.DBMail.MailFolder.Deleted))
        tnParent.Expand()
    End Sub

    ''' <summary>
    ''' Rebuilds the memo tree from scratch: the optional info node, diary, optional tags, and the
    ''' note groups. It then restores the stored expansion state and sets bool_3, which
    ''' ShowSelectedInfo and SaveAndCloseModules check.
    ''' </summary>
    Private Sub InitMemoTree()
        lvInfo.Dock = DockStyle.Fill
        If Not CBool(Class5.smethod_86("Memo", "ShowDiaryCalendar", 0)) Then
            tvInfo.Dock = DockStyle.Fill
        Else
            tvInfo.Dock = DockStyle.None
            If CBool(Class5.smethod_86("Memo", "ShowDiaryCalendar", 0)) Then
                PanelCalendar.SetBounds(0, 0, PanelClient.Panel1.Width, dpNav.Height)
                tvInfo.SetBounds(0, PanelCalendar.Height + 4, PanelClient.Panel1.Width, _
                                PanelClient.Panel1.Height - 4 - PanelCalendar.Height)
            End If
        End If
        lvInfo.GridLines = CBool(Class5.smethod_86("Memo", "GridLines", 0))
        tvInfo.TreeViewNodeSorter = New WinPIM15.TreeViewSorter()
        Dim tnGroup, tnInfo As TreeNode
        With tvInfo
            .Nodes.Clear()
            If CBool(Class5.smethod_86("Memo", "ShowInfo", 0)) And Not (Class5.dbnote_0.GetInfo("WinPIMInfo", "Name", "") = "") Then
                tnInfo = .Nodes.Add("Info", Class5.dbnote_0.GetInfo("WinPIMInfo", "Name", ""), "Z_BOOKS", "Z_BOOKS")
                ' The empty child makes the info node show as expandable before its real children
                ' are added.
                tnInfo.Nodes.Add("")
                If CBool(Class5.smethod_86("Memo", "InfoExpand", 1)) Then
                    tnInfo.Expand()
                End If
            End If
            .Nodes.Add("S_", "", "RDiary", "RDiary")
            If CShort(Class5.smethod_86("Memo", "ShowTag", 1)) <> 0 Then
                .Nodes.Add("T_", "", "Tag", "Tag")
            End If
            ' The root group "C_0" has tag 0 and its first child "C_1" has tag 1.
            ' SaveAndCloseModules reads C_0's expansion by this key.
            tnGroup = .Nodes.Add("C_0", "", "ANote", "ANote")
            tnGroup.Nodes.Add("C_1", "", "ANote", "ANote")
            tnGroup.Nodes("C_1").Tag = 1
            tnGroup.Tag = 0
            ' method_205 runs after the fixed nodes exist and before expansion is restored, so the
            ' stored state applies to the nodes it leaves in the tree.
            method_205(True)
            If CBool(Class5.smethod_86("Memo", "DiaryExpand", 1)) Then
                .Nodes("S_").Expand()
            End If
            If tvInfo.Nodes.ContainsKey("T_") AndAlso CBool(Class5.smethod_86("Memo", "TagExpand", 1)) Then
                .Nodes("T_").Expand()
            End If
            If CBool(Class5.smethod_86("Memo", "GroupExpand", 1)) Then
                tnGroup.Expand()
            End If
        End With
        method_32()
        lvInfo.SortDirection = SortOrder.Descending
        If CBool(Class5.smethod_86("Memo", "ToolTips", 1)) Then
            cTT.SetToolTip(lvInfo, " ")
        Else
            cTT.SetToolTip(lvInfo, "")
        End If
        dpNav.ShowWeekNumbers = CBool(Class5.smethod_86("Calendar", "ShowWeekNumbers", 1))
        bool_3 = True
    End Sub
End Class
End Namespace

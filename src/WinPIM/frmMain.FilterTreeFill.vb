' Rebuilds the tvFilter tree for the current view: mail accounts and read-state options for the
' mailbox (view 13), range and status entries for tasks (view 9), and user, subscribed-calendar,
' category and task/diary toggles for the calendar (view 7). Each section adds a group node whose
' Tag is CHECKBOX2 or OPTION_1, with children tagged CHECKBOX or OPTION and given CHECK_x or
' OPTION_x image keys. Saved state is read through smethod_86 with a default, or from filter
' strings on taskModule and calendarModule, and is applied with method_174 once the nodes exist.
' Locals such as s1, s2, s3, u and bind carry values from earlier sections into later ones, so the
' section order matters.
Imports CyveRo.Constants
Imports CyveRo.Data
Imports System.Threading
Imports System.Data.SQLite
Imports Divelements.SandRibbon
Imports Rebex.Mail
Imports Rebex.Net

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Clears and rebuilds the whole tree on every call, so any node state not held in the stored
    ''' settings or module filter strings is lost.
    ''' </summary>
    Private Sub FillTree()
        Dim s1 As String
        Dim NodeKey As String
        Dim i, j As Int16
        Dim s As String
        Dim s6 As Object
        Dim u As Int16
        Dim strArr() As String, strArr1() As String
        Dim Node As TreeNode, ChildNode As TreeNode
        Dim s2, s3 As String
        Dim sCat As String
        Dim tUsers As String
        Dim bind As Boolean
        Dim iStatus As Integer

        ' Several steps depend on this. Find(...)(0) on an empty result raises an error, the
        ' statement is skipped, and the target variable keeps its previous value. That is why
        ' ChildNode is set to Nothing before each such lookup.
        On Error Resume Next

        'Fill Selection Treeview 
        tvFilter.Nodes.Clear()

        If WinPIM.Class5.CurrentView = 13 Then
            'Mailbox
            Node = tvFilter.Nodes.Add("MailAllAccounts", ResourceStrings.GetString(30920))
            Node.Tag = "CHECKBOX2"
            s1 = GetAccountIdsByType(0)
            j = 1

            ' Walks MailAccount1, MailAccount2, and so on until an entry has an empty Mail value,
            ' so the first gap in the numbering ends the scan. Deleted entries are skipped but
            ' still advance j.
            Do Until WinPIM.Class5.smethod_86("MailAccount" & j, "Mail", "") = ""
                If WinPIM.Class5.smethod_86("MailAccount" & j, "Deleted", "") = "" Then
                    'Internet-Mail
                    If Not WinPIM.Class5.smethod_86("MailAccount" & j, "Type", 0) = 1 Then
                        ' The key is built from the lowercased address. If two accounts share an
                        ' address, Find on the next lines returns the first node with that key.
                        NodeKey = "MailServer" & LCase(WinPIM.Class5.smethod_86("MailAccount" & j, "Mail", ""))
                        ChildNode = Node.Nodes.Add(NodeKey, WinPIM.Class5.smethod_86("MailAccount" & j, "From", ""))
                        If ChildNode.Text = "" Then
                            ChildNode.Text = LCase(WinPIM.Class5.smethod_86("MailAccount" & j, "Mail", ""))
                        Else
                            ' The display name occurs more than once in s1 when its first and last
                            ' positions differ. For s1 ",Work,Work," the first match is at 1 and
                            ' the last at 6, so the address is appended to tell the accounts
                            ' apart.
                            If InStr(s1, "," & ChildNode.Text & ",") <> InStrRev(s1, "," & ChildNode.Text & ",") Then ChildNode.Text &= " (" & WinPIM.Class5.smethod_86("MailAccount" & j, "Mail", "") & ")"
                        End If
                        ChildNode.Tag = "CHECKBOX"
                        ' Looks up the new child by key and applies its saved state (default True)
                        ' from the Mail section under that same key.
                        method_174(tvFilter.Nodes.Find(NodeKey, True)(0), WinPIM.Class5.smethod_86("Mail", NodeKey, True), False)
                        u += 1
                    End If
                End If
                j += 1
            Loop

            ' u counts the internet-mail accounts added. With one account or none, the "all
            ' accounts" group is removed together with its children.
            If u > 1 Then
                If WinPIM.Class5.smethod_86("Mail", "ExpandAccounts", 1) Then
                    Node.Expand()
                End If
            Else
                tvFilter.Nodes.RemoveAt(Node.Index)
            End If

            Node = tvFilter.Nodes.Add("MailFilters", ResourceStrings.GetString(30917), "OPTION_1", "OPTION_1")
            Node.Tag = "OPTION_1"

            ' Selects which of the four filter options gets the OPTION_1 image. Stored values
            ' above 4 fall back to 1, the "all mails" entry.
            i = CShort(WinPIM.Class5.smethod_86("Mail", "MailFilter", 1))
            If i > 4 Then i = 1

            ChildNode = Node.Nodes.Add("MailAllMails", ResourceStrings.GetString(30914), IIf(i = 1, "OPTION_1", "OPTION_0"), IIf(i = 1, "OPTION_1", "OPTION_0"))
            ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("MailNotRead", ResourceStrings.GetString(30915), IIf(i = 2, "OPTION_1", "OPTION_0"), IIf(i = 2, "OPTION_1", "OPTION_0"))
            ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("MailNotReply", ResourceStrings.GetString(30916), IIf(i = 3, "OPTION_1", "OPTION_0"), IIf(i = 3, "OPTION_1", "OPTION_0"))
            ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("MailHasAttach", ResourceStrings.GetString(30918), IIf(i = 4, "OPTION_1", "OPTION_0"), IIf(i = 4, "OPTION_1", "OPTION_0"))
            ChildNode.Tag = "OPTION"

            If WinPIM.Class5.smethod_86("Mail", "ExpandFilter", 1) Then Node.Expand()
        End If

        If WinPIM.Class5.CurrentView = 9 Then
            'Tasks
            Node = tvFilter.Nodes.Add("TasksRange", ResourceStrings.GetString(30904), "OPTION_1", "OPTION_1")
            ' Only the first range entry gets a label here. Entries _1 to _4 are added with empty
            ' text before SetRange runs.
            ChildNode = Node.Nodes.Add("TasksRange_0", ResourceStrings.GetString(30900)) : ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("TasksRange_1", "") : ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("TasksRange_2", "") : ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("TasksRange_3", "") : ChildNode.Tag = "OPTION"
            ChildNode = Node.Nodes.Add("TasksRange_4", "") : ChildNode.Tag = "OPTION"
            SetRange()
            ' Marks the stored range index (default 0). An index with no matching node leaves the
            ' Find empty, and the step is skipped.
            method_174(tvFilter.Nodes.Find("TasksRange_" & WinPIM.Class5.smethod_86("Task", "Range", 0), True)(0), True, False)
            If WinPIM.Class5.smethod_86("Task", "ExpandRange", 1) Then Node.Expand()

            Node = tvFilter.Nodes.Add("TasksAll", ResourceStrings.GetString(30905))
            Node.Tag = "CHECKBOX2"
            ' The default 255 applies when nothing is stored. smethod_40 is then asked about
            ' iStatus with indices 0 to 4, one per status child, to choose each starting image.
            iStatus = CInt(WinPIM.Class5.smethod_86("Task", "TaskStatusFilter", 255))
            ChildNode = Node.Nodes.Add("ShowTasks", ResourceStrings.GetString(22003), IIf(WinPIM.Class5.smethod_40(iStatus, 0), "CHECK_1", "CHECK_0"), IIf(WinPIM.Class5.smethod_40(iStatus, 0), "CHECK_1", "CHECK_0"))
            ChildNode.Tag = "CHECKBOX"
            ChildNode = Node.Nodes.Add("ShowInProgressTasks", ResourceStrings.GetString(22005), IIf(WinPIM.Class5.smethod_40(iStatus, 1), "CHECK_1", "CHECK_0"), IIf(WinPIM.Class5.smethod_40(iStatus, 1), "CHECK_1", "CHECK_0"))
            ChildNode.Tag = "CHECKBOX"
            ChildNode = Node.Nodes.Add("ShowDoneTasks", ResourceStrings.GetString(22004), IIf(WinPIM.Class5.smethod_40(iStatus, 2), "CHECK_1", "CHECK_0"), IIf(WinPIM.Class5.smethod_40(iStatus, 2), "CHECK_1", "CHECK_0"))
            ChildNode.Tag = "CHECKBOX"
            ChildNode = Node.Nodes.Add("ShowWaitingTasks", ResourceStrings.GetString(22008), IIf(WinPIM.Class5.smethod_40(iStatus, 3), "CHECK_1", "CHECK_0"), IIf(WinPIM.Class5.smethod_40(iStatus, 3), "CHECK_1", "CHECK_0"))
            ChildNode.Tag = "CHECKBOX"
            ChildNode = Node.Nodes.Add("ShowDeferredTasks", ResourceStrings.GetString(22009), IIf(WinPIM.Class5.smethod_40(iStatus, 4), "CHECK_1", "CHECK_0"), IIf(WinPIM.Class5.smethod_40(iStatus, 4), "CHECK_1", "CHECK_0"))
            ChildNode.Tag = "CHECKBOX"
            UpdateSearchGroupImage(Node)
            If WinPIM.Class5.smethod_86("Task", "ExpandState", 1) Then Node.Expand()
        End If

        'Users
        If WinPIM.Class5.CurrentView <> 13 Then
            If WinPIM.Class5.bool_0 Then
                ' Builds one request from lines separated by vbCr, each holding a database handle
                ' and SQL separated by a tab. QueryJoin returns one result per line, in order:
                ' users, task categories, then calendar categories in view 7 only. Each result
                ' holds names separated by Chr(0).
                tUsers = iUsersDB & vbTab & "select Name from [users] where Name<>'' and IsGroup='0'"
                tUsers &= vbCr & iTasksDB & vbTab & "select Name from Categories where Name<>''"
                If WinPIM.Class5.CurrentView = 7 Then
                    tUsers &= vbCr & iCalendarDB & vbTab & "select Name from Categories where Name<>''"
                End If

                strArr1 = WinPIM.Class5.common_0.QueryJoin(tUsers)
                s1 = strArr1(0)
                s3 = strArr1(1)
                If WinPIM.Class5.CurrentView = 7 Then
                    s2 = strArr1(2)
                End If
            End If
            ' s1 here comes only from the query above, because the mailbox section that also fills
            ' s1 never runs together with this block. When the query was skipped or returned
            ' nothing, the user list from GetUserList is used instead.
            If s1 = "" Then
                strArr = WinPIM.Class5.GetUserList(True, False)
            Else
                strArr = Split(s1, Chr(0))
                Array.Sort(strArr)
            End If
            ' A Users group is built only when there are at least two users, since UBound of a
            ' one-element array is 0.
            If UBound(strArr) > 0 Then
                Node = tvFilter.Nodes.Add("UsersAll", ResourceStrings.GetString(IIf(WinPIM.Class5.CurrentView = 9, 30906S, 50150)), "CHECK_0", "CHECK_0")
                Node.Tag = "CHECKBOX2"
                For j = 0 To UBound(strArr)
                    ChildNode = Node.Nodes.Add("User_" & strArr(j), strArr(j), "CHECK_0", "CHECK_0")
                    If Not strArr(j) = WinPIM.Class5.string_4 And WinPIM.Class5.CurrentView = 7 Then
                        ' In the calendar view, other users may have custom back and fore colors
                        ' stored under U_ and FU_ keys. Each default constant is compared against
                        ' the stored value, so a color is applied only when one has actually been
                        ' set.
                        If WinPIM.Class5.smethod_86("Calendar", "U_" & strArr(j), &H8000000F) <> &H8000000F Then ChildNode.BackColor = System.Drawing.ColorTranslator.FromOle(WinPIM.Class5.smethod_86("Calendar", "U_" & strArr(j), &H8000000F))
                        If WinPIM.Class5.smethod_86("Calendar", "FU_" & strArr(j), &H80000012) <> &H80000012 Then ChildNode.ForeColor = System.Drawing.ColorTranslator.FromOle(WinPIM.Class5.smethod_86("Calendar", "FU_" & strArr(j), &H80000012))
                    End If
                    ChildNode.Tag = "CHECKBOX"
                Next

                Dim tt As String
                If WinPIM.Class5.CurrentView = 9 Then
                    tt = WinPIM.Class5.taskModule.UserFilter
                Else
                    tt = WinPIM.Class5.calendarModule.SharedUsers
                End If

                ' Saved selections are delimited by ",,". For example, ",,ann,,bob,," splits into
                ' "", "ann", "bob", "". The empty entries look up the key "User_", which finds
                ' nothing, so those iterations do nothing.
                If Not tt = "" Then strArr = Split(tt, ",,") : bind = True

                If bind Then
                    For j = 0 To UBound(strArr)
                        ChildNode = Nothing
                        ChildNode = tvFilter.Nodes.Find("User_" & strArr(j), True)(0)
                        If Not ChildNode Is Nothing Then method_174(ChildNode, True, False)
                    Next
                Else
                    ' With no saved selection, the whole group is passed to method_174 instead of
                    ' individual users.
                    method_174(Node, True, False)
                End If

                If WinPIM.Class5.smethod_86(IIf(WinPIM.Class5.CurrentView = 9, "Task", "Calendar"), "ExpandUser", 1) Then Node.Expand()
            End If
        End If

        If WinPIM.Class5.CurrentView = 7 Then
            Dim tt As String
            tt = WinPIM.Class5.smethod_86("Calendar", "Subscribe", "")
            ' No subscriptions means the category section starts next, skipping the rest of this
            ' block.
            If tt = "" Then GoTo L0

            ' The Users group is missing when fewer than two users were found. In that case a
            ' group holding only the current user is created, and SharedUsers is seeded with that
            ' user in ",,name,," form so it starts selected.
            If tvFilter.Nodes.Find("UsersAll", True).Length = 0 Then
                Node = tvFilter.Nodes.Add("UsersAll", ResourceStrings.GetString(50150), "CHECK_0", "CHECK_0")
                Node.Tag = "CHECKBOX2"

                ChildNode = Node.Nodes.Add("User_" & WinPIM.Class5.string_4, WinPIM.Class5.string_4, "CHECK_0", "CHECK_0")
                ChildNode.Tag = "CHECKBOX"
                If WinPIM.Class5.calendarModule.SharedUsers = "" Then WinPIM.Class5.calendarModule.SharedUsers = ",," & WinPIM.Class5.string_4 & ",,"
                If InStr(WinPIM.Class5.calendarModule.SharedUsers, "," & WinPIM.Class5.string_4 & ",") Then method_174(ChildNode, True, False)
            Else
                Node = tvFilter.Nodes.Find("UsersAll", True)(0)
            End If

            ' Subscriptions count as unselected-by-default only when none are stored yet. In that
            ' case every URL added below is appended to SubscribedCalendars, so all of them end up
            ' selected.
            bind = (WinPIM.Class5.calendarModule.SubscribedCalendars = "")
            strArr = Split(tt, ",")
            For j = 0 To UBound(strArr)
                ' Each subscription is keyed by the CRC32 of its URL, both in the stored settings
                ' and in the node key "URL_"+key.
                NodeKey = GetCRC32(strArr(j))
                strArr1 = Split(WinPIM.Class5.smethod_86("Calendar", NodeKey, ""), vbTab)
                ' A record with fewer than three tab-separated fields, or an empty third field, is
                ' padded to five fields, with the URL placed in fields 1 and 2, and written back.
                ' An empty setting splits to one field, so it becomes "", url, url, "", "".
                If strArr1.Length < 3 Or strArr1(2) = "" Then
                    ReDim Preserve strArr1(4)
                    strArr1(1) = strArr(j)
                    strArr1(2) = strArr(j)
                    WinPIM.Class5.smethod_87("Calendar", NodeKey, Join(strArr1, vbTab))
                End If
                ChildNode = Node.Nodes.Add("URL_" & NodeKey, strArr1(1), "CHECK_0", "CHECK_0")
                ChildNode.Tag = "CHECKBOX"
                If bind Then
                    If WinPIM.Class5.calendarModule.SubscribedCalendars = "" Then WinPIM.Class5.calendarModule.SubscribedCalendars = ",,"
                    WinPIM.Class5.calendarModule.SubscribedCalendars &= NodeKey & ",,"
                End If
            Next

            tt = WinPIM.Class5.calendarModule.SubscribedCalendars
            If tt = "" Then GoTo L5

            ' Splitting the ",,"-delimited list on a single comma yields empty items between the
            ' separators. These are skipped below.
            strArr = Split(tt, ",")
            For j = 0 To UBound(strArr)
                If strArr(j) = "" Then Continue For
                ChildNode = Nothing
                ChildNode = tvFilter.Nodes.Find("URL_" & strArr(j), True)(0)
                If Not ChildNode Is Nothing Then method_174(ChildNode, True, False)
            Next
L5:
            ' This block runs only in view 7, so the IIf always resolves to the Calendar section.
            If WinPIM.Class5.smethod_86(IIf(WinPIM.Class5.CurrentView = 9, "Task", "Calendar"), "ExpandUser", 1) Then Node.Expand()
        End If
L0:
        If WinPIM.Class5.CurrentView = 9 Or WinPIM.Class5.CurrentView = 7 Then
            Node = tvFilter.Nodes.Add("CatAll", ResourceStrings.GetString(30907), "CHECK_0", "CHECK_0")
            Node.Tag = "CHECKBOX2"
            ' Adds the child keyed "Cat_" with nothing after the prefix. It is marked below only
            ' when the saved filter contains ",,".
            ChildNode = Node.Nodes.Add("Cat_", ResourceStrings.GetString(30703))
            ChildNode.Tag = "CHECKBOX"
            Select Case WinPIM.Class5.CurrentView
                Case 7 'Calendar
                    If s2 = "" Then
                        strArr = Split(WinPIM.Class5.dbappointment_0.Categories & "," & WinPIM.Class5.dbtask_0.Categories, ",")
                    Else
                        ' Calendar and task category results are joined with Chr(0) and split as
                        ' one list, so the same name can appear twice. Duplicates are dropped
                        ' further down by key.
                        strArr = Split(s2.Trim & Chr(0) & s3.Trim, Chr(0))
                    End If
                    s6 = WinPIM.Class5.calendarModule
                    s = "Calendar"

                Case 9 'Task
                    If s3 = "" Then
                        strArr = Split(WinPIM.Class5.dbtask_0.Categories, ",")
                    Else
                        strArr = Split(s3.Trim, Chr(0))
                    End If
                    s6 = WinPIM.Class5.taskModule
                    s = "Task"

            End Select

            ' s6 is typed Object, so CategoryFilter is resolved late on whichever module was
            ' chosen above.
            sCat = s6.CategoryFilter
            ' When there are no categories at all, the list is a single empty string and only the
            ' group is marked.
            If strArr(0) = "" And strArr.Length <= 1 Then
                method_174(Node, True, False)
            Else
                Array.Sort(strArr)
                For j = 0 To UBound(strArr)
                    If Not strArr(j) = "" Then
                        ' Keys are lowercased, so names that differ only in case collapse into the
                        ' first one after sorting.
                        If Not Node.Nodes.ContainsKey("Cat_" & strArr(j).ToLower) Then
                            ChildNode = Node.Nodes.Add("Cat_" & strArr(j).ToLower, strArr(j), "CHECK_0", "CHECK_0")
                            ChildNode.Tag = "CHECKBOX"
                        End If
                    End If
                Next

                If WinPIM.Class5.CurrentView = 9 Then sCat = WinPIM.Class5.taskModule.CategoryFilter Else sCat = WinPIM.Class5.calendarModule.CategoryFilter
                ' u is still zero here, because the mailbox section that increments it never runs
                ' in these views. An empty filter sets u to 1 so that the reset at L6 is skipped.
                If sCat = "" Then u = 1 : method_174(Node, True, False) : GoTo L6
                strArr = Split(sCat, ",")
                For j = 0 To UBound(strArr)
                    ChildNode = Nothing
                    If strArr(j) = "" Then Continue For
                    ChildNode = tvFilter.Nodes.Find("Cat_" & strArr(j).ToLower, True)(0)
                    ' u counts how many filter entries matched an existing category node.
                    If Not ChildNode Is Nothing Then u += 1 : method_174(ChildNode, True, False)
                Next
                ' InStr returns the position of ",," in the filter, so any nonzero value marks the
                ' no-category entry as selected.
                method_174(tvFilter.Nodes.Find("Cat_", True)(0), InStr(sCat, ",,"), False)
                If InStr(sCat, ",,") Then u += 1
L6:
                ' If the saved filter matched nothing, for example "travel" when no such category
                ' exists, the filter is cleared and the whole group is selected.
                If u = 0 Then s6.CategoryFilter = "" : method_174(Node, True, False)
            End If

            If WinPIM.Class5.smethod_86(s, "ExpandCat", 1) Then Node.Expand()
        End If


        If WinPIM.Class5.CurrentView = 7 Then
            Node = tvFilter.Nodes.Add("ShowTasksInCalendar", ResourceStrings.GetString(30910))
            ' When bNoImg is set, the node always starts unchecked, ignoring the stored
            ' ShowTasksInCalendar value.
            If bNoImg Then
                Node.ImageKey = "CHECK_0"
            Else
                Node.ImageKey = IIf(WinPIM.Class5.smethod_86("Calendar", "ShowTasksInCalendar", 1), "CHECK_1", "CHECK_0")
            End If
            Node.SelectedImageKey = Node.ImageKey
            Node.Tag = "CHECKBOX"

            ChildNode = Node.Nodes.Add("ShowDoneTasksInCalendar", ResourceStrings.GetString(22004), "CHECK_0", "CHECK_0")
            ChildNode.Tag = "CHECKBOX"

            Dim ig As TreeNode = Node.Nodes.Add("ShowNotDoneTasksInCalendar", ResourceStrings.GetString(22010), "CHECK_0", "CHECK_0")
            ig.Tag = "CHECKBOX"
            ' The two option children start with OPTION_0 as their image and CHECK_0 as their
            ' selected image. Later passes to method_174 decide which one is marked.
            ChildNode = ig.Nodes.Add("ShowInStart", ResourceStrings.GetString(30911), "OPTION_0", "CHECK_0")
            ChildNode.Tag = "OPTION"
            ChildNode = ig.Nodes.Add("ShowInDue", ResourceStrings.GetString(30912), "OPTION_0", "CHECK_0")
            ChildNode.Tag = "OPTION"

            If WinPIM.Class5.smethod_86("Calendar", "ExpandNotDoneTasks", 1) Then ig.Expand()

            ' Child states are restored only when the parent starts checked. Exactly one of
            ' ShowInStart and ShowInDue is then marked, with ShowInDue chosen when the stored
            ' value is false.
            If Node.ImageKey = "CHECK_1" Then
                method_174(tvFilter.Nodes.Find("ShowDoneTasksInCalendar", True)(0), WinPIM.Class5.smethod_86("Calendar", "ShowDoneTasksInCalendar", 1), False)
                method_174(tvFilter.Nodes.Find("ShowNotDoneTasksInCalendar", True)(0), WinPIM.Class5.smethod_86("Calendar", "ShowNotDoneTasksInCalendar", 1), False)
                If WinPIM.Class5.smethod_86("Calendar", "ShowInStart", 0) Then
                    method_174(tvFilter.Nodes.Find("ShowInStart", True)(0), True, False)
                Else
                    method_174(tvFilter.Nodes.Find("ShowInDue", True)(0), True, False)
                End If

            End If

            If WinPIM.Class5.smethod_86("Calendar", "ExpandTask", 1) Then Node.Expand()

            Node = tvFilter.Nodes.Add("ShowDiaryInCalendar", ResourceStrings.GetString(30922))
            ' Uses the same bNoImg rule as the tasks toggle, so the diary node also starts
            ' unchecked in that mode.
            If bNoImg Then
                Node.ImageKey = "CHECK_0"
            Else
                Node.ImageKey = IIf(WinPIM.Class5.smethod_86("Calendar", "ShowDiaryInCalendar", 1), "CHECK_1", "CHECK_0")
            End If
            Node.SelectedImageKey = Node.ImageKey
            Node.Tag = "CHECKBOX"
        End If

    End Sub
End Class
End Namespace

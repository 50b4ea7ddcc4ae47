' Turns clicks in the filter tree into stored settings and module filter properties, then
' refreshes the matching view, and handles sorting, keys, mouse and drag-and-drop for the mail and
' task list views. Filter changes go through method_200, which writes values with
' Class5.smethod_87, refreshes through method_201, method_203, SearchMail or PaintMonthView, and
' always ends with smethod_99. Column clicks flip a sort direction and re-sort, either through the
' list view (mail) or through taskModule followed by a reload (tasks). Task drag-and-drop shares
' listViewItem_0: DragOver records the accepted target there, and DragDrop reads it back to
' reorder the selected tasks, or turns selected plan items into new tasks.
Imports System
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports Rebex.Net
Imports Rebex.Mime
Imports Rebex.Security.Certificates
Imports Rebex.Mail
Imports WinPIM15
Imports WinPIM


Namespace WinPIM
Partial Friend Class frmMain
	Inherits Divelements.SandRibbon.RibbonForm
	Implements IMessageFilter

#Region "Ribbon Declarations"

#End Region

    ''' <summary>
    ''' Item under the pointer at the last accepted DragOver on the task list; DragDrop uses it as
    ''' the drop target, and Nothing means the drop landed on empty space, giving target id 0.
    ''' </summary>
    Private listViewItem_0 As System.Windows.Forms.ListViewItem
    Private int_0 As Int32




    ''' <summary>
    ''' Dispatches on the clicked node's Name. Task and calendar nodes are matched exactly;
    ''' everything else falls to Case Else, where several prefixes are tested independently, so one
    ''' name could trigger more than one block.
    ''' </summary>
    Private Sub method_200(ByVal treeNode_4 As TreeNode)

        Dim treeNode_5 As TreeNode
        Dim treeNode_6 As TreeNode
        Dim str_8 As String
        Dim bool_11 As Boolean
        Dim collection_1 As Collection
        Dim short_4 As Short
        Dim int_16 As Integer
        Dim str_10 As String
        tvFilter.SelectedNode = treeNode_4

        Select Case treeNode_4.Name
            ' Any one status node rebuilds the whole mask from all five nodes, so the stored value
            ' always matches the tree. Indexes are 0 ShowTasks, 1 InProgress, 2 Done, 3 Waiting, 4
            ' Deferred; with only ShowTasks and ShowDoneTasks checked, indexes 0 and 2 are set and
            ' 1, 3 and 4 cleared. int_16 starts at 0 as a new local.
            Case "TasksAll", "ShowTasks", "ShowInProgressTasks", "ShowDoneTasks", "ShowWaitingTasks", "ShowDeferredTasks"
                If Not Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowTasks", True)(0)) Then
                    WinPIM.Class5.ClearBit(int_16, 0)
                Else
                    WinPIM.Class5.SetBit(int_16, 0)
                End If
                If Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowInProgressTasks", True)(0)) Then
                    WinPIM.Class5.SetBit(int_16, 1)
                Else
                    WinPIM.Class5.ClearBit(int_16, 1)
                End If
                If Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowDoneTasks", True)(0)) Then
                    WinPIM.Class5.SetBit(int_16, 2)
                Else
                    WinPIM.Class5.ClearBit(int_16, 2)
                End If
                If Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowWaitingTasks", True)(0)) Then
                    WinPIM.Class5.SetBit(int_16, 3)
                Else
                    WinPIM.Class5.ClearBit(int_16, 3)
                End If
                If Not Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowDeferredTasks", True)(0)) Then
                    WinPIM.Class5.ClearBit(int_16, 4)
                Else
                    WinPIM.Class5.SetBit(int_16, 4)
                End If
                ' The finished mask is stored under Task/TaskStatusFilter before method_201(True)
                ' reloads the task list.
                WinPIM.Class5.smethod_87("Task", "TaskStatusFilter", int_16)
                Me.method_201(True)

            ' Master toggle: its own state is also written to both child keys. When checked, the
            ' children are checked through method_174; when unchecked, their images are set
            ' straight to CHECK_0, the unchecked image the other cases compare against.
            Case "ShowTasksInCalendar"
                bool_11 = Me.IsViewCheckButton2(treeNode_4)
                WinPIM.Class5.smethod_87("Calendar", treeNode_4.Name, bool_11)
                WinPIM.Class5.smethod_87("Calendar", "ShowDoneTasksInCalendar", bool_11)
                WinPIM.Class5.smethod_87("Calendar", "ShowNotDoneTasksInCalendar", bool_11)
                If bool_11 Then
                    Me.method_174(tvFilter.Nodes.Find("ShowDoneTasksInCalendar", True)(0), bool_11, False)
                    Me.method_174(tvFilter.Nodes.Find("ShowNotDoneTasksInCalendar", True)(0), bool_11, False)

                Else
                    tvFilter.Nodes.Find("ShowDoneTasksInCalendar", True)(0).ImageKey = "CHECK_0"
                    tvFilter.Nodes.Find("ShowNotDoneTasksInCalendar", True)(0).ImageKey = "CHECK_0"
                End If
                Me.method_203()

            Case "ShowDiaryInCalendar"
                bool_11 = Me.IsViewCheckButton2(treeNode_4)
                WinPIM.Class5.smethod_87("Calendar", treeNode_4.Name, bool_11)
                Me.method_203()

            ' A child toggle stores both children's current states, and the master's stored value
            ' comes from its image (anything but CHECK_0 counts as on) rather than being
            ' recomputed from the children.
            Case "ShowDoneTasksInCalendar"
                WinPIM.Class5.smethod_87("Calendar", treeNode_4.Name, Me.IsViewCheckButton2(treeNode_4))
                WinPIM.Class5.smethod_87("Calendar", "ShowNotDoneTasksInCalendar", Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowNotDoneTasksInCalendar", True)(0)))
                WinPIM.Class5.smethod_87("Calendar", "ShowTasksInCalendar", Not (tvFilter.Nodes.Find("ShowTasksInCalendar", True)(0).ImageKey = "CHECK_0"))
                Me.method_203()

            Case "ShowNotDoneTasksInCalendar"
                WinPIM.Class5.smethod_87("Calendar", treeNode_4.Name, Me.IsViewCheckButton2(treeNode_4))
                WinPIM.Class5.smethod_87("Calendar", "ShowDoneTasksInCalendar", Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowDoneTasksInCalendar", True)(0)))
                WinPIM.Class5.smethod_87("Calendar", "ShowTasksInCalendar", Not (tvFilter.Nodes.Find("ShowTasksInCalendar", True)(0).ImageKey = "CHECK_0"))
                Me.method_203()

            ' Both placement settings are saved together whichever one was clicked; the calendar
            ' is redrawn only while the not-done node is not showing CHECK_0.
            Case "ShowInStart", "ShowInDue"
                WinPIM.Class5.smethod_87("Calendar", "ShowInStart", Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowInStart", True)(0)))
                WinPIM.Class5.smethod_87("Calendar", "ShowInDue", Me.IsViewCheckButton2(tvFilter.Nodes.Find("ShowInDue", True)(0)))
                If tvFilter.Nodes.Find("ShowNotDoneTasksInCalendar", True)(0).ImageKey <> "CHECK_0" Then
                    Me.method_203()
                End If

            ' MailAllAccounts stores the check state of every MailServer* node in the whole tree;
            ' the other mail nodes reduce to one MailFilter code. SearchMail runs in both paths.
            Case "MailNotRead", "MailNotReply", "MailAllAccounts", "MailAllMails", "MailHasAttach", "MailOneWeek"
                If treeNode_4.Name = "MailAllAccounts" Then
                    collection_1 = New Microsoft.VisualBasic.Collection
                    Class5.common_0.GetAllNodes(tvFilter.Nodes, collection_1)

                    For Each treeNode_6 In collection_1
                        If treeNode_6.Name Like "MailServer*" Then WinPIM.Class5.smethod_87("Mail", treeNode_6.Name, Me.IsViewCheckButton2(treeNode_6))
                    Next
                Else
                    ' Checks run in a fixed order and a later match overwrites an earlier one: 1
                    ' all, 2 unread, 3 not replied, 4 has attachment. With MailNotRead and
                    ' MailHasAttach both checked, short_4 ends at 4; with none checked it stays 0.
                    ' MailOneWeek sets no code here and only triggers the search.
                    If Me.IsViewCheckButton2(tvFilter.Nodes.Find("MailAllMails", True)(0)) Then
                        short_4 = 1
                    End If
                    If Me.IsViewCheckButton2(tvFilter.Nodes.Find("MailNotRead", True)(0)) Then
                        short_4 = 2
                    End If
                    If Me.IsViewCheckButton2(tvFilter.Nodes.Find("MailNotReply", True)(0)) Then
                        short_4 = 3

                    End If
                    If Me.IsViewCheckButton2(tvFilter.Nodes.Find("MailHasAttach", True)(0)) Then
                        short_4 = 4

                    End If
                    WinPIM.Class5.smethod_87("Mail", "MailFilter", short_4)
                End If
                Me.SearchMail()

            Case Else
                ' Mid(..., 12) keeps the text after the 11-character "TasksRange_" prefix, so
                ' "TasksRange_2" stores "2" under Task/Range, which method_202 reads back as the
                ' month range.
                If treeNode_4.Name Like "TasksRange_*" Then
                    WinPIM.Class5.smethod_87("Task", "Range", Mid(treeNode_4.Name, 12))
                    Me.method_201(True)
                End If
                ' With UsersAll checked both lists are empty, meaning no filter. Otherwise entries
                ' are wrapped in double commas: User_ nodes add their display Text, while other
                ' children add their Name after its first four characters. With user "Ann" and
                ' node URL_x checked, str_8 is ",,Ann,," and str_10 is ",,x,,".
                If treeNode_4.Name Like "User_*" Or treeNode_4.Name = "UsersAll" Or treeNode_4.Name Like "URL_*" Then
                    If Me.IsViewCheckButton2(tvFilter.Nodes.Find("UsersAll", True)(0)) Then
                        str_8 = ""
                        str_10 = ""

                    Else
                        str_8 = ",,"
                        str_10 = ",,"
                        treeNode_5 = tvFilter.Nodes.Find("UsersAll", True)(0).FirstNode
                        Do Until treeNode_5 Is Nothing
                            If Me.IsViewCheckButton2(treeNode_5) Then
                                If treeNode_5.Name Like "User_*" = False Then
                                    str_10 = str_10 & Mid(treeNode_5.Name, 5) & ",,"
                                Else
                                    str_8 = str_8 & treeNode_5.Text & ",,"
                                End If
                            End If
                            treeNode_5 = treeNode_5.NextNode
                        Loop
                    End If
                    ' When CurrentView is 9, only the user list reaches taskModule. The second list in
                    ' str_10 is not used in that case.
                    If WinPIM.Class5.CurrentView <> 9 Then
                        ' Both lists go to calendarModule, then the month view is repainted with
                        ' the form's stored graphics_0 and dateTime_0.
                        WinPIM.Class5.calendarModule.SharedUsers = str_8
                        WinPIM.Class5.calendarModule.SubscribedCalendars = str_10
                        Me.PaintMonthView(Me.graphics_0, Me.dateTime_0, True, True)
                    Else

                        WinPIM.Class5.taskModule.UserFilter = str_8
                        Me.method_201(True)
                    End If
                End If
                ' Categories use single commas: with Cat_3 and Cat_7 checked, str_8 is ",3,7,". An
                ' empty string is used when CatAll is checked.
                If treeNode_4.Name Like "Cat_*" Or treeNode_4.Name = "CatAll" Then
                    If Me.IsViewCheckButton2(tvFilter.Nodes.Find("CatAll", True)(0)) Then
                        str_8 = ""
                    Else
                        str_8 = ","
                        treeNode_5 = tvFilter.Nodes.Find("CatAll", True)(0).FirstNode
                        Do Until treeNode_5 Is Nothing
                            If Me.IsViewCheckButton2(treeNode_5) Then

                                str_8 = str_8 & Mid(treeNode_5.Name, 5) & ","
                            End If
                            treeNode_5 = treeNode_5.NextNode
                        Loop
                    End If
                    ' Only views 7, 9 and 13 take the category list, each with its own refresh; in
                    ' any other view the list is built and dropped.
                    Select Case WinPIM.Class5.CurrentView
                        Case 7
                            WinPIM.Class5.calendarModule.CategoryFilter = str_8
                            Me.PaintMonthView(Me.graphics_0, Me.dateTime_0, True, True)
                        Case 9
                            WinPIM.Class5.taskModule.CategoryFilter = str_8
                            Me.method_201(True)
                        Case 13
                            WinPIM.Class5.mailModule.CategoryFilter = str_8
                            Me.SearchMail()
                    End Select

                End If
                ' Clicking one MailServer node stores the state of every MailServer* sibling under
                ' the same parent, not only the clicked one.
                If treeNode_4.Name Like "MailServer*" Then
                    For Each mozillaTree As TreeNode In treeNode_4.Parent.Nodes
                        If mozillaTree.Name Like "MailServer*" Then
                            WinPIM.Class5.smethod_87("Mail", mozillaTree.Name, Me.IsViewCheckButton2(mozillaTree))
                        End If
                    Next
                    Me.SearchMail()
                End If
        End Select

        ' Runs after every branch, including names that matched nothing.
        WinPIM.Class5.smethod_99()
    End Sub

    ''' <summary>
    ''' Derives a start and end date around dateTime_6 from the stored Task/Range value, writing
    ''' them through ByRef. Range 0 or any other value leaves both outputs unchanged.
    ''' </summary>
    Private Sub method_202(ByRef dateTime_6 As DateTime, ByRef dateTime_7 As DateTime, ByRef dateTime_8 As DateTime)
        Select Case CShort(WinPIM.Class5.smethod_86("Task", "Range", "0"))
            Case 1
                ' Year range: DateSerial gives midnight on 1 January and 31 December of
                ' dateTime_6's year.
                dateTime_7 = DateSerial(Year(dateTime_6), 1, 1)
                dateTime_8 = DateSerial(Year(dateTime_6), 12, 31)
            Case 2
                ' Month range: subtracting Day - 1 days gives the first of the month, e.g. the
                ' 15th minus 14 days; the end comes from DateInSameMonth(dateTime_6, -1). AddDays
                ' keeps dateTime_6's time of day.
                dateTime_7 = dateTime_6.AddDays(-dateTime_6.Day + 1)
                dateTime_8 = WinPIM.Class5.common_0.DateInSameMonth(dateTime_6, -1)
            Case 3
                ' Week range starting Sunday: Weekday with Sunday first returns 1 to 7, so a
                ' Wednesday gives 4, minus 3 days lands on Sunday, and the end is six days later,
                ' the Saturday.
                dateTime_7 = dateTime_6.AddDays(-Weekday(dateTime_6, FirstDayOfWeek.Sunday) + 1)
                dateTime_8 = dateTime_7.AddDays(6)
        End Select
    End Sub

    ''' <summary>
    ''' Refreshes whatever view CurrentView names. On Error Resume Next makes a failing step, such
    ''' as a Nothing selection, skip to the next line instead of aborting, so smethod_122 still runs
    ''' at the end.
    ''' </summary>
    Public Sub method_203()
        Dim treeNode_4 As TreeNode

        On Error Resume Next
        ' While RibbonChunk_4 is visible nothing is refreshed, and smethod_122 is skipped as well.
        If RibbonChunk_4.Visible = True Then Exit Sub

        Select Case WinPIM.Class5.CurrentView
            Case 7
                ' bool_10 chooses between CalendarPreview and a full method_238 repaint on
                ' graphics_0.
                If Me.bool_10 Then
                    Me.CalendarPreview()
                Else
                    Me.method_238(Me.graphics_0, True, True, True, False)
                End If

            Case 9
                Me.method_201(True)
            ' Focus moves to tvInfo before method_115 is called with its current selection, as
            ' though that node had been chosen again.
            Case 11
                Me.tvInfo.Focus()
                Me.method_205(False)
                Me.method_115(Me.tvInfo, New TreeViewEventArgs(Me.tvInfo.SelectedNode))
            ' method_204 runs before SearchMail, and method_159 is then called with tvMail's
            ' current node.
            Case 13
                Me.method_204()
                Me.SearchMail()
                Me.method_159(Me.tvMail, New System.Windows.Forms.TreeViewEventArgs(Me.tvMail.SelectedNode))
            ' Matches any view up to 6. Folder columns are saved unless the node is C_0 or Recent.
            ' treeNode_4 is captured before method_51 runs, and that captured node, given the
            ' current selection's text, is the one passed to method_56.
            Case Is <= 6
                treeNode_4 = Me.tvTreeView.SelectedNode
                If treeNode_4.Name <> "C_0" And treeNode_4.Name <> "Recent" Then
                    Me.SaveFolderColumns()
                End If
                Me.method_51()
                If Me.tvTreeView.SelectedNode.Tag <> "" Then
                    treeNode_4.Text = Me.tvTreeView.SelectedNode.Text
                    Me.method_56(Me.tvTreeView, New System.Windows.Forms.TreeViewEventArgs(treeNode_4))
                End If
        End Select
        Class5.smethod_122()
    End Sub

    ''' <summary>
    ''' Depth-first walk adding every non-empty node Name as a key with value 0; ContainsKey keeps a
    ''' repeated name from throwing, so the first one found wins.
    ''' </summary>
    Private Sub method_206(ByVal treeNodeCollection_0 As System.Windows.Forms.TreeNodeCollection, ByRef hashtable_0 As Hashtable)
        Dim int_25 As Int32

        For int_25 = 0 To treeNodeCollection_0.Count - 1
            If treeNodeCollection_0(int_25).Name <> "" Then
                If Not hashtable_0.ContainsKey(treeNodeCollection_0(int_25).Name) Then hashtable_0.Add(treeNodeCollection_0(int_25).Name, 0)
            End If
            ' Nodes.Count is used as a Boolean, so any child count other than zero recurses.
            If treeNodeCollection_0(int_25).Nodes.Count Then
                Me.method_206(treeNodeCollection_0(int_25).Nodes, hashtable_0)
            End If
        Next
    End Sub
#Region "集成自lvmail"

    Private Sub method_207(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvMail.ColumnClick
        ' SortColumn is a property passed ByRef, so VB copies it in and writes the value
        ' method_208 assigns back into lvMail.SortColumn on return.
        Me.method_208(Me.lvMail, e, Me.lvMail.SortColumn)
    End Sub

    ''' <summary>
    ''' A click on the current column flips the direction: Ascending becomes Descending, and
    ''' Descending or None becomes Ascending. A new column keeps the current direction, with None
    ''' turned into Ascending. The focused item's name is remembered so it can be scrolled back into
    ''' view after sorting.
    ''' </summary>
    Private Sub method_208(ByVal gclass0_0 As SortableListView, ByVal columnClickEventArgs_0 As System.Windows.Forms.ColumnClickEventArgs, ByRef int_25 As Int32)
        Dim string_47 As String

        If gclass0_0.FocusedItem IsNot Nothing Then string_47 = gclass0_0.FocusedItem.Name
        If columnClickEventArgs_0.Column <> int_25 Then


            int_25 = columnClickEventArgs_0.Column
            If gclass0_0.SortDirection = SortOrder.None Then gclass0_0.SortDirection = SortOrder.Ascending
        Else
            If gclass0_0.SortDirection <> SortOrder.Ascending Then
                gclass0_0.SortDirection = SortOrder.Ascending
            Else
                gclass0_0.SortDirection = SortOrder.Descending
            End If
        End If
        ' A negative column is clamped to 0 before SortListView; the comparer is still built from
        ' the clicked column.
        If int_25 < 0 Then int_25 = 0
        gclass0_0.ListViewItemSorter = New ListViewItemComparer(columnClickEventArgs_0.Column, gclass0_0.SortDirection, gclass0_0)
        WinPIM.Class5.SortListView(gclass0_0, int_25)
        If string_47 <> "" Then
            gclass0_0.Items.Item(string_47).EnsureVisible()
        End If
    End Sub
    Private Sub method_209(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvMail.ItemDrag
        ' Drags from the mail list start through DoDragDrop_Calendar with the list view as source.
        Me.DoDragDrop_Calendar(sender)
    End Sub
    Private Sub method_210(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvMail.KeyDown

        If e.KeyCode = Keys.Delete Then
            ' Delete acts only when an item has focus.
            If (Not Me.lvMail.FocusedItem Is Nothing And e.KeyCode = Keys.Delete) Then
                Me.mMailDel_Click(sender, e)
            End If
        End If
    End Sub
    Private Sub method_211(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvMail.KeyUp

        If Not Me.lvMail.FocusedItem Is Nothing Then
            ' Refreshing the buttons on key up keeps them in step with keyboard navigation.
            Me.UpdateMailButtons(Me.lvMail.FocusedItem.Tag, False)
        End If
    End Sub
    Private Sub method_212(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvMail.MouseDoubleClick
        Dim listViewItem_1 As ListViewItem = Me.lvMail.GetItemAt(e.X, e.Y)
        If listViewItem_1 IsNot Nothing Then
            ' Opens the item under the pointer, passing SearchKey only when tvMail's selected node
            ' is named "search", otherwise an empty string.
            WinPIM.Class5.dbmail_0.Show(listViewItem_1.Tag, False, IIf(Me.tvMail.SelectedNode IsNot Nothing AndAlso Me.tvMail.SelectedNode.Name = "search", WinPIM.Class5.SearchKey, ""))
        End If
    End Sub
    Private Sub method_213(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvMail.MouseMove
        ' Pointer position is kept on every move, X in float_3 and Y in float_2.
        Me.float_3 = e.X
        Me.float_2 = e.Y
    End Sub

    Private Sub method_214(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvMail.MouseUp
        ' With a focused item, the mail note change check runs before the buttons are updated.
        ' With none, a right click shows ContextMenuStrip1 and returns early, so the status text
        ' is not updated.
        If Not Me.lvMail.FocusedItem Is Nothing Then

            Class5.dbmail_0.CheckChange_MailNote()
            Me.UpdateMailButtons(Me.lvMail.FocusedItem.Tag, False)

        Else
            If e.Button = MouseButtons.Right Then
                Me.ContextMenuStrip1.Show(Me.lvMail, e.X, e.Y)
                Exit Sub
            End If
        End If
        Dim bool_3 As Boolean

        If (e.Button = MouseButtons.Right) Then
            ' The test with 16 takes precedence over the one with 20: 16 opens ItemTag, 20 opens
            ' CategoryMenu, and neither opens MailItemMenu.
            Dim bool_2 As Boolean = Me.ValidateMousePointIsMemo(Me.lvMail, 16, e)
            If Not bool_2 Then bool_3 = Me.ValidateMousePointIsMemo(Me.lvMail, 20, e)
            If bool_2 Then
                Me.ItemTag.Show(Me.lvMail, e.X, e.Y)
            Else
                If Not bool_3 Then

                    Me.MailItemMenu.Show(Me.lvMail, e.X, e.Y)
                Else
                    Me.CategoryMenu.Show(Me.lvMail, e.X, e.Y)
                End If
            End If
        End If
        ' Status text from resource 30131 with the item count and GetNativeMessageResult; it runs
        ' on every mouse-up except the early return.
        Me.SetStatusText(WinPIM.ResourceStrings.FormatString(30131, CStr(Me.lvMail.Items.Count), CStr(Me.lvMail.GetNativeMessageResult), ""))
    End Sub
#End Region

    'sort for tasklist
    Private Sub method_215(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvTask.ColumnClick
        ' Remembers the focused task's name so the item can be scrolled back into view after the
        ' reload.
        Dim string_47 As String
        Dim int_25 As Int32
        Dim i As Int32
        If Me.lvTask.FocusedItem IsNot Nothing Then string_47 = Me.lvTask.FocusedItem.Name

        If e.Column <> Me.lvTask.SortColumn Then
            Me.lvTask.SortColumn = e.Column
            ' taskModule.SortDirection holds the sort direction: 1 draws the UP icon and 2 draws DOWN. A new
            ' column keeps its direction, and 0 becomes 1.
            If Class5.taskModule.SortDirection = 0 Then
                Class5.taskModule.SortDirection = 1
            End If
        Else
            ' Clicking the same column toggles between 1 and 2; any value other than 1 becomes 1.
            If Class5.taskModule.SortDirection = 1 Then
                Class5.taskModule.SortDirection = 2
            Else
                Class5.taskModule.SortDirection = 1
            End If
        End If

        ' The column Name is turned into a sort key by ParseItemId, with 100 mapped to 9. Sorting
        ' happens in taskModule, and LoadTasks rebuilds the list rather than the list view sorting
        ' itself.
        WinPIM.Class5.ParseItemId(Me.lvTask.Columns.Item(e.Column).Name, int_25)
        If int_25 = 100 Then int_25 = 9
        WinPIM.Class5.taskModule.SortKey = int_25
        WinPIM.Class5.taskModule.LoadTasks(Me.dateTime_0, True, False)

        'change graphic represent of headers
        For i = 0 To lvTask.Columns.Count - 1
            ' Only columns whose ImageKey is empty, UP or DOWN are touched, so columns with
            ' another image keep it. Other columns lose their arrow and are left-aligned; the sort
            ' column gets UP for direction 1 and DOWN otherwise.
            Select Case Me.lvTask.Columns.Item(i).ImageKey
                Case "", "UP", "DOWN"
                Case Else
                    Continue For
            End Select
            If i <> lvTask.SortColumn Then
                If Me.lvTask.Columns.Item(i).ImageKey = "" Then
                    Continue For
                Else
                    Me.lvTask.Columns.Item(i).ImageKey = ""
                    Me.lvTask.Columns.Item(i).TextAlign = HorizontalAlignment.Left
                End If
            Else
                If WinPIM.Class5.taskModule.SortDirection = 1 Then
                    Me.lvTask.Columns.Item(i).ImageKey = "UP"
                Else
                    Me.lvTask.Columns.Item(i).ImageKey = "DOWN"
                End If
            End If
        Next

        If string_47 <> "" Then
            ' ContainsKey guards against the remembered task no longer being in the reloaded list.
            If Me.lvTask.Items.ContainsKey(string_47) Then
                Me.lvTask.Items(string_47).EnsureVisible()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two drop sources: with lvTask focused, the selected tasks are moved next to the target; with
    ''' lvPlan focused, the selected plan items become new tasks through method_217. Nothing is
    ''' moved in read-only mode.
    ''' </summary>
    Private Sub method_216(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvTask.DragDrop

        'a item is dragged on view
        Dim int_28 As Int16
        Dim int_29 As Int16
        Dim int_30 As Int32
        Dim int_31 As Int32
        Dim int_32 As Int32
        Dim int_33 As Int32
        Dim array_6() As String
        Dim int_34 As Integer
        Dim array_7() As String
        Dim string_50 As String, string_51 As String

        If Me.lvTask.Focused Then

            If WinPIM.Class5.IsReadOnlyMode Then Exit Sub
            If Not Me.listViewItem_0 Is Nothing Then

                ' The target id comes from listViewItem_0's Tag; with no target, int_31 stays 0
                ' and int_34 is 0.
                int_31 = CInt(Me.listViewItem_0.Tag)
                int_34 = WinPIM.Class5.taskModule.GetPreviousSiblingId(Me.listViewItem_0.Index)
            Else
                int_34 = 0
            End If
            ' Selected Task_* rows are collected into two parallel comma lists, ids in string_51
            ' and row indexes in string_50, so array_6(i) is the index of array_7(i).
            For int_28 = 0 To Me.lvTask.Items.Count - 1
                If Me.lvTask.Items.Item(int_28).Selected Then
                    If Me.lvTask.Items.Item(int_28).Name Like "Task_*" Then
                        WinPIM.Class5.AppendDelimited(string_51, Me.lvTask.Items.Item(int_28).Tag, ",", False)

                        WinPIM.Class5.AppendDelimited(string_50, CStr(CInt(int_28)), ",", False)
                    End If
                End If
            Next

            If string_51 = "" Then Exit Sub
            array_6 = Split(string_50, ",")
            array_7 = Split(string_51, ",")
            For int_29 = 0 To UBound(array_7)

                int_30 = CInt(array_7(int_29))
                'skip identical
                If int_30 = int_31 Then Continue For
                ' A dragged task is skipped when it is the target itself, or when its
                ' GetPreviousSiblingId already equals the target id.
                int_32 = WinPIM.Class5.taskModule.GetPreviousSiblingId(CInt(array_6(int_29)))
                int_33 = 0
                If int_32 = int_31 Then Continue For
                ' When the dragged task and the target report the same previous sibling id: if
                ' that id is non-zero, the task and its children are removed from the module list
                ' and placed at the target's row; if it is 0, it goes after the target's last
                ' child and its child entry is deleted.
                If int_32 = int_34 Then
                    'move in list if moved item was childnode
                    If int_32 <> 0 Then
                        WinPIM.Class5.taskModule.RemoveItemWithChildren(Me.lvTask.Items.Item("Task_" & CStr(int_30)).Index)
                        int_33 = Me.lvTask.Items.Item("Task_" & CStr(int_31)).Index
                    Else
                        int_33 = WinPIM.Class5.taskModule.FindLastChildIndex(int_31) + 1
                        WinPIM.Class5.taskModule.ChildDelete(int_30)
                    End If
                End If
                ' For a target id of 0 or less Move2 gets True; otherwise it gets whether the
                ' dragged row sits above the target row, e.g. row 2 onto row 5 gives True.
                If int_31 <= 0 Then
                    WinPIM.Class5.dbtask_0.Move2(int_30, int_31, True)
                Else
                    WinPIM.Class5.dbtask_0.Move2(int_30, int_31, Me.lvTask.Items.Item("Task_" & CStr(int_30)).Index < Me.lvTask.Items.Item("Task_" & CStr(int_31)).Index)
                End If

                ' int_33 is used as a Boolean, so an index of 0 means no move in the list.
                If int_33 Then WinPIM.Class5.taskModule.MoveTask(int_30, int_33)
            Next
        End If
        If Me.lvPlan.Focused Then
            Dim string_52 As String = WinPIM.Class5.GetSelectedIds(Me.lvPlan)
            Me.method_217(string_52)
        End If
    End Sub

    Private Sub method_217(ByVal string_5 As String, Optional ByVal dateTime_6 As DateTime = #12:00:00 PM#)
        Dim array_2() As String
        Dim string_53 As String
        Dim array_3() As String
        Dim int_15 As Integer
        ' The id list is quoted for the IN clause: "3,8" becomes ROWID in ('3','8'). Rows come
        ' back split by vbNullChar, with fields split by Chr(1) in the order Body, Contacts,
        ' Categories, Subject.
        string_53 = WinPIM.Class5.dbappointment_0.Query("select Body,Contacts,Categories,Subject from main where ROWID in ('" & Replace(Replace(string_5, "'", "''"), ",", "','") & "')")
        array_2 = Split(string_53, vbNullChar)
        For int_15 = 0 To UBound(array_2)
            array_3 = Split(array_2(int_15), Chr(1))
            ' NewWindow takes the fields in a different order from the select: Contacts, Body,
            ' Categories, then Subject; dateTime_6 defaults to the time literal 12:00 PM.
            WinPIM.Class5.dbtask_0.NewWindow(array_3(1), array_3(0), array_3(2), 0, array_3(3), dateTime_6, False)
        Next int_15
    End Sub

    Private Sub method_218(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvTask.DragOver
        Dim point_2 As Point
        Dim int_29 As Integer
        Dim bool_16 As Boolean

        point_2 = New Point(e.X, e.Y)
        ' DragEventArgs gives screen coordinates, so they are converted to client coordinates
        ' before the hit test.
        point_2 = Me.lvTask.PointToClient(point_2)
        Dim listViewItem_1 As ListViewItem = CType(sender, System.Windows.Forms.ListView).GetItemAt(point_2.X, point_2.Y)
        ' Empty space accepts the drop with a Nothing target. Over an item, a move is allowed only
        ' when Class5.gclass0_0 has focus and the item is not selected; otherwise bool_16 stays
        ' False and the effect is None.
        If listViewItem_1 Is Nothing Then
            bool_16 = True
        Else
            If Class5.gclass0_0.Focused = True AndAlso listViewItem_1.Selected = False Then
                bool_16 = True
                ' The descendant check runs only once an earlier DragOver has stored a target. Any
                ' selected row whose descendant is the hovered row (IsDescendantAt true) rejects
                ' the drop.
                If Me.listViewItem_0 IsNot Nothing Then

                    For int_29 = 0 To Me.lvTask.Items.Count - 1

                        If Me.lvTask.Items.Item(int_29).Selected Then

                            If WinPIM.Class5.taskModule.IsDescendantAt(CShort(int_29), listViewItem_1.Index) Then
                                bool_16 = False

                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        End If
        If bool_16 = False Then
            e.Effect = DragDropEffects.None
        Else
            ' Only accepted positions update listViewItem_0; a rejected position leaves the
            ' previous target in place.
            Me.listViewItem_0 = listViewItem_1
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub method_219(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvTask.ItemDrag
        ' Drags from the task list start the same way as from the mail list.
        Me.DoDragDrop_Calendar(sender)
    End Sub

    Private Sub method_220(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvTask.KeyDown
        If Not Me.lvTask.FocusedItem Is Nothing Then
            If e.KeyCode = Keys.Delete Then
                ' The task list holds mixed items, so Delete is routed by name prefix: Mail_ and
                ' Contact_ items use their own delete handlers, and anything else is deleted as a
                ' task.
                If Me.lvTask.FocusedItem.Name Like "Mail_*" Then
                    Me.mMailDel_Click(sender, e)
                ElseIf Me.lvTask.FocusedItem.Name Like "Contact_*" Then
                    Me.mContactDel_Click(sender, e)
                Else
                    Me.mnuTaskDel_Click(sender, e)
                End If

            End If
        End If
    End Sub

End Class
End Namespace

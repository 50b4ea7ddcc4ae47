Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ' The data files the network queries of the filter tree name (Common.QueryJoin).
    Private Const iUsersDB As String = "contacts.wpx"
    Private Const iTasksDB As String = "tasks.wpx"
    Private Const iCalendarDB As String = "calendar.wpx"
    ' The calendar's task and diary nodes start unchecked while set.
    Private bNoImg As Boolean
    ' The subscribed calendars are downloaded again on this thread (method_423).
    Private thread_2 As System.Threading.Thread

#Region "Filter tree"

    ''' <summary>
    ''' Sets a node of the filter tree on or off. An option (Tag "OPTION") turns its sibling options
    ''' off. A checkbox group (Tag "CHECKBOX2") takes its children along; bOnly (a click on the
    ''' label) leaves the clicked checkbox as the only one on among its siblings. A parent checkbox
    ''' shows the state of its children (UpdateSearchGroupImage).
    ''' </summary>
    Private Sub method_174(ByVal node As TreeNode, ByVal bChecked As Boolean, ByVal bOnly As Boolean)
        If node Is Nothing Then Exit Sub
        If CStr(node.Tag) = "OPTION" Then
            If Not node.Parent Is Nothing Then
                For Each sibling As TreeNode In node.Parent.Nodes
                    If CStr(sibling.Tag) = "OPTION" Then
                        sibling.ImageKey = "OPTION_0"
                        sibling.SelectedImageKey = "OPTION_0"
                    End If
                Next
            End If
            node.ImageKey = IIf(bChecked, "OPTION_1", "OPTION_0")
            node.SelectedImageKey = node.ImageKey
            Exit Sub
        End If

        If bOnly And bChecked And Not node.Parent Is Nothing Then
            For Each sibling As TreeNode In node.Parent.Nodes
                If CStr(sibling.Tag) = "CHECKBOX" Then
                    sibling.ImageKey = "CHECK_0"
                    sibling.SelectedImageKey = "CHECK_0"
                End If
            Next
        End If
        node.ImageKey = IIf(bChecked, "CHECK_1", "CHECK_0")
        node.SelectedImageKey = node.ImageKey
        If CStr(node.Tag) = "CHECKBOX2" Then
            For Each child As TreeNode In node.Nodes
                If CStr(child.Tag) = "CHECKBOX" Then
                    child.ImageKey = node.ImageKey
                    child.SelectedImageKey = node.ImageKey
                End If
            Next
        End If
        If Not node.Parent Is Nothing Then
            If CStr(node.Parent.Tag) = "CHECKBOX" Or CStr(node.Parent.Tag) = "CHECKBOX2" Then UpdateSearchGroupImage(node.Parent)
        End If
    End Sub

    ''' <summary>
    ''' The range nodes 1 to 3 of the task filter show the year, the month and the week around
    ''' today, the periods the task list uses for them (TaskListController.LoadTasks).
    ''' </summary>
    Private Sub SetRange()
        Dim weekStart As Date = Today.AddDays(-Weekday(Today, FirstDayOfWeek.Sunday) + 1)
        tvFilter.Nodes.Find("TasksRange_1", True)(0).Text = CStr(Year(Today))
        tvFilter.Nodes.Find("TasksRange_2", True)(0).Text = Today.ToString("y")
        tvFilter.Nodes.Find("TasksRange_3", True)(0).Text = weekStart.ToShortDateString & " - " & weekStart.AddDays(6).ToShortDateString
    End Sub

#End Region

#Region "Calendar and tasks"

    ''' <summary>
    ''' The first opening of the calendar or task module: the calendar and task filters and views
    ''' saved at the last close (SaveAndCloseModules) come back, and the subscribed calendars are
    ''' downloaded again in the background.
    ''' </summary>
    Private Sub method_21()
        Class5.calendarModule.CategoryFilter = Class5.smethod_86("Calendar", "CatFilter", "")
        Class5.calendarModule.SharedUsers = Class5.smethod_86("Calendar", "UserFilter", "")
        Class5.calendarModule.SubscribedCalendars = Class5.smethod_86("Calendar", "URLFilter", "")
        bool_8 = CBool(Class5.smethod_86("Calendar", "WeekView", False))
        bool_9 = CBool(Class5.smethod_86("Calendar", "DayView", False))
        bool_10 = CBool(Class5.smethod_86("Calendar", "TodayView", False))
        Class5.taskModule.CategoryFilter = Class5.smethod_86("Task", "CatFilter", "")
        Class5.taskModule.UserFilter = Class5.smethod_86("Task", "UserFilter", "")
        Class5.taskModule.SortKey = CInt(Class5.smethod_86("Task", "SortIndex", CInt(Class5.taskModule.SortKey)))
        Class5.taskModule.SortDirection = CInt(Class5.smethod_86("Task", "SortOrder", Class5.taskModule.SortDirection))
        bool_1 = True

        If Class5.smethod_86("Calendar", "Subscribe", "") <> "" Then
            thread_2 = New System.Threading.Thread(AddressOf method_423)
            thread_2.Priority = System.Threading.ThreadPriority.BelowNormal
            thread_2.Start()
        End If
    End Sub

    ''' <summary>Loads the task list for the date picked in the month calendar.</summary>
    Public Sub method_201(ByVal keepFocus As Boolean)
        ' SaveAndCloseModules clears the columns, so they are built again when none exist.
        If lvTask.Columns.Count = 0 Then Class5.taskModule.ResetColumns()
        Class5.taskModule.LoadTasks(dpNav.SelectionStart, keepFocus, False)
    End Sub

    Private Sub method_172()
        lvPlan.Columns(0).Text = ResourceStrings.GetString(30114) & " (" & dpNav.SelectionStart.Date & ")"
    End Sub

    ''' <summary>Lists the appointments of a day beside the task list (lvPlan).</summary>
    Private Sub method_183(ByVal planDate As Date)
        ' Errors do not stop the fill. Execution continues with the next statement.
        On Error Resume Next
        lvPlan.Items.Clear()

        Dim criteria As String = Nothing
        Class5.calendarModule.BuildFilter(criteria)

        Dim result As String = Class5.calendarModule.GetDayList(planDate, criteria)
        If result = "" Then Exit Sub

        Dim ids() As String = Split(result, ",")
        Dim n As Short
        Dim item As ListViewItem
        For n = 0 To CShort(UBound(ids))
            ' The list may leave empty entries between commas.
            If Trim(ids(n)) = "" Then Continue For

            ' This loads the appointment, so the buffer reads below refer to this id.
            Class5.dbappointment_0.GetBuffer(CInt(Trim(ids(n))))

            ' A negative reminder gets the CALENDAR icon. Zero or more gets ALARM.
            item = lvPlan.Items.Add("Time_" & Trim(ids(n)), CStr(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.Subject)), IIf(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.Reminder) >= 0, "ALARM", "CALENDAR"))
        Next
    End Sub

#End Region

End Class
End Namespace

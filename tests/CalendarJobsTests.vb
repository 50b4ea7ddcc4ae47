Imports System.Reflection
Imports System.Windows.Forms
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>The calendar, task and note jobs through the main window: appointments and the calendar's
''' views, tasks, follow-up flags, notes and diary, subscribed calendars, the today view, reminders.</summary>
Public Class CalendarJobsTests

    ' The main window on a module (1 contacts, 7 calendar, 9 tasks, 11 notes) as its ribbon tab opens it.
    Private Shared Function OpenModule(ByVal view As Short) As frmMain
        Dim main As frmMain = ProgramSession.Main()
        ' Calendar filters other tests picked (users, subscribed calendars) are cleared: the filter tree picks them again, as at a start.
        Class5.calendarModule.SharedUsers = ""
        Class5.calendarModule.SubscribedCalendars = ""
        ' The start names the language before the login (method_46); the tab change and the layout wait for it.
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", view)
        Return main
    End Function

    ' A field of the main window that its mouse handlers set or its drawing fills.
    Private Shared Property Field(ByVal main As frmMain, ByVal name As String) As Object
        Get
            Return GetType(frmMain).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(main)
        End Get
        Set(ByVal value As Object)
            GetType(frmMain).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(main, value)
        End Set
    End Property

    ' The window a new button opened, filled with field, value pairs and saved; its ROWID.
    Private Shared Function SaveNew(ByVal main As frmMain, ByVal button As String, ByVal ParamArray fields() As Object) As Integer
        ProgramSession.Invoke(main, button, Nothing, EventArgs.Empty)
        Dim w As ItemWindow = LastWindow()
        For i As Integer = 0 To fields.Length - 1 Step 2
            w.Value(fields(i)) = fields(i + 1)
        Next
        Dim id As Integer = w.Save()
        w.Close()
        Return id
    End Function

    ' The appointments and other items the month or week view drew, cell by cell.
    Private Shared Function Drawn(ByVal main As frmMain) As String
        Return String.Join("", CType(Field(main, "string_4"), String()))
    End Function

    <Fact>
    Public Sub AppointmentIsMadeEditedCopiedAndMovedInTheCalendarViews()
        Dim main As frmMain = OpenModule(7)
        ProgramSession.Invoke(main, "Button_13_Activate", Nothing, EventArgs.Empty)
        ' Go to a date (the date the picker of the ribbon's further options gives).
        Dim day As New Date(2027, 3, 10)
        ProgramSession.Invoke(main, "method_355", day)
        Assert.Equal(day, main.dpNav.SelectionStart)
        Assert.Equal(day.ToString("y"), main.lblMonth.Text)

        ' A new appointment on that day, drawn in the month.
        Dim id As Integer = SaveNew(main, "Button_41_Activate", DBAppointment.AppointmentFields.Subject, "Dentist",
                                    DBAppointment.AppointmentFields.StartTime, day.AddHours(10), DBAppointment.AppointmentFields.EndTime, day.AddHours(11))
        Assert.Contains(vbTab & id & ",", Drawn(main))

        ' The week and day views, and its edit from the week's menu (the item the right click hit).
        ProgramSession.Invoke(main, "Button_14_Activate", Nothing, EventArgs.Empty)
        Field(main, "int_9") = id
        ProgramSession.Invoke(main, "mnuTimeEdit_Click", Nothing, EventArgs.Empty)
        Assert.Equal(id, LastWindow().ID)
        LastWindow().Value(DBAppointment.AppointmentFields.Subject) = "Dentist again"
        LastWindow().Save()
        LastWindow().Close()
        ' Copied onto two o'clock of another day in the hour grid, it starts at that hour.
        Field(main, "int_2") = id
        Field(main, "dateTime_2") = day.AddDays(3).AddHours(14)
        ProgramSession.Invoke(main, "mnuDragCopy_Click", Nothing, EventArgs.Empty)
        Assert.Equal("14:00", Class5.dbappointment_0.Query("select substr(Start,12,5) from main where ROWID=(select max(ROWID) from main)"))
        ' The older week layout (two columns of three days) has no week number column: its left edge is its Monday.
        ProgramSession.Invoke(main, "MenuItem_48_Activate", Nothing, EventArgs.Empty)
        Field(main, "dateTime_0") = day
        Field(main, "float_1") = 200.0F
        Field(main, "float_0") = 100.0F
        Assert.Equal(New Date(2027, 3, 8), ProgramSession.Invoke(main, "method_290", 5.0F, 5.0F, False))
        ProgramSession.Invoke(main, "Button_15_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(Format(day, "long date"), main.lblMonth.Text)

        ' Dragged onto other days of the month: copied to one, moved to another.
        ProgramSession.Invoke(main, "Button_13_Activate", Nothing, EventArgs.Empty)
        Field(main, "int_2") = id
        Field(main, "int_3") = 1
        Field(main, "dateTime_2") = day.AddDays(1)
        ProgramSession.Invoke(main, "mnuDragCopy_Click", Nothing, EventArgs.Empty)
        Field(main, "dateTime_2") = day.AddDays(2)
        ProgramSession.Invoke(main, "mnuDragMove_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Dentist again" & ChrW(1) & "2027-03-11",
                     Class5.dbappointment_0.Query("select Subject,substr(Start,1,10) from main where ROWID=(select max(ROWID) from main)"))
        Assert.Equal("2027-03-12", Class5.dbappointment_0.Query("select substr(Start,1,10) from main where ROWID=" & id))

        ' Back to today, and the next month.
        ProgramSession.Invoke(main, "Button_18_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(Today, main.dpNav.SelectionStart)
        ProgramSession.Invoke(main, "bMonthNext_Click", Nothing, EventArgs.Empty)
        Assert.Equal(Today.AddMonths(1).ToString("y"), main.lblMonth.Text)
    End Sub
    ' The task list row of a task, focused as a click leaves it.
    Private Shared Sub FocusTask(ByVal main As frmMain, ByVal id As Integer)
        ' The list's selection is read from its window (Mono has none before it is made).
        main.lvTask.Handle.ToInt32()
        For Each row As ListViewItem In main.lvTask.Items
            row.Selected = row.Name = "Task_" & id
        Next
        main.lvTask.FocusedItem = main.lvTask.Items("Task_" & id)
    End Sub

    <Fact>
    Public Sub TaskIsMadeWithSubtasksIndentedOutdentedFoldedAndDone()
        Dim main As frmMain = OpenModule(9)
        SaveNew(main, "Button_38_Activate", DBTask.TaskFields.Subject, "Plan the trip")
        SaveNew(main, "Button_38_Activate", DBTask.TaskFields.Subject, "Book a hotel")
        Dim parentOf = Function(id As Integer) CInt(Class5.dbtask_0.Query("select Parent from main where ROWID=" & id))

        ' The lower row is indented under the row above at its level; then a subtask of that one, and one at the same level.
        Dim trip As Integer = CInt(main.lvTask.Items(0).Tag), hotel As Integer = CInt(main.lvTask.Items(1).Tag)
        FocusTask(main, hotel)
        ProgramSession.Invoke(main, "Button_20_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(trip, parentOf(hotel))
        FocusTask(main, trip)
        Dim train As Integer = SaveNew(main, "MenuItem_68_Activate", DBTask.TaskFields.Subject, "Buy the tickets")
        Assert.Equal(trip, parentOf(train))
        FocusTask(main, train)
        Dim bags As Integer = SaveNew(main, "MenuItem_67_Activate", DBTask.TaskFields.Subject, "Pack")
        Assert.Equal(trip, parentOf(bags))

        ' Folded and unfolded.
        ProgramSession.Invoke(main, "Button_35_Activate", Nothing, EventArgs.Empty)
        Assert.False(main.lvTask.Items.ContainsKey("Task_" & train))
        ProgramSession.Invoke(main, "Button_24_Activate", Nothing, EventArgs.Empty)
        Assert.True(main.lvTask.Items.ContainsKey("Task_" & train))

        ' Outdented to the top, edited from the menu and marked done.
        FocusTask(main, hotel)
        ProgramSession.Invoke(main, "Button_19_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(0, parentOf(hotel))
        FocusTask(main, hotel)
        ProgramSession.Invoke(main, "mnuTaskEdit_Click", Nothing, EventArgs.Empty)
        Assert.Equal(hotel, LastWindow().ID)
        LastWindow().Close()
        ProgramSession.Invoke(main, "Button_11_Activate", Nothing, EventArgs.Empty)
        Assert.Equal("2", Class5.dbtask_0.Query("select Status from main where ROWID=" & hotel))
        ' With the done tasks' filter off it leaves the list; on again, it is back.
        Dim doneFilter As TreeNode = main.tvFilter.Nodes.Find("ShowDoneTasks", True).Single()
        For Each shown As Boolean In {False, True}
            ProgramSession.Invoke(main, "method_174", doneFilter, shown, False)
            ProgramSession.Invoke(main, "method_200", doneFilter)
            Assert.Equal(shown, main.lvTask.Items.ContainsKey("Task_" & hotel))
        Next
    End Sub
    <Fact>
    Public Sub ContactIsFlaggedForTomorrowThenDoneThenCleared()
        Dim main As frmMain = OpenModule(1)
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        main.lvListView.Handle.ToInt32()
        Dim id As Integer = SaveNew(main, "Button_0_Activate", DBContact.ContactFields.FullName, "Flag Person")
        ProgramSession.Invoke(main, "RefreshContactList")
        For Each row As ListViewItem In main.lvListView.Items
            row.Selected = row.Name = "C_" & id
        Next
        main.lvListView.FocusedItem = main.lvListView.Items("C_" & id)
        Dim flag = Function() Class5.dbcontact_0.Query("select substr(TaskDate,1,10)||' '||TaskTag from main where ROWID=" & id)

        ProgramSession.Invoke(main, "mContactTagTommorow_Click", Nothing, EventArgs.Empty)
        Assert.Equal(Today.AddDays(1).ToString("yyyy-MM-dd") & " 1", flag())
        ProgramSession.Invoke(main, "mContactTagDone_Click", Nothing, EventArgs.Empty)
        Assert.Equal(Today.ToString("yyyy-MM-dd") & " 2", flag())
        ' The task list lists the flagged contact beside the tasks.
        Assert.True(OpenModule(9).lvTask.Items.ContainsKey("Contact_" & id))
        OpenModule(1)
        ProgramSession.Invoke(main, "mContactTagClear_Click", Nothing, EventArgs.Empty)
        Assert.EndsWith(" 0", flag())
    End Sub
    <Fact>
    Public Sub NoteIsMadeOpenedTaggedAndKeptInTheDiary()
        Dim main As frmMain = OpenModule(11)
        ' The notes folder, where a new note goes.
        Dim folder As TreeNode = main.tvInfo.Nodes("C_0").Nodes("C_1")
        main.tvInfo.SelectedNode = folder
        main.lvInfo.Handle.ToInt32()
        Dim id As Integer = SaveNew(main, "Button_39_Activate", DBNote.NoteFields.Subject, "Shopping", DBNote.NoteFields.Note, "Milk")
        ProgramSession.Invoke(main, "method_205", False)
        ProgramSession.Invoke(main, "method_115", main.tvInfo, New TreeViewEventArgs(folder))
        ' The notes listed, by the id their row's Tag begins with.
        Dim listed = Function() main.lvInfo.Items.Cast(Of ListViewItem)().Select(Function(row) Split(CStr(row.Tag), "_")(0)).ToArray()
        Dim item As ListViewItem = main.lvInfo.Items(Array.IndexOf(listed(), CStr(id)))

        ' A double click on its row opens it; its tags typed there (kept as ",a,b,") make a tag's node, which lists it.
        Dim p As Drawing.Point = item.Bounds.Location + New Drawing.Size(3, 3)
        ProgramSession.Invoke(main, "method_132", main.lvInfo, New MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0))
        Assert.Equal(id, LastWindow().ID)
        ' Field 21 is the Tag column.
        LastWindow().Box(21).Text = "errands"
        ProgramSession.ClickButton(LastWindow(), 10220)
        Assert.Equal(",errands,", Class5.dbnote_0.Query("select Tag from main where ROWID=" & id))
        ProgramSession.Invoke(main, "method_205", False)
        main.tvInfo.SelectedNode = main.tvInfo.Nodes("T_").Nodes("T_errands")
        ProgramSession.Invoke(main, "method_115", main.tvInfo, New TreeViewEventArgs(main.tvInfo.SelectedNode))
        Assert.Equal({CStr(id)}, listed())

        ' A note made in the diary is dated today and listed under its month.
        main.tvInfo.SelectedNode = main.tvInfo.Nodes("S_")
        Dim entry As Integer = SaveNew(main, "Button_39_Activate", DBNote.NoteFields.Subject, "Today's entry")
        ProgramSession.Invoke(main, "method_205", False)
        Dim month As TreeNode = main.tvInfo.Nodes.Find("S_" & Today.ToString("yyyyMM"), True).Single()
        main.tvInfo.SelectedNode = month
        ProgramSession.Invoke(main, "method_115", main.tvInfo, New TreeViewEventArgs(month))
        Assert.Contains(CStr(entry), listed())
    End Sub
    <Fact>
    Public Sub InternetCalendarIsSubscribedAndShownAsAFilterNode()
        Dim main As frmMain = OpenModule(7)
        ' The calendar served by a file address; the URL the subscribe box takes (Button_32_Activate
        ' asks for it in a dialog) is stored as it stores it, and its refresh runs as its thread does.
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "holidays.ics")
        IO.File.WriteAllText(file, "BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "X-WR-CALNAME:Holidays" & vbCrLf &
            "BEGIN:VEVENT" & vbCrLf & "UID:ny2027@test" & vbCrLf & "DTSTART;VALUE=DATE:20270101" & vbCrLf & "DTEND;VALUE=DATE:20270102" & vbCrLf &
            "SUMMARY:New Year" & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR" & vbCrLf)
        Dim url As String = New Uri(file).AbsoluteUri
        Class5.smethod_87("Calendar", "Subscribe", url)
        Dim key As String = CStr(ProgramSession.Invoke(main, "GetCRC32", url))
        Class5.smethod_87("Calendar", key, "")
        ProgramSession.Invoke(main, "method_423")

        Assert.Equal("New Year", Class5.dbappointment_0.Query("select Subject from main where URL='" & url & "'"))
        Assert.Equal({"Holidays", url}, Split(Class5.smethod_86("Calendar", key, ""), vbTab).Skip(1).Take(2).ToArray())
        Assert.Equal("Holidays", main.tvFilter.Nodes.Find("URL_" & key, True).Single().Text)
        ' Its day is drawn in the month.
        ProgramSession.Invoke(main, "Button_13_Activate", Nothing, EventArgs.Empty)
        ProgramSession.Invoke(main, "method_355", New Date(2027, 1, 1))
        Assert.Contains(vbTab & Class5.dbappointment_0.Query("select ROWID from main where URL='" & url & "'") & ",", Drawn(main))
        ' The subscription goes again, as its node's delete takes it out of the list.
        Class5.smethod_87("Calendar", "Subscribe", "")
    End Sub
    <Fact>
    Public Sub CalendarWhoseAddressLiesInsideASubscribedOneIsSubscribedToo()
        Dim main As frmMain = OpenModule(7)
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "feed.ics")
        IO.File.WriteAllText(file, "BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "X-WR-CALNAME:Feed" & vbCrLf & "END:VCALENDAR" & vbCrLf)
        ' Feeds 12 and 1 of one address; feed 12 is subscribed already.
        Dim url As String = New Uri(file).AbsoluteUri & "?id="
        Class5.smethod_87("Calendar", "Subscribe", url & "12")
        ' The subscribe button asks for the address in a box and refreshes the calendars on a thread.
        ProgramSession.Answer(Sub() ProgramSession.Invoke(main, "Button_32_Activate", Nothing, EventArgs.Empty),
                              Sub(box)
                                  box.Controls.OfType(Of TextBox)().Single().Text = url & "1"
                                  CType(box.AcceptButton, Button).PerformClick()
                              End Sub)
        ' The thread hands the view's refresh to the window's thread.
        Do While CType(Field(main, "thread_2"), Threading.Thread).IsAlive
            Application.DoEvents()
        Loop
        Assert.Equal({url & "12", url & "1"}, Split(Class5.smethod_86("Calendar", "Subscribe", ""), ","))
        Class5.smethod_87("Calendar", "Subscribe", "")
    End Sub
    <Fact>
    Public Sub LastDayOfTheMonthGridIsSelectedInTheMonthShown()
        Dim main As frmMain = OpenModule(7)
        ProgramSession.Invoke(main, "Button_13_Activate", Nothing, EventArgs.Empty)
        ' The month grid shows the days of the months beside it (the view menu's item).
        Dim adjacent As Boolean = main.MenuItem_46.Checked
        If Not adjacent Then ProgramSession.Invoke(main, "MenuItem_46_Activate", Nothing, EventArgs.Empty)
        Try
            Dim day As New Date(2027, 3, 10)
            ProgramSession.Invoke(main, "method_355", day)
            ' Its last cell, a day of April, is selected in the March grid like the other April days.
            Dim lastCell As Date = Class5.dbappointment_0.CalendarFirstDay(day).AddDays(CInt(Field(main, "int_8")) * 7 - 1)
            ProgramSession.Invoke(main, "method_355", lastCell)
            Assert.Equal(lastCell, main.dpNav.SelectionStart)
            Assert.Equal(day.ToString("y"), main.lblMonth.Text)
        Finally
            If Not adjacent Then ProgramSession.Invoke(main, "MenuItem_46_Activate", Nothing, EventArgs.Empty)
        End Try
    End Sub
    <Fact>
    Public Sub TodayViewListsTheComingDaysAsItsDaysMenuSets()
        Dim main As frmMain = OpenModule(7)
        Dim soon As Date = Today.AddDays(3).AddHours(9)
        Dim id As Integer = SaveNew(main, "Button_41_Activate", DBAppointment.AppointmentFields.Subject, "Soon",
                                    DBAppointment.AppointmentFields.StartTime, soon, DBAppointment.AppointmentFields.EndTime, soon.AddHours(1))
        Dim shown = Function() main.picCal.Controls.ContainsKey("A" & soon.ToString("yyyyMMdd") & "_" & id)

        ' The window is not shown, and Mono's split panels report no size while their window is hidden
        ' (the view draws nothing then): the window counts as shown while the view is drawn.
        Dim shownFlag As FieldInfo = GetType(Control).GetField("is_visible", BindingFlags.Instance Or BindingFlags.NonPublic)
        shownFlag.SetValue(main, True)
        Try
            ProgramSession.Invoke(main, "Button_16_Activate", Nothing, EventArgs.Empty)
            Dim days As New Divelements.SandRibbon.MenuItem With {.Text = "5"}
            ProgramSession.Invoke(main, "MenuToday_Days_Activate", days, EventArgs.Empty)
            Assert.True(shown())
            ' Two days from today leave it out.
            days.Text = "2"
            ProgramSession.Invoke(main, "MenuToday_Days_Activate", days, EventArgs.Empty)
            Assert.Equal("2", Class5.smethod_86("Setting", "TodayDays", ""))
            Assert.False(shown())
            ' A task without a day is listed while the no-due tasks item (MenuItem_93) is checked.
            SaveNew(main, "Button_38_Activate", DBTask.TaskFields.Subject, "Someday")
            For Each noDue As Boolean In {False, True}
                main.MenuItem_93.Checked = Not noDue
                ProgramSession.Invoke(main, "mnuShowNoDueTasks_Activate", main.MenuItem_93, EventArgs.Empty)
                Assert.Equal(noDue, main.picCal.Controls.Cast(Of Control)().Any(Function(c) c.Text.Contains("Someday")))
            Next
            ProgramSession.Invoke(main, "Button_13_Activate", Nothing, EventArgs.Empty)
        Finally
            shownFlag.SetValue(main, False)
        End Try
    End Sub
    <Fact>
    Public Sub AppointmentReminderIsKeptAndDescribedInItsTip()
        ' The alarms themselves are fired by a separate notice program; the program keeps each item's reminder.
        Dim main As frmMain = OpenModule(7)
        Dim start As Date = Today.AddDays(5).AddHours(14)
        Dim id As Integer = SaveNew(main, "Button_41_Activate", DBAppointment.AppointmentFields.Subject, "Reminded",
                                    DBAppointment.AppointmentFields.StartTime, start, DBAppointment.AppointmentFields.EndTime, start.AddHours(1),
                                    DBAppointment.AppointmentFields.AlarmDistance, 120)
        Assert.Equal("120", Class5.dbappointment_0.Query("select ReminderTimeBeforeStart from main where ROWID=" & id))
        ' Two hours before (whole hours are told in hours); none without a reminder.
        Assert.Contains(ResourceStrings.FormatString(30164, "2", ResourceStrings.GetString(21242)), Class5.calendarModule.GetAppointmentDescription(id))
        Class5.dbappointment_0.Execute("update main set ReminderTimeBeforeStart=-1 where ROWID=" & id, True)
        Assert.DoesNotContain(ResourceStrings.FormatString(30164, "2", ResourceStrings.GetString(21242)), Class5.calendarModule.GetAppointmentDescription(id))
    End Sub
    <Fact>
    Public Sub RecentContactsNodeListsThoseChangedInThePeriodItsMenuSets()
        Dim main As frmMain = OpenModule(1)
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        main.lvListView.Handle.ToInt32()
        Dim fresh As Integer = SaveNew(main, "Button_0_Activate", DBContact.ContactFields.FullName, "Changed Today")
        Dim older As Integer = SaveNew(main, "Button_0_Activate", DBContact.ContactFields.FullName, "Changed Lately")
        Class5.dbcontact_0.Execute("update main set ModifyTime='" & Class5.FormatDbDate(Today.AddDays(-20), True) & "' where ROWID=" & older, True)
        Dim listed = Function(id As Integer) main.lvListView.Items.ContainsKey("C_" & id)

        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("Recent")
        ProgramSession.Invoke(main, "MenuItem_88_Activate", Nothing, EventArgs.Empty)
        Assert.True(listed(fresh))
        Assert.False(listed(older))
        ProgramSession.Invoke(main, "MenuItem_89_Activate", Nothing, EventArgs.Empty)
        Assert.True(listed(older))
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
    End Sub
    <Fact>
    Public Sub NoteTreeIsDrawnWithNoNodeSelectedAndANotebookNoNoteCarriesIsDeleted()
        Dim main As frmMain = OpenModule(11)
        ' The tree draws its nodes itself (and no background): filled, with no node selected, its
        ' nodes' texts are drawn all the same. (The window is not shown: it counts as shown, as Mono
        ' draws only the nodes of a tree shown.)
        Dim shownFlag As FieldInfo = GetType(Control).GetField("is_visible", BindingFlags.Instance Or BindingFlags.NonPublic)
        shownFlag.SetValue(main, True)
        Try
            main.tvInfo.SelectedNode = Nothing
            Using picture As New Drawing.Bitmap(main.tvInfo.Width, main.tvInfo.Height)
                main.tvInfo.DrawToBitmap(picture, New Drawing.Rectangle(Drawing.Point.Empty, picture.Size))
                Dim node As Drawing.Rectangle = main.tvInfo.Nodes("C_0").Bounds
                Dim dark As Integer = 0
                For x As Integer = node.Left To node.Right - 1
                    For y As Integer = node.Top To node.Bottom - 1
                        If picture.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                    Next
                Next
                Assert.NotEqual(0, dark)
            End Using
        Finally
            shownFlag.SetValue(main, False)
        End Try

        ' A notebook whose last note another copy of the program took out of it: its delete asks,
        ' then takes its node away; renamed, it goes away too.
        main.tvInfo.SelectedNode = main.tvInfo.Nodes("C_0").Nodes("C_1")
        Dim id As Integer = SaveNew(main, "Button_39_Activate", DBNote.NoteFields.Subject, "Lent")
        Dim emptied = Function(notebook As String) As TreeNode
                          Class5.dbnote_0.Execute("update main set Tag='," & notebook & ",' where ROWID=" & id, True)
                          ProgramSession.Invoke(main, "method_205", False)
                          Class5.dbnote_0.Execute("update main set Tag='' where ROWID=" & id, True)
                          main.tvInfo.SelectedNode = main.tvInfo.Nodes("T_").Nodes("T_" & notebook)
                          Return main.tvInfo.SelectedNode
                      End Function
        emptied("lent")
        ProgramSession.Answer(Sub() ProgramSession.Invoke(main, "mFolderDelete_Click", Nothing, EventArgs.Empty),
                              Sub(box) box.DialogResult = DialogResult.OK)
        Assert.False(main.tvInfo.Nodes("T_").Nodes.ContainsKey("T_lent"))
        ProgramSession.Invoke(main, "CommitNodeLabelEdit", main.tvInfo, New NodeLabelEditEventArgs(emptied("kept"), "held"))
        Assert.False(main.tvInfo.Nodes("T_").Nodes.ContainsKey("T_kept"))

        ' A notebook whose name holds " (" and that holds a note: renamed, the editor shows its name
        ' without the count, and the new name keeps the count.
        Dim notebookId As Integer
        With Class5.dbnote_0
            .NewNote()
            .SetField(DBNote.NoteFields.Subject, "Home (old)")
            .SetField(DBNote.NoteFields.CodePage, 9)
            .SetField(DBNote.NoteFields.Group, 1)
            notebookId = .AddNote("", False)
        End With
        Class5.dbnote_0.Execute("update main set Parent=" & notebookId & " where ROWID=" & id, True)
        ProgramSession.Invoke(main, "method_205", False)
        Dim renamed As TreeNode = main.tvInfo.Nodes("C_0").Nodes("C_" & notebookId)
        Assert.Equal("Home (old) (1)", renamed.Text)
        main.tvInfo.SelectedNode = renamed
        ProgramSession.Invoke(main, "mFolderRename_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Home (old)", renamed.Text)
        ProgramSession.Invoke(main.tvInfo, "OnAfterLabelEdit", New NodeLabelEditEventArgs(renamed, "Home (new)"))
        Assert.Equal("Home (new) (1)", renamed.Text)
        Assert.Equal("Home (new)", Class5.dbnote_0.Query("select Subject from main where ROWID=" & notebookId))
    End Sub
End Class

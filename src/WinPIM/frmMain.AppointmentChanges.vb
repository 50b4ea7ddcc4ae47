Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Appointment and task changes"

    Private Sub DBAppointment_0_DBChange(ByVal action As Short, ByVal ids As String, ByVal flag As Short) Handles DBAppointment_0.DBChange
        ' DBChange may arrive on a worker thread. Invoke runs the change on the UI thread and
        ' waits for it to finish.
        If Me.InvokeRequired Then
            Me.Invoke(New ShortStringShortDelegate(AddressOf ApplyAppointmentChange), action, ids, flag)
        Else
            ApplyAppointmentChange(action, ids, flag)
        End If
    End Sub

    ''' <summary>
    ''' An appointment change (the other version's ApplyChange): 1 new ("id&lt;tab&gt;folder"), 2
    ''' deleted, 3 changed, 4 moved, ids comma separated. The calendar (7) draws again when an
    ''' appointment concerned is shown or falls in the days shown, the days with appointments of
    ''' dpNav are read again, and the task module (9) lists the appointments of its day again.
    ''' </summary>
    Private Sub ApplyAppointmentChange(ByVal action As Short, ByVal text As String, ByVal flag As Short)
        On Error Resume Next
        Dim ids As String = method_232(text)
        Dim shown As Boolean

        Select Case action
            Case 1
                ' New items are not taken while the module's first load runs (thread_2) or a
                ' batch is busy (bool_19); that load shows them.
                If thread_2 IsNot Nothing AndAlso thread_2.IsAlive Then Exit Sub
                If bool_19 Then Exit Sub
                If Class5.CurrentView = 9 Then
                    Class5.calendarModule.GetDaysInfo(Date.MinValue)
                    method_183(dpNav.SelectionStart)
                ElseIf Class5.CurrentView = 7 Then
                    shown = IsAppointmentShown(ids)
                    Class5.calendarModule.GetDaysInfo(Date.MinValue)
                    If shown Then RedrawCalendar()
                End If

            Case 2, 3, 4
                If Class5.CurrentView = 7 Then
                    If action = 2 Then
                        ' The day list of a search keeps its own rows.
                        For Each id As String In Split(ids, ",")
                            lvTime.Items.RemoveByKey("Time_" & id)
                        Next
                    End If
                    shown = IsAppointmentShown(ids)
                    If shown Or ContainsEntryInMonth(ids) Then Class5.calendarModule.GetDaysInfo(Date.MinValue)
                    If shown Then RedrawCalendar()
                ElseIf Class5.CurrentView = 9 Then
                    shown = IsAppointmentShown(ids)
                    If shown Or ContainsEntryInMonth(ids) Then Class5.calendarModule.GetDaysInfo(dpNav.SelectionStart)
                    If shown Then method_183(dpNav.SelectionStart)
                End If

                ' A deletion fills the recycle bin.
                If action = 2 Then
                    RecycleBoxCount()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Whether an appointment of the comma list is on screen: drawn in the calendar (the month and
    ''' week cells, the column calendar, the day list) or in lvPlan, or taking place in the days the
    ''' calendar shows.
    ''' </summary>
    Private Function IsAppointmentShown(ByVal ids As String) As Boolean
        Dim id As String
        Dim i As Integer
        For Each id In Split(ids, ",")
            If id = "" Then Continue For
            If lvTime.Items.ContainsKey("Time_" & id) Or lvPlan.Items.ContainsKey("Time_" & id) Then Return True
            If Class5.CurrentView = 7 Then
                For i = 0 To UBound(string_4)
                    If InStr(string_4(i), vbTab & id & ",") > 0 Or InStr(string_4(i), vbTab & id & "  ,") > 0 Then Return True
                Next
                For Each spot As CalendarSpot In timedSpots
                    If spot.Key = id Then Return True
                Next
                For Each spot As CalendarSpot In allDaySpots
                    If spot.Key = id Then Return True
                Next
            End If
        Next
        If Class5.CurrentView <> 7 Then Return False

        ' The days shown: the day, its week, or the six weeks of the month grid.
        Dim firstDay, lastDay As Date
        If bool_13 And columnDays > 0 Then
            firstDay = columnFirstDay
            lastDay = columnFirstDay.AddDays(columnDays - 1)
        ElseIf bool_9 Then
            firstDay = dateTime_0
            lastDay = dateTime_0
        ElseIf bool_8 Then
            firstDay = dateTime_0.AddDays(-Weekday(dateTime_0, FirstDayOfWeek.Monday) + 1)
            lastDay = firstDay.AddDays(6)
        Else
            firstDay = Class5.dbappointment_0.CalendarFirstDay(dateTime_1)
            lastDay = firstDay.AddDays(41)
        End If
        Dim all As String = Class5.dbappointment_0.GetAllList(firstDay, lastDay)
        For Each id In Split(ids, ",")
            If id <> "" AndAlso InStr(all, "," & id & ",") > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>The calendar drawn again in its view: today, month or week, or the column calendar.</summary>
    Private Sub RedrawCalendar()
        If bool_10 Then
            CalendarPreview()
        ElseIf Not bool_13 Then
            method_238(graphics_0, True, Class5.CurrentView = 7, IsDateVisible(dateTime_0), True)
        Else
            method_239(graphics_0, True, dateTime_0)
        End If
    End Sub

    ''' <summary>
    ''' Deleted tasks leave the task list, with their subtasks (TaskListController.RemoveTasks), and
    ''' the day's list beside the calendar.
    ''' </summary>
    Private Sub method_233(ByVal taskIds As String)
        Class5.taskModule.RemoveTasks(taskIds)
        For Each id As String In Split(taskIds, ",")
            lvPlan.Items.RemoveByKey("Task_" & id)
        Next
    End Sub

#End Region

End Class
End Namespace

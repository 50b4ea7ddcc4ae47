Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace WinPIM15
    ''' <summary>
    ''' calendar.wpx: appointments, with their recurrence (RecurrenceType 1 daily, 2 weekly,
    ''' 3 monthly, 4 yearly; every Interval; weekly on the days of DayOfWeekMask, bit 0 Monday to
    ''' bit 6 Sunday; until PatternEndDate; minus the dates of ExceptList).
    ''' </summary>
    Partial Public Class DBAppointment
        Inherits DBDirect

        ''' <summary>Column positions of main in calendar.wpx, under every name the callers use.</summary>
        Public Enum AppointmentFields
            ''' <summary>
            ''' Each value is the column's place in Layout counted from 1 (26 is UID, 28 URL), so
            ''' aliases with one number share a column; AppointmentFlag 22 is Creator, Priority 12
            ''' is Style, RepeatDistance 14 is Interval and RepeatRange 15 is DayOfWeekMask.
            ''' </summary>
            StartDate = 1
            StartTime = 1
            Start_Time = 1
            DateStart = 1
            EndDate = 2
            EndTime = 2
            End_Time = 2
            DateEnd = 2
            Subject = 3
            Location = 4
            Notes = 5
            TipField = 5
            AlarmTime = 6
            ReminderDate = 6
            AttachField = 7
            Reminder = 8
            AlarmDistance = 8
            Contacts = 9
            Attendees = 9
            Priority = 12
            RecurrenceType = 13
            is_repeating = 13
            RepeatDistance = 14
            RepeatRange = 15
            AppointmentFlag = 22
            Ownership = 24
            Access = 25
            UID = 26
            URL = 28
        End Enum

        ''' <summary>
        ''' The order of these names fixes every column number used here: the AppointmentFields
        ''' values, the ToValue indexes and the index maps in ImportICS all count positions in this
        ''' string from 1.
        ''' </summary>
        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "Start:D End:D Subject Location Body ReminderTime Attachments ReminderTimeBeforeStart:I:-1 Contacts IsBirthday " &
                    "Type:I Style:I RecurrenceType:I Interval:I DayOfWeekMask:I PatternEndDate:D ExceptList Categories Except " &
                    "MODIFYTIME:D CREATETIME:D Creator Modifier ReadAccess ModifyAccess UID Parent:I URL DeletedTime:D"
            End Get
        End Property

        Protected Friend Overrides ReadOnly Property DataFile As String
            Get
                Return "calendar.wpx"
            End Get
        End Property

        ''' <summary>
        ''' calFrom and calTo are set by GetAllList and RefreshDaysInfo and read by BoldDates,
        ''' CalStart and CalEnd, so BoldDates reports on whichever of those ran last; drawnMonth and
        ''' firstShown are set only by CalendarFirstDay, and drawnMonth is what RefreshDaysInfo
        ''' falls back to.
        ''' </summary>
        Private calFrom, calTo, drawnMonth, firstShown As Date

        Public Sub NewAppointment()
            NewRecord()
        End Sub

        Public Function AddAppointment(Optional ByVal notify As Boolean = False) As Integer
            Return AddRecord()
        End Function

        ''' <summary>A field of the buffer record; the owner (AppointmentFlag) reads as the user's name.</summary>
        Public Overrides Function GetBufferField(ByVal field As Integer) As Object
            ' The owner column holds a users ROWID; Val then CInt turns text such as "12" into 12,
            ' and when no user name comes back the stored value is returned unchanged.
            Dim value As Object = MyBase.GetBufferField(field)
            If field = AppointmentFields.AppointmentFlag AndAlso CStr(value) <> "" Then
                Dim name As String = Query("select name from users where ROWID=" & CInt(Val(value)))
                If name <> "" Then Return name
            End If
            Return value
        End Function

        ''' <summary>The first and last day of the last GetAllList.</summary>
        Public ReadOnly Property CalStart As Date
            Get
                Return calFrom
            End Get
        End Property

        Public ReadOnly Property CalEnd As Date
            Get
                Return calTo
            End Get
        End Property

        ''' <summary>The month and the first day of the last CalendarFirstDay.</summary>
        Public ReadOnly Property DrawMonth As Date
            Get
                Return drawnMonth
            End Get
        End Property

        Public ReadOnly Property FirstDay As Date
            Get
                Return firstShown
            End Get
        End Property

        ''' <summary>The first day of the six-week month grid showing the month of day.</summary>
        Public Function CalendarFirstDay(ByVal day As Date) As Date
            ' Weekday counts from the system's first day of the week, so if the 1st is the third
            ' day of the week the grid starts two days before it.
            drawnMonth = day
            Dim first As New Date(day.Year, day.Month, 1)
            firstShown = first.AddDays(1 - Weekday(first, FirstDayOfWeek.System))
            Return firstShown
        End Function

        ''' <summary>Kept by the month view while it lays a day out; the order lives in the view.</summary>
        Public Sub ReSortOneDayList(ByVal cell As Short, ByVal id As Integer, ByVal slot As Short)
        End Sub

        ''' <summary>",id,id," of the appointments that take place between the two days (inclusive), repeats included.</summary>
        Public Function GetAllList(ByVal fromDay As Date, ByVal toDay As Date) As String
            ' The range is stored without times, so later BoldDates, CalStart and CalEnd calls use
            ' exactly these two days.
            calFrom = fromDay.Date
            calTo = toDay.Date
            Dim ids As New List(Of String)
            ' Each candidate row gives its id at most once, however many occurrences fall in the
            ' range; ids follow the order of the query rows.
            For Each row As String() In Candidates(calFrom, calTo)
                If Occurrences(row, calFrom, calTo).Count > 0 Then ids.Add(row(0))
            Next
            If ids.Count = 0 Then Return ""
            ' Wrapping in commas lets callers search for ",id," without matching part of a longer
            ' id; no matches give "" rather than ",,".
            Return "," & String.Join(",", ids) & ","
        End Function

        ''' <summary>The days between CalStart and CalEnd that have an appointment.</summary>
        Public Function BoldDates() As Date()
            ' A SortedSet drops days marked by several appointments and returns them in date
            ' order.
            Dim days As New SortedSet(Of Date)
            For Each row As String() In Candidates(calFrom, calTo)
                For Each d As Date In Occurrences(row, calFrom, calTo)
                    ' Marking starts at the later of the occurrence's day and CalStart, so days
                    ' before the range are never added.
                    Dim span As Date = Max(d, calFrom)
                    ' The occurrence ends after the appointment's own length: one starting at
                    ' 22:00 and lasting four hours ends at 02:00 next day, so both days are
                    ' marked; an end at exactly midnight also marks the following day.
                    Dim last As Date = d + (CDate(ToValue(2, row(2))) - CDate(ToValue(1, row(1))))
                    Do While span <= last.Date And span <= calTo
                        days.Add(span.Date)
                        span = span.AddDays(1)
                    Loop
                Next
            Next
            Return days.ToArray()
        End Function

        ''' <summary>
        ''' Returns only the date part of the later value; on a tie it returns b.Date.
        ''' </summary>
        Private Shared Function Max(ByVal a As Date, ByVal b As Date) As Date
            Return If(a > b, a.Date, b.Date)
        End Function

        Private Function Candidates(ByVal fromDay As Date, ByVal toDay As Date) As List(Of String())
            Dim list As New List(Of String())
            ' Rows ending before fromDay still come back; Occurrences filters them. The Start
            ' comparison is textual, so it orders by date only when the stored text starts with
            ' year, month and day.
            Dim rows As String = Query("select ROWID,Start,End,RecurrenceType,Interval,DayOfWeekMask,PatternEndDate,ExceptList from main where length(DeletedTime)=0 and Type<>9 and Start<>'' and Start<'" & toDay.AddDays(1).ToString("yyyy-MM-dd") & "'")
            For Each r As String In Split(rows, ChrW(0))
                If r <> "" Then list.Add(Split(r, ChrW(1)))
            Next
            Return list
        End Function

        ''' <summary>The starts of the occurrences of an appointment row (ROWID, Start, End, RecurrenceType, Interval, DayOfWeekMask, PatternEndDate, ExceptList) that touch the days.</summary>
        Private Function Occurrences(ByVal row() As String, ByVal fromDay As Date, ByVal toDay As Date) As List(Of Date)
            Dim result As New List(Of Date)
            ' An end before the start is treated as a zero-length appointment.
            Dim first As Date = CDate(ToValue(1, row(1))), last As Date = CDate(ToValue(2, row(2)))
            If last < first Then last = first
            Dim length As TimeSpan = last - first
            ' every is at least 1, so an empty or zero Interval repeats each period.
            Dim kind As Integer = CInt(Val(row(3))), every As Integer = Math.Max(1, CInt(Val(row(4)))), mask As Integer = CInt(Val(row(5)))
            Dim until As Date = CDate(ToValue(16, row(6)))
            Dim rangeEnd As Date = toDay.Date.AddDays(1)
            ' until becomes an exclusive bound: the day after PatternEndDate at midnight, or the
            ' day after toDay when that is earlier or no end is set, so an occurrence any time on
            ' the pattern's last day still counts.
            If until = New Date OrElse until.Date.AddDays(1) > rangeEnd Then until = rangeEnd Else until = until.Date.AddDays(1)
            Dim skip As New HashSet(Of Date)
            ' ExceptList entries that are not dates are ignored; only the date part is compared,
            ' so one entry drops every occurrence starting that day.
            For Each d As String In row(7).Split(","c)
                If IsDate(d) Then skip.Add(CDate(d).Date)
            Next
            ' An occurrence counts if it starts before the range end and ends at or after
            ' fromDay's midnight, so one ending exactly at that midnight is kept.
            Dim touches = Sub(start As Date)
                              If start < rangeEnd AndAlso (start + length) >= fromDay.Date AndAlso Not skip.Contains(start.Date) Then result.Add(start)
                          End Sub
            ' RecurrenceType 0 means a single occurrence; any type other than 0 to 3 falls to the
            ' yearly case below.
            If kind = 0 Then
                touches(first)
                Return result
            End If
            ' Only the weekly case reads mask; an empty mask there means the weekday of the first
            ' start, Monday being bit 0, so a series starting on Wednesday gets 1 << 2 = 4.
            If mask = 0 Or kind <> 2 Then mask = 1 << ((Weekday(first, FirstDayOfWeek.Monday) - 1))
            ' The walk stops after 5001 periods, so a daily series that began more than 5000
            ' intervals before the range yields nothing in it.
            For n As Integer = 0 To 5000
                Dim start As Date
                Select Case kind
                    Case 1 : start = first.AddDays(n * every)
                    ' Weekly periods start on the Monday of the first start's week, keeping its
                    ' time: a Wednesday 09:00 start gives Monday 09:00, then every 7*every days.
                    Case 2 : start = first.AddDays(7 * n * every - (Weekday(first, FirstDayOfWeek.Monday) - 1))
                    ' Each month is added to the first start rather than to the previous one, so a
                    ' series on the 31st falls on the 30th in shorter months yet returns to the
                    ' 31st later.
                    Case 3 : start = first.AddMonths(n * every)
                    ' AddYears moves a 29 February start to 28 February in other years.
                    Case Else : start = first.AddYears(n * every)
                End Select
                ' Period starts only grow with n, so the first one at or past until ends the walk.
                If start >= until Then Exit For
                If kind = 2 Then
                    For d As Integer = 0 To 6
                        Dim day As Date = start.AddDays(d)
                        ' Bit d is d days after Monday; days before the first start in its opening
                        ' week, and days at or past until, are skipped.
                        If (mask And (1 << d)) <> 0 AndAlso day >= first AndAlso day < until Then touches(day)
                    Next
                Else
                    touches(start)
                End If
            Next
            Return result
        End Function

        ''' <summary>A time range as shown in the calendar: times on one day, dates and times across days.</summary>
        Public Function DisplayTime(ByVal fromTime As Date, ByVal toTime As Date, Optional ByVal separator As String = "", Optional ByVal longFormat As Boolean = False) As String
            If separator = "" Then separator = " - "
            ' Both ends at midnight mean whole days, shown as dates only; an end on or before the
            ' start's day shows a single date.
            If fromTime.TimeOfDay.Ticks = 0 And toTime.TimeOfDay.Ticks = 0 Then
                If toTime.Date <= fromTime.Date Then Return fromTime.ToShortDateString()
                Return fromTime.ToShortDateString() & separator & toTime.ToShortDateString()
            End If
            ' On one day 09:00 to 10:30 gives just the two times joined by the separator, unless
            ' longFormat asks for dates too.
            If fromTime.Date = toTime.Date And Not longFormat Then Return fromTime.ToShortTimeString() & separator & toTime.ToShortTimeString()
            Return fromTime.ToShortDateString() & " " & fromTime.ToShortTimeString() & separator & toTime.ToShortDateString() & " " & toTime.ToShortTimeString()
        End Function

        ''' <summary>Adds a copy of the appointment starting at newStart (keeping its time of day when dateOnly); returns the new ROWID.</summary>
        Public Function Copy(ByVal id As Integer, ByVal newStart As Date, Optional ByVal dateOnly As Boolean = False) As Integer
            Dim row() As String = LoadRow(id)
            ' An id with no row gives 0 and nothing is inserted.
            If row Is Nothing Then Return 0
            Dim first As Date = CDate(ToValue(1, row(1))), last As Date = CDate(ToValue(2, row(2)))
            ' With dateOnly only the day changes: a 14:00 appointment copied to another day still
            ' starts at 14:00.
            If dateOnly Then newStart = newStart.Date + first.TimeOfDay
            SetValue(row, 1, newStart)
            ' The end keeps the source's length; recurrence fields and ExceptList are copied
            ' unchanged, so excepted dates are not shifted.
            SetValue(row, 2, newStart + (last - first))
            ' Clearing DeletedTime keeps the copy visible to the length(DeletedTime)=0 filter of
            ' the lists, and the copy does not carry the source's UID or creation data.
            For Each name As String In New String() {"UID", "CREATETIME", "Creator", "DeletedTime"}
                row(FieldIndex(name)) = ""
            Next
            Return InsertRow(row)
        End Function

        ''' <summary>Moves the appointment to start at newStart (keeping its time of day when dateOnly), its length kept.</summary>
        Public Overloads Sub Move(ByVal id As Integer, ByVal newStart As Date, Optional ByVal dateOnly As Boolean = False)
            Dim row() As String = LoadRow(id)
            If row Is Nothing Then Exit Sub
            Dim first As Date = CDate(ToValue(1, row(1))), last As Date = CDate(ToValue(2, row(2)))
            ' As in Copy, dateOnly keeps the old time of day, and the end moves by the same
            ' amount; ExceptList dates stay as they were.
            If dateOnly Then newStart = newStart.Date + first.TimeOfDay
            SetValue(row, 1, newStart)
            SetValue(row, 2, newStart + (last - first))
            UpdateRow(id, row)
        End Sub

        ''' <summary>Deletes the appointment, or with a date only that occurrence of a repeating one (added to ExceptList).</summary>
        Public Overloads Sub Delete(ByVal id As Integer, ByVal occurrence As Date, Optional ByVal permanent As Boolean = False)
            ' An empty occurrence date removes the whole record through the base class, passing
            ' permanent on.
            If occurrence = New Date Then
                MyBase.Delete(id, permanent)
                Exit Sub
            End If
            Dim list As String = QueryValue("select ExceptList from main where ROWID=@p0", id)
            ' The date is appended as yyyy-MM-dd, which Occurrences reads back with IsDate; a
            ' repeated date is harmless because Occurrences keeps them in a set.
            list = If(list = "", "", list & ",") & occurrence.ToString("yyyy-MM-dd")
            ExecuteParams("update main set ExceptList=@p0 where ROWID=@p1", list, id)
            ' Reports the change through OnDBChange with this id, as the base delete path is not
            ' used here.
            OnDBChange(3, CStr(id))
        End Sub

        ''' <summary>An appointment of the last opened calendar file.</summary>
        Public Class Item
            Inherits DBItem

            Public Sub New(Optional ByVal id As String = "")
                MyBase.New(GetType(DBAppointment), id)
            End Sub
        End Class

#Region "iCalendar"
        Private Shared Function IcsDate(ByVal value As String, ByRef dateOnly As Boolean) As Date
            ' Takes the text after the last colon, so both a whole property line with parameters
            ' and a bare value work; an 8-character value such as yyyyMMdd is a date without time.
            Dim text As String = value.Substring(value.LastIndexOf(":"c) + 1).Trim()
            dateOnly = text.Length = 8
            Dim d As Date
            ' Text in none of the three forms gives the empty Date; callers then store or compare
            ' that value.
            If Not Date.TryParseExact(text.TrimEnd("Z"c), New String() {"yyyyMMdd'T'HHmmss", "yyyyMMdd'T'HHmm", "yyyyMMdd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return New Date
            ' Only a trailing Z is converted from UTC to local time; other values are kept as
            ' written.
            If text.EndsWith("Z") Then d = DateTime.SpecifyKind(d, DateTimeKind.Utc).ToLocalTime()
            Return d
        End Function

        Private Shared Function IcsText(ByVal value As String) As String
            Return value.Replace("\n", vbCrLf).Replace("\N", vbCrLf).Replace("\,", ",").Replace("\;", ";").Replace("\\", "\")
        End Function

        ''' <summary>
        ''' Reads the events of an iCalendar text (or file). With save, each becomes an
        ''' appointment (of the subscribed calendar url when given). Returns the fields of the last
        ''' event: 0 start, 1 end, 2 body, 3 reminder minutes, 4 categories, 5 recurrence type,
        ''' 6 day mask, 7 interval, 8 recurrence end, 9 subject, 10 location, 13 UID, 15 exception dates.
        ''' </summary>
        Public Function ImportICS(ByVal text As String, Optional ByVal save As Boolean = True, Optional ByVal subscribed As Boolean = False, Optional ByVal url As String = "", Optional ByVal extra As Object = Nothing) As String()
            ' Text with no "BEGIN:" is read as a file path if that file exists; backslashes become
            ' the platform's separator first.
            If text.IndexOf("BEGIN:", StringComparison.OrdinalIgnoreCase) < 0 AndAlso File.Exists(text.Replace("\"c, Path.DirectorySeparatorChar)) Then text = File.ReadAllText(text.Replace("\"c, Path.DirectorySeparatorChar))
            ' Folded lines, those continuing with a space or tab after a line break, are joined
            ' back before splitting on LF.
            Dim lines() As String = text.Replace(vbCrLf & " ", "").Replace(vbCrLf & vbTab, "").Replace(vbLf & " ", "").Replace(vbCr, "").Split(ChrW(10))
            Dim result() As String = Nothing, f() As String = Nothing
            Dim inAlarm As Boolean
            For Each line As String In lines
                Dim cut As Integer = line.IndexOf(":"c)
                If cut < 0 Then Continue For
                Dim name As String = line.Substring(0, cut).Split(";"c)(0).ToUpper(), value As String = line.Substring(cut + 1)
                Dim dateOnly As Boolean
                If name = "BEGIN" And value.Trim().ToUpper() = "VEVENT" Then
                    ' Defaults per event: reminder -1 (no alarm, as ExportICS reads it),
                    ' recurrence type 0, mask 0 and interval 1.
                    f = New String() {"", "", "", "-1", "", "0", "0", "1", "", "", "", "", "", "", "", ""}
                ElseIf f Is Nothing Then
                    ' Lines outside a VEVENT, such as the calendar header or time zones, are
                    ' skipped.
                    Continue For
                ElseIf name = "BEGIN" And value.Trim().ToUpper() = "VALARM" Then
                    inAlarm = True
                ElseIf name = "END" And value.Trim().ToUpper() = "VALARM" Then
                    inAlarm = False
                ElseIf inAlarm Then
                    If name = "TRIGGER" Then
                        Try
                            f(3) = CStr(Math.Max(0, CInt(-System.Xml.XmlConvert.ToTimeSpan(value.Trim()).TotalMinutes)))
                        Catch
                        End Try
                    End If
                ElseIf name = "DTSTART" Then
                    f(0) = IcsDate(line, dateOnly).ToString(DateFormat, CultureInfo.InvariantCulture)
                    ' Until a DTEND arrives the end equals the start, so an event without DTEND is
                    ' zero-length.
                    If f(1) = "" Then f(1) = f(0)
                ElseIf name = "DTEND" Then
                    Dim d As Date = IcsDate(line, dateOnly)
                    ' iCalendar all-day ends are exclusive; stepping back a day when after the
                    ' start stores an inclusive end, the reverse of ExportICS adding one day, so a
                    ' one-day event stores start and end on the same day.
                    If dateOnly And d.ToString(DateFormat, CultureInfo.InvariantCulture) > f(0) Then d = d.AddDays(-1)
                    f(1) = d.ToString(DateFormat, CultureInfo.InvariantCulture)
                ElseIf name = "SUMMARY" Then
                    f(9) = IcsText(value)
                ElseIf name = "DESCRIPTION" Then
                    f(2) = IcsText(value)
                ElseIf name = "LOCATION" Then
                    f(10) = IcsText(value)
                ElseIf name = "CATEGORIES" Then
                    f(4) = IcsText(value)
                ElseIf name = "UID" Then
                    f(13) = value.Trim()
                ElseIf name = "EXDATE" Then
                    For Each d As String In line.Substring(cut + 1).Split(","c)
                        ' Each EXDATE value is stored as yyyy-MM-dd, the form Delete writes to
                        ' ExceptList.
                        f(15) = If(f(15) = "", "", f(15) & ",") & IcsDate(d, dateOnly).ToString("yyyy-MM-dd")
                    Next
                ElseIf name = "RRULE" Then
                    For Each part As String In value.Split(";"c)
                        Dim kv() As String = part.Split("="c)
                        If kv.Length < 2 Then Continue For
                        Select Case kv(0).ToUpper()
                            ' DAILY to YEARLY map to 1 to 4; any other frequency gives 0, a single
                            ' occurrence.
                            Case "FREQ" : f(5) = CStr(Math.Max(0, Array.IndexOf(New String() {"", "DAILY", "WEEKLY", "MONTHLY", "YEARLY"}, kv(1).ToUpper())))
                            Case "INTERVAL" : f(7) = kv(1)
                            Case "UNTIL" : f(8) = IcsDate(kv(1), dateOnly).ToString(DateFormat, CultureInfo.InvariantCulture)
                            Case "BYDAY"
                                Dim mask As Integer = 0
                                For Each day As String In kv(1).Split(","c)
                                    ' Only the last two letters count, so "2MO" or "-1FR" act as
                                    ' plain weekdays; bits run Monday 0 to Sunday 6, as in
                                    ' DayOfWeekMask.
                                    Dim i As Integer = Array.IndexOf(New String() {"MO", "TU", "WE", "TH", "FR", "SA", "SU"}, Right(day.ToUpper(), 2))
                                    If i >= 0 Then mask = mask Or (1 << i)
                                Next
                                f(6) = CStr(mask)
                        End Select
                    Next
                ElseIf name = "END" And value.Trim().ToUpper() = "VEVENT" Then
                            ' The last finished event is returned whether or not it is saved.
                            result = f
                    If save And f(0) <> "" Then
                        Dim row() As String = NewValues()
                        ' Entry i of the event goes to column map(i); entries mapped to -1 are not
                        ' stored.
                        Dim map As Integer() = {1, 2, 5, 8, 18, 13, 15, 14, 16, 3, 4, -1, -1, 26, -1, 17}
                        For i As Integer = 0 To map.Length - 1
                            If map(i) > 0 Then row(map(i)) = f(i)
                        Next
                        If subscribed Then row(AppointmentFields.URL) = url
                        InsertRow(row)
                    End If
                    ' Clearing f makes lines between this END and the next BEGIN:VEVENT be
                    ' skipped.
                    f = Nothing
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Writes an appointment (its ROWID, or the values of Start, End, Subject, Body,
        ''' ReminderTimeBeforeStart, Location, Categories, RecurrenceType, DayOfWeekMask, Interval,
        ''' PatternEndDate, UID) as a VEVENT to a file: a new file with the calendar header when
        ''' first, the closing line when last.
        ''' </summary>
        Public Sub ExportICS(ByVal appointment As Object, ByVal path As String, Optional ByVal first As Boolean = True, Optional ByVal last As Boolean = True)
            Dim f() As String
            If TypeOf appointment Is String() Then
                f = CType(appointment, String())
            Else
                ' Fields come back in the query's column order, the same order a String() argument
                ' must use.
                f = Split(Query("select Start,End,Subject,Body,ReminderTimeBeforeStart,Location,Categories,RecurrenceType,DayOfWeekMask,Interval,PatternEndDate,UID from main where ROWID=" & CInt(Val(appointment))), ChrW(1))
                ' Fewer than 12 fields, as when the id has no row, writes nothing.
                If f.Length < 12 Then Exit Sub
            End If
            ' Backslashes are escaped first so the backslashes added for ; and , are not doubled.
            Dim esc = Function(x As String) x.Replace("\", "\\").Replace(";", "\;").Replace(",", "\,").Replace(vbCrLf, "\n").Replace(vbLf, "\n")
            Dim sb As New StringBuilder
            If first Then sb.Append("BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "PRODID:-//WinPIM//Calendar//EN" & vbCrLf)
            Dim s As Date = CDate(ToValue(1, f(0))), e As Date = CDate(ToValue(2, f(1)))
            sb.Append("BEGIN:VEVENT" & vbCrLf & "UID:" & f(11) & vbCrLf)
            If s.TimeOfDay.Ticks = 0 And e.TimeOfDay.Ticks = 0 Then
                ' All-day events get an exclusive DTEND one day after the later of end and start,
                ' so an end before the start still yields a one-day event.
                sb.Append("DTSTART;VALUE=DATE:" & s.ToString("yyyyMMdd") & vbCrLf & "DTEND;VALUE=DATE:" & Max(e, s).AddDays(1).ToString("yyyyMMdd") & vbCrLf)
            Else
                sb.Append("DTSTART:" & s.ToString("yyyyMMdd'T'HHmmss") & vbCrLf & "DTEND:" & e.ToString("yyyyMMdd'T'HHmmss") & vbCrLf)
            End If
            sb.Append("SUMMARY:" & esc(f(2)) & vbCrLf)
            If f(3) <> "" Then sb.Append("DESCRIPTION:" & esc(f(3)) & vbCrLf)
            If f(5) <> "" Then sb.Append("LOCATION:" & esc(f(5)) & vbCrLf)
            If f(6) <> "" Then sb.Append("CATEGORIES:" & f(6) & vbCrLf)
            Dim kind As Integer = CInt(Val(f(7)))
            If kind >= 1 And kind <= 4 Then
                ' Interval is written as at least 1, as Occurrences reads it.
                Dim rule As String = "RRULE:FREQ=" & Choose(kind, "DAILY", "WEEKLY", "MONTHLY", "YEARLY").ToString() & ";INTERVAL=" & Math.Max(1, CInt(Val(f(9))))
                Dim days As New List(Of String)
                For i As Integer = 0 To 6
                    If (CInt(Val(f(8))) And (1 << i)) <> 0 Then days.Add(Choose(i + 1, "MO", "TU", "WE", "TH", "FR", "SA", "SU").ToString())
                Next
                ' BYDAY is written only for weekly rules; other kinds ignore the mask.
                If kind = 2 And days.Count > 0 Then rule &= ";BYDAY=" & String.Join(",", days)
                Dim until As Date = CDate(ToValue(16, f(10)))
                ' UNTIL is the last second of the pattern's end day, matching Occurrences counting
                ' that whole day.
                If until <> New Date Then rule &= ";UNTIL=" & until.ToString("yyyyMMdd'T'235959")
                sb.Append(rule & vbCrLf)
            End If
            ' A reminder is written only when set and not negative, so the -1 default writes no
            ' alarm.
            If Val(f(4)) >= 0 And f(4) <> "" Then sb.Append("BEGIN:VALARM" & vbCrLf & "ACTION:DISPLAY" & vbCrLf & "TRIGGER:-PT" & CInt(Val(f(4))) & "M" & vbCrLf & "END:VALARM" & vbCrLf)
            sb.Append("END:VEVENT" & vbCrLf)
            If last Then sb.Append("END:VCALENDAR" & vbCrLf)
            path = path.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
            ' The first call creates or overwrites the file and later ones append, so calls must
            ' run first to last in order for one valid calendar.
            If first Then File.WriteAllText(path, sb.ToString()) Else File.AppendAllText(path, sb.ToString())
        End Sub
#End Region
    End Class
End Namespace

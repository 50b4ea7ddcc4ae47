' Serves as the calendar layer over the appointment database for the main window. Most members
' work on one row at a time: a caller first loads a row into the database buffer with GetBuffer,
' and the functions that read fields (IsMultiDayAppointment, IsAllDay, HasUrl, AppointmentColor,
' GetAutoCategory, GetAppointmentLabel and others) then describe that buffered row.
' LoadAppointments and GetAppointmentDescription make those buffer loads themselves. BuildFilter
' turns the category, shared-user and subscribed-calendar settings held in the three string fields
' into SQL that LoadAppointments callers and GetDaysInfo append to their queries. The rest add,
' copy, move, import and subscribe entries through the same database object.
Imports WinPIM15
Imports WinPIM15.DBAppointment
Imports System.Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class AppointmentView

    Private m_CategoryFilter As String
    ''' <summary>
    ''' Comma-wrapped list of user names such as ",ann,bob,". BuildFilter skips the first and last
    ''' pieces of the split, so the outer commas are expected.
    ''' </summary>
    Private m_SharedUsers As String
    ''' <summary>
    ''' Comma-wrapped list of calendar keys, read the same way as m_SharedUsers. Each key names a
    ''' "Calendar" setting whose third tab field is a subscription URL.
    ''' </summary>
    Private m_SubscribedCalendars As String
    ''' <summary>
    ''' Index of the field named "URL". The value 0 means it has not been looked up yet, which makes
    ''' HasUrl call FindUrlField.
    ''' </summary>
    Private m_UrlField As Integer

    Private Sub FindUrlField()
        Dim fieldIndex As Integer
        ' Walks the field names from index 0 upward and stops at the first one equal to "URL".
        Do Until CType(Class5.dbappointment_0, DBDirect).FieldName(CShort(fieldIndex)) = "URL"
            fieldIndex += 1
        Loop
        m_UrlField = fieldIndex
    End Sub

    Public Sub LoadAppointments(ByVal filter As String)
        ' Deleted rows are always excluded. The caller's filter is ANDed after this clause, so it
        ' must be a complete condition.
        filter = "length(DeletedTime)=0 and " & filter
        ' The query returns ROWIDs separated by null characters. Turning them into commas lets one
        ' Split below yield the id list.
        Dim idList As String = Replace(Class5.dbappointment_0.Query("select ROWID from main where " & filter), vbNullChar, ",")
        My.Forms.frmMain.lvTime.Items.Clear()

        If idList <> "" Then
            ' itemAry is sized to the id count so that every row fills one slot and the list view
            ' gets them in a single AddRange.
            Dim idAry() As String = Split(idList, ","),
            itemAry(UBound(idAry)) As ListViewItem, i As Integer,
            lvItem As ListViewItem, contactList As New Collection

            'get namelist
            Dim attendeeIDs As String, contactText As String, contactField As String, contacts() As String, iRef As Short, flds() As String
            ' First pass: gathers the distinct contact ids of all rows, so that every name can be
            ' fetched with one contact lookup instead of one per row.
            For i = 0 To UBound(idAry)
                Class5.dbappointment_0.GetBuffer(idAry(i))
                contactField = CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.Contacts))
                If contactField <> "" Then
                    contacts = Split(contactField, ",")
                    For iRef = 0 To contacts.Length - 1
                        ' Wrapping both sides in commas matches whole ids only. With attendeeIDs
                        ' "3,12", id 2 gives ",3,12," against ",2,", which does not match, so 2 is
                        ' appended.
                        If InStr("," & attendeeIDs & ",", "," & contacts(iRef) & ",") <> 0 Then Continue For
                        Class5.AppendDelimited(attendeeIDs, contacts(iRef), ",", False)
                    Next
                End If
            Next
            If attendeeIDs = "" Then
            Else
                ' Each returned record is split on Chr(1). Field 0 is stored as the item and field
                ' 1 as its key, so GetAttendeeNames can look a name up by id. Keys are unique
                ' because the ids were deduplicated above.
                contactText = Class5.dbcontact_0.GetContactsFromID(attendeeIDs, vbNullChar, True, False)
                contacts = Split(contactText, vbNullChar)
                For i = 0 To contacts.Length - 1
                    flds = Split(contacts(i), Chr(1))
                    contactList.Add(flds(0), flds(1))
                Next
            End If
            'starttime
            For i = 0 To UBound(idAry)
                ' Second pass: reloads each row into the buffer, because every GetBufferField call
                ' below reads the row loaded here.
                Class5.dbappointment_0.GetBuffer(idAry(i))
                lvItem = New ListViewItem(Class5.dbappointment_0.DisplayTime(Class5.dbappointment_0.GetBufferField(AppointmentFields.StartTime), Class5.dbappointment_0.GetBufferField(AppointmentFields.EndTime), "", True))
                itemAry(i) = lvItem
                ' The item key carries the ROWID after "Time_", so a selected item can be traced
                ' back to its row.
                lvItem.Name = "Time_" & idAry(i)
                If Class5.dbappointment_0.GetBufferField(AppointmentFields.RecurrenceType) Then lvItem.ImageKey = "REPEAT"
                ' Subitems go in column order: label, attendee names, URL.
                lvItem.SubItems.Add(Class5.calendarModule.GetAppointmentLabel())
                lvItem.SubItems.Add(GetAttendeeNames(contactList, Class5.dbappointment_0.GetBufferField(AppointmentFields.Contacts)))
                lvItem.SubItems.Add(Class5.dbappointment_0.GetBufferField(AppointmentFields.URL))
                ' The row's colour is applied only when a custom colour applies without the
                ' all-day default. The label column is recoloured only when one applies with it.
                If Class5.calendarModule.HasCustomColor(False) Then
                    lvItem.ForeColor = Class5.calendarModule.AppointmentColor
                    If Class5.calendarModule.HasCustomColor(True) Then lvItem.SubItems(1).ForeColor = Class5.calendarModule.GetLabelColor(Nothing, False)

                End If
            Next
            My.Forms.frmMain.lvTime.Items.AddRange(itemAry)
        End If
    End Sub

    ''' <summary>
    ''' Returns the result of Class5.CanOpenFolder for the folder value, source and id list, which
    ''' are passed through unchanged.
    ''' </summary>
    Public Function SearchAppointments(ByVal SelectValue As String, Optional ByVal FromDB As Integer = -1, Optional ByVal ids As String = "") As Boolean
        SearchAppointments = Class5.CanOpenFolder(SelectValue, FromDB, Class5.dbappointment_0, ids)
    End Function

    Public Function GetDaysInfo(Optional ByVal startDate As DateTime = Nothing) As String
        Dim where As String
        ' where starts empty, so it holds only the " and (...)" clauses from BuildFilter, or
        ' nothing when no filter is set.
        BuildFilter(where)
        GetDaysInfo = Class5.dbappointment_0.RefreshDaysInfo(startDate, where)
        If Class5.CurrentView = 7 Or Class5.CurrentView = 9 Then My.Forms.frmMain.method_184(Class5.dbappointment_0.BoldDates())
    End Function

    Public Function GetDayList(ByVal SDate As DateTime, ByVal diffCat As String, Optional ByVal endDate As DateTime = Nothing) As String
        Return Class5.dbappointment_0.GetOneDayList(SDate, endDate, diffCat)
    End Function

    Public Function GetCombinedDayList(ByVal SDate As DateTime, Optional ByVal endDate As DateTime = Nothing) As String
        Dim CList As String
        ' Joins the ids for the date from the appointment list and four other modules. Any of the
        ' five parts may be empty, which leaves runs of commas.
        CList = GetDayList(SDate, "", endDate) & "," & Class5.contactModule.GetTaskIdsOnDate(SDate) & "," & Class5.taskModule.GetTaskIdsForDate(SDate) & "," & Class5.noteModule.GetTaskIdsForDate(SDate) & "," & Class5.mailModule.GetTaskIdsForDate(SDate)

        ' Collapses empty parts. With the longest run first, "a,,,,b" becomes "a,b", and when all
        ' parts are empty ",,,," becomes ",", which the edge trims below reduce to "".
        CList = Replace(CList, ",,,,", ",")
        CList = Replace(CList, ",,,", ",")
        CList = Replace(CList, ",,", ",")
        ' Strips one leading and one trailing comma. For example, ",12,5," becomes "12,5".
        If Left(CList, 1) = "," Then CList = Mid(CList, 2)
        If Right(CList, 1) = "," Then CList = Left(CList, Len(CList) - 1)
        Return CList

    End Function

    Public Function IsMultiDayAppointment() As Boolean
        'Interval whose start and end is not the same day
        Dim t1 As Date, t2 As Date
        t1 = Class5.dbappointment_0.GetBufferField(AppointmentFields.StartTime)
        t2 = Class5.dbappointment_0.GetBufferField(AppointmentFields.EndTime)
        ' Counts calendar days between the two dates, ignoring times of day.
        Dim mon As Integer = CInt(DateDiff(DateInterval.Day, t1.Date, t2.Date))
        Select Case mon
            Case 0
                IsMultiDayAppointment = False
            Case 1
                ' A span of one day counts as single-day only when it ends exactly at midnight of
                ' the next day and does not start at midnight. For example, 22:00 to 00:00 the
                ' next day is not multi-day, but 00:00 to 00:00 the next day is.
                If Class5.common_0.TimeValueEx(t1) <> #12:00:00 AM# And Class5.common_0.TimeValueEx(t2) = #12:00:00 AM# Then
                    IsMultiDayAppointment = False
                Else
                    IsMultiDayAppointment = True
                End If
            Case Else
                IsMultiDayAppointment = True
        End Select
    End Function

    Public Function IsAllDay() As Boolean
        'Interval whose start and end is same day, but has start day and end day both
        Dim t1 As Date, t2 As Date
        t1 = Class5.dbappointment_0.GetBufferField(AppointmentFields.StartTime)
        Dim d1 As Date = t1.Date
        t2 = Class5.dbappointment_0.GetBufferField(AppointmentFields.EndTime)
        ' The time of day of the start is ignored. The result is True only when the end falls on
        ' the start's date at exactly 00:00.
        Dim mon As Long = DateDiff(DateInterval.Day, d1, t2.Date)
        Dim t3 As Date = Class5.common_0.TimeValueEx(t2), t4 As Date
        t4 = #12:00:00 AM#
        If mon = 0 And t3 = t4 Then
            IsAllDay = True
        Else
            IsAllDay = False
        End If
    End Function

    Public Function HasUrl() As Boolean
        ' Looks the field up once and caches it in m_UrlField. The test reads the buffered row.
        If m_UrlField = 0 Then FindUrlField()
        Return Class5.dbappointment_0.GetBufferField(m_UrlField) <> ""
    End Function

    ''' <summary>
    ''' Only appends to filter. Each non-empty part is added as " and (...)", so the caller's string
    ''' must already be a condition or be empty.
    ''' </summary>
    Public Sub BuildFilter(ByRef filter As String)
        Dim where As String
        If m_CategoryFilter <> "" Then
            Dim iStr As String = Class5.GetCategorySql(m_CategoryFilter, Class5.dbappointment_0)
            If iStr <> "" Then filter = filter & " and (" & iStr & ")"
        End If

        Dim seprator As String, i As Short
        If m_SharedUsers <> "" Then
            seprator = ""
            Dim whereuser As String = ""
            Dim aryShowUid() As String = Split(m_SharedUsers, ",")
            ' Skips the first and last pieces, so ",ann,bob," yields ann and bob. Empty pieces are
            ' ignored.
            For i = 1 To UBound(aryShowUid) - 1
                If aryShowUid(i) = "" Then Continue For
                Class5.AppendDelimited(seprator, aryShowUid(i), ",", False)
            Next
            If seprator <> "" Then
                'users
                Dim RowIDs As String = CType(Class5.dbappointment_0, DBDirect).Query("select ROWID from users where name in ('" & Replace(Replace(seprator, "'", "''"), ",", "','") & "')")
                Dim ary() As String = Split(RowIDs, vbNullChar)
                For i = 0 To UBound(ary)
                    If whereuser <> "" Then whereuser = whereuser & " or "
                    ' Each user ROWID matches entries the user created or whose access lists
                    ' contain ",id,". The access lists are therefore expected to be comma-wrapped.
                    whereuser = whereuser & "Creator='" & ary(i) & "' or instr(ModifyAccess,'," & ary(i) & ",') or instr(ReadAccess,'," & ary(i) & ",')"
                Next
            End If
            ' Entries from shared users are limited to those with an empty or null URL, which
            ' keeps subscribed entries out of this clause.
            If whereuser <> "" Then where = "((" & whereuser & ") and (URL='' or URL is null))"
        End If

        If m_SubscribedCalendars <> "" Then
            seprator = "" : Dim wherecat As String = ""

            'subscribed calendars
            Dim AllUrls As String = Class5.smethod_86("Calendar", "Subscribe", "")

            Dim AryCatlist As String() = Split(m_SubscribedCalendars, ",")
            For i = 1 To UBound(AryCatlist) - 1
                If AryCatlist(i) <> "" Then
                    ' The calendar setting is tab-separated. The URL is the third field, and
                    ' settings with fewer than three fields are skipped.
                    Dim fields() As String = Split(Class5.smethod_86("Calendar", AryCatlist(i), ""), vbTab)
                    If fields.Length >= 3 Then
                        If InStr(AllUrls, fields(2), CompareMethod.Text) <> 0 Then Class5.AppendDelimited(seprator, fields(2), ",", False)
                    End If
                End If
            Next
            If seprator <> "" Then
                'urls
                wherecat = "URL in ('" & Replace(Replace(seprator, "'", "''"), ",", "','") & "')"
                ' User and calendar clauses are ORed, so either set of entries is shown. Together
                ' they form one parenthesised AND term.
                If where = "" Then
                Else
                    where = where & " or "
                End If
                where = where & "(" & wherecat & ")"
            End If
        End If

        If where = "" Then
        Else
            filter = filter & " and (" & where & ")"
        End If
    End Sub

    Public Property CategoryFilter As String
        Get
            CategoryFilter = m_CategoryFilter
        End Get
        Set(ByVal vNewValue As String)
            m_CategoryFilter = vNewValue
        End Set
    End Property
    Public Property SharedUsers As String
        Get
            SharedUsers = m_SharedUsers
        End Get
        Set(ByVal vNewValue As String)
            m_SharedUsers = vNewValue
        End Set
    End Property
    Public Property SubscribedCalendars As String
        Get
            SubscribedCalendars = m_SubscribedCalendars
        End Get
        Set(ByVal vNewValue As String)
            m_SubscribedCalendars = vNewValue
        End Set
    End Property

    Public ReadOnly Property AppointmentColor As Color
        Get
            Dim flag As String = CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.AppointmentFlag))
            Dim oleColor As Integer
            ' The AppointmentFlag colour under "FU_" is used unless the flag equals
            ' Class5.string_4, is empty, or has no stored value. A stored value equal to the
            ' default also counts as none.
            If flag = Class5.string_4 Or flag = "" Or Class5.smethod_86("Calendar", "FU_" & flag, &H80000012) = &H80000012 Then
                Dim autoCategory As Short = GetAutoCategory(True)
                If autoCategory <> 0 Then
                    ' The fallback is the colour stored under "FT_" plus the automatic category,
                    ' where an all-day entry with no category gets 16.
                    oleColor = Class5.smethod_86("Calendar", "FT_" & autoCategory, &H80000012)
                Else
                    oleColor = Class5.smethod_86("Calendar", "FT_" & autoCategory, &H80000012)
                End If
            Else
                oleColor = Class5.smethod_86("Calendar", "FU_" & flag, &H80000012)
            End If
            ' Settings hold OLE colour integers, so the result is converted here.
            AppointmentColor = ColorTranslator.FromOle(oleColor)
        End Get
    End Property

    Private Function GetTimeRangeText(ByVal startTime As DateTime, ByVal endTime As DateTime) As String
        ' Depends on the buffered row, not on the two arguments. Multi-day spans show full dates,
        ' with the time omitted where it is midnight.
        If IsMultiDayAppointment() Then
            GetTimeRangeText = FormatShortDateTime(startTime) & " - " & FormatShortDateTime(endTime)
        ElseIf Class5.common_0.TimeValueEx(endTime) <> #12:00:00 AM# Then
            GetTimeRangeText = startTime.ToShortTimeString() & " - " & endTime.ToShortTimeString()
        End If
    End Function

    Private Function FormatShortDateTime(ByVal value As DateTime) As String
        ' A midnight time is treated as "no time", so only the date is shown.
        If Class5.common_0.TimeValueEx(value) = #12:00:00 AM# Then
            FormatShortDateTime = value.ToShortDateString()
        Else
            FormatShortDateTime = value.ToShortDateString() & " " & value.ToShortTimeString()
        End If
    End Function

    Public Sub OpenNewWindow(ByVal title As String)
        Class5.dbappointment_0.NewWindow(title)
    End Sub

    ''' <summary>
    ''' Builds a multi-line description of one row in a fixed order: time, location, recurrence,
    ''' alarm, attachments, contacts, flag and tip text. Sections are separated by blank lines.
    ''' </summary>
    Public Function GetAppointmentDescription(ByVal RowId As Integer) As String
        Dim TimeString As String, strRepeat As String, strDays As String
        With Class5.dbappointment_0
            ' Every later GetBufferField call in this function reads this row.
            .GetBuffer(RowId)
            Dim sDate As Date = .GetBufferField(AppointmentFields.StartTime)

            If IsMultiDayAppointment() Then
                Class5.AppendDelimited(TimeString, ResourceStrings.GetString(21903) & ": " & FormatShortDateTime(sDate), vbCrLf, False)
                Class5.AppendDelimited(TimeString, ResourceStrings.GetString(21904) & ": " & FormatShortDateTime(.GetBufferField(AppointmentFields.EndTime)), vbCrLf, False)
            Else
                ' A start at midnight is shown as a date without times.
                If Class5.common_0.TimeValueEx(sDate) <> #12:00:00 AM# Then
                    TimeString = ResourceStrings.GetString(30333) & ": " & sDate.ToShortDateString() & " " & sDate.ToShortTimeString() & " - " & .GetBufferField(AppointmentFields.EndTime).ToShortTimeString
                Else
                    TimeString = ResourceStrings.GetString(30238) & ": " & sDate.ToShortDateString
                End If
            End If

            If TimeString = "" Then
            Else
                TimeString = TimeString + vbCrLf
            End If

            If .GetBufferField(AppointmentFields.Location) <> "" Then TimeString = TimeString & ResourceStrings.GetString(21259) & ": " & .GetBufferField(AppointmentFields.Location) & vbCrLf

            If .GetBufferField(AppointmentFields.RecurrenceType) > 0 Then
                Dim RepeatVal As Short, rTime As Integer, rType As Object
                Dim startDate As DateTime = .GetBufferField(AppointmentFields.StartTime)
                Dim ssd As DateTime = startDate.Date
                ' A missing or zero repeat distance is shown as every 1 unit.
                RepeatVal = Val(.GetBufferField(AppointmentFields.RepeatDistance))

                If RepeatVal = 0 Then RepeatVal = 1
                ' ChineseDate in the monthly and yearly cases is read for this date, so it must be
                ' set first.
                Class5.LunarCalendar.DateNow = ssd
                If .GetBufferField(AppointmentFields.EndDate) <> #12:00:00 AM# Then TimeString = TimeString & vbCrLf & ResourceStrings.FormatString(30161, VB6.Format(.GetBufferField(AppointmentFields.EndDate), "long date"), "", "")

                TimeString += vbCrLf & ResourceStrings.GetString(30162)
                rTime = Val(.GetBufferField(AppointmentFields.RepeatRange))
                ' The stored recurrence type starts at 1, so subtracting 1 gives 0 for daily, 1
                ' for weekly, 2 for monthly and 3 for yearly. A type of 0 never reaches here.
                rType = .GetBufferField(AppointmentFields.RecurrenceType) - 1
                Select Case rType
                    Case 0
                        'daily
                        TimeString += ResourceStrings.FormatString(30163, CStr(RepeatVal), ResourceStrings.GetString(21016), " ")

                    Case 1
                        'weekly
                        Dim i As Short
                        For i = 0 To 6
                            ' Day i=0 is Monday, because WeekdayName is given i+1 with Monday as
                            ' the first day. Each chosen day name is added with a trailing comma.
                            If (Class5.smethod_40(rTime, i) = True) Then strDays = strDays & WeekdayName(i + 1, False, FirstDayOfWeek.Monday) & ","
                        Next 'i

                        TimeString += ResourceStrings.FormatString(30163, CStr(RepeatVal), ResourceStrings.GetString(21018), strDays)
                        ' Drops the last character of the whole text, which is the trailing comma
                        ' of the day list.
                        TimeString = Left(TimeString, Len(TimeString) - 1)

                    Case 2
                        'monthly day
                        Select Case rTime
                            Case 0
                                strRepeat = ResourceStrings.FormatString(21210, ResourceStrings.OrdinalText(CShort(DateAndTime.Day(ssd))), "", "")
                            Case 1
                                strRepeat = ResourceStrings.FormatString(21211, ResourceStrings.FormatString(21228, ResourceStrings.OrdinalText(Class5.common_0.WeekDayNumberInMonth(ssd)), "", ""), WeekdayName(Weekday(ssd, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), "")
                            Case 2
                                Class5.LunarCalendar.ChineseDateType = 0
                                ' Only the last two characters of the lunar date are used, unlike
                                ' the yearly case, which uses the whole value.
                                strRepeat = ResourceStrings.FormatString(21229, Right(CStr(Class5.LunarCalendar.ChineseDate), 2), "", "")
                            Case 3
                                strRepeat = ResourceStrings.FormatString(21211, ResourceStrings.GetString(20311), WeekdayName(Weekday(ssd, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), "")
                            Case 4
                                ' Counts the day from the month's end: the 30th of a 31-day month
                                ' gives 31-30+1 = 2.
                                strRepeat = ResourceStrings.FormatString(21210, ResourceStrings.FormatString(21247, ResourceStrings.OrdinalText(CShort(Class5.common_0.DaysInMonth(ssd, 0, 0) - DateAndTime.Day(ssd) + 1)), "", ""), "", "")
                        End Select
                        TimeString += ResourceStrings.FormatString(30163, CStr(RepeatVal), ResourceStrings.GetString(21019), strRepeat)
                    Case 3
                        'yearly
                        Select Case rTime
                            Case 0
                                strRepeat = ResourceStrings.FormatString(21212, ResourceStrings.FormatString(21227, MonthName(Month(ssd), False), CStr(DateAndTime.Day(ssd)), ""), "", "")
                            Case 1
                                strRepeat = ResourceStrings.FormatString(21213, MonthName(Month(ssd), False), ResourceStrings.FormatString(21228, ResourceStrings.OrdinalText(Class5.common_0.WeekDayNumberInMonth(ssd)), "", ""), WeekdayName(Weekday(ssd, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday))
                            Case 2
                                Class5.LunarCalendar.ChineseDateType = 0
                                strRepeat = ResourceStrings.FormatString(21230, CStr(Class5.LunarCalendar.ChineseDate), "", "")
                            Case 3
                                strRepeat = ResourceStrings.FormatString(21213, MonthName(Month(ssd), False), ResourceStrings.GetString(20311), WeekdayName(Weekday(ssd, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday))
                            Case 4
                                Dim Easterday As DateTime = Class5.common_0.EasterDate(CShort(Year(ssd)))
                                ' Describes the start relative to Easter of its year. A start
                                ' three days after Easter gives 21240 with 3, and one three days
                                ' before gives 21239 with 3.
                                If Easterday = ssd Then
                                    strRepeat = ResourceStrings.GetString(21238)
                                ElseIf Easterday <= ssd Then
                                    strRepeat = ResourceStrings.FormatString(21240, CStr(DateDiff(DateInterval.Day, Easterday, ssd)), "", "")
                                Else
                                    strRepeat = ResourceStrings.FormatString(21239, CStr(DateDiff(DateInterval.Day, ssd, Easterday)), "", "")
                                End If
                        End Select
                        TimeString += ResourceStrings.FormatString(30163, CStr(RepeatVal), ResourceStrings.GetString(21020), strRepeat)
                End Select

            End If 'repeat

            'alarm
            Dim intAlarm As Integer = Val(.GetBufferField(AppointmentFields.AlarmDistance))

            If intAlarm >= 0 Then
                Dim beforeStr As String, alarmVal As Short
                If TimeString <> "" Then TimeString = TimeString + vbCrLf + vbCrLf
                If intAlarm = 0 Then
                    beforeStr = ResourceStrings.GetString(21241)
                    alarmVal = CShort(intAlarm)
                ElseIf intAlarm Mod 1440 <> 0 Then
                    If intAlarm Mod 60 <> 0 Then
                        beforeStr = ResourceStrings.GetString(21241)
                        alarmVal = CShort(intAlarm)
                    Else
                        beforeStr = ResourceStrings.GetString(21242)
                        alarmVal = CShort(intAlarm / 60)
                    End If
                Else
                    beforeStr = ResourceStrings.GetString(21016)
                    alarmVal = CShort(intAlarm / 1440)
                End If

                TimeString += ResourceStrings.FormatString(30164, CStr(alarmVal), beforeStr, "")
                If .GetBufferField(AppointmentFields.AlarmTime) <> "" Then
                    TimeString = TimeString + vbCrLf + ResourceStrings.FormatString(30165, CStr(.GetBufferField(AppointmentFields.AlarmTime)), "", "")
                End If
            End If

            If .GetBufferField(AppointmentFields.AttachField) <> "" Then
                Dim attachText As String = CStr(.GetBufferField(AppointmentFields.AttachField))
                Dim attachList As Object = Split(attachText, "?")
                If TimeString <> "" Then TimeString = TimeString + vbCrLf + vbCrLf
                ' Attachment entries are separated by "?", so the count is UBound+1.
                TimeString = TimeString & ResourceStrings.GetString(21243) & " (" & UBound(attachList) + 1 & "):"
                TimeString = TimeString & vbCrLf & Class5.common_0.GetAttachInfo(attachText)
            End If
            If .GetBufferField(AppointmentFields.Contacts) <> "" Then
                If TimeString = "" Then
                Else
                    TimeString = TimeString + vbCrLf + vbCrLf
                End If

                TimeString = TimeString & ResourceStrings.GetString(30110) & ": " & Class5.dbcontact_0.GetContactsFromID(CStr(.GetBufferField(AppointmentFields.Contacts)), ", ", False, False)
            End If

            ' The flag is shown whenever it differs from Class5.string_4, even when it is empty.
            If .GetBufferField(AppointmentFields.AppointmentFlag) <> Class5.string_4 Then TimeString = TimeString & vbCrLf & vbCrLf & ResourceStrings.GetString(30074) & ": " & .GetBufferField(AppointmentFields.AppointmentFlag)

            If .GetBufferField(AppointmentFields.TipField) <> "" Then
                If TimeString = "" Then
                Else
                    TimeString = TimeString & vbCrLf & vbCrLf

                End If

                ' At most 200 characters of the tip are added. The whole accumulated text, not
                ' only the tip, then goes through GetFormattedTips.
                TimeString = TimeString & Left(CStr(.GetBufferField(AppointmentFields.TipField)), 200)

                TimeString = Class5.common_0.GetFormattedTips(TimeString)

            End If

            ' Callers never receive an empty string.
            If TimeString = "" Then TimeString = " "
            GetAppointmentDescription = TimeString
        End With

    End Function

    Public Sub ShowAppointment(ByVal RecNum As Integer, Optional ByRef itemNumSelected As Short = 0, Optional ByRef n3 As DateTime = Nothing, Optional ByVal bListOnly As Boolean = False)
        ' Passes the record number, n3 and bListOnly on to the database. itemNumSelected is not
        ' passed.
        Class5.dbappointment_0.Show(RecNum, n3, bListOnly)
    End Sub

    Private Function GetAutoCategory(Optional ByVal bNoDefault As Boolean = False) As Integer
        ' Starts from the Priority value. Any attendee text raises it to 2, and the all-day rule
        ' can replace a 0 with 16.
        Dim autoCategory As Integer = CInt(Val(Class5.dbappointment_0.GetBufferField(AppointmentFields.Priority)))
        'see if its now key
        If IsNowKey(CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.Attendees))) Then
            autoCategory = 2
        End If
        If bNoDefault Then
            ' With bNoDefault, an entry with no category whose start and end are both at 00:00
            ' takes category 16.
            If autoCategory = 0 And Class5.common_0.TimeValueEx(Class5.dbappointment_0.GetBufferField(AppointmentFields.StartTime)) = #12:00:00 AM# And Class5.common_0.TimeValueEx(Class5.dbappointment_0.GetBufferField(AppointmentFields.EndTime)) = #12:00:00 AM# Then autoCategory = 16

        End If
        Return autoCategory
    End Function

    Public Function HasCustomColor(Optional ByVal bNoDefault As Boolean = False) As Boolean
        ' Any automatic category counts as custom. Otherwise a flag different from Class5.string_4
        ' does.
        If GetAutoCategory(bNoDefault) <> 0 Then
            HasCustomColor = True
        Else
            HasCustomColor = Class5.dbappointment_0.GetBufferField(AppointmentFields.AppointmentFlag) <> Class5.string_4
            If Not bNoDefault AndAlso Not HasCustomColor Then HasCustomColor = False
        End If
    End Function

    Public Function GetIconIndex() As Integer
        Dim autoCategory As Integer = GetAutoCategory(False)
        Select Case autoCategory
            Case 1, 2
                ' The setting "IT_" plus the category gives the icon. Its default is the category
                ' number for 1 and 2 and 0 for all others.
                GetIconIndex = Class5.smethod_86("Calendar", "IT_" & autoCategory, autoCategory)
            Case Else
                GetIconIndex = Class5.smethod_86("Calendar", "IT_" & autoCategory, 0)
        End Select
    End Function

    Public Sub ImportAppointments(ByRef data As Object, ByRef startDate As DateTime, Optional ByVal endTime As DateTime = Nothing)
        Dim bytes() As Byte, items() As String, i As Short, text As String, fields() As String
        ' A default date means no target, so nothing is imported.
        If startDate = Nothing Then Exit Sub
        ' The late-bound data object must return a byte array for the given format.
        bytes = data.GetData(2345)
        text = Encoding.Default.GetString(bytes)
        ' Records are separated by null characters and fields by Chr(1). Each record needs at
        ' least four fields, or the index into fields fails.
        items = Split(text, vbNullChar)
        For i = 0 To UBound(items)
            fields = Split(items(i), Chr(1))
            Class5.dbappointment_0.NewWindow(startDate, fields(1), endTime, Date.MinValue, fields(0), fields(2), fields(3), False, "")
        Next
    End Sub

    Public Function GetAppointmentLabel() As String
        Dim label As String
        Dim flag As String = CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.AppointmentFlag))
        ' The "PU_" prefix is looked up only when the flag differs from Class5.string_4.
        If flag = Class5.string_4 Then
        Else
            label = Class5.smethod_86("Calendar", "PU_" & flag, "")
        End If
        ' The priority text under "PT_" follows the flag label, and the text built from subject
        ' and tip comes last.
        Dim priority As Short = CShort(Class5.dbappointment_0.GetBufferField(AppointmentFields.Priority))
        If priority <> 0 Then
            Dim priorityText As String = Class5.smethod_86("Calendar", "PT_" & priority, "")
            If priorityText <> "" Then label &= priorityText
        End If
        Return label & Class5.smethod_64(CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.Subject)), CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.TipField)))
    End Function

    Public Sub CopyAppointmentTo(ByVal rowid As Integer, ByVal dtStartDateTime As DateTime)
        Dim newDate As Date = Class5.dbappointment_0.SelectDate(dtStartDateTime, ResourceStrings.GetString(10122))
        ' A default Date from SelectDate ends the copy without changes.
        If newDate <> Nothing Then
            Class5.dbappointment_0.Copy(rowid, newDate, False)
        End If
    End Sub

    Public Overloads Sub MoveAppointment(ByVal dtStartDateTime As DateTime, ByVal rowid As Integer, ByVal OldRemoveStartTime As Date)
        Dim newdate As Date = Class5.dbappointment_0.SelectDate(dtStartDateTime, ResourceStrings.GetString(10123))
        ' Moves only when a date was chosen and it differs from the current start. A target
        ' exactly at midnight sets bNoDelete.
        If newdate <> Nothing And newdate <> dtStartDateTime Then
            MoveAppointment(rowid, newdate, OldRemoveStartTime, newdate.TimeOfDay.TotalMinutes = 0)
        End If

    End Sub

    Public Overloads Sub MoveAppointment(ByVal rowid As Integer, ByVal NewStartTime As Date, ByVal OldRemoveStartTime As Date, Optional bNoDelete As Boolean = False)
        ' Reads the recurrence type straight from the table, so the buffered row does not matter.
        Dim rType As Integer = CInt(CType(Class5.dbappointment_0, DBDirect).Query("select RecurrenceType from main where rowid=" & rowid))
        If Not rType > 0 Then
            Class5.dbappointment_0.Move(rowid, NewStartTime, bNoDelete)
        Else

            ' A recurring entry is copied to the new time first, then only the occurrence at
            ' OldRemoveStartTime is deleted, leaving the rest of the series in place. Deleting
            ' first would remove the data the copy reads.
            Class5.dbappointment_0.Copy(rowid, NewStartTime, bNoDelete)

            Class5.dbappointment_0.Delete(rowid, OldRemoveStartTime, False)

        End If

    End Sub 'MoveAppointment

    Public Function SubscribeCalendar(ByVal Url As String, ByRef fileName As String, ByRef fileDesc As String) As Boolean
        Dim sICString As String
        Dim wc As New System.Net.WebClient(), downloadUrl As String
        Dim bytes() As Byte
        Try
            downloadUrl = Replace(Url, "webcal://", "http://", , , CompareMethod.Text)
            downloadUrl = Replace(downloadUrl, "webcals://", "https://", , , CompareMethod.Text)
            bytes = wc.DownloadData(downloadUrl)

        Catch
            ' Any download error is shown with the original URL, and the function returns False.
            MsgBox(Url & vbCrLf & Err.Description, MsgBoxStyle.Exclamation)
            Exit Function
        End Try

        If bytes Is Nothing Then Exit Function

        ' Decodes the downloaded bytes into sICString.
        Class5.common_0.detectTextEncoding(bytes, sICString, 10000, True)

        'add subscribe
        CType(Class5.dbappointment_0, DBDirect).BeginTransaction("subscribe")
        Class5.dbappointment_0.ImportICS(sICString, True, True, Url, Nothing)
        CType(Class5.dbappointment_0, DBDirect).Commit("subscribe")
        ' The calendar name falls back to the URL, and the description falls back to empty.
        fileName = GetCalendarProperty(sICString, "X-WR-CALNAME:", Url)
        fileDesc = GetCalendarProperty(sICString, "X-WR-CALDESC:", "")

        ' Line breaks in the description are stored as the two characters \n, so the value stays
        ' on one line.
        fileDesc = Replace(fileDesc, vbCrLf, "\n")
        SubscribeCalendar = True

    End Function

    Private Function GetCalendarProperty(ByVal text As String, ByVal key As String, ByVal defaultValue As String) As String
        Dim startPos As Integer = InStr(text, key, CompareMethod.Text)
        Dim value As String
        If startPos <> 0 Then
            ' The value ends at the first CRLF after the key, or at the first LF when there is no
            ' CRLF.
            Dim endPos As Integer = InStr(startPos, text, vbCrLf)
            If endPos <> 0 Then
            Else
                endPos = InStr(startPos, text, vbLf)
            End If
            If endPos > startPos Then
                ' The fixed offset 13 is the length of both keys passed in, "X-WR-CALNAME:" and
                ' "X-WR-CALDESC:". A key of another length would cut the value wrongly.
                value = Mid(text, startPos + 13, endPos - startPos - 13)
            End If
            ' Unescapes ICS-escaped commas, so "a\,b" becomes "a,b".
            value = Replace(value, "\,", ",")
        End If
        If value <> "" Then
        Else
            value = defaultValue
        End If
        Return value
    End Function

    ''' <summary>An entry with attendees counts as a meeting (category 2).</summary>
    Private Function IsNowKey(ByVal attendees As String) As Boolean
        ' The & "" turns Nothing into an empty string. Text made only of commas and spaces counts
        ' as no attendees.
        Return Trim(Replace(attendees & "", ",", "")) <> ""
    End Function

    ''' <summary>The names of the contact ids of a comma list, from the names LoadAppointments gathered.</summary>
    Private Function GetAttendeeNames(ByVal names As Collection, ByVal ids As String) As String
        Dim result As String = ""
        ' Ids missing from the gathered names are left out rather than shown.
        For Each id As String In Split(ids & "", ",")
            If id <> "" AndAlso names.Contains(id) Then Class5.AppendDelimited(result, names(id), ", ", False)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The back colour of a category. With category Nothing it is that of the buffered entry: its
    ''' owner's colour (U_) when one is set, else its type's (T_). With builtIn it is the colour a
    ''' type has before the user sets one, as the options show it (DBAppointment.GetColorHSL).
    ''' </summary>
    Public Function GetLabelColor(Optional ByVal category As Object = Nothing, Optional ByVal builtIn As Boolean = False) As Color
        Const DefaultBack As Integer = &H80000005
        ' With builtIn, a category of Nothing converts to 0.
        If builtIn Then Return Class5.dbappointment_0.GetColorHSL(CInt(category), False)
        If category Is Nothing Then
            Dim flag As String = CStr(Class5.dbappointment_0.GetBufferField(AppointmentFields.AppointmentFlag))
            Dim ownerColor As Integer = CInt(Class5.smethod_86("Calendar", "U_" & flag, DefaultBack))
            ' The owner colour wins only when the flag is set, differs from Class5.string_4, and
            ' has a stored value other than the default.
            If flag <> Class5.string_4 And flag <> "" And ownerColor <> DefaultBack Then Return ColorTranslator.FromOle(ownerColor)
            category = GetAutoCategory(True)
        End If
        ' The default for the "T_" setting is the built-in colour of the same category, fetched by
        ' the recursive builtIn call and converted to an OLE integer.
        Return ColorTranslator.FromOle(CInt(Class5.smethod_86("Calendar", "T_" & CInt(category), ColorTranslator.ToOle(GetLabelColor(category, True)))))
    End Function

    ''' <summary>Opens the window of a new appointment (in the folder, when one is given).</summary>
    Public Sub NewWindow(ByVal startDate As Date, ByVal contacts As String, ByVal startTime As Date, ByVal endTime As Date, ByVal folderId As Integer, ByVal body As String, ByVal categories As String, ByVal subject As String)
        ' The database Group is changed only when a folder is given, so the new entry otherwise
        ' goes to the current group.
        If folderId <> 0 Then Class5.dbappointment_0.Group = folderId
        Class5.dbappointment_0.NewWindow(startDate, contacts, startTime, endTime, body, categories, subject, False)
    End Sub

    ''' <summary>Makes the folder of a file path when it is missing.</summary>
    Public Sub CreateDirIfNotExist(ByVal path As String)
        Dim folder As String = IO.Path.GetDirectoryName(path)
        ' A path without a folder part gives an empty or Nothing folder, which both match "" here,
        ' so nothing is created.
        If folder <> "" AndAlso Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
    End Sub

End Class
End Namespace

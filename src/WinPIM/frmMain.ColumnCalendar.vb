Imports WinPIM15
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Column calendar"

    ' The column calendar (bool_13): picTitle holds the day captions, picBarHeader the all-day
    ' appointments with the icons of the day's tasks, flagged mail, contacts and diary notes, and
    ' picCal the hours with the timed appointments.

    ''' <summary>One drawn item: where it is and its day-list key ("12", "T_3", "M_5", "CT_7", "D_9").</summary>
    Private Structure CalendarSpot
        Dim Bounds As Rectangle
        Dim Key As String
        ' The column of the day (from 0), and whether it is a caption rather than an item.
        Dim HKCUDay As Integer
        Dim IsHead As Boolean
    End Structure

    ' The timed items of the column calendar from index 1, for the jump buttons of the days whose
    ' items are scrolled out of sight (vsCalendar.ValueChanged).
    Private MCalBounds(0) As CalendarSpot

    ' The bitmaps of picTitle (graphics_2 draws on it) and picBarHeader.
    Private bitmap_title As Bitmap
    Private bitmap_allDay As Bitmap
    Private graphics_allDay As Graphics
    ' The days shown and the left edge and width of their columns.
    Private columnFirstDay As Date
    Private columnDays As Integer
    Private columnLeft As Integer
    Private columnWidth As Integer
    ' Items as drawn, for the hit test: on picCal and on picBarHeader.
    Private timedSpots As New List(Of CalendarSpot)
    Private allDaySpots As New List(Of CalendarSpot)
    ' The mouse gestures of the column calendar: the day and time pressed, a time range being
    ' dragged and its last end, the item the tooltip shows.
    Private clickDate As Date
    Private clickTime As Date
    Private selectingRange As Boolean
    Private lastRangeTime As Date
    Private lastTooltipId As Integer

    ''' <summary>
    ''' Draws the column calendar of theDate: one column a day for the day (bool_9), the week
    ''' (bool_8) or the month, with the hours down the left. On screen it draws into picCal,
    ''' picTitle and picBarHeader and g becomes the graphics of picCal's bitmap; off screen it draws
    ''' the page of frmPrint's table (a day of the calendar print).
    ''' </summary>
    Public Sub method_239(ByRef g As Graphics, ByVal onScreen As Boolean, ByVal theDate As Date)
        On Error Resume Next

        Dim dayCount As Integer
        Dim firstDay As Date

        If pen_0 Is Nothing Then ChangeColorScheme()
        If g Is Nothing Then g = picCal.CreateGraphics()
        If font_0 Is Nothing Then font_0 = picCal.Font
        If short_5 <= short_4 Then LoadWorkHours()

        int_10 = CInt(g.MeasureString("A", font_0).Height)
        struct1_0.Major = Math.Max(int_10 + 4, 20)
        struct1_0.Minor = struct1_0.Major + 2

        ' The hour captions take the width of a formatted time on the left.
        Dim timeWidth As Integer = CInt(g.MeasureString((#12:00:00 PM#).ToShortTimeString, font_0).Width)

        Dim dayStartHour As Integer = CInt(Class5.smethod_86("Calendar", "StartHour", "8"))
        Dim dayEndHour As Integer = CInt(Class5.smethod_86("Calendar", "EndHour", "17"))

        If bool_9 Then
            dayCount = 1
            firstDay = theDate
        ElseIf bool_8 Then
            dayCount = 7
            ' Weekday counts from 1 at the first day of the week, so this steps back to that day.
            firstDay = theDate.AddDays(-Weekday(theDate, CType(Class5.WeekStartDay, FirstDayOfWeek)) + 1)
        Else
            dayCount = Class5.common_0.DaysInMonth(theDate, 0, 0)
            firstDay = Class5.common_0.DateInSameMonth(theDate, 1)
        End If
        ' The first day shown is the month text of the status line.
        dateTime_1 = firstDay
        UpdateFirstVisibleDate(theDate)

        columnFirstDay = firstDay
        columnDays = dayCount

        ' The tasks, flagged mail, contacts and diary notes of the days shown.
        Class5.mailModule.LoadCalendarTasks(firstDay, CShort(dayCount), False)
        Class5.taskModule.LoadCalendarTasks(firstDay, CShort(dayCount))
        Class5.contactModule.LoadCalendarTasks(firstDay, CShort(dayCount), False)
        Class5.noteModule.LoadCalendarTasks(firstDay, CShort(dayCount))

        ' Build is the height of the all-day area for these days.
        Dim bars As New List(Of CalendarSpot)
        Dim barRows As Integer
        Dim iconRows As Integer
        LayoutAllDayItems(firstDay, dayCount, CInt((PanelPreview.Panel2.Width - 9 - timeWidth) / dayCount), bars, barRows, iconRows)
        struct1_0.Build = Math.Max(barRows, 1) * struct1_0.Minor + iconRows * 16 + If(iconRows > 0, 4, 0)

        Dim grid As Rectangle
        Dim hourCount As Integer = short_5 + 1 - short_4
        Dim scrollValue As Integer

        If onScreen Then
            picTitle.SetBounds(0, PanelCalendarInfo.Height, PanelPreview.Panel1.Width, struct1_0.Minor)
            bitmap_title = New Bitmap(Math.Max(picTitle.Width, 1), Math.Max(picTitle.Height, 1))
            graphics_2 = Graphics.FromImage(bitmap_title)
            picBarHeader.SetBounds(0, picTitle.Top + picTitle.Height, PanelPreview.Panel1.Width, struct1_0.Build)
            bitmap_allDay = New Bitmap(Math.Max(picBarHeader.Width, 1), Math.Max(picBarHeader.Height, 1))
            graphics_allDay = Graphics.FromImage(bitmap_allDay)

            AdjustHeaderSplit()

            ' Rows per hour follow the time scale: 4 for 15 minutes, 2 for 30, else 1. With Major
            ' 20 and hours 0 to 23 at 30 minutes, the height is 20 * 24 * 2 = 960.
            Dim totalHeight As Integer
            Select Case CStr(Class5.smethod_86("Calendar", "TimeScale", "30"))
                Case "15" : totalHeight = struct1_0.Major * hourCount * 4
                Case "30" : totalHeight = struct1_0.Major * hourCount * 2
                Case Else : totalHeight = struct1_0.Major * hourCount
            End Select

            If PanelPreview.Panel2.Height <= totalHeight Then
                picCal.Left = 0
                picCal.Size = New Size(PanelClient.Panel2.Width - GetSystemMetrics(3), totalHeight)
                ' Maximum 100 and SmallChange 1 are the scroll bar's untouched values (method_15
                ' sets them): then the view scrolls to the start of the working day; otherwise the
                ' position is kept, within Maximum.
                If Not (vsCalendar.Maximum = 100 And vsCalendar.SmallChange = 1) Then
                    scrollValue = Math.Min(vsCalendar.Value, vsCalendar.Maximum)
                ElseIf (dayStartHour * (picCal.Height / hourCount)) + PanelPreview.Panel2.Height > picCal.Height Then
                    scrollValue = picCal.Height - PanelPreview.Panel2.Height
                Else
                    scrollValue = CInt(dayStartHour * (picCal.Height / hourCount))
                End If
                vsCalendar.Visible = True
                ' Tag 1 marks scrolling as active (ScrollCalendar).
                vsCalendar.Tag = 1
            Else
                vsCalendar.Visible = False
                vsCalendar.Tag = 0
                picCal.SetBounds(0, 0, PanelPreview.Panel2.Width, PanelPreview.Panel2.Height)
            End If

            bitmap_0 = New Bitmap(Math.Max(picCal.Width, 1), Math.Max(picCal.Height, 1))
            ' From here on the drawing goes to picCal's bitmap, and the caller's graphics with it.
            g = Graphics.FromImage(bitmap_0)
            graphics_0 = g
            ' The grid starts 9 pixels right of the hour captions.
            grid.X = 9 + timeWidth
            grid.Y = 0
            grid.Width = picCal.Width - 1 - grid.X
            grid.Height = picCal.Height - 1 - grid.Y
        Else
            With My.Forms.frmPrint
                grid.Y = .int_4
                grid.X = .int_6 + 9 + timeWidth
                grid.Height = .int_14
                grid.Width = .int_13 - 9 - timeWidth - 1
            End With
        End If
        columnLeft = grid.X
        columnWidth = grid.Width

        g.Clear(SystemColors.Window)

        If onScreen Then
            DrawDayCaptions(graphics_2, firstDay, dayCount, 0, True, dateTime_0)
            DrawAllDayItems(graphics_allDay, firstDay, dayCount, 0, True, bars, barRows)
        Else
            Dim box As New Rectangle(My.Forms.frmPrint.int_6, grid.Y, grid.Width + grid.X - My.Forms.frmPrint.int_6, struct1_0.Minor)
            If bool_8 Then
                ' The week printed: its first and last day and its number, counted with week 1
                ' starting on 1 January.
                Dim centered As New StringFormat
                centered.LineAlignment = StringAlignment.Center
                centered.Alignment = StringAlignment.Center
                font_0 = VB6.FontChangeBold(font_0, True)
                g.DrawString(CStr(firstDay) & " - " & CStr(firstDay.AddDays(6)) & ", " & ResourceStrings.FormatString(20837, CStr(DatePart(DateInterval.WeekOfYear, theDate, CType(Class5.WeekStartDay, FirstDayOfWeek), FirstWeekOfYear.Jan1)), "", ""), font_0, solidBrush_0, box, centered)
                font_0 = VB6.FontChangeBold(font_0, False)
            End If
            ' In print the captions and the all-day area come below the title line, and the
            ' hours below them.
            DrawDayCaptions(g, firstDay, dayCount, grid.Y + struct1_0.Minor, False, Date.MinValue)
            DrawAllDayItems(g, firstDay, dayCount, grid.Y + 2 * struct1_0.Minor, False, bars, barRows)
            grid.Y = grid.Y + struct1_0.Minor * 2 + struct1_0.Build
            grid.Height = grid.Height - (struct1_0.Minor * 2) - struct1_0.Build
        End If

        Dim j As Integer
        If onScreen Then
            ' The hours outside the working day are shaded when the whole day is shown; so are
            ' the days that are not work days (Calendar\WorkDay, one bit a day from Sunday).
            If short_4 = 0 And short_5 = 23 Then
                If dayStartHour > 0 Then
                    g.FillRectangle(solidBrush_2, grid.Left, grid.Top, grid.Width, CInt(dayStartHour * (grid.Height / hourCount)))
                End If
                If dayEndHour < 24 Then
                    g.FillRectangle(solidBrush_2, grid.Left, CInt(dayEndHour * (grid.Height / hourCount)), grid.Width, grid.Height)
                End If
            End If
            For j = 0 To dayCount - 1
                If (Class5.g_Workday And CInt(2 ^ (Weekday(firstDay.AddDays(j), FirstDayOfWeek.Sunday) - 1))) = 0 Then
                    g.FillRectangle(solidBrush_2, grid.Left + CInt(j * (grid.Width / dayCount)), grid.Top, CInt(grid.Width / dayCount), grid.Bottom + 1)
                End If
            Next
        End If

        method_247(g, Date.MinValue, Date.MinValue, onScreen, struct1_0.Build + struct1_0.Minor + 5)

        ' Dotted lines inside each hour: 3 for quarter hours, 1 for half hours.
        Dim dotCount As Integer
        Select Case CStr(Class5.smethod_86("Calendar", "TimeScale", "30"))
            Case "15" : dotCount = 3
            Case "30" : dotCount = 1
        End Select
        Dim dotPen As New Pen(pen_0.Color)
        dotPen.DashPattern = New Single() {1, 2}

        Dim point1, point2 As Point
        Dim i As Integer
        ' On screen the top and bottom lines are left out; in print they frame the grid.
        For j = 0 To hourCount
            If (j <> hourCount And j > 0) Or Not onScreen Then
                point1.X = grid.X
                point1.Y = grid.Y + CInt(j * (grid.Height / hourCount))
                point2.X = point1.X + grid.Width
                point2.Y = point1.Y
                g.DrawLine(pen_0, point1, point2)
            End If
            If j > 0 Or onScreen Then
                For i = 1 To dotCount
                    ' The dotted lines of hour j fall inside the hour before it, at i / (dotCount
                    ' + 1) of it.
                    point1.X = grid.X + 1
                    point1.Y = grid.Y + CInt(((j - 1) + (i / (dotCount + 1))) * (grid.Height / hourCount))
                    point2.X = point1.X + grid.Width - 2
                    point2.Y = point1.Y
                    g.DrawLine(dotPen, point1, point2)
                Next
            End If
        Next
        ' dayCount + 1 lines give each day column a border on both sides.
        For j = 0 To dayCount
            point1.X = grid.X + CInt(j * (grid.Width / dayCount))
            point1.Y = grid.Y
            point2.X = point1.X
            point2.Y = point1.Y + grid.Height
            g.DrawLine(pen_0, point1, point2)
        Next
        dotPen.Dispose()

        DrawTimedItems(g, firstDay, dayCount, grid, onScreen)

        ' Scroll position, images, selection and title apply only to the screen.
        If Not onScreen Then Exit Sub

        ScrollCalendar(scrollValue)
        picCal.Image = bitmap_0
        picTitle.Image = bitmap_title
        picBarHeader.Image = bitmap_allDay

        SetCalendarSelection(theDate)

        If dayCount = 1 Then
            Me.Text = CStr(Class5.string_4 & IIf(Class5.bool_3, "", "(" & ResourceStrings.GetString(21119) & ")") & " - " & VB6.Format(firstDay, "long date"))
            lblMonth.Text = VB6.Format(firstDay, "long date")
        Else
            Me.Text = CStr(Class5.string_4 & IIf(Class5.bool_3, "", "(" & ResourceStrings.GetString(21119) & ")") & " - " & VB6.Format(firstDay, "long date") & " - " & VB6.Format(firstDay.AddDays(dayCount - 1), "long date"))
            ' More than 20 days can only be a month.
            If dayCount > 20 Then
                lblMonth.Text = dateTime_1.ToString("y")
            Else
                lblMonth.Text = VB6.Format(firstDay, "long date") & " - " & VB6.Format(firstDay.AddDays(dayCount - 1), "long date")
            End If
        End If
        lblToday.Text = BuildDayTooltip(theDate)
    End Sub

    ''' <summary>
    ''' The all-day area of the days (colWidth the width of a day's column): a bar for each appointment without times or over more than one
    ''' day (Key is its id, Bounds.X/Width its first column and column count, Bounds.Y its row), the
    ''' number of bar rows, and the most icon rows a day needs for its tasks, mail, contacts and
    ''' notes.
    ''' </summary>
    Private Sub LayoutAllDayItems(ByVal firstDay As Date, ByVal dayCount As Integer, ByVal colWidth As Integer, ByRef bars As List(Of CalendarSpot), ByRef barRows As Integer, ByRef iconRows As Integer)
        On Error Resume Next
        Dim lastDay As Date = firstDay.AddDays(dayCount - 1)
        ' used(row)(column) marks the cells a bar takes.
        Dim used As New List(Of Boolean())
        Dim day As Integer
        barRows = 0
        iconRows = 0
        For day = 0 To dayCount - 1
            Dim keys As String = Class5.calendarModule.GetCombinedDayList(firstDay.AddDays(day), Date.MinValue)
            If keys = "" Then Continue For
            Dim others As Integer = 0
            For Each key As String In Split(keys, ",")
                If key = "" Then Continue For
                If Not IsNumeric(key) Then
                    others += 1
                    Continue For
                End If
                ' An appointment goes on from an earlier day when its key carries spaces; its bar
                ' was laid out on the day it started, unless that day is before the first shown.
                If key <> Trim(key) And day > 0 Then Continue For
                Class5.dbappointment_0.GetBuffer(CInt(Trim(key)))
                Dim startTime As Date = CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartTime))
                Dim endTime As Date = CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.EndTime))
                If Not Class5.calendarModule.IsMultiDayAppointment() And Not (Class5.common_0.TimeValueEx(startTime) = #12:00:00 AM# And Class5.common_0.TimeValueEx(endTime) = #12:00:00 AM#) Then Continue For

                Dim spanFirst, spanLast As Date
                method_244(firstDay.AddDays(day), firstDay, lastDay, key, spanFirst, spanLast)
                Dim lastColumn As Integer = CInt(DateDiff(DateInterval.Day, firstDay, spanLast))
                If lastColumn > dayCount - 1 Then lastColumn = dayCount - 1
                If lastColumn < day Then lastColumn = day

                ' The bar takes the first row free over all its columns.
                Dim row As Integer = 0
                Do
                    If row = used.Count Then used.Add(New Boolean(dayCount - 1) {})
                    Dim free As Boolean = True
                    Dim c As Integer
                    For c = day To lastColumn
                        If used(row)(c) Then free = False : Exit For
                    Next
                    If free Then Exit Do
                    row += 1
                Loop
                Dim col As Integer
                For col = day To lastColumn
                    used(row)(col) = True
                Next
                Dim bar As CalendarSpot
                bar.Key = Trim(key)
                bar.Bounds = New Rectangle(day, row, lastColumn - day + 1, 1)
                bars.Add(bar)
                If row + 1 > barRows Then barRows = row + 1
            Next
            ' Icons of 16 pixels fill the column row by row.
            If others > 0 Then
                Dim perRow As Integer = Math.Max((colWidth - 4) \ 16, 1)
                Dim rows As Integer = (others + perRow - 1) \ perRow
                If rows > iconRows Then iconRows = rows
            End If
        Next
    End Sub

    ''' <summary>
    ''' The day captions (picTitle on screen): the header background and dividers (method_248), each
    ''' day's caption (method_250), the selected day on the highlight colour and today framed in red.
    ''' </summary>
    Private Sub DrawDayCaptions(ByRef g As Graphics, ByVal firstDay As Date, ByVal dayCount As Integer, ByVal top As Integer, ByVal onScreen As Boolean, ByVal selectedDay As Date)
        On Error Resume Next
        If onScreen Then g.Clear(SystemColors.Window)
        method_248(g, firstDay, struct1_0.Minor, onScreen)

        Dim centered As New StringFormat
        centered.Alignment = StringAlignment.Center
        centered.LineAlignment = StringAlignment.Center
        Dim cell As Rectangle
        Dim day As Integer
        For day = 0 To dayCount - 1
            cell.X = columnLeft + CInt(day * (columnWidth / dayCount)) + 1
            cell.Y = top
            cell.Width = CInt(columnWidth / dayCount) - 1
            cell.Height = struct1_0.Minor - 1
            If onScreen And firstDay.AddDays(day) = selectedDay.Date Then
                g.FillRectangle(solidBrush_1, cell)
            End If
            g.DrawString(method_250(g, firstDay.AddDays(day), cell.Width), font_0, solidBrush_0, cell, centered)
            If firstDay.AddDays(day) = Today Then
                g.DrawRectangle(Pens.Red, cell.X, cell.Y, cell.Width - 1, cell.Height - 1)
            End If
        Next
        centered.Dispose()
    End Sub

    ''' <summary>
    ''' The all-day area (picBarHeader on screen): the bars of the appointments without times or
    ''' over several days (method_256), then below them the icons of each day's tasks, flagged mail,
    ''' contacts and diary notes (method_251). Each is recorded for the hit test.
    ''' </summary>
    Private Sub DrawAllDayItems(ByRef g As Graphics, ByVal firstDay As Date, ByVal dayCount As Integer, ByVal top As Integer, ByVal onScreen As Boolean, ByVal bars As List(Of CalendarSpot), ByVal barRows As Integer)
        On Error Resume Next
        If onScreen Then
            allDaySpots.Clear()
            g.Clear(SystemColors.Window)
            method_248(g, firstDay, struct1_0.Build, True)
        End If
        Dim dayWidth As Double = columnWidth / dayCount

        Dim bar As CalendarSpot
        For Each bar In bars
            Dim barLeft As Integer = columnLeft + CInt(bar.Bounds.X * dayWidth) + 2
            Dim barTop As Integer = top + bar.Bounds.Y * struct1_0.Minor + 1
            Dim barWidth As Integer = CInt(bar.Bounds.Width * dayWidth) - 4
            Dim barHeight As Integer = struct1_0.Major
            Class5.dbappointment_0.GetBuffer(CInt(bar.Key))
            method_256(g, bar.Key, barLeft, barTop, barWidth, barHeight, False, True, True)
            If onScreen Then
                Dim spot As CalendarSpot
                spot.Key = bar.Key
                spot.Bounds = New Rectangle(barLeft, barTop, barWidth, barHeight)
                allDaySpots.Add(spot)
            End If
        Next

        ' The icons start below the bars, 16 pixels each, filling the day's column row by row.
        Dim iconTop As Integer = top + Math.Max(barRows, 1) * struct1_0.Minor
        Dim day As Integer
        For day = 0 To dayCount - 1
            Dim keys As String = Class5.calendarModule.GetCombinedDayList(firstDay.AddDays(day), Date.MinValue)
            If keys = "" Then Continue For
            Dim column As New Rectangle(columnLeft + CInt(day * dayWidth), iconTop, CInt(dayWidth), top + struct1_0.Build - iconTop)
            Dim perRow As Integer = Math.Max((column.Width - 4) \ 16, 1)
            Dim index As Integer = 0
            For Each key As String In Split(keys, ",")
                Dim imageKey As String
                If key Like "T_*" Then
                    Class5.taskModule.LoadChildren(CInt(Mid(key, 3)))
                    imageKey = If(Class5.taskModule.GetFieldByCol(7) > 0, "TaskAlarm", "TASK")
                ElseIf key Like "M_*" Then
                    imageKey = "MAIL"
                ElseIf key Like "CT_*" Then
                    imageKey = "CONTACT"
                ElseIf key Like "D_*" Then
                    imageKey = "RDiary"
                Else
                    Continue For
                End If
                index += 1
                method_251(g, column, index, imageKey)
                If onScreen Then
                    Dim spot As CalendarSpot
                    spot.Key = key
                    spot.Bounds = New Rectangle(column.X + 2 + ((index - 1) Mod perRow) * 16, column.Y + 2 + ((index - 1) \ perRow) * 16, 16, 16)
                    allDaySpots.Add(spot)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The timed appointments of each day on the hour grid: from their start to their end hour
    ''' (HourOffset), at least one bar high; appointments that overlap share the column side by
    ''' side (RangesOverlap). Each is recorded for the hit test.
    ''' </summary>
    Private Sub DrawTimedItems(ByRef g As Graphics, ByVal firstDay As Date, ByVal dayCount As Integer, ByVal grid As Rectangle, ByVal onScreen As Boolean)
        On Error Resume Next
        If onScreen Then timedSpots.Clear()
        Dim hourCount As Integer = short_5 + 1 - short_4
        Dim hourHeight As Double = grid.Height / hourCount
        Dim dayWidth As Double = grid.Width / dayCount
        Dim day As Integer
        For day = 0 To dayCount - 1
            Dim keys As String = Class5.calendarModule.GetCombinedDayList(firstDay.AddDays(day), Date.MinValue)
            If keys = "" Then Continue For
            Dim ids As New List(Of String)
            Dim spans As New List(Of DateRange)
            For Each key As String In Split(keys, ",")
                ' Continuations (keys with spaces) and the other items are in the all-day area.
                If Not IsNumeric(key) OrElse key <> Trim(key) Then Continue For
                Class5.dbappointment_0.GetBuffer(CInt(key))
                Dim startTime As Date = CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartTime))
                Dim endTime As Date = CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.EndTime))
                If Class5.calendarModule.IsMultiDayAppointment() Then Continue For
                If Class5.common_0.TimeValueEx(startTime) = #12:00:00 AM# And Class5.common_0.TimeValueEx(endTime) = #12:00:00 AM# Then Continue For
                ' A repeated appointment keeps its times on the day it occurs; one that ends at
                ' midnight ends with the day.
                Dim span As DateRange
                span.StartDate = firstDay.AddDays(day).Add(startTime.TimeOfDay)
                If endTime.Date > startTime.Date Or endTime.TimeOfDay < startTime.TimeOfDay Then
                    span.EndDate = firstDay.AddDays(day + 1)
                Else
                    span.EndDate = firstDay.AddDays(day).Add(endTime.TimeOfDay)
                End If
                ids.Add(key)
                spans.Add(span)
            Next

            ' Each appointment takes the first lane where it overlaps none already placed; all
            ' lanes of the day share its width.
            Dim lanes(ids.Count - 1) As Integer
            Dim laneCount As Integer = 0
            Dim a, b As Integer
            For a = 0 To ids.Count - 1
                Dim lane As Integer = 0
                Do
                    Dim free As Boolean = True
                    For b = 0 To a - 1
                        If lanes(b) = lane Then
                            Dim s1 As DateRange = spans(a), s2 As DateRange = spans(b)
                            If RangesOverlap(s1, s2) Or RangesOverlap(s2, s1) Then free = False : Exit For
                        End If
                    Next
                    If free Then Exit Do
                    lane += 1
                Loop
                lanes(a) = lane
                If lane + 1 > laneCount Then laneCount = lane + 1
            Next

            For a = 0 To ids.Count - 1
                Dim startHours As Single = HourOffset(spans(a).StartDate)
                Dim endHours As Single
                If spans(a).EndDate.Date > spans(a).StartDate.Date Then
                    endHours = hourCount
                ElseIf Hour(spans(a).EndDate) < short_4 Then
                    endHours = 0
                Else
                    endHours = Math.Min(HourOffset(spans(a).EndDate), hourCount)
                End If
                Dim boxLeft As Integer = grid.X + CInt(day * dayWidth + lanes(a) * (dayWidth / laneCount)) + 2
                Dim boxTop As Integer = grid.Y + CInt(startHours * hourHeight)
                Dim boxWidth As Integer = CInt(dayWidth / laneCount) - 4
                Dim boxHeight As Integer = Math.Max(CInt((endHours - startHours) * hourHeight), struct1_0.Major)
                If boxTop + boxHeight > grid.Bottom Then boxTop = Math.Max(grid.Bottom - boxHeight, grid.Y)
                Class5.dbappointment_0.GetBuffer(CInt(ids(a)))
                method_256(g, ids(a), boxLeft, boxTop, boxWidth, boxHeight, False, True, True)
                If onScreen Then
                    Dim spot As CalendarSpot
                    spot.Key = ids(a)
                    spot.Bounds = New Rectangle(boxLeft, boxTop, boxWidth, boxHeight)
                    spot.HKCUDay = day
                    timedSpots.Add(spot)
                End If
            Next
        Next
        If onScreen Then
            ReDim MCalBounds(timedSpots.Count)
            For day = 0 To timedSpots.Count - 1
                MCalBounds(day + 1) = timedSpots(day)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marks day as the selected one in the captions of the column calendar (the other version's
    ''' MarkSelectedDay); with onScreen the caption picture is shown again and dpNav follows.
    ''' </summary>
    Private Sub method_249(ByRef g As Graphics, ByVal day As Date, ByVal onScreen As Boolean)
        If g Is Nothing OrElse bitmap_title Is Nothing OrElse columnDays = 0 Then Exit Sub
        ' A day outside the columns drawn needs the whole calendar again.
        If day < columnFirstDay Or day > columnFirstDay.AddDays(columnDays - 1) Then
            method_239(graphics_0, True, day)
            Exit Sub
        End If
        DrawDayCaptions(g, columnFirstDay, columnDays, 0, True, day)
        If onScreen Then
            picTitle.Image = bitmap_title
            picTitle.Refresh()
            SetCalendarSelection(day)
            lblToday.Text = BuildDayTooltip(day)
        End If
    End Sub

    ''' <summary>
    ''' The day and time under a point of the column calendar (the other version's GetTimeAtPoint):
    ''' the column gives the day, the height the time, optionally rounded to a quarter hour.
    ''' </summary>
    Private Sub GetTimeAtPoint(ByVal x As Single, ByVal y As Single, ByRef foundDay As Date, ByRef foundTime As Date, Optional ByVal roundToQuarter As Boolean = False)
        Dim g As Graphics = graphics_0
        If g Is Nothing Then g = picCal.CreateGraphics()
        ' The same sample time as the drawing sizes the hour captions on the left.
        Dim timeWidth As Integer = CInt(g.MeasureString((#12:00:00 PM#).ToShortTimeString, font_0).Width)
        Dim leftMargin As Integer = 9 + timeWidth
        Dim topMargin As Integer = 0
        Dim canvasWidth As Integer = picCal.ClientRectangle.Width - 1 - leftMargin
        Dim canvasHeight As Integer = picCal.ClientRectangle.Height - 1 - topMargin

        ' Keeps y off the bottom edge so the last row still maps inside the shown hours.
        If y > picCal.ClientRectangle.Height - 3 Then
            y = picCal.ClientRectangle.Height - 3
        End If

        Dim minuteValue As Integer
        ' Both short_4 and short_5 are drawn, hence the + 1. For example, 8 to 19 is 12 rows.
        Dim hourCount As Short = CShort(short_5 + 1 - short_4)
        Dim hourValue As Single
        Dim dayCount As Short
        Dim startDate As Date

        If bool_9 Then
            dayCount = 1
            startDate = dateTime_0
        ElseIf Not bool_8 Then
            dayCount = Class5.common_0.DaysInMonth(dateTime_0, 0, 0)
            startDate = Class5.common_0.DateInSameMonth(dateTime_0, 1)
        Else
            dayCount = 7
            ' Weekday is 1 on the first day of the week, so moving back Weekday - 1 days reaches
            ' the start of the week.
            startDate = dateTime_0.AddDays(-Weekday(dateTime_0, CType(Class5.WeekStartDay, FirstDayOfWeek)) + 1)
        End If

        ' Each day column is canvasWidth / dayCount pixels wide, and truncating the offset past
        ' the hour captions gives the day index. A point left of the columns gives startDate.
        If Fix((x + 1 - leftMargin) / (canvasWidth / dayCount)) >= 0 Then
            foundDay = Date.FromOADate(startDate.ToOADate() + Fix((x + 1 - leftMargin) / (canvasWidth / dayCount)))
        Else
            foundDay = startDate
        End If

        If y < 0 Then
            y = 0
        End If

        ' Each hour row is canvasHeight / hourCount pixels high. Example: 480 px over 12 hours is
        ' 40 px an hour, so y = 99 with short_4 8 gives 100 / 40 + 8 = 10.5, which is 10:30.
        hourValue = CSng((y + 1 - topMargin) / (canvasHeight / hourCount) + short_4)
        foundTime = TimeSerial(CInt(Fix(hourValue)), CInt(Fix((hourValue - Fix(hourValue)) * 60)), 0)

        ' Snap to the nearest quarter hour
        If roundToQuarter Then
            minuteValue = Minute(foundTime)
            Select Case minuteValue
                Case 0 To 7
                    foundTime = TimeSerial(Hour(foundTime), 0, 0)
                Case 8 To 22
                    foundTime = TimeSerial(Hour(foundTime), 15, 0)
                Case 23 To 37
                    foundTime = TimeSerial(Hour(foundTime), 30, 0)
                Case 38 To 52
                    foundTime = TimeSerial(Hour(foundTime), 45, 0)
                Case Else
                    ' Minutes 53 to 59 round up to the next hour. In hour 23 they snap back to
                    ' 23:45 instead, so the time stays on the same day.
                    If Hour(foundTime) <> 23 Then
                        foundTime = TimeSerial(Hour(foundTime) + 1, 0, 0)
                    Else
                        foundTime = TimeSerial(Hour(foundTime), 45, 0)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The item of the column calendar under a point, on picBarHeader with isDropBox and on picCal
    ''' otherwise: its record id, with itemType 1 for an appointment, 2 task, 3 mail, 4 contact, 5
    ''' note. 0 when there is none (itemType is then left as it was).
    ''' </summary>
    Private Function HitTestItem(ByVal x As Single, ByVal y As Single, ByRef itemType As Short, ByVal isDropBox As Boolean) As Integer
        Dim spots As List(Of CalendarSpot) = If(isDropBox, allDaySpots, timedSpots)
        Dim i As Integer
        ' The last drawn lies on top.
        For i = spots.Count - 1 To 0 Step -1
            If spots(i).Bounds.Contains(CInt(x), CInt(y)) Then
                Dim key As String = spots(i).Key
                If key Like "T_*" Then
                    itemType = 2
                    Return CInt(Mid(key, 3))
                ElseIf key Like "M_*" Then
                    itemType = 3
                    Return CInt(Mid(key, 3))
                ElseIf key Like "CT_*" Then
                    itemType = 4
                    Return CInt(Mid(key, 4))
                ElseIf key Like "D_*" Then
                    itemType = 5
                    Return CInt(Mid(key, 3))
                Else
                    itemType = 1
                    Return CInt(key)
                End If
            End If
        Next
        Return 0
    End Function

#End Region

#Region "Column calendar mouse"

    ''' <summary>
    ''' A drop on the column calendar (picCal, or the all-day area with isDropBox): the day and time
    ''' of the drop go to dateTime_2, the all-day area keeping the day alone; items dragged from
    ''' lvPlan are scheduled on that day, others open DragMenu there.
    ''' </summary>
    Private Sub method_323(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByVal isDropBox As Boolean)
        ' Drag event coordinates are in screen space.
        Dim pt As New Point(e.X, e.Y)

        If Not isDropBox Then
            pt = picCal.PointToClient(pt)
        Else
            pt = picBarHeader.PointToClient(pt)
        End If

        GetTimeAtPoint(pt.X, pt.Y, clickDate, clickTime, True)

        If Not isDropBox Then
            dateTime_2 = clickDate.AddMinutes(clickTime.TimeOfDay.TotalMinutes)
        Else
            dateTime_2 = clickDate
        End If

        If lvPlan.Focused Then
            method_363(lvPlan, clickDate)
        ElseIf isDropBox Then
            DragMenu.Show(picBarHeader, pt)
        Else
            DragMenu.Show(picCal, pt)
        End If

        ' The gesture flags are cleared so the next press starts fresh.
        bool_15 = False
        bool_14 = False
    End Sub

    ''' <summary>
    ''' A double click on the column calendar: the item under the mouse opens; an empty place (and
    ''' any place of the captions) opens a new appointment at that day and time, the all-day area
    ''' giving no time.
    ''' </summary>
    Private Sub method_324(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim clickDay, clickAt As Date
        Dim itemType As Short

        GetTimeAtPoint(e.X, e.Y, clickDay, clickAt, True)
        If isDropBox Then
            ' Nothing is Date.MinValue: no time.
            clickAt = Nothing
        End If

        Dim itemId As Integer = HitTestItem(e.X, e.Y, itemType, isDropBox)
        If sender Is picTitle Then
            itemId = 0
        End If

        If itemId = 0 Then
            Class5.dbappointment_0.NewWindow(clickDay, "", clickAt, Date.MinValue, "", "", "", False)
        Else
            Select Case itemType
                Case 1
                    Class5.calendarModule.ShowAppointment(itemId, 0, clickDay, False)
                Case 2
                    Class5.taskModule.ShowTask(itemId, False)
                Case 3
                    Class5.dbmail_0.Show(itemId, False, "")
                Case 4
                    Class5.dbcontact_0.Show(itemId, False, "", "")
                Case 5
                    Class5.dbnote_0.Show(itemId, False, "", "")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A press on the column calendar selects the day under the mouse; on an item (not a task) it
    ''' prepares a drag, on an empty place of the hours a time range.
    ''' </summary>
    Private Sub method_327(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim itemType As Short
        Dim itemId As Integer = HitTestItem(e.X, e.Y, itemType, isDropBox)

        GetTimeAtPoint(e.X, e.Y, clickDate, clickTime, True)
        dateTime_0 = clickDate
        SetCalendarSelection(clickDate)
        method_249(graphics_2, dateTime_0, True)

        If itemId <> 0 Then
            If itemType <> 2 Then
                bool_15 = True
            End If
        ElseIf Not isDropBox Then
            selectingRange = True
        End If

        Me.ActiveControl = picCal
    End Sub

    ''' <summary>
    ''' The mouse moving over the column calendar: near the top or bottom edge while a time range is
    ''' dragged the hours scroll (Timer_0); the range is shown on the hour captions; over an item the
    ''' tooltip tells of it; an item pressed (bool_15) starts dragging on the second move.
    ''' </summary>
    Private Sub method_328(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim itemType As Short
        Dim rangeDay, rangeTime As Date
        Dim x As Single = e.X
        Dim y As Single = e.Y

        If selectingRange Then
            ' Both use the same edge distance; when both hold, UP is set last and wins.
            If PanelPreview.Panel2.Height - (y - vsCalendar.Value) < struct1_0.Minor And Not (vsCalendar.Value = vsCalendar.Maximum) Then
                Timer_0.Tag = "DOWN"
                Timer_0.Enabled = True
            End If
            If y - vsCalendar.Value < struct1_0.Minor And vsCalendar.Value > 0 Then
                Timer_0.Tag = "UP"
                Timer_0.Enabled = True
            End If
        End If

        Dim itemId As Integer = HitTestItem(x, y, itemType, isDropBox)

        ' Dragging an item takes two steps: the press sets bool_15, the first move bool_14, and
        ' only a later move starts DoDragDrop.
        If Not bool_15 Then
            If selectingRange Then
                bool_14 = True
                GetTimeAtPoint(x, y, rangeDay, rangeTime, True)
                ' Only a change of the rounded time redraws.
                If lastRangeTime = rangeTime Then
                    Exit Sub
                End If
                lastRangeTime = rangeTime
                method_247(graphics_0, clickTime, rangeTime, True, 0)
                picCal.Image = bitmap_0
            Else
                float_3 = x
                float_2 = y
                If bool_12 Then
                    ' The tooltip is made again only when another item is under the mouse.
                    If lastTooltipId = itemId Then
                        Exit Sub
                    End If
                    lastTooltipId = itemId
                    If isDropBox Then
                        UpdateCalendarTooltip(picBarHeader, itemId, itemType)
                    Else
                        UpdateCalendarTooltip(picCal, itemId, itemType)
                    End If
                End If
            End If
        ElseIf bool_14 Then
            int_3 = itemType
            int_2 = itemId
            If Not isDropBox Then
                picCal.DoDragDrop(int_2, DragDropEffects.Copy Or DragDropEffects.Move)
            Else
                picBarHeader.DoDragDrop(int_2, DragDropEffects.Copy Or DragDropEffects.Move)
            End If
        Else
            bool_14 = True
        End If
    End Sub

    ''' <summary>
    ''' The tooltip of a calendar item: its description, titled with its subject or name; none
    ''' without an item.
    ''' </summary>
    Private Sub UpdateCalendarTooltip(ByVal target As Control, ByVal itemId As Integer, ByVal itemType As Integer)
        Dim title As String

        If itemId <> 0 Then
            Select Case itemType
                Case 1
                    cTT.SetToolTip(target, Class5.calendarModule.GetAppointmentDescription(itemId))
                    cTT.ToolTipTitle = CStr(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.subject))
                Case 2
                    cTT.ToolTipTitle = ResourceStrings.GetString(30115)
                    cTT.SetToolTip(target, Class5.taskModule.GetTaskTooltip(itemId))
                Case 3
                    cTT.SetToolTip(target, Class5.mailModule.GetMailTooltip(itemId))
                    cTT.ToolTipTitle = CStr(Class5.mailModule.GetFieldByCol(DBMail.EMailFields.Subject))
                Case 4
                    cTT.SetToolTip(target, Class5.dbcontact_0.Tips(itemId, True, False, False, False, title))
                    cTT.ToolTipTitle = title
                Case 5
                    cTT.SetToolTip(target, Class5.dbnote_0.Tips(itemId, True))
                    cTT.ToolTipTitle = CStr(Class5.dbnote_0.GetField(DBNote.NoteFields.Subject))
            End Select
        Else
            cTT.SetToolTip(target, "")
        End If
    End Sub

    ''' <summary>
    ''' The mouse released on the column calendar: a time range dragged opens a new appointment for
    ''' it; the right button opens the menu of the item under the mouse (the calendar menu on an
    ''' empty place).
    ''' </summary>
    Private Sub method_329(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim itemType As Short
        Dim rangeDay, rangeEnd As Date
        ' MouseButtons.Left is &H100000 and Right &H200000: 1 for the left button, 2 for the right.
        Dim buttonCode As Short = CShort(e.Button \ &H100000)
        Dim x As Single = e.X
        Dim y As Single = e.Y
        Dim target As Control = If(isDropBox, picBarHeader, picCal)

        bool_15 = False

        If bool_14 And selectingRange Then
            GetTimeAtPoint(x, y, rangeDay, rangeEnd, True)
            ' Equal ends create nothing, but the range shown is still cleared below.
            If rangeEnd <> clickTime Then
                ' A range dragged upwards ends before it starts.
                If clickTime > rangeEnd Then
                    Dim swap As Date = clickTime
                    clickTime = rangeEnd
                    rangeEnd = swap
                End If
                Class5.dbappointment_0.NewWindow(clickDate, "", clickTime, rangeEnd, "", "", "", False)
            End If
            method_247(graphics_0, Date.MinValue, Date.MinValue, True, 0)
            picCal.Image = bitmap_0
        End If

        bool_14 = False
        selectingRange = False

        If buttonCode = 2 Then
            int_9 = HitTestItem(x, y, itemType, isDropBox)
            int_3 = itemType
            int_2 = int_9

            ' Each kind of item keeps its id in its own field for its menu; for tasks and mail
            ' int_9 goes back to 0.
            Select Case itemType
                Case 2
                    int_12 = int_9
                    int_9 = 0
                    TaskItemMenu.Show(target, e.X, e.Y)
                Case 3
                    int_13 = int_9
                    int_9 = 0
                    MailItemMenu.Show(target, e.X, e.Y)
                Case 4
                    int_14 = int_9
                    Class5.dbcontact_0.SetPointer(CStr(int_9))
                    ContactItemMenu.Show(target, e.X, e.Y)
                Case 5
                    int_15 = int_9
                    NoteItemMenu.Show(target, e.X, e.Y)
                Case Else
                    CalendarItemMenu.Show(target, e.X, e.Y)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The mouse moving over picCal: the column calendar has its own (method_328); in the month and
    ''' week views an item pressed (bool_15, method_285) is dragged from the second move on, and
    ''' otherwise the calendar tips tell of the item under the mouse.
    ''' </summary>
    Private Sub picCal_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCal.MouseMove
        If bool_10 Then Exit Sub
        If bool_13 Then
            method_328(sender, e, False)
            Exit Sub
        End If
        If Class5.CurrentView <> 7 Then Exit Sub

        Dim itemType As Short
        If bool_15 Then
            If bool_14 Then
                ' float_3 and float_2 still hold the point pressed, and dateTime_0 its day.
                int_2 = method_288(Date.MinValue, itemType)
                int_3 = itemType
                If int_2 <> 0 Then picCal.DoDragDrop(int_2, DragDropEffects.Copy Or DragDropEffects.Move)
            Else
                bool_14 = True
            End If
            Exit Sub
        End If

        If bool_12 Then
            Dim itemId As Integer
            Dim cellDate As Date = method_290(e.X, e.Y, bool_11)
            float_3 = e.X
            float_2 = e.Y
            If cellDate <> Nothing Then itemId = method_288(cellDate, itemType)
            If lastTooltipId = itemId Then Exit Sub
            lastTooltipId = itemId
            UpdateCalendarTooltip(picCal, itemId, itemType)
        End If
    End Sub

#End Region

End Class
End Namespace

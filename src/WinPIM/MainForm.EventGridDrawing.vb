' Draws the calendar grid for a day, week or month range, either into an on-screen back buffer or
' into the print form's table area. drawEvents works out the first day and day count, sizes the
' canvas, header bitmap and scroll bar, then draws events, shading, hour lines, day columns and
' flags before handing the bitmaps to the picture boxes and updating the title and status text.
' AdjustHeaderSplit reads the all-day height that drawEvents stores in _layout.Build, so it must
' run after that value is set. GetEventSpan, RangesOverlap and HourOffset are date helpers for
' spans and hour positions.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6


Namespace WinPIM
Partial Friend Class MainForm
	Inherits Divelements.SandRibbon.RibbonForm

    Implements IMessageFilter

#Region "Definitions"

    ''' <summary>
    ''' Image handed to DropPictureBox at the end of each on-screen drawEvents pass.
    ''' </summary>
    Private _navBitmap As Bitmap
    ''' <summary>
    ''' Recreated at GridPicture's size on each on-screen draw, after the old bitmap and its
    ''' Graphics are disposed; on screen, drawallevents draws through _secondaryGraphics over this
    ''' bitmap.
    ''' </summary>
    Private _timeBitmap As Bitmap
	''' <summary>
	''' First and last hour of the visible time scale; the grid has _endHour - _startHour + 1 hour
	''' rows, so 8 and 17 give 10 rows, and that count is used as a divisor below.
	''' </summary>
	Private _startHour As Short
	Private _endHour As Short

#End Region

#Region "display"


    ''' <summary>
    ''' gpic is ByRef because the on-screen path disposes it and replaces it with a Graphics over
    ''' the new _backBuffer; showTimes False uses the print form's table instead. On Error Resume
    ''' Next makes any failing step be skipped and drawing carry on.
    ''' </summary>
    Private Sub drawEvents(ByRef gpic As Graphics, showTimes As Boolean, theDate As Date)
        On Error Resume Next

        'aantal dagen
        Dim dgn As Integer

        'startdag
        Dim startdag As Date

        Dim timewidth As Integer

        ' Width of a sample time string reserves the time column on the left; the grid starts 9
        ' pixels to its right.
        timewidth = CInt(gpic.MeasureString(#12:00:00 PM#.ToShortTimeString, DayFont).Width)

        ' Working hours from settings, defaulting to 8 and 17; they set the initial scroll
        ' position and the shading, while _startHour and _endHour set the scale itself.
        Dim dayStartHour As Integer = CInt(AppState.ReadSetting("Calendar", "StartHour", "8"))
        Dim dayEndHour As Integer = CInt(AppState.ReadSetting("Calendar", "EndHour", "17"))

        If DayMode Then
            dgn = 1
            startdag = theDate
        ElseIf IsWeekView Then
            dgn = 7
            ' Weekday gives the position 1 to 7 in the user's week, so subtracting position minus
            ' one lands on the week's first day; a date in position 3 moves back 2 days.
            startdag = theDate.AddDays(-Weekday(theDate, AppState.FirstWeekDay) + 1)
        Else
            dgn = AppState.MhtBuilder.DaysInMonth(theDate, 0S, 0S)
            startdag = AppState.MhtBuilder.DateInSameMonth(theDate, 1S)
        End If
        _anchorDate2 = startdag

        Call UpdateFirstVisibleDate(theDate)

        ' Stored in _layout.Build before AdjustHeaderSplit and the print layout, which both read
        ' it.
        Dim calsize As Integer = getCalendarSize(startdag, startdag.AddDays(dgn - 1))
        _layout.Build = calsize
        Dim ar As Rectangle
        Dim br As Rectangle
        Dim totScale As Integer
        Dim v As Integer

        If showTimes Then
            GridPicture.SetBounds(0, HeaderPanel.Height, ContentSplit.Panel1.Width, _layout.Minor)
            If _secondaryGraphics IsNot Nothing Then _secondaryGraphics.Dispose()
            If _timeBitmap IsNot Nothing Then _timeBitmap.Dispose()
            _timeBitmap = New Bitmap(GridPicture.Width, GridPicture.Height)
            _secondaryGraphics = Graphics.FromImage(_timeBitmap)

            Call AdjustHeaderSplit()


            ' Total pixel height of the time grid: _layout.Major per slot times slots per hour;
            ' with hours 0 to 23, Major 20 and a 30-minute scale that is 20 * 24 * 2 = 960. Any
            ' other setting uses one slot per hour.
            Select Case AppState.ReadSetting("Calendar", "TimeScale", "30")
                Case "15" : totScale = _layout.Major * (_endHour - _startHour + 1) * 4
                Case "30" : totScale = _layout.Major * (_endHour - _startHour + 1) * 2
                Case Else : totScale = _layout.Major * (_endHour - _startHour + 1)
            End Select

            ' When the panel is shorter than the grid, the canvas keeps the full grid height and
            ' scrolls; otherwise it just fills the panel and the scroll bar is hidden with v left
            ' at 0.
            If ContentSplit.Panel2.Height <= totScale Then
                CalendarCanvas.Left = 0
                CalendarCanvas.Size = New Size(MainSplitter.Panel2.Width - AppState.GetSystemMetrics(3), totScale)
                ' A scroll bar still at Maximum 100 and SmallChange 1 is treated as not yet set
                ' up, so the view jumps to the working start hour; otherwise the current position
                ' is kept, capped at Maximum.
                Dim doggy As Boolean = DayScrollBar.Maximum = 100 And DayScrollBar.SmallChange = 1
                If Not doggy Then
                    v = DayScrollBar.Value
                    If v > DayScrollBar.Maximum Then
                        v = DayScrollBar.Maximum
                    End If
                Else
                    ' Pixel position of dayStartHour, pulled back so the view does not run past
                    ' the bottom: canvas 960, 24 rows, start hour 8 gives 320, and with a 700
                    ' pixel panel 320 + 700 > 960, so v = 260.
                    If (dayStartHour * (CalendarCanvas.Height / (_endHour - _startHour + 1))) + ContentSplit.Panel2.Height > CalendarCanvas.Height Then
                        v = CalendarCanvas.Height - ContentSplit.Panel2.Height
                    Else
                        v = CInt(dayStartHour * (CalendarCanvas.Height / (_endHour - _startHour + 1)))
                    End If
                End If
                DayScrollBar.Visible = True
                DayScrollBar.Tag = 1
            Else
                DayScrollBar.Visible = False
                DayScrollBar.Tag = 0
                CalendarCanvas.SetBounds(0, 0, ContentSplit.Panel2.Width, ContentSplit.Panel2.Height)
            End If

            ' Replacing gpic here also replaces the caller's Graphics, since it is passed ByRef.
            If gpic IsNot Nothing Then gpic.Dispose()
            If _backBuffer IsNot Nothing Then _backBuffer.Dispose()
            _backBuffer = New Bitmap(CalendarCanvas.Width, CalendarCanvas.Height)
            gpic = Graphics.FromImage(_backBuffer)
            ' ar is the grid area right of the time column, one pixel short on the right and
            ' bottom so the border lines stay inside the bitmap; br covers the whole canvas
            ' including the time column.
            ar.X = 9 + timewidth
            ar.Y = 0
            ar.Width = CalendarCanvas.Width - 1 - ar.Left
            ar.Height = CalendarCanvas.Height - 1 - ar.Y
            br.X = 0
            br.Y = 0
            br.Height = CalendarCanvas.Height
            br.Width = CalendarCanvas.Width
        Else
            With My.Forms.PrintForm
                ar.Y = .TableTop
                ar.X = .TableLeft + 9 + timewidth
                ar.Height = .TableHeight
                ar.Width = .TableWidth - 9 - timewidth - 1
                br.X = .TableLeft
                br.Y = ar.Y
                br.Height = ar.Height
                br.Width = .TableWidth + .TableLeft
            End With
        End If


        gpic.Clear(SystemColors.Window)

        Dim box As New Rectangle
        box.X = br.X
        box.Y = br.Y
        ' Header strip at the top of br, used for the week title when printing.
        box.Height = HeaderHeight
        box.Width = br.Width


        Dim dpen As Pen = New Pen(_gridPen.Color)
        dpen.DashPattern = New Single() {1, 2}

        Dim bstringFormat = New StringFormat
        bstringFormat.LineAlignment = StringAlignment.Center
        bstringFormat.Alignment = StringAlignment.Center

        If showTimes Then
            Call calendarGridPicture(gpic, startdag, startdag.AddDays(dgn - 1), ar, False, 0)
        Else

            If IsWeekView Then

                ' DayFont is shared, so it is bolded only for this title and restored straight
                ' after.
                DayFont = VB6.FontChangeBold(DayFont, True)

                Dim mm As String
                ' The title is built from SelectedDate rather than theDate: the first and seventh
                ' day of its week plus the week number, counting weeks from January 1.
                mm = CStr(SelectedDate.AddDays(-Weekday(SelectedDate, AppState.FirstWeekDay) + 1)) & " - " & CStr(SelectedDate.AddDays(-Weekday(SelectedDate, AppState.FirstWeekDay) + 7)) & ", " & ResourceStrings.GetFormatted(20837, CStr(DatePart(DateInterval.WeekOfYear, SelectedDate, AppState.FirstWeekDay, FirstWeekOfYear.Jan1)), "", "")

                gpic.DrawString(mm, DayFont, _textBrush, box, bstringFormat)
                DayFont = VB6.FontChangeBold(DayFont, False)
            End If
            ' In print the grid moves down by two Minor rows plus the all-day height, and loses
            ' the same amount of height.
            ar.Y = ar.Y + _layout.Minor * 2 + _layout.Build
            ar.Height = ar.Height - (_layout.Minor * 2) - _layout.Build

            Call calendarGridPicture(gpic, startdag, startdag.AddDays(dgn - 1), ar, False, ar.Y - _layout.Build)

        End If


        If showTimes Then
            Call drawallevents(_secondaryGraphics, theDate, showTimes)
        Else
            Call drawallevents(gpic, theDate, showTimes)
        End If


        ' Number of hour rows; each row is ar.Height / endscalehour pixels tall.
        Dim endscalehour As Short = CShort(_endHour + 1 - _startHour)

        ' shade the hours outside working time and the non-working days
        If showTimes Then
            ' Off-hours are shaded only when the scale spans 0 to 23, where an hour number equals
            ' its row index.
            If _startHour = 0 And _endHour = 23 Then
                If dayStartHour > 0 Then
                    gpic.FillRectangle(_buttonGroupBrush, ar.Left, ar.Top, ar.Width, CInt(dayStartHour * (ar.Height / endscalehour)))
                End If
                If dayEndHour < 24 Then
                    gpic.FillRectangle(_buttonGroupBrush, ar.Left, CInt(dayEndHour * (ar.Height / endscalehour)), ar.Width, ar.Height)
                End If
            End If
            Dim iDay As Short
            For j As Short = 1 To CShort(dgn)
                ' Column j shows startdag + j - 1, but the weekday is taken from the next day and
                ' shifted, which numbers the column's own day Monday 1 to Sunday 7: a Monday
                ' column reads Tuesday, 2 - 1 = 1; a Sunday column reads Monday, 1 - 1 = 0, which
                ' becomes 7.
                iDay = CShort(Weekday(startdag.AddDays(j), FirstDayOfWeek.Monday) - 1)
                If iDay = 0 Then iDay = 7
                If Not AppState.IsInArray(AppState.WorkDays, iDay) Then gpic.FillRectangle(_buttonGroupBrush, ar.Left + CInt((j - 1) * (ar.Width / dgn)), ar.Top, CInt(ar.Width / dgn), ar.Bottom + 1)
            Next j
        End If

        DrawTimeColumn(gpic, Date.MinValue, Date.MinValue, showTimes, calsize + HeaderHeight + 5)

        Dim sect As Short

        ' Dotted sub-lines per hour: 3 for quarters, 1 for half hours, and 0 otherwise so the
        ' inner loop does not run.
        Select Case AppState.ReadSetting("Calendar", "TimeScale", "30")
            Case "15" : sect = 3
            Case "30" : sect = 1
            Case Else
        End Select

        Dim point1 As Point
        Dim point2 As Point

        ' On screen the top and bottom hour lines are skipped, in print all are drawn. Dotted
        ' lines sit at i/(sect+1) within row j-1, so with sect 3 and j = 2 they fall at 1.25, 1.5
        ' and 1.75 rows, and running j up to endscalehour covers the last row.
        For j As Short = 0 To endscalehour

            If (j <> endscalehour And j > 0) Or Not showTimes Then
                point1.X = ar.X
                point1.Y = ar.Y + CInt(j * (ar.Height / endscalehour))
                point2.X = point1.X + ar.Width
                point2.Y = point1.Y
                gpic.DrawLine(_gridPen, point1, point2)
            End If

            If j > 0 Or (j = 0 And showTimes) Then
                For i As Short = 1 To sect
                    point1.X = ar.X + 1
                    point1.Y = ar.Y + CInt(((j - 1) + (i / (sect + 1))) * (ar.Height / endscalehour))
                    point2.X = point1.X + ar.Width - 2
                    point2.Y = point1.Y
                    gpic.DrawLine(dpen, point1, point2)
                Next i
            End If

        Next j

        ' dgn + 1 vertical lines bound dgn columns of ar.Width / dgn pixels each, so a 700 pixel
        ' week gives 100 pixel columns.
        For j As Short = 1 To CShort(dgn + 1)
            point1.X = ar.X + CInt((j - 1) * (ar.Width / dgn))
            point1.Y = ar.Y
            point2.X = point1.X
            point2.Y = point1.Y + ar.Height
            gpic.DrawLine(_gridPen, point1, point2)
        Next j
        drawFlags(gpic, showTimes, startdag, startdag.AddDays(dgn - 1))

        ' The print path stops here; bitmaps, selection and window text are updated only on
        ' screen.
        If Not showTimes Then dpen.Dispose() : Exit Sub

        Call UpdateScrollBar(v)
        CalendarCanvas.Image = _backBuffer
        DropPictureBox.Image = _navBitmap

        Call SetCalendarSelection(theDate)

        ' dgn 1 is the day view and more than 20 the month view, where _anchorDate2 holds the
        ' first of the month.
        If dgn = 1 Then ' day view
            Text = AppState.AppTitle & IIf(AppState.LanguageHelp, "", "(" & ResourceStrings.GetText(21119) & ")") & " - " & VB6.Format(startdag, "long date")
            StatusLabel2.Text = VB6.Format(startdag, "long date")
        Else
            Text = AppState.AppTitle & IIf(AppState.LanguageHelp, "", "(" & ResourceStrings.GetText(21119) & ")") & " - " & VB6.Format(startdag, "long date") & " - " & VB6.Format(startdag.AddDays(dgn - 1), "long date")
            If dgn > 20 Then ' month view
                StatusLabel2.Text = _anchorDate2.ToString("y")
            Else ' week view
                StatusLabel2.Text = VB6.Format(startdag, "long date") & " - " & VB6.Format(startdag.AddDays(dgn - 1), "long date")
            End If
        End If

        dpen.Dispose()

    End Sub

    ''' <summary>
    ''' Three layouts: with no all-day events and not locked, the split sits just under the header;
    ''' if the all-day area plus header reaches half the height, the split is halved and the
    ''' overview scroll bar shown; otherwise the split fits header, grid and all-day area.
    ''' </summary>
    Private Sub AdjustHeaderSplit()
        If Not AllDayEvents And Not IsLocked Then
            ContentSplit.SplitterDistance = HeaderPanel.Height
        ElseIf _layout.Build + HeaderPanel.Height >= ContentSplit.Height / 2 Then
            ContentSplit.SplitterDistance = CInt(ContentSplit.Height / 2)
            With OverviewScrollBar
                .LargeChange = _layout.Minor * 4
                .SmallChange = _layout.Minor
                ' Sized so the reachable range equals the overflow: Build 300, Top 40, Height 20,
                ' Panel1 250, Minor 20 gives Maximum 189, and 189 - 80 + 1 = 110 = 360 - 250.
                .Maximum = _layout.Build + GridPicture.Top + GridPicture.Height - ContentSplit.Panel1.Height + .LargeChange - 1
                .SetBounds(ContentSplit.Width - .Width, GridPicture.Top, .Width, ContentSplit.Panel1.Height - GridPicture.Top)
                .BringToFront()
                .Visible = True
            End With
            DropPictureBox.SendToBack()
        Else
            ContentSplit.SplitterDistance = _layout.Build + HeaderPanel.Height + GridPicture.Height
            OverviewScrollBar.Value = 0
            OverviewScrollBar.Visible = False
        End If
        If ContentSplit.IsSplitterFixed Then
            ContentSplit.SplitterWidth = 1
        Else
            ContentSplit.SplitterWidth = MainSplitter.SplitterWidth
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Walks forward from theDate while each next day's comma-separated name list matches, giving
    ''' the last consecutive day in spanEnd; entries containing "_" are ignored. Forward matches
    ''' must equal eventName when trimmed but differ from the trimmed eventName as written. The
    ''' backward walk runs only when eventName contains a space and matches on trimmed equality
    ''' alone. Both walks stop at the first day without a match or at the range bounds.
    ''' </summary>
    Private Sub GetEventSpan(theDate As Date, rangeStart As Date, rangeEnd As Date, eventName As String, ByRef spanStart As Date, ByRef spanEnd As Date)
        spanEnd = theDate
        Dim d As Date = theDate.AddDays(1)
        Dim found As Boolean
        Dim i As Integer
        Dim last As Integer
        Dim parts() As String
        Dim dayList As String
        Do While d <= rangeEnd
            found = False
            dayList = AppState.AppointmentIndex.GetEventNames(d, Date.MinValue)
            If dayList <> "" Then
                parts = Split(dayList, ",")
                For i = 0 To UBound(parts)
                    If InStr(parts(i), "_") = 0 AndAlso (parts(i).Trim = eventName.Trim And Not parts(i) = eventName.Trim) Then
                        spanEnd = d
                        found = True
                    End If
                Next i
            End If
            If Not found Then Exit Do
            d = d.AddDays(1)
        Loop

        spanStart = theDate
        If InStr(eventName, " ") > 0 Then
            d = theDate.AddDays(-1)
            Do While d >= rangeStart
                found = False
                dayList = AppState.AppointmentIndex.GetEventNames(d, Date.MinValue)
                If dayList <> "" Then
                    parts = Split(dayList, ",")
                    last = UBound(parts)
                    For i = 0 To last
                        If InStr(parts(i), "_") = 0 Then
                            If parts(i).Trim = eventName.Trim Then
                                spanStart = d
                                found = True
                            End If
                        End If
                    Next i
                End If
                If Not found Then Exit Do
                d = d.AddDays(-1)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' True when first starts strictly inside second, ends strictly inside it, or covers it;
    ''' otherwise the default False is returned, so ranges that only touch, such as 9 to 10 and 10
    ''' to 11, do not overlap.
    ''' </summary>
    Private Function RangesOverlap(ByRef first As DateRange, ByRef second As DateRange) As Boolean
        If first.StartDate > second.StartDate And first.StartDate < second.EndDate Then
            RangesOverlap = True
        ElseIf first.EndDate > second.StartDate And first.EndDate < second.EndDate Then
            RangesOverlap = True
        ElseIf first.StartDate <= second.StartDate And first.EndDate >= second.EndDate Then
            RangesOverlap = True
        End If
    End Function

    ''' <summary>
    ''' Fractional hours since _startHour: with _startHour 8, 10:30 gives 2.5; times before
    ''' _startHour give 0, and times after _endHour are not capped.
    ''' </summary>
    Private Function HourOffset(theDate As Date) As Single
        Dim shifted As Date
        If Hour(theDate) >= _startHour Then
            shifted = DateAdd(DateInterval.Hour, -_startHour, theDate)
            HourOffset = Hour(shifted) + Minute(shifted) / 60
        Else
            HourOffset = 0
        End If
    End Function


End Class
End Namespace

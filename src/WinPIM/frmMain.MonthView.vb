Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Month view"

    ''' <summary>
    ''' Draws the calendar of dateTime_0: the agenda (bool_13), the day (bool_9) and the week
    ''' (bool_8) go to their own drawing; otherwise the month grid with the items of each day. Off
    ''' screen it draws one month block of the print layout.
    ''' </summary>
    Public Sub method_238(ByRef g As Graphics, ByRef onScreen As Boolean, _
            ByRef showAppointments As Boolean, Optional ByVal keepAnchor As Boolean = False, Optional ByVal skipLoad As Boolean = False)

        Dim slot As Short

        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim cellRect As RectangleF, centerFormat As StringFormat, disabledBrush As SolidBrush, leftFormat As StringFormat

        Dim col As Short, firstDay As Date
        Dim yearValue As Short, lineStartX As Integer, monthValue As Short, row As Short, cellNumber As Short
        Dim loadStart As Date
        Dim loadCount As Integer
        Dim showLunar As Boolean
        Dim daysInMonth As Short
        Dim lunarText As String
        Dim isHoliday As Boolean
        Dim dayBrush As SolidBrush
        Dim boxOffset, firstWeekday, dayNumber As Short
        Dim weekNumberWidth As Integer
        Dim dayTop, titleHeight As Integer

        ' Off screen, bool_13 alone selects the agenda. On screen, showAppointments must also be
        ' True.
        Dim agendaMode As Boolean = bool_13

        If bool_13 Then
            If onScreen = True Then
                agendaMode = showAppointments
            End If
        End If

        ' The anchor is kept only when keepAnchor is set and it was assigned before. Nothing is
        ' the default Date, meaning never set.
        If Not keepAnchor Or dateTime_1 = Nothing Then
            dateTime_1 = dateTime_0
        End If

        If skipLoad = False Then
            Class5.calendarModule.GetDaysInfo(dateTime_1)
        End If

        ' The day entries are recorded again as the items are drawn.
        Array.Clear(string_4, 0, string_4.Length)

        If onScreen Then
            font_0 = picCal.Font
        End If

        bitmap_0 = New Bitmap(Math.Max(picCal.Width, 1), Math.Max(picCal.Height, 1))
        graphics_0 = Graphics.FromImage(bitmap_0)

        int_10 = CInt(g.MeasureString("A", font_0).Height)
        ' The header strip is at least 20 px, plus 2. E.g. a 15 px font gives Major 20 and Minor
        ' 22; an 18 px font gives Major 22 and Minor 24.
        struct1_0.Major = System.Math.Max(int_10 + 4, 20)
        struct1_0.Minor = struct1_0.Major + 2

        If agendaMode Then
            method_239(g, onScreen, dateTime_0)
            Exit Sub
        ElseIf bool_9 Then
            ' 42 cells are 6 weeks of 7 days from the grid's first day, whatever the month length.
            firstDay = Class5.dbappointment_0.CalendarFirstDay(dateTime_1)
            Class5.mailModule.LoadCalendarTasks(firstDay, 42, False)
            Class5.taskModule.LoadCalendarTasks(firstDay, 42)
            Class5.contactModule.LoadCalendarTasks(firstDay, 42, False)
            Class5.noteModule.LoadCalendarTasks(firstDay, 42)
            method_262(dateTime_0, 0)
            Exit Sub
        End If

        If skipLoad = False Then
            ' bool_8 is kept only while the calendar module is open. With skipLoad it is left as
            ' it was.
            If Class5.CurrentView <> 7 Then
                bool_8 = False
            End If
        End If

        If bool_8 Then
            method_292(g, onScreen, True)
            Exit Sub
        End If

        picCal.SetBounds(0, 0, PanelPreview.Panel2.Width, PanelPreview.Panel2.Height)
        ' Rebuilt after SetBounds so the buffer matches the resized picture.
        bitmap_0 = New Bitmap(Math.Max(picCal.Width, 1), Math.Max(picCal.Height, 1))
        graphics_0 = Graphics.FromImage(bitmap_0)

        font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(font_0, False)

        yearValue = CShort(Year(dateTime_0))
        monthValue = CShort(Month(dateTime_0))

        firstDay = Class5.dbappointment_0.CalendarFirstDay(dateTime_1)
        If firstDay.AddDays(35).Month = dateTime_1.Month Then
            int_8 = 6
        ElseIf (dateTime_1.Month = 2 And firstDay.Month = 2) And firstDay.AddDays(28).Month = 3 Then
            int_8 = 4
        Else
            int_8 = 5
        End If

        If CBool(Class5.smethod_86("Calendar", "ShowWeekNumbers", "1")) Then
            weekNumberWidth = struct1_0.Minor + 10
        End If

        If onScreen Then
            int_4 = 0
            int_5 = weekNumberWidth
            int_7 = picCal.Height
            int_6 = picCal.Width - int_5
            ' E.g. a picture 622 px high, Minor 22, 5 weeks: rows of 120 px.
            float_0 = CSng((int_7 - int_4 - struct1_0.Minor) / int_8)
            float_1 = CSng(int_6 / 7)
        Else
            With My.Forms.frmPrint
                ' Height of one month block: the page height over the rows of blocks.
                float_0 = CSng(((.int_14 / .int_3) - struct1_0.Minor - int_10 - 10) / int_8)
                int_7 = CInt(float_0 * int_8 + struct1_0.Minor)
                float_1 = CSng(((.int_13 / .short_0) - 8 - weekNumberWidth) / 7)
                int_6 = CInt(float_1 * 7)

                ' Blocks fill a page of short_0 by int_3 slots, numbered from 1, so a remainder of
                ' 0 means the last slot.
                slot = CShort(.short_1 Mod (.short_0 * .int_3))
                If slot = 0 Then slot = CShort(.short_0 * .int_3)
                int_4 = .int_4 + ((slot + .short_0 - 1) \ .short_0 - 1) * (int_7 + int_10 + 10)
                slot = CShort(.short_1 Mod .short_0) - 1
                If slot = -1 Then slot = CShort(.short_0 - 1)
                int_5 = .int_6 + slot * (int_6 + 8 + weekNumberWidth) + weekNumberWidth
            End With
        End If

        centerFormat = New StringFormat
        centerFormat.Alignment = System.Drawing.StringAlignment.Center
        centerFormat.LineAlignment = System.Drawing.StringAlignment.Center

        If onScreen Then
            g.Clear(SystemColors.Window)
        Else
            'draw title
            font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(font_0, True)
            font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(font_0, font_0.Size + 2)
            titleHeight = CInt(g.MeasureString("A", font_0).Height)
            cellRect.Y = int_4
            cellRect.Height = titleHeight
            cellRect.X = int_5
            cellRect.Width = int_6
            g.DrawString(dateTime_0.ToString("y"), font_0, solidBrush_0, cellRect, centerFormat)
            ' The grid starts 1 px below the printed title, in the regular font again.
            int_4 = int_4 + titleHeight + 1
            font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(font_0, False)
            font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(font_0, font_0.Size - 2)
        End If

        'draw calendar border
        If onScreen = False Then
            g.DrawRectangle(pen_0, CInt(int_5), CInt(int_4), int_6, CInt(int_7))
        End If

        ' One pixel wider so the strip reaches the right-hand grid line.
        g.FillRectangle(solidBrush_2, int_5, int_4, int_6 + 1, struct1_0.Minor)

        ' Column 0's line is drawn only with week numbers, where it separates them from the grid.
        For col = If(weekNumberWidth <> 0, CShort(0), CShort(1)) To 6
            g.DrawLine(pen_0, CSng(int_5 + col * float_1), CSng(int_4), CSng(int_5 + col * float_1), int_4 + int_7)
        Next

        For col = 0 To 6
            cellRect.X = int_5 + 1 + col * float_1
            cellRect.Y = int_4
            cellRect.Width = float_1 - 2
            cellRect.Height = struct1_0.Minor
            g.DrawString(Class5.DayStr(CShort(col + 1), bool_7, g, font_0, CShort(float_1)), font_0, solidBrush_0, cellRect, centerFormat)
        Next

        If bool_7 = False And (Class5.LanguageCode = "chs" Or Class5.LanguageCode = "cht") Then
            If Class5.short_5 <> 0 Then showLunar = True
        End If

        ' From here on any runtime error is skipped and the next statement runs, so a failed load
        ' or draw still leaves the rest of the grid drawn.
        On Error Resume Next
        ' A value from 1 to 7 giving the month's first day within a week that starts at short_4.
        ' E.g. a month starting on Wednesday with Monday first gives 3.
        firstWeekday = CShort(Weekday(DateSerial(yearValue, monthValue, 1), CType(Class5.WeekStartDay, FirstDayOfWeek)))

        daysInMonth = Class5.common_0.DaysInMonth(dateTime_0, 0, 0)

        If skipLoad = False Then
            ' With adjacent days shown, all 42 cells are loaded; otherwise only the month's own
            ' days.
            If bool_11 = True Then
                loadStart = firstDay
                loadCount = 42
            Else
                loadStart = Class5.common_0.DateInSameMonth(dateTime_1, 1)
                loadCount = daysInMonth
            End If
            Class5.mailModule.LoadCalendarTasks(loadStart, CShort(loadCount), False)
            Class5.taskModule.LoadCalendarTasks(loadStart, CShort(loadCount))
            Class5.contactModule.LoadCalendarTasks(loadStart, CShort(loadCount), False)
            Class5.noteModule.LoadCalendarTasks(loadStart, CShort(loadCount))
        End If

        Dim rightFormat As StringFormat = New StringFormat
        rightFormat.Alignment = System.Drawing.StringAlignment.Far
        rightFormat.LineAlignment = StringAlignment.Center

        leftFormat = New StringFormat
        leftFormat.LineAlignment = StringAlignment.Center

        Dim taskFilter As String
        Class5.calendarModule.BuildFilter(taskFilter)

        disabledBrush = New SolidBrush(RibbonManager_0.Renderer.ColorTable.RibbonDisabledText)

        For row = 0 To int_8 - 1
            For col = 0 To 6
                cellNumber = CShort(row * 7 + col + 1)
                ' E.g. firstWeekday 3: cells 1 and 2 give -1 and 0, and cell 3 is day 1.
                dayNumber = CShort(cellNumber - firstWeekday + 1)

                ' And binds tighter than Or, so cells outside 1..daysInMonth are skipped only when
                ' adjacent days are hidden.
                If dayNumber > 0 And dayNumber <= daysInMonth Or bool_11 = True Then
                Else
                    Continue For
                End If

                If bool_11 = True And Month(firstDay.AddDays(cellNumber - 1)) <> Month(dateTime_1) Then
                    g.FillRectangle(solidBrush_2, CSng((int_5 + col * float_1 + 1)), CSng(int_4 + struct1_0.Minor + row * float_0 + 1), CSng(float_1 - 2), CSng((float_0 - 2)))
                    dayBrush = disabledBrush
                Else
                    dayBrush = solidBrush_0
                End If

                ' Outside the calendar module the days with appointments are bold.
                If Class5.CurrentView <> 7 Then
                    font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(font_0, Class5.calendarModule.GetDayList(firstDay.AddDays(cellNumber - 1), taskFilter) <> "")
                End If

                'draw day of month
                dayTop = int_4 + struct1_0.Minor + 4

                cellRect.X = int_5 + 4 + col * float_1
                cellRect.Y = dayTop + row * float_0
                cellRect.Width = float_1 - 8
                cellRect.Height = int_10 + 2

                g.DrawString(CStr(DateAndTime.Day(firstDay.AddDays(cellNumber - 1))), font_0, dayBrush, cellRect, rightFormat)

                If showLunar Then
                    lunarText = GetLunarLabel(firstDay.AddDays(cellNumber - 1))
                    isHoliday = False

                    If Class5.short_5 = 1 Then
                        ' A lunar label counts as a holiday, drawn green, only when it contains
                        ' none of these five strings.
                        If InStr(lunarText, ResourceStrings.GetString(42000)) = 0 And InStr(lunarText, ResourceStrings.GetString(42001)) = 0 And InStr(lunarText, ResourceStrings.GetString(42003)) = 0 And InStr(lunarText, ResourceStrings.GetString(30346)) = 0 And InStr(lunarText, ResourceStrings.GetString(20318)) = 0 Then
                            isHoliday = True
                        End If
                    End If

                    g.DrawString(lunarText, font_0, IIf(isHoliday, System.Drawing.Brushes.Green, dayBrush), cellRect, leftFormat)
                End If

                'draw red box if today
                If firstDay.AddDays(cellNumber - 1) = Today Then
                    If showAppointments Then
                        ' boxOffset stays 0 without appointments, so the today box then sits on
                        ' the cell border.
                        boxOffset = 1
                    End If
                    g.DrawRectangle(New Pen(System.Drawing.Color.Red), int_5 + col * float_1 + boxOffset, int_4 + row * float_0 + struct1_0.Minor + boxOffset, float_1 - boxOffset, float_0 - boxOffset - 1)
                End If
            Next
        Next

        'draw appointments of each day
        For row = 0 To int_8 - 1
            For col = 0 To 6
                cellNumber = CShort(row * 7 + col + 1)

                ' Appointments are drawn only when lunar dates are not hidden, showAppointments is
                ' set, and the day lies within CalStart..CalEnd inclusive.
                If bool_7 = False Then
                    If showAppointments = True Then
                        If (firstDay.AddDays(cellNumber - 1) >= Class5.dbappointment_0.CalStart And firstDay.AddDays(cellNumber - 1) <= Class5.dbappointment_0.CalEnd) = True Then
                            DefaultMonthDayBack(g, firstDay.AddDays(cellNumber - 1), False)
                        End If
                    End If
                End If
            Next
        Next

        'draw grid row lines
        If bool_7 = False Then
            If weekNumberWidth <> 0 Then
                lineStartX = CInt(int_5 - weekNumberWidth)
            Else
                lineStartX = int_5
            End If

            For col = 0 To int_8 - 1
                g.DrawLine(pen_0, lineStartX, int_4 + struct1_0.Minor + col * float_0, int_5 + int_6, int_4 + struct1_0.Minor + col * float_0)
            Next
        End If

        If weekNumberWidth <> 0 Then
            'draw week number
            g.RotateTransform(-90)

            For row = 0 To int_8 - 1
                ' After the -90 degree rotation X runs up the page, so negating the row's bottom
                ' edge maps the rectangle back onto that row.
                cellRect.X = -(float_0 * (row + 1) + int_4 + struct1_0.Minor)
                cellRect.Y = int_5 - weekNumberWidth
                cellRect.Height = weekNumberWidth
                cellRect.Width = float_0

                ' With FirstWeekOfYear.Jan1, the week containing 1 January is week 1. Each row
                ' shows the week of its first cell.
                g.DrawString(ResourceStrings.FormatString(30247, CStr(DatePart(DateInterval.WeekOfYear, firstDay.AddDays(row * 7), CType(Class5.WeekStartDay, FirstDayOfWeek), FirstWeekOfYear.Jan1)), "", ""), font_0, solidBrush_0, cellRect, centerFormat)
            Next

            ' Undoes the rotation so later drawing on g is not turned.
            g.RotateTransform(90)
        End If

        disabledBrush.Dispose()
        leftFormat.Dispose()
        rightFormat.Dispose()
        centerFormat.Dispose()

        If onScreen Then
            picCal.Image = bitmap_0
            method_262(dateTime_0, 0)
            UpdateTitle()

            lblMonth.Text = dateTime_1.ToString("y")
        End If
    End Sub

    ''' <summary>The month grid is drawn again around dateTime_0.</summary>
    Private Sub method_298()
        method_238(graphics_0, True, True, False, False)
    End Sub

    ''' <summary>
    ''' Moves the selection to a day: the month calendar and the day caption follow it, the day
    ''' mode lists its items, and the month grid shows it framed over the drawn month (bitmap_0).
    ''' </summary>
    Private Sub method_262(ByVal day As Date, ByVal mode As Short)
        dateTime_0 = day
        SetCalendarSelection(day)
        lblToday.Text = BuildDayTooltip(day)
        If bool_9 Then
            RefreshViews()
            Exit Sub
        End If
        If bitmap_0 Is Nothing Or bool_8 Then Exit Sub
        Dim rect As Rectangle
        method_286(day, rect)
        Dim shown As New Bitmap(bitmap_0)
        Using g As Graphics = Graphics.FromImage(shown)
            g.DrawRectangle(New Pen(RibbonManager_0.Renderer.ColorTable.HighlightBorderColor, 2), rect)
        End Using
        picCal.Image = shown
    End Sub

    ''' <summary>
    ''' Adds an item of the day list (an appointment id, or T_, M_, CT_ or D_ and an id) to the
    ''' day list (lvTime), or beside the task list (lvPlan) in the task module.
    ''' </summary>
    Private Sub method_266(ByVal itemKey As String)
        Dim list As ListView = IIf(Class5.CurrentView = 9, lvPlan, lvTime)
        Dim itemId As Integer
        Class5.ParseItemId(itemKey, itemId)
        If itemId = 0 Then Exit Sub
        Dim key, text, imageKey As String
        If itemKey Like "T_*" Then
            key = "Task_" & itemId
            text = Class5.dbtask_0.Query("select Subject from main where ROWID=" & itemId)
            imageKey = "Task"
        ElseIf itemKey Like "M_*" Then
            key = "Mail_" & itemId
            text = Class5.dbmail_0.Query("select Subject from main where ROWID=" & itemId)
            imageKey = "MAIL_IN"
        ElseIf itemKey Like "CT_*" Then
            key = "Contact_" & itemId
            text = Class5.dbcontact_0.Query("select FullName from main where ROWID=" & itemId)
            imageKey = "CONTACT"
        ElseIf itemKey Like "D_*" Then
            key = "Note_" & itemId
            text = Class5.dbnote_0.Query("select Subject from main where ROWID=" & itemId)
            imageKey = "ANote"
        Else
            key = "Time_" & itemId
            Class5.dbappointment_0.GetBuffer(itemId)
            text = Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartTime)), CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.EndTime)), "", False) & " " & Class5.calendarModule.GetAppointmentLabel()
            imageKey = IIf(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.Reminder) >= 0, "ALARM", "CALENDAR")
        End If
        If list.Items.ContainsKey(key) Then Exit Sub
        list.Items.Add(key, Trim(text), imageKey)
    End Sub

    ''' <summary>
    ''' The items of one day in its week cell (GetWeekdayCellBounds), one row each below the day-number band,
    ''' as the hit test (method_288) reads them back from string_4.
    ''' </summary>
    Private Sub method_252(ByRef g As Graphics, ByVal day As Date, ByVal wrapText As Boolean)
        Dim cellRect As Rectangle = GetWeekdayCellBounds(day)
        Dim items As String = Class5.calendarModule.GetCombinedDayList(day, dateTime_1)
        If items = "" Then Exit Sub
        Dim dayCol, weekRow As Short
        method_267(day, dayCol, weekRow)
        Dim cellIndex As Integer = (weekRow - 1) * 7 + dayCol
        If cellIndex < 0 Or cellIndex > UBound(string_4) Then Exit Sub
        Dim keys() As String = Split(items, ",")
        Dim top As Integer
        For i As Integer = 0 To UBound(keys)
            top = cellRect.Top + (i + 1) * struct1_0.Minor
            ' When less than one row is left, a down arrow marks the rest.
            If cellRect.Bottom - top < struct1_0.Major Then
                If Not collection_0.Contains("DOWN") Then collection_0.Add(ImageList1.Images("DOWN"), "DOWN")
                g.DrawImage(collection_0("DOWN"), cellRect.Right - 16 + 1, cellRect.Bottom - 8 + 1)
                Exit For
            End If
            method_256(g, keys(i), cellRect.Left + 1, top, cellRect.Width - 4, struct1_0.Major, wrapText, False, False)
            If string_4(cellIndex) = "" Then string_4(cellIndex) = ","
            string_4(cellIndex) = string_4(cellIndex) & i & vbTab & keys(i) & ","
        Next
    End Sub

#End Region

End Class
End Namespace

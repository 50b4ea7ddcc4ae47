' Paints the calendar's hour-label column, builds day header labels, places an icon within a cell,
' and fills month-view day cells with their items. Time maps to vertical pixels linearly between
' _startHour and _endHour, and the same mapping serves the screen canvas and the PrintForm table.
' Month-view drawing reads appointment records through AppState.Appointments.GetBuffer before
' querying them. Month-view drawing also lazily fills _imageCache and writes single-item cells
' into _dayEntries.
Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Images keyed by name, copied from ImageList1 the first time each key is needed; only "DOWN"
    ''' is used here.
    ''' </summary>
    Dim _imageCache As Collection

    Dim _highlightBrush As SolidBrush
    Dim _backgroundBrush As SolidBrush

    Public WithEvents ImageList1 As ImageList

    ''' <summary>
    ''' Each hour row gets areaHeight / hourCount pixels. For example, with hours 8 to 17 (10 rows)
    ''' and areaHeight 500, each hour is 50 px, so 10:30 lands 2.5 * 50 = 125 px below areaTop.
    ''' </summary>
    Private Sub DrawTimeColumn(ByRef g As Graphics, Optional ByVal fromTime As Date = Nothing, Optional ByVal toTime As Date = Nothing, Optional ByVal onScreen As Boolean = True, Optional ByVal offset As Integer = 0)
        With g
            Dim startText As String = _startHour & ":00"
            Dim startTime As Date = CDate(startText)

            ' The short-time text of this sample time is measured to size the label column, so the
            ' width follows the current culture's time format.
            Dim sampleTime As Date = #10:00:00 PM#
            Dim textSize As SizeF = .MeasureString(sampleTime.ToShortTimeString(), DayFont)
            Dim labelWidth As Integer = textSize.Width
            textSize = g.MeasureString("A", DayFont)
            Dim textHeight As Integer = textSize.Height

            Dim rect As Rectangle
            Dim areaLeft As Integer
            Dim areaHeight As Integer
            Dim areaTop As Integer
            Dim hourCount As Int16
            Dim hourTime As Date
            Dim labelFormat As StringFormat
            Dim lineStart As Point
            Dim lineEnd As Point
            Dim fromY As Integer
            Dim toY As Integer
            Dim fillHeight As Integer
            Dim markerPen As Pen
            ' For printing, the area comes from the PrintForm table bounds, inset by two minor
            ' rows plus the build height; on screen it is the whole canvas.
            If onScreen = False Then
                With My.Forms.PrintForm
                    areaTop = .TableTop + 2 * _layout.Minor + _layout.Build
                    areaHeight = .TableBottom - 2 * _layout.Minor - _layout.Build
                    areaLeft = .TableLeft
                    fillHeight = areaTop + areaHeight
                End With
            Else
                areaTop = 0
                areaHeight = CalendarCanvas.Height - 1 - 0
                areaLeft = 0
                fillHeight = CalendarCanvas.Height
            End If
            ' The end hour is inclusive, so hours 8 to 17 give 10 rows.
            hourCount = _endHour + 1 - _startHour

            markerPen = New Pen(Ribbon.Renderer.ColorTable.HighlightBorderColor)

            labelFormat = New StringFormat
            With labelFormat
                .LineAlignment = StringAlignment.Center
                .Alignment = StringAlignment.Far
            End With

            ' The background fill and the current-time marker appear only on screen, never in
            ' print.
            If onScreen = True Then
                rect.X = areaLeft
                rect.Y = areaTop
                rect.Width = labelWidth + 9
                rect.Height = fillHeight
                g.FillRectangle(_backgroundBrush, rect)
                If IsReminderDue() Then
                    If Hour(Now) >= _startHour And Hour(Now) <= _endHour + 1 Then
                        ' For example, at 10:15 with start 8, 10 rows and height 500, (2 + 0.25) *
                        ' 50 = 112.5 rounds to 112, plus 1 gives 113. That yields a marker line at
                        ' y 113 and a 4-pixel bar filled above it.
                        Dim nowY As Integer = areaTop + CInt((Hour(Now) - _startHour + Minute(Now) / 60) * (areaHeight / hourCount)) + 1
                        .DrawLine(markerPen, areaLeft + 2, nowY, areaLeft + labelWidth + 6, nowY)
                        rect.X = areaLeft + 2
                        rect.Y = nowY - 4
                        rect.Width = labelWidth + 6
                        rect.Height = 4
                        g.FillRectangle(_highlightBrush, rect)
                    End If
                End If
            End If

            ' A Date left as Nothing is the minimum date value, so the band is drawn only when
            ' both bounds were passed in.
            If Not fromTime = Nothing And Not toTime = Nothing Then
                If fromTime > startTime Then
                    ' The OLE Automation date difference is in days, so multiplying by 24 gives
                    ' hours. The result is an hour offset only when both values share the same
                    ' date part. Times at or before the start hour clamp to the top.
                    fromY = CInt(areaTop + (fromTime.ToOADate - startTime.ToOADate) * 24 * (areaHeight / hourCount))
                Else
                    fromY = areaTop
                End If
                ' Keeps the band edge 3 pixels inside the drawing area bottom.
                If fromY > fillHeight - 3 Then fromY = fillHeight - 3

                If toTime > startTime Then
                    toY = CInt(areaTop + (toTime.ToOADate - startTime.ToOADate) * 24 * (areaHeight / hourCount))
                Else
                    toY = areaTop
                End If
                If toY > fillHeight - 3 Then toY = fillHeight - 3

                rect.X = areaLeft + 1
                ' Min and Abs let a reversed range (toTime before fromTime) still fill the same
                ' band.
                rect.Y = Math.Min(fromY, toY)
                rect.Width = labelWidth + 6
                rect.Height = Math.Abs(toY - fromY)
                ' Comparing with Nothing here means comparing with zero, so an empty band is
                ' skipped.
                If rect.Height <> Nothing Then
                    g.FillRectangle(_highlightBrush, rect)
                End If
            End If

            For i As Int16 = 0 To hourCount - 1
                ' On screen the line at the top edge is not drawn; in print every hour, including
                ' the first, gets a ruling line.
                If i > 0 Or onScreen = False Then
                    lineStart.X = areaLeft + 2
                    lineStart.Y = areaTop + CInt(i * (areaHeight / hourCount))
                    lineEnd.X = lineStart.X + labelWidth + 7
                    lineEnd.Y = lineStart.Y
                    .DrawLine(_gridPen, lineStart, lineEnd)
                End If

                rect.X = areaLeft + 4
                rect.Y = CInt(areaTop + i * (areaHeight / hourCount))
                rect.Width = labelWidth + 4
                ' The label box spans 5 + HeaderHeight px from the hour line, and labelFormat
                ' centres the text vertically within that box.
                rect.Height = 5 + HeaderHeight

                hourTime = TimeSerial(_startHour + i, 0, 0)
                .DrawString(hourTime.ToShortTimeString, DayFont, _textBrush, rect, labelFormat)
            Next
            ' Only the pen and format created in this call are disposed; the brushes and _gridPen
            ' are fields reused across calls.
            markerPen.Dispose()
            labelFormat.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' ViewMode 9 always gets the full weekday name plus month and day. Week and day views get the
    ''' same form, shortened to fit labelWidth. Every other view gets only the day number.
    ''' </summary>
    Private Function FormatDayLabel(ByRef g As Graphics, ByVal labelDate As Date, ByVal labelWidth As Integer) As String
        ' Month-day text comes from resource format 21227, filled with the abbreviated month name
        ' and the day number.
        Dim monthDay As String = ResourceStrings.FormatText(21227, Format(labelDate, "MMM"), CStr(Day(labelDate)), "")
        Dim dayLabel As String
        Dim nameWidth As Integer
        If AppState.ViewMode <> 9 Then
            If IsWeekView = True Or DayMode = True Then
                dayLabel = WeekdayName(Weekday(labelDate, AppState.WeekStart), False, AppState.WeekStart) & ", " & monthDay
                If labelWidth < g.MeasureString(dayLabel, DayFont).Width Then
                    ' The width left for the weekday name is what remains after ", " and the
                    ' month-day. It never drops below the width of the first letter of weekday 1,
                    ' so at least one letter fits.
                    nameWidth = Math.Max(labelWidth - g.MeasureString(", " & monthDay, DayFont).Width,
                                         g.MeasureString(Strings.Left(WeekdayName(1, False), 1), DayFont).Width)
                    dayLabel = AppState.GetWeekdayName(Weekday(labelDate, AppState.WeekStart), True, g, DayFont, nameWidth) _
                        & ", " & monthDay
                End If
            Else
                dayLabel = Day(labelDate)
            End If
        Else
            dayLabel = WeekdayName(Weekday(labelDate, AppState.WeekStart), False, AppState.WeekStart) & ", " & monthDay
        End If
        Return dayLabel
    End Function

    ''' <summary>
    ''' Cells are tiled with 16-px slots numbered row by row from 1. For example, in a 40x40 cell
    ''' (2x2 slots), iconIndex 3 is row 2, column 1, drawn at X+2, Y+18. Indexes outside 1 to
    ''' rows*columns, including 0, draw nothing.
    ''' </summary>
    Private Sub DrawCell(ByRef g As Graphics, ByRef cellRect As Rectangle, ByVal iconIndex As Integer, ByVal iconKey As String)
        Dim iconSize As Int16 = 16
        Dim rowCount As Int16 = cellRect.Height \ 16
        ' A cell smaller than one slot still gets one row, and likewise one column below, so slot
        ' 1 always exists.
        If rowCount < 1 Then rowCount = 1
        Dim columnCount As Int16 = cellRect.Width \ iconSize
        If columnCount < 1 Then columnCount = 1
        Dim foundRow As Int16
        Dim foundColumn As Int16
        For i As Int16 = 1 To rowCount
            For j As Int16 = 1 To columnCount
                If iconIndex = (i - 1) * columnCount + j Then
                    foundColumn = j
                    foundRow = i
                    GoTo Found
                End If
            Next
        Next
        Exit Sub
Found:
        ' The icon is clipped to the cell minus a 2-px margin, so a partly visible last slot shows
        ' a cropped icon.
        Dim iconWidth As Integer = Math.Min(iconSize, cellRect.Width - 2 - (foundColumn - 1) * iconSize)
        Dim iconHeight As Integer = Math.Min(iconSize, cellRect.Height - 2 - (foundRow - 1) * iconSize)
        DrawCellIcon(g, cellRect.X + 2 + (foundColumn - 1) * iconSize, cellRect.Y + 2 + (foundRow - 1) * iconSize,
                     iconWidth, iconHeight, iconKey)
    End Sub

#Region " Month View"

    ''' <summary>
    ''' The day's item list is comma-separated. Keys starting T_, M_, CT_ or D_ are non-appointment
    ''' kinds; anything else is read as a numeric appointment id.
    ''' </summary>
    Private Sub DrawDayAppointments(ByRef g As Graphics, ByRef cellDate As Date, ByRef isSelected As Boolean)
        Dim cellBounds As Rectangle
        Dim nextBounds As Rectangle
        Dim dayColumn As Int16
        Dim weekRow As Int16
        GetDayCellBounds(cellDate, cellBounds)
        If isSelected Then
            g.FillRectangle(Brushes.Blue, cellBounds)
        End If

        Dim itemList As String = AppState.AppointmentIndex.GetDayItems(cellDate, _anchorDate2)

        If itemList = "" Then Exit Sub

        Dim items As Object = Split(itemList, ",")
        Dim itemKind As Int16
        Dim itemTop As Integer
        ' Several items are stacked as boxes _layout.Major high, offset by their slot times
        ' _layout.Minor. A single item fills the whole cell and is recorded in _dayEntries.
        If UBound(items) <> 0 Then
            For i As Int16 = 0 To UBound(items)
                If items(i) Like "T_*" Then
                    itemKind = 2
                ElseIf items(i) Like "M_*" Then
                    itemKind = 3
                ElseIf items(i) Like "CT_*" Then
                    itemKind = 4
                ElseIf items(i) Like "D_*" Then
                    itemKind = 5
                Else
                    itemKind = 1
                End If

                If itemKind <> 1 Then
                    itemTop = cellBounds.Top + GetItemSlot(cellDate, items(i)) * _layout.Minor
                    ' When the next box would not fit, a DOWN arrow goes in the cell's
                    ' bottom-right corner, and the remaining items of the day are not drawn.
                    If cellBounds.Bottom - itemTop < _layout.Major Then
                        If Not _imageCache.Contains("DOWN") Then _imageCache.Add(ImageList1.Images("DOWN"), "DOWN")
                        g.DrawImage(_imageCache("DOWN"), cellBounds.Right - 16 + 1, cellBounds.Bottom - 8 + 1)
                        Exit Sub
                    End If

                    Call DrawItemBox(g, items(i), cellBounds.Left, itemTop, _columnWidth - 4,
                        _layout.Major, False, False, False)
                Else
                    ' Loads the appointment by id into the buffer that the GetBufferField calls
                    ' below read.
                    AppState.Appointments.GetBuffer(CInt(items(i)))
                    If CanShowAppointment(cellDate, items(i)) Then
                        itemTop = cellBounds.Top + GetItemSlot(cellDate, items(i)) * _layout.Minor
                        If cellBounds.Bottom - itemTop < _layout.Major Then
                            If Not _imageCache.Contains("DOWN") Then _imageCache.Add(ImageList1.Images("DOWN"), "DOWN")
                            g.DrawImage(_imageCache("DOWN"), cellBounds.Right - 16 + 1, cellBounds.Bottom - 8 + 1)
                            If IsSelectableItem(items(i)) Then
                                ' The day span between start and end dates puts an arrow on each
                                ' following day's cell as well. For example, an item running
                                ' Monday to Wednesday gives 2, marking the next two cells.
                                Dim spanDays As Integer = CInt(DateDiff(DateInterval.Day,
                                    CDate(AppState.Appointments.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.StartDate)).Date,
                                    CDate(AppState.Appointments.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.EndDate)).Date))
                                For j As Integer = 1 To spanDays
                                    GetDayCellBounds(cellDate.AddDays(j), nextBounds)
                                    g.DrawImage(_imageCache("DOWN"), nextBounds.Right - 16 + 1, nextBounds.Bottom - 8 + 1)
                                Next
                            End If
                            Exit Sub
                        End If
                        If IsSelectableItem(items(i)) = False Then
                            Call DrawItemBox(g, items(i), cellBounds.Left + 1, itemTop, _columnWidth - 4,
                                _layout.Major, False, IsItemFlagged(items(i)), IsItemRecurring(items(i)))
                        Else
                            ' Selectable appointments are painted through DrawDayCells instead of
                            ' a single box.
                            DrawDayCells(g, items(i), cellDate)
                        End If
                    End If
                End If
            Next
        Else
            If items(0) Like "T_*" Then
                itemKind = 2
            ElseIf items(0) Like "M_*" Then
                itemKind = 3
            ElseIf items(0) Like "CT_*" Then
                itemKind = 4
            ElseIf items(0) Like "D_*" Then
                itemKind = 5
            Else
                itemKind = 1
            End If

            ComputeWeekAndDay(cellDate, dayColumn, weekRow)
            ' Cells are numbered row by row, seven per week; week row 2, day column 3 gives entry
            ' 10.
            Dim entryIndex As Int16 = (weekRow - 1) * 7 + dayColumn

            If itemKind <> 1 Then
                Call DrawItemBox(g, items(0), cellBounds.Left, cellBounds.Top, _columnWidth - 4,
                    cellBounds.Bottom - cellBounds.Top, True, False, False)
                ' The recorded entry has the form ",0", a tab, the item key, then a trailing
                ' comma.
                _dayEntries(entryIndex) = ",0" & vbTab & items(0) & ","
            Else
                AppState.Appointments.GetBuffer(CInt(items(0)))
                If CanShowAppointment(cellDate, items(0)) Then
                    If IsSelectableItem(items(0)) = False Then
                        Call DrawItemBox(g, items(0), cellBounds.Left, cellBounds.Top, _columnWidth - 4,
                            cellBounds.Bottom - cellBounds.Top, True, IsItemFlagged(items(0)), IsItemRecurring(items(0)))
                        _dayEntries(entryIndex) = ",0" & vbTab & items(0) & ","
                    Else
                        DrawDayCells(g, items(0), cellDate)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace

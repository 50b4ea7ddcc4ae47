' Draws the hour-label strip and the day header of the calendar grid, either onto picCal or, when
' toScreen is False, into the page area taken from My.Forms.frmPrint. Both painters measure short
' time strings in font_0 to size the label column and share pen_0 and the brushes below. The
' visible hours run from short_4 to short_5, and each hour gets an equal share of the area height.
' Other helpers find how many consecutive days an item spans, test two date ranges for overlap,
' convert a time to hours after the first shown hour, and place one small 16-pixel cell inside an
' item rectangle.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math

Imports Divelements.SandRibbon

Namespace WinPIM
Partial Friend Class frmMain
    Inherits RibbonForm
    Implements IMessageFilter

    Private int_1 As Integer
    Private dateTime_2 As Date
    Private int_4 As Integer
    Private int_6 As Integer
    Private int_10 As Integer
    ''' <summary>
    ''' Draws both the hour separator lines in the label strip and the vertical day dividers in the
    ''' header.
    ''' </summary>
    Private pen_0 As Pen
    Private solidBrush_0 As SolidBrush
    ''' <summary>
    ''' Fills the current-time marker band and the selected time range in the hour strip.
    ''' </summary>
    Private solidBrush_1 As SolidBrush
    ''' <summary>
    ''' Background for the hour strip and for the header corner to the left of the day columns.
    ''' </summary>
    Private solidBrush_3 As SolidBrush

    Friend WithEvents RibbonManager_0 As RibbonManager

    Public font_0 As Font

    Private short_5 As Short      'display end hour (ie first full hour)
    ' - if a full hour is after end hour then one more line displayed
    Private int_13 As Integer

    ''' <summary>
    ''' Only Minor and Build are read here, as vertical offsets of the printed strip and header
    ''' below frmPrint's top edge.
    ''' </summary>
    Private struct1_0 As LayoutMetrics

    Private f As Date

    ''' <summary>
    ''' Walks day lists from Class5.calendarModule to find the consecutive days on which itemKey
    ''' appears, returning them through firstDay and lastDay; both default to startDay when no
    ''' neighbour matches.
    ''' </summary>
    Private Sub method_244(ByVal startDay As Date, ByVal rangeStart As Date, ByVal rangeEnd As Date, ByVal itemKey As String, ByRef firstDay As Date, ByRef lastDay As Date)
        'Find a multi-day appointment's start and end days
        'firstDay = that appt's current start date (startDay is actual start day which may be different)

        Dim found As Boolean
        lastDay = startDay
        Dim curDay As Date = startDay.AddDays(1)
        ' Forward scan: lastDay advances one day at a time while each next day up to rangeEnd
        ' still lists the item.
        Do Until curDay > rangeEnd
            found = False
            Dim items As String = Class5.calendarModule.GetCombinedDayList(curDay, Date.MinValue)
            If items <> "" Then
                Dim parts As String() = Split(items, ",")
                Dim i As Integer
                For i = 0 To UBound(parts)
                    ' Entries containing an underscore are never treated as a match.
                    If InStr(parts(i), "_") Then Continue For
                    ' A following day counts only if its entry equals the key after trimming but
                    ' not before, so the entry must carry extra spaces around the key text.
                    If parts(i).Trim = itemKey.Trim And parts(i) <> itemKey.Trim Then
                        lastDay = curDay
                        found = True
                    End If
                Next
            End If
            ' The first day without a match ends the span, so a gap is never bridged.
            If Not found Then Exit Do
            curDay = curDay.AddDays(1)
        Loop

        'If this is a repeating item then look backwards to find other end points
        firstDay = startDay
        ' The backward scan runs only when itemKey contains a space, and there any entry equal to
        ' the key after trimming counts, padded or not, down to rangeStart.
        If InStr(itemKey, Chr(32)) > 0 Then
            curDay = startDay.AddDays(-1)
            Do Until curDay < rangeStart
                found = False
                Dim items As String = Class5.calendarModule.GetCombinedDayList(curDay, Date.MinValue)
                If items <> "" Then
                    Dim parts As String() = Split(items, ",")
                    Dim i2 As Integer
                    For i2 = 0 To UBound(parts)
                        If InStr(parts(i2), "_") = 0 Then
                            If parts(i2).Trim <> itemKey.Trim Then Continue For
                            firstDay = curDay
                            found = True
                        End If
                    Next
                End If
                If Not found Then Exit Do
                curDay = curDay.AddDays(-1)
            Loop
        End If
    End Sub

    'Intersection of two spans
    Private Function RangesOverlap(ByRef span1 As DateRange, ByRef span2 As DateRange) As Boolean
        ' The result stays False unless a branch matches, and endpoints that only touch do not
        ' count: 9:00-10:00 against 10:00-11:00 fails all three tests, while identical ranges pass
        ' the third.
        If span1.StartDate > span2.StartDate And span1.StartDate < span2.EndDate Then
            RangesOverlap = True
        ElseIf span1.EndDate > span2.StartDate And span1.EndDate < span2.EndDate Then
            RangesOverlap = True
        ElseIf span1.StartDate <= span2.StartDate And span1.EndDate >= span2.EndDate Then
            RangesOverlap = True
        End If
    End Function

    ''' <summary>
    ''' Returns fractional hours after the first shown hour short_4, for example with short_4 = 8 a
    ''' time of 10:30 gives 2.5; any time before short_4 gives 0.
    ''' </summary>
    Private Function HourOffset(ByVal moment As DateTime) As Single
        If Hour(moment) >= short_4 Then
            Dim shifted As DateTime = DateAdd(DateInterval.Hour, -short_4, moment)
            HourOffset = Hour(shifted) + Minute(shifted) / 60
        Else
            HourOffset = 0
        End If
    End Function

    'Draw the days hours on the left side label strip
    Private Sub method_247(ByRef g As Graphics, Optional ByVal selStart As Date = #12:00:00 AM#, Optional ByVal selEnd As Date = #12:00:00 AM#, Optional ByVal toScreen As Boolean = True, Optional ByVal offset As Integer = 0)
        ' Time-only value of the first shown hour, used as the zero point when converting the
        ' selection times to pixels.
        Dim firstHour As Date = CStr(short_4) & ":00"

        ' The width of a late-evening time string sizes the whole label column.
        Dim labelWidth As Integer = CInt(g.MeasureString((#10:00:00 PM#).ToShortTimeString, font_0).Width)
        Dim labelHeight As Integer = CInt(g.MeasureString("A", font_0).Height)
        Dim leftX As Integer
        Dim topY As Integer
        Dim areaHeight As Integer
        Dim bottomY As Integer
        Dim rect As Rectangle
        If Not toScreen Then
            With My.Forms.frmPrint
                topY = .int_4 + 2 * struct1_0.Minor + struct1_0.Build
                areaHeight = .int_14 - 2 * struct1_0.Minor - struct1_0.Build
                leftX = .int_6
                bottomY = topY + areaHeight
            End With
        Else
            topY = 0
            areaHeight = picCal.Height - 1
            leftX = 0
            bottomY = picCal.Height
        End If
        ' Rows include the end hour itself, so short_4 = 8 and short_5 = 17 give 10 rows.
        Dim hourCount As Short = CShort(short_5 + 1 - short_4)
        Dim nowPen As Pen = New Pen(RibbonManager_0.Renderer.ColorTable.HighlightBorderColor)
        Dim labelFormat As StringFormat
        labelFormat = New StringFormat
        labelFormat.LineAlignment = StringAlignment.Center
        labelFormat.Alignment = StringAlignment.Far
        If toScreen Then
            rect.X = leftX
            rect.Y = topY
            rect.Width = labelWidth + 9
            rect.Height = bottomY
            g.FillRectangle(solidBrush_3, rect)
            Dim nowY As Integer
            If method_376() Then
                If Hour(Now) >= short_4 And Hour(Now) <= short_5 + 1 Then
                    ' With areaHeight 500 and 10 rows each hour is 50 pixels, so 10:30 with
                    ' short_4 = 8 lands at topY + 125 + 1.
                    nowY = topY + CInt((Hour(Now) - short_4 + Minute(Now) / 60) * (areaHeight / hourCount)) + 1
                    g.DrawLine(nowPen, leftX + 2, nowY, leftX + labelWidth + 6, nowY)
                    rect.X = leftX + 2
                    rect.Y = nowY - 4
                    rect.Width = labelWidth + 6
                    rect.Height = 4
                    g.FillRectangle(solidBrush_1, rect)
                End If
            End If
        End If

        Dim point_1 As Point
        Dim point_2 As Point
        ' Midnight is the default for both optional times and means no selection, so a selection
        ' must have both ends away from midnight.
        If selStart <> #12:00:00 AM# And selEnd <> #12:00:00 AM# Then
            Dim endY As Integer
            Dim startY As Integer
            If selStart > firstHour Then
                ' The OADate difference is in days, and multiplying by 24 turns it into hours
                ' after firstHour before scaling by pixels per hour.
                startY = CInt(topY + ((selStart.ToOADate - firstHour.ToOADate) * 24 * (areaHeight / hourCount)))
            Else
                startY = topY
            End If
            ' Both ends are clamped to just above picCal's bottom, and times before the first hour
            ' snap to topY.
            If startY > picCal.Height - 3 Then startY = picCal.Height - 3
            If selEnd > firstHour Then
                endY = CInt(topY + ((selEnd.ToOADate - firstHour.ToOADate) * 24 * (areaHeight / hourCount)))
            Else
                endY = topY
            End If
            If endY > picCal.Height - 3 Then endY = picCal.Height - 3

            rect.X = leftX + 1
            rect.Y = Min(startY, endY)
            rect.Width = labelWidth + 6
            ' The ends may come in either order; Min and Abs give a positive band, and an empty
            ' band is not drawn.
            rect.Height = Abs(endY - startY)
            If rect.Height <> 0 Then
                g.FillRectangle(solidBrush_1, rect)
            End If
        End If

        Dim hourIndex As Short
        For hourIndex = 0 To hourCount - 1
            ' On screen the top line at hourIndex 0 is left out; in print every row gets its top
            ' line.
            If hourIndex > 0 Or Not toScreen Then
                point_1.X = leftX + 2
                point_1.Y = topY + CInt(hourIndex * (areaHeight / hourCount))
                point_2.X = point_1.X + labelWidth + 7
                point_2.Y = point_1.Y
                g.DrawLine(pen_0, point_1, point_2)
            End If

            'Draw time at left
            rect.X = leftX + 4
            rect.Y = CInt(topY + hourIndex * (areaHeight / hourCount))
            rect.Width = labelWidth + 4
            rect.Height = 5 + int_10
            ' Each label is right-aligned and vertically centred in a box 5 + int_10 pixels tall
            ' starting at its hour line.
            g.DrawString(TimeSerial(short_4 + hourIndex, 0, 0).ToShortTimeString, font_0, solidBrush_0, rect, labelFormat)
        Next hourIndex
        nowPen.Dispose()
        labelFormat.Dispose()
    End Sub

    'Draw the header background and vertical day divisors
    Private Sub method_248(ByRef g As Graphics, ByVal startDay As Date, ByVal headerHeight As Integer, Optional ByRef toScreen As Boolean = True)
        Dim point_2 As Point
        Dim point_1 As Point
        Dim rect As Rectangle
        ' Any statement that fails below is skipped and drawing continues.
        On Error Resume Next

        Dim iTM As Integer = CInt(g.MeasureString((#12:00:00 PM#).ToShortTimeString, CType(font_0, Font)).Width)
        Dim leftX As Integer
        Dim areaWidth As Integer
        Dim top As Integer
        Dim fullWidth As Integer
        If Not toScreen Then
            With My.Forms.frmPrint
                leftX = .int_6 + 9 + iTM
                areaWidth = .int_13 - 9 - iTM - 1
                top = .int_4 + struct1_0.Minor
                fullWidth = .int_6 + .int_13
            End With
        Else
            leftX = 9 + iTM
            areaWidth = picCal.Width - 1 - leftX
            top = 0
            fullWidth = CInt(VB6.PixelsToTwipsX(picCal.Width))
        End If

        Dim columns As Short
        ' bool_9 gives one column, bool_8 gives seven, and otherwise there is one column per day
        ' of startDay's month.
        If Not bool_9 Then
            If Not bool_8 Then
                columns = Class5.common_0.DaysInMonth(startDay, 0, 0)
                Class5.common_0.DateInSameMonth(startDay, 1)
            Else
                columns = 7
                startDay.AddDays(-Weekday(startDay, CType(Class5.WeekStartDay, FirstDayOfWeek)) + 1)
            End If
        Else
            columns = 1
        End If

        If toScreen Then

            rect.X = 0
            rect.Y = 0
            rect.Width = leftX
            rect.Height = headerHeight
            'Draw the hours' background to the left of the day header
            g.FillRectangle(solidBrush_3, rect)

            rect.X = leftX
            rect.Y = top
            rect.Width = fullWidth
            rect.Height = headerHeight
            ' The header colour comes from the ribbon renderer, and the Using block disposes the
            ' temporary brush.
            Using headerBrush As New SolidBrush(RibbonManager_0.Renderer.ColorTable.ButtonGroupBackground)
                g.FillRectangle(headerBrush, rect)
            End Using

        End If

        Dim col As Short
        For col = 0 To columns
            ' Dividers sit at equal steps, for example areaWidth 700 with 7 columns puts them at
            ' leftX, leftX + 100 up to leftX + 600; on screen the right edge line is left out,
            ' while print draws columns + 1 lines.
            If col < columns Or Not toScreen Then
                point_1.X = leftX + CInt(col * (areaWidth / columns))
                point_1.Y = top
                point_2.X = point_1.X
                point_2.Y = point_1.Y + headerHeight
                g.DrawLine(pen_0, point_1, point_2)
            End If
        Next

    End Sub

    'Build the day header text for this date
    Private Function method_250(ByRef g As Graphics, ByVal theDate As Date, ByVal maxWidth As Integer) As String
        Dim dateText As String
        ' Day number and abbreviated month, for example "5 Mar".
        dateText = DateAndTime.Day(theDate) & " " & Format(theDate, "MMM")

        Dim headerText As String
        Dim dayWidth As Integer
        ' View 9 always uses the full weekday name; month layout shows only the day number; day
        ' and week layouts may shorten the name.
        If Class5.CurrentView = 9 Then
            headerText = WeekdayName(Weekday(theDate, CType(Class5.WeekStartDay, FirstDayOfWeek)), False, CType(Class5.WeekStartDay, FirstDayOfWeek)) & ", " & dateText
        ElseIf Not (bool_8 Or bool_9) Then
            headerText = DateAndTime.Day(theDate)
        Else
            headerText = WeekdayName(Weekday(theDate, CType(Class5.WeekStartDay, FirstDayOfWeek)), False, CType(Class5.WeekStartDay, FirstDayOfWeek)) & ", " & dateText
            'Shorten the date length if necessary
            If maxWidth < g.MeasureString(headerText, CType(font_0, Font)).Width Then
                ' The weekday part gets whatever width remains after ", " plus the date, but never
                ' less than the width of one letter, and Class5.DayStr fits the name into that
                ' width.
                dayWidth = CInt(Max(maxWidth - g.MeasureString(", " & dateText, CType(font_0, Font)).Width, g.MeasureString(Strings.Left(WeekdayName(1, False, FirstDayOfWeek.System), 1), CType(font_0, Font)).Width))
                headerText = Class5.DayStr(CShort(Weekday(theDate, CType(Class5.WeekStartDay, FirstDayOfWeek))), True, g, font_0, CShort(dayWidth)) & ", " & dateText
            End If
        End If
        Return headerText
    End Function

    Private Sub method_251(ByRef g As Graphics, ByRef bounds As Rectangle, ByVal itemIndex As Integer, ByVal itemText As String)
        Dim cellSize As Short = 16S
        ' Whole 16-pixel cells that fit each way, at least one row and one column even in a tiny
        ' rectangle.
        Dim rows As Short = CShort(bounds.Height \ 16)
        If rows < 1 Then rows = 1
        Dim cols As Short = CShort(bounds.Width \ cellSize)
        If cols < 1 Then cols = 1

        Dim row As Short
        Dim col As Short
        ' Finds the 1-based itemIndex filled row by row; when no cell matches, both loops run out
        ' and row ends at rows + 1, so nothing is drawn for an index of zero or less or one past
        ' the last cell.
        For row = 1 To rows
            For col = 1 To cols
                If itemIndex = (row - 1) * cols + col Then Exit For
            Next col
            If col <= cols Then Exit For
        Next row
        If row <= rows Then
            ' With a 50 by 40 rectangle there are 3 columns and 2 rows, so itemIndex 5 is row 2
            ' column 2 at offset 18, 18 and size 16 by 16; cells near the right or bottom edge
            ' shrink to the space left inside a 2-pixel margin.
            Dim cellWidth As Integer = Min(CInt(cellSize), bounds.Width - 2 - ((col - 1) * cellSize))
            Dim cellHeight As Integer = Min(CInt(cellSize), bounds.Height - 2 - ((row - 1) * cellSize))
            method_257(g, bounds.X + 2 + ((col - 1) * cellSize), bounds.Y + 2 + ((row - 1) * cellSize), cellWidth, cellHeight, itemText)
        End If
    End Sub
End Class
End Namespace

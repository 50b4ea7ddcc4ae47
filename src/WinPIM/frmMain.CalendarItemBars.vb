' Draws calendar item bars in the main form: appointments, tasks, mail, contacts and notes, each
' shown as a gradient box with text and icons. method_259 spreads a multi-day appointment across
' the week rows of the month grid and calls method_256 once per row to paint each segment.
' method_256 loads its record into the shared Class5 module buffers, and all later field, color
' and icon lookups, including those in method_258, read from that buffer. method_257 draws icons
' from a per-key bitmap cache, and method_267 maps a date to its grid column and row. The other
' helpers build the day tooltip, answer per-day item questions, and refresh the time or plan list.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports WinPIM15.DBAppointment.AppointmentFields
Imports WinPIM15.DBTask.TaskFields
Imports WinPIM15.DBMail.EMailFields
Imports WinPIM15.DBContact.ContactFields
Imports WinPIM15.DBNote.NoteFields
Imports System.Runtime.InteropServices
#End Region
Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm


#Region "Declarations"

    ''' <summary>
    ''' Scales bar widths in method_259: the number of day columns a segment covers, times this
    ''' width, minus 4 px.
    ''' </summary>
    Private float_1 As Single 'DayWidth

#End Region

    ''' <summary>
    ''' Paints one item bar at the given box. boxTop, boxWidth and boxHeight are ByRef because
    ''' wrapping can change boxHeight. font_0's strikeout is set per item and reset to off before
    ''' returning.
    ''' </summary>
    Private Sub method_256(ByRef g As Graphics, ByVal itemKey As String, ByVal boxLeft As Integer, ByRef boxTop As Integer, ByRef boxWidth As Integer, ByRef boxHeight As Integer, Optional ByVal wrapText As Boolean = False, Optional ByVal isFirstSegment As Boolean = False, Optional ByVal showEndTime As Boolean = False)
        Dim itemType As Short
        ' The key prefix picks the item type: "T_" task, "M_" mail, "CT_" contact, "D_" note, and
        ' any other key is an appointment number with no prefix.
        If (itemKey Like "T_*") Then
            itemType = 2
        ElseIf (itemKey Like "M_*") Then
            itemType = 3
        ElseIf (itemKey Like "CT_*") Then
            itemType = 4
        ElseIf (itemKey Like "D_*") Then
            itemType = 5
        Else
            itemType = 1
        End If

        If (itemType > 1) Then
            If (itemType <> 4) Then
                ' Mid from position 3 drops the two-character prefixes, and from position 4 drops
                ' "CT_", so only the numeric record key is left for CInt.
                itemKey = Mid(itemKey, 3)
            Else
                itemKey = Mid(itemKey, 4)
            End If
        End If

        Dim iconCount As Short
        Dim maxSideWidth As Integer
        Dim nearFormat As StringFormat
        Dim farFormat As StringFormat
        Dim centerFormat As StringFormat
        Dim rect As Rectangle
        Dim iconWidth As Integer
        Dim itemText As String
        Dim textBrush As SolidBrush
        Dim itemColor As Color
        Dim endText As String
        Dim startSize As SizeF
        Dim startText As String
        Select Case itemType
            Case 1
                ' Loads the appointment into the shared buffer; the later GetBufferField, label,
                ' color and icon calls all read this record.
                Class5.dbappointment_0.GetBuffer(CInt(itemKey))

                If Not bool_8 Then
                    ' A start time of exactly midnight counts as no time and gives an empty
                    ' startText; otherwise the short time with a trailing space is used.
                    startText = CStr(IIf(Class5.common_0.TimeValueEx(CDate(Class5.dbappointment_0.GetBufferField(1))) <> #12:00:00 AM#, Class5.dbappointment_0.GetBufferField(1).ToShortTimeString & " ", ""))

                    If (showEndTime) Then
                        endText = CStr(IIf(Class5.common_0.TimeValueEx(CDate(Class5.dbappointment_0.GetBufferField(2))) <> #12:00:00 AM#, " " & Class5.dbappointment_0.GetBufferField(2).ToShortTimeString, ""))
                    End If

                    itemText = Class5.calendarModule.GetAppointmentLabel()
                Else
                    ' With bool_8 set, only multi-day appointments keep separate start and end
                    ' texts; single-day ones get the whole time range placed in front of the
                    ' label.
                    If (Class5.calendarModule.IsMultiDayAppointment()) Then
                        startText = CStr(IIf(Class5.common_0.TimeValueEx(CDate(Class5.dbappointment_0.GetBufferField(1))) <> #12:00:00 AM#, Class5.dbappointment_0.GetBufferField(1).ToShortTimeString & " ", ""))

                        If (showEndTime) Then
                            endText = CStr(IIf(Class5.common_0.TimeValueEx(CDate(Class5.dbappointment_0.GetBufferField(2))) <> #12:00:00 AM#, " " & Class5.dbappointment_0.GetBufferField(2).ToShortTimeString, ""))
                        End If
                    Else
                        itemText = Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetBufferField(1)), CDate(Class5.dbappointment_0.GetBufferField(2)), "", False)

                        If Not (itemText = "") Then
                            itemText += " "
                        End If
                    End If

                    itemText += Class5.calendarModule.GetAppointmentLabel()
                End If
            Case 2
                Class5.taskModule.LoadChildren(CInt(itemKey))
                itemText = Class5.smethod_64(CStr(Class5.taskModule.GetFieldByCol(3)), CStr(Class5.taskModule.GetFieldByCol(4)))
                ' Tasks whose column 9 equals 2 are struck through; the strikeout is cleared again
                ' after drawing.
                font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeStrikeout(font_0, (Class5.taskModule.GetFieldByCol(9) = 2))
            Case 3
                Class5.mailModule.LoadChildren(CInt(itemKey))
                itemText = CStr(Class5.mailModule.GetFieldByCol(5))
                ' (x And 2) > 1 is true exactly when the bit with value 2 is set in the flags
                ' field.
                font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeStrikeout(font_0, (Class5.mailModule.GetFieldByCol(17) And 2) > 1)
            Case 4
                Class5.contactModule.SelectTask(CInt(itemKey))
                itemText = Class5.contactModule.ComposeDisplayName(CStr(Class5.contactModule.GetRecordField(39)), CStr(Class5.contactModule.GetRecordField(22)))
                font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeStrikeout(font_0, (Class5.contactModule.GetRecordField(74) And 2) > 1)
            Case 5
                Class5.noteModule.LoadChildren(CInt(itemKey))
                itemText = CStr(Class5.noteModule.GetFieldByCol(1))
        End Select

        Dim endSize As SizeF
        Dim wrappedSize As SizeF
        Dim textHeight As Integer
        Dim noInlineTime As Boolean
        If wrapText Then
            ' The prefix is a run of spaces about as wide as the icons, so wrapped text starts
            ' after them on the first line.
            Dim prefix As String = method_258(g, (itemType > 1), 0)
            wrappedSize = g.MeasureString(prefix & startText & itemText, font_0, boxWidth - 6)
            textHeight = CInt(wrappedSize.Height)

            ' If the wrapped text fits within one bar height (struct1_0.Major), wrapping is
            ' dropped and the box shrinks to that height. Otherwise the prefix and start time
            ' become part of the text, and the box is text height plus 4 px, capped at the height
            ' passed in.
            If (textHeight <= struct1_0.Major) Then
                wrapText = False
                boxHeight = Math.Min(boxHeight, struct1_0.Major)
            Else
                itemText = prefix & startText & itemText
                boxHeight = Math.Min(textHeight + 4, boxHeight)
            End If
        End If

        If Not wrapText Then
            If (itemType = 1) Then
                If Not Class5.calendarModule.IsMultiDayAppointment() Then
                    ' Single-day appointments with both times at midnight, multi-day appointments
                    ' and all non-appointment items keep their times out of the title. Only timed
                    ' single-day appointments get startText placed in front of the title.
                    If (Class5.common_0.TimeValueEx(CDate(Class5.dbappointment_0.GetBufferField(1))) = #12:00:00 AM#) And (Class5.common_0.TimeValueEx(CDate(Class5.dbappointment_0.GetBufferField(2))) = #12:00:00 AM#) Then
                        noInlineTime = True
                    End If
                Else
                    noInlineTime = True
                End If
            Else
                noInlineTime = True
            End If

            If Not noInlineTime Then
                itemText = startText & itemText
            End If
        End If

        ' The fill color comes from the appointment label or the task; mail, contacts and notes
        ' use white, with black border and text below.
        Select Case itemType
            Case 1
                itemColor = Class5.calendarModule.GetLabelColor(Nothing, False)
            Case 2
                itemColor = Class5.taskModule.GetSubItemColor(0, 0, 0, Nothing)
            Case 3, 4, 5
                itemColor = Color.White
        End Select

        rect.X = boxLeft
        rect.Y = boxTop
        rect.Width = boxWidth
        rect.Height = boxHeight

        ' The vertical gradient runs from the item color at the top to its derived gradient color
        ' at the bottom.
        Dim fillBrush As LinearGradientBrush = New LinearGradientBrush(rect, itemColor, Class5.common_0.GetGradientColor(itemColor), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(fillBrush, rect)
        fillBrush.Dispose()

        Select Case itemType
            Case 1
                itemColor = Class5.calendarModule.AppointmentColor
            Case 2
                itemColor = Class5.taskModule.GetItemColor(0, 0, 0, Nothing)
            Case 3, 4, 5
                itemColor = Color.Black
        End Select

        Dim borderPen As Pen = New Pen(itemColor)
        textBrush = New SolidBrush(itemColor)

        g.DrawRectangle(borderPen, boxLeft, boxTop, boxWidth, boxHeight)
        borderPen.Dispose()

        nearFormat = New StringFormat
        nearFormat.LineAlignment = StringAlignment.Near

        farFormat = New StringFormat
        farFormat.LineAlignment = StringAlignment.Near
        farFormat.Alignment = StringAlignment.Far

        centerFormat = New StringFormat
        centerFormat.LineAlignment = StringAlignment.Near
        centerFormat.Alignment = StringAlignment.Center

        ' The text area is inset 3 px on each side and 2 px at top and bottom.
        rect.X = boxLeft + 3
        rect.Width = boxWidth - 6
        rect.Y = boxTop + 2
        rect.Height = boxHeight - 4

        If Not wrapText Then
            ' Called only to set iconWidth to the total icon width; the returned prefix is not
            ' used here.
            method_258(g, (itemType > 1), iconWidth)

            If Not noInlineTime Then
                rect.X = boxLeft + 3 + iconWidth
                rect.Width = boxWidth - 6 - iconWidth
                g.DrawString(itemText, font_0, textBrush, rect, nearFormat)
            Else
                ' Without inline times, the end time is right-aligned and the start time is drawn
                ' just after the icons.
                If (endText = "") Then
                    'No End to show
                Else
                    g.DrawString(endText, font_0, textBrush, rect, farFormat)
                End If
                If (startText <> "") Then
                    rect.X = boxLeft + 3 + iconWidth
                    g.DrawString(startText, font_0, textBrush, rect, nearFormat)
                End If

                startSize = g.MeasureString(startText, Me.Font)
                endSize = g.MeasureString(endText, Me.Font)

                ' The wider side decides how much space is kept free on each side of a centered
                ' title.
                maxSideWidth = CInt(Math.Max(startSize.Width + iconWidth, endSize.Width))

                ' With boxWidth 200 the text area is 194 px. If the icons take 32 px and the start
                ' text 50 px, each side needs 82 px, so the title is centered only if it fits in
                ' 194 - 164 = 30 px and the area is at least int_10 tall. Otherwise it is drawn
                ' left-aligned after the icons and start text.
                If Not (((rect.Width - (maxSideWidth * 2)) < g.MeasureString(itemText, font_0).Width) Or (rect.Height < int_10)) Then
                    rect.X = boxLeft + 3
                    g.DrawString(itemText, font_0, textBrush, rect, centerFormat)
                Else
                    rect.X = boxLeft + 3 + iconWidth
                    ' The title is moved past the start text and narrowed by the icons and both
                    ' time texts.
                    rect.X = CInt(CSng(rect.X) + g.MeasureString(startText, font_0).Width)
                    rect.Width = CInt(CSng(rect.Width) - iconWidth - g.MeasureString(startText & endText, font_0).Width)
                    g.DrawString(itemText, font_0, textBrush, rect, nearFormat)
                End If
            End If
        Else
            g.DrawString(itemText, font_0, textBrush, rect, nearFormat)
        End If
        Dim iconSize As Integer = 16
        Select Case itemType
            Case 1
                If (Class5.dbappointment_0.GetBufferField(8) >= 0) Then
                    method_257(g, boxLeft + 2, boxTop + 2, iconSize, iconSize, "ALARM")
                    iconCount = 1
                End If

                If (CBool(Class5.dbappointment_0.GetBufferField(13))) Then
                    ' Icons are 16 px with a 1 px gap, so the icon at index n starts at boxLeft +
                    ' 2 + 17n. With alarm and repeat shown, the attachment icon lands at boxLeft +
                    ' 36.
                    method_257(g, boxLeft + 2 + (iconCount * iconSize) + iconCount, boxTop + 2, iconSize, iconSize, "REPEAT")
                    iconCount += 1S
                End If

                If (Class5.dbappointment_0.GetBufferField(7) <> "") Then
                    method_257(g, boxLeft + 2 + (iconCount * iconSize) + iconCount, boxTop + 2, iconSize, iconSize, "ATTACH")
                    iconCount += 1S
                End If

                Dim styleIndex As Integer = Class5.calendarModule.GetIconIndex()

                If (styleIndex <> 0) Then
                    method_257(g, boxLeft + 2 + (iconCount * iconSize) + iconCount, boxTop + 2, iconSize, iconSize, "Style" & styleIndex)
                    iconCount += 1S
                End If
            Case 2
                ' A task whose column 7 is greater than zero shows the alarm variant of the task
                ' icon.
                If Not (Class5.taskModule.GetFieldByCol(7) > 0) Then
                    method_257(g, boxLeft + 2, boxTop + 2, iconSize, iconSize, "TASK")
                Else
                    method_257(g, boxLeft + 2, boxTop + 2, iconSize, iconSize, "TaskAlarm")
                End If
            Case 3
                method_257(g, boxLeft + 2, boxTop + 2, iconSize, iconSize, "MAIL")
            Case 4
                method_257(g, boxLeft + 2, boxTop + 2, iconSize, iconSize, "CONTACT")
            Case 5
                method_257(g, boxLeft + 2, boxTop + 2, iconSize, iconSize, "RDiary")
        End Select

        ' Resets the strikeout so the next item starts from an unstruck font_0.
        font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeStrikeout(font_0, False)
        nearFormat.Dispose()
        farFormat.Dispose()
        centerFormat.Dispose()
        textBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a 16x16 icon from ImageList1 by key, building a transparent copy the first time each
    ''' key is used.
    ''' </summary>
    Private Sub method_257(ByRef g As Graphics, ByVal iconLeft As Integer, ByVal iconTop As Integer, ByVal iconWidth As Integer, ByVal iconHeight As Integer, ByVal imageKey As String)
        Dim iconBitmap As Bitmap

        ' The cache in collection_0 keeps each converted bitmap, so the copy and MakeTransparent
        ' run once per key.
        If Not collection_0.Contains(imageKey) Then
            iconBitmap = New Bitmap(ImageList1.Images.Item(imageKey))
            iconBitmap.MakeTransparent()
            collection_0.Add(iconBitmap, imageKey, Nothing, Nothing)
        End If

        Dim sourceRect As Rectangle = New Rectangle(0, 0, 16, 16)
        ' Target sizes above 16 are clamped to 16 so icons are not scaled up. Smaller sizes scale
        ' the 16x16 source down.
        If (iconWidth > 16) Or (iconHeight > 16) Then
            iconWidth = 16
            iconHeight = 16
        End If

        Dim targetRect As Rectangle = New Rectangle(iconLeft, iconTop, iconWidth, iconHeight)

        g.DrawImage(collection_0.Item(imageKey), targetRect, sourceRect, GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Returns a string of spaces that measures at least as wide as the item's icons, and sets
    ''' iconWidth to that icon total. Appointments count 16 px for each of alarm, repeat, attachment
    ''' and style icon, read from the current appointment buffer. Other items count one icon.
    ''' </summary>
    Private Function method_258(ByRef g As Graphics, ByVal singleIcon As Boolean, Optional ByRef iconWidth As Integer = 0) As String
        Dim prefix As String
        Dim totalWidth As Integer
        Dim iconSize As Short = 16

        If Not singleIcon Then
            If (Class5.dbappointment_0.GetBufferField(8) >= 0) Then
                totalWidth = iconSize
            End If

            If CBool(Class5.dbappointment_0.GetBufferField(13)) Then
                totalWidth += iconSize
            End If

            If Class5.dbappointment_0.GetBufferField(7) <> "" Then
                totalWidth += iconSize
            End If

            If (Class5.calendarModule.GetIconIndex() <> 0) Then
                totalWidth += iconSize
            End If
        Else
            totalWidth = iconSize
        End If

        ' With no icons the prefix stays Nothing and iconWidth keeps the caller's value.
        If (totalWidth > 0) Then
            iconWidth = totalWidth
            prefix = " A"

            ' The trailing "A" keeps the spaces measurable, because MeasureString by default
            ' leaves trailing spaces out of the width. Spaces are added until the text is at least
            ' totalWidth wider than "A" alone, and then the "A" is removed.
            Do Until (g.MeasureString(prefix, font_0).Width >= totalWidth + g.MeasureString("A", font_0).Width)
                prefix = " " & prefix
            Loop

            prefix = Replace(prefix, "A", "")
        End If

        Return prefix
    End Function

    ''' <summary>
    ''' Draws a multi-day appointment, which must already be in the buffer, as one bar per week row
    ''' from day to its last visible day. Each covered cell after the first in a row is marked in
    ''' string_4, so later items in those cells avoid that slot.
    ''' </summary>
    Private Sub method_259(ByRef g As Graphics, ByVal itemKey As String, ByVal day As Date)
        Dim startCol As Short
        Dim weekRow As Short
        Dim endCol As Short
        Dim segmentCount As Short
        Dim cellRect As Rectangle
        Dim endRow As Short
        Dim pastView As Boolean

        Dim startDate As Date = CDate(Class5.dbappointment_0.GetBufferField(1))
        Dim endDate As Date = CDate(Class5.dbappointment_0.GetBufferField(2))
        ' CalendarCount gives the span from the start date to the end date.
        Dim dayCount As Integer = Class5.CalendarCount(startDate.Date, endDate.Date)

        ' When CalendarCount gives less than 1 for the start and end dates, no bar is spread.
        If (dayCount < 1) Then
            Return
        End If

        Dim cellIndex As Short
        Dim slot As Short
        Dim col As Short
        Dim barWidth As Integer
        Dim barTop As Integer
        Dim barHeight As Integer
        Dim lastDay As Date = day.AddDays(dayCount)
        ' Walks back from day + dayCount until the comma-separated day list for lastDay holds this
        ' key followed by two spaces (a comma before it, so key 23 does not match 123). It stops at
        ' day itself or at 42 days after dateTime_1.
        Do Until InStr("," & Class5.calendarModule.GetCombinedDayList(lastDay, dateTime_1), "," & itemKey & "  ") > 0
            ' Each step back taken while lastDay is after dateTime_1 sets pastView. This hides the
            ' end time on the final segment.
            If (lastDay > dateTime_1) Then
                pastView = True
            End If

            lastDay = lastDay.AddDays(-1)

            If (lastDay = day) Then Exit Do

            If (lastDay >= dateTime_1.AddDays(42)) Then
                lastDay = dateTime_1.AddDays(42)
                Exit Do
            End If
        Loop

        ' endCol and endRow give the grid cell where the last segment stops.
        method_267(lastDay, endCol, endRow)

        Do
            method_286(day, cellRect)
            slot = DrayDefaultMonthDayBack(day, itemKey)
            ' Each slot moves the bar down by struct1_0.Minor inside the day cell.
            barTop = cellRect.Top + slot * struct1_0.Minor

            ' When a full bar height no longer fits below barTop in the cell, drawing stops for
            ' this and all later rows.
            If (cellRect.Bottom - barTop < struct1_0.Major) Then
                Return
            End If

            method_267(day, startCol, weekRow)

            If (weekRow <> endRow) Then
                ' A segment from column 5 on a row that is not the last covers columns 5 to 7;
                ' with float_1 = 100 it is 3 * 100 - 4 = 296 px wide.
                barWidth = CInt((7 - startCol + 1) * float_1 - 4)
            Else
                barWidth = CInt((endCol - startCol + 1) * float_1 - 4)
            End If

            segmentCount += 1S
            barHeight = struct1_0.Major
            ' The end time is shown only on the segment in the final row, and only when pastView
            ' was not set.
            method_256(g, itemKey, cellRect.Left, barTop, barWidth, barHeight, False, segmentCount = 1, (weekRow = endRow) And Not pastView)

            If (weekRow = endRow) Then
                For col = CShort(startCol + 1) To endCol
                    ' Cells are numbered row by row from 1; row 2, column 3 is cell 10.
                    cellIndex = CShort((weekRow - 1) * 7 + col)

                    If (string_4(cellIndex) = "") Then
                        ' A leading comma makes every entry sit between commas, so an entry reads
                        ' ",slot<Tab>key,".
                        string_4(cellIndex) = ","
                    End If

                    string_4(cellIndex) = string_4(cellIndex) & CStr(slot) & vbTab & itemKey & ","
                    Class5.dbappointment_0.ReSortOneDayList(cellIndex, CInt(itemKey), slot)
                Next
                Return
            End If

            For col = CShort(startCol + 1) To 7
                cellIndex = CShort((weekRow - 1) * 7 + col)

                If (string_4(cellIndex) = "") Then
                    string_4(cellIndex) = ","
                End If

                string_4(cellIndex) = string_4(cellIndex) & CStr(slot) & vbTab & itemKey & ","
                Class5.dbappointment_0.ReSortOneDayList(cellIndex, CInt(itemKey), slot)
            Next

            ' Moving ahead 7 - startCol + 1 days reaches column 1 of the next row; from column 5
            ' that is four days.
            day = day.AddDays((7 - startCol + 1))
            weekRow += 1S
        Loop
    End Sub

    ''' <summary>
    ''' Returns True for non-numeric keys, or whenever bool_8 is set. Otherwise it loads the
    ''' appointment and returns True if it starts on day, if day is CalStart, or if it recurs and
    ''' its key has no space. In all other cases it returns False.
    ''' </summary>
    Private Function method_260(ByVal day As Date, ByVal itemKey As String) As Boolean

        If IsNumeric(itemKey) And Not bool_8 Then
            Class5.dbappointment_0.GetBuffer(CInt(itemKey))

            If (CDate(Class5.dbappointment_0.GetBufferField(1)).Date = day) Or (day = Class5.dbappointment_0.CalStart) Then
                Return True
            End If

            If CBool(Class5.dbappointment_0.GetBufferField(13)) Then

                If InStr(itemKey, " ") <> 0 Then
                    Exit Function
                End If

                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Uses the appointment already in the buffer rather than loading itemKey; non-numeric keys
    ''' give False.
    ''' </summary>
    Private Function IsSelectableItem(ByVal itemKey As String) As Boolean

        If IsNumeric(itemKey) Then
            Return Class5.calendarModule.IsMultiDayAppointment() And Not (bool_8)
        End If

    End Function

    Private Sub SetCalendarSelection(ByVal day As Date)

        dpNav.SelectionStart = day

    End Sub

    Public Function BuildDayTooltip(ByRef dateTime_6 As Date) As String
        Dim caption As String = Class5.smethod_108(dateTime_6, False)

        If (Class5.LanguageCode = "chs") Or (Class5.LanguageCode = "cht") Then
            If (Class5.short_5 <> 0) Then
                ' DateNow is set before the Chinese date properties are read, so the lunar year,
                ' animal and date describe dateTime_6.
                With Class5.LunarCalendar
                    .DateNow = dateTime_6
                    .ChineseDateType = CType(0, WinPIM15.Lunar.TypesOfChineseDate)
                    caption = caption & "  " & ResourceStrings.GetString(20319) & .ChineseGanZhi & "(" & .ChineseAnimal & ")" & .ChineseDate
                End With
            End If
        End If

        ' Week 1 is the week holding 1 January, with the week start taken from Class5.WeekStartDay. The
        ' second line also shows the day of the year.
        caption += (ControlChars.CrLf & ResourceStrings.FormatString(30209, CStr(DatePart(DateInterval.WeekOfYear, dateTime_6, CType(Class5.WeekStartDay, FirstDayOfWeek), FirstWeekOfYear.Jan1)), CStr(dateTime_6.DayOfYear), ""))
        ' Holiday text for the date is appended after two spaces.
        caption += Class5.GetHolidayText(dateTime_6, "  ", False)

        Return caption
    End Function

    Private Sub RefreshViews()
        ' With On Error Resume Next, a failing step is skipped and the rest of the refresh still
        ' runs.
        On Error Resume Next

        If bool_13 Then
            method_239(graphics_0, True, dateTime_0)
        End If

        If bool_9 Then
            ' Moving dateTime_1 to the current date also moves the grid origin that method_267 and
            ' method_259 measure from.
            dateTime_1 = dateTime_0
            lblMonth.Text = Microsoft.VisualBasic.Compatibility.VB6.Format(dateTime_0, "long date")
        End If

        ' And binds tighter than Or, so the list is rebuilt when bool_9 is set without bool_13,
        ' and always when CurrentView is 9.
        If bool_9 And Not bool_13 Or (Class5.CurrentView = 9) Then
            ' View 9 fills lvPlan; every other view fills lvTime.
            If (Class5.CurrentView = 9) Then
                lvPlan.Items.Clear()

            Else

                lvTime.Items.Clear()
            End If

            Dim dayList As String

            dayList = Class5.calendarModule.GetCombinedDayList(dateTime_0, #12:00:00 AM#)
            ' An empty day list leaves the cleared list empty.
            If (dayList = "") Then
                Exit Sub
            End If
            Dim items As Object = Split(dayList, ",")
            Dim i As Short
            For i = 0 To UBound(items)
                method_266(items(i))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Turns a date into a 1-based column (1 to 7) and row, counted from
    ''' CalendarFirstDay(dateTime_1).
    ''' </summary>
    Private Sub method_267(ByVal day As DateTime, ByRef column As Short, ByRef row As Short)
        Dim oaDate As Double = day.ToOADate
        Dim firstDay As DateTime = Class5.dbappointment_0.CalendarFirstDay(dateTime_1)
        Dim dayNumber As Integer = CInt(oaDate - firstDay.ToOADate + 1)
        column = CShort((dayNumber Mod 7))
        ' The grid's first day gives dayNumber 1, so column 1, row 1. Day 7 gives Mod 0 and
        ' becomes column 7 of row 1. Day 8 starts row 2 at column 1.
        If (column <> 0) Then
            row = CShort(((dayNumber \ 7) + 1))
            Exit Sub
        End If
        column = 7
        row = CShort((dayNumber \ 7))
    End Sub
End Class
End Namespace

' Lays out and hit-tests the main form's calendar canvas. It turns mouse points into dates for the
' month and week grids, paints single day cells into the off-screen bitmap, decides which dates
' are visible and where the grid is anchored, and builds the start page of calendar, mail and task
' boxes. Painting goes through _bufferGraphics into _backBuffer and only shows once _backBuffer is
' assigned to CalendarCanvas.Image. SelectedDate and _anchorDate2 are shared state: ShowDate2,
' RebuildLayout and the wheel handler set SelectedDate, UpdateFirstVisibleDate sets _anchorDate2,
' and GetDateAt and IsDateVisible read both. UpdateScrollBar acts only after RebuildLayout has set
' the scroll bar's Tag to 1.
Option Explicit On
Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Holds the thread that RebuildLayout starts to run RefreshCounts at below-normal priority;
    ''' each rebuild starts a new one and replaces this reference.
    ''' </summary>
    Private _backgroundThread As System.Threading.Thread

    ''' <summary>
    ''' Receives the hit-tested id when a right-click hit type is not 2 to 5, just before DayMenu
    ''' opens.
    ''' </summary>
    Private _selectedAppointmentId As Integer
    ''' <summary>
    ''' Cleared on every mouse-up that is not in all-day mode.
    ''' </summary>
    Private _pendingDrag As Boolean

    ''' <summary>
    ''' RebuildLayout reads its Height after CreateHeaderLabel calls to advance BoxTop to the next
    ''' row.
    ''' </summary>
    Private _headerLabel As Label

    ''' <summary>
    ''' Id under the cursor when the right-click hit type is 2 and AppointmentMenu opens.
    ''' </summary>
    Dim _cachedThirdId As Integer
    ''' <summary>
    ''' Id under the cursor for hit type 3, set before ContextMenu opens.
    ''' </summary>
    Dim _currentMailId As Integer
    ''' <summary>
    ''' Id under the cursor for hit type 5, set before TaskMenu opens.
    ''' </summary>
    Dim _modeElevenId As Integer

    ''' <summary>
    ''' Maps a canvas point to a date. In the month grid, offsets count from the date returned by
    ''' DateInSameMonth(_anchorDate2, 1), shifted by that date's weekday relative to
    ''' AppState.WeekStartDay. With bAddYeah True, any cell right of and below the grid origin
    ''' resolves, including cells of neighbouring months. Otherwise only cells below the header that
    ''' hold days of the month count. Points that match nothing, and any runtime error, leave the
    ''' result at the default Date value.
    ''' </summary>
    Private Function GetDateAt(ByVal x As Single, ByVal y As Single, Optional ByRef bAddYeah As Boolean = False) As Date
        Dim cellCount As Short
        Dim rowCount As Short
        Dim cellStep As Short
        Dim cellPos As Short
        Dim tempdate As Date
        Dim dblMinRowHeight As Integer

        On Error GoTo ErrorHandler
        '/////////////////////////////////////////////////
        '获取某一点对应的日期。
        '/////////////////////////////////////////////////
        If Not IsWeekView AndAlso AppState.GetINI("Calendar", "ShowWeekNumbers", 1) Then
            ' The month grid's week-number column takes Minor + 10 pixels on the left, so column
            ' arithmetic starts after it. The week view has none.
            dblMinRowHeight = _layout.Minor + 10
        End If

        ' Points on or left of the week-number column belong to no day; without that column this
        ' is x <= 0.
        If x <= dblMinRowHeight Then
            Exit Function
        End If

        ' One-based column. For example, with no week-number column and a _columnWidth of 100, x =
        ' 250 gives Int(2.5) + 1 = 3.
        cellCount = Int((x - dblMinRowHeight) / _columnWidth) + 1
        If Not IsWeekView Then
            ' One-based row, counted below the grid top and the day-name header of height
            ' _layout.Minor.
            rowCount = Int((y - _gridTop - _layout.Minor) / _rowHeight) + 1
            ' Weekday of the base date counted from AppState.WeekStartDay, from 1 to 7; it is the
            ' column where the base date sits on row 1.
            cellStep = Weekday(AppState.MhtBuilder.DateInSameMonth(_anchorDate2, 1), AppState.WeekStartDay)
            ' Zero-based day offset from the base date. With a base weekday of 4, row 2 column 1
            ' gives 7 + 1 - 4 = 4, the fifth day, while row 1 column 2 gives -2, two days before
            ' the base date.
            cellPos = (rowCount - 1) * 7 + cellCount - cellStep

            If bAddYeah Then
                If cellCount > 0 And rowCount > 0 Then
                    GetDateAt = AppState.MhtBuilder.DateInSameMonth(_anchorDate2, 1).AddDays(cellPos)
                End If
            Else
                ' Requires the point to be below the header and the offset to fall inside the
                ' DaysInMonth count, so cells from neighbouring months return nothing.
                If y > _gridTop + _layout.Minor And cellPos >= 0 And cellPos < AppState.MhtBuilder.DaysInMonth(_anchorDate2, 0, 0) Then
                    GetDateAt = AppState.MhtBuilder.DateInSameMonth(_anchorDate2, 1).AddDays(cellPos)
                End If
            End If
        Else
            rowCount = Int((y - _gridTop) / _rowHeight) + 1
            ' Monday of the selected week, because Weekday with first day 2 (Monday) returns 1 for
            ' a Monday.
            tempdate = SelectedDate.AddDays(-Weekday(SelectedDate, 2) + 1)

            ' The week view stacks days three to a column: column 1 holds Monday to Wednesday and
            ' column 2 holds Thursday to Saturday. For example, column 2 row 2 is Monday + 4, a
            ' Friday.
            GetDateAt = tempdate.AddDays((cellCount - 1) * 3 + rowCount - 1)
            ' The third cell of column 2 is split in half: a point more than 2.5 rows down is
            ' Sunday (Monday + 6), while the upper half stays Saturday.
            If cellCount = 2 And rowCount = 3 AndAlso (y - _gridTop) / _rowHeight > 2.5 Then
                GetDateAt = tempdate.AddDays(6)
            End If

        End If
ErrorHandler:
    End Function
    ''' <summary>
    ''' Moves the selection to ThisDay. The old cell must be repainted unmarked before SelectedDate
    ''' is overwritten, because the previous date is lost afterwards. The buffer is then reassigned
    ''' to the canvas so the change shows.
    ''' </summary>
    Private Sub ShowDate2(ByVal ThisDay As Date)

        DrawDayCell(_bufferGraphics, SelectedDate, False, True)
        DrawDayCell(_bufferGraphics, ThisDay, True, True)

        SelectedDate = ThisDay

        CalendarCanvas.Image = _backBuffer
        lblToday.Text = BuildDayTooltip(ThisDay)

    End Sub

    ''' <summary>
    ''' Paints one day cell inside the bounds from GetWeekdayCellBounds. The header strip, Minor - 1
    ''' pixels tall, uses the highlight brush when isMark and the button-group brush otherwise. The
    ''' day number sits at the right of the strip, and an optional lunar date sits at its left.
    ''' Today gets a red outline only when isFocused, and a marked cell is also passed to
    ''' SetCalendarSelection.
    ''' </summary>
    Private Sub DrawDayCell(ByRef tGraphic As Graphics, ByVal ThisDay As Date, ByVal isMark As Boolean, _
     ByVal isFocused As Boolean)
        Dim CalRect As Rectangle
        Dim textRect As Rectangle
        Dim o1 As StringFormat
        Dim o2 As StringFormat

        CalRect = GetWeekdayCellBounds(ThisDay)
        textRect.X = CalRect.X - 1
        textRect.Width = CalRect.Width + 1
        textRect.Y = CalRect.Y - 1
        textRect.Height = CalRect.Y + _layout.Minor
        tGraphic.FillRectangle(IIf(isMark, _highlightBrush, _buttonGroupBrush), CalRect.X, CalRect.Y, CalRect.Width, _layout.Minor - 1)

        '-Print Day 
        o1 = New StringFormat()
        o1.Alignment = StringAlignment.Far
        o1.LineAlignment = StringAlignment.Center
        o2 = New StringFormat()
        o2.LineAlignment = StringAlignment.Center
        ' The text box is inset 2 pixels from the cell corner and is one header height tall; o1
        ' aligns the day number right, and o2 keeps the default left alignment.
        textRect.X = CalRect.X + 2
        textRect.Y = CalRect.Y + 2
        textRect.Width = CalRect.Width - 2
        textRect.Height = _layout.Minor

        tGraphic.DrawString(Day(ThisDay), DayFont, _textBrush, textRect, o1)

        ' Lunar text needs lunar dates not hidden, language chs or cht, and a nonzero
        ' ValueofIniChinese. A value of 1 picks the Rokuyō type, and any other nonzero value picks
        ' the Chinese calendar date.
        If (Not _hideLunarDates) And (AppState.lang = "chs" Or AppState.lang = "cht") Then
            If AppState.ValueofIniChinese <> 0 Then
                ' AppState.ccDateLunar is shared, so its date and type must be set before
                ' ChineseDate is read for this cell.
                AppState.ccDateLunar.DateNow = ThisDay
                If AppState.ValueofIniChinese = 1 Then
                    AppState.ccDateLunar.ChineseDateType = WinPIM16.Lunar.TypesOfChineseDate.ChineseRokuyōCalendarDate
                Else
                    AppState.ccDateLunar.ChineseDateType = WinPIM16.Lunar.TypesOfChineseDate.ChineseCalendarDate
                End If
                tGraphic.DrawString(AppState.ccDateLunar.ChineseDate, DayFont, _textBrush, textRect, o2)
            End If
        End If
        If Today = ThisDay Then
            If isFocused Then
                tGraphic.DrawRectangle(Pens.Red, CalRect.X, CalRect.Y, CalRect.Width, CalRect.Height)
            End If
        End If

        If isMark Then
            Call SetCalendarSelection(ThisDay)
        End If
    End Sub

    ''' <summary>
    ''' Moves _anchorDate2, from which CalendarGrid.CalendarFirstDay derives the first shown date,
    ''' FDate. In the week view the anchor moves only when Value's week starts before FDate or ends
    ''' after FDate + 41. That week starts on WeekStartDay when AllDayEvents is set and on Monday
    ''' otherwise. In the month view the anchor becomes Value; in day mode it does so whenever Value
    ''' differs from FDate.
    ''' </summary>
    Private Sub UpdateFirstVisibleDate(ByVal Value As Date)
        Dim FDate As Date
        FDate = AppState.CalendarGrid.CalendarFirstDay(_anchorDate2)
        If Not DayMode Then
            If IsWeekView Then
                Dim tempdate As Date = Value.AddDays(-Weekday(Value, CType(IIf(AllDayEvents, AppState.WeekStartDay, FirstDayOfWeek.Monday), Microsoft.VisualBasic.FirstDayOfWeek)) + 1)
                If tempdate < FDate Then
                    _anchorDate2 = tempdate
                End If
                If tempdate.AddDays(6) > FDate.AddDays(41) Then
                    _anchorDate2 = tempdate.AddDays(6)
                End If
            Else
                _anchorDate2 = Value
            End If
        Else
            If Value < FDate Or Value > FDate Then
                _anchorDate2 = Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tells whether MyDate is on screen. In the week view it is visible when it falls 0 to 6 days
    ''' after the week start computed from SelectedDate. In the month view with adjacent days it
    ''' must lie between FDate and FDate + _visibleWeekCount × 7 - 1; for 6 weeks that is FDate to
    ''' FDate + 41. Without adjacent days it must share _anchorDate2's month number. In day mode
    ''' only SelectedDate counts.
    ''' </summary>
    Private Function IsDateVisible(ByVal MyDate As Date) As Boolean
        Dim FDate As Date

        If IsWeekView Then
            FDate = SelectedDate.AddDays(-Weekday(SelectedDate, CType(IIf(AllDayEvents, AppState.WeekStartDay, FirstDayOfWeek.Monday), Microsoft.VisualBasic.FirstDayOfWeek)) + 1)
            If MyDate >= FDate Then
                ' The gap is compared as a fractional day count, so a time of day beyond 6 whole
                ' days counts as outside.
                IsDateVisible = Date.FromOADate(MyDate.ToOADate - FDate.ToOADate) <= Date.FromOADate(6)
            End If
        ElseIf Not DayMode Then
            FDate = AppState.CalendarGrid.CalendarFirstDay(_anchorDate2)
            If _showAdjacentDays Then
                If MyDate >= FDate And MyDate <= FDate.AddDays((_visibleWeekCount * 7) - 1) Then
                    IsDateVisible = True
                Else
                    IsDateVisible = False
                End If
            Else
                If Month(MyDate) = Month(_anchorDate2) Then
                    IsDateVisible = True
                Else
                    IsDateVisible = False
                End If
            End If
        Else
            If MyDate = SelectedDate Then
                IsDateVisible = True
            Else
                IsDateVisible = False
            End If
        End If
    End Function

    ''' <summary>
    ''' The first argument selects week (True) or month (False). The second is True when the
    ''' WeekDefault setting is 0, which is its default.
    ''' </summary>
    Private Sub OnWeekViewClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonTabWeek.Activate
        ActivateCalendarTab(True, AppState.GetINI("Calendar", "WeekDefault", 0) = 0)
    End Sub

    ''' <summary>
    ''' MonthDefault defaults to 1, so the second argument is False unless the setting is 0.
    ''' </summary>
    Private Sub OnMonthViewClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonTabMonth.Activate
        ActivateCalendarTab(False, AppState.GetINI("Calendar", "MonthDefault", 1) = 0)
    End Sub

    ''' <summary>
    ''' A Tag of 0 makes UpdateScrollBar do nothing until RebuildLayout sets the Tag again.
    ''' </summary>
    Private Sub ClearControls()

        CalendarCanvas.Controls.Clear()
        DayScrollBar.Visible = False
        DayScrollBar.Tag = 0

    End Sub
    ''' <summary>
    ''' Builds the start page. The left column, 60% of the width less 60 pixels of margins, holds
    ''' the calendar header and TodayNum upcoming days. The right 40% holds the mail folder rows
    ''' with their counts and the task list, and a vertical line separates the two. BoxTop tracks
    ''' the next free y, and the canvas grows to fit each column. It exits while the panel has no
    ''' area.
    ''' </summary>
    Private Sub RebuildLayout()
        If MainSplitter.Panel2.Width <= 0 Or MainSplitter.Panel2.Height <= 0 Then Exit Sub
        ClearControls()

        AllDayEvents = False

        ' This first Graphics is on the control itself; it is replaced by one on the new bitmap
        ' once the final canvas size is known.
        CalendarCanvas.SetBounds(0, 0, MainSplitter.Panel2.Width, MainSplitter.Panel2.Height)
        If _bufferGraphics IsNot Nothing Then _bufferGraphics.Dispose()
        _bufferGraphics = CalendarCanvas.CreateGraphics
        AppState.AppointmentIndex.SetFirstWeek(Today)
        Dim RectClient As Rectangle
        Dim BoxTop As Integer
        Dim BoxLeft As Integer
        Dim BoxWidth As Integer
        Dim i As Short, TodayNum As Short
        Dim DateSegment As String

        BoxLeft = 20
        BoxTop = 20

        RectClient = CalendarCanvas.ClientRectangle
        ' For example, a client width of 1060 gives (1060 - 60) × 0.6 = 600. The right column then
        ' starts at 20 + 600 + 20 = 640 and is 400 wide.
        BoxWidth = (RectClient.Width - 60) * 0.6
        CreateHeaderLabel(30314, "NewAppointment", BoxTop, BoxLeft, BoxWidth, False, True, True)

        CreateHeaderLabel(30111, "Calendar", BoxTop, BoxLeft, BoxWidth, True, True, True)
        BoxTop = BoxTop + _headerLabel.Height + 5
        _anchorDate2 = Today

        AppState.AppointmentIndex.GetDateSegment(DateSegment)
        TodayNum = AppState.GetINI("Setting", "TodayDays", 5)
        ' TodayDays defaults to 5; a value of 0 or less adds no day rows.
        For i = 0 To TodayNum - 1
            PrintToday(Today.AddDays(i), BoxTop, BoxWidth, DateSegment)
        Next i
        If CalendarCanvas.Height < BoxTop + 10 Then
            SetCanvasHeight(BoxTop + 10)
        End If

        BoxLeft = BoxLeft + BoxWidth + 20
        '-
        RectClient = CalendarCanvas.ClientRectangle
        BoxWidth = (RectClient.Width - 60) * 0.4
        BoxTop = 20

        CreateHeaderLabel(32022, "NewMail", BoxTop, BoxLeft, BoxWidth, False, True, True)
        CreateHeaderLabel(10414, "Mail", BoxTop, BoxLeft, BoxWidth, True, True, True)
        BoxTop = BoxTop + _headerLabel.Height + 10

        CreateHeaderLabel(32003, "InBox", BoxTop, BoxLeft, BoxWidth, True, False, False)
        CreateHeaderLabel(0, "InBoxNumber", BoxTop, BoxLeft + BoxWidth - 10, BoxWidth, True, False, False)
        BoxTop = BoxTop + _headerLabel.Height + 2
        BoxTop = BoxTop + 5
        CreateHeaderLabel(32062, "Drafts", BoxTop, BoxLeft, BoxWidth, True, False, False)
        CreateHeaderLabel(0, "DraftsNumber", BoxTop, BoxLeft + BoxWidth - 10, BoxWidth, True, False, False)
        BoxTop = BoxTop + _headerLabel.Height + 2
        BoxTop = BoxTop + 5
        CreateHeaderLabel(32004, "OutBox", BoxTop, BoxLeft, BoxWidth, True, False, False)
        CreateHeaderLabel(0, "OutBoxNumber", BoxTop, BoxLeft + BoxWidth - 10, BoxWidth, True, False, False)
        BoxTop = BoxTop + _headerLabel.Height + 2
        ' Started only after the three folder-number labels above have been created.
        _backgroundThread = New System.Threading.Thread(AddressOf RefreshCounts)
        _backgroundThread.Priority = Threading.ThreadPriority.BelowNormal
        _backgroundThread.Start()

        BoxTop = BoxTop + 15
        CreateHeaderLabel(10241, "NewTask", BoxTop, BoxLeft, BoxWidth, False, True, True)
        CreateHeaderLabel(30115, "Task", BoxTop, BoxLeft, BoxWidth, True, True, True)
        BoxTop = BoxTop + _headerLabel.Height + 5
        '-
        GetControls(BoxTop, BoxLeft, BoxWidth)
        If CalendarCanvas.Height < BoxTop + 10 Then
            SetCanvasHeight(BoxTop + 10)
        End If

        RectClient = CalendarCanvas.ClientRectangle
        ' The line sits 10 pixels into the gap between the columns, at x = 630 for the example
        ' width, and runs from y 20 to 20 pixels above the bottom.
        AddSeparatorLine(20 + CInt((CalendarCanvas.Width - 60) * 0.6) + 10, 20, 20 + CInt((RectClient.Width - 60) * 0.6) + 10, CalendarCanvas.Height - 20)
        ' The old bitmap is disposed only after the canvas shows the new one, so the control never
        ' displays a disposed image.
        Dim oldBuffer As Image = _backBuffer
        _backBuffer = New Bitmap(CalendarCanvas.Width, CalendarCanvas.Height)
        _bufferGraphics.Dispose()
        _bufferGraphics = Graphics.FromImage(_backBuffer)
        'init canvans
        _bufferGraphics.Clear(SystemColors.Window)
        CalendarCanvas.Image = _backBuffer
        If oldBuffer IsNot Nothing Then oldBuffer.Dispose()
        SelectedDate = Today
        lblToday.Text = BuildDayTooltip(Today.Date)

        ' Only overflowing content gets scrolling: the canvas is narrowed by a system metric to
        ' make room, and a Tag of 1 enables UpdateScrollBar.
        If CalendarCanvas.Height > MainSplitter.Panel2.Height Then
            CalendarCanvas.SetBounds(0, 0, CalendarCanvas.Width - AppState.GetSystemMetrics(3), CalendarCanvas.Height)
            DayScrollBar.Visible = CalendarCanvas.Height > ContentSplit.Panel2.Height
            DayScrollBar.Tag = IIf(CalendarCanvas.Height > ContentSplit.Panel2.Height, 1, 0)
            UpdateScrollBar(0)
        End If

    End Sub

    Private Sub SetCanvasHeight(ByVal BoxHeight As Integer)
        CalendarCanvas.Height = BoxHeight
    End Sub

    ''' <summary>
    ''' When the Tag is 1, sizes DayScrollBar and scrolls to cValue. One step is a line of the form
    ''' font plus 4 pixels, at least 20, and a page is four steps. Maximum is the overflow plus
    ''' LargeChange - 1 because the highest reachable Value is Maximum - LargeChange + 1. For
    ''' example, a canvas of 900, a panel of 600 and a step of 20 give Maximum 379 and a top Value
    ''' of 300.
    ''' </summary>
    Private Sub UpdateScrollBar(Optional ByVal cValue As Integer = 0)
        With DayScrollBar
            If .Tag = 1 Then
                '-set bounds
                .SetBounds(CalendarCanvas.Width, 0, .Width, ContentSplit.Panel2.Height)
                Dim sz As SizeF
                Using g As Graphics = CalendarCanvas.CreateGraphics()
                    sz = g.MeasureString("A", Me.Font)
                End Using
                Dim iControlHeight As Short = System.Math.Max(sz.Height + 4, 20)

                .LargeChange = iControlHeight * 4
                .SmallChange = iControlHeight

                .Maximum = CalendarCanvas.Height - ContentSplit.Panel2.Height + .LargeChange - 1
                ' Assigning an unchanged Value raises no ValueChanged event, so the handler is
                ' called directly to position the content anyway.
                If .Value <> cValue Then
                    .Value = cValue
                Else
                    DayScrollBar_ValueChanged(DayScrollBar, Nothing)
                End If
                .BringToFront()
            End If
        End With
    End Sub

End Class


#Region "date manipulation"
Partial Friend Class MainForm

    ''' <summary>
    ''' On mouse-up outside all-day mode, only a right-click in view 7 acts. It hit-tests the
    ''' canvas, stores the type in _activeMode and the id in _copySourceId and a per-type field,
    ''' then opens the matching menu at the cursor. In all-day mode the event goes to
    ''' HandleMouseRelease. Nothing happens while IsLocked is set.
    ''' </summary>
    Private Sub HandleMouseClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CalendarCanvas.MouseUp
        Dim pType As Short
        If IsLocked Then Exit Sub
        With eventArgs
            If Not AllDayEvents Then
                Dim currentIndex As Integer
                Dim X As Single = .X
                Dim Y As Single = .Y
                Dim shift As Short
                Dim button As Short

                _pendingClick = False
                _pendingDrag = False
                ' MouseButtons values are multiples of &H100000, so Left gives 1, Right 2 and
                ' Middle 4.
                button = eventArgs.Button \ &H100000
                ' Likewise Shift, Control and Alt give 1, 2 and 4, summed when several are held.
                shift = System.Windows.Forms.Control.ModifierKeys \ &H10000

                Select Case button
                    Case 2
                        If AppState.CurrentView = 7 Then
                            currentIndex = HitTestCalendar(DateTime.MinValue, pType)
                            _activeMode = pType
                            _copySourceId = currentIndex
                            Select Case pType
                                Case 2
                                    _cachedThirdId = currentIndex
                                    Me.AppointmentMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)

                                Case 3
                                    _currentMailId = currentIndex
                                    Me.ContextMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)

                                Case 4
                                    _cachedFirstId = currentIndex
                                    ContactItem.SetPointer(CStr(currentIndex))
                                    ContactContextMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)

                                Case 5
                                    _modeElevenId = currentIndex
                                    TaskMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)

                                Case Else
                                    _selectedAppointmentId = currentIndex
                                    Me.DayMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)

                            End Select
                        End If
                End Select
            Else
                HandleMouseRelease(eventSender, eventArgs, False)
            End If
        End With
    End Sub  '-控制菜单显示于右键单击控件时

    Private Sub HandleMouseWheel(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CalendarCanvas.MouseWheel
        Dim tempDate1 As DateTime
        ' In all-day or locked mode the wheel scrolls the canvas by SmallChange. The value is
        ' clamped at 0 going up and at the overflow height going down, and a Delta of 0 counts as
        ' up.
        If AllDayEvents Or IsLocked Then
            If eventArgs.Delta >= 0 Then
                If DayScrollBar.Value - DayScrollBar.SmallChange < 0 Then
                    DayScrollBar.Value = 0
                Else
                    DayScrollBar.Value = DayScrollBar.Value - DayScrollBar.SmallChange
                End If
            Else
                If DayScrollBar.Value + DayScrollBar.SmallChange <= CalendarCanvas.Height - ContentSplit.Panel2.Height Then
                    DayScrollBar.Value = DayScrollBar.Value + DayScrollBar.SmallChange
                Else
                    DayScrollBar.Value = CalendarCanvas.Height - ContentSplit.Panel2.Height
                End If
            End If
        Else
            ' Otherwise the wheel moves the selection a week: a positive Delta goes back 7 days
            ' and a negative one goes forward 7.
            tempDate1 = DateAdd(DateInterval.Day, CDbl(IIf(eventArgs.Delta > 0, -7, 7)), SelectedDate)

            If IsWeekView Then
                SelectedDate = tempDate1
                DrawCalendarView(_bufferGraphics, True, True)
            Else
                ' In the month view a date still on screen is just reselected; otherwise the whole
                ' calendar reloads around the new SelectedDate.
                If IsDateVisible(tempDate1) Then
                    ShowDay(tempDate1, 0)
                Else
                    SelectedDate = tempDate1
                    ReloadCalendar()
                End If
            End If

        End If

    End Sub
End Class
#End Region

End Namespace

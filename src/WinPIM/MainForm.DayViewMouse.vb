' Handles mouse and drag-and-drop input on the day, week and month calendar canvas and its
' companion drop box, and refreshes those views when the appointment database reports a change.
' Mouse-down, mouse-move and mouse-up share the flags _pendingDrag, _pendingClick and
' _isSelectingRange. These flags decide whether a gesture becomes an item drag, a time-range
' selection that opens a new appointment, a tooltip update or a context menu. GetTimeAtPoint turns
' every pixel position into a day and a time by dividing the canvas into equal day columns and
' hour rows. Database change notifications come through ApplyChangeOnUiThread, which moves them
' onto the UI thread before ApplyChange redraws or reloads the affected view.
Imports Microsoft.VisualBasic.Compatibility
Imports Divelements.SandRibbon
Imports WinPIM16

Namespace WinPIM
Partial Friend Class MainForm
    Inherits RibbonForm

    ''' <summary>
    ''' Builds one header label and stores it in _headerLabel, so each call sizes its label against
    ''' the label made by the call before it. With boUseWidth, the label starts at xOffset and takes
    ''' the width left over after the previous label plus a 10-pixel gap, for example 300 - 120 - 10
    ''' = 170. Without boUseWidth it auto-sizes and is right-aligned so that its right edge sits at
    ''' xOffset + nWidth. The ByRef offsets are only read, never changed.
    ''' </summary>
    Private Sub CreateHeaderLabel(ByVal Key As Integer, ByVal sTag As String, ByRef yOffset As Short, ByRef xOffset As Short, ByRef nWidth As Short, ByVal boUseWidth As Boolean, Optional ByVal boUseArrow As Boolean = True, Optional ByVal boNoBackgroundColor As Boolean = False)
        Dim o As New System.Windows.Forms.Label
        AddLabelItem(o)

        With o
            .Text = ResourceStrings.GetString(Key)
            If boNoBackgroundColor Then
                ' The ribbon's button-group colour is applied only when boNoBackgroundColor is
                ' True; otherwise the label keeps its default background.
                .BackColor = Ribbon.Renderer.ColorTable.ButtonGroupBackground
            End If
            .Top = yOffset
            If boUseWidth Then
                .Left = xOffset
                If _headerLabel IsNot Nothing Then
                    .Width = nWidth - _headerLabel.Width - 10
                    .Height = _headerLabel.Height
                Else
                    .Width = nWidth
                End If
            Else
                .AutoSize = True
                ' Width here is the auto-sized width of the text set above, so subtracting it from
                ' the right edge right-aligns the label.
                .Left = CShort(xOffset + nWidth) - .Width
            End If
            ' boUseArrow decides the bold state: True makes the font bold and False makes it
            ' regular.
            .Font = VB6.FontChangeBold(.Font, boUseArrow)
            .Name = sTag
            .Tag = sTag
            .Visible = True
        End With

        _headerLabel = o
    End Sub

    Private Sub OpenNewAppointment(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NewAppointmentButton.Activate
        ' Opens an empty new-appointment window on the selected date, with Date.MinValue passed
        ' for both start and end so that no time range is set.
        AppState.AppointmentDb.NewWindow(SelectedDate, "", Date.MinValue, Date.MinValue, "", "", "", False, "")
    End Sub

    Private Sub OnFormLoad3(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DayViewButton.Activate
        DayMode = True
        IsLocked = False
        IsWeekView = False
        ' Setting CurrentView to -1 means it no longer equals 7 when SwitchView(7) runs, even if
        ' day view was already showing.
        AppState.CurrentView = -1
        AllDayEvents = True
        SwitchView(7)
    End Sub

    ''' <summary>
    ''' Finishes a drop on the canvas or drop box. DragEventArgs coordinates are in screen space, so
    ''' they are first converted to the client space of whichever control received the drop. The
    ''' drop target is then stored in _copyDate, for the drop context menu to act on.
    ''' </summary>
    Private Sub HandleDragDrop(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs, ByVal isDropBox As Boolean)
        Dim pt As New Point(eventArgs.X, eventArgs.Y)

        If Not isDropBox Then
            pt = CalendarCanvas.PointToClient(pt)
        Else
            pt = DropPictureBox.PointToClient(pt)
        End If

        ' The time is snapped to a quarter hour, so a dropped item lands on :00, :15, :30 or :45.
        GetTimeAtPoint(pt.X, pt.Y, _clickDate, _clickTime, True)

        If Not isDropBox Then
            ' On the canvas the drop position carries both a date and a time, e.g. day 5 at 10:30
            ' gives day 5 plus 630 minutes. The drop box has no time axis, so only the date is
            ' kept.
            _copyDate = _clickDate.AddMinutes(_clickTime.TimeOfDay.TotalMinutes)
        Else
            _copyDate = _clickDate
        End If

        ' When the plan list has focus, the dropped items are scheduled on the date directly
        ' instead of showing the Copy/Move menu.
        If lvPlan.Focused Then
            ScheduleDroppedItems(lvPlan, _clickDate)
        ElseIf isDropBox Then
            DropContextMenu.Show(DropPictureBox, pt)
        Else
            DropContextMenu.Show(CalendarCanvas, pt)
        End If

        ' Both drag flags are cleared so that the next mouse move does not start another drag.
        _pendingDrag = False
        _pendingClick = False
    End Sub

    ''' <summary>
    ''' Opens the item under the pointer, or a new appointment window at the clicked day and time
    ''' when no item is hit. Item types map to viewers: 1 appointment, 2 task, 3 mail, 4 contact, 5
    ''' note.
    ''' </summary>
    Private Sub HandleMouseUpAction(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim clickDay, clickTime As Date
        Dim itemType As Short

        GetTimeAtPoint(eventArgs.X, eventArgs.Y, clickDay, clickTime, True)
        If isDropBox Then
            ' The drop box has no time rows, so the new appointment gets no start time.
            clickTime = Nothing
        End If

        Dim itemId As Integer = HitTestItem(eventArgs.X, eventArgs.Y, itemType, isDropBox)
        ' A click coming from the control named picTitle always opens a new appointment, even when
        ' an item lies under the pointer.
        If eventSender.name = "picTitle" Then
            itemId = 0
        End If

        If itemId = 0 Then
            AppState.AppointmentDb.NewWindow(clickDay, "", clickTime, Date.MinValue, "", "", "", False, "")
        Else
            Select Case itemType
                Case 1
                    AppState.AppointmentIndex.ShowAppointment(itemId, 0, clickDay, False)
                Case 2
                    AppState.TaskView.ShowTask(itemId, False)
                Case 3
                    AppState.MailView.Show(itemId, False, "")
                Case 4
                    AppState.ContactView.Show(itemId, False, "", "")
                Case 5
                    AppState.NoteView.Show(itemId, False, "", "")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Converts a pixel position into a day and a time of day. The left margin is the width of a
    ''' measured sample time string plus 9 pixels. Day columns are the remaining width divided by
    ''' the day count, and hour rows are the height divided by the number of visible hours. For
    ''' example, with a 700-pixel-wide week, x one pixel short of leftMargin + 251 gives Fix(251 /
    ''' 100) = 2, which is the start date plus two days.
    ''' </summary>
    Private Sub GetTimeAtPoint(ByVal x As Single, ByVal y As Single, ByRef foundDay As Date, ByRef foundTime As Date, Optional ByVal roundToQuarter As Boolean = False)
        Dim g As Graphics = _bufferGraphics
        Dim sampleTime As New Date(432000000000L)
        Dim timeSize As SizeF = g.MeasureString(sampleTime.ToShortTimeString(), DayFont)
        Dim timeWidth As Integer = CInt(timeSize.Width)
        Dim leftMargin As Integer = 9 + timeWidth
        Dim topMargin As Integer = 0
        Dim canvasWidth As Integer = CalendarCanvas.ClientRectangle.Width - 1 - leftMargin
        Dim canvasHeight As Integer = CalendarCanvas.ClientRectangle.Height - 1 - topMargin

        If y > CalendarCanvas.ClientRectangle.Height - 3 Then
            y = CalendarCanvas.ClientRectangle.Height - 3
        End If

        Dim minuteValue As Integer
        ' Counts the visible hours inclusively, so _startHour 8 and _endHour 17 give 10 rows.
        Dim hourCount As Short = CShort(_endHour + 1 - _startHour)
        Dim hourValue As Single
        Dim dayCount As Short
        Dim startDate As Date

        If DayMode Then
            dayCount = 1
            startDate = SelectedDate
        ElseIf Not IsWeekView Then
            ' In month mode the columns start at the first day of the selected month, and there is
            ' one column per day of that month.
            dayCount = AppState.MhtBuilder.DaysInMonth(SelectedDate, 0, 0)
            startDate = AppState.MhtBuilder.DateInSameMonth(SelectedDate, 1)
        Else
            dayCount = 7
            ' Moves back to the configured first day of the week. If the selected date is the
            ' third day of its week, 3 - 1 = 2 days are subtracted.
            startDate = SelectedDate.AddDays(-Weekday(SelectedDate, CType(AppState.FirstDayOfWeekSetting, FirstDayOfWeek)) + 1)
        End If

        ' Fix truncates toward zero, so a point up to one column left of the margin still yields
        ' column 0. Only positions further left fall back to startDate through the Else branch.
        If Fix((x + 1 - leftMargin) / (canvasWidth / dayCount)) >= 0 Then
            foundDay = Date.FromOADate(startDate.ToOADate() + Fix((x + 1 - leftMargin) / (canvasWidth / dayCount)))
        Else
            foundDay = startDate
        End If

        If y < 0 Then
            y = 0
        End If

        ' The row position becomes fractional hours. With 50 pixels per hour and _startHour 8, y =
        ' 124 gives 125 / 50 + 8 = 10.5, which is then split into 10 hours and 30 minutes.
        hourValue = CSng((y + 1 - topMargin) / (canvasHeight / hourCount) + _startHour)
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
                ' Minutes 53 to 59 round up to the next full hour, except in hour 23. There the
                ' time stays at 23:45, so the result never rolls past midnight.
                Case Else
                    If Hour(foundTime) <> 23 Then
                        foundTime = TimeSerial(Hour(foundTime) + 1, 0, 0)
                    Else
                        foundTime = TimeSerial(Hour(foundTime), 45, 0)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Starts a gesture: it selects the clicked day and redraws the selection highlight. Pressing
    ''' on an item other than type 2 arms a drag. Pressing on empty canvas space starts a time-range
    ''' selection, while empty space in the drop box starts neither.
    ''' </summary>
    Private Sub HandleMouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        Dim itemType As Short
        Dim itemId As Integer = HitTestItem(x, y, itemType, isDropBox)

        GetTimeAtPoint(x, y, _clickDate, _clickTime, True)
        SelectedDate = _clickDate
        SetCalendarSelection(_clickDate)
        DrawDaySelection(_secondaryGraphics, SelectedDate, True)

        If itemId <> 0 Then
            If itemType <> 2 Then
                _pendingDrag = True
            End If
        ElseIf Not isDropBox Then
            _isSelectingRange = True
        End If

        ' Focus goes to the canvas so that later keyboard and drag events reach the calendar.
        Me.ActiveControl = CalendarCanvas
    End Sub

    ''' <summary>
    ''' Drives the gesture that HandleMouseDown began. A drag only starts on the second move after
    ''' pressing on an item: the first move sets _pendingClick, and the next one calls DoDragDrop.
    ''' Without an armed drag, the move either extends the range highlight or updates the hover
    ''' tooltip.
    ''' </summary>
    Private Sub HandleMouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim itemType As Short
        Dim rangeDay, rangeTime As Date
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y

        ' Scroll automatically while a time range is dragged near the edges
        If _isSelectingRange Then
            ' Positions are adjusted by the scroll value so that they are relative to the visible
            ' panel. Within _layout.Minor pixels of the bottom or top edge, UpdateTimer is started
            ' with a direction tag. When both tests are true, the later one sets the tag to UP.
            If ContentSplit.Panel2.Height - (y - DayScrollBar.Value) < _layout.Minor And Not (DayScrollBar.Value = DayScrollBar.Maximum) Then
                UpdateTimer.Tag = "DOWN"
                UpdateTimer.Enabled = True
            End If
            If y - DayScrollBar.Value < _layout.Minor And DayScrollBar.Value > 0 Then
                UpdateTimer.Tag = "UP"
                UpdateTimer.Enabled = True
            End If
        End If

        Dim itemId As Integer = HitTestItem(x, y, itemType, isDropBox)

        If Not _pendingDrag Then
            If _isSelectingRange Then
                _pendingClick = True
                GetTimeAtPoint(x, y, rangeDay, rangeTime, True)
                ' The highlight is redrawn only when the snapped quarter-hour changes, which
                ' avoids repainting on every pixel of movement.
                If _lastRangeTime = rangeTime Then
                    Exit Sub
                End If
                _lastRangeTime = rangeTime
                ' Highlights the time rows from the press time to the current snapped time, then
                ' pushes the back buffer to the canvas.
                DrawTimeColumn(_bufferGraphics, _clickTime, rangeTime, True, 0)
                CalendarCanvas.Image = _backBuffer
            Else
                _lastMouseX = x
                _lastMouseY = y
                If _showCalendarTips Then
                    ' The tooltip is rebuilt only when the hovered item id changes; id 0 means no
                    ' item is under the pointer.
                    If _lastTooltipId = itemId Then
                        Exit Sub
                    End If
                    _lastTooltipId = itemId
                    Dim target As PictureBox
                    If isDropBox Then
                        target = DropPictureBox
                    Else
                        target = CalendarCanvas
                    End If
                    UpdateTooltip(target, itemId, itemType)
                End If
            End If
        ElseIf _pendingClick Then
            _activeMode = itemType
            _copySourceId = itemId
            If Not isDropBox Then
                ' The item id alone is the drag payload, and _activeMode records its type for the
                ' drop handlers.
                CalendarCanvas.DoDragDrop(_copySourceId, DragDropEffects.Copy Or DragDropEffects.Move)
            Else
                DropPictureBox.DoDragDrop(_copySourceId, DragDropEffects.Copy Or DragDropEffects.Move)
            End If
        Else
            _pendingClick = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the shared tooltip with the title and text of the hovered item, chosen by item type.
    ''' An id of 0 clears the tooltip text.
    ''' </summary>
    Private Sub UpdateTooltip(ByVal target As PictureBox, ByVal itemId As Integer, ByVal itemType As Integer)
        Dim title As String

        If itemId <> 0 Then
            Select Case itemType
                Case 1
                    ContactToolTip.SetToolTip(target, AppState.AppointmentIndex.GetAppointmentDescription(itemId))
                    ' The title is read from the appointment database buffer after the description
                    ' call, so it relies on that call having loaded the record.
                    ContactToolTip.ToolTipTitle = CStr(AppState.AppointmentDb.GetBufferField(DBAppointment.AppointmentFields.ApptSummary))
                Case 2
                    ContactToolTip.ToolTipTitle = ResourceStrings.GetString(30115)
                    ContactToolTip.SetToolTip(target, AppState.TaskView.GetDescription(itemId, False))
                Case 3
                    ContactToolTip.SetToolTip(target, AppState.MailDb.GetDescription(itemId))
                    ContactToolTip.ToolTipTitle = CStr(AppState.MailDb.GetField(DBMail.EMailFields.Subject))
                Case 4
                    ' The contact and note cursors are repositioned only when they point at a
                    ' different record, so repeated hovers skip reloading.
                    If ContactItem.GetPointer() <> itemId Then
                        ContactItem.SetPointer(CStr(itemId))
                    End If
                    ' Tips returns the tooltip body and hands the title back through the ByRef
                    ' title argument.
                    ContactToolTip.SetToolTip(target, AppState.ContactView.Tips(ContactItem, True, False, False, title))
                    ContactToolTip.ToolTipTitle = title
                Case 5
                    If NoteItem.GetPointer() <> itemId Then
                        NoteItem.SetPointer(CStr(itemId))
                    End If
                    ContactToolTip.SetToolTip(target, AppState.NoteView.Tips(NoteItem, True))
                    ContactToolTip.ToolTipTitle = CStr(NoteItem.GetField(DBNote.NoteFields.Subject))
            End Select
        Else
            ContactToolTip.SetToolTip(target, "")
        End If
    End Sub

    ''' <summary>
    ''' Ends a gesture. A dragged time range opens a new appointment for that span, and any state
    ''' left by the gesture is cleared. A right-button release shows the context menu that belongs
    ''' to the item type under the pointer.
    ''' </summary>
    Private Sub HandleMouseRelease(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, ByVal isDropBox As Boolean)
        Dim itemType As Short
        Dim rangeDay, rangeEnd As Date
        ' MouseButtons flags are multiples of &H100000, so Left gives 1, Right gives 2 and Middle
        ' gives 4.
        Dim buttonCode As Short = CShort(eventArgs.Button \ &H100000)
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y

        _pendingDrag = False

        ' A time range was dragged: create an appointment for it
        If _pendingClick And _isSelectingRange Then
            GetTimeAtPoint(x, y, rangeDay, rangeEnd, True)
            ' A release on the same quarter-hour as the press creates nothing. A range dragged
            ' upward is swapped so that start comes before end, e.g. 11:00 to 9:30 becomes 9:30 to
            ' 11:00.
            If rangeEnd <> _clickTime Then
                If _clickTime > rangeEnd Then
                    Dim swap As Date = _clickTime
                    _clickTime = rangeEnd
                    rangeEnd = swap
                End If
                AppState.AppointmentDb.NewWindow(_clickDate, "", _clickTime, rangeEnd, "", "", "", False, "")
            End If
            ' Passing Date.MinValue for both ends removes the range highlight.
            DrawTimeColumn(_bufferGraphics, Date.MinValue, Date.MinValue, True, 0)
            CalendarCanvas.Image = _backBuffer
        End If

        _pendingClick = False
        _isSelectingRange = False

        ' Right mouse button: show the context menu of the item
        If buttonCode = 2 Then
            ' The hit item's id and type are stored in fields that the menu command handlers read
            ' later. Types 2 and 3 move the id into their own field and reset
            ' _selectedAppointmentId to 0.
            _selectedAppointmentId = HitTestItem(x, y, itemType, isDropBox)
            _activeMode = itemType
            _copySourceId = _selectedAppointmentId

            Select Case itemType
                Case 2
                    _cachedThirdId = _selectedAppointmentId
                    _selectedAppointmentId = 0
                    If isDropBox Then
                        AppointmentMenu.Show(DropPictureBox, eventArgs.X, eventArgs.Y)
                    Else
                        AppointmentMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)
                    End If
                Case 3
                    _currentMailId = _selectedAppointmentId
                    _selectedAppointmentId = 0
                    If Not isDropBox Then
                        ContextMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)
                    Else
                        ContextMenu.Show(DropPictureBox, eventArgs.X, eventArgs.Y)
                    End If
                Case 4
                    _cachedFirstId = _selectedAppointmentId
                    ' The contact cursor is positioned on the clicked contact before its menu
                    ' opens.
                    ContactItem.SetPointer(CStr(_selectedAppointmentId))
                    If Not isDropBox Then
                        ContactContextMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)
                    Else
                        ContactContextMenu.Show(DropPictureBox, eventArgs.X, eventArgs.Y)
                    End If
                Case 5
                    _modeElevenId = _selectedAppointmentId
                    If isDropBox Then
                        TaskMenu.Show(DropPictureBox, eventArgs.X, eventArgs.Y)
                    Else
                        TaskMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)
                    End If
                Case Else
                    If Not isDropBox Then
                        DayMenu.Show(CalendarCanvas, eventArgs.X, eventArgs.Y)
                    Else
                        DayMenu.Show(DropPictureBox, eventArgs.X, eventArgs.Y)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the visible view after a database change. Command 1 refreshes the visible views,
    ''' and commands 2 and 3 both use the same refresh path. Text containing a tab is checked with
    ''' ContainsEntryInRange, and plain text is treated as one entry key. Only views 9 and 7 react;
    ''' other views ignore the change.
    ''' </summary>
    Private Sub ApplyChange(ByVal appcommand As Int16, ByVal text As String, ByVal lparam As Int16)
        Select Case appcommand
            Case 1
                ' While the background load thread is running, command 1 is dropped entirely, and
                ' it is also skipped while _isBusy is set.
                If _loadThread Is Nothing OrElse Not _loadThread.IsAlive Then
                    If Not _isBusy Then
                        If AppState.CurrentView = 9 Then
                            If InStr(text, vbTab) <= 0 Then
                                AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)
                                LoadPlanForDate(Calendar.SelectionStart)
                            Else
                                ' The second ContainsEntryInRange argument selects which check is
                                ' made: False governs refreshing the days info, and True governs
                                ' reloading the plan for the selected date.
                                If ContainsEntryInRange(text, False) Then
                                    AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)
                                End If
                                If ContainsEntryInRange(text, True) Then
                                    LoadPlanForDate(Calendar.SelectionStart)
                                End If
                            End If
                        ElseIf AppState.CurrentView = 7 Then
                            If InStr(text, vbTab) > 0 Then
                                If Not ContainsEntryInRange(text, False) Then Exit Select
                            End If
                            AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)

                            ' The view is reloaded and repainted only when the changed entry is
                            ' shown in it. A locked layout is rebuilt, and an unlocked one is
                            ' redrawn either as a calendar grid or as a day list depending on
                            ' AllDayEvents.
                            If ContainsEntryInView(ExtractEntryKey(text)) Then
                                ReloadViewData()
                                If Not IsLocked Then
                                    If Not AllDayEvents Then
                                        DrawCalendar(_bufferGraphics, True, AppState.CurrentView = 7, IsDateVisible(SelectedDate), True)
                                    Else
                                        DrawDayList(_bufferGraphics, True, SelectedDate)
                                    End If
                                Else
                                    RebuildLayout()
                                End If
                            End If
                        End If
                    End If
                Else
                    Return
                End If

            Case 2, 3
                If AppState.CurrentView = 7 Then
                    If appcommand = 2 Then
                        ' Under command 2 with a filter active, the matching row keyed "Time_"
                        ' plus the text is removed from lvTime.
                        If AppState.FilterText <> "" Then
                            lvTime.Items.RemoveByKey("Time_" & text)
                        End If
                    End If

                    If InStr(text, vbTab) > 0 Then
                        If Not ContainsEntryInRange(text, False) Then Exit Select
                        AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)
                    End If

                    ' An entry outside the current view but inside the current month still
                    ' refreshes the days info. For tab text the days info was already refreshed
                    ' above, so it is not repeated.
                    If Not ContainsEntryInView(ExtractEntryKey(text)) Then
                        If ContainsEntryInMonth(ExtractEntryKey(text)) Then
                            If InStr(text, vbTab) = 0 Then
                                AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)
                            End If
                        End If
                    Else
                        ReloadViewData()
                        If InStr(text, vbTab) = 0 Then
                            AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)
                        End If
                        If IsLocked Then
                            RebuildLayout()
                        ElseIf Not AllDayEvents Then
                            DrawCalendar(_bufferGraphics, True, AppState.CurrentView = 7, IsDateVisible(SelectedDate), True)
                        Else
                            DrawDayList(_bufferGraphics, True, SelectedDate)
                        End If
                    End If
                ElseIf AppState.CurrentView = 9 Then
                    If InStr(text, vbTab) <= 0 Then
                        If ContainsEntryInView(text) Then
                            If ContainsEntryInMonth(text) Then
                                AppState.AppointmentIndex.GetDaysInfo(Calendar.SelectionStart)
                            End If
                            LoadPlanForDate(Calendar.SelectionStart)
                        ElseIf ContainsEntryInMonth(text) Then
                            AppState.AppointmentIndex.GetDaysInfo(Calendar.SelectionStart)
                        End If
                    Else
                        If ContainsEntryInRange(text, False) Then
                            AppState.AppointmentIndex.GetDaysInfo(Date.MinValue)
                        End If
                        If ContainsEntryInRange(text, True) Then
                            LoadPlanForDate(Calendar.SelectionStart)
                        End If
                    End If
                End If

                ' Only command 2 updates the recycle bin image, after the view has been refreshed.
                If appcommand = 2 Then
                    SetRecycleBinImage()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Receives database change events from any thread. Invoke runs ApplyChange synchronously on
    ''' the UI thread, so the caller waits until the refresh finishes. When _deferCalls is set,
    ''' _folderSyncNeeded is also raised, and the change is still applied.
    ''' </summary>
    Private Sub ApplyChangeOnUiThread(ByVal appcommand As Int16, ByVal text As String, ByVal lparam As Int16) Handles AppMonitor.DBChange
        If _deferCalls Then
            _folderSyncNeeded = True
        End If

        If InvokeRequired Then
            Invoke(New ApplyChangeHandler(AddressOf ApplyChange), appcommand, text, lparam)
        Else
            ApplyChange(appcommand, text, lparam)
        End If
    End Sub

End Class
End Namespace

' Keeps the calendar views scrolled and navigable and routes drag-and-drop and ribbon commands on
' the main form. A change to DayScrollBar moves CalendarCanvas and, in all-day mode, rebuilds
' small up and down LinkLabels whose Tag holds the scroll position that reveals a hidden item;
' clicking one calls the integer pnlArrow_Click, which clamps the value and sets the scroll bar,
' re-entering vsbALL_Scroll. x_RVB16_CalW places those arrows and, as a side effect, recomputes
' the shared _gridLeft. The date buttons all funnel into vCalendarChangeDate, and the drag, drop
' and delete handlers branch on the shared MenuItem value and on which list or tree has focus.
Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter


    ''' <summary>
    ''' Handles DayScrollBar.ValueChanged. When the viewport would run past the canvas bottom, the
    ''' value is pulled back and the handler exits; that assignment raises ValueChanged again, and
    ''' the second pass does the layout. Example: canvas 1000, panel 400, value 700 gives 1100 &gt;
    ''' 1000, so the value becomes 600, and the next pass sees 1000, which is not greater, and
    ''' continues.
    ''' </summary>
    Private Sub vsbALL_Scroll(sender As System.Object, e As System.EventArgs) Handles DayScrollBar.ValueChanged
        If ContentSplit.Panel2.Height + DayScrollBar.Value > CalendarCanvas.Height Then
            DayScrollBar.Value = CalendarCanvas.Height - ContentSplit.Panel2.Height
            Exit Sub
        End If

        ' The canvas slides up by the scroll value, so a value of 600 puts canvas row 600 at the
        ' top of the panel.
        CalendarCanvas.Top = 0 - DayScrollBar.Value
        ' Arrows are rebuilt only when subCalendar_Change turned AllDayEvents on.
        If AllDayEvents Then

            ' The controls are copied out before Clear so each can still be disposed after it
            ' leaves the collection; every child of the canvas is removed, not only earlier
            ' arrows.
            Dim oldArrows(CalendarCanvas.Controls.Count - 1) As Control
            CalendarCanvas.Controls.CopyTo(oldArrows, 0)
            CalendarCanvas.Controls.Clear()
            For Each oldArrow As Control In oldArrows
                oldArrow.Dispose()
            Next

            Dim i As Integer
            ' The loop starts at 1, so element 0 of aDayToolBar is never checked.
            For i = 1 To UBound(aDayToolBar)
                With aDayToolBar(i)
                    If Not .bHoliday Then
                        ' The viewport's bottom in canvas coordinates is panel height plus scroll
                        ' value. Example: panel 400 and value 200 show rows 200 to 600, so an item
                        ' whose top is 650 gets a down arrow.
                        If .rect.Top > ContentSplit.Panel2.Height + DayScrollBar.Value Then
                            Dim lblDown As LinkLabel

                            ' Arrows are named per iDayToolBar, so items sharing that index share
                            ' one arrow: the first creates it and later ones only adjust its Tag.
                            If ContentSplit.Panel2.Controls.Find("Down" & .iDayToolBar.ToString, True).Length = 0 Then
                                lblDown = New LinkLabel()

                                lblDown.Name = "Down" & .iDayToolBar.ToString
                                AddHandler lblDown.MouseClick, AddressOf pnlArrow_Click
                                ' Tag is the scroll value that brings the item's bottom into view.
                                ' Example: top 650, height 30, panel 400 gives 281, which shows
                                ' rows 281 to 681.
                                lblDown.Tag = .rect.Top + .rect.Height - ContentSplit.Panel2.Height + 1
                                lblDown.Parent = CalendarCanvas
                                lblDown.Image = Me.ImageList1.Images("DOWN")
                                ' In canvas coordinates this y sits 16 pixels above the viewport's
                                ' bottom edge: 400 - 16 + 200 = 584, which is 384 on screen once
                                ' the canvas top is -200.
                                lblDown.SetBounds(x_RVB16_CalW(.rect), ContentSplit.Panel2.Height - 16 + DayScrollBar.Value, 16, 16)
                                lblDown.Visible = True
                            Else
                                lblDown = ContentSplit.Panel2.Controls.Find("Down" & .iDayToolBar.ToString, True)(0)
                                Dim iDownValue As Integer = .rect.Top + .rect.Height - ContentSplit.Panel2.Height + 1
                                ' The smallest target is kept, so the arrow scrolls to the nearest
                                ' hidden item below.
                                If iDownValue < lblDown.Tag Then lblDown.Tag = iDownValue
                            End If
                        End If
                        ' An item whose bottom lies above the scroll value is hidden above the
                        ' viewport.
                        If .rect.Top + .rect.Height < DayScrollBar.Value Then
                            Dim lblUp As LinkLabel

                            ' Length is used as a Boolean, so any nonzero count means the arrow
                            ' already exists.
                            If ContentSplit.Panel2.Controls.Find("Up" & .iDayToolBar.ToString, True).Length Then
                                lblUp = ContentSplit.Panel2.Controls.Find("Up" & .iDayToolBar.ToString, True)(0)
                                ' The largest top is kept, so the up arrow goes to the nearest
                                ' hidden item above.
                                If .rect.Top > lblUp.Tag Then lblUp.Tag = .rect.Top
                            Else
                                lblUp = New LinkLabel()

                                lblUp.Name = "Up" & .iDayToolBar.ToString
                                AddHandler lblUp.MouseClick, AddressOf pnlArrow_Click
                                ' Scrolling to the item's top puts that item at the top edge of
                                ' the viewport.
                                lblUp.Tag = .rect.Top
                                lblUp.Parent = CalendarCanvas
                                lblUp.Image = Me.ImageList1.Images("UP")
                                ' A y equal to the scroll value pins the arrow to the viewport's
                                ' top edge.
                                lblUp.SetBounds(x_RVB16_CalW(.rect), 0 + DayScrollBar.Value, 16, 16)
                                lblUp.Visible = True
                            End If
                        End If
                    End If
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Forwards the clicked arrow's Tag, read late-bound, as the target scroll value.
    ''' </summary>
    Private Sub pnlArrow_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        pnlArrow_Click(sender.tag)
    End Sub
    ''' <summary>
    ''' Clamps the target to 0 through Maximum before assigning it. The assignment fires
    ''' vsbALL_Scroll, which clamps again against the canvas height and redraws the arrows.
    ''' </summary>
    Private Sub pnlArrow_Click(ByVal iValue As Integer)

        If iValue < 0 Then iValue = 0
        If iValue > DayScrollBar.Maximum Then
            DayScrollBar.Value = DayScrollBar.Maximum
        Else
            DayScrollBar.Value = iValue
        End If

    End Sub

    ''' <summary>
    ''' Returns the x position for a 16-pixel arrow and recomputes _gridLeft, the width of the time
    ''' gutter, from the measured width of a noon time string in DayFont plus 9 pixels.
    ''' </summary>
    Private Function x_RVB16_CalW(ByVal rect As System.Drawing.Rectangle) As Integer

        Dim g As System.Drawing.Graphics

        g = CalendarCanvas.CreateGraphics()
        ' Formatting a fixed noon time with the current culture's short time pattern makes the
        ' gutter follow the locale's time width.
        Dim timeTest As System.DateTime = #12:00:00 PM#
        Dim XswidthTime As System.Drawing.SizeF = g.MeasureString(timeTest.ToShortTimeString, DayFont)
        ' The Single width is rounded to an Integer here.
        Dim iTime As Integer = XswidthTime.Width
        g.Dispose()

        _gridLeft = 9 + iTime

        If Not DayMode Then
            Dim dBlock As Single
            Dim i As Integer

            ' Integer division splits the width right of the gutter into seven equal day columns.
            ' Example: width 709 and _gridLeft 59 give 650 \ 7 = 92.
            dBlock = (CalendarCanvas.Width - _gridLeft) \ 7

            ' Columns are scanned from right to left, and the first column whose left edge lies
            ' left of the item's horizontal center is its column. Example: center 250 fails at i =
            ' 3 (335) and passes at i = 2 (243), so the result is 3 * 92 - 16 + 59 = 319, the
            ' column's right edge minus the arrow width.
            For i = 6 To 0 Step -1
                If rect.X + rect.Width / 2 > _gridLeft + dBlock * i Then
                    Return (i + 1) * dBlock - 16 + _gridLeft
                End If
            Next
            ' Nothing becomes 0 for an Integer, so an item centered inside the gutter gets its
            ' arrow at x 0.
            Return Nothing
        Else
            ' Day view has a single column, so the arrow sits at the canvas's right edge.
            Return CalendarCanvas.Width - 16
        End If

    End Function

    ''' <summary>
    ''' Moves one _layout.Minor step, up when the timer's Tag is "UP" and down for any other Tag,
    ''' then turns the timer off, so each enable yields exactly one step.
    ''' </summary>
    Private Sub tmAllScroll_Tick(sender As System.Object, e As System.EventArgs) Handles UpdateTimer.Tick
        If UpdateTimer.Tag = "UP" Then
            pnlArrow_Click(DayScrollBar.Value - _layout.Minor)
        Else
            pnlArrow_Click(DayScrollBar.Value + _layout.Minor)
        End If
        UpdateTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Uses the same clamp-then-exit pattern as the day scroll bar. Example: GridPicture top 0 and
    ''' height 100, DropPictureBox height 500 and panel 300 allow at most 300; a value of 50 puts
    ''' DropPictureBox at top 50.
    ''' </summary>
    Private Sub vsbInfo_Scroll(sender As System.Object, e As System.EventArgs) Handles OverviewScrollBar.ValueChanged
        If ContentSplit.Panel1.Height + OverviewScrollBar.Value > DropPictureBox.Height + GridPicture.Top + GridPicture.Height Then
            OverviewScrollBar.Value = DropPictureBox.Height + GridPicture.Top + GridPicture.Height - ContentSplit.Panel1.Height
        Else
            DropPictureBox.Top = GridPicture.Top + GridPicture.Height - OverviewScrollBar.Value
        End If
    End Sub


    ''' <summary>
    ''' The grid's drag and mouse events go to shared handlers, each called with True as its last
    ''' argument.
    ''' </summary>
    Private Sub List_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GridPicture.DragDrop
        Call HandleDragDrop(sender, e, True)
    End Sub
    Private Sub List_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GridPicture.DragOver
        Call OnPlanDragOver(sender, e)
    End Sub

    ''' <summary>
    ''' MouseDown with Clicks = 2 counts as a double click, and only a left-button double click
    ''' acts; every single press goes to HandleMouseDown.
    ''' </summary>
    Private Sub List_DoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GridPicture.MouseDown

        If e.Clicks = 2 Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Call HandleMouseUpAction(sender, e, True)
            End If
        Else
            Call HandleMouseDown(sender, e, True)
        End If
    End Sub

    Private Sub List_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GridPicture.MouseUp
        Call HandleMouseRelease(sender, e, True)
    End Sub

    ''' <summary>
    ''' Day targets pass 0 as the second argument, and week targets pass 4.
    ''' </summary>
    Private Sub tabCalendarRVBToday_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBToday.Click
        vCalendarChangeDate(Date.Today.Date, 0, False, False)
    End Sub

    Private Sub tabCalendarRVBTomorrow_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBTomorrow.Click
        vCalendarChangeDate(Date.Today.Date.AddDays(1), 0, False, False)
    End Sub

    Private Sub tabCalendarRVBThisWeek_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBThisWeek.Click
        ' Weekday returns the 1 to 7 position of today in a week beginning on
        ' iCalendarRVBWeekStartOn, so subtracting it and adding 2 always lands on the week's
        ' second day. Example: a Sunday start and a Wednesday today give position 4, an offset of
        ' -2, and so Monday.
        vCalendarChangeDate(Date.Today.AddDays(-Weekday(Date.Today, iCalendarRVBWeekStartOn) + 2), 4, False, False)
    End Sub

    Private Sub tabCalendarRVBNextWeek_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBNextWeek.Click
        vCalendarChangeDate(Date.Today.AddDays(-Weekday(Date.Today, iCalendarRVBWeekStartOn) + 2 + 7), 4, False, False)
    End Sub

    Private Sub tabCalendarRVBNoDate_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBNoDate.Click
        ' Nothing for a Date is Date.MinValue.
        vCalendarChangeDate(Nothing, 0, False, False)
    End Sub

    Private Sub tabCalendarRVBFirstAppointment_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBFirstAppointment.Click
        ' The first-appointment jump sets the third flag, and the last-appointment jump sets the
        ' fourth.
        vCalendarChangeDate(Date.Today, 0, True, False)
    End Sub

    Private Sub tabCalendarRVBLastAppointment_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBLastAppointment.Click
        vCalendarChangeDate(Nothing, 0, False, True)
    End Sub
    Private Sub tabCalendarRVBSelectDate_Click(sender As System.Object, e As System.EventArgs) Handles tabCalendarRVBSelectDate.Click
        ' A result of Nothing (Date.MinValue) is treated as a cancelled picker.
        Dim dateCalendarRightClick As Date = objCalendar.SelectDate(Nothing, "")
        If dateCalendarRightClick = Nothing Then Exit Sub
        vCalendarChangeDate(dateCalendarRightClick, 0, False, False)
    End Sub

    ''' <summary>
    ''' These handlers serve the other ribbon controls and pass the same arguments as the tab
    ''' handlers above.
    ''' </summary>
    Private Sub tabCalendarToday_Click(sender As Object, e As System.EventArgs) Handles CalendarTodayRibTab.Click
        vCalendarChangeDate(Date.Today.Date, 0, False, False)
    End Sub

    Private Sub tabCalendarTomorrow_Click(sender As Object, e As System.EventArgs) Handles btnTomorrow.Click
        vCalendarChangeDate(Date.Today.Date.AddDays(1), 0, False, False)
    End Sub

    Private Sub tabCalendarNextWeek_Click(sender As Object, e As System.EventArgs) Handles btnNextWeek.Click
        vCalendarChangeDate(Date.Today.AddDays(-Weekday(Date.Today, iCalendarRVBWeekStartOn) + 2 + 7), 4, False, False)
    End Sub

    Private Sub tabCalendarThisWeek_Click(sender As Object, e As System.EventArgs) Handles btnThisWeek.Click
        vCalendarChangeDate(Date.Today.AddDays(-Weekday(Date.Today, iCalendarRVBWeekStartOn) + 2), 4, False, False)
    End Sub

    Private Sub tabCalendarNoDate_Click(sender As Object, e As System.EventArgs) Handles btnCalNoDate.Click
        vCalendarChangeDate(Nothing, 0, False, False)
    End Sub

    Private Sub tabCalendarFirstAppointment_Click(sender As System.Object, e As System.EventArgs) Handles btnFirstAppo.Click
        vCalendarChangeDate(Date.Today, 0, True, False)
    End Sub

    Private Sub tabCalendarLastAppointment_Click(sender As Object, e As System.EventArgs) Handles btnlastappo.Click
        vCalendarChangeDate(Nothing, 0, False, True)
    End Sub

    Private Sub tabCalendarSelectDate_Click(sender As Object, e As System.EventArgs) Handles CalendarSelectDate.Click
        Dim dateCalendarRightClick As Date = objCalendar.SelectDate(Nothing, "")

        If dateCalendarRightClick = Nothing Then
            Exit Sub
        Else
            vCalendarChangeDate(dateCalendarRightClick, 0, False, False)
        End If
    End Sub

    Private Sub ribInfoViewOption_Click(sender As System.Object, e As System.EventArgs) Handles ribInfoViewOption.Activate
        frmSettingForm.ShowDialog()
    End Sub



    ''' <summary>
    ''' Screen coordinates from the drag event are mapped to the calendar and hit-tested; a MinValue
    ''' time means the drop missed any date cell and is ignored.
    ''' </summary>
    Private Sub Calendar_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles Calendar.DragDrop
        If NotebookARC() Then
            Exit Sub
        End If

        Dim dateDrop As Date
        Dim pt As Point
        With Calendar
            pt = .PointToClient(New Point(e.X, e.Y))
            dateDrop = .HitTest(pt.X, pt.Y).Time
        End With
        If dateDrop = Nothing Then
            Exit Sub
        End If

        ' The action depends on MenuItem and lvPlan focus; any MenuItem other than 7 or 9 does
        ' nothing.
        Select Case MenuItem
            Case 7
                If Not lvPlan.Focused Then
                    ' The drop date and a cleared _pendingClick are stored before the menu opens,
                    ' so the menu choice can act on that date later.
                    _copyDate = dateDrop
                    _pendingClick = False
                    DropContextMenu.Show(Calendar, pt)
                Else
                    ScheduleDroppedItems(lvPlan, dateDrop)
                End If
            ' In view 9, lvTask items are scheduled unless lvPlan has focus, in which case the IDs
            ' selected in lvPlan go to subTransformParamMail with the drop date.
            Case 9
                If Not lvPlan.Focused Then
                    ScheduleDroppedItems(lvTask, dateDrop)
                Else
                    Dim sMailID As String = subListView(lvPlan, "")
                    subTransformParamMail(sMailID, dateDrop)
                End If
        End Select

    End Sub


    ''' <summary>
    ''' The effect mirrors the branches of Calendar_DragDrop: in view 7 Move when lvPlan lacks focus
    ''' and Copy otherwise, and in view 9 the reverse. Any other view leaves the effect unchanged.
    ''' </summary>
    Private Sub Calendar_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Calendar.DragEnter
        Select Case MenuItem
            Case 7
                If Not lvPlan.Focused Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.Copy
                End If
            Case 9
                If Not lvPlan.Focused Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.Move
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The hit test repeats on every move, so the cursor shows None over non-date areas and the
    ''' DragEnter rules everywhere else.
    ''' </summary>
    Private Sub Calendar_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles Calendar.DragOver
        Dim dateDrop As Date
        Dim pt As Point
        With Calendar
            pt = .PointToClient(New Point(e.X, e.Y))
            dateDrop = .HitTest(pt.X, pt.Y).Time
        End With
        If dateDrop = Nothing Then
            e.Effect = DragDropEffects.None
        Else
            Calendar_DragEnter(sender, e)
        End If
    End Sub


    ''' <summary>
    ''' Opens the week view with all-day arrows off, while RibbonMenuItem3 opens it with them on.
    ''' </summary>
    Private Sub tabCalendarSettingTab_Activate(sender As System.Object, e As System.EventArgs) Handles RibbonMenuItem2.Activate
        subCalendar_Change(True, False)
    End Sub

    ''' <summary>
    ''' Both pairs of items reflect the single WeekDefault setting: 0 checks One and 3, 1 checks Two
    ''' and 2, and any other value checks none.
    ''' </summary>
    Private Sub tabCalendarLunchHourMenuItem_BeforePopup(sender As System.Object, e As Divelements.SandRibbon.BeforePopupEventArgs) Handles tabCalendarLunchHourMenuItem.BeforePopup
        If IsNumeric(RibbonMenuItem3.Text) Then MhtBuilder.ResourceLoadRibbonStrings(sender.Items(0))

        Dim iCalendarTime As Integer = fxGetSetting("Calendar", "WeekDefault", 0)
        RibbonMenuItemOne.Checked = (iCalendarTime = 0)
        RibbonMenuItemTwo.Checked = (iCalendarTime = 1)

        RibbonMenuItem3.Checked = (iCalendarTime = 0)
        RibbonMenuItem2.Checked = (iCalendarTime = 1)
    End Sub
    ''' <summary>
    ''' Saves the choice only; the check marks refresh on the next BeforePopup.
    ''' </summary>
    Private Sub RibbonMenuItemOne_Activate(sender As System.Object, e As System.EventArgs) Handles RibbonMenuItemOne.Activate
        Call subSetSetting("Calendar", "WeekDefault", 0)
    End Sub
    Private Sub RibbonMenuItemTwo_Activate(sender As System.Object, e As System.EventArgs) Handles RibbonMenuItemTwo.Activate
        Call subSetSetting("Calendar", "WeekDefault", 1)
    End Sub

    ''' <summary>
    ''' Every flag is assigned before SwitchView(7), so anything it reads already holds the new
    ''' value; AllDayEvents is what later turns on the arrow rebuild in vsbALL_Scroll.
    ''' </summary>
    Private Sub subCalendar_Change(Optional ByVal xViewArc As Boolean = True, Optional ByVal xViewFocus As Boolean = False)

        DayMode = False
        IsLocked = False
        IsWeekView = xViewArc

        MenuItem = -1
        AllDayEvents = xViewFocus
        Call SwitchView(7)

    End Sub

#Region "CALENDAR ALL"

    Private Sub tabCalendarRVBAll_Activate(sender As System.Object, e As System.EventArgs) Handles RibbonMenuItem3.Activate
        subCalendar_Change(True, True)
    End Sub
#End Region

#Region "CALENDAR SETTING PERSONNALISE"
    ''' <summary>
    ''' Opens the ReportViews form on tab 5 and runs its find only when subCommandLineSwitch returns
    ''' 1; the find box gets focus either way.
    ''' </summary>
    Private Sub tabCalendarSettingPersonnalise_Activate(sender As System.Object, e As System.EventArgs) Handles FirstRibbonButton.Activate
        With My.Forms.ReportViews
            .Show()
            .TabStrip.SelectedIndex = 5
            If subCommandLineSwitch("WinPIM", "Setting", "RecycleBin", -1) = 1 Then .PerformFind()
            .txtFind.Focus()
        End With
    End Sub
#End Region



#Region "DROP DOWN BUTTON"
    ''' <summary>
    ''' Deletes whatever is being dragged, with the source chosen by MenuItem and, for the tree or
    ''' list views, by whichever control has focus.
    ''' </summary>
    Private Sub down_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Dim sAttendee As String
        Dim sTodo As String
        Dim sMail As String

        Select Case MenuItem
            Case 9
                ' Selected items are sorted by name prefix, using Like wildcards, into separate
                ' strings for tasks, contacts and mail; a selected item matching no prefix is
                ' skipped.
                For i As Integer = lvTask.Items.Count - 1 To 0 Step -1
                    If lvTask.Items(i).Selected Then
                        If lvTask.Items(i).Name Like "Task_*" Then
                            subStringSplitT(sTodo, lvTask.Items(i).Tag, ",", False)
                        End If
                        If lvTask.Items(i).Name Like "Contact_*" Then
                            subStringSplitT(sAttendee, lvTask.Items(i).Tag, ",", False)
                        End If
                        If lvTask.Items(i).Name Like "Mail_*" Then
                            subStringSplitT(sMail, lvTask.Items(i).Tag, ",", False)
                        End If
                    End If
                Next
                If sTodo = "" Then
                Else
                    objTodo.ConfirmDelete(sTodo, -1, "")
                End If
                If sAttendee <> "" Then objContact.ConfirmDelete(sAttendee, -1, "")
                If sMail <> "" Then objMail.ConfirmDelete(sMail, -1, "")
                ' The to-do list is refreshed even when nothing was deleted.
                Call subRefreshToDo()

            Case 7
                ' _activeMode picks the store for _copySourceId: 2, 3 and 4 go to the DBDirect
                ' stores, and any other value goes to the calendar.
                Select Case _activeMode
                    Case 2
                        DirectCast(objAttendee, WinPIM16.DBDirect).Delete(_copySourceId, False)
                    Case 3
                        DirectCast(objTicket, WinPIM16.DBDirect).Delete(_copySourceId, False)
                    Case 4
                        DirectCast(objJournal, WinPIM16.DBDirect).Delete(_copySourceId, False)
                    Case Else
                        objCalendar.Delete(_copySourceId, Date.MinValue, False)
                End Select

            Case 11
                ' Tree deletions pass the dragged node's Tag with 1, and list deletions pass the
                ' selected IDs with -1.
                If tvInfo.Focused Then
                    objFolderInfo.ConfirmDelete(_dragSourceNode.Tag, 1, "")
                End If
                If lvInfo.Focused Then
                    Call objFolderInfo.ConfirmDelete(subListView(lvInfo, ""), -1, "")
                End If
            Case 13
                If tvMail.Focused Then
                    objMail.ConfirmDelete(_dragSourceNode.Tag, 1, "")
                End If
                If lvMail.Focused Then
                    Dim sMailID As String = subListView(lvMail, "")
                    Call objMail.ConfirmDelete(sMailID, -1, "")
                End If
            Case Is < 7
                If tvTreeView.Focused Then
                    objContact.ConfirmDelete(_dragSourceNode.Tag, 1, "")
                End If
                If lvListView.Focused Then
                    Dim sListID As String = subListView(lvListView, "")
                    Call objContact.ConfirmDelete(sListID, -1, "")
                End If
        End Select

    End Sub
#End Region


    Private Sub BuildTagList_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs)
        Dim PT As System.Drawing.Point
        ' Only a point inside FirstRibbonButton's bounds, measured in MainStatusBar coordinates,
        ' accepts a Move.
        PT = MainStatusBar.PointToClient(New Point(e.X, e.Y))
        If Not FirstRibbonButton.Bounds.Contains(PT) Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Move
        End If

    End Sub

#Region "IMPORTING INTO DB"
    Private Sub ribDatabaseImportSubscribeColor_Activate(sender As System.Object, e As System.EventArgs) Handles ribSubscribeCalendar.Activate
        Dim s_Name As String
        ' A False result from the input box means the prompt was cancelled.
        If MhtBuilder.InputBoxEx(ResourceStrings.GetString(50148), s_Name, ResourceStrings.GetString(50147), "") = False Then Exit Sub

        If NotebookARC() Then Exit Sub

        Dim sValue As String = fxGetSetting("Calendar", "Subscribe", "")
        ' A case-insensitive test against each subscribed name, so only an exact match counts as
        ' present and is not added.
        For Each sSubscribed As String In sValue.Split(","c)
            If String.Compare(sSubscribed, s_Name, True) = 0 Then Exit Sub
        Next
        ' The new name is recorded in the comma-separated Subscribe setting before any filter or
        ' thread work.
        subStringSplitT(sValue, s_Name, ",", False)
        subSetSetting("Calendar", "Subscribe", sValue)

        ' The name's CRC is its key in CalendarFilter and in the setting written below; it is
        ' appended with a ",," suffix, and only to a non-empty filter.
        Dim sCalendar As String = ComputeCrc(s_Name, False)
        If AppointmentIndex.CalendarFilter = "" Then
        Else
            AppointmentIndex.CalendarFilter = AppointmentIndex.CalendarFilter & sCalendar & ",,"
        End If

        subSetSetting("Calendar", sCalendar, "")

        ' Only one refresh thread runs at a time; if one is still alive the method returns, with
        ' the subscription already saved.
        If Not t_UpDateView Is Nothing Then
            If t_UpDateView.IsAlive Then Exit Sub
        End If

        t_UpDateView = New Threading.Thread(AddressOf xUPDATEucPLUS)
        ' The refresh runs on its own thread at BelowNormal priority.
        t_UpDateView.Priority = Threading.ThreadPriority.BelowNormal
        t_UpDateView.Start()


    End Sub
#End Region

    ''' <summary>
    ''' Updates the recycle-bin icon first, then reloads the to-do list.
    ''' </summary>
    Private Sub xREFRESHRECYCLEBIN()
        Call xRecycleBinDisplayIcon()
        Call subRefreshToDo()
    End Sub

#Region "FAVORITE"
    Private Sub tvFavoriteSub_Click(sender As System.Object, e As System.EventArgs) Handles FavoriteSub.Click
        ' LabelEdit is switched on first, and BeginEdit is then called late-bound on the object
        ' held in CalendarMenu.Tag.
        Me.tvFilter.LabelEdit = True
        CalendarMenu.Tag.BeginEdit()
    End Sub

#End Region

End Class
End Namespace

' Handles the time list lvTime on the main form: redrawing the plan or calendar, testing whether
' dragged entries fall in the shown dates, dispatching keys, clicks and context menus by the
' item-name prefix, and the appointment and mail menu commands. A right-click in lvTime decides
' the item kind and id and stores them in _activeMode, _copySourceId, _selectedAppointmentId,
' _currentMailId or _cachedThirdId. Only after that does it open a menu. The menu's Opening and
' Click handlers then read those fields, so the right-click has to run first. In mail view 13 the
' mail commands take the id from lvMail's focused item instead.
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports WinPIM.AppState
Imports WinPIM16

Imports Divelements.SandRibbon
Imports System.Web

Namespace WinPIM
    Partial Friend Class MainForm
        Inherits RibbonForm
        Implements IMessageFilter

        ''' <summary>
        ''' The day info is refreshed with DateTime.MinValue before any branch, so every path below,
        ''' including the early exits, sees updated data. View 9 reloads the plan for the selected
        ''' date and skips all drawing. A locked layout is rebuilt rather than drawn into
        ''' _bufferGraphics.
        ''' </summary>
        Private Sub RefreshPlanView(ByVal entryList As String)
            AppointmentIndex.GetDaysInfo(DateTime.MinValue)

            If CurrentView = 9 Then
                LoadPlanForDate(Calendar.SelectionStart)
                Exit Sub
            End If

            If IsEntryListVisible(entryList) = False Then
                Exit Sub
            End If

            If IsLocked Then
                Call RebuildLayout()
                Exit Sub
            End If

            If AllDayEvents = False Then
                Call DrawCalendar(_bufferGraphics, True, CurrentView = 7, IsDateVisible(SelectedDate), True)
            Else
                Call DrawAllDayView(_bufferGraphics, True, SelectedDate)
            End If
        End Sub

        ''' <summary>
        ''' Each comma-separated entry in entryList must hold tab-separated fields, with the start
        ''' in field 1 and the end in field 2 as OLE Automation dates. Field 0 is not read. The
        ''' function returns True at the first entry that falls in the range and False if none do.
        ''' </summary>
        Private Function ContainsEntryInRange(ByVal entryList As String, Optional ByVal selectedDayOnly As Boolean = False) As Boolean
            Dim fields As String()
            Dim rangeStart As DateTime
            Dim rangeEnd As DateTime
            Dim z As DateTime

            ' Without selectedDayOnly the range is the displayed grid. It starts at the first grid
            ' day, and adding 41 days gives 42 days, six weeks of seven.
            If selectedDayOnly Then
                rangeStart = Calendar.SelectionStart
                rangeEnd = Calendar.SelectionStart
            Else
                rangeStart = AppointmentDb.CalendarFirstDay(Calendar.SelectionStart)
                rangeEnd = rangeStart.AddDays(41)
            End If

            For Each entry As String In Split(entryList, ",")
                fields = Split(entry, vbTab)
                '----------------------------
                '   Check date and end date
                '----------------------------
                z = DateTime.FromOADate(CType(fields(1), Double))
                ' A match needs the entry to overlap the range. With selectedDayOnly both bounds
                ' are the same instant, so the entry must cover SelectionStart.
                If z >= rangeStart And z <= rangeEnd Then
                    Return True
                End If

                ' This second test is the general overlap check: the end is on or after rangeStart
                ' and the start is on or before rangeEnd. It catches entries that begin before the
                ' grid and run into it.
                z = DateTime.FromOADate(CType(fields(2), Double))
                If z >= rangeStart And DateTime.FromOADate(CType(fields(1), Double)) <= rangeEnd Then
                    Return True
                End If
            Next


            Return False

        End Function

        ''' <summary>
        ''' Returns True as soon as any id from the comma-separated entryList appears in the id list
        ''' that GetAllList returns for the two computed month dates.
        ''' </summary>
        Private Function ContainsEntryInMonth(ByVal entryList As String) As Boolean
            Dim d, d2 As Date
            Dim tokens As Object
            Dim z As String
            Dim i As Short


            '------------------------------------------------------------
            '   Generates a list of all entries in the displayed month.
            '   Returns True as soon as one dragged entry is found
            '   in this list.
            '------------------------------------------------------------
            d = MhtBuilder.DateInSameMonth(Calendar.SelectionStart, 1)
            d2 = MhtBuilder.DateInSameMonth(Calendar.SelectionStart, -1)
            tokens = Split(entryList, ",")
            z = AppointmentDb.GetAllList(d, d2)

            '-------------------------
            '   Make tokens and find
            '-------------------------
            For i = 0 To UBound(tokens)
                If InStr(z, "," & tokens(i) & ",") <> 0 Then
                    Return True
                End If
            Next
            Return False


        End Function

        ''' <summary>
        ''' The drop is raised on lvTime, but items are scheduled only while lvPlan has focus. They
        ''' are placed on SelectedDate.
        ''' </summary>
        Private Sub HandlePlanDragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvTime.DragDrop

            If lvPlan.Focused Then
                Call ScheduleDroppedItems(lvPlan, SelectedDate)
            End If
        End Sub

        ''' <summary>
        ''' When lvPlan lacks focus, the handler returns without setting e.Effect. Otherwise only a
        ''' ListViewItem array payload is accepted, and it is accepted as a copy.
        ''' </summary>
        Private Sub HandlePlanDragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvTime.DragOver

            If lvPlan.Focused = False Then
                Exit Sub
            End If

            If Not e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Copy
            End If

        End Sub

        Private Sub HandleTimeItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvTime.ItemDrag
            Call StartListDrag(sender)
        End Sub

        ''' <summary>
        ''' Only the Delete key on a focused item is handled. In Like, the underscore is literal and
        ''' * matches the rest, so the name prefix picks the action. Task_ and Contact_ items get
        ''' their own handlers, and every other name, including Mail_, goes to the appointment
        ''' delete path.
        ''' </summary>
        Private Sub HandleTimeKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvTime.KeyDown

            If lvTime.FocusedItem Is Nothing Then
                Exit Sub
            End If

            If e.KeyCode <> Keys.Delete Then
                Exit Sub
            End If

            If lvTime.FocusedItem.Name Like "Task_*" Then
                Call OnMailItemEvent(sender, e)

            ElseIf lvTime.FocusedItem.Name Like "Contact_*" Then
                Call NewItemClick(sender, e)
            Else
                Call DeleteSelectedClick(sender, e)
            End If

        End Sub
        ''' <summary>
        ''' The appointment id comes from a different source for each view. All-day view and view 9
        ''' use _selectedAppointmentId. The month or week grid uses a calendar hit test. Day mode or
        ''' an active search uses the focused list item's name. Nothing happens when the hit test
        ''' gives 0 or no item has focus.
        ''' </summary>
        Private Sub OpenSelectedTimeItem()
            Dim n As Integer

            If (AllDayEvents Or CurrentView = 9) And SearchText = "" Then

                AppointmentIndex.ShowAppointment(_selectedAppointmentId, 0, SelectedDate, False)

            ElseIf DayMode = False And SearchText = "" Then
                n = HitTestCalendar(DateTime.MinValue, 0)
                ' Any nonzero value counts as True here, so a hit test result of 0 is the only
                ' case that skips the open.
                If n Then
                    AppointmentIndex.ShowAppointment(n, 0, SelectedDate, False)
                End If

            Else
                If lvTime.FocusedItem Is Nothing Then
                    Exit Sub
                End If
                With lvTime.FocusedItem
                    ParseItemId(.Name, n)
                    AppointmentIndex.ShowAppointment(n, 0, SelectedDate, False)

                End With

            End If


        End Sub

        ''' <summary>
        ''' A double click is detected in MouseDown through e.Clicks = 2 with the left button.
        ''' Clicking empty space opens a new appointment window for SelectedDate.
        ''' </summary>
        Private Sub HandleTimeDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTime.MouseDown
            Dim clickedItem As ListViewItem
            Dim n As Integer

            If e.Clicks <> 2 Then
                Exit Sub
            End If

            If e.Button <> MouseButtons.Left Then
                Exit Sub
            End If

            clickedItem = lvTime.GetItemAt(e.X, e.Y)
            If clickedItem Is Nothing Then
                AppointmentDb.NewWindow(SelectedDate, "", DateTime.MinValue, DateTime.MinValue, "", "", "", False, "")

            Else
                ' n is parsed before branching and used for tasks, mails and contacts. The
                ' appointment branch ignores n, because OpenSelectedTimeItem resolves its own id
                ' according to the current view.
                ParseItemId(clickedItem.Name, n)
                If clickedItem.Name Like "Task_*" Then
                    TaskView.ShowTask(n, False)

                ElseIf clickedItem.Name Like "Mail_*" Then
                    MailDb.Show(n, False, "")
                ElseIf clickedItem.Name Like "Contact_*" Then
                    AppState.ContactDb.Show(n, False, "", "")
                Else
                    Call OpenSelectedTimeItem()
                End If

            End If

        End Sub

        ''' <summary>
        ''' Despite the name, this runs on MouseMove and records the latest pointer position in the
        ''' list's client coordinates.
        ''' </summary>
        Private Sub TrackTimeMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTime.MouseMove

            _lastMouseX = e.X
            _lastMouseY = e.Y

        End Sub

        ''' <summary>
        ''' On a right-button release, sets _activeMode (1 appointment, 2 task, 3 mail, 4 contact)
        ''' and _copySourceId from the focused item's name prefix, then opens the matching menu. The
        ''' status text at the end is updated for every mouse button.
        ''' </summary>
        Private Sub ShowTimeContextMenu(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTime.MouseUp

            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Items.Count And a Boolean is a bitwise And with True as -1. For example, 5 items
                ' with focus gives 5 And -1 = 5, which is nonzero. Without focus it gives 5 And 0
                ' = 0.
                If lvTime.Items.Count And lvTime.FocusedItem IsNot Nothing Then

                    If lvTime.FocusedItem.Name Like "Task_*" Then
                        _activeMode = 2

                    ElseIf lvTime.FocusedItem.Name Like "Mail_*" Then
                        _activeMode = 3

                    ElseIf lvTime.FocusedItem.Name Like "Contact_*" Then
                        _activeMode = 4
                    Else
                        _activeMode = 1
                    End If

                    ParseItemId(lvTime.FocusedItem.Name, _copySourceId)

                Else
                    _activeMode = 1
                    _copySourceId = 0
                End If

                ' When no item has focus, _copySourceId and _activeMode are reset above, so the
                ' day menu opens with id 0.
                If _copySourceId <> 0 Or _activeMode = 1 Then

                    If _activeMode = 3 Then
                        If lvTime.Items.Count Then _currentMailId = _copySourceId

                        Me.ContextMenu.Show(lvTime, e.X, e.Y)

                    ElseIf _activeMode = 2 Then
                        If lvTime.Items.Count Then
                            _cachedThirdId = _copySourceId
                        End If
                        AppState.SelectListItem(lvTime, lvTime.FocusedItem.Index)
                        Me.AppointmentMenu.Show(lvTime, e.X, e.Y)

                    ElseIf _activeMode = 1 Then

                        ' This id drives UpdateTimeMenuState. An id of 0 disables the open, delete
                        ' and export entries when DayMenu opens.
                        If lvTime.Items.Count = 0 Then
                            _selectedAppointmentId = 0
                        Else
                            _selectedAppointmentId = _copySourceId
                        End If
                        Me.DayMenu.Show(lvTime, e.X, e.Y)

                    ElseIf _activeMode = 4 Then
                        ContactItem.SetPointer(CStr(_copySourceId))
                        AppState.SelectListItem(lvTime, lvTime.FocusedItem.Index)
                        Me.ContactContextMenu.Show(lvTime, e.X, e.Y)
                    End If
                End If
            End If

            ' The status bar shows format string 30131 filled with the item count of lvTime and
            ' the value of lvTime.GetNativeMessageResult.
            Me.SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvTime.Items.Count), CStr(lvTime.GetNativeMessageResult()), ""))

        End Sub

        Private Sub NewAppointmentClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwelfthMenuEntry.Click
            '==============================
            '   Open new appointment form
            '==============================
            AppointmentDb.NewWindow(SelectedDate, "", DateTime.MinValue, DateTime.MinValue, "", "", "", False, "")
        End Sub
        Private Sub OpenSelectedClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThirteenthMenuEntry.Click
            OpenSelectedTimeItem()
        End Sub

        Private Sub DeleteSelectedClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FourteenthMenuEntry.Click
            DeleteSelectedItem()
        End Sub

        ''' <summary>
        ''' The id is resolved the same way as in OpenSelectedTimeItem. In day mode with no focused
        ''' item the method returns without doing anything.
        ''' </summary>
        Private Sub DeleteSelectedItem()
            Dim n As Integer
            Dim appointment As DBAppointment.Item
            Dim message As String


            '------------------------------------------
            '    Determine appointment id
            '------------------------------------------
            If AllDayEvents Or CurrentView = 9 Then
                n = _selectedAppointmentId
            ElseIf DayMode Then
                If lvTime.Items.Count > 0 And lvTime.FocusedItem IsNot Nothing Then
                    ParseItemId(lvTime.FocusedItem.Name, n)
                Else
                    Exit Sub
                End If

            Else
                n = _selectedAppointmentId
            End If

            appointment = New DBAppointment.Item(CStr(n))

            ' A series with a recurrence pattern only shows a warning. Nothing is deleted or
            ' searched.
            If appointment.GetField(DBAppointment.AppointmentFields.AptPattern) <> "" Then
                '--------------------------
                '   BECAUSE: can't delete
                '   appointment series
                '--------------------------
                MsgBox(ResourceStrings.GetString(50149), MsgBoxStyle.Exclamation)

            ElseIf appointment.GetField(DBAppointment.AppointmentFields.AptRecurring) Then
                message = ResourceStrings.GetString(30217) & vbCrLf & """" & CombineSubject(appointment.GetField(DBAppointment.AppointmentFields.AptSubject), appointment.GetField(DBAppointment.AppointmentFields.AptRegarding)) & """" _
                & vbCrLf & vbCrLf & ResourceStrings.GetString(30218) _
                & vbCrLf & ResourceStrings.GetString(30219)

                ' AbortRetryIgnore (2) Or OkCancel (1) gives 3, which is YesNoCancel, with the
                ' second button as the default. Yes passes the id to SearchAppointments with 0. No
                ' deletes only the occurrence on the date from GetOccurrenceDate and plays the
                ' delete sound. Cancel does nothing.
                Select Case MsgBox(message, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question)
                    Case MsgBoxResult.Yes
                        AppointmentIndex.SearchAppointments(CStr(n), 0, "")
                    Case MsgBoxResult.No
                        AppointmentDb.Delete(n, GetOccurrenceDate(n), False)
                        MhtBuilder.PlaySound(WinPIM16.Common.YQSound.SndDelete, 1)
                End Select

            Else
                ' A non-recurring appointment is not deleted here. Its id and combined subject go
                ' to SearchAppointments with -1.
                AppointmentIndex.SearchAppointments(CStr(n), -1, CombineSubject(appointment.GetField(DBAppointment.AppointmentFields.AptSubject), appointment.GetField(DBAppointment.AppointmentFields.AptRegarding)))

            End If
        End Sub
        ''' <summary>
        ''' For a single-day appointment this returns SelectedDate. For a multi-day one it walks
        ''' back through the _dayEntries grid cells toward the day the occurrence began. The span
        ''' comes from the appointment buffer's first and last dates, so that buffer must already
        ''' hold this appointment.
        ''' </summary>
        Private Function GetOccurrenceDate(ByVal appointmentId As Integer) As DateTime
            '---------------------------
            '   Return Selected Date
            '---------------------------
            Dim z As DateTime
            Dim dayNumber, weekNumber, dayIndex As Short
            Dim spanDays As Short, firstIndex As Short
            Dim i, foundIndex As Short

            z = SelectedDate
            If AppointmentIndex.IsMultiDayAppointment Then
                '-----------------------------------------
                '   Starts with selected day
                '-----------------------------------------
                Call ComputeWeekAndDay(SelectedDate, dayNumber, weekNumber)
                ' Maps week and weekday to a flat cell index. For example, week 3, day 4 gives (3
                ' - 1) * 7 + 4 = 18.
                dayIndex = (weekNumber - 1) * 7 + dayNumber
                firstIndex = FindDayIndex(_dayEntries(dayIndex), appointmentId)
                spanDays = DateDiff(DateInterval.Day, AppointmentDb.GetBufferField(DBAppointment.AppointmentFields.AptFirstDate), AppointmentDb.GetBufferField(DBAppointment.AppointmentFields.AptLastDate))

                For i = 1 To spanDays
                    '---------------------------------------------------
                    '   Subtract i days to find aptid in previous days
                    '   Leave if previous day did not contain the apt
                    '---------------------------------------------------
                    foundIndex = FindDayIndex(_dayEntries(dayIndex - i), appointmentId)
                    ' The walk stops at the first earlier cell without the appointment. The date
                    ' moves back only to cells whose FindDayIndex value equals the selected cell's
                    ' value.
                    If foundIndex = 0 Then
                        Exit For
                    ElseIf firstIndex = foundIndex Then
                        z = (SelectedDate).AddDays(-i)
                    End If
                Next
            End If

            Return z

        End Function


        ''' <summary>
        ''' Finds the tab directly before the appointment id followed by a comma, then reads the
        ''' number between the last comma before that tab and the tab itself. It returns that number
        ''' plus 1, or 0 when the id is absent. For example, in ",3" &amp; vbTab &amp; "57,"
        ''' searching 57 reads 3 and returns 4, so a stored 0 still comes back as a nonzero 1.
        ''' </summary>
        Private Function FindDayIndex(ByVal entryList As String, ByVal appointmentId As Integer) As Short
            Dim position As Short
            Dim d1, d2 As Short
            Dim z As String

            '----------------------------------------------------------------------------------------
            '   Looks in a header string with tokens for the token <appointmentId>
            '     vbtab <apt>, <days>
            '----------------------------------------------------------------------------------------
            z = entryList
            position = InStr(z, vbTab & appointmentId & ",")
            If position > 0 Then
                '-----------------------------------------------------
                '   First find tab then find backwards for ,
                '      Value between them is days
                '-----------------------------------------------------
                position = InStr(position, z, vbTab)
                ' When no comma precedes the tab, d1 is 0 and the text from the start of the
                ' string up to the tab is read.
                d1 = InStrRev(z, ",", position)
                d2 = Mid(z, d1 + 1, (position - d1) - 1)
                d2 += 1
            End If

            Return d2


        End Function

        ''' <summary>
        ''' Writes the appointment chosen in the day menu as an .ics file into the resource
        ''' directory, then opens a new mail with that file attached. Nothing happens in read-only
        ''' mode.
        ''' </summary>
        Private Sub ExportSelectedAppointment(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StripMenuItem02.Click
            Dim z, filePath As String
            Dim appointment As DBAppointment.Item

            If IsReadOnly() Then Exit Sub
            appointment = New DBAppointment.Item(CStr(_selectedAppointmentId))

            filePath = GetResourceDirectory()

            '---------------------------------
            '   Export as .ics in the folder
            '   ResourceDirectory
            '---------------------------------
            z = MhtBuilder.GetValidFileName(CombineSubject(appointment.GetField(DBAppointment.AppointmentFields.AptSubject), appointment.GetField(DBAppointment.AppointmentFields.AptRegarding)), filePath)

            ' The directory and file name are joined directly, so GetResourceDirectory has to end
            ' with a path separator.
            filePath = filePath & z & ".ics"
            AppointmentDb.ExportICS(appointment, filePath, True, True)

            '---------------------------------
            '   Open mail with attachment
            '---------------------------------
            z = "subject=" & ResourceStrings.GetString(32052) & ": " & CombineSubject(appointment.GetField(DBAppointment.AppointmentFields.AptSubject), appointment.GetField(DBAppointment.AppointmentFields.AptRegarding))
            ' The new mail window receives a query-style string of subject=...&attach=path.
            z = z & "&attach=" & filePath
            MailDb.NewWindow(z, 0, False, Nothing)

        End Sub

        ''' <summary>
        ''' The menu strings are loaded only while the first entry's text is still numeric.
        ''' </summary>
        Private Sub UpdateTimeMenuState(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DayMenu.Opening

            If IsNumeric(TwelfthMenuEntry.Text) Then
                MhtBuilder.ResourceLoadMenuStrings(Me.DayMenu)
            End If

            '---------------------------
            '   Set menu items enabled
            '---------------------------
            FourteenthMenuEntry.Enabled = (_selectedAppointmentId <> 0)
            ThirteenthMenuEntry.Enabled = (_selectedAppointmentId <> 0)
            FifteenthMenuEntry.Enabled = (_selectedAppointmentId <> 0)
            SixteenthMenuEntry.Enabled = (_selectedAppointmentId <> 0)
            StripMenuItem02.Enabled = (_selectedAppointmentId <> 0)

            ' Loads the appointment buffer for the chosen id, which GetBufferField then reads.
            AppointmentDb.GetBuffer(_selectedAppointmentId)

            AppointmentMenuItem.Visible = AppointmentDb.GetBufferField(DBAppointment.AppointmentFields.AptFirstReference) <> "" And _selectedAppointmentId > 0
            ToolStripSeparatorThree.Visible = AppointmentDb.GetBufferField(DBAppointment.AppointmentFields.AptFirstReference) <> "" And _selectedAppointmentId > 0
        End Sub

        ''' <summary>
        ''' The status entry is shown only in mail view 13 when a folder node is selected and that
        ''' node's selected image key is MAIL_SENT.
        ''' </summary>
        Private Sub UpdateMailMenuState(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenu.Opening
            Dim z As Boolean

            If IsNumeric(StripMenuItem03.Text) Then
                MhtBuilder.ResourceLoadMenuStrings(Me.ContextMenu)
            End If

            z = (CurrentView = 13)
            If tvMail.SelectedNode Is Nothing Then
                z = False
            Else
                z = z And tvMail.SelectedNode.SelectedImageKey = "MAIL_SENT"
            End If

            StatusMenuItem.Visible = z

        End Sub

        ''' <summary>
        ''' In view 13 the mail id is taken from lvMail's focused item, which must exist. The search
        ''' text is passed only when the selected node is the search node. In other views the id
        ''' comes from _currentMailId, which the right-click in lvTime set.
        ''' </summary>
        Private Sub OpenMailItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StripMenuItem03.Click

            If CurrentView = 13 Then
                MailDb.Show(CInt(lvMail.FocusedItem.Tag), False, CStr(IIf(tvMail.SelectedNode IsNot Nothing AndAlso tvMail.SelectedNode.Name = "search", SearchText, "")))

            Else
                MailDb.Show(_currentMailId, False, "")

            End If
        End Sub

        ''' <summary>
        ''' Uses the same source split as OpenMailItem. Only view 13 passes GetDocumentPath; other
        ''' views pass an empty path. The Boolean argument False makes this a reply to the sender
        ''' only.
        ''' </summary>
        Private Sub ReplyToMail(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplyMenuEntry.Click

            If CurrentView = 13 Then
                MailDb.Reply(CInt(lvMail.FocusedItem.Tag), False, GetDocumentPath())
            Else
                MailDb.Reply(_currentMailId, False, "")
            End If

        End Sub

        ''' <summary>
        ''' Identical to ReplyToMail except that True is passed to reply to all.
        ''' </summary>
        Private Sub ReplyAllToMail(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplyAllMenuEntry.Click

            If CurrentView = 13 Then
                MailDb.Reply(CInt(lvMail.FocusedItem.Tag), True, GetDocumentPath())
            Else
                MailDb.Reply(_currentMailId, True, "")
            End If
        End Sub

        ''' <summary>
        ''' Uses the same view 13 split for the id and path as the reply handlers.
        ''' </summary>
        Private Sub ForwardMail(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardMenuEntry.Click

            If CurrentView = 13 Then
                MailDb.Forward(CInt(lvMail.FocusedItem.Tag), GetDocumentPath(), True)
            Else
                MailDb.Forward(_currentMailId, "", True)
            End If
        End Sub

        ''' <summary>
        ''' Exports mails into the resource directory and opens a new mail with the exported paths
        ''' as attachments.
        ''' </summary>
        Private Sub AttachSelectedMail(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachMenuEntry.Click
            Dim z As String
            Dim folder As String
            Dim exported As String
            Dim n As Integer
            '---------------------------
            '   SEND SELECTED AS ATTACHMENT
            '---------------------------
            folder = GetResourceDirectory()

            '-----------------------------------------------------------
            '   Export in the folder ResourceDirectory
            '-----------------------------------------------------------
            If CurrentView <> 13 Then
                z = MailExporter.ExportMail(_currentMailId, folder, "")
            Else
                ' Each selected mail is exported, and the paths are joined with a null character.
                ' For example, two selections give pathA, a null character, then pathB. With no
                ' selection z stays Nothing, and the mail opens with an empty attach value.
                For n = 0 To lvMail.Items.Count - 1
                    If lvMail.Items(n).Selected Then
                        exported = MailExporter.ExportMail(CInt(lvMail.Items(n).Tag), folder, "")
                        If z = "" Then
                            'skip
                        Else
                            z = z & vbNullChar
                        End If
                        z = z & exported

                    End If
                Next
            End If

            MailDb.NewWindow("attach=" & z, 0, False, Nothing)
        End Sub

        ''' <summary>
        ''' Despite the name, this runs the Mark menu command by calling MarkSelectedMails with
        ''' False.
        ''' </summary>
        Private Sub ReloadPlanList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkMenuEntry.Click
            Call MarkSelectedMails(False)
        End Sub

    End Class

End Namespace

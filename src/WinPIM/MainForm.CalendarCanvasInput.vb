' Handles the delete key action, mouse presses, double-clicks and drag-and-drop on the planner's
' calendar canvas, and turns dates and pointer positions into day cells and calendar entries. A
' mouse press stores the pointer position in _lastMouseX/_lastMouseY. HitTestCalendar reads those
' fields rather than taking a point, so a double-click is resolved against the position stored by
' the press before it. HitTestCalendar gets cell geometry from GetDayCellBounds and
' GetWeekdayCellBounds, and reads the per-day entry strings in _dayEntries through
' ExtractTagValue. For IMAP folders, the mail deletion fills _imapHost, _imapFolder and
' _pendingUids before starting RunImapMove or RunImapCopy on a background thread.
Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

#Region " Processing actions "

    ''' <summary>
    ''' Deletes what is selected. In mail navigation (13) it acts on the messages selected in
    ''' lvMail, unless the tree has focus on a folder node, in which case it removes that folder. In
    ''' any other navigation it moves the item in _currentMailId to Trash and refreshes the address
    ''' tree.
    ''' </summary>
    Private Sub HandleEnterKeyAction()

        If AppState.CurrentNavigation = 13 Then
            AppState.MailClass.CheckChange_MailNote()

            ' Both operands of And are evaluated, so a node must be selected in tvMail whenever
            ' this runs, even when the tree has no focus.
            If Not (tvMail.Focused And tvMail.SelectedNode.ImageKey = "FOLDER") Then

                ' Comma-separated row ids of the selected messages; an empty list means there is
                ' nothing to delete.
                Dim listIDS As String = AppState.GetSelectedId(lvMail, "")

                If listIDS = "" Then
                    Exit Sub
                End If

                ' Messages already in the deleted folder are passed to CanOpenFolder with -1
                ' instead of being moved to Trash.
                If tvMail.SelectedNode.Name = "deleted" Or AppState.InDeletedFolder Then
                    AppState.MailList.CanOpenFolder(listIDS, -1, "")
                Else

                    ' Builds the body of a quoted SQL IN list: quotes are doubled, then each comma
                    ' becomes ','. For example 12,15 becomes 12','15, which the statements below
                    ' wrap as ('12','15').
                    listIDS = Replace(Replace(listIDS, "'", "''"), ",", "','")

                    If tvMail.SelectedNode.Name Like "folder_*" Then

                        ' IMAP account folders: the account number, its mapped trash folder and
                        ' the UIDs of the selected rows are placed in fields before a background
                        ' thread is started.
                        _imapFolderId = AppState.MailList.GetAccountNumber(Nothing)

                        _imapFolder = AppState.GetPreference("MailAccount" & CStr(_imapFolderId), "Map_deleted", "")
                        Dim xDBFrom As WinPIM16.DBDirect = AppState.MailClass
                        Dim xHash As String = xDBFrom.Query("select UID from main where ROWID in ('" & listIDS & "')")
                        ' Query returns the UIDs separated by null characters; they are rejoined
                        ' with commas.
                        xHash = Replace(xHash, vbNullChar, ",")

                        ' Skips 'folder_', the account digits and one more character. For account
                        ' 3 and node name folder_3/INBOX, Mid starts at position 10 and yields
                        ' INBOX.
                        _imapHost = Mid(tvMail.SelectedNode.Name, 9 + _imapFolderId.ToString.Length)
                        _pendingUids = xHash

                        ' True when no trash folder is mapped, or when the node name ends with /
                        ' plus the mapped folder, meaning the user is already in the mapped trash
                        ' folder; only this case asks for confirmation.
                        If Not (_imapFolder <> "" And Not "/" & _imapFolder = Microsoft.VisualBasic.Right(tvMail.SelectedNode.Name, Len(_imapFolder) + 1)) Then

                            Dim result As Int16
                            result = MsgBox(ResourceStrings.GetText(60019), MsgBoxStyle.OkCancel)
                            If result = MsgBoxResult.Ok Then

                                'Move Local Mail Folder
                                Dim x_Thread_Local As New System.Threading.Thread(AddressOf RunImapMove)
                                ' The thread is started and the local rows are moved to Trash at
                                ' once; nothing here waits for the thread to finish.
                                x_Thread_Local.Start()
                                xDBFrom.Move(listIDS, AppState.MailClass.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Trash), "")

                            End If

                        Else

                            ' A trash folder is mapped and this is a different folder: the copy
                            ' runs on a thread while the local rows are deleted straight away.
                            Dim x_Thread As New System.Threading.Thread(AddressOf RunImapCopy)
                            x_Thread.Start()

                            xDBFrom.Execute("delete from [Main] where ROWID in ('" & listIDS & "')", False)

                        End If

                    Else
                        ' Non-IMAP folders: the selected rows go to the Trash folder.
                        CType(AppState.MailClass, WinPIM16.DBDirect).Move(listIDS, AppState.MailClass.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Trash), "")

                    End If
                End If
                ' end delete mail
                Call UpdateTitle()

            Else

                ' Folder removal. IMAP folders need a Yes/No confirmation, and any answer other
                ' than No proceeds.
                If tvMail.SelectedNode.Name Like "folder_*" Then

                    Dim xFldName As String = ResourceStrings.FormatText(30184, tvMail.SelectedNode.Text, ResourceStrings.GetText(20403), "")
                    Dim nReturn As Integer = MsgBox(xFldName, MsgBoxStyle.YesNo + MsgBoxStyle.Question)

                    If Not nReturn = vbNo Then

                        Dim idFolder As String = AppState.MailList.GetSelectedFolderName()

                        ' The visibility setting is saved, the folder's own row (ROWID taken from
                        ' the node's Tag) is deleted and the node is removed only after
                        ' DeleteLocalMail succeeds. A failure leaves the tree as it was.
                        If Not FolderValidator.DeleteLocalMail(idFolder, AppState.MailList.GetAccountNumber(Nothing)) Then

                            MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                            Exit Sub

                        Else
                            AppState.MailList.SaveFolderVisibility(AppState.MailList.GetAccountNumber(Nothing), idFolder, "")
                            CType(AppState.MailClass, WinPIM16.DBDirect).Execute("delete from [Main] where ROWID='" & Replace(CStr(tvMail.SelectedNode.Tag), "'", "''") & "'", True)
                            AppState.MhtBuilder.PlaySound(WinPIM16.Common.YQSound.SND_RECYCLE, 1)
                            tvMail.SelectedNode.Remove()

                        End If
                    Else
                        Exit Sub

                    End If

                Else

                    ' Other folders: the node is removed only when CanOpenFolder returns True. The
                    ' label passed is the node text without its group suffix, followed by a
                    ' resource string.
                    Dim sMessage As String = " " & ResourceStrings.GetText(20403)

                    If AppState.MailList.CanOpenFolder(CStr(tvMail.SelectedNode.Tag), -1, StripGroupSuffix(tvMail.SelectedNode.Text) & sMessage) Then tvMail.SelectedNode.Remove()

                End If
            End If
        Else
            ' Outside mail navigation only the single item in _currentMailId is moved.
            CType(AppState.MailClass, WinPIM16.DBDirect).Move(CStr(_currentMailId), AppState.MailClass.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Trash), "")
            Call RefreshCurrentTreeview_Address()

        End If

    End Sub

#End Region

#Region " Drag-and-Drop "


    ''' <summary>
    ''' All-day mode is handled by HandleDragDrop. Otherwise the screen point is converted to canvas
    ''' coordinates and the date under it is stored in _copyDate. A drag that did not come from
    ''' lvPlan opens DropContextMenu at that point, while items from lvPlan are scheduled on that
    ''' date directly.
    ''' </summary>
    Private Sub OnPlanDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CalendarCanvas.DragDrop
        If AllDayEvents Then
            HandleDragDrop(sender, e, False)
            Exit Sub
        End If

        Dim p As New System.Drawing.Point(e.X, e.Y)
        p = CalendarCanvas.PointToClient(p)
        _copyDate = GetDateAt(p.X, p.Y, True)

        ' TaskDrop
        If Not lvPlan.Focused Then
            DropContextMenu.Show(CalendarCanvas, p)

        Else
            Call ScheduleDroppedItems(lvPlan, _copyDate)
        End If

        ' Clears the drag and click flags that a mouse press may have set.
        _pendingDrag = False
        _pendingClick = False
    End Sub

    ''' <summary>
    ''' Wired to DragEnter, and OnPlanDragEnter forwards DragOver here, so both events run this
    ''' logic. It does nothing while locked.
    ''' </summary>
    Private Sub OnPlanDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CalendarCanvas.DragEnter
        If IsLocked Then Exit Sub

        If AllDayEvents Then

            '------------------------------------------------------------------------
            ' Start of scrolling
            '------------------------------------------------------------------------

            Dim p As New System.Drawing.Point(e.X, e.Y)
            p = CalendarCanvas.PointToClient(p)

            ' Auto-scroll. When the pointer is within one _layout.Minor of the bottom of
            ' ContentSplit.Panel2 (after subtracting the scroll offset) and the bar is not at its
            ' maximum, UpdateTimer is enabled with Tag DOWN.
            If (ContentSplit.Panel2.Height - (p.Y - DayScrollBar.Value)) < _layout.Minor And DayScrollBar.Value <> DayScrollBar.Maximum Then
                UpdateTimer.Tag = "DOWN"
                UpdateTimer.Enabled = True
            End If

            ' Likewise, within one _layout.Minor of the top, and while the bar is above zero, it
            ' is enabled with Tag UP.
            If p.Y - DayScrollBar.Value < _layout.Minor And p.Y - DayScrollBar.Value >= 0 And DayScrollBar.Value > 0 Then
                UpdateTimer.Tag = "UP"
                UpdateTimer.Enabled = True
            End If
            '------------------------------------------------------------------------
            ' End of scrolling
            '------------------------------------------------------------------------
        End If


        ' A drag while lvPlan is not focused is treated as a move. From a focused lvPlan, only
        ' data in the ListViewItem array format is accepted, as a copy.
        If Not lvPlan.Focused Then
            e.Effect = DragDropEffects.Move
        Else
            If Not e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Copy
            End If
        End If

    End Sub

    Private Sub OnPlanDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CalendarCanvas.DragOver
        OnPlanDragOver(sender, e)
    End Sub

    ''' <summary>
    ''' Opens the item under the pointer. DateTime.MinValue equals Nothing for a Date, so
    ''' HitTestCalendar falls back to SelectedDate and uses the position saved by the preceding
    ''' press. On empty space in calendar navigation (7) a new appointment window opens for
    ''' SelectedDate. Otherwise the returned type picks the viewer: 1 appointment, 2 task, 3 mail, 4
    ''' contact, 5 note.
    ''' </summary>
    Private Sub OnCalendarDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iType As Short

        If IsLocked Then Exit Sub

        If AllDayEvents Then
            HandleMouseUpAction(sender, e, False)
            Exit Sub
        End If

        Dim iTag As Integer = HitTestCalendar(DateTime.MinValue, iType)

        If iTag = 0 Then
            If AppState.CurrentNavigation = 7 Then
                AppState.DateClass.NewWindow(SelectedDate, "", DateTime.MinValue, DateTime.MinValue, "", "", "", False, "")
            End If
        Else
            Select Case iType
                Case 1
                    AppState.AppointmentIndex.ShowAppointment(iTag, 0, SelectedDate, False)
                Case 2
                    AppState.TaskList.ShowEntry(iTag, False)
                Case 3
                    AppState.MailClass.Show(iTag, False, "")
                Case 4
                    AppState.AddressClass.Show(iTag, False, "", "")
                Case 5
                    AppState.NoteClass.Show(iTag, False, "", "")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' A single press selects a date and may arm a drag; a left press with Clicks = 2 goes to
    ''' OnCalendarDoubleClick instead.
    ''' </summary>
    Private Sub OnCalendarMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CalendarCanvas.MouseDown
        Dim bytStyle As Short
        Dim dtCell As System.Drawing.Rectangle

        ' Focus first moves off the canvas; the single-press path sets ActiveControl back to
        ' CalendarCanvas at its end.
        If HeaderPanel.Visible Then
            HeaderPanel.Focus()
        ElseIf DayScrollBar.Visible Then
            DayScrollBar.Focus()
        End If

        If e.Clicks <> 2 Then
            If IsLocked Then Exit Sub

            If AllDayEvents Then
                HandleMouseDown(sender, e, False)
                Exit Sub
            End If

            Dim dtVal As Date
            Dim bytClick As Short

            ' MouseButtons.Left is 1048576, so this yields 1 for left, 2 for right and 4 for
            ' middle.
            bytClick = CShort(e.Button \ 1048576)

            dtVal = GetDateAt(e.X, e.Y, _showAdjacentDays)

            ' GetDateAt gives Nothing when the point lies on no day, which skips date selection;
            ' the pointer position is still recorded below.
            If dtVal <> Nothing Then

                If Not IsWeekView Then
                    ShowDate(dtVal, 0)
                Else
                    ShowDate2(dtVal)
                End If

                If AppState.CurrentNavigation = 7 Then
                    ' The New Appointment hot spot is the 16-by-8 pixel area at the cell's
                    ' bottom-right corner, tested inclusively from Right-15 to Right+1 and from
                    ' Bottom-7 to Bottom+1.
                    Call GetDayCellBounds(dtVal, dtCell)
                    ' Test if click on New Appointment button
                    If (e.X >= dtCell.Right - 16 + 1) And (e.X <= dtCell.Right + 1) And (e.Y >= dtCell.Bottom - 8 + 1) And (e.Y <= dtCell.Bottom + 1) Then

                        ' OnFormLoad3 runs only when the day's entries do not fit. The month view
                        ' needs one Minor per entry plus one more, the week view one per entry;
                        ' for 3 entries and Minor 15 that is 60 and 45 pixels.
                        Dim allDates = Split(AppState.AppointmentIndex.GetCombinedDayList(dtVal, DateTime.MinValue), ",")

                        If Not IsWeekView Then
                            If dtCell.Bottom - dtCell.Top < (UBound(allDates) + 2) * _layout.Minor Then
                                OnFormLoad3(sender, e)
                            End If
                        Else
                            If dtCell.Bottom - dtCell.Top < (UBound(allDates) + 1) * _layout.Minor Then
                                OnFormLoad3(sender, e)
                            End If
                        End If

                    End If
                End If
            End If

            ' These must be stored before HitTestCalendar is called, since it reads them instead
            ' of taking the point.
            _pendingClick = False
            _lastMouseX = e.X
            _lastMouseY = e.Y

            ' A left press on an entry that is not a task (type 2) arms _pendingDrag.
            If bytClick = 1 Then
                If HitTestCalendar(dtVal, bytStyle) <> 0 AndAlso bytStyle <> 2 Then
                    _pendingDrag = True
                End If
            End If

            Me.ActiveControl = CalendarCanvas

        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
            OnCalendarDoubleClick(sender, e)
        End If

    End Sub

#End Region


#Region " Display "
    Private Sub GetDayCellBounds(ByVal dtDate As Date, ByRef rectCell As System.Drawing.Rectangle)
        ' Convert a date & hour into a rectangle on the current display
        Dim iColumn, iLine As Short

        If IsWeekView Then

            rectCell = GetWeekdayCellBounds(dtDate)
            rectCell.Height -= _layout.Minor ' Chevauchement des rendez-vous

        Else
            ComputeWeekAndDay(dtDate, iColumn, iLine)

            rectCell.X = _gridLeft + ((iColumn - 1) * _columnWidth) + 2
            rectCell.Y = _gridTop + _layout.Minor + ((iLine - 1) * _rowHeight)

            rectCell.Width = (_columnWidth - 4)
            rectCell.Height = (_rowHeight - HeaderHeight - 8)

        End If

        ' Both layouts move down one more Minor without reducing Height, so the bottom edge moves
        ' down too.
        rectCell.Y += _layout.Minor

    End Sub

    ''' <summary>
    ''' Week view lays the days out Monday first, in two columns of three rows. Monday to Wednesday
    ''' are on the left and Thursday to Saturday on the right. Sunday sits on the right, starting
    ''' halfway down the third row. Saturday and Sunday each lose half a row of height so that they
    ''' share that third row.
    ''' </summary>
    Private Function GetWeekdayCellBounds(ByVal dtDate As Date) As System.Drawing.Rectangle
        Dim iLine As Short
        iLine = Weekday(dtDate, FirstDayOfWeek.Monday)

        Select Case iLine
            Case 1, 2, 3
                GetWeekdayCellBounds.X = _gridLeft
                GetWeekdayCellBounds.Y = _gridTop + ((iLine - 1) * _rowHeight)

            Case 4, 5, 6
                GetWeekdayCellBounds.X = _gridLeft + 1 + _columnWidth
                GetWeekdayCellBounds.Y = _gridTop + ((iLine - 4) * _rowHeight)

            Case 7
                GetWeekdayCellBounds.X = _gridLeft + 1 + _columnWidth
                GetWeekdayCellBounds.Y = _gridTop + 2.5 * _rowHeight

        End Select
        GetWeekdayCellBounds.Width = (_columnWidth - 1)
        GetWeekdayCellBounds.Height = (_rowHeight - 4)

        ' Correspond à Samedi et dimanche
        If iLine > 5 Then
            GetWeekdayCellBounds.Height = GetWeekdayCellBounds.Height - _rowHeight / 2
        End If

    End Function

    ''' <summary>
    ''' Returns the id of the entry under the last recorded mouse position on the given day, or on
    ''' SelectedDate when no day is given, and sets iType to its kind. It returns 0 when nothing is
    ''' hit or outside calendar navigation (7). iType is set only when an entry is found.
    ''' </summary>
    Private Function HitTestCalendar(Optional ByVal dtDate As Date = Nothing, _
                                     Optional ByRef iType As Short = 0) As Integer
        'New Object
        Dim iCellPosition As Short

        'To select element
        Dim motif, iElement As Short
        Dim iElContent As Single
        Dim iCol, iLine As Short
        Dim strRecup As String
        Dim rectCell As System.Drawing.Rectangle

        If AppState.CurrentNavigation = 7 Then
            Dim DtAppo As Date
            If dtDate = Nothing Then
                DtAppo = SelectedDate
            Else
                DtAppo = dtDate
            End If
            GetDayCellBounds(DtAppo, rectCell)

            iCellPosition = Weekday(DtAppo, FirstDayOfWeek.Monday)

            If dtDate = Nothing Then
                ComputeWeekAndDay(SelectedDate, iCol, iLine)
            Else
                ComputeWeekAndDay(dtDate, iCol, iLine)
            End If

            motif = (iLine - 1) * 7 + iCol

            ' Each day string holds comma, index, tab, tag for every entry, closed by a comma; the
            ' outer commas are stripped before splitting. An empty day leaves strRecup empty and
            ' returns 0.
            If _dayEntries(motif) <> "" Then
                strRecup = Mid(_dayEntries(motif), 2, Len(_dayEntries(motif)) - 2)
            End If


            Dim cAllData() As String

            Dim intLine As String
            Dim intTextHeight As Integer
            Dim sizDimension As System.Drawing.SizeF

            If strRecup = "" Then Exit Function

            cAllData = Split(strRecup, ",")


            ' Several entries, or a single entry whose index is not 0: each entry takes one
            ' Minor-high line, and the line under the pointer is picked.
            If Not (UBound(cAllData) = 0 And InStr(1, _dayEntries(motif), ",0" & vbTab) > 0) Then
                ' If not message
                If _lastMouseX >= rectCell.Left And _lastMouseX <= rectCell.Right Then

                    If _lastMouseY >= rectCell.Top And _lastMouseY <= rectCell.Bottom Then

                        If Not IsWeekView Then
                            ComputeWeekAndDay(DtAppo, iCol, iLine)
                            iElContent = iLine
                            iElement = (_lastMouseY - _gridTop - _layout.Minor - (iElContent - 1) * _rowHeight) \ _layout.Minor
                        Else
                            Select Case iCellPosition
                                Case 1, 2, 3
                                    iElContent = iCellPosition
                                Case 4, 5, 6
                                    iElContent = iCellPosition - 3
                                Case 7
                                    ' Sunday starts halfway down the third row, matching
                                    ' GetWeekdayCellBounds.
                                    iElContent = 3.5
                            End Select
                            iElement = (_lastMouseY - _gridTop - ((iElContent - 1) * _rowHeight)) \ _layout.Minor
                        End If
                    End If

                    ' Line numbers start at 1 and map to entry index line-1. A pointer outside the
                    ' cell leaves iElement at 0, so nothing is hit.
                    If InStr(1, _dayEntries(motif), "," & CStr((iElement - 1)) & vbTab) > 0 And iElement > 0 Then
                        HitTestCalendar = iElement
                    End If
                End If
            Else

                ' A lone entry with index 0 may wrap over several lines, so its text is loaded to
                ' measure how tall it is drawn.
                Dim xLineType As String
                xLineType = ExtractTagValue(_dayEntries(motif), 0)

                If Not xLineType Like "M_*" Then
                    If Not xLineType Like "T_*" Then
                        If xLineType Like "CT_*" Then
                            AppState.AddressList.SelectEntry(CInt(Mid(xLineType, 4)))
                            intLine = AppState.AddressList.GetDisplayLabel(CStr(AppState.AddressList.GetEntryField(WinPIM16.DBContact.ContactFields.Title)), CStr(AppState.AddressList.GetEntryField(WinPIM16.DBContact.ContactFields.Company)))
                        ElseIf xLineType Like "D_*" Then
                            AppState.NoteList.SelectEntry(CInt(Mid(xLineType, 3)))
                            intLine = CStr(AppState.NoteList.GetEntryField(WinPIM16.DBNote.NoteFields.Subject))

                        Else
                            ' Tags with no prefix are appointment ids.
                            AppState.DateClass.GetBuffer(CInt(xLineType))

                            If Not IsWeekView Then
                                intLine = IIf(AppState.DateClass.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.StartTime) <> System.DateTime.MinValue, (AppState.DateClass.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.StartTime).ToShortTimeString & " "), "") & AppState.AppointmentIndex.GetAppointmentLabel()
                            Else
                                intLine = AppState.DateClass.DisplayTime(AppState.DateClass.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.StartTime), AppState.DateClass.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.EndTime), "", False) & " " & AppState.AppointmentIndex.GetAppointmentLabel()
                            End If


                        End If
                    Else
                        AppState.TaskList.SelectEntry(CInt(Mid(xLineType, 3)))
                        intLine = CStr(AppState.TaskList.GetEntryField(WinPIM16.DBTask.TaskFields.Subject))
                    End If
                Else
                    AppState.MailList.SelectEntry(CInt(Mid(xLineType, 3)))
                    intLine = CStr(AppState.MailList.GetEntryField(WinPIM16.DBMail.EMailFields.Subject))

                End If

                ' The hit height is the wrapped text height plus 2, at least _layout.Major and at
                ' most the cell height minus 1, measured down from the cell top.
                sizDimension = _bufferGraphics.MeasureString(intLine, DayFont, CInt(_columnWidth - 7))
                intTextHeight = CInt(sizDimension.Height)
                intTextHeight = Math.Max(_layout.Major, intTextHeight + 2)
                intTextHeight = Math.Min(intTextHeight, rectCell.Bottom - rectCell.Top - 1)

                If _lastMouseX >= rectCell.Left And _lastMouseX <= rectCell.Right Then
                    If _lastMouseY >= rectCell.Top And _lastMouseY <= rectCell.Top + intTextHeight Then
                        HitTestCalendar = 1
                    End If
                End If

            End If

        End If


        ' The hit line becomes an entry index. The tag prefix gives the kind (T_ task 2, M_ mail
        ' 3, CT_ contact 4, D_ note 5, none appointment 1), and the digits after the prefix are
        ' returned. Like matches from the start of the string, so CT_ tags are not taken as T_.
        If HitTestCalendar > 0 Then
            strRecup = ExtractTagValue(_dayEntries(motif), CShort(HitTestCalendar - 1))

            If strRecup = "" Then
                HitTestCalendar = 0
            Else
                If strRecup Like "T_*" Then
                    iType = 2
                ElseIf strRecup Like "M_*" Then
                    iType = 3
                ElseIf strRecup Like "CT_*" Then
                    iType = 4
                ElseIf strRecup Like "D_*" Then
                    iType = 5
                Else
                    iType = 1
                End If

                If iType <= 1 Then
                    HitTestCalendar = CInt(strRecup)
                ElseIf iType = 4 Then
                    HitTestCalendar = CInt(Mid(strRecup, 4))
                Else
                    HitTestCalendar = CInt(Mid(strRecup, 3))
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Returns the tag that follows comma, iIndex, tab in sTags, up to the next comma. For entries
    ''' stored as comma, 0, tab, 42, comma, 1, tab, T_7, comma, index 1 returns T_7. Each tag must
    ''' be followed by a comma. An absent index leaves the result Nothing, which callers compare
    ''' equal to an empty string.
    ''' </summary>
    Private Function ExtractTagValue(ByVal sTags As String, ByVal iIndex As Short) As String
        Dim iPosition As Short

        iPosition = InStr(1, sTags, "," & iIndex & vbTab)

        If iPosition > 0 Then
            iPosition = InStr(iPosition, sTags, vbTab)
            ExtractTagValue = Mid(sTags, iPosition + 1, InStr(iPosition, sTags, ",") - iPosition - 1)
        End If

    End Function

#End Region

End Class
End Namespace

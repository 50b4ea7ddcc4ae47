' Draws multi-day appointment bars across the week rows of the calendar grid, decides which
' entries a day cell may show, and builds day tooltips and lunar labels; the same partial class
' also wires task and mail ribbon buttons. DrawDayCells maps dates to grid cells through
' ComputeWeekAndDay and GetDayCellBounds. It records each bar's row in _dayEntries and the
' buffer's day lists, so that later entries on those days can be placed around it. It reads
' whichever appointment AppState.Buffer currently holds, which CanShowAppointment loads as a side
' effect. Mail handlers pass work to AppState.Mail and AppState.MailView, and database status
' events are moved onto the UI thread before the status is updated.
Imports WinPIM16
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Generic variables"
#End Region

#Region "Designer Variables"
#End Region

#Region "Calendar functions"
    ''' <summary>
    ''' Draws appointment sStr from dDrawDate to its last visible day, one bar segment per week row.
    ''' Start and end come from the record loaded in AppState.Buffer, so that record must be
    ''' appointment sStr.
    ''' </summary>
    Private Sub DrawDayCells(ByRef objGDI As Graphics, ByVal sStr As String, ByVal dDrawDate As Date)
        Dim nFirstDay, nWeekMark, nLastDay, nDaySub As Int16
        Dim drawRect As Rectangle
        Dim nWeekCount As Int16
        Dim nBoolStop As Boolean

        Dim tsTempDate As Date = CDate(AppState.Buffer.GetBufferField(DBAppointment.AppointmentFields.dtmEnd))
        Dim dLastDate As Date = tsTempDate.Date
        tsTempDate = CDate(AppState.Buffer.GetBufferField(DBAppointment.AppointmentFields.dtmStart))
        ' Nothing is drawn unless CalendarCount reports at least 1 for the start-to-end span.
        Dim nDayCount As Integer = AppState.CalendarCount(tsTempDate.Date, dLastDate)
        If nDayCount >= 1 Then
            Dim nRow As Int16
            Dim nStartPos, nMark, nHeight As Integer

            ' find the last visible day of the appointment
            Dim dEndDate As Date = dDrawDate.AddDays(nDayCount)
            ' The candidate end is the draw date plus the count, but never later than the
            ' appointment's own end date.
            If dEndDate > dLastDate Then dEndDate = dLastDate
            Do
                Dim sEntries As String = AppState.AppointmentIndex.GetDayEntries(dEndDate, _anchorDate2)
                ' An appointment's entries in a day list are comma separated and end with two
                ' spaces, so matching a comma, the id and two spaces keeps id 12 from matching
                ' inside 123 or 312.
                If InStr("," & sEntries, "," & sStr & "  ") > 0 Then Exit Do
                ' Each time the walk steps back from a day later than _anchorDate2, nBoolStop is
                ' set; the last segment is then drawn with its final flag off.
                If dEndDate > _anchorDate2 Then nBoolStop = True
                dEndDate = dEndDate.AddDays(-1)
                ' The walk also stops on reaching the draw date, or when it passes 42 days either
                ' side of _anchorDate2, so it cannot run without bound.
                If dEndDate = dDrawDate Then Exit Do
                If dEndDate >= _anchorDate2.AddDays(42) Then
                    dEndDate = _anchorDate2.AddDays(42)
                    Exit Do
                End If
                If dEndDate <= _anchorDate2.AddDays(-42) Then
                    dEndDate = _anchorDate2.AddDays(-42)
                    Exit Do
                End If
            Loop
            ' nLastDay is the grid column (1-7) and nWeekCount the week row of the end date; the
            ' loop below stops at that row.
            Call ComputeWeekAndDay(dEndDate, nLastDay, nWeekCount)

            ' draw one bar per week row
            Do
                Call GetDayCellBounds(dDrawDate, drawRect)
                nRow = GetEntryRow(dDrawDate, sStr)
                ' Each bar sits nRow slots of _layout.Minor pixels below the cell top. If less
                ' than one bar height (_layout.Major) remains in the cell, drawing stops and
                ' nothing more is recorded.
                nStartPos = drawRect.Top + nRow * _layout.Minor
                If drawRect.Bottom - nStartPos < _layout.Major Then Exit Sub

                Call ComputeWeekAndDay(dDrawDate, nFirstDay, nWeekMark)
                ' Rows before the last run to column 7; the last row runs to nLastDay. For
                ' example, with nFirstDay 3 and nLastDay 5 the width is 3 column widths minus 4
                ' pixels.
                If nWeekMark <> nWeekCount Then
                    nMark = CInt((7 - nFirstDay + 1) * _columnWidth - 4.0F)
                Else
                    nMark = CInt((nLastDay - nFirstDay + 1) * _columnWidth - 4.0F)
                End If
                ' nDaySub counts segments, so only the first one gets the start flag.
                nDaySub = nDaySub + 1
                nHeight = _layout.Major
                Call DrawAppointmentBar(objGDI, sStr, drawRect.Left, _
                    nStartPos, nMark, nHeight, False, _
                    (nDaySub = 1), (nWeekMark = nWeekCount And Not nBoolStop))

                If nWeekMark = nWeekCount Then
                    ' Days after the first in this row record "row<Tab>id," in a comma-led list.
                    ' The index j is (week-1)*7+column, so week 2, column 4 gives 11. The first
                    ' day is skipped here.
                    For i As Int16 = nFirstDay + 1 To nLastDay
                        Dim j As Int16
                        j = (nWeekMark - 1) * 7 + i
                        If _dayEntries(j) = "" Then _dayEntries(j) = ","
                        _dayEntries(j) = _dayEntries(j) & nRow & vbTab & sStr & ","
                        AppState.Buffer.ReSortOneDayList(j, CInt(sStr), nRow)
                    Next
                    Exit Sub
                End If

                ' the appointment continues in the next week
                For i As Int16 = nFirstDay + 1 To 7
                    Dim j As Int16
                    j = (nWeekMark - 1) * 7 + i
                    If _dayEntries(j) = "" Then _dayEntries(j) = ","
                    _dayEntries(j) = _dayEntries(j) & nRow & vbTab & sStr & ","
                    AppState.Buffer.ReSortOneDayList(j, CInt(sStr), nRow)
                Next
                ' Moves to column 1 of the next row; from column 5, for example, it adds 3 days.
                dDrawDate = dDrawDate.AddDays(7 - nFirstDay + 1)
                nWeekMark = nWeekMark + 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns True for non-numeric (icon) entries, for everything in week view, and for
    ''' appointments that start on dDrawDate or when dDrawDate equals the buffer's CalStart. Other
    ''' appointments are shown only when bReminder is set and the id text has no space. Numeric ids
    ''' are loaded into the shared buffer as a side effect.
    ''' </summary>
    Private Function CanShowAppointment(ByVal dDrawDate As Date, ByVal sStr As String) As Boolean
        CanShowAppointment = False
        If IsNumeric(sStr) And Not IsWeekView Then
            AppState.Buffer.GetBuffer(CInt(sStr))
            Dim vtApp As Date = CDate(AppState.Buffer.GetBufferField(DBAppointment.AppointmentFields.dtmStart))
            If Not (vtApp.Date = dDrawDate Or dDrawDate = AppState.Buffer.CalStart) Then
                If CBool(AppState.Buffer.GetBufferField(DBAppointment.AppointmentFields.bReminder)) Then
                    If InStr(sStr, " ") Then
                    Else
                        CanShowAppointment = True
                    End If
                End If
            Else
                '  starts on dDrawDate
                CanShowAppointment = True
            End If
        Else
            '  icon entry
            CanShowAppointment = True
        End If
    End Function

    ''' <summary>
    ''' Only numeric entries can be selected, and only outside week view while the appointment index
    ''' reports valid.
    ''' </summary>
    Private Function IsSelectableItem(ByVal sStr As String) As Boolean
        IsSelectableItem = False
        If IsNumeric(sStr) Then
            IsSelectableItem = AppState.AppointmentIndex.IsValid() And Not IsWeekView
        End If
    End Function

    Private Sub SetCalendarSelection(ByVal dDate As Date)
        Calendar.SelectionStart = dDate
    End Sub

    ''' <summary>
    ''' Builds the long date, adds the lunar year, animal and date for chs/cht when LunarMode is
    ''' non-zero, then adds a second line. That line is resource 30209 filled with the week of the
    ''' year (weeks begin on AppState.WeekStartDay, and week 1 holds January 1) and the day of the
    ''' year, followed by holiday text.
    ''' </summary>
    Public Function BuildDayTooltip(ByRef dDate As Date) As String
        Dim sTip As String = AppState.FormatLongDate(dDate, False)
        If (AppState.LanguageCode = "chs" Or AppState.LanguageCode = "cht") AndAlso AppState.LunarMode <> 0 Then
            With AppState.LunarCalendar
                .DateNow = dDate
                .ChineseDateType = Lunar.TypesOfChineseDate.FullDate
                sTip = sTip & "  " & ResourceStrings.GetString(20319) & .ChineseGanZhi & "(" & .ChineseAnimal & ")" & .ChineseDate
            End With
        End If
        sTip = sTip & vbCrLf & ResourceStrings.FormatString(30209, CStr(DatePart(DateInterval.WeekOfYear, dDate, CType(AppState.WeekStartDay, FirstDayOfWeek), FirstWeekOfYear.Jan1)), CStr(dDate.DayOfYear), "") & AppState.GetHolidayText(dDate, "  ", False)
        Return sTip
    End Function

    Private Sub RefreshViews()
        ' Any failing step is skipped, and execution continues with the next statement.
        On Error Resume Next
        If AllDayEvents Then
            DrawAllDayEvents(_bufferGraphics, True, SelectedDate)
        End If
        If DayMode Then
            _anchorDate2 = SelectedDate
            StatusLabel2.Text = VB6.Format(SelectedDate, "long date")
        End If
        ' And binds tighter than Or, so this reads (DayMode And Not AllDayEvents) Or FormState =
        ' 9. State 9 fills lvPlan; otherwise lvTime is used.
        If DayMode And Not AllDayEvents Or AppState.FormState = 9 Then
            If AppState.FormState = 9 Then
                lvPlan.Items.Clear()
            Else
                lvTime.Items.Clear()
            End If
            Dim sList As String = AppState.AppointmentIndex.GetDayEntries(SelectedDate, Date.MinValue)
            ' An empty day list leaves the just-cleared list view empty.
            If sList = "" Then Exit Sub
            Dim aItems As Object = Split(sList, ",")
            For i As Int16 = 0 To UBound(aItems)
                AddPlanItem(aItems(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Counts days from CalendarFirstDay(_anchorDate2) starting at 1 and splits the count into a
    ''' column (1-7) and a week row. For example, 1 gives column 1, week 1; 14 gives column 7, week
    ''' 2; 15 gives column 1, week 3.
    ''' </summary>
    Private Sub ComputeWeekAndDay(ByVal dDate As Date, ByRef nDay As Int16, ByRef nWeek As Int16)
        Dim nDays As Integer = CInt(dDate.ToOADate() - AppState.Buffer.CalendarFirstDay(_anchorDate2).ToOADate() + 1)
        nDay = nDays Mod 7
        If nDay = 0 Then
            nDay = 7
            nWeek = nDays \ 7
        Else
            nWeek = nDays \ 7 + 1
        End If
    End Sub

    ''' <summary>
    ''' LunarMode 1 formats month and day, and other modes show the day only. A solar term replaces
    ''' the date unless it is empty or LunarMode is 2. The date type is set before DateNow.
    ''' </summary>
    Private Function GetLunarLabel(ByVal dDate As Date) As String
        Dim sLabel As String
        With AppState.LunarCalendar
            If AppState.LunarMode = 1 Then
                .ChineseDateType = Lunar.TypesOfChineseDate.MonthDay
            Else
                .ChineseDateType = Lunar.TypesOfChineseDate.DayOnly
            End If
            .DateNow = dDate
            If .ChineseSolarTerm = "" Or AppState.LunarMode = 2 Then
                sLabel = CStr(.ChineseDate)
            Else
                sLabel = .ChineseSolarTerm
            End If
        End With
        Return sLabel
    End Function
#End Region

#Region "Task handlers"
    Private Sub OnRefreshRequested2(ByVal sender As Object, ByVal e As EventArgs) Handles TaskMoveUpButton.Click
        MoveFocusedTaskUp()
    End Sub

    Private Sub OnDeleteTaskClick(ByVal sender As Object, ByVal e As EventArgs) Handles TaskDeleteButton.Click
        DeleteSelectedTasks()
    End Sub

    ''' <summary>
    ''' In FormState 7 only the cached task id is deleted. Otherwise every selected lvTask row is
    ''' deleted by the id in its Tag.
    ''' </summary>
    Private Sub DeleteSelectedTasks()
        If AppState.FormState = 7 Then
            AppState.Tasks.Delete(_cachedThirdId, False)
        Else
            For i As Int16 = 0 To lvTask.Items.Count - 1
                If lvTask.Items(i).Selected Then
                    AppState.Tasks.Delete(CInt(lvTask.Items(i).Tag), False)
                End If
            Next
        End If
    End Sub
#End Region

#Region "Mail handlers"
    Private Sub OnMailItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles MailOpenButton.Click
        OpenMailItem(sender, e)
    End Sub

    Private Sub OnMailItemEvent(ByVal sender As Object, ByVal e As EventArgs) Handles MailActionButton.Click
        ProcessMailItem(sender, e)
    End Sub

    ''' <summary>
    ''' With a search type, updates the count of the first node of that name anywhere in tvMail, if
    ''' one exists. Otherwise it compares the mail's Folder field with the Tag of the inbox, outbox,
    ''' drafts, spam, deleted and sent nodes in that order, and the first match wins. Each of those
    ''' nodes must exist, because (0) on an empty Find result throws. Other folders match the node
    ''' keyed "C_" plus the folder value.
    ''' </summary>
    Private Sub SelectMailFolder(ByVal MailItem As DBMail.Item, Optional ByVal sSearchType As String = "", Optional ByVal iSearchValue As Integer = 1)
        tvMail.StartBatchUpdate()

        If sSearchType <> "" Then
            Dim tnSearch As TreeNode = tvMail.Nodes.Find(sSearchType, True).FirstOrDefault()
            If tnSearch IsNot Nothing Then
                AppState.MailView.UpdateNodeCount(tnSearch, iSearchValue)
            End If
        Else
            Dim tnItem As TreeNode
            Dim value As Object = MailItem.GetField(DBMail.EMailFields.Folder)
            'Check to see if the email came from a known folder.
            If value = CInt(tvMail.Nodes.Find("inbox", True)(0).Tag) Then
                AppState.MailView.UpdateNodeCount(tvMail.Nodes.Find("inbox", True)(0), iSearchValue)
                ' Only an inbox match refreshes the status bar with the unread count, and only an
                ' outbox match switches outbox mode.
                StatusLabel.Text = ResourceStrings.FormatString(32066, CStr(AppState.MailView.UnreadCount()), "", "")
            ElseIf value = CInt(tvMail.Nodes.Find("outbox", True)(0).Tag) Then
                AppState.MailView.UpdateNodeCount(tvMail.Nodes.Find("outbox", True)(0), iSearchValue)
                AppState.MailView.SetOutboxMode(True)
            ElseIf value = CInt(tvMail.Nodes.Find("drafts", True)(0).Tag) Then
                AppState.MailView.UpdateNodeCount(tvMail.Nodes.Find("drafts", True)(0), iSearchValue)
            ElseIf value = CInt(tvMail.Nodes.Find("spam", True)(0).Tag) Then
                AppState.MailView.UpdateNodeCount(tvMail.Nodes.Find("spam", True)(0), iSearchValue)
            ElseIf value = CInt(tvMail.Nodes.Find("deleted", True)(0).Tag) Then
                AppState.MailView.UpdateNodeCount(tvMail.Nodes.Find("deleted", True)(0), iSearchValue)
            ElseIf value = CInt(tvMail.Nodes.Find("sent", True)(0).Tag) Then
                AppState.MailView.UpdateNodeCount(tvMail.Nodes.Find("sent", True)(0), iSearchValue)
            Else
                tnItem = tvMail.Nodes.Find("C_" & MailItem.GetField(DBMail.EMailFields.Folder), True).FirstOrDefault()
                If tnItem IsNot Nothing Then
                    AppState.MailView.UpdateNodeCount(tnItem, iSearchValue)
                End If
            End If
        End If

        tvMail.EndBatchUpdate()
    End Sub

    Private Sub RefreshOnState() Handles RecordBinder.BindRecordeChange
        ' Only form state 11 reacts to record changes here.
        If AppState.FormState = 11 Then
            UpdatePreviewVisibility()
        End If
    End Sub

    ''' <summary>
    ''' DBChange may fire off the UI thread. Invoke then runs UpdateStatus on the UI thread and
    ''' waits for it, passing the arguments in declaration order, so the delegate's signature must
    ''' match UpdateStatus.
    ''' </summary>
    Private Sub SetStatusSafe(ByVal nStatus As Short, ByVal sText As String, ByVal nValue As Short) Handles RecordBinder.DBChange
        If Me.InvokeRequired Then
            Dim callback As New PointerCallbackA(AddressOf UpdateStatus)
            Me.Invoke(callback, New Object() {nStatus, sText, nValue})
        Else
            UpdateStatus(nStatus, sText, nValue)
        End If
    End Sub

    ''' <summary>
    ''' An empty list shows the no-mail page. With no focused item nothing happens; otherwise the
    ''' focused mail is selected, its Tag id drives the buttons, and it is scrolled into view.
    ''' </summary>
    Private Sub ShowFocusedMail()
        If lvMail.Items.Count = 0 Then
            'show the default page when the folder is empty
            ShowPreviewPage("nomail.htm")
            Exit Sub
        End If
        If lvMail.FocusedItem Is Nothing Then Exit Sub
        lvMail.FocusedItem.Selected = True
        UpdateMailButtons(CInt(lvMail.FocusedItem.Tag), False)
        lvMail.FocusedItem.EnsureVisible()
    End Sub

    Private Sub OnAllMailRequested(ByVal sender As Object, ByVal e As EventArgs) Handles AllMailButton.Activate
        FilterMail("*", True, True, False)
    End Sub

    Private Sub OnShowOptionsClick2(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsButton.Activate
        My.MyApplication.FormInstances.OptionsForm.Show()
    End Sub

    Private Sub OnNewContactClick(ByVal sender As Object, ByVal e As EventArgs) Handles NewContactButton.Activate
        AppState.Mail.NewWindow("", 0, False, Nothing)
    End Sub

    Private Sub OnUnreadMailClick(ByVal sender As Object, ByVal e As EventArgs) Handles UnreadMailButton.Activate
        ' Differs from the all-mail filter only in its third argument.
        FilterMail("*", True, False, False)
    End Sub

    ''' <summary>
    ''' args needs at least three entries, and the second and third must parse as Short and Integer.
    ''' Each call creates a new HeaderReceiver, which UpdateProgressOrList later uses to save
    ''' messages. The sync runs inside the "header" transaction.
    ''' </summary>
    Private Sub StartHeaderLoad(ByVal args As String())
        HeaderReceiver = New ImapMailSync()
        AppState.Mail.BeginTransaction("header")
        HeaderReceiver.SyncMessages(args(0), CShort(args(1)), CInt(args(2)), False)
        AppState.Mail.Commit("header")
    End Sub

    Private Sub UpdateProgressOrList(ByVal nPercent As Integer, ByVal args As String())
        ' An empty first argument means a progress report. The bar is shown and reset only for a
        ' value under 100 while hidden, and it is hidden at 100. A first report of 100 therefore
        ' never shows it.
        If args(0) = "" Then
            If Not Progress.Visible And nPercent < 100 Then
                Progress.Visible = True
                Progress.Value = 0
                Progress.Text = ResourceStrings.GetString(32311)
            End If
            Progress.Value = nPercent
            If nPercent = 100 Then
                Progress.Visible = False
            End If
        Else
            Select Case args(0)
                ' Code "9" saves a message through HeaderReceiver, so StartHeaderLoad must have
                ' run first. Code "7" removes the null-separated keys from lvListView as "C_" keys
                ' in a single update. Other codes are ignored.
                Case "9"
                    HeaderReceiver.SaveMessage(args(1))
                Case "7"
                    Dim aKeys As String() = Split(args(1), vbNullChar)
                    lvListView.BeginUpdate()
                    For i As Integer = 0 To UBound(aKeys)
                        lvListView.Items.RemoveByKey("C_" & aKeys(i))
                    Next
                    lvListView.EndUpdate()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Needs a focused mail and a selected tree node. Under the "search" node an empty path is
    ''' passed instead of GetDocumentPath().
    ''' </summary>
    Private Sub OnReplyClick(ByVal sender As Object, ByVal e As EventArgs) Handles ReplyButton.Activate
        If lvMail.FocusedItem IsNot Nothing Then
            If tvMail.SelectedNode.Name <> "search" Then
                AppState.Mail.Reply(CInt(lvMail.FocusedItem.Tag), False, GetDocumentPath())
            Else
                AppState.Mail.Reply(CInt(lvMail.FocusedItem.Tag), False, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same path rule as OnReplyClick, with True asking for reply-all.
    ''' </summary>
    Private Sub OnReplyAllClick(ByVal sender As Object, ByVal e As EventArgs) Handles ReplyAllButton.Activate
        If lvMail.FocusedItem IsNot Nothing Then
            If tvMail.SelectedNode.Name <> "search" Then
                AppState.Mail.Reply(CInt(lvMail.FocusedItem.Tag), True, GetDocumentPath())
            Else
                AppState.Mail.Reply(CInt(lvMail.FocusedItem.Tag), True, "")
            End If
        End If
    End Sub

    Private Sub OnForwardClick2(ByVal sender As Object, ByVal e As EventArgs) Handles ForwardButton.Activate
        If lvMail.FocusedItem IsNot Nothing Then
            If tvMail.SelectedNode.Name <> "search" Then
                AppState.Mail.Forward(CInt(lvMail.FocusedItem.Tag), GetDocumentPath(), True)
            Else
                AppState.Mail.Forward(CInt(lvMail.FocusedItem.Tag), "", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter on the focused tree runs a sync; anywhere else it runs the general Enter action.
    ''' </summary>
    Private Sub OnFocusedAction(ByVal sender As Object, ByVal e As EventArgs)
        If tvMail.Focused Then
            OnSyncClick(sender, e)
        Else
            HandleEnterKeyAction()
        End If
    End Sub
#End Region

End Class
End Namespace

' Drives the time list lvTime on the main form and the context menus for its items. Mouse, key and
' drag events read each item's Name prefix (Task_, Mail_, Contact_, otherwise an appointment),
' parse its numeric id and route to the matching module to show, edit or delete it. A right-click
' stores the chosen kind and id in form fields (int_3, int_2, int_9, int_12, int_13), and the menu
' Opening and Click handlers read those fields later, so the right-click must come before any menu
' command. Mail commands take their id from the focused lvMail item when CurrentView is 13, and
' from int_13 otherwise. Mark-read and move-to-spam build quoted ROWID lists for SQL, and
' mark-read hands IMAP flag updates to a background thread through form fields.
Option Explicit On

Imports WinPIM
Imports Divelements.SandRibbon
Imports System.Runtime.InteropServices

Imports Rebex.Net
Imports System.Threading
Imports WinPIM15
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports System.Reflection

Namespace WinPIM
Partial Friend Class frmMain
    Inherits RibbonForm
    Implements IMessageFilter

#Region " DB Declarations "

#End Region

#Region " appointment list lookup "

    ''' <summary>
    ''' Returns True when any comma-separated id in idList occurs in the appointment id list that
    ''' GetAllList gives for the month bounds from DateInSameMonth (1 and -1) around
    ''' dpNav.SelectionStart. Each id is wrapped in commas before the InStr, so "4" cannot match
    ''' inside ",14,". The match therefore relies on allList having a comma on each side of every
    ''' id. Example: idList "3,7" and allList ",1,7,9,": ",3," is not found, ",7," is, and the loop
    ''' exits with True. With no match the result keeps its default False.
    ''' </summary>
    Private Function ContainsEntryInMonth(ByVal idList As String) As Boolean
        Dim ids As Object
        Dim monthLast, monthFirst As Date

        monthFirst = Class5.common_0.DateInSameMonth(Me.dpNav.SelectionStart, 1)
        monthLast = Class5.common_0.DateInSameMonth(Me.dpNav.SelectionStart, -1)
        ' Split on an empty idList yields one empty element, so the loop still runs once and
        ' searches for ",,".
        ids = Split(idList, ",")
        Dim index As Short
        Dim allList As String = Class5.dbappointment_0.GetAllList(monthFirst, monthLast)
        ' UBound is narrowed to Short, which bounds the loop at 32768 ids.
        For index = 0 To CShort(UBound(ids))
            If InStr(allList, "," & ids(index) & ",") <> 0 Then
                ContainsEntryInMonth = True
                Exit For
            End If
        Next
    End Function

#End Region

#Region " one event handle lvTime ( DragDrop ) "

    ''' <summary>
    ''' Only drops made while lvPlan holds focus are handled, and those pass lvPlan and the current
    ''' date dateTime_0 to method_363.
    ''' </summary>
    Private Sub lvTime_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles lvTime.DragDrop
        If Me.lvPlan.Focused Then
            Me.method_363(Me.lvPlan, dateTime_0)
        End If
    End Sub

#End Region

#Region " one event handle lvTime ( DragOver ) "

    Private Sub lvTime_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles lvTime.DragOver
        If Me.lvPlan.Focused Then

            ' The drop is offered as a Copy only when the data carries a ListViewItem array. When
            ' lvPlan is not focused, Effect is left as it is.
            If Not e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
                e.Effect = System.Windows.Forms.DragDropEffects.None
            Else
                e.Effect = System.Windows.Forms.DragDropEffects.Copy
            End If
        End If
    End Sub

#End Region

#Region " one event handle - lvTime_ItemDrag "

    Private Sub lvTime_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) _
    Handles lvTime.ItemDrag
        ' Starts a drag with lvTime as the source.
        Me.DoDragDrop_Calendar(sender)
    End Sub

#End Region

#Region " one event handle - lvTime_KeyDown "

    Private Sub lvTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles lvTime.KeyDown
        If lvTime.FocusedItem Is Nothing Then
            Exit Sub
        End If

        ' Delete routes by name prefix. Any name that is not Task_ or Contact_, mail items
        ' included, goes to the appointment delete path. KeyEventArgs is passed as the EventArgs
        ' argument of the click handlers.
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            If lvTime.FocusedItem.Name Like "Task_*" Then
                Me.mnuTaskDel_Click(sender, e)
            ElseIf lvTime.FocusedItem.Name Like "Contact_*" Then
                Me.mContactDel_Click(sender, e)
            Else
                Me.mnuTimeDel_Click(sender, e)
            End If
        End If
    End Sub

#End Region

    Private Sub OpenSelectedTimeItem()
        ' With bool_13 or CurrentView 9 and no search text, the id from the last right-click is
        ' edited.
        If (bool_13 Or Class5.CurrentView = 9) And Class5.SearchKey = "" Then
            Class5.calendarModule.ShowAppointment(int_9, 0, Me.dateTime_0, False)
            Exit Sub
        End If
        Dim appointmentId As Integer
        ' This reads as bool_9 Or SearchKey <> "", and in that case the focused lvTime item is
        ' edited.
        If Not ((Not bool_9) And Class5.SearchKey = "") Then
            Dim item As System.Windows.Forms.ListViewItem
            item = lvTime.FocusedItem

            If item Is Nothing Then
                Exit Sub
            End If

            Class5.ParseItemId(item.Name, appointmentId)

            Class5.calendarModule.ShowAppointment(appointmentId, 0, Me.dateTime_0, False)

            Exit Sub
        End If

        ' When neither branch above applies, method_288 supplies the id, and 0 means there is
        ' nothing to open.
        appointmentId = Me.method_288(Date.MinValue, 0)

        If appointmentId = 0 Then
            Exit Sub
        End If

        Class5.calendarModule.ShowAppointment(appointmentId, 0, Me.dateTime_0, False)
    End Sub

    Private Sub lvTime_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
Handles lvTime.MouseDown
        ' Only a left double-click (Clicks = 2) gets past this check. Both operands of Or are
        ' evaluated.
        If e.Clicks <> 2 Or e.Button <> System.Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

        Dim item As System.Windows.Forms.ListViewItem
        item = lvTime.GetItemAt(e.X, e.Y)

        Dim itemId As Integer

        If item Is Nothing Then
            ' A double-click on empty space opens a new appointment window for the current date.
            Class5.calendarModule.NewWindow(dateTime_0, "", Date.MinValue, Date.MinValue, 0, "", "", "")

            Exit Sub
        End If
        ' The id is parsed before the prefix checks so the task, mail and contact branches share
        ' it. The appointment branch parses again inside OpenSelectedTimeItem.
        Class5.ParseItemId(item.Name, itemId)

        If item.Name Like "Task_*" Then
            Class5.taskModule.ShowTask(itemId, False)
            Exit Sub
        ElseIf item.Name Like "Mail_*" Then
            Class5.dbmail_0.Show(itemId, False, "")
            Exit Sub
        ElseIf item.Name Like "Contact_*" Then
            Class5.dbcontact_0.Show(itemId, False, "", "")
            Exit Sub
        Else
            Me.OpenSelectedTimeItem()
        End If
    End Sub

#Region " one event handle - lvTime_MouseMove "

    Private Sub lvTime_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lvTime.MouseMove
        ' Keeps the last pointer position over the list, X in float_3 and Y in float_2.
        float_3 = e.X
        float_2 = e.Y
    End Sub

#End Region

#Region " one event handle - lvTime_MouseUp "

    Private Sub lvTime_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lvTime.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' Count is an Integer and the Boolean is -1 or 0, so this is a bitwise And. With 5
            ' items and a focused item it gives 5 And -1 = 5, which is true. With no focused item
            ' it gives 5 And 0 = 0, which falls to the Else branch.
            If (lvTime.Items.Count And Not lvTime.FocusedItem Is Nothing) Then

                If lvTime.FocusedItem.Name Like "Task_*" Then

                    ' int_3 holds the kind for the switch below: 1 appointment, 2 task, 3 mail, 4
                    ' contact. int_2 receives the parsed id.
                    int_3 = 2
                ElseIf lvTime.FocusedItem.Name Like "Mail_*" Then
                    int_3 = 3
                ElseIf lvTime.FocusedItem.Name Like "Contact_*" Then
                    int_3 = 4
                Else
                    int_3 = 1
                End If

                Class5.ParseItemId(lvTime.FocusedItem.Name, int_2)
            Else
                int_3 = 1
                int_2 = 0
            End If

            ' With no focused item the day menu opens with id 0.
            If int_2 <> 0 Or int_3 = 1 Then
                ' Each kind stores its id where its menu handlers look for it: mail in int_13,
                ' task in int_12, contact as the dbcontact_0 pointer, appointment in int_9.
                If int_3 = 3 Then

                    If lvTime.Items.Count <> 0 Then
                        int_13 = int_2
                    End If

                    MailItemMenu.Show(lvTime, e.X, e.Y)
                ElseIf int_3 = 2 Then

                    If lvTime.Items.Count <> 0 Then
                        int_12 = int_2
                    End If

                    Class5.SelectListItem(lvTime, lvTime.FocusedItem.Index)
                    TaskItemMenu.Show(lvTime, e.X, e.Y)
                ElseIf int_3 = 4 Then

                    Class5.dbcontact_0.SetPointer(CStr(int_2))
                    Class5.SelectListItem(lvTime, lvTime.FocusedItem.Index)
                    ContactItemMenu.Show(lvTime, e.X, e.Y)

                ElseIf int_3 = 1 Then

                    ' An empty list leaves int_9 at 0, which disables the edit, delete, copy, move
                    ' and send items in CalendarItemMenu_Opening.
                    If lvTime.Items.Count = 0 Then
                        int_9 = 0
                    Else
                        int_9 = int_2
                    End If

                    CalendarItemMenu.Show(lvTime, e.X, e.Y)
                End If
            End If
        End If

        ' The status text is refreshed on every mouse-up, not only after a right-click.
        SetStatusText(ResourceStrings.FormatString(30131, CStr(lvTime.Items.Count), CStr(lvTime.GetNativeMessageResult), ""))
    End Sub

#End Region

#Region " one menu handle (CalendarItemMenu ) - New "

    Private Sub mnuTimeNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuTimeNew.Click
        ' Opens a blank appointment window for dateTime_0 through dbappointment_0, while a
        ' double-click on empty space goes through calendarModule.
        Class5.dbappointment_0.NewWindow(dateTime_0, "", Date.MinValue, Date.MinValue, "", "", "", False)
    End Sub

#End Region

#Region " one menu handle (CalendarItemMenu ) - Edit "

    Private Sub mnuTimeEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuTimeEdit.Click
        Me.OpenSelectedTimeItem()
    End Sub

#End Region

#Region " one menu handle (CalendarItemMenu ) - Delete "

    Private Sub mnuTimeDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuTimeDel.Click
        ' Both the menu item and the Delete key in lvTime_KeyDown reach DeleteSelectedItem.
        Me.DeleteSelectedItem()
    End Sub

    Private Sub DeleteSelectedItem()
        Dim item As System.Windows.Forms.ListViewItem
        Dim appointmentId As Integer

        ' The id comes from int_9 unless bool_9 is set and neither bool_13 nor CurrentView 9
        ' applies. In that case the focused lvTime item is used.
        If bool_13 Or Class5.CurrentView = 9 Then
            appointmentId = int_9
        ElseIf bool_9 Then
            If lvTime.Items.Count <= 0 Or lvTime.FocusedItem Is Nothing Then
                Exit Sub
            End If

            item = lvTime.FocusedItem

            Class5.ParseItemId(item.Name, appointmentId)
        Else
            appointmentId = int_9
        End If

        ' Positions dbappointment_0 on the appointment, so the GetField calls that follow read
        ' that record.
        Class5.dbappointment_0.SetPointer(CStr(appointmentId))

        ' A non-empty Location field blocks the delete and shows a message instead.
        If (Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Location) <> "") Then

            MsgBox(ResourceStrings.GetString(50149), MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' A non-repeating appointment goes to SearchAppointments with -1 and the current label. A
        ' repeating one gets the question below.
        If Not CBool(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.is_repeating)) Then

            Class5.calendarModule.SearchAppointments(CStr(appointmentId), -1, Class5.calendarModule.GetAppointmentLabel())

            Exit Sub
        End If

        ' The prompt quotes the text that smethod_64 builds from Subject and Notes. Yes passes 0
        ' to SearchAppointments. No calls Delete with the date from GetOccurrenceDate and plays
        ' the delete sound. Any other answer does nothing.
        Select Case MsgBox(ResourceStrings.GetString(30217) & vbNewLine & """" & Class5.smethod_64(CStr(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Subject)), CStr(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Notes))) & """" & vbNewLine & vbNewLine & ResourceStrings.GetString(30218) & vbNewLine & ResourceStrings.GetString(30219), MsgBoxStyle.Question + _
        MsgBoxStyle.DefaultButton2 + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel)
            Case MsgBoxResult.Yes
                Class5.calendarModule.SearchAppointments(CStr(appointmentId), 0, "")
            Case MsgBoxResult.No
                Class5.dbappointment_0.Delete(appointmentId, Me.GetOccurrenceDate, False)

                Class5.common_0.PlaySound(Common.YQSound.Delete, 1)
        End Select
    End Sub

    ''' <summary>
    ''' Starts from dateTime_0. For a multi-day appointment it walks back through the month grid
    ''' cells in string_4, one day at a time, to find the earliest earlier day where the appointment
    ''' sits on the same row. Example: week 3, day 4 gives cell 18. If cells 17 and 16 both show the
    ''' appointment on the same row as cell 18, the last match wins and the result is dateTime_0
    ''' minus 2 days.
    ''' </summary>
    Private Function GetOccurrenceDate() As Date
        GetOccurrenceDate = Me.dateTime_0

        If Not Class5.calendarModule.IsMultiDayAppointment Then
            Exit Function
        End If

        Dim dayCount, dayOffset, firstRow, currentRow, cellIndex, dayOfWeek, weekOfMonth As Short

        ' method_267 fills dayOfWeek and weekOfMonth for dateTime_0.
        method_267(Me.dateTime_0, dayOfWeek, weekOfMonth)

        cellIndex = (weekOfMonth - 1) * 7 + dayOfWeek

        firstRow = Me.FindDayIndex(Me.string_4(cellIndex), Class5.dbappointment_0.GetPointer)

        ' Reads the buffered start and end dates, so the length of the walk is the appointment's
        ' span in days.
        dayCount = DateDiff(DateInterval.Day, CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.DateStart)), CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.DateEnd)))

        For dayOffset = 1 To dayCount
            currentRow = Me.FindDayIndex(Me.string_4(cellIndex - dayOffset), Class5.dbappointment_0.GetPointer)

            ' A 0 from FindDayIndex means the appointment is absent from that earlier cell, so the
            ' walk stops there.
            If currentRow = 0 Then
                Exit For
            End If

            If firstRow = currentRow Then
                GetOccurrenceDate = Me.dateTime_0.AddDays(-dayOffset)
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns 0 when the id is absent, otherwise the row number stored between the preceding comma
    ''' and the tab before the id, plus 1. Because of the plus 1, a stored row 0 still gives a
    ''' non-zero result. Example: in "x,2&lt;tab&gt;15,y", id 15 is found at the tab (position 4);
    ''' the tab search starting there stays at 4; the last comma before it is at 2; Mid takes "2",
    ''' and the result is 3.
    ''' </summary>
    Private Function FindDayIndex(ByVal cellText As String, ByVal appointmentId As Integer) As Short
        Dim position As Short
        position = InStr(cellText, vbTab & appointmentId & ",")

        If position > 0 Then

            ' Starting the search at the found position leaves position on that same tab.
            position = InStr(position, cellText, vbTab)

            Dim commaPosition, row As Short

            commaPosition = InStrRev(cellText, ",", position)

            row = Mid(cellText, commaPosition + 1, position - commaPosition - 1)

            FindDayIndex = row + 1
        End If
    End Function

#End Region

#Region " one menu handle (CalendarItemMenu ) - Send As "

    Private Sub mnuTimeSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
   Handles mnuTimeSend.Click
        ' In read-only mode nothing is exported or sent.
        If Class5.IsReadOnlyMode() Then Exit Sub

        Class5.dbappointment_0.SetPointer(CStr(int_9))

        Dim filePath As String
        Dim fileName As String
        Dim folder As String
        folder = Class5.smethod_67()
        ' The file name comes from the same Subject/Notes text used elsewhere, made valid for the
        ' folder that smethod_67 returns.
        fileName = Class5.common_0.GetValidFileName(Class5.smethod_64(CStr(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Subject)), CStr(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Notes))), folder)
        filePath = folder + fileName + ".ics"

        ' Writes appointment int_9 to the .ics file, which is then attached to a new mail.
        Class5.dbappointment_0.ExportICS(int_9, filePath, True, True)

        Dim mailArgs As String

        ' The mail arguments are a query-like string, "subject=..." followed by "&attach=" and the
        ' file path.
        mailArgs = "subject=" + ResourceStrings.GetString(32052) + ": " + Class5.smethod_64(CStr(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Subject)), CStr(Class5.dbappointment_0.GetField(DBAppointment.AppointmentFields.Notes)))
        mailArgs = mailArgs + "&attach=" + filePath


        Class5.dbmail_0.NewWindow(mailArgs, 0, False)
    End Sub

#End Region

#Region " one function handle ( raise ) - CalendarItemMenu_Opening "

    Private Sub CalendarItemMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CalendarItemMenu.Opening
        ' ResourceLoadMenuStrings runs for the whole menu only while the New caption is still
        ' numeric.
        If IsNumeric(mnuTimeNew.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(CalendarItemMenu)
        End If

        ' The five commands depend on int_9, which lvTime_MouseUp sets to 0 when the list is empty
        ' or no item is focused.
        mnuTimeDel.Enabled = int_9 <> 0
        mnuTimeEdit.Enabled = int_9 <> 0
        mnuTimeCopy.Enabled = int_9 <> 0
        mnuTimeMove.Enabled = int_9 <> 0
        mnuTimeSend.Enabled = int_9 <> 0
        ' Loads int_9 into the buffer so the contacts field can be checked. The contacts item and
        ' its separator show only for a positive id with a non-empty contacts field.
        Class5.dbappointment_0.GetBuffer(int_9)


        mnuTimeContacts.Visible = Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.contacts) <> "" And int_9 > 0
        mnuTimeContactsSep.Visible = Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.contacts) <> "" And int_9 > 0

    End Sub

#End Region

#Region " one function handle ( raise ) - MailItemMenu_Opening "

    Private Sub MailItemMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MailItemMenu.Opening
        ' Same one-time caption load as the calendar menu, keyed on mMailOpen's text.
        If IsNumeric(mMailOpen.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(MailItemMenu)
        End If

        Dim showSendAgain As Boolean
        ' Send again shows only when CurrentView is 13 and the selected folder node uses the
        ' MAIL_SENT image.
        showSendAgain = (Class5.CurrentView = 13)

        If tvMail.SelectedNode Is Nothing Then
            showSendAgain = False
        Else
            showSendAgain = showSendAgain And tvMail.SelectedNode.SelectedImageKey = "MAIL_SENT"
        End If

        mMailSendAgain.Visible = showSendAgain
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Open "

    Private Sub mMailOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailOpen.Click
        ' When CurrentView is 13, the mail id is the Tag of the focused lvMail item. Otherwise it is
        ' int_13 from the last right-click on lvTime. A search node also passes the search text
        ' SearchKey.
        If Class5.CurrentView = 13 Then
            Class5.dbmail_0.Show(CInt(lvMail.FocusedItem.Tag), False, CType(IIf(tvMail.SelectedNode IsNot Nothing AndAlso tvMail.SelectedNode.Name = "search", Class5.SearchKey, ""), String))
        Else
            Class5.dbmail_0.Show(int_13, False, "")
        End If
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Reply "

    ''' <summary>
    ''' In the mail view, the focused lvMail item's Tag gives the id and the bound document URL's
    ''' AbsolutePath is passed along. Elsewhere int_13 is used with an empty path. The Boolean
    ''' argument is True only for Reply All.
    ''' </summary>
    Private Sub mMailReply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailReply.Click
        If Class5.CurrentView = 13 Then
            Class5.dbmail_0.Reply(CInt(lvMail.FocusedItem.Tag), False, Class5.dbmail_0.BindDocument.Url.AbsolutePath)

        Else
            Class5.dbmail_0.Reply(int_13, False, "")
        End If
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - ReplyAll "

    Private Sub mMailReplyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailReplyAll.Click
        If Class5.CurrentView = 13 Then

            Class5.dbmail_0.Reply(CInt(lvMail.FocusedItem.Tag), True, Class5.dbmail_0.BindDocument.Url.AbsolutePath)
        Else
            Class5.dbmail_0.Reply(int_13, True, "")
        End If
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Forward "

    Private Sub mMailForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailForward.Click
        If Class5.CurrentView = 13 Then
            ' Forward follows the same id and path choice as Reply.
            Class5.dbmail_0.Forward(CInt(lvMail.FocusedItem.Tag), Class5.dbmail_0.BindDocument.Url.AbsolutePath, True)
        Else
            Class5.dbmail_0.Forward(int_13, "", True)
        End If
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - ForwardAs "

    ''' <summary>
    ''' Saves each selected message to the folder from smethod_67 and joins the returned paths with
    ''' Chr(0). For example, two selections give pathA, Chr(0), pathB. The list goes into a single
    ''' "attach=" argument for a new mail.
    ''' </summary>
    Private Sub mMailForwardAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailForwardAs.Click
        Dim folder As String
        Dim attachments As String
        folder = Class5.smethod_67()

        If Class5.CurrentView = 13 Then
            Dim index As Integer

            For index = 0 To lvMail.Items.Count - 1

                If lvMail.Items(index).Selected Then
                    Dim attachment As String

                    attachment = Class5.mailModule.SaveMessage(CInt(lvMail.Items(index).Tag), folder, "")

                    ' The empty Then branch leaves out the separator before the first path.
                    If attachments = "" Then
                    Else
                        attachments = attachments & Chr(0)
                    End If

                    attachments = attachments & attachment
                End If
            Next
        Else
            attachments = Class5.mailModule.SaveMessage(int_13, folder, "")

        End If
        ' When CurrentView is not 13, only the single mail int_13 is attached.
        Class5.dbmail_0.NewWindow("attach=" & attachments, 0, False)
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Mark as Read "

    Private Sub mMailRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailRead.Click
        MarkSelectedMails(False)
    End Sub

    ''' <summary>
    ''' unread False marks the selection read, True marks it unread. Bold text stands for unread in
    ''' lvMail.
    ''' </summary>
    Private Sub MarkSelectedMails(ByVal unread As Boolean)

        Dim rowIds As String
        Dim index As Integer

        For index = 0 To lvMail.Items.Count - 1

            If lvMail.Items(index).Selected Then
                ' Eqv is true when Not unread equals the Bold state. Marking read therefore picks
                ' only bold items, and marking unread picks only non-bold ones, so only items
                ' whose state changes are collected and re-fonted.
                If VB6.Eqv(Not unread, lvMail.Items(index).Font.Bold) Then

                    If rowIds = "" Then
                    Else
                        rowIds = rowIds & ","
                    End If


                    rowIds = rowIds & lvMail.Items(index).Tag

                    lvMail.Items(index).Font = VB6.FontChangeBold(lvMail.Items(index).Font, unread)
                End If
            End If
        Next

        If Not rowIds = "" Then

            ' Turns "5,9" into "5','9", which the surrounding quotes in the SQL make into
            ' ('5','9').
            rowIds = Replace(rowIds, ",", "','")
            Me.lvMail.Refresh()

            ' UnRead is written as 1 for unread and 0 for read.
            Class5.dbmail_0.Execute("update [main] set UnRead='" & IIf(unread, 1, 0) & "' where ROWID in ('" & rowIds & "')", True)

            ' Only folder_ nodes get the IMAP update. The UID query result is Chr(0)-separated and
            ' becomes a comma list.
            If tvMail.SelectedNode.Name Like "folder_*" Then
                Dim ids As String = Class5.dbmail_0.Query("select UID from main where ROWID in ('" & rowIds & "')")

                ids = Replace(ids, Chr(0), ",")

                ' RunImapFlagUpdate is started without an argument, so its inputs go through string_0,
                ' short_1, string_1 and int_1, which must all be set before thr.Start().
                Dim thr As New System.Threading.Thread(AddressOf RunImapFlagUpdate)

                Me.string_0 = Class5.mailModule.GetFolderName()
                Me.short_1 = Class5.mailModule.GetAccountNumber(Nothing)
                Me.string_1 = ids
                ' Marking unread removes the flag that RunImapFlagUpdate handles, and marking read
                ' adds it.
                Me.int_1 = CInt(IIf(unread, Rebex.Net.ImapFlagAction.Remove, Rebex.Net.ImapFlagAction.Add))

                thr.Start()

            End If

            ' The folder node and the title are refreshed so the changed unread state shows.
            Class5.mailModule.RefreshFolderNode(tvMail.SelectedNode)
        End If
        UpdateTitle()
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Mark as UnRead "

    Private Sub mMailUnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailUnRead.Click
        MarkSelectedMails(True)
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Delete "

    Private Sub mMailDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailDel.Click
        method_280()
    End Sub

#End Region

#Region " one menu handle (SelectedMailDate) - Move To \ Spam "

    Private Sub mMailSpam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailSpam.Click
        MoveSelectedMails()
    End Sub

    Private Sub MoveSelectedMails()
        ' Returns at once when the selected node's Tag already equals the spam folder pointer.
        If CDbl(tvMail.SelectedNode.Tag) = Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.spam) Then
            Exit Sub
        End If

        Dim rowIds As String
        rowIds = Class5.GetSelectedIds(lvMail)

        If rowIds = "" Then
            Exit Sub
        End If

        ' Quotes the ids the same way as MarkSelectedMails, for use inside an IN (...) list.
        rowIds = Replace(rowIds, ",", "','")

        ' For folder_ nodes it reads the account's Map_spam setting and queries the UIDs of the
        ' rows. Other nodes move the rows to the local spam folder.
        If tvMail.SelectedNode.Name Like "folder_*" Then
            Dim accountIndex As Short
            accountIndex = Class5.mailModule.GetAccountNumber(Nothing)

            Class5.smethod_86("MailAccount" & accountIndex, "Map_spam", "")

            Class5.dbmail_0.Query("select UID from main where ROWID in ('" & rowIds & "')")
        Else

            Class5.dbmail_0.Move(rowIds, Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.spam))

        End If
    End Sub

#End Region


    ''' <summary>
    ''' Clears bool_9 and bool_8, sets bool_10, sets CurrentView to -1 and then calls method_15 with
    ''' 7.
    ''' </summary>
    Private Sub Button_16_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_16.Activate
        bool_9 = False
        bool_10 = True
        bool_8 = False
        Class5.CurrentView = -1

        Me.method_15(7)
    End Sub

    ''' <summary>
    ''' With ShowWorkTime set, short_4 is StartHour (default 6) and short_5 is EndHour minus 1
    ''' (default 18 gives 17). Otherwise the whole day, 0 to 23, is used, so short_5 is the last
    ''' hour in the range in both cases.
    ''' </summary>
    Private Sub LoadWorkHours()

        If CBool(Class5.smethod_86("Calendar", "ShowWorkTime", "0")) Then
            Me.short_4 = Class5.smethod_86("Calendar", "StartHour", "6")
            Me.short_5 = Class5.smethod_86("Calendar", "EndHour", "18") - 1
        Else
            Me.short_4 = 0
            Me.short_5 = 23
        End If
    End Sub


End Class

End Namespace

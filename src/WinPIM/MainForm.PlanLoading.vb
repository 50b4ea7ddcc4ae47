' Fills the planning list view with a date's appointments, flagged mail and filtered task trees,
' and keeps the month calendar's bolded dates in step. It also routes a chosen day to day, week or
' month drawing according to the view flags, and rebuilds the notes list and category tree when
' the database notifier reports changes. Database queries return one string with rows separated by
' Chr(0) and fields by Chr(1), so each values() index follows the column order of its select list.
' DayFont and SelectedDate are shared scratch state that the item builders and drawing routines
' overwrite on every call.
Imports WinPIM.AppState
Imports WinPIM16
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports LumenWorks.Framework.IO.Csv
Imports Newtonsoft.Json

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' ShowDate3 and PaintMonthView write this, and the weekly branch of ShowDate3 reads it to work
    ''' out which week is currently shown.
    ''' </summary>
    Public SelectedDate As Date ' Last Date Displayed on the Diary View
    ''' <summary>
    ''' ShowDate3 compares only its year and month with the target date to decide whether the month
    ''' view must be repainted.
    ''' </summary>
    Dim _anchorDate2 As Date ' Last Update Time to Tag Active Days on Calendar

    Public IsWeekView As Boolean 'Diary Current View (True Weekview/False Month)
    ''' <summary>
    ''' When True, ShowDate3 goes straight to the single day and ignores IsWeekView;
    ''' PaintDateQuietly forces it True only for the length of one draw.
    ''' </summary>
    Public DayMode As Boolean 'Planning (True: multido, False: to render single do)

    ''' <summary>
    ''' While True, ShowDate3 returns at once and ignores day selections.
    ''' </summary>
    Public IsLocked As Boolean

    ''' <summary>
    ''' Chooses between the ShowDay/ShowDate2 routines and direct drawing with MarkSelectedDay, and
    ''' picks the first day of the week in the weekly branch.
    ''' </summary>
    Public AllDayEvents As Boolean

    ''' <summary>
    ''' Target for DrawDayView and PaintMonthView in ShowDate3.
    ''' </summary>
    Private _bufferGraphics As Graphics
    ''' <summary>
    ''' Target for MarkSelectedDay when only the highlighted day changes.
    ''' </summary>
    Private _secondaryGraphics As Graphics

    ''' <summary>
    ''' Scratch font that AddMailItem and AddTaskItem reset from CalendarCanvas.Font on every call,
    ''' so bold or strikeout from one row never carries into the next.
    ''' </summary>
    Public DayFont As Font

    ''' <summary>
    ''' Field code of the tags column; it appears in the default field lists and in the column
    ''' Select Case of RefreshNoteList.
    ''' </summary>
    Private Const TagFieldCode As Integer = 21

    ''' <summary>
    ''' Reads the mail record that MailIndex is currently positioned on; mailId is used only to
    ''' build the item key. The due date is the received date plus MailIndex.FlagDays(flags). For
    ''' example, a mail received three days before a due period of 2 days is already overdue, so it
    ''' is shown in bold when flag bit value 2 is clear.
    ''' </summary>
    Private Sub AddMailItem(ByVal mailId As Integer)
        DayFont = CalendarCanvas.Font

        Dim caption As String = Nothing
        Dim flags As Int32 = 0
        Dim dueDate As Date = Nothing

        caption = CStr(MailIndex.GetField(DBMail.EMailFields.Subject))
        flags = MailIndex.GetField(DBMail.EMailFields.Flags)
        dueDate = DateAdd(DateInterval.Day, MailIndex.FlagDays(flags), MailIndex.GetField(DBMail.EMailFields.ReceivedDate))

        ' A Date compared with Nothing tests against its default value, so the date suffix and the
        ' overdue check apply only when a real due date was produced.
        If dueDate <> Nothing Then
            caption &= " (" & dueDate.ToShortDateString & ")"

            If dueDate < Today And (flags And 2) = 0 Then
                DayFont = FontChangeBold(DayFont, True)
            End If
        End If

        ' Rows with flag bit value 2 set are struck out here and greyed below, and the bold
        ' overdue test above skips them.
        If (flags And 2) > 0 Then
            DayFont = FontChangeStrikeout(DayFont, True)
        End If

        Dim item As ListViewItem = lvPlan.Items.Add(caption)
        item.Name = "Mail_" & mailId
        item.ImageKey = "Mail"
        item.Font = DayFont

        If (flags And 2) > 0 Then
            item.ForeColor = Color.Gray
        End If
    End Sub

    ''' <summary>
    ''' Adds the tasks whose parent is parentId, depth first, recursing into each included task that
    ''' has children; children of an excluded task are never visited. The setting TodayDays, default
    ''' 5, widens the window for unfinished tasks.
    ''' </summary>
    Private Sub LoadChildTasks(ByVal parentId As Integer, ByVal level As Short)
        Dim dayRange As Short = CShort(ReadSetting("Setting", "TodayDays", 5)) 'Day Range (we assume it to be positive value, 0 = today only)
        Dim query As String = Nothing
        Dim result As String = Nothing
        Dim values() As String = Nothing

        Dim i As Short = Nothing
        Dim include As Boolean = Nothing
        Dim itemDate As Date = Nothing 'Expire Date

        ' Columns by index: 0 ROWID, 1 Body, 2 Start, 3 End, 4 DateCompleted, 5 Status, 6 Type, 7
        ' Importance, 8 Style, 9 Subject, 10 Complete. Rows with a non-empty DeletedTime are left
        ' out.
        query = "select ROWID,Body,Start,End,DateCompleted,Status,Type,Importance,Style,Subject,Complete from main where Parent='" & parentId & "' and length(DeletedTime)=0"
        TaskIndex.ApplyFilter(query)
        ' The ordering is appended after ApplyFilter so rows come back in SortValue order and the
        ' list keeps that order.
        result = CType(TaskDb, DBDirect).Query(query & " Order By SortValue")

        If result = "" Then Exit Sub

        Dim rows() As String = Split(result, Chr(0))

        For i = 0 To CShort(UBound(rows))

            values = Split(rows(i), Chr(&H1))
            include = False
            itemDate = Nothing

            ' Status 2 counts as finished. An unfinished task is included when it has no start
            ' date or starts on or before Today plus dayRange. With dayRange 5, a task starting
            ' five days ahead is shown and one starting six days ahead is not.
            If values(5) <> 2 Then 'Unfinished
                itemDate = ParseDate(values(2))
                If itemDate = Nothing Then 'Regressive only if a date is specified
                    include = True
                Else
                    include = (itemDate <= Today.AddDays(dayRange))
                End If

            Else 'FINISHED
                itemDate = ParseDate(values(4))
                ' A finished task with no completion date jumps ahead with include still False, so
                ' it is skipped. Otherwise it is shown only if it was completed today.
                If itemDate = Nothing Then GoTo CheckInclude 'Regressive only if item finished Today is included
                include = (itemDate = Today)
            End If

CheckInclude:

            If include Then
                AddTaskItem(values, level)

                'If the element has subtask show it recursively
                If TaskIndex.ParentKeys.Contains("C_" & values(0)) Then
                    LoadChildTasks(CInt(values(0)), CShort(level + 1))
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' values must use the column layout of the LoadChildTasks query. The caption is the title,
    ''' then a bracketed percentage and/or end date. For example, a task at 40% with an end date
    ''' reads "Title (40%, date)". Finished tasks (status 2 or 100% complete) are struck out.
    ''' </summary>
    Private Sub AddTaskItem(ByRef values() As String, ByVal level As Integer)
        Dim caption As String = Nothing
        Dim details As String = Nothing

        DayFont = CalendarCanvas.Font

        caption = ItemTitle(values(9), values(1))

        ' The percentage is shown only for unfinished tasks above 0 and below 100.
        If values(5) <> 2 And values(10) <> 100 Then 'Is Completed?
            If values(10) > 0 Then details = values(10) & "%"
        Else
            DayFont = FontChangeStrikeout(DayFont, True)
        End If

        Dim endDate As Date = ParseDate(values(3))
        If endDate <> Nothing Then
            If details <> "" Then details &= ", "
            details &= endDate.ToShortDateString
            ' Only unfinished tasks past their end date are made bold.
            If endDate < Today And values(5) <> 2 Then
                DayFont = FontChangeBold(DayFont, True)
            End If
        End If

        If details <> "" Then caption &= " (" & details & ")"

        Dim item As ListViewItem = lvPlan.Items.Add(caption)
        item.ImageKey = "TASK"
        item.Name = "Task_" & values(0)
        item.Font = DayFont
        item.ForeColor = TaskIndex.ItemForeColor(values(8), values(5), values(7), values(5))
        item.BackColor = TaskIndex.ItemBackColor(values(8), values(5), values(7), values(5))

        ' A non-zero level adds an empty subitem whose Tag stores the depth; top-level tasks get
        ' no subitem.
        If level Then
            item.SubItems.Add("")
            item.SubItems(1).Tag = level
        End If
    End Sub

    '======================================================================
    'PLANNING: RELOAD THE LISTVIEW
    Private Sub LoadPlanForDate(ByVal planDate As Date)
        ' Any failing step continues with the next statement, so a bad id or record does not stop
        ' the rest of the list from loading.
        On Error Resume Next
        ' The list is cleared first, so an empty result leaves an empty plan list and the bolded
        ' dates untouched.
        lvPlan.Items.Clear()

        'Get a list of appoitnments for the current day
        Dim criteria As String = Nothing
        ' criteria starts as Nothing and is filled by ApplyFilter before it is handed to
        ' ListForDate.
        AppointmentIndex.ApplyFilter(criteria)

        ' The result is a comma-separated id list, and empty entries are skipped below.
        Dim result As String = AppointmentIndex.ListForDate(planDate, criteria, Nothing)
        If result = "" Then Exit Sub

        'Fill the listview
        Dim ids() As String = Split(result, ",")
        Dim n As Short = Nothing
        Dim item As ListViewItem = Nothing
        For n = 0 To CShort(UBound(ids))
            If ids(n) = "" Then Continue For 'An empty row

            ' Loads the record into the shared buffer that ItemText, the _Alarm field and
            ' HasCustomColor then read.
            AppointmentDb.GetBuffer(CInt(ids(n)))

            ' Keys are "Time_" plus the id; the image is ALARM when the _Alarm field is zero or
            ' more, otherwise CALENDAR.
            item = lvPlan.Items.Add("Time_" & ids(n), AppointmentIndex.ItemText(), IIf(AppointmentDb.GetBufferField(DBAppointment.AppointmentFields._Alarm) >= 0, "ALARM", "CALENDAR"))

            If AppointmentIndex.HasCustomColor(False) Then
                item.ForeColor = AppointmentIndex.ItemForeColor
                ' The empty subitem is inserted in column 1 only to carry the custom back color as
                ' its ForeColor.
                item.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, ""))
                If AppointmentIndex.HasCustomColor(True) Then
                    item.SubItems(1).ForeColor = AppointmentIndex.ItemBackColor(Nothing, False)
                End If
            End If
        Next

        'Activate dates on the calendar
        SetBoldedDates(AppointmentDb.BoldDates)
    End Sub

    ''' <summary>
    ''' The arrays are compared element by element in order, and BoldedDates is reassigned only when
    ''' the length or any position differs.
    ''' </summary>
    Sub SetBoldedDates(ByVal dates() As Date)
        Dim i As Integer = Nothing
        Dim unchanged As Boolean = True

        If Calendar.BoldedDates.Length = dates.Length Then
            For i = 0 To dates.Length - 1
                If Calendar.BoldedDates(i) <> dates(i) Then
                    unchanged = False
                    Exit For
                End If
            Next
        Else
            unchanged = False
        End If

        If unchanged = False Then Calendar.BoldedDates = dates

        ' This message goes to the calendar handle on every call, whether or not the dates
        ' changed.
        SendMessageByLong(CInt(Calendar.Handle), 4126, -1, 0)
    End Sub

    'This routine handles the dblclick on a day, and moves
    '1) Calendar 2) Weekview cursor 2) Monthview cursor
    Sub ShowDate3(ByVal targetDate As Date)
        ' The check order is lock, then DayMode, then IsWeekView. In day mode the target day is
        ' always shown directly.
        If IsLocked Then Exit Sub

        If DayMode Then 'MULTIVIEW
            If AllDayEvents = False Then
                ShowDay(targetDate, Nothing)
            Else
                SelectedDate = targetDate
                DrawDayView(_bufferGraphics, True, targetDate)
            End If
            Exit Sub
        End If

        ' A target in another year or month repaints the month around it; within the same month
        ' only the selected day changes.
        If IsWeekView = False Then 'DAILY/MONTLY

            'DAILY: change selected day
            'MONTH: Change month if not already in that month and change selected day
            If Year(_anchorDate2) <> Year(targetDate) Or Month(_anchorDate2) <> Month(targetDate) Then
                Me.PaintMonthView(_bufferGraphics, targetDate, True, True)
            Else
                If AllDayEvents = False Then
                    ShowDay(targetDate, Nothing)
                Else
                    SelectedDate = targetDate
                    Me.MarkSelectedDay(_secondaryGraphics, targetDate, True)
                End If
            End If

        Else 'WEEKLY


            ' Start of the shown week: SelectedDate minus its weekday position plus one. With
            ' Monday first and a Wednesday selected, Weekday returns 3, so d is two days earlier,
            ' the Monday. The week runs from d to d plus 6.
            Dim d As Date = SelectedDate.AddDays(-Weekday(SelectedDate, IIf(AllDayEvents, FirstWeekDay, FirstDayOfWeek.Monday)) + 1)

            'If the night is already selected this go back to day view
            If targetDate >= d And targetDate <= d.AddDays(6) Then
                If AllDayEvents = False Then
                    ShowDate2(targetDate)
                Else
                    SelectedDate = targetDate
                    Me.MarkSelectedDay(_secondaryGraphics, targetDate, True)
                End If
            Else
                Me.PaintMonthView(_bufferGraphics, targetDate, True, True)
            End If

        End If
    End Sub

    'Select the day on the calendar and redraws the weekview and update month view
    Sub PaintMonthView(ByRef g As System.Drawing.Graphics, ByRef targetDate As Date, ByRef redrawWeek As Boolean, ByRef redrawMonth As Boolean)
        ' SelectedDate must be set before DrawCalendar runs, because DrawCalendar draws around it;
        ' the ByRef parameters are never reassigned.
        SelectedDate = targetDate
        Me.DrawCalendar(g, redrawWeek, redrawMonth, False, False)
    End Sub

    'Easier to use XrDaily.Showday without problems
    Sub PaintDateQuietly(ByRef g As System.Drawing.Graphics, ByVal targetDate As Date)
        ' DayMode is saved, forced True for DrawDayView and then restored, so the caller's mode is
        ' the same afterwards.
        Dim previousMode As Boolean = DayMode
        DayMode = True
        DrawDayView(g, False, targetDate)
        DayMode = previousMode
    End Sub

    ''' <summary>
    ''' idList is comma-separated. Matching list items are removed, and every tree node keyed "C_"
    ''' plus an id is removed as well. The routine then shows the no-note page or reselects and
    ''' shows an item.
    ''' </summary>
    Private Sub RemoveNotesAndReselect(ByVal idList As String)
        Dim i As Integer

        lvInfo.RemoveItemsByKeys(idList)

        'If any, we remove the node from the tree
        Dim ids() As String = Split(idList, ",")

        For i = 0 To UBound(ids)
            ' Find searches all tree levels; only the first match is removed.
            If tvInfo.Nodes.Find("C_" & ids(i), True).Length Then
                tvInfo.Nodes.Find("C_" & ids(i), True)(0).Remove()
            End If
        Next

        If lvInfo.Items.Count = 0 Then
            ShowPreviewPage("nonote.htm")
        Else
            'Focus the first category
            If lvInfo.FocusedItem Is Nothing Then lvInfo.Items(0).Focused = True
            lvInfo.FocusedItem.Selected = True
            ShowItemDetails(lvInfo.FocusedItem, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Set when a change arrives while _deferCalls is True; the change itself is still applied at
    ''' once below.
    ''' </summary>
    Private _hasPendingUpdate As Boolean

    '=====================================================================================================================
    'NOTIFICATION RECEIVED AS THE FORM WAS ALREADY NOTIFIED AND IT IS WORKING 
    'noteid, type(new/modify/delete), changeluid
    Private Sub InvokeAddPlanItem(ByVal noteId As Short, ByVal changeType As String, ByVal changeId As Short) Handles DbNotifier.DBChange
        ' The flag is recorded before the handling, and handling continues either way.
        If _deferCalls Then _hasPendingUpdate = True

        'Works only in the UI Thread
        If Me.InvokeRequired = False Then
            AddPlanItem(noteId, changeType, changeId)
        Else
            ' Invoke runs AddPlanItem on the UI thread and waits; the argument array follows its
            ' parameter order.
            Dim d As New AddPlanItemHandler(AddressOf AddPlanItem)
            [Invoke](d, New Object() {noteId, changeType, changeId})
        End If
    End Sub

    '================================================================================
    'REFRESH listview used to display buffer items
    'Input: itemlist to add in the ListView
    Private Sub RefreshNoteList(ByVal idList As String, ByVal parentId As Integer)
        'Local Variables
        Dim db As DBNote = NoteDb
        ' When set, diary notes are removed from ordinary folder views.
        Dim hideDiary As Boolean = ReadSetting("Memo", "HideDiary", 0)
        ' Single quotes are doubled, then each id is quoted, so "3,7" becomes " ROWID in
        ' ('3','7')".
        Dim whereClause As String = " ROWID in ('" & Replace(Replace(idList, "'", "''"), ",", "','") & "')"
        Dim j, i As Integer
        Dim needsSort As Boolean = False

        ' The column set depends on the selected node: "search" shows modified time and tags, "S_"
        ' diary nodes use DiaryListFields (default tags and date), and other nodes use ListFields
        ' (default create and modify time).
        Dim fieldCodes(), fieldSpec As String

        'fields (in order of insertion in the listview)
        If tvInfo.SelectedNode.Name = "search" Then
            fieldSpec = 13 & "," & TagFieldCode
        ElseIf tvInfo.SelectedNode.Name Like "S_*" Then
            fieldSpec = ReadSetting("Memo", "DiaryListFields", TagFieldCode & "," & 20)
        Else
            fieldSpec = ReadSetting("Memo", "ListFields", 14 & "," & 13)
        End If

        fieldCodes = Split(fieldSpec, ",")

        'Query
        Dim result As String = CType(db, DBDirect).Query("select ROWID,Type,Subject,CREATETIME,ModifyTime,Parent,MapList,Left,Categories,Creator,MODIFIER,READACCESS,ModifyAccess,Tag,Date,BodyText from main where" & whereClause)

        If result = "" Then Exit Sub

        'Buffer for the new elements to add/modify
        Dim listChanged As Boolean = False
        Dim rows() As String = Split(result, Chr(0))
        For i = 0 To UBound(rows)

            Dim values() As String = Split(rows(i), Chr(&H1))

            'Notes rebuild the listview, categories rebuild the treeview
            If values(1) <> 9 Then
                'INFO SECTION
                Dim item As ListViewItem = Nothing
                'Whether to Add it to the listview or not
                Dim isNew As Boolean = False

                'The item exists
                If lvInfo.ContainsItem("C_" & values(0)) = False Then
                    ' A note shown in a folder that is not its parent is keyed "C_id_parentId", so
                    ' that ghost copy is looked up when no plain key exists.
                    If lvInfo.ContainsItem("C_" & values(0) & "_" & parentId) = True Then
                        item = lvInfo.Items("C_" & values(0) & "_" & parentId)
                    Else
                        'Conditions to add the item
                        If values(5) = parentId Or InStr(values(6), "," & parentId & ",") Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*" Then
                            ' A new item is created when Parent equals parentId, when MapList
                            ' holds ",parentId,", or when a diary or tag node is selected. A note
                            ' 12 whose MapList is ",4,9," shown in folder 9 gets key "C_12_9" and
                            ' image "GHOSTED_ANote".
                            isNew = True
                            item = New ListViewItem
                            item.Name = "C_" & values(0)
                            Dim imageKey As String
                            ' A non-empty Date column marks a diary note.
                            If values(14) <> "" Then
                                imageKey = "RDiary"
                            Else
                                imageKey = "ANote"
                            End If

                            If values(5) <> parentId Then
                                item.Name &= "_" & parentId
                                imageKey = "GHOSTED_" & imageKey
                            End If
                            item.ImageKey = imageKey

                        End If
                    End If
                Else
                    item = lvInfo.Items("C_" & values(0))
                End If


                'If the item Must be added to/updated with our information set, then process the required fields
                If item IsNot Nothing Then
                    listChanged = True

                    ' Preview setting: 0 shows the cleaned subject, 1 a body preview, and 2 (the
                    ' default) the subject, falling back to the body when it is empty. 3 leaves
                    ' the text unchanged.
                    Select Case Val(ReadSetting("Memo", "Preview", 2))
                        Case 0
                            item.Text = TextHelper.CleanSubject(values(2))
                        Case 1
                            item.Text = BodyPreview(values(15))
                        Case 2
                            If values(2) <> "" Then
                                item.Text = TextHelper.CleanSubject(values(2))
                            Else
                                item.Text = BodyPreview(values(15))
                            End If
                        Case 3
                            'Name Only !!!!!
                    End Select

                    'Properties to be shown
                    Dim cellText As String
                    Dim cellDate As Date

                    ' Field j goes in subitem j + 1. Missing subitems are appended and existing
                    ' ones are overwritten in place.
                    For j = 0 To fieldCodes.Length - 1
                        cellDate = Nothing
                        Select Case Val(fieldCodes(j))
                            Case TagFieldCode
                                cellText = TextHelper.FormatTags(values(13))

                            Case 11
                                cellText = values(8)

                            Case 14
                                cellText = values(3)
                                cellDate = ParseDate(values(3))

                            Case 13
                                cellText = values(4)
                                cellDate = ParseDate(values(4))

                            Case 15
                                cellText = values(9)

                            Case 16
                                cellText = values(10)

                            Case 17
                                cellText = values(11)

                            Case 18
                                cellText = values(12)

                            Case 20
                                cellDate = ParseDate(values(14))
                                If cellDate = Nothing Then cellText = ""
                        End Select

                        Dim cell As ListViewItem.ListViewSubItem
                        If item.SubItems.Count() <= j + 1 Then
                            cell = item.SubItems.Add(cellText)
                        Else
                            cell = item.SubItems(j + 1)
                        End If

                        ' Date columns show the FriendlyDate text, and the full Date value is kept
                        ' in the cell's Tag.
                        If cellDate = Nothing Then
                            cell.Text = cellText
                        Else
                            cell.Text = MhtBuilder.FriendlyDate(cellDate)
                            'Full date, string of data
                            cell.Tag = cellDate
                        End If

                    Next

                    item.Tag = values(0)

                    If tvInfo.SelectedNode.Name Like "S_*" Then
                        item.Tag = values(0) & "_" & values(14)
                        If values(14) <> "" Then
                            ' The node name is compared with the same number of leading characters
                            ' of "S_yyyyMMdd". A node named S_ plus year and month therefore keeps
                            ' every diary dated in that month.
                            If tvInfo.SelectedNode.Name <> ParseDate(values(14)).ToString("S_yyyyMMdd").Substring(0, tvInfo.SelectedNode.Name.Length) Then
                                'Required ListItem does not match current node, we remove it from the listview and set to false the condition
                                item.Remove()
                                isNew = False
                            End If
                        Else
                            'Non diaries are removed from the diary view
                            item.Remove()
                            isNew = False
                        End If
                    ElseIf tvInfo.SelectedNode.Name Like "T_*" Then
                        ' For a tag node, the tag after "T_" must appear wrapped in commas inside
                        ' the Tag column, or the item is dropped.
                        If InStr(values(13), "," & tvInfo.SelectedNode.Name.Substring(2) & ",") = Nothing Then
                            isNew = False
                            item.Remove()
                        End If
                    Else
                        If hideDiary Then
                            '==DIARY MODE TO CATCH: remove if the items is a diary
                            If values(14) <> "" Then
                                isNew = False
                                item.Remove()
                            End If
                        End If
                    End If

                    ' Only newly created items are added; existing ones were already updated in
                    ' place.
                    If isNew Then
                        'The list must be sorted again
                        needsSort = True

                        lvInfo.AddItem(item)
                    End If
                End If


            Else
                'CATEGORY SECTION
                If tvInfo.Nodes.Find("C_" & values(0), True).Length = 0 Then
                    'Add: if the parent exists
                    If tvInfo.Nodes.Find("C_" & values(5), True).Length Then
                        ' A new category is added only when its parent node is already in the
                        ' tree. The parent is expanded, and the Left column gives the style color.
                        Dim node As TreeNode = tvInfo.Nodes.Find("C_" & values(5), True)(0)
                        node.Expand()
                        node = node.Nodes.Add("C_" & values(0), values(2), "FOLDER", "FOLDER")
                        node.Tag = values(0)
                        node.ForeColor = System.Drawing.ColorTranslator.FromOle(TextHelper.StyleColor(CType(values(7), Short)))
                    End If

                Else
                    'Modify the category.
                    'Add the new only if a category is new (i.e. the parent exists)
                    Dim existingNode As TreeNode = tvInfo.Nodes.Find("C_" & values(0), True)(0)
                    ' An existing category keeps its place in the tree; only its text and color
                    ' are updated.
                    existingNode.Text = values(2)
                    existingNode.ForeColor = System.Drawing.ColorTranslator.FromOle(TextHelper.StyleColor(CType(values(7), Short)))
                    existingNode = Nothing
                End If

            End If
        Next

        ' Sorting runs once, after all rows, and only if an item was added.
        If needsSort Then lvInfo.ApplySortAndSelection() 'Sort

        'Refresh the selection only if an item has been processed
        If listChanged Then
            ' If the editor's bound tag differs from the focused note, the tag is cleared and the
            ' note is shown again.
            If lvInfo.FocusedItem IsNot Nothing Then
                lvInfo.FocusedItem.Selected = True
                'If the focused item is not what is loaded, switch in editing mode
                If ("Note_" & lvInfo.FocusedItem.Tag <> NoteEditor.BindPanel.Tag) Then
                    'Probably a new item, force view!
                    NoteEditor.BindPanel.Tag = ""
                    ShowItemDetails(lvInfo.FocusedItem, Nothing)
                End If
            Else
                ' With nothing focused, the first item is selected and shown, or the no-note page
                ' when the list is empty.
                If lvInfo.Items.Count = 0 Then
                    ShowPreviewPage("nonote.htm")
                Else
                    lvInfo.Items(0).Selected = True
                    ShowItemDetails(lvInfo.Items(0), Nothing)
                End If
            End If
        End If

        db = Nothing
    End Sub


End Class
End Namespace

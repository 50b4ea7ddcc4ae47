' Builds the main form's ribbon popup menus and handles their clicks. It covers the module list
' read from the database, mail filter and mail account choices, task view buttons, memo tree
' toggles and calendar display options. Popup handlers read saved options to set check marks
' before a menu opens. Click handlers write the new choice with SaveOption and then reload the
' affected view through RefreshMailList, EnumerateTasks, InfoEnumerate or CalendarInit, so the
' options store is the state all these handlers share. The file also declares delegates and
' structures for the rest of the form.
Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Uses the last entry of psbLink.Items as the module menu. It clears every item except that
    ''' menu's final one, then inserts one item per module row ahead of it, in query order. For
    ''' example, with 3 items the loop removes indexes 1 and 0 and leaves the last.
    ''' </summary>
    Public Sub RefreshModuleMenu(ByRef psbLink As Object)
        Dim imnuContext As Divelements.SandRibbon.Menu
        Dim i As Short
        ' The last item must be a Menu, or the cast throws.
        imnuContext = CType(psbLink.Items(psbLink.Items.Count - 1), Divelements.SandRibbon.Menu)
        If imnuContext.Items.Count > 1 Then
            ' Removing from the back keeps the indexes still to be removed valid.
            For i = imnuContext.Items.Count - 2 To 0 Step -1
                imnuContext.Items.RemoveAt(i)
            Next
        End If
        Dim vaModules() As String

        Dim iIndex As Integer
        Dim s As String
        Dim sFilterValue As String
        ' Only rows with an empty DeletedTime are listed, sorted by Subject.
        s = "select Subject,ROWID,Left from [main] where Parent='" & conWinPIM.GetModuleGroup() & "' and length(DeletedTime)=0 order by Subject"
        sFilterValue = CType(conWinPIM, WinPIM16.DBDirect).Query(s)
        ' An empty result leaves the menu holding just its preserved last item.
        If sFilterValue <> "" Then
            vaModules = Split(sFilterValue, vbNullChar)

            For i = 0 To UBound(vaModules)
                Dim vaTmp() As String
                Dim mnuAction As Divelements.SandRibbon.MenuItem

                ' Rows are separated by vbNullChar and fields by Chr(1), in the order Subject,
                ' ROWID, Left. A row with fewer than three fields throws here.
                vaTmp = Split(vaModules(i), Chr(1))
                mnuAction = New Divelements.SandRibbon.MenuItem()
                mnuAction.Text = vaTmp(0)
                ' The ROWID is kept in Tag so the activation handler can open that record.
                mnuAction.Tag = vaTmp(1)
                If vaTmp(2) = 1 Then
                    mnuAction.Text &= " " & ResourceStrings.GetString(30201)
                End If
                mnuAction.GroupName = "Modules"
                ' iIndex starts at 0 and grows per row, so the modules stay in query order above
                ' the kept item.
                imnuContext.Items.Insert(iIndex, mnuAction)
                AddHandler mnuAction.Activate, AddressOf OnModuleMenuItemActivated
                iIndex = iIndex + 1
            Next
        End If
    End Sub

    Private Sub OnModuleMenuItemActivated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tag holds the ROWID text from RefreshModuleMenu, which CInt turns into the number passed
        ' to OpenNewWindow.
        OpenNewWindow(Nothing, CInt(sender.Tag))
    End Sub

    ' enumerating ribbons

    Private Sub OnMailMenuPopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles MailFilterPopup.BeforePopup
        ' MailFilter values 2, 3 and 4 map to the three items. The default of 1 leaves none of
        ' them checked.
        RebuildRibbonPopup(sender)
        Dim sTmp As Short
        sTmp = ReadOption("Mail", "MailFilter", 1)
        ExportMenuItem.Checked = sTmp = 2
        ImportMenuItem2.Checked = sTmp = 3
        MailFilterFourItem.Checked = sTmp = 4
        RebuildMailAccountMenu(sender)
    End Sub

    ''' <summary>
    ''' Keeps the first three entries of the last menu and rebuilds the rest from MailAccount1,
    ''' MailAccount2 and so on, stopping at the first section whose Mail is empty. It skips accounts
    ''' marked Deleted or of Type 1. Tag is the account number, and the item matching
    ''' POP3AccountFilter is checked. Example: accounts 1 and 3 valid, 2 deleted, 4 without Mail
    ''' gives entries tagged 1 and 3.
    ''' </summary>
    Private Sub RebuildMailAccountMenu(ByRef psbContext As Object)
        Dim i As Short

        Dim mnuContext As Divelements.SandRibbon.Menu = psbContext.Items(psbContext.Items.Count - 1)
        ' Delete if was
        If mnuContext.Items.Count > 3 Then
            For i = mnuContext.Items.Count - 1 To 3 Step -1
                mnuContext.Items.RemoveAt(i)
            Next
        End If
        Dim mnuItemMA As Divelements.SandRibbon.MenuItem
        ' A value of 0 matches no account because numbering starts at 1.
        Dim iPOP3Account As Integer = CInt(Val(ReadOption("Mail", "POP3AccountFilter", 0)))
        Dim iCount As Integer
        i = 0
        Do
            i = i + 1
            If ReadOption("MailAccount" & i, "Mail") = "" Then Exit Do
            If ReadOption("MailAccount" & i, "Deleted") = "" Then
                If ReadOption("MailAccount" & i, "Type", 0) <> 1 Then
                    mnuItemMA = New Divelements.SandRibbon.MenuItem()
                    mnuItemMA.Text = ReadOption("MailAccount" & i, "From")
                    mnuItemMA.Tag = i
                    If iPOP3Account = i Then
                        mnuItemMA.Checked = True
                    End If
                    mnuItemMA.GroupName = "Modules"
                    mnuContext.Items.Add(mnuItemMA)
                    AddHandler mnuItemMA.Activate, AddressOf OnPop3AccountClicked
                    iCount = iCount + 1
                End If
            End If
        Loop
        ' When exactly one account was added, its entry at index 3 is removed, so a lone account
        ' gets no menu item.
        If iCount = 1 Then
            mnuContext.Items.RemoveAt(3)
        End If
    End Sub

    Private Sub OnPop3AccountClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not ReadOnlyOptions() Then
            ' Stores the account number from Tag. The list is reloaded only when options are
            ' writable.
            SaveOption("Mail", "POP3AccountFilter", sender.Tag)
            RefreshMailList()
        End If
    End Sub

    Private Sub OnMailFilterOneClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportMenuItem.Activate
        If Not ReadOnlyOptions() Then
            SaveOption("Mail", "MailFilter", 2)
            RefreshMailList()
        End If
    End Sub

    Private Sub OnMailFilterThreeClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportMenuItem2.Activate
        If Not ReadOnlyOptions() Then
            SaveOption("Mail", "MailFilter", 3)
            RefreshMailList()
        End If
    End Sub

    Private Sub OnMailFilterFourClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailFilterFourItem.Activate
        If Not ReadOnlyOptions() Then
            SaveOption("Mail", "MailFilter", 4)
            RefreshMailList()
        End If
    End Sub

    ''' <summary>
    ''' Resets both filters to their defaults: MailFilter 1 and account 0. Unlike the other filter
    ''' handlers, it does not check ReadOnlyOptions.
    ''' </summary>
    Private Sub OnMailFilterResetLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles MailFilterResetLink.LinkClicked
        SaveOption("Mail", "MailFilter", 1)
        SaveOption("Mail", "POP3AccountFilter", 0)
        RefreshMailList()
    End Sub

#Region "Task"

    ''' <summary>
    ''' TasksListView records which of the six task buttons (0 to 5) is active. TaskStatusFilter 255
    ''' is used for the All view.
    ''' </summary>
    Private Sub OnTaskStatusAllClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskStatusAllButton.Activate
        SaveOption("Task", "TaskStatusFilter", 255)
        EnumerateTasks(, True)
        SaveOption("Task", "TasksListView", 0)
        CheckOnlyButton(sender)
    End Sub

    ''' <summary>
    ''' A Date parameter given Nothing receives Date.MinValue, which is what EnumerateTasks gets for
    ''' the no-date view.
    ''' </summary>
    Private Sub OnTasksNoDateClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksNoDateButton.Activate
        ApplyTaskFilter(Nothing)
        SaveOption("Task", "TasksListView", 1)
        CheckOnlyButton(sender)
    End Sub

    Private Sub OnTaskStatusOpenClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskStatusOpenButton.Activate
        ' iFilterValue starts at 0. The value left after ShiftListFilterValue with argument 2 is
        ' saved as the status filter.
        Dim iFilterValue As Integer
        ShiftListFilterValue(iFilterValue, 2)
        SaveOption("Task", "TaskStatusFilter", iFilterValue)
        EnumerateTasks(, True)
        SaveOption("Task", "TasksListView", 2)
        CheckOnlyButton(sender)
    End Sub

    Private Sub OnTasksTodayClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksTodayButton.Activate
        ApplyTaskFilter(Today)
        SaveOption("Task", "TasksListView", 3)
        CheckOnlyButton(sender)
    End Sub

    Private Sub OnTasksNextWeekClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksNextWeekButton.Activate
        ' The date passed is six days after today.
        ApplyTaskFilter(Today.AddDays(6))
        SaveOption("Task", "TasksListView", 4)
        CheckOnlyButton(sender)
    End Sub

    ''' <summary>
    ''' Builds a status filter from 0 using ShiftListFilterValue with arguments 0, 1 and 3, saves
    ''' it, then enumerates tasks for the given date.
    ''' </summary>
    Private Sub ApplyTaskFilter(ByVal No As Date)
        Dim aFilterValue As Integer
        ShiftListFilterValue(aFilterValue, 0)
        ShiftListFilterValue(aFilterValue, 1)
        ShiftListFilterValue(aFilterValue, 3)
        SaveOption("Task", "TaskStatusFilter", aFilterValue)
        EnumerateTasks(No, True)
    End Sub

    Private Sub OnTasksYesterdayClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TasksYesterdayButton.Activate
        ApplyTaskFilter(Today.AddDays(-1))
        SaveOption("Task", "TasksListView", 5)
        CheckOnlyButton(sender)
    End Sub

    ''' <summary>
    ''' Checks only the buttons in TasksButtonGroup whose Text equals the clicked button's. Buttons
    ''' sharing a caption would be checked together.
    ''' </summary>
    Private Sub CheckOnlyButton(ByVal btn As Divelements.SandRibbon.Button)
        For Each a As Object In TasksButtonGroup.Items
            a.Checked = (btn.Text = a.Text)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Flips and saves the flag, then reads it back to drive the panel. When the calendar is shown,
    ''' tvInfo is undocked so LayoutPanels can place both.
    ''' </summary>
    Private Sub OnToggleDiaryCalendarClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPreviewButton.Activate
        PrintPreviewButton.Checked = Not PrintPreviewButton.Checked
        SaveOption("Memo", "ShowDiaryCalendar", PrintPreviewButton.Checked)
        CalendarPanel.Visible = CBool(ReadOption("Memo", "ShowDiaryCalendar", 0))
        If CBool(ReadOption("Memo", "ShowDiaryCalendar", 0)) Then
            tvInfo.Dock = DockStyle.None
        Else
            tvInfo.Dock = DockStyle.Fill
        End If
        LayoutPanels()
    End Sub

    ''' <summary>
    ''' Find searches the whole tree, but the node is added and removed only at the root.
    ''' InfoEnumerate(False) refills the tree after the Tag node is added.
    ''' </summary>
    Private Sub OnToggleTagClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowTagButton.Activate
        ShowTagButton.Checked = Not ShowTagButton.Checked
        SaveOption("Memo", "ShowTag", ShowTagButton.Checked)
        If ShowTagButton.Checked Then
            If tvInfo.Nodes.Find("T_", True).Length = 0 Then
                tvInfo.Nodes.Add("T_", "", "Tag", "Tag")
                InfoEnumerate(False)
            End If
        Else
            If tvInfo.Nodes.Find("T_", True).Length > 0 Then
                tvInfo.Nodes.RemoveByKey("T_")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Tag toggle, using the root node keyed "S_".
    ''' </summary>
    Private Sub OnToggleDiaryClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDiaryButton.Activate
        ShowDiaryButton.Checked = Not ShowDiaryButton.Checked
        SaveOption("Memo", "ShowDiary", ShowDiaryButton.Checked)
        If Not ShowDiaryButton.Checked Then
            If tvInfo.Nodes.Find("S_", True).Length > 0 Then
                tvInfo.Nodes.RemoveByKey("S_")
            End If
        Else
            If tvInfo.Nodes.Find("S_", True).Length = 0 Then
                tvInfo.Nodes.Add("S_", "", "RDiary", "RDiary")
                InfoEnumerate(False)
            End If
        End If
    End Sub

#Region "ShowDoneTasksInCalendar"
    ''' <summary>
    ''' HideCalendarInStartItem is always set opposite to AboutMenuItem, so the two act as a radio
    ''' pair.
    ''' </summary>
    Private Sub OnCalendarMenuPopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles CalendarMenuPopup.BeforePopup
        RebuildRibbonPopup(sender)
        HelpContentsMenuItem.Checked = ReadOption("Calendar", "ShowDoneTasksInCalendar", 1)
        AboutMenuItem.Checked = ReadOption("Calendar", "ShowInStart", 0)
        HideCalendarInStartItem.Checked = Not AboutMenuItem.Checked
    End Sub

    ''' <summary>
    ''' The read-only check comes before the flip, so the check mark is not changed when options
    ''' cannot be saved.
    ''' </summary>
    Private Sub OnToggleDiaryInCalendarClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButton3.Activate
        If ReadOnlyOptions() Then Exit Sub
        RefreshButton3.Checked = Not RefreshButton3.Checked
        SaveOption("Calendar", "ShowDiaryInCalendar", RefreshButton3.Checked)
        CalendarInit()
    End Sub

    Private Sub OnToggleTasksInCalendarClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButton.Activate
        If ReadOnlyOptions() Then Exit Sub
        ExitButton.Checked = Not ExitButton.Checked
        SaveOption("Calendar", "ShowTasksInCalendar", ExitButton.Checked)
        CalendarInit()
    End Sub

    ''' <summary>
    ''' Setting both items explicitly keeps the pair exclusive. Only the ShowInStart value is
    ''' stored.
    ''' </summary>
    Private Sub OnShowCalendarInStartClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Activate
        AboutMenuItem.Checked = True
        HideCalendarInStartItem.Checked = False
        SaveOption("Calendar", "ShowInStart", AboutMenuItem.Checked)
        CalendarInit()
    End Sub

    Private Sub OnHideCalendarInStartClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles HideCalendarInStartItem.Activate
        AboutMenuItem.Checked = False
        HideCalendarInStartItem.Checked = True
        SaveOption("Calendar", "ShowInStart", AboutMenuItem.Checked)
        CalendarInit()
    End Sub

    ''' <summary>
    ''' Unlike the other two toggles, this one saves without checking ReadOnlyOptions.
    ''' </summary>
    Private Sub OnToggleDoneTasksInCalendarClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpContentsMenuItem.Activate
        HelpContentsMenuItem.Checked = Not HelpContentsMenuItem.Checked
        SaveOption("Calendar", "ShowDoneTasksInCalendar", HelpContentsMenuItem.Checked)
        CalendarInit()
    End Sub

#End Region

    ''' <summary>
    ''' These five delegates share one signature: a Short action, a String and a Short mode.
    ''' </summary>
    Private Delegate Sub InfoCallback(ByVal iAction As Short, ByVal sInfo As String, ByVal iMode As Short)
    Private Delegate Sub PointerCallbackA(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
    Private Delegate Sub ApplyChangeHandler(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
    Private Delegate Sub PointerCallbackC(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
    Private Delegate Sub AddPlanItemHandler(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)

    Public Structure LayoutMetrics
        Dim Major As Integer
        Dim Minor As Integer
        Dim Build As Integer
    End Structure

    ''' <summary>
    ''' Groups the dates, size and layout values the calendar drawing code works with.
    ''' </summary>
    Private Structure DateRange
        Dim StartDate As Date
        Dim DayCount As Short
        Dim FirstVisible As Date
        Dim TargetDate As Date
        Dim LastVisible As Date
        Dim SelectedDate As Date
        Dim Title As String
        Dim DayLabelWidth As Integer
        Dim Area As Rectangle
        Dim GridLeft As Integer
        Dim RowCount As Short
        Dim Expanded As Boolean
        Dim Shown As Boolean
    End Structure

    Public Structure WindowPlacement
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
    End Structure

    Public Structure CursorPosition
        Dim Columns As Integer
        Dim Rows As Integer
    End Structure

    ''' <summary>
    ''' Carries three counts: incoming, outgoing and drafts.
    ''' </summary>
    Public Delegate Sub CountsUpdateHandler(ByVal iIn As Integer, ByVal iOut As Integer, ByVal iDrafts As Integer)
    Public Delegate Sub ProgressCallback(ByVal iProgress As Integer, ByVal e As String())
    Public Delegate Sub RefreshCallback()
End Class
End Namespace

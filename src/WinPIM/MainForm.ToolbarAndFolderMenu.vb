' Handles the main form's ribbon buttons, calendar navigation, colour scheme and the context menus
' of the folder tree and list views, and moves records between folders. Calendar buttons change
' SelectedDate and redraw the view that the form's mode flags pick, while the colour handler
' rebuilds the shared drawing brushes and pens. The folder context menu depends on state set
' elsewhere (_currentNode, _dragSourceNode, _copySourceId, _copyDate, _activeMode): its Opening
' handler sets labels and visibility from that state, and the first entry's Click handler acts on
' the same state. Moving list items runs through lvListView_ItemDrop, which can start a background
' thread for IMAP copies.
Imports System.Threading

Namespace WinPIM
Partial Friend Class MainForm

    Inherits Divelements.SandRibbon.RibbonForm

    Implements IMessageFilter

#Region "Global Variable Declarations for Treeview"

#Region "Fields"
    ''' <summary>
    ''' Target date for the folder-7 context menu; its Opening handler drops the time part unless
    ''' _activeMode is 1, and the first entry's Click handler writes this value to the source
    ''' record.
    ''' </summary>
    Private _copyDate As Date
#End Region

#End Region


#Region "Treeview Code"

#Region "Windows API for Tooltip Code - Required to detect if cursor is over the popup"
    ''' <summary>
    ''' The rectangle is written into the WindowPlacement structure passed by reference; the
    ''' context-menu handler reads its Top and Height fields.
    ''' </summary>
    Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As WindowPlacement) As Integer
    Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As CursorPosition) As Integer
#End Region


    ''' <summary>
    ''' Reads the stored registration date, either from a setting in the startup folder's license
    ''' file or, if that file is missing, from an encrypted registry setting.
    ''' </summary>
    Private Function GetRegistrationDate() As Date
        Dim myStr As String, result As String, RegDate As Date
        myStr = StartupFolder & "wpwlic.wp7"
        If Not FileExists(myStr) Then
            result = DecryptSetting("WinPIM", "Register6", "SN11", "")
            ' Val parses the first four characters as hexadecimal and adds that many days to a
            ' fixed base date; for example "0010" adds 16 days, and text that is not hex gives 0,
            ' which returns the base date itself.
            GetRegistrationDate = DateAdd(DateInterval.Day, Val("&H" & Left(result, 4)), #6/28/1998#)
            Exit Function
        End If
        Dim buffer() As Byte
        Try
            buffer = IO.File.ReadAllBytes(myStr)
        Catch
            ' A file that exists but can't be read clears IsValidated and returns the default Date
            ' instead of throwing.
            IsValidated = False
            GetRegistrationDate = New Date
            Exit Function
        End Try
        ' The first 8 bytes of the file are copied straight into the Date value, so a file shorter
        ' than 8 bytes can't supply a full date.
        MhtBuilder.CopyMemory(RegDate, buffer, 8)
        GetRegistrationDate = RegDate
    End Function

    Private Sub lvMail_BeginLabelEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditDraft.Click
        Dim myText As String
        ' Clears the mail list only when the selected item's subject is found to be a draft.
        myText = GetSelectedSubject(lvMail)
        If MailRecord.IsDraft(myText, -1, "") Then
            lvMail.ClearItems()
        End If
    End Sub

    Private Sub tvMail_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles FilePopup.BeforePopup
        RebuildRibbonPopup(sender)
        ' A fresh contact item is created before the folder popup is filled.
        ContactItem = New WinPIM16.DBContact.Item
        FillFolderPopup(FilePopup)
    End Sub

    Private Sub tvLeftTreeview_AfterLabelEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModuleManagement.Activate

        OnModuleManagementClick(sender, e)


    End Sub

    Private Sub NoteView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewNote.Click
        ' GetBuffer must run first: the StartDate read on the next lines comes from the buffer it
        ' loads for _selectedAppointmentId.
        AppointmentDB.GetBuffer(_selectedAppointmentId)
        Dim NoteDate As Date
        NoteDate = CDate(AppointmentDB.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.StartDate))
        AppointmentIndex.ViewNote(_selectedAppointmentId, NoteDate)
    End Sub


    Private Sub TaskView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewTask.Click
        AppointmentDB.GetBuffer(_selectedAppointmentId)
        ' A task is opened only when none exists yet for the buffered appointment; otherwise the
        ' warning message is shown.
        If Not (AppointmentIndex.CheckIfTaskExists()) Then
            Dim myDate As Date = CDate(AppointmentDB.GetBufferField(WinPIM16.DBAppointment.AppointmentFields.StartDate))
            AppointmentIndex.ViewTask(myDate, _selectedAppointmentId, SelectedDate)
            Exit Sub
        End If
        MsgBox(ResourceStrings.GetString(50149), MsgBoxStyle.Exclamation)
    End Sub


    Private Sub lblToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToday.Click
        Me.ShowDate(Today.Date)
    End Sub

    Private Sub btnJumpToToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPickDate.Click
        OnPickDateClick(sender, e)
    End Sub

#Region "Calendar Toolstrip Buttons"
    Private Sub btnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImapFolders.Click
        Dim folderId As Integer
        ' The folder id comes from the selected mail node's name; CShort throws OverflowException
        ' if the id falls outside the Int16 range.
        GetFolderIdFromName(tvMail.SelectedNode.Name, folderId)
        MailDB.IMAPFolders(CShort(folderId))
        OpenImapFolder(CShort(folderId), "")
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardButton.Click
        ' A GoForward of -1 makes every step in GoPrev positive, so this button moves the calendar
        ' later in time.
        GoPrev(-1)
    End Sub

    ''' <summary>
    ''' Moves SelectedDate by one unit of the current view, scaled by -GoForward: a day in day mode,
    ''' a month in month view, seven days in week view. For example, GoForward = -1 in week mode
    ''' gives AddDays(7), and GoForward = +1 in month mode goes back one month.
    ''' </summary>
    Private Sub GoPrev(ByVal GoForward As Integer)
        If DayMode = True Then
            SelectedDate = SelectedDate.AddDays(-1 * GoForward)
            ' In day mode the redraw depends on AllDayEvents: ResetDate when it is off, otherwise
            ' a week-view redraw into the buffered graphics.
            If Not AllDayEvents Then
                ResetDate(SelectedDate, 0)
            Else
                DrawWeekView(_bufferGraphics, True, SelectedDate)
            End If
        Else
            If Not IsWeekView Then
                SelectedDate = DateAdd(DateInterval.Month, -1 * GoForward, SelectedDate)
                ResetCalendar()

            Else
                SelectedDate = SelectedDate.AddDays(-7 * GoForward)
                DrawTaskView(_bufferGraphics, True, True)
            End If
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        GoPrev(+1)
    End Sub

#End Region

#End Region

    Private Sub btnChangeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeColor.Activate
        ' The free version can't change the colour scheme.
        If IsFreeVersion() Then Exit Sub
        ' Cycles the scheme: 1 becomes 2, 2 becomes 3, and 3 or anything above wraps back to Blue.
        If Ribbon.Renderer.ColorScheme >= 3 Then
            Ribbon.Renderer.ColorScheme = Divelements.SandRibbon.Rendering.Office2007ColorScheme.Blue
        Else
            Ribbon.Renderer.ColorScheme = Ribbon.Renderer.ColorScheme + 1
        End If
        ' The new scheme is saved before the colours are applied.
        WriteSetting("Setting", "ColorScheme", Ribbon.Renderer.ColorScheme)
        ChangeColorScheme()
    End Sub

    ''' <summary>
    ''' Rebuilds every cached brush and pen from the current ribbon colour table and recolours the
    ''' controls that don't follow the ribbon theme on their own.
    ''' </summary>
    Private Sub ChangeColorScheme()
        ' Each old GDI+ brush or pen is disposed before it is replaced, so switching schemes
        ' doesn't leak drawing handles.
        If _textBrush IsNot Nothing Then _textBrush.Dispose()
        _textBrush = New SolidBrush(Ribbon.Renderer.ColorTable.PopupText)
        If _highlightBrush IsNot Nothing Then _highlightBrush.Dispose()
        _highlightBrush = New SolidBrush(Ribbon.Renderer.ColorTable.HighlightColor)
        If _buttonGroupBrush IsNot Nothing Then _buttonGroupBrush.Dispose()
        _buttonGroupBrush = New SolidBrush(Ribbon.Renderer.ColorTable.ButtonGroupBackground)
        If _backgroundBrush IsNot Nothing Then _backgroundBrush.Dispose()
        _backgroundBrush = New SolidBrush(SystemColors.Window)
        MainSplitter.BackColor = Ribbon.Renderer.ColorTable.RibbonChunkTextArea1
        If _gridPen IsNot Nothing Then _gridPen.Dispose()
        _gridPen = New Pen(Ribbon.Renderer.ColorTable.ButtonGroupEdge2)
        Calendar.TitleBackColor = Ribbon.Renderer.ColorTable.ButtonGroupEdge2
        BackButton.FlatAppearance.MouseOverBackColor = Ribbon.Renderer.ColorTable.HighlightColor
        BackButton.FlatAppearance.MouseDownBackColor = Ribbon.Renderer.ColorTable.RibbonChunkPushed
        ForwardButton.FlatAppearance.MouseOverBackColor = Ribbon.Renderer.ColorTable.HighlightColor
        ForwardButton.FlatAppearance.MouseDownBackColor = Ribbon.Renderer.ColorTable.RibbonChunkPushed
        lblToday.ForeColor = Ribbon.Renderer.ColorTable.RibbonText
        StatusLabel2.ForeColor = Ribbon.Renderer.ColorTable.RibbonText
        RibbonHyperlink.ForeColor = Ribbon.Renderer.ColorTable.StatusBarText
    End Sub


    Private Sub cmsButtonBarContextMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenu2.Opening


        ' The header context menu is only useful in Details view, so it is cancelled in every
        ' other view.
        If (Not ActiveListView Is Nothing) AndAlso ActiveListView.View <> View.Details Then
            e.Cancel = True
        End If
        If IsNumeric(ContextMenuOpenItem.Text) Then
            MhtBuilder.ResourceLoadMenuStrings(ContextMenu2)
        End If

        ' VB's And binds tighter than Or, so this cancels when CurrentFolder is below 6 and either
        ' the list is visible with the Recent or search node selected, or the list is in LargeIcon
        ' view.
        If CurrentFolder < 6 AndAlso (lvListView.Visible = True And (
            tvTreeView.SelectedNode.Name = "Recent" Or tvTreeView.SelectedNode.Name = "search") Or lvListView.View = View.LargeIcon) Then
            e.Cancel = True
        End If

        Dim MsgBoxSize As WindowPlacement, ret As Integer, p As CursorPosition, cursorTop As Integer

        ' Nothing below ever sets e.Cancel back to False, so any cancel set above still holds.
        If ActiveListView Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If
        GetCursorPos(p)
        ' Converts the screen cursor row into a position relative to the list view by subtracting
        ' the form top, the ribbon's top and height, and the list view's top.
        cursorTop = p.Rows - Me.Top - CType(Me.MainRibbon, Control).Top - CType(Me.MainRibbon, Control).Height - ActiveListView.Top

        ' The handle returned by this message is used as the window for GetWindowRect; a zero
        ' return leaves MsgBoxSize as its all-zero default.
        ret = SendMessageByLong(CInt(ActiveListView.Handle), 4127, 0, 0)
        If ret <> 0 Then
            ' Get the header window's bounds and size
            Call GetWindowRect(ret, MsgBoxSize)
        End If
        ' The menu is allowed only when the cursor lies above the header bound worked out here; if
        ' no handle came back, the bound is 0, so any cursorTop of 0 or more cancels.
        If cursorTop >= MsgBoxSize.Height - MsgBoxSize.Top Then
            e.Cancel = True
        End If
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuOpenItem.Click
        Dim myFolder As Integer, fCannotDrop As Integer
        ' Folders up to 6 open the group editor for the selected tree node; all higher folders
        ' open the fields dialog.
        If CurrentFolder <= 6 Then
            Dim mynode As TreeNode
            mynode = tvTreeView.SelectedNode

            ' The node's Tag holds the group id; the last argument is False only for tag 1.
            CType(ContactDB, WinPIM16.DBDirect).GetGroupInfo(CInt(mynode.Tag), myFolder, fCannotDrop, mynode.Tag <> 1)
            ' Group 1 always opens with dropping allowed, whatever GetGroupInfo returned.
            If mynode.Tag = 1 Then fCannotDrop = 0

            PopUpGroup(CInt(mynode.Tag), StripGroupSuffix(mynode.Text), StripGroupSuffix(mynode.FullPath), fCannotDrop, myFolder, True)
            mynode = Nothing
        Else
            Dim myp As New FieldsDialog
            myp.ShowDialog()
            If myp.Saved Then
                Select Case CurrentFolder
                    Case 13
                        ' After saved field changes in folder 13, the mail columns are cleared and
                        ' the folder selection is replayed so the columns are rebuilt.
                        lvMail.Columns.Clear()
                        OnFolderSelected(tvMail, New TreeViewEventArgs(tvMail.SelectedNode))
                End Select
            End If
            ' The dialog is disposed after ShowDialog returns, because modal forms are not
            ' disposed on close.
            myp.Dispose()
        End If
    End Sub

#Region "Left side treeview"


    Private Sub cmsContextMenuStrip_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles cmsContextMenuStrip.Closed
        ' Removes the drop-target highlight whether the menu item was used or the menu was
        ' dismissed.
        ClearDropHighlight()
    End Sub

    Private Sub cmtvFolders_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsContextMenuStrip.Opening
        Dim mystr As String

        ' In folder 7 the labels show _copyDate; in other folders they show the current node's
        ' text without its group suffix.
        If CurrentFolder = 7 Then
            If _activeMode = 1 Then
            Else
                ' Only mode 1 keeps the time of day; other modes strip it, so the labels show a
                ' date only.
                _copyDate = _copyDate.Date
            End If
            FirstMenuEntry.Text = ResourceStrings.FormatString(11100, CStr(_copyDate), "", "")
            SecondMenuEntry.Text = ResourceStrings.FormatString(11101, CStr(_copyDate), "", "")
            ThirdMenuEntry.Visible = False
            ' The second entry shows only in mode 1, and the sixth only in modes 3 and 4.
            SecondMenuEntry.Visible = _activeMode = 1
            FirstMenuEntry.Visible = True
            If _activeMode = 4 Or _activeMode = 3 Then
                ToolStripMenuItemClickSix.Text = ResourceStrings.FormatString(60028, CStr(_copyDate), "", "")
                ToolStripMenuItemClickSix.Visible = True
            Else
                ToolStripMenuItemClickSix.Visible = False
            End If
            ToolStripMenuItemClickSeven.Visible = False
        Else
            mystr = StripGroupSuffix(_currentNode.Text)
            FirstMenuEntry.Text = ResourceStrings.FormatString(11100, mystr, "", "")
            SecondMenuEntry.Text = ResourceStrings.FormatString(11101, mystr, "", "")
            ThirdMenuEntry.Text = ResourceStrings.FormatString(11106, mystr, "", "")
            ToolStripMenuItemClickSix.Text = ResourceStrings.FormatString(11104, mystr, "", "")
            ToolStripMenuItemClickSeven.Text = ResourceStrings.FormatString(11105, mystr, "", "")
            ' Folder 11 nodes whose names start with "T_" show only the sixth and seventh entries.
            If CurrentFolder = 11 And _currentNode.Name Like "T_*" Then
                ThirdMenuEntry.Visible = False
                SecondMenuEntry.Visible = False
                FirstMenuEntry.Visible = False
                ToolStripMenuItemClickSix.Visible = True
                ToolStripMenuItemClickSeven.Visible = True
            Else
                ' The list-only entries show only while the list view has focus, so they act on
                ' its selection, not on a tree node.
                ThirdMenuEntry.Visible = ActiveListView.Focused And CurrentFolder <> 13 And CurrentFolder <> 7
                SecondMenuEntry.Visible = ActiveListView.Focused And CurrentFolder < 7
                FirstMenuEntry.Visible = True
                ToolStripMenuItemClickSix.Visible = False
                ToolStripMenuItemClickSeven.Visible = False
            End If
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstMenuEntry.Click
        ' Folder 7 applies _copyDate to the record _copySourceId in the way _activeMode picks;
        ' other folders move either a dragged tree folder or the selected list items to
        ' _currentNode.
        If CurrentFolder = 7 Then
            If IsFreeVersion() Then Exit Sub
            Select Case _activeMode
                Case 1
                    AppointmentDB.GetBuffer(_copySourceId)
                    If AppointmentIndex.CheckIfTaskExists() Then
                        MsgBox(ResourceStrings.GetString(50149), MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                    ' The last argument is True only when all-day events are shown and _copyDate
                    ' falls exactly at midnight.
                    AppointmentIndex.ViewTask(_copySourceId, _copyDate, SelectedDate, AllDayEvents And _copyDate.TimeOfDay.TotalMinutes = 0)
                Case 3 'tasks
                    MailRecord.LoadRecord(_copySourceId)
                    ' Flag bit 2 decides the TaskTag written with the new date: 2 when it is set,
                    ' 1 otherwise.
                    If (MailRecord.GetField(WinPIM16.DBMail.EMailFields.Flags) And 2) > 0 Then
                        CType(MailDB, WinPIM16.DBDirect).Execute("update main set TaskDate='" & FormatSqlDate(_copyDate, False) & "',TaskTag=2 where ROWID=" & CStr(_copySourceId), True)
                    Else
                        CType(MailDB, WinPIM16.DBDirect).Execute("update main set TaskDate='" & FormatSqlDate(_copyDate, False) & "',TaskTag=1 where ROWID=" & CStr(_copySourceId), True)
                    End If
                    RefreshCurrentView()
                Case 4 'notes
                    ContactRecord.LoadRecord(_copySourceId)
                    If (ContactRecord.GetField(WinPIM16.DBContact.ContactFields.Flags) And 2) > 0 Then
                        CType(ContactDB, WinPIM16.DBDirect).Execute("update main set TaskDate='" & FormatSqlDate(_copyDate, False) & "',TaskTag=2 where ROWID=" & CStr(_copySourceId), True)
                    Else
                        CType(ContactDB, WinPIM16.DBDirect).Execute("update main set TaskDate='" & FormatSqlDate(_copyDate, False) & "',TaskTag=1 where ROWID=" & CStr(_copySourceId), True)
                    End If
                    RefreshCurrentView()
                Case 5
                    CType(NoteDB, WinPIM16.DBDirect).Execute("update main set Date='" & FormatSqlDate(_copyDate, False) & "' where rowid=" & CStr(_copySourceId), False)
                    RefreshCurrentView()
            End Select
        ElseIf Not ActiveListView.Focused Then
            If CurrentFolder = 11 Then
                ' A focused tree (not the list) means a folder node was dragged; its Tag holds the
                ' source folder id and _currentNode's Tag holds the target id.
                NoteDB.Move(CStr(_dragSourceNode.Tag), CInt(_currentNode.Tag))
            ElseIf CurrentFolder = 13 Then
                CType(MailDB, WinPIM16.DBDirect).Move(CStr(_dragSourceNode.Tag), CInt(_currentNode.Tag), "")
                Dim myNode As TreeNode
                Dim myName As String
                ' Name, tag and text are captured before Remove so the node can be rebuilt under
                ' the target with the folder icon and a string tag.
                myName = _dragSourceNode.Name
                Dim myTag As Integer
                myTag = CInt(_dragSourceNode.Tag)
                Dim myText As String
                myText = _dragSourceNode.Text
                _dragSourceNode.Remove()
                myNode = _currentNode.Nodes.Add(myName, myText, "FOLDER", "FOLDER")
                myNode.Tag = CStr(myTag)
                _currentNode.Expand()
            Else
                ContactDB.Move(CStr(_dragSourceNode.Tag), CInt(_currentNode.Tag))
            End If
        Else
            lvListView_ItemDrop(CInt(_currentNode.Tag))
        End If
    End Sub

    ''' <summary>
    ''' Moves every selected item of the active list to NewFolderId, removing them from the view
    ''' first and then updating the database for the current folder.
    ''' </summary>
    Private Sub lvListView_ItemDrop(ByVal NewFolderId As Integer)
        ActiveListView.BeginUpdate()
        Dim i As Integer
        Dim idList As String, ghostList As String, uidList As String
        Dim copyThread As Thread
        Dim rowId As Integer
        ' Walks backwards so removing an item doesn't shift the indexes still to be visited.
        For i = ActiveListView.Items.Count - 1 To 0 Step -1
            If ActiveListView.Items(i).Selected Then
                GetRowId(ActiveListView.Items(i).Name, rowId)
                ' Items whose image key starts with "GHOST" are collected by item name rather than
                ' row id and moved by MoveGhosts.
                If Not ActiveListView.Items(i).ImageKey Like "GHOST*" Then
                    AppendToList(idList, CStr(rowId), ",", False)
                Else
                    AppendToList(ghostList, ActiveListView.Items(i).Name, ",", False)
                End If
                If Not ActiveListView.VirtualMode Then
                    ActiveListView.Items.RemoveAt(i)
                Else
                    ActiveListView.RemoveItemAt(i)
                End If
            End If
        Next
        If ActiveListView.VirtualMode Then
            ' In virtual mode the list size is reduced by the number of indices still selected,
            ' and then the selection is cleared.
            ActiveListView.VirtualListSize -= ActiveListView.SelectedIndices.Count
            ActiveListView.SelectedIndices.Clear()
        End If
        ActiveListView.EndUpdate()
        If CurrentFolder = 11 Then
            If idList <> "" Then
                NoteDB.Move(idList, NewFolderId)
            End If
            If ghostList <> "" Then
                NoteRecord.MoveGhosts(ghostList, NewFolderId)
            End If
        ElseIf CurrentFolder = 13 Then
            ' Mail folders whose tree names don't start with "folder_" are moved locally; the rest
            ' are copied on the IMAP server.
            If Not tvMail.SelectedNode.Name Like "folder_*" Then
                CType(MailDB, WinPIM16.DBDirect).Move(idList, NewFolderId, "")
            Else
                _imapFolderId = MailRecord.GetImapFolderId(Nothing)
                ' The host is the node name from position 9 plus the id's digit count; with id 12,
                ' Mid starts at 11, skipping "folder_", the two digits and one more character.
                _imapHost = Mid(tvMail.SelectedNode.Name, 9 + _imapFolderId.ToString().Length)
                ' Replace turns "3,5" into "3','5", so the query reads ROWID in ('3','5').
                uidList = CType(MailDB, WinPIM16.DBDirect).Query("select UID from main where ROWID in ('" & Replace(idList, ",", "','") & "')")
                ' The UIDs and target folder go into shared fields before the thread starts,
                ' because RunImapCopy takes no arguments.
                _pendingUids = uidList
                _imapFolder = GetImapFolderName(_currentNode.Name)
                copyThread = New Thread(AddressOf RunImapCopy)
                copyThread.Start()
                ' The local rows are deleted right after the copy thread starts, without waiting
                ' for it to finish.
                CType(MailDB, WinPIM16.DBDirect).Execute("delete from [Main] where ROWID in ('" & Replace(idList, ",", "','") & "')", False)
            End If
            RefreshMailList()
        Else
            ' When only ghost items were selected, idList is empty, so the database move and
            ' selection refresh are skipped.
            If idList = "" Then
            Else
                ContactDB.Move(idList, NewFolderId)
                RefreshSelection()
            End If
            If ghostList <> "" Then
                ContactRecord.MoveGhosts(ghostList, NewFolderId)
            End If
        End If
    End Sub


#End Region

End Class
End Namespace

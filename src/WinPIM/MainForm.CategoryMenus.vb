' Handles the main form's list, menu and tree actions: dragging selected list rows, opening plan
' menus on right-click, creating plan records from date menu items, setting categories on mail
' rows, and creating mail or note folders that open straight into rename mode. Categories take
' this path: the menu's Opening handler rebuilds one item per stored category name, a click passes
' that name to SetCategoryOnSelected, and that method updates the visible cells and then rewrites
' the Categories column of the selected rows by ROWID. Handlers share form fields such as the last
' mouse position and cached ids. Each menu loads its resource strings when it opens, but only
' while its first item's text is numeric.
Imports System.ComponentModel
Imports WinPIM16
Imports Divelements.SandRibbon

Namespace WinPIM
Partial Friend Class MainForm
    Inherits RibbonForm
    Implements IMessageFilter

#Region " Code from WinPIM"


    '-- Drag-Drop
    Private Sub StartListDrag(ByVal sender As Object)
        ' Nothing happens when dragging is off; otherwise the selection is copied into an array
        ' sized to the selection count.
        If Not AllowDrag Then Exit Sub
        Dim aryx() As ListViewItem
        Dim i As Integer = 0
        ' sender is late-bound; a virtual list cannot enumerate SelectedItems, so that branch
        ' resolves each selected index through Items instead.
        If Not CBool(sender.VirtualMode) Then
            ReDim aryx(sender.SelectedItems.Count - 1)
            Dim collitm1 As System.Windows.Forms.ListViewItem
            For Each collitm1 In sender.SelectedItems
                aryx(i) = collitm1
                i += 1
            Next collitm1
        Else
            ReDim aryx(sender.SelectedIndices.Count - 1)
            i = 0
            For i = 0 To sender.SelectedIndices.Count - 1
                aryx(i) = sender.Items(sender.SelectedIndices(i))
            Next
        End If

        ' The payload is stored under the ListViewItem array type name so a drop target can ask
        ' for that format; Copy and Move are both offered and the target picks one.
        sender.DoDragDrop(New DataObject("System.Windows.Forms.ListViewItem()", aryx), DragDropEffects.Copy Or DragDropEffects.Move)
    End Sub
    Private Sub TrackMouseLocation(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPlan.MouseMove
        ' Keeps the last pointer position over lvPlan for use elsewhere in the form.
        _lastMouseX = e.X
        _lastMouseY = e.Y
    End Sub
    Private Sub ShowPlanContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPlan.MouseUp
        Dim i As Integer
        ' Only a right-button release over a non-empty list with a focused item opens a menu; rows
        ' named Contact_* get none.
        If e.Button = Windows.Forms.MouseButtons.Right And Me.lvPlan.Items.Count > 0 And Me.lvPlan.FocusedItem IsNot Nothing Then
            If lvPlan.FocusedItem.Name Like "Contact_*" Then Exit Sub
            ' The focused item's name and i are passed to GetRegName, and i is then cached as the
            ' id for the menu that opens.
            If Me.lvPlan.Items.Count <> 0 Then GetRegName(Me.lvPlan.FocusedItem.Name, i)
            ' In form type 7 the id goes to _cachedThirdId and AppointmentMenu opens at the
            ' pointer; any other type stores it in _selectedAppointmentId and opens DayMenu.
            If WS_FORM_TYPE = 7 Then
                _cachedThirdId = i
                AppointmentMenu.Show(Me.lvPlan, e.X, e.Y)
            Else
                _selectedAppointmentId = i
                DayMenu.Show(Me.lvPlan, e.X, e.Y)
            End If
        End If
    End Sub

    Private Sub LoadCategoryMenu(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CategoryMenu.Opening
        If IsNumeric(CategoryMenuItem.Text) Then AppState.MhtBuilder.ResourceLoadMenuStrings(Me.CategoryMenu)
    End Sub
    Private Sub ShowToday(ByVal sender As Object, ByVal e As System.EventArgs) Handles CategoryMenuItem.Click
        ' Each date item calls CreatePlanRecord with a start date, 0 or 4, and two flags; the
        ' handlers below differ only in those values.
        CreatePlanRecord(Today, 0, False, False)
    End Sub
    Private Sub ShowTomorrow(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTomorow.Click
        CreatePlanRecord(Today.AddDays(1), 0, False, False)
    End Sub
    Private Sub ShowThisWeek(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuThisWeek.Click
        ' Weekday counts from FIRSTDAYOFWEEKCONST, so subtracting it and adding 2 lands on the
        ' second day of the current week; if Today is day 4, the start is Today minus 2 days.
        CreatePlanRecord(Today.AddDays(-Weekday(Today, FIRSTDAYOFWEEKCONST) + 2), 4, False, False)
    End Sub
    Private Sub ShowNextWeek(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNextWeek.Click
        ' Same anchor as this week plus 7 days, giving the second day of next week.
        CreatePlanRecord(Today.AddDays(-Weekday(Today, FIRSTDAYOFWEEKCONST) + 2 + 7), 4, False, False)
    End Sub
    Private Sub ShowUndated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDateNone.Click
        CreatePlanRecord(Nothing, 0, False, False)
    End Sub
    Private Sub ShowTodayExpanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDateToday.Click
        CreatePlanRecord(Today, 0, True, False)
    End Sub
    Private Sub ShowUndatedExpanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDateOther.Click
        CreatePlanRecord(Nothing, 0, False, True)
    End Sub
    Private Sub ShowSelectedDate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCategoryOther.Click
        ' A result equal to Nothing, the default DateTime, ends the handler without creating a
        ' record.
        Dim catinc As DateTime = DateCalendarForm.SelectDate(Nothing, "")
        If catinc = Nothing Then Exit Sub

        CreatePlanRecord(catinc, 0, False, False)
    End Sub
    Private Sub RebuildMailCategoryMenu(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MailCategoryMenu.Opening
        If IsNumeric(CopyMenuItem.Text) Then AppState.MhtBuilder.ResourceLoadMenuStrings(Me.MailCategoryMenu)

        Dim i As Integer
        ' Items from index 2 up are the categories added on the last opening; removing from the
        ' end keeps lower indexes stable and keeps the two fixed items.
        For i = MailCategoryMenu.Items.Count - 1 To 2 Step -1
            MailCategoryMenu.Items.RemoveAt(i)
        Next
        Dim ir As Integer
        Dim y

        ' Categories is one comma-separated string; an empty string leaves only the fixed items.
        Dim cats As String = DirectCast(NotesDB, DBDirect).Categories
        If cats = "" Then Exit Sub
        y = Split(cats, ",")
        For ir = 0 To UBound(y)
            ' Empty pieces, as from "a,,b" or a trailing comma, are skipped. Items are removed and
            ' rebuilt on every opening, so no item gets the click handler twice.
            If y(ir) <> "" Then
                Dim o As System.Windows.Forms.ToolStripItem = MailCategoryMenu.Items.Add(CStr(y(ir)))
                AddHandler o.Click, AddressOf Me.OnCategoryMenuClick
            End If
        Next

    End Sub

    Private Sub OnCategoryMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        SetCategoryOnSelected(sender.text)
    End Sub

    ''' <summary>
    ''' Passes each lvMail column name to GetRegName and returns the index of the first column whose
    ''' tmpint comes back as 20. With no match, Exit Function returns the Integer default 0.
    ''' </summary>
    Private Function FindCategoryColumn() As Integer
        Dim i, tmpint As Integer
        For i = 0 To lvMail.Columns.Count - 1
            GetRegName(lvMail.Columns(i).Name, tmpint)
            If tmpint = 20 Then GoTo mm
        Next
        Exit Function
mm:
        Return i
    End Function

    Private Sub SetCategoryOnSelected(ByVal activeText As String)
        ' The selected rows' ids are gathered before the visible cells change.
        Dim SubjectPos As Integer = FindCategoryColumn()
        Dim ids As String = GetIDS(lvMail, "")

        Dim mm As Integer
        For mm = 0 To lvMail.Items.Count - 1
            If lvMail.Items(mm).Selected Then
                ' An existing cell at the category column is overwritten. Otherwise blank cells
                ' are appended up to that index and the category is inserted there: a row with 2
                ' cells and column 4 gets blanks at 2 and 3, then the category at 4.
                If lvMail.Items(mm).SubItems.Count > SubjectPos Then
                    lvMail.Items(mm).SubItems(SubjectPos).Text = activeText
                Else
                    Do While lvMail.Items(mm).SubItems.Count < SubjectPos
                        lvMail.Items(mm).SubItems.Add("")
                    Loop
                    lvMail.Items(mm).SubItems.Insert(SubjectPos, New ListViewItem.ListViewSubItem(Nothing, activeText))
                End If
            End If
        Next

        ' Without selected ids the database is left as it is, though the list cells have already
        ' changed.
        If ids = "" Then Exit Sub
        If activeText <> "" Then
            ' Doubling single quotes keeps names with apostrophes inside the SQL literal. Each
            ' comma becomes quote-comma-quote, so A,B turns into ('A','B').
            activeText = Replace(activeText, "'", "''")

            ' Получение ROWID's категорий, имена которых переданы в этой функции параметром activeText
            activeText = DirectCast(NotesDB, DBDirect).Query("select ROWID from Categories where Name in ('" & Replace(activeText, ",", "','") & "')")

            ' The Query result is split on Chr(0) separators and wrapped in commas, so 3 Chr(0) 7
            ' becomes ,3,7,. An empty activeText skips the lookup and clears the column.
            activeText = "," & Replace(activeText, Chr(0), ",") & ","
        End If
        ' Обновление выделенных записей в базе данных. Замена имён категорий ROWID'ами
        DirectCast(NotesDB, DBDirect).Execute("update [main] set Categories='" & activeText & "' where ROWID in ('" & Replace(ids, ",", "','") & "')", False)
    End Sub
    Private Sub ClearSelectedCategories(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenuItem.Click
        ' An empty name clears the category cell of every selected row and writes an empty
        ' Categories value.
        SetCategoryOnSelected("")
    End Sub
    Private Sub PickCategoryForMail(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectCat.Click
        ' Needs a focused row. Its category cell text is handed to SelectCategory, and only a True
        ' result continues.
        Dim es As String = lvMail.FocusedItem.SubItems(FindCategoryColumn()).Text
        If AppState.MhtBuilder.SelectCategory(es) Then
            ' The focused row's Tag is the record id; that record's Categories field is saved with
            ' es.
            Dim itm As New DBMail.Item(CInt(Me.lvMail.FocusedItem.Tag))
            itm.SetField(DBMail.EMailFields.Categories, es)
            itm.Save("", Nothing, False)
            ' A native message result of 1 stops here; otherwise es is applied to all selected
            ' rows as well.
            If lvMail.GetNativeMessageResult() = 1 Then Exit Sub
        Else
            Exit Sub
        End If

        SetCategoryOnSelected(es)
    End Sub

    Private Sub NewContact(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactCategoryMenuItem.Click
        NotesDB.NewWindow("", 0, False, Nothing)
    End Sub

    Private Sub RunMailCommand(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMailCommand.Click
        OnAllMailRequested(sender, Nothing)
    End Sub
    Private Sub RunNoteCommand(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNoteCommand.Click
        OnShowOptionsClick2(sender, Nothing)
    End Sub

    Private Sub LoadContactCategoryMenu(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContactCategoryMenu.Opening
        If IsNumeric(ContactCategoryMenuItem.Text) Then AppState.MhtBuilder.ResourceLoadMenuStrings(Me.ContactCategoryMenu)
    End Sub
    Private Sub ToggleModeThirteen(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToggleThirteen.Click
        ' Each toggle closes the main window when already in that form type, otherwise it opens
        ' the edit form; type 11 opens form 12 with _modeElevenId.
        If WS_FORM_TYPE = 13 Then CloseMainWindow() Else ShowEditForm(13, _currentMailId)
    End Sub

    Private Sub ToggleModeEleven(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToggleEleven.Click
        If WS_FORM_TYPE = 11 Then CloseMainWindow() Else ShowEditForm(12, _modeElevenId)
    End Sub

    Private Sub CreateMailFolder(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim nNode As TreeNode
        ' Under a folder_* node only a tree node with the localized default name is added, and
        ' nothing is saved.
        If tvMail.SelectedNode.Name Like "folder_*" Then
            nNode = tvMail.SelectedNode.Nodes.Add("", ResourceStrings.GetLangString(30130), "FOLDER", "FOLDER")
            tvMail.SelectedNode = nNode
        Else

            Dim newFolder As New DBMail.Item()
            With newFolder
                .SetField(DBMail.EMailFields.Name, ResourceStrings.GetLangString(30130))
                .SetField(DBMail.EMailFields.Activity, 9)
            End With
            ' The record is saved with the default name and activity 9, and the returned id builds
            ' the node name C_<id>.
            Dim NewFolderID As Integer = newFolder.Save("", Nothing, False)
            ' A node already named C_<id> is reused. Otherwise a new one goes under the root
            ' "folder" node when Parent is 0, or under C_<Parent>.
            If tvMail.Nodes.Find("C_" & NewFolderID, True).Length <> 0 Then
                nNode = tvMail.Nodes.Find("C_" & NewFolderID, True)(0)
            Else
                nNode = New TreeNode(newFolder.GetField(DBMail.EMailFields.Name))
                nNode.Tag = NewFolderID
                nNode.ImageKey = "FOLDER"
                nNode.SelectedImageKey = "FOLDER"
                nNode.Name = "C_" & NewFolderID
                Dim parntno As TreeNode
                If newFolder.Parent = 0 Then
                    parntno = tvMail.Nodes.Item("folder")
                Else
                    parntno = tvMail.Nodes.Find("C_" & newFolder.Parent, True)(0)
                End If
                parntno.Nodes.Add(nNode)
            End If
            tvMail.SelectedNode = nNode
        End If
        tvMail.Focus()
        ' DoEvents lets focus and selection settle before BeginEdit opens the label editor.
        Application.DoEvents()
        tvMail.LabelEdit = True
        tvMail.SelectedNode.BeginEdit()
    End Sub
    Private Sub CreateNoteFolder(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When InfoSystemFormCategory is set and the selected node is not a root, a category is
        ' created instead of a folder.
        If InfoSystemFormCategory AndAlso tvInfo.SelectedNode.Parent IsNot Nothing Then
            CreateCategory()
        Else
            ConfirmBindWindowClose()

            Dim nNode As TreeNode
            Dim msItem As New DBNote.Item
            With msItem
                Dim parent As Integer
                ' The parent comes from the node's Tag only when the node shows the folder image.
                ' A Tag of 0 and any non-folder node both give parent 1, which is stored in the
                ' priority field.
                If tvInfo.SelectedNode.SelectedImageKey = "FOLDER" Then
                    parent = tvInfo.SelectedNode.Tag
                    If parent = 0 Then parent = 1
                Else
                    parent = 1
                End If

                .SetField(DBNote.NoteFields.name, ResourceStrings.GetLangString(30130))
                .SetField(DBNote.NoteFields.creationTime, Now)
                ' When the Private option is nonzero, AppTitle is written to modifyTime and
                ' userCreate.
                If GetOpt("Setting", "Private", 0) <> 0 Then
                    .SetField(DBNote.NoteFields.modifyTime, AppState.AppTitle)
                    .SetField(DBNote.NoteFields.userCreate, AppState.AppTitle)
                End If
                .SetField(DBNote.NoteFields.activity, 9)
                .SetField(DBNote.NoteFields.priority, parent)

                Dim NewFolderID As Integer = .Save("", False)
                If tvInfo.Nodes.Find("C_" & NewFolderID, True).Length = 0 Then
                    nNode = New TreeNode(msItem.GetField(DBNote.NoteFields.name))
                    nNode.Tag = NewFolderID
                    nNode.ImageKey = "FOLDER"
                    nNode.SelectedImageKey = "FOLDER"
                    nNode.Name = "C_" & NewFolderID
                    Dim parntno As TreeNode
                    ' Parent 1 attaches under node C_0 and any other parent under C_<Parent>,
                    ' matching the mapping above.
                    If .Parent <> 1 Then
                        parntno = tvInfo.Nodes.Find("C_" & .Parent, True)(0)
                    Else
                        parntno = tvInfo.Nodes.Item("C_0")
                    End If
                    parntno.Nodes.Add(nNode)
                Else
                    nNode = tvInfo.Nodes.Find("C_" & NewFolderID, True)(0)
                End If

                tvInfo.SelectedNode = nNode

                tvInfo.Focus()
                Application.DoEvents()
                tvInfo.LabelEdit = True

                nNode.BeginEdit()
            End With
        End If
    End Sub
    Private Function IsNodeUnder(ByVal ITID As Integer, ByVal PID As Integer) As Boolean
        ' A PID of 0 marks cut mode; a PID of 1 is then treated as 0, so it looks up the root node
        ' C_0.
        Dim CutMode As Boolean = (PID = 0)
        If PID = 1 Then PID = 0
        Dim tmpfld As AppState.ClipboardEntry
        Dim i As Integer
        ' arFolders is scanned from 1. If no entry has Index ITID, i ends at Count+1 and the
        ' function returns False.
        For i = 1 To arFolders.Count
            tmpfld = arFolders(i)
            If tmpfld.Index = ITID Then Exit For
        Next
        If i > arFolders.Count Then Return False
        ' For a MyType entry, False comes back when the target is the entry's own node or its
        ' parent, or lies under it by full path, such as target A\B\C for entry A\B.
        If tmpfld.MyType Then
            Dim parnd As TreeNode = InfoTreeView.Nodes.Find("C_" & PID, True)(0)
            Dim selnd As TreeNode = InfoTreeView.Nodes.Find("C_" & tmpfld.FolderData(1), True)(0)
            If parnd.FullPath Like selnd.FullPath & InfoTreeView.PathSeparator & "*" Or _
            parnd.Name = selnd.Parent.Name Or _
            selnd.Name = parnd.Name Then
                Return False
            End If
        Else
            ' Entries without MyType are refused only in cut mode.
            If CutMode Then
                Return False
            End If
        End If
        Return True
    End Function
#End Region

End Class
End Namespace

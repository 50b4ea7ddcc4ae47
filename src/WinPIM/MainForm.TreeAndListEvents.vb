' Drives the main form's folder tree and item list. Selecting a tree node loads that folder's
' items, or a saved search's results, into the list. Right clicks open context menus, and tree
' drags highlight valid drop targets before a drop shows a menu. The list's column widths, sort
' state and field order are kept as a tab-joined string in the Photo column of the folder's row in
' the main table. OnBeforeSelect stores the layout of the folder being left before OnNodeSelected
' reads the layout of the new one. Drag state is shared through _currentNode and _dragSourceNode.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Text
Imports WinPIM16
Imports System.Drawing.Imaging
Imports System.Data.SQLite
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports System.Reflection
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Last node highlighted as a valid drop target by UpdateDropHighlight. OnTreeDragDrop shows
    ''' its menu only when this is set, and CreateContact uses it as the parent when _pendingClick
    ''' is True.
    ''' </summary>
    Private _currentNode As TreeNode
    ''' <summary>
    ''' Tree node being dragged, set in OnItemDrag3. UpdateDropHighlight reads it to refuse drops
    ''' onto the node itself, its direct parent or any of its descendants.
    ''' </summary>
    Private _dragSourceNode As TreeNode
    ''' <summary>
    ''' When True, CreateContact puts the new item under _currentNode instead of under the selected
    ''' folder.
    ''' </summary>
    Private _pendingClick As Boolean

    Friend WithEvents Ribbon As Divelements.SandRibbon.RibbonManager

    Private Sub OnNodeSelected(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs)
        Dim nodex As TreeNode
        Dim xContactRowID As Integer
        Dim xWhere As String
        Dim dt As System.Data.DataTable

        nodex = eventArgs.Node
        ' Root nodes are expanded whenever they are selected, so their child folders are visible.
        If nodex.Parent Is Nothing Then
            If nodex.IsExpanded = False Then
                nodex.Expand()
            End If
        End If

        AppState.SaveCurrFilterFolder()

        ' From here on, runtime errors are skipped and execution continues with the next statement
        ' instead of raising.
        On Error Resume Next

        ' The bare "search" node loads no list. It opens the search dialog only when the tree has
        ' focus and no saved searches hang beneath it.
        If nodex.Name = "search" Then
            If (tvTreeView.Focused) And nodex.Nodes.Count = 0 Then
                OnSearchClick(Nothing, Nothing)
            End If
            Exit Sub
        End If

        If nodex.Name Like "search*" Then
            ' A saved search has no folder row of its own, so the list takes its column layout
            ' from row 1, but only when it has no columns yet.
            If lvListView.Columns.Count = 0 Then
                dt = DirectCast(AppState.Database, WinPIM16.DBDirect).Query("select Photo,CustomField5,CustomField6 from main where rowid=1")

                Call LoadColumnLayout(dt)
            End If
            ResetListView()

            Dim xTagItem() As String
            Dim tagSearchList() As String
            Dim tagSearchItem() As String

            ' The tag is split at ",;" into a header and criteria. The header's ",," parts give
            ' the sort column at index 1 and a flag at index 2. Each criterion needs exactly five
            ' ",," parts or it is skipped. For example, "x,,2,,True,;1,,3,,0,,abc,,1" gives the
            ' header x, 2, True and one criterion with parts 1, 3, 0, "abc", 1.
            xTagItem = Split(CStr(nodex.Tag), ",;")

            tagSearchList = Split(xTagItem(0), ",,")

            For xIter As Int32 = 1 To xTagItem.Length - 1
                tagSearchItem = Split(xTagItem(xIter), ",,")
                If tagSearchItem.Length <> 5 Then Continue For

                ' Criteria are joined with " and ", each one in parentheses. If no criterion is
                ' valid, an empty filter is passed.
                If xWhere <> "" Then
                    xWhere &= " and "
                End If

                xWhere &= "(" & AppState.ContactDatabase.BuildWhereCriteria(CInt(tagSearchItem(0)), CInt(tagSearchItem(1)), CInt(tagSearchItem(2)), CStr(tagSearchItem(3)), CInt(tagSearchItem(4))) & ")"

            Next
            AppState.ContactDatabase.PopulateListView(lvListView, xWhere, CInt(tagSearchList(1)), CBool(tagSearchList(2)))

            RefreshSelection()

            SetTruncatedText(ResourceStrings.GetFormatted(30167, CStr(lvListView.Items.Count), "", ""))
            Exit Sub
        End If


        ' ParseNodeId takes the numeric id from the node name. An id of 0 maps to row 1, the same
        ' row that saved searches use.
        AppState.ParseNodeId(nodex.Name, xContactRowID)

        If xContactRowID = 0 Then xContactRowID = 1

        ' This reads the stored layout of the selected folder, which SavePhoto writes into Photo,
        ' before LoadListItems fills the list.
        dt = DirectCast(AppState.Database, WinPIM16.DBDirect).Query("select Photo,CustomField5,CustomField6 from main where rowid=" & CStr(xContactRowID))

        LoadColumnLayout(dt)

        LoadListItems()

        Cursor = Cursors.Default

        ' Nodes with a Tag show the item count in the status text. Nodes without one show a fixed
        ' message instead.
        If nodex.Tag <> "" Then
            SetTruncatedText(ResourceStrings.GetFormatted(30167, CStr(lvListView.Items.Count), "", ""))
        Else
            SetTruncatedText(ResourceStrings.GetString(30119))

        End If

        UpdateTitle()

        nodex.EnsureVisible()
        RefreshSelection()

    End Sub

    Private Sub OnLabelEditFinished(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.NodeLabelEditEventArgs)
        EditButton.Enabled = False
        NewFolderButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs while SelectedNode is still the node being left, so SavePhoto stores that folder's
    ''' layout. When the target is a search node, nothing is saved here.
    ''' </summary>
    Private Sub OnBeforeSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewCancelEventArgs)
        If eventArgs.Node.Name Like "search*" Then
            Exit Sub
        End If

        SavePhoto()
    End Sub

    ''' <summary>
    ''' Drag coordinates arrive in screen space and are converted to tree client space. The drop
    ''' itself is handled through DropContextMenu, shown only if a valid target was highlighted.
    ''' </summary>
    Private Sub OnTreeDragDrop(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs)

        Dim ScreenCoord As Point
        ScreenCoord = New Point(eventArgs.X, eventArgs.Y)

        ScreenCoord = tvTreeView.PointToClient(ScreenCoord)
        If Not _currentNode Is Nothing Then
            DropContextMenu.Show(tvTreeView, ScreenCoord)
        End If
    End Sub

    Private Sub OnListDragEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs)
        Dim data As IDataObject
        data = eventArgs.Data
        ' Only arrays of list items are accepted, as a Move; every other data format shows the
        ' no-drop cursor.
        If data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
            eventArgs.Effect = System.Windows.Forms.DragDropEffects.Move
        Else
            eventArgs.Effect = System.Windows.Forms.DragDropEffects.None
        End If

    End Sub

    Private Sub OnDragLeave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Call ClearDropHighlight()

    End Sub

    Private Sub OnTreeDragOver(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs)
        UpdateDropHighlight(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Works out whether the node under the pointer can take the drop, and moves the highlight onto
    ''' it.
    ''' </summary>
    Private Sub UpdateDropHighlight(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs)
        Dim ScreenCoord As Point
        ScreenCoord = New Point(eventArgs.X, eventArgs.Y)
        ScreenCoord = AppState.MainTreeView.PointToClient(ScreenCoord)
        Dim i As TreeNode
        Dim bGoodDestination As Boolean

        i = DirectCast(eventSender, TreeView).GetNodeAt(ScreenCoord)
        If i Is Nothing = False Then
            ' Folder ("C_") targets follow two sets of rules. If the list has focus, list items
            ' are being dragged, and any folder except the current one and "C_0" is valid.
            ' Otherwise a tree node is being dragged; see the next check.
            If i.Name Like "C_*" Then
                If AppState.MainListView.Focused Then

                    If i.Name <> AppState.MainTreeView.SelectedNode.Name Then
                        bGoodDestination = True
                    End If

                    If i.Name = "C_0" Then
                        bGoodDestination = False
                    End If
                Else
                    ' The target is refused if it is the source node, the source's parent, or a
                    ' descendant of the source (its FullPath starts with the source path plus the
                    ' separator). "C_1" is also refused.
                    If (i.FullPath Like _dragSourceNode.FullPath & AppState.MainTreeView.PathSeparator & "*") Or (_dragSourceNode.Parent IsNot Nothing AndAlso i.Name = _dragSourceNode.Parent.Name) Or (_dragSourceNode.Name = i.Name) Then
                        bGoodDestination = False
                    Else
                        bGoodDestination = (i.Name <> "C_1")
                    End If
                End If
            ElseIf i.Name Like "T_*" And i.Name.Length > 2 Then
                bGoodDestination = True
            End If
        End If
        If bGoodDestination = False Then
            eventArgs.Effect = System.Windows.Forms.DragDropEffects.None
            ' ClearDropHighlight only recolours the node; _currentNode still points at the last
            ' valid target.
            Call ClearDropHighlight()
        Else
            eventArgs.Effect = System.Windows.Forms.DragDropEffects.Move
            ' Moving onto a different valid node first removes the highlight from the previous
            ' one.
            If Not _currentNode Is Nothing Then If i.Name <> _currentNode.Name Then Call ClearDropHighlight()

            With i
                ' Colours are compared as strings, and BackColor is assigned only when it differs,
                ' which avoids a redundant repaint.
                If .BackColor.ToString = Ribbon.Renderer.ColorTable.HighlightColor.ToString Then

                Else
                    .BackColor = Ribbon.Renderer.ColorTable.HighlightColor
                End If
            End With

            _currentNode = i

        End If

    End Sub

    ' Reverting the BackColor of the last highlighted node.
    Private Sub ClearDropHighlight()
        ' The node is set to plain white, not to whatever colour it had before being highlighted.
        If Not _currentNode Is Nothing Then
            With _currentNode
                If .BackColor.ToArgb = System.Drawing.Color.White.ToArgb Then
                Else
                    .BackColor = System.Drawing.Color.White
                End If
            End With
        End If
    End Sub

    Private Sub OnItemDrag3(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemDragEventArgs)

        ' Set the drag node and initiate the DragDrop.
        _dragSourceNode = eventArgs.Item
        ' The payload is published under the TreeNode format name. OnListDragEnter accepts only
        ' list-item arrays, so a tree node cannot be dropped on the list.
        eventSender.DoDragDrop(New System.Windows.Forms.DataObject("System.Windows.Forms.TreeNode", _dragSourceNode), System.Windows.Forms.DragDropEffects.Move)

    End Sub

    Private Sub OnTreeKeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            NewItemClick(eventSender, eventArgs)
        End If
        If eventArgs.KeyCode = Keys.X And eventArgs.Control Then
            CopySelection(eventSender, eventArgs)
        End If
        If eventArgs.KeyCode = Keys.V And eventArgs.Control Then
            PasteClipboard(eventSender, eventArgs)
        End If
    End Sub

    Private Sub OnTreeMouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim xSNode As TreeNode

        If eventArgs.Button = MouseButtons.Right Then
            ' A right click first selects the node under the pointer, so the menu acts on that
            ' node. Selection changes only when a different node was hit, because a change fires
            ' the tree's selection events.
            xSNode = tvTreeView.HitTest(eventArgs.Location).Node

            If xSNode Is Nothing = False Then
                If tvTreeView.SelectedNode.Name = xSNode.Name Then
                Else
                    tvTreeView.SelectedNode = xSNode
                End If

                ' Folder and saved-search nodes get FolderContextMenu; all other nodes get
                ' ContextPopup1.
                If (xSNode.Name Like "C_*") Or (xSNode.Name Like "search*") Then
                    FolderContextMenu.Show(tvTreeView, eventArgs.X, eventArgs.Y)
                Else
                    Dim ScreenCoord As Point
                    ScreenCoord = New Point(eventArgs.X, eventArgs.Y)
                    ContextPopup1.ShowStandalone(tvTreeView, ScreenCoord, False)
                End If
            End If
        End If

    End Sub

    Public Sub SavePhoto()
        Dim xSearchTextBefore As String
        Dim xcontactID As Integer

        If tvTreeView.SelectedNode Is Nothing = False Then xSearchTextBefore = tvTreeView.SelectedNode.Name

        ' Layouts are stored only for folder nodes whose name contains "C_", and only while the
        ' list has columns. InStr returns a position, so any match counts as True.
        If lvListView.Columns.Count > 0 And InStr(xSearchTextBefore, "C_") Then
            AppState.ParseNodeId(xSearchTextBefore, xcontactID)

            If xcontactID = 0 Then xcontactID = 1

            Dim xStr As String
            Dim xCurStr As String

            ' The layout string held in the list's Tag is compared with the current one, and the
            ' database is written only when they differ.
            xStr = CStr(lvListView.Tag)

            xCurStr = SaveColumnLayout2()

            If xStr = xCurStr Then Exit Sub

            ' Single quotes are doubled so the layout string stays inside the SQL literal.
            DirectCast(AppState.Database, WinPIM16.DBDirect).Execute("update main set Photo='" & Replace(xCurStr, "'", "''") & "' where rowid=" & CStr(xcontactID), True)

        End If
    End Sub

    ''' <summary>
    ''' Builds the layout string that SavePhoto stores. Slots 2 to 5 of _columnLayoutStore are
    ''' refreshed; the other slots keep their earlier values. With no columns, it returns Nothing.
    ''' </summary>
    Public Function SaveColumnLayout2() As String
        Dim xRetStr As String

        If lvListView.Columns.Count > 0 Then
            Dim xColWidth As String

            For xIter As Int16 = 0 To lvListView.Columns.Count - 1
                ' The "Recent" column is left out of the widths. Each other width is turned from
                ' pixels into twips and kept as a Short, giving a string such as "1500,2000".
                If lvListView.Columns(xIter).Name = "Recent" Then Continue For

                If xColWidth = "" Then
                Else
                    xColWidth = xColWidth & ","
                End If
                xColWidth &= CShort(PixelsToTwipsX(lvListView.Columns(xIter).Width))
            Next

            _columnLayoutStore(2) = xColWidth
            _columnLayoutStore(3) = lvListView.SortDirection
            _columnLayoutStore(4) = lvListView.SortColumn

            ' Sort direction and sort column are saved both into the layout slots and through
            ' AppState.SaveSortKeys.
            AppState.SaveSortKeys(lvListView)

            Dim xFieldstr As String

            With lvListView
                For idx As Int16 = 0 To .Columns.Count - 1
                    ' One field id is written per column index, from AppState.ColumnFieldIds. The
                    ' trailing comma is cut off afterwards.
                    xFieldstr = xFieldstr & CType(AppState.ColumnFieldIds(idx), String) & ","
                Next
            End With

            xFieldstr = Strings.Left(xFieldstr, Len(xFieldstr) - 1)

            _columnLayoutStore(5) = xFieldstr

            xRetStr = Join(_columnLayoutStore, vbTab)

        End If

        Return xRetStr
    End Function

    ''' <summary>
    ''' xColHeaderWidth holds comma-separated widths in twips: the Name column first, then one width
    ''' per list field.
    ''' </summary>
    Private Sub RebuildColumns(Optional ByVal xColHeaderWidth As String = "")
        Dim strField As String
        Dim xFieldColumn As Int16
        Dim idx As Int16
        Dim xColWidth As Object
        Dim colHeader As ColumnHeader

        lvListView.Columns.Clear()

        If AppState.ListFields Is Nothing Then
            lvListView.Columns.Add("Name", ResourceStrings.GetString(21602) & "  ", 100)
        Else

            xColWidth = Split(xColHeaderWidth, ",")

            ' The array is resized to hold the Name column plus one entry per field. Missing or
            ' zero widths become 1350 twips, and all widths are then converted to pixels. For
            ' example, "1500,,2000" with two fields gives 1500, 1350 and 2000 twips.
            ReDim Preserve xColWidth(UBound(AppState.ListFields) + 1)

            For idx = 0 To UBound(xColWidth)
                If Val(xColWidth(idx)) = 0 Then xColWidth(idx) = 1350

                xColWidth(idx) = TwipsToPixelsX(CShort(xColWidth(idx)))

            Next

            lvListView.Columns.Add("Name", ResourceStrings.GetString(21602) & "  ", xColWidth(0))

            idx = 1

            If Not AppState.IsFieldListEmpty(AppState.ListFields) Then

                ' perform the following for each field selected

                For xFieldColumn = 0 To UBound(AppState.ListFields)
                    strField = AppState.Database.FieldDefineName(AppState.ListFields(xFieldColumn))

                    ' idx is incremented before it is used, so field n takes width n + 1; width 0
                    ' belongs to Name.
                    idx = idx + 1
                    colHeader = lvListView.Columns.Add("", strField, xColWidth(idx - 1))

                    ' now make sure it can be sorted for date fields

                    Select Case AppState.ListFields(xFieldColumn)

                        ' Date fields are tagged "Date" so sorting treats them as dates.
                        Case CShort(WinPIM16.DBContact.ContactFields.LastModified), CShort(WinPIM16.DBContact.ContactFields.MailLastRecvDate), CShort(WinPIM16.DBContact.ContactFields.MailLastSentDate)
                            colHeader.Tag = "Date"

                        ' The email flag field becomes a 28-pixel icon column with no text, named
                        ' "_" plus the field's number.
                        Case CShort(WinPIM16.DBContact.ContactFields.EmailFlag)
                            colHeader.Name = "_" & CStr(WinPIM16.DBContact.ContactFields.EmailFlag)
                            colHeader.Width = 28
                            colHeader.Text = ""
                            colHeader.ImageKey = "FLAG"

                    End Select

                Next
            End If
        End If
        ' Only the "Recent" node gets an extra date column, which SaveColumnLayout2 leaves out of
        ' the stored widths.
        If tvTreeView.SelectedNode.Name <> "Recent" Then Exit Sub

        colHeader = lvListView.Columns.Add("", ResourceStrings.GetString(50082), 100)
        colHeader.Tag = "Date"
        colHeader.Name = "Recent"

    End Sub

    Private Function ShowLoginDialog() As Boolean
        Dim pp As LoginForm
        ' Any earlier default instance is disposed first, so a fresh form is used. Show followed
        ' by Hide creates the form's window before ShowLogin runs.
        My.MyApplication.FormInstances.LoginForm.Dispose()
        pp = My.MyApplication.FormInstances.LoginForm
        pp.Show()
        pp.Hide()
        pp.ShowLogin()
        pp.cboUser.Text = AppState.AppTitle
        pp.TopMost = True

        pp.ShowDialog()

        ' The result is LoginAccepted. An automatic login also updates the login state, and the
        ' form is disposed again afterwards.
        ShowLoginDialog = pp.LoginAccepted
        If pp.AutoLoggedIn Then
            AppState.UpdateLoginState(False)
        End If
        My.MyApplication.FormInstances.LoginForm.Dispose()
        pp = Nothing
    End Function

    Private Sub OnRefreshClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        AppState.ContactDatabase.RefreshData(False, "", "", Nothing)
    End Sub

    Private Sub OnNewItemClick(eventSender As Object, eventArgs As EventArgs)
        ' Panel 11 makes a note folder and panel 13 a mail folder. Any other panel creates a
        ' contact folder, but only when AppState.CanEdit is True.
        Select Case AppState.ActivePanel
            Case 11
                CreateNoteFolder(eventSender, eventArgs)
            Case 13
                CreateMailFolder(eventSender, eventArgs)
            Case Else
                If AppState.CanEdit Then
                    ' In the new layout, with a non-root node selected, creation is handed to
                    ' AppState.CreateChildItem and no tree node is built here.
                    If AppState.IsNewLayout AndAlso tvTreeView.SelectedNode.Parent IsNot Nothing Then
                        AppState.CreateChildItem()
                        Exit Sub
                    End If

                    Dim nodeParent As TreeNode
                    Dim nodex As TreeNode
                    Dim cci As WinPIM16.DBContact.Item

                    cci = CreateContact()

                    ' A node already present for the new item is reused rather than added a second
                    ' time.
                    If tvTreeView.Nodes.Find("C_" & CStr(cci.GetPointer()), True).Length = 0 Then
                        nodex = New TreeNode(CStr(cci.GetField(WinPIM16.DBContact.ContactFields.Name)))
                        nodex.Tag = cci.GetPointer()
                        nodex.ImageKey = "FOLDER"
                        nodex.SelectedImageKey = "FOLDER"
                        nodex.Name = "C_" & CStr(cci.GetPointer())

                        ' A parent of 1 means top level, so the node goes under "C_0". Otherwise
                        ' it goes under the first node found for the parent's id.
                        If cci.Parent <> 1 Then
                            nodeParent = tvTreeView.Nodes.Find("C_" & CStr(cci.Parent), True)(0)
                        Else
                            nodeParent = tvTreeView.Nodes("C_0")
                        End If

                        nodeParent.Nodes.Add(nodex)
                    Else
                        nodex = tvTreeView.Nodes.Find("C_" & CStr(cci.GetPointer()), True)(0)
                    End If

                    ' The new node is selected and put into label edit, so the default name can be
                    ' typed over at once.
                    tvTreeView.SelectedNode = nodex
                    tvTreeView.LabelEdit = True
                    nodex.BeginEdit()
                End If
        End Select

    End Sub

    Private Function CreateContact() As WinPIM16.DBContact.Item
        '*************************************************************
        'Creates a contact
        '*************************************************************
        Dim cci As WinPIM16.DBContact.Item
        Dim nodex As TreeNode
        Dim xID As Integer

        cci = New WinPIM16.DBContact.Item

        ' New items get the default name from resource 30130. When the "Private" setting is
        ' nonzero, the user from AppState.AppTitle becomes both owner and creator.
        cci.SetField(WinPIM16.DBContact.ContactFields.Name, CStr(ResourceStrings.GetString(30130)))

        If CDbl(AppState.ReadSetting("Setting", "Private", "0")) <> 0 Then
            cci.SetField(WinPIM16.DBContact.ContactFields.Owner, AppState.AppTitle)
            cci.SetField(WinPIM16.DBContact.ContactFields.Creator, AppState.AppTitle)
        End If

        If _pendingClick = False Then
            nodex = AppState.GetSelectedFolderNode(Nothing)
        Else

            nodex = _currentNode
        End If

        ' The parent id comes from the folder node's name. An id of 0 becomes 1, the top-level
        ' value that OnNewItemClick maps to "C_0".
        AppState.ParseNodeId(nodex.Name, xID)

        If xID <> 0 Then
            cci.Parent = xID
        Else
            cci.Parent = 1
        End If

        cci.SetField(WinPIM16.DBContact.ContactFields.Access, 9)

        cci.Save(False)

        Return cci

    End Function


    Private Sub OnDetailsViewClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles x9a4f98f4c638012f.Activate

        ' The Details view is not applied while panel 11 is active. Batch update brackets the
        ' switch.
        If AppState.ActivePanel <> 11 Then
            lvListView.BeginBatchUpdate()
            lvListView.View = View.Details
            lvListView.EndBatchUpdate()
        End If
    End Sub

    Private Sub OnLargeIconsClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles xf98445e346dc958e.Activate
        lvListView.BeginBatchUpdate()
        lvListView.View = View.LargeIcon
        lvListView.EndBatchUpdate()

    End Sub

    Private Sub OnColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs)

        ' The grouping toggle applies only to the old layout. Clicking any column other than the
        ' first turns grouping off. Clicking the first turns it back on if the "ListGroup" setting
        ' (default True) allows.
        If AppState.IsNewLayout = False Then

            If eventArgs.Column <> 0 Then
                If ListGroupMenuItem.Checked Then
                    ToggleContactGroups(ListGroupMenuItem, Nothing)
                End If
            Else
                If (ListGroupMenuItem.Checked = False) And CBool(AppState.ReadSetting("Contact", "ListGroup", CStr(True))) Then
                    ToggleContactGroups(ListGroupMenuItem, Nothing)
                End If
            End If
        End If

        ' Sorting uses the list's own SortColumn value, not the column index carried by the event.
        AppState.SortListView(lvListView, CShort(lvListView.SortColumn))

    End Sub

    Private Sub OnListItemDrag(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemDragEventArgs)
        StartListDrag(eventSender)

    End Sub

    Private Sub OnListKeyDown(eventSender As Object, eventArgs As KeyEventArgs)
        If eventArgs.KeyCode = Keys.Delete Then
            NewItemClick(eventSender, eventArgs)
        End If
        If eventArgs.KeyCode = Keys.X And eventArgs.Control Then
            CopyListItems(eventSender, eventArgs)
        End If
        If eventArgs.KeyCode = Keys.C And eventArgs.Control Then

            CutListItems(eventSender, eventArgs)

        End If
        If eventArgs.KeyCode = Keys.V And eventArgs.Control Then
            PasteClipboard(eventSender, eventArgs)
        End If
    End Sub

    ''' <summary>
    ''' After every key release, ApplyFolderCheck runs for the focused item; nothing happens when no
    ''' item has focus.
    ''' </summary>
    Private Sub OnListKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If lvListView.FocusedItem Is Nothing = False Then
            ApplyFolderCheck(lvListView.FocusedItem)
        End If
    End Sub


End Class
End Namespace

' Implements tree-wide text search over info nodes, switching of the right-hand detail panel
' between contact and mail views, showing records in the bind window, selection of mail folders
' and saved searches, and drag-over feedback for the folder tree. SelectFirstMatchingNode walks
' the tree depth-first and asks SelectMatchingItem to test each node. SelectMatchingItem keeps
' _lastFoundNode and _lastFoundIndex between calls, so repeated searches move forward through the
' hits. OnViewModeChanged branches on AppState.CurrentMode. ShowContactsPanel and ShowMailPanel
' use the Tag of ContentSplit.Panel2 to record which view is docked there. OnFolderDragOver and
' ClearDropHighlight share _currentNode as the highlighted drop target.
Imports Microsoft.VisualBasic.CompilerServices

Namespace WinPIM
    Partial Friend Class MainForm
        Inherits Divelements.SandRibbon.RibbonForm

        ''' <summary>
        ''' Depth-first search that stops at the first node whose items match. The node is passed
        ''' ByRef because expanding a lazily filled node can rebuild it; the node found again by
        ''' name is written back to the caller. When nothing matches, the function reaches its end
        ''' and returns the default False.
        ''' </summary>
        Private Function SelectFirstMatchingNode(ByRef node As TreeNode) As Boolean

            If node.GetNodeCount(False) = 0 Then
                Return SelectMatchingItem(node)
            End If
            Dim lNode As TreeNode = node.FirstNode
            Dim n As Short

            ' A first child with blank text is a placeholder for children not yet loaded, so the
            ' node is expanded to fill it.
            If Trim(lNode.Text) = "" Then
                Dim sName As String = node.Name
                node.Expand()
                ' Expanding can replace the node, so it is looked up again by name in the active
                ' tree. Find(...)(0) throws if no node has that name.
                node = AppState.ActiveTree.Nodes.Find(sName, True)(0)
                If (node.GetNodeCount(False) > 0) Then
                    If Trim(node.FirstNode.Text) <> "" Then
                        lNode = node.FirstNode
                        ' Once the real first child is captured, the node is collapsed so the tree
                        ' looks as it did before the search.
                        node.Collapse()
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If

            If Not SelectMatchingItem(node) Then
                ' The node itself did not match, so each child is tried in order. lNode moves to
                ' its next sibling after each attempt.
                For n = 1 To node.GetNodeCount(False)
                    ' lNode is passed ByRef, so if the recursive call rebuilt the child, NextNode
                    ' is read from the new node.
                    If SelectFirstMatchingNode(lNode) Then
                        Return True
                    End If
                    lNode = lNode.NextNode
                Next
            Else
                Return True
            End If
        End Function

        ''' <summary>
        '''   Scrolls the info list to the item where the search text was found.
        ''' </summary>
        ''' <param name="node">
        '''   Treenode to search.
        ''' </param>
        ''' <returns>
        '''   True if the search text was found.
        ''' </returns>
        ''' <remarks>
        '''   The search goes on after the last found item when the same node is searched again.
        ''' </remarks>
        Private Function SelectMatchingItem(ByVal node As TreeNode) As Boolean

            'Declaring variables 
            Dim lsFields As Object
            ' Items come back as one flat comma list, record after record. Each record holds
            ' fieldCount values, so the record of an item is found by integer division.
            Dim values As Object
            Dim fieldCount As Short, item As Short
            ' n starts at 0, so a node that was not the last hit is searched from its first item.
            Dim n As Short

            'Loading fields and items
            lsFields = AppState.InfoManager.GetInfo(node.Text, "Fields", node.Tag)
            values = Split(lsFields, ",")
            fieldCount = UBound(values) + 1
            lsFields = AppState.InfoManager.GetInfo(node.Text, "Items", node.Tag)
            values = Split(lsFields, ",")

            'Searching again in the same node starts after the last found item
            If Not _lastFoundNode Is Nothing Then
                If _lastFoundNode.Name = node.Name Then
                    If _lastFoundIndex >= 0 Then
                        n = _lastFoundIndex + 1
                    End If
                End If
            End If

            'Checking the items
            For item = n To UBound(values)
                ' A case-insensitive substring test; InStr returns 0 when the search text is
                ' absent.
                If InStr(1, values(item), AppState.SearchBox.Text, CompareMethod.Text) <> 0 Then
                    'if search phrase was found, then the checking ends
                    Exit For
                End If
            Next

            ' When the loop ends without Exit For, item is UBound + 1, and that value signals no
            ' match.
            If item > UBound(values) Then
                'return False: No data found
                Return False
            End If

            ' The tree selection is changed only when the text differs, so selecting an already
            ' shown node does not run again. The list key is the node name, "_", and the index of
            ' the record's first field. With 3 fields and a hit at item 7, the key ends in "_6".
            With tvInfo
                If .SelectedNode.Text <> node.Text Then .SelectedNode = node
            End With

            'scrolling to the item, where the data to find was found
            With lvInfo
                'the list item is the first field of the record that holds the found item
                AppState.SelectListItem(lvInfo, node.Name & "_" & CStr((item \ fieldCount) * fieldCount))

                .FocusedItem.EnsureVisible()
            End With

            ' These two values hold the resume point that the next search of this node uses.
            _lastFoundNode = node
            _lastFoundIndex = item

            Return True
        End Function

        ''' <summary>
        ''' In mode 11 the click opens the editor. Otherwise it edits the note source, but only when
        ''' a note with _modeElevenId is available.
        ''' </summary>
        Private Sub OnInfoActivated(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemFind.Click
            If AppState.CurrentMode = 11 Then
                OnEditCommand(sender, e)
            ElseIf AppState.NoteDb.IsAvailable(CStr(_modeElevenId), -1, "") Then
                EditNoteSource()
            End If
        End Sub

        ''' <summary>
        ''' Mode 11 opens the record behind the focused list item. The search phrase is passed only
        ''' when the "search" node is selected, so other views open without a phrase. The other
        ''' modes open _modeElevenId.
        ''' </summary>
        Private Sub OnShowInfoDetails(ByVal sender As Object, ByVal e As EventArgs) Handles TreeExpandMenuItem.Click
            If AppState.CurrentMode = 11 Then
                Dim nKey As Integer
                ' This needs a focused list item; its name is parsed into the numeric key.
                AppState.ParseItemKey(lvInfo.FocusedItem.Name, nKey)
                AppState.InfoManager.Show(nKey, False, "", IIf(tvInfo.SelectedNode.Name = "search", AppState.SearchPhrase, ""))
            Else
                AppState.InfoManager.Show(_modeElevenId, False, "", "")
            End If
        End Sub

        Private Sub OnTogglePanelChecked(ByVal sender As Object, ByVal e As EventArgs) Handles CheckToggleButton.Activate
            ' Flipping Checked here is what OnViewModeChanged, the CheckedChanged handler, reacts
            ' to.
            CheckToggleButton.Checked = Not CheckToggleButton.Checked
        End Sub

        ''' <summary>
        ''' Contacts is told before ContentChunk is hidden, so it can update its own checked state.
        ''' </summary>
        Private Sub HideBindWindow()
            'working with floating bind window in main form
            If ContentChunk.Visible Then
                AppState.Contacts.BindWindowCheckChange()
                ContentChunk.Visible = False

            End If
        End Sub

        ''' <summary>
        ''' Asks the user with resource string 30404. No hides the window and discards the edits.
        ''' Yes calls SaveBindChanges, which leaves the window shown if saving fails.
        ''' </summary>
        Private Sub ConfirmBindWindowClose()
            'working with floating bind window in main form
            If ContentChunk.Visible Then
                If MsgBox(ResourceStrings.GetString(30404), MsgBoxStyle.YesNo) <> vbYes Then
                    ContentChunk.Visible = False
                    Exit Sub
                Else
                    SaveBindChanges(Nothing, Nothing)
                End If
            End If
        End Sub

        Private Sub OnViewModeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckToggleButton.CheckedChanged

            ' Mode 11 is notes, mode 13 is mail and every other mode uses the contacts panel. Each
            ' mode re-docks its own view into Panel2.
            Select Case AppState.CurrentMode
                Case 11
                    ' Pending bind-window edits are settled before the layout changes.
                    ConfirmBindWindowClose()

                    ' In mode 11 the detail pane follows the toggle only for tree nodes named
                    ' "C_*".
                    If LikeOperator.LikeString(tvInfo.SelectedNode.Name, "C_*", CompareMethod.Binary) Then
                        ContentSplit.Panel2Collapsed = Not CheckToggleButton.Checked
                    End If
                    If CheckToggleButton.Checked = True Then ShowMailPanel()
                    ' The focused item is redrawn so its details match the new panel state.
                    If lvInfo.FocusedItem IsNot Nothing Then ShowItemDetails(lvInfo.FocusedItem, False)
                Case 13
                    ContentSplit.Panel2Collapsed = Not CheckToggleButton.Checked
                    If CheckToggleButton.Checked = True Then ShowMailPanel()
                    AppState.MailView.BindPanel.Visible = CheckToggleButton.Checked
                    If lvMail.FocusedItem IsNot Nothing Then UpdateMailButtons(CInt(lvMail.FocusedItem.Tag), False)
                Case Else
                    ' Any floating bind window is closed before Panel2 is given to contacts.
                    HideBindWindow()
                    ContentSplit.Panel2Collapsed = Not CheckToggleButton.Checked
                    LayoutPanels(sender, e)
                    ShowContactsPanel()

                    AppState.Contacts.BindPanel.Visible = CheckToggleButton.Checked
                    ' LeftChunk and the contacts bind panel follow the toggle state.
                    LeftChunk.Visible = CheckToggleButton.Checked
                    If CheckToggleButton.Checked = True Then RefreshSelection()
            End Select
        End Sub

        Private Sub ShowContactsPanel()
            ' The Tag records which view is docked, so the control is re-parented only on a real
            ' switch.
            If ContentSplit.Panel2.Tag <> "Contact" Then
                ContentSplit.Panel2.Tag = "Contact"
                AppState.Contacts.BindContacts().Parent = ContentSplit.Panel2
            End If
        End Sub
        Private Sub ShowMailPanel()
            If ContentSplit.Panel2.Tag <> "Mail" Then
                ContentSplit.Panel2.Tag = "Mail"
                AppState.MailView.BindMail().Parent = ContentSplit.Panel2
            End If
        End Sub

#Region "Show ActionForms I Way: One Bind Window"
        ''' <summary>
        ''' Docks the contacts view and closes the floating window, then shows the record in the
        ''' contacts bind window. It makes sure LeftChunk is visible and that a view button is
        ''' checked.
        ''' </summary>
        Private Sub ShowItemInBindWindow(ByVal itemKey As Integer, ByVal button As Divelements.SandRibbon.Button)

            ShowContactsPanel()
            HideBindWindow()

            ' When LeftChunk was hidden, FifthRibbonButton2 becomes the only checked view button.
            If LeftChunk.Visible = False Then
                LeftChunk.Visible = True
                FifthRibbonButton2.Checked = True
                IconViewButton.Checked = False
                ListViewButton.Checked = False
                DetailViewButton.Checked = False
            End If

            ' Guarantees that at least one view button is checked, with FifthRibbonButton2 as the
            ' fallback.
            If Not IconViewButton.Checked And Not ListViewButton.Checked And Not DetailViewButton.Checked And Not FifthRibbonButton2.Checked Then
                FifthRibbonButton2.Checked = True
            End If

            ' The search phrase goes along only when the selected tree node is "search".
            AppState.Contacts.ShowInBindWindow(itemKey, button, IIf(tvTreeView.SelectedNode.Name = "search", AppState.SearchPhrase, ""))
            ContentChunk.Visible = False

        End Sub

        Private Sub ShowMailInBindWindow(ByVal mailKey As Integer, ByVal isMail As Boolean)
            Dim sPath As String
            ShowMailPanel()

            ' Keys that are not mails are shown as notes, using the search phrase, and the mail
            ' path below is skipped.
            If Not isMail Then
                AppState.MailView.ShowNoteInBindWindow(mailKey, AppState.SearchPhrase)
                Exit Sub
            End If

            ' sPath stays Nothing when no folder is selected or when search results are shown.
            If tvMail.SelectedNode IsNot Nothing AndAlso (tvMail.SelectedNode.Name <> "search") Then

                sPath = AppState.MailStore.GetSelectedFolderPath()
            End If
            _currentMail.SetPointer(mailKey)
            Dim res As String = AppState.MailView.ShowInBindWindow(_currentMail, AppState.SearchPhrase, sPath)
            ContentChunk.Visible = False
            ' Only a numeric result string counts. A non-zero value such as "1" starts the
            ' mark-read timer; "0" or text leaves it off.
            If res <> "" Then
                If IsNumeric(res) Then
                    If CBool(res) Then
                        If CBool(AppState.GetSetting("Mail", "MarkRead", "1")) Then
                            ' MarkReadTime is in seconds and may be fractional. The default "5"
                            ' gives 5000 ms, and "2.5" gives 2500 ms.
                            TimerMail.Interval = CInt(CDbl(AppState.GetSetting("Mail", "MarkReadTime", "5")) * 1000)
                            ' Disabling before enabling restarts the countdown for this mail. The
                            ' Tag carries the mail key to the timer.
                            TimerMail.Enabled = False
                            TimerMail.Tag = mailKey
                            TimerMail.Enabled = True
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets how the main content area is split between the list and the detail pane.
        ''' </summary>
        Private Sub OnSplitHorizontal(ByVal sender As Object, ByVal e As EventArgs) Handles TaH.Activate
            ContentSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        End Sub
        Private Sub OnSplitVertical(ByVal sender As Object, ByVal e As EventArgs) Handles TaV.Activate
            ContentSplit.Orientation = System.Windows.Forms.Orientation.Vertical
        End Sub

#End Region


        Private Sub OnContextMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TaskMenu.Opening

            ' A numeric caption on this item means the menu still shows resource numbers, so its
            ' strings are loaded first.
            If IsNumeric(TreeExpandMenuItem.Text) Then
                AppState.MhtBuilder.ResourceLoadMenuStrings(TaskMenu)
            End If
            ' These entries and their separator appear only in mode 11.
            ToolStripMenuItemClickThirteen.Visible = AppState.CurrentMode = 11
            ToolStripMenuItemClickFourteen.Visible = AppState.CurrentMode = 11
            ToolStripMenuItemClickFifteen.Visible = AppState.CurrentMode = 11
            ToolStripSeparatorOne.Visible = AppState.CurrentMode = 11

            Dim nKey As Integer
            If AppState.CurrentMode <> 11 Then
                nKey = _modeElevenId
            Else
                ' Mode 11 takes the key of the focused list item, so an item must be focused when
                ' the menu opens.
                AppState.ParseItemKey(lvInfo.FocusedItem.Name, nKey)
            End If
            ' The note record is loaded so the menu can check its Source field. The source entry
            ' and its separator are shown only when Source is not empty.
            AppState.NoteDb.LoadRecord(nKey)

            NoteMenuItem.Visible = AppState.NoteDb.GetField(WinPIM16.DBNote.NoteFields.Source) <> ""
            ToolStripSeparatorFour.Visible = AppState.NoteDb.GetField(WinPIM16.DBNote.NoteFields.Source) <> ""

        End Sub



        ''' <summary>
        ''' Does nothing while the app is busy. The window is hidden first and shown again only if
        ''' saving returns False, so the edits stay open.
        ''' </summary>
        Private Sub SaveBindChanges(ByVal sender As Object, ByVal e As EventArgs)
            If AppState.IsBusy() Then Exit Sub
            ContentChunk.Visible = False
            If Not AppState.MailView.SaveBingChanges() Then
                ContentChunk.Visible = True
            End If
        End Sub


        ''' <summary>
        ''' Clears the mail bind panel's Tag and shows the focused item's details again.
        ''' </summary>
        Private Sub OnBindCancel(ByVal sender As Object, ByVal e As EventArgs)
            AppState.MailView.BindPanel.Tag = ""
            ContentChunk.Visible = False
            ShowItemDetails(lvInfo.FocusedItem, False)
        End Sub

        ''' <summary>
        ''' Reads a date from the node name after its first "_": 4 digits give a year, 6 give a year
        ''' and month, and 8 give a full date. For example, "m_202403" gives 1 March 2024. Any other
        ''' length, or no "_", returns the default Date.
        ''' </summary>
        Private Function ParseNodeDate(ByVal node As TreeNode) As Date
            Dim sItem As String = node.Name
            ' InStr returns 0 when there is no "_", which makes mStart 1 and skips parsing.
            Dim mStart As Short = InStr(sItem, "_") + 1
            If mStart > 1 Then
                Select Case Len(Mid(sItem, mStart))
                    Case 4
                        Return DateSerial(CInt(Mid(sItem, mStart, 4)), 1, 1)
                    Case 6
                        Return DateSerial(CInt(Mid(sItem, mStart, 4)), CInt(Mid(sItem, mStart + 4, 2)), 1)
                    Case 8
                        Return DateSerial(CInt(Mid(sItem, mStart, 4)), CInt(Mid(sItem, mStart + 4, 2)), CInt(Mid(sItem, mStart + 6, 2)))
                End Select

            End If
        End Function

        Private Sub OnFolderSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

            Dim lNode As TreeNode
            Dim sWhere As String
            lNode = e.Node
            ' Pending background work is stopped before the list is replaced.
            AppState.StopPendingWork()
            'chcem zmazat pozadie po prepnuti na inu schranku
            If lvMail.BackgroundImage IsNot Nothing Then
                lvMail.BackgroundImage = Nothing
            End If
            ' Root nodes open on selection so their folders are visible.
            If lNode.Parent Is Nothing AndAlso Not lNode.IsExpanded Then lNode.Expand()
            If lNode.Name = "search" Then
                ' The plain "search" node runs a new search only when the tree has focus and holds
                ' no saved searches yet.
                If tvMail.Focused And lNode.Nodes.Count = 0 Then
                    OnSearchClick(Nothing, Nothing)
                End If
                Exit Sub
            ElseIf LikeOperator.LikeString(lNode.Name, "search*", CompareMethod.Binary) Then
                If AppState.ActiveListView.Columns.Count = 0 Then InitMailColumns()
                lvMail.ClearItems()
                Dim conditions() As String = Split(lNode.Tag, ",;")
                Dim scope() As String = Split(conditions(0), ",,")
                Dim i As Integer
                For i = 1 To conditions.Length - 1
                    Dim parts() As String = Split(conditions(i), ",,")
                    If Not parts.Length = 5 Then Continue For
                    ' The first condition gets no leading " and ", and the later ones are joined
                    ' with it.
                    If sWhere = "" Then
                    Else
                        sWhere = sWhere + " and "
                    End If
                    sWhere = sWhere & AppState.MailStore.BuildCondition(
                                CInt(parts(0)), CInt(parts(1)), CInt(parts(2)), parts(3), CInt(parts(4)), -1, True)
                Next
                ' With no valid conditions no search runs, and the list stays cleared.
                If sWhere = "" Then
                Else
                    sWhere = " and " & AppState.MailStore.BuildScopeCondition(CInt(scope(1)), CBool(scope(2))) + " and " & sWhere
                    AppState.MailStore.RunSearch(sWhere)
                End If
                If lvMail.Items.Count = 0 Then
                    Me.ShowPreviewPage("nomail.htm")
                Else
                    ' The first hit is selected only once _appointmentsLoaded is set.
                    If _appointmentsLoaded Then
                        AppState.SelectListItem(lvMail, 0)
                        UpdateMailButtons(CInt(lvMail.Items(0).Tag), False)
                    End If
                End If
                SetTruncatedText(ResourceStrings.FormatString(30167, AppState.ActiveListView.Items.Count.ToString, "", ""))
            Else
                ' A running folder load is aborted, and DoEvents lets the abort be processed
                ' before the next load starts.
                If _loadThread IsNot Nothing Then
                    Progress.Visible = False
                    If _loadThread.IsAlive Then
                        _loadThread.Abort()
                        Application.DoEvents()
                    End If
                End If
                ' Only nodes with a Tag are folders. The Cc/Bcc state of the folder being left is
                ' saved before _currentFolderId changes to the Tag's numeric value.
                If CStr(lNode.Tag) <> "" Then

                    SaveMailCcBcc(_currentFolderId)
                    InitMailColumns()
                    _currentFolderId = CInt(Val(lNode.Tag))
                    RefreshMailList()
                    If lvMail.Items.Count = 0 Then
                        Me.ShowPreviewPage("nomail.htm")
                    End If
                    UpdateTitle()

                End If
            End If

        End Sub

        ''' <summary>
        ''' Editing and folder creation are disabled while a node label is being edited.
        ''' </summary>
        Private Sub OnLabelEditStarted(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
            EditButton.Enabled = False
            NewFolderButton.Enabled = False
        End Sub

        ''' <summary>
        ''' The drop point is converted from screen to tree coordinates. The menu opens only when a
        ''' drop target is highlighted.
        ''' </summary>
        Private Sub ShowMailDropMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            Dim pt As Point = New Point(e.X, e.Y)
            pt = tvMail.PointToClient(pt)
            If _currentNode IsNot Nothing Then
                DropContextMenu.Show(tvMail, pt)
            End If
        End Sub

        ''' <summary>
        ''' Only arrays of ListViewItem, which are dragged mails, are accepted as a move.
        ''' </summary>
        Private Sub OnMailDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        End Sub

        Private Sub OnDragLeave2(ByVal sender As Object, ByVal e As EventArgs)
            ClearDropHighlight()
        End Sub

        ''' <summary>
        ''' Decides whether the node under the cursor can take the drop, then highlights it. When
        ''' the mail list has focus, mails go from account folders only to tagged folders of the
        ''' same profile that are not "NotSelectable". From standard folders, moves into "outbox"
        ''' are refused. A drag that does not come from the list cannot drop on "folder_*" nodes.
        ''' </summary>
        Private Sub OnFolderDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

            Dim pt As Point = New Point(e.X, e.Y)
            pt = AppState.ActiveTree.PointToClient(pt)
            Dim lNodeOver As TreeNode = CType(sender, TreeView).GetNodeAt(pt)

            'Check that the Node being dragged is being dragged over a different node

            Dim bMove As Boolean = True
            If lNodeOver Is Nothing Then
                bMove = False
            Else
                If AppState.ActiveListView.Focused Then
                    If LikeOperator.LikeString(tvMail.SelectedNode.Name, "folder_*", CompareMethod.Binary) Then
                        Dim nProfile1 As Short = AppState.MailStore.GetProfileIndex(Nothing)
                        Dim nProfile2 As Short = AppState.MailStore.GetProfileIndex(lNodeOver)
                        If nProfile1 <> nProfile2 Or lNodeOver.Tag = "" Then
                            bMove = False
                        End If
                        If bMove Then
                            Dim list As String = AppState.GetSetting("MailAccount" & CStr(nProfile1), "NotSelectable", "")
                            ' The "folder_<profile>\" prefix is removed. For profile 2,
                            ' "folder_2\Archive" becomes "Archive", which is then looked up as
                            ' "?Archive?".
                            Dim sName As String = Mid(lNodeOver.Name, ("folder_" & CStr(nProfile1) & "\").Length + 1)
                            If InStr(list, "?" & sName & "?") <> 0 Then
                                bMove = False
                            End If
                        End If


                    Else
                        Select Case tvMail.SelectedNode.Name
                            Case "inbox"
                                If lNodeOver.Name = "outbox" Then bMove = False
                            Case "sent", "deleted"
                                If lNodeOver.Name = "outbox" Then bMove = False
                            Case "outbox"

                            Case Else

                        End Select
                    End If
                    ' Dropping onto the folder that is already selected is refused.
                    If tvMail.SelectedNode.Name = lNodeOver.Name Then
                        bMove = False
                    End If
                Else
                    If LikeOperator.LikeString(lNodeOver.Name, "folder_*", CompareMethod.Binary) Then
                        bMove = False
                    End If
                End If
            End If


            If bMove Then
                e.Effect = DragDropEffects.Move
                ' When the cursor moves to a different node, the old highlight is cleared before
                ' the new node is marked.
                If Not _currentNode Is Nothing Then
                    'Moving over to a sibling node
                    If lNodeOver.Name <> _currentNode.Name Then
                        ClearDropHighlight()
                    End If
                End If
                ' Highlight the updates
                If lNodeOver.BackColor.ToString <> Ribbon.Renderer.ColorTable.HighlightColor.ToString Then
                    lNodeOver.BackColor = Ribbon.Renderer.ColorTable.HighlightColor
                End If
                _currentNode = lNodeOver
            Else
                e.Effect = DragDropEffects.None
                ClearDropHighlight()
            End If
        End Sub

        ''' <summary>
        ''' Only nodes whose name contains "_" can be dragged. The node is kept in _dragSourceNode
        ''' and sent as a TreeNode move.
        ''' </summary>
        Private Sub OnItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
            If InStr(e.Item.name, "_") <> 0 Then
                _dragSourceNode = CType(e.Item, TreeNode)
                'Set the drag node and initiate the DragDrop
                sender.DoDragDrop(New System.Windows.Forms.DataObject("System.Windows.Forms.TreeNode", _dragSourceNode), DragDropEffects.Move)

            End If
        End Sub
    End Class

End Namespace

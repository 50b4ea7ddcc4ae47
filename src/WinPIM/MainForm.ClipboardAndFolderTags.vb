' Provides the main form's handlers for folder tagging, an in-memory cut/copy/paste of folders and
' list entries, folder browsing, command-line dispatch, sync callbacks and context-menu setup.
' Pending selections live in ClipboardItems under the key "Clipboard_" plus a source number: 1 for
' tvTreeView/lvListView, 4 for tvInfo/lvInfo. StoreClipboard writes at most one entry per source,
' replacing any earlier one, and PasteClipboard removes that entry as it acts on it, so a stored
' selection pastes once. The two tag handlers read ROWID/Tag pairs from InfoDb, rewrite the
' comma-delimited Tag text in memory, and send a single CASE update before refreshing the info
' list.
Namespace WinPIM
    Partial Friend Class MainForm
        Inherits Divelements.SandRibbon.RibbonForm
        Implements IMessageFilter

#Region "Calendar Context Menu Item Click Events"
        Private Sub SyncWorkerDoWork(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToFolderMenuItem.Click
            If IsBusy() Then Exit Sub

            Select Case CurrentSection
                Case 7
                    Select Case _activeMode
                        Case 3 'Email
                            AppointmentDb.NewWindow(_copyDate, "", Nothing, Nothing, _
                                vbCrLf & "------------" & vbCrLf & MailDb.GetBodyText(_copySourceId), "", MailDb.Query("select Subject from main where rowid=" & _copySourceId), False, "")
                        Case 4 'ToDoListEntry
                            AppointmentDb.NewWindow(_copyDate, TodoDb.Query("select UID from main where rowid=" & _copySourceId), Nothing, Nothing, "", "", "", False, "")
                    End Select
                Case 11
                    '//////////////////////////
                    'Personal
                    '//////////////////////////

                    Dim folderTag As String = _currentNode.Name.Substring(2) & ","
                    ' The folder tag is the node name minus its first two characters plus a comma,
                    ' so a node named "C_12" gives "12,". The selection arrives comma-separated,
                    ' and turning each comma into "','" makes "3,7" into "3','7", which the query
                    ' wraps as ('3','7').
                    Dim idList As String = Replace(GetListSelection(lvInfo, ""), ",", "','")
                    ' Rows come back separated by vbNullChar and fields by Chr(1), so fields(0) is
                    ' the ROWID and fields(1) the Tag text.
                    Dim rows() As String = Split(InfoDb.Query("select ROWID,Tag from main where rowid in ('" & idList & "')"), vbNullChar)
                    Dim updatedIds As String
                    ' One CASE expression updates all affected rows in a single statement; only
                    ' rows whose tag actually changes add a WHEN arm.
                    Dim sql As String = "update main set Tag = case ROWID "
                    For i As Integer = 0 To rows.Length - 1
                        Dim fields() As String = Split(rows(i), Chr(1))
                        ' Tags are kept as a comma-wrapped list such as ",5,". Searching for "," &
                        ' "12," matches only a whole entry, so "112," does not count as "12,". The
                        ' comparison ignores case.
                        If InStr(fields(1), "," & folderTag, vbTextCompare) = 0 Then
                            ' An empty Tag becomes "," and then ",12,". A Tag of "5" first gains a
                            ' trailing comma and becomes "5,12,". ",5," becomes ",5,12,".
                            If fields(1) = "" Then fields(1) = ","
                            If Strings.Right(fields(1), 1) <> "," Then fields(1) &= ","
                            fields(1) &= folderTag

                            ' Doubling single quotes lets the tag text sit inside the quoted SQL
                            ' literal below.
                            fields(1) = Replace(fields(1), "'", "''")
                            sql &= " when '" & fields(0) & "' then '" & fields(1) & "'"
                            ' Each changed row's quoted ROWID is collected for the WHERE clause.
                            AppendDelimited(updatedIds, "'" & fields(0) & "'", ",", False)
                        End If
                    Next

                    ' If every selected entry already carries the tag, nothing is executed and the
                    ' list is not refreshed.
                    If updatedIds = "" Then Exit Sub
                    ' The WHERE limit matters because a CASE without ELSE yields NULL for any row
                    ' that has no WHEN arm.
                    sql = sql & " end where rowid in (" & updatedIds & ")"
                    InfoDb.Execute(sql, True)
                    RefreshInfoList(True)

            End Select
        End Sub

#End Region

#Region "Remove Selected Calendar Context Menu Item Click Events"
        ''' <summary>
        ''' Reverses the add handler. The tag is wrapped in commas on both sides, so only a whole
        ''' entry matches. Replacing it with a single comma keeps the neighbouring delimiters:
        ''' ",5,12," minus ",12," gives ",5,". ",12," reduces to ",", which is stored as an empty
        ''' string, the same form the add handler treats as untagged.
        ''' </summary>
        Private Sub RemoveFolderTags(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveFromFolderMenuItem.Click
            If IsBusy() Then Exit Sub
            Dim folderTag As String = "," & _currentNode.Name.Substring(2) & ","
            Dim idList As String = Replace(GetListSelection(lvInfo, ""), ",", "','")
            Dim rows() As String = Split(InfoDb.Query("select ROWID,Tag from main where rowid in ('" & idList & "')"), vbNullChar)
            Dim updatedIds As String
            Dim sql As String = "update main set Tag = case ROWID "
            For i As Integer = 0 To rows.Length - 1
                Dim fields() As String = Split(rows(i), Chr(1))
                ' The match ignores case, and every occurrence is replaced, so a repeated tag is
                ' removed completely.
                If InStr(fields(1), folderTag, vbTextCompare) > 0 Then
                    fields(1) = Replace(fields(1), folderTag, ",", 1, -1, vbTextCompare)
                    If fields(1) = "," Then fields(1) = ""
                    fields(1) = Replace(fields(1), "'", "''")
                    sql = sql & " when '" & fields(0) & "' then '" & fields(1) & "'"
                    AppendDelimited(updatedIds, "'" & fields(0) & "'", ",", False)
                End If
            Next
            ' Rows that lacked the tag produce no WHEN arm. With none changed, the handler stops
            ' before any SQL runs.
            If updatedIds = "" Then Exit Sub
            sql = sql & " end where rowid in (" & updatedIds & ")"
            InfoDb.Execute(sql, True)
            RefreshInfoList(True)
        End Sub
#End Region

        Private Sub HandleCommandLine(ByVal sender As Object, ByVal e As System.EventArgs)
            'Handle command line from mailto
            If LCase(Command()) Like "mailto:*" Then
                MailDb.NewWindow(Command(), 0, False, Nothing)
            End If

            'Vcard , vcalendar, eml...
            If LCase(Command()) Like "*.vcf""" Then
                TodoDb.NewWindow(Mid$(Command(), 2, Len(Command()) - 2))
            End If
            If LCase(Command()) Like "*.ics""" Then
                AppointmentIndex.NewAppointment(Mid$(Command(), 2, Len(Command()) - 2))
            End If
            If LCase(Command()) Like "*.eml""" Then
                MailDb.ShowFile(Mid$(Command(), 2, Len(Command()) - 2))
            End If


            'Suche...
            If Command() = "-find" Then
                ' Only an exact "-find" argument shows ReportViews, focuses its find box and
                ' brings it to the front.
                My.Forms.ReportViews.Show()
                My.Forms.ReportViews.txtFind.Focus()
                My.Forms.ReportViews.Activate()
            End If
        End Sub

        ''' <summary> 
        ''' Passes synchronisation progress to the background worker.
        ''' </summary>
        Private Sub ReportProgress(ByVal percent As Integer, ByVal message As String) Handles SyncEngine.Progress
            ' Relays SyncEngine progress into SyncWorker, with the message carried as the
            ' user-state argument.
            SyncWorker.ReportProgress(percent, message)
        End Sub

        ''' <summary> 
        ''' Synchronisation process finished
        ''' </summary>
        Private Sub SyncCloudPath(ByVal result As String) Handles SyncEngine.SyncFinished
            ' InStr here is case-sensitive. Every "cloud" is removed and the rest is handed to
            ' CloudSync, so "cloudabc" starts a cloud sync with "abc". Results without the word
            ' are ignored.
            If InStr(result, "cloud") > 0 Then
                result = Replace(result, "cloud", "")
                CloudSync.StartSync(result)
            End If

        End Sub

        ''' <summary> 
        ''' Remember selected objects in a collection.
        ''' </summary>
        Private Sub StoreClipboard(ByVal source As Integer, ByVal mode As Integer, ByVal isFolder As Boolean, ByVal ids As String)
            ' Only one pending selection is kept per source, so storing again replaces the earlier
            ' one.
            If IsBusy() Then Exit Sub

            'Remove possibly existing clipboard item
            If ClipboardItems.Contains("Clipboard_" & source) Then
                ClipboardItems.Remove("Clipboard_" & source)
            End If

            Dim entry As New ClipboardEntry With {
                .Source = source,
                .Mode = mode,
                .IsFolder = isFolder}

            ' Each id becomes both the value and the key of the Collection, so the order is kept
            ' (1-based) and the ids can be looked up by key. A repeated id would make
            ' Collection.Add raise an error for the duplicate key.
            Dim parts() As String = Split(ids, ",")
            Dim items As New Collection
            For i As Integer = 0 To parts.Length - 1
                items.Add(parts(i), parts(i))
            Next
            entry.Items = items

            ClipboardItems.Add(entry, "Clipboard_" & source)
        End Sub

        ''' <summary> 
        ''' Set the entries which have been cutted or copied to be moved into a folder.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub CopySelection(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyFolderMenuItem.Click
            ' Only nodes named "C_" plus something qualify, except C_0 and C_1. Not binds to the
            ' Like test alone, and the Or terms exclude the two fixed nodes. The chosen node's Tag
            ' is stored as a single folder id with mode 2, which PasteClipboard carries out as a
            ' move.
            If Not ActiveTree.SelectedNode.Name Like "C_*" Or ActiveTree.SelectedNode.Name = "C_1" Or ActiveTree.SelectedNode.Name = "C_0" Then Exit Sub
            Select Case CurrentSection
                Case 11
                    StoreClipboard(4, 2, True, tvInfo.SelectedNode.Tag)
                    tvInfo.Refresh()
                    lvInfo.Refresh()
                Case Is < 7
                    StoreClipboard(1, 2, True, tvTreeView.SelectedNode.Tag)
                    tvTreeView.Refresh()
                    lvListView.Refresh()
            End Select
        End Sub

        ''' <summary> 
        ''' Move the entries which have been selected into a folder.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub PasteClipboard(ByVal sender As Object, ByVal e As EventArgs) Handles PasteMenuItem.Click
            'TreeView
            If Not ActiveTree.SelectedNode.Name Like "C_*" Then Exit Sub
            ' source stays 0 when the section is neither 11 nor below 7, or when the target node
            ' is not under that section's root according to IsNodeUnder. In that case nothing is
            ' pasted.
            Dim source As Integer
            Select Case CurrentSection
                Case 11
                    If Not IsNodeUnder(4, tvInfo.SelectedNode.Tag) Then Exit Sub
                    source = 4
                Case Is < 7
                    If Not IsNodeUnder(1, tvTreeView.SelectedNode.Tag) Then Exit Sub
                    source = 1
            End Select

            'Remove possibly existing clipboard item
            If source = 0 Then Exit Sub
            ' The entry is removed before it is acted on, so the clipboard is consumed even if the
            ' move or copy fails.
            If ClipboardItems.Contains("Clipboard_" & source) Then
                Dim entry As ClipboardEntry = ClipboardItems.Item("Clipboard_" & source)
                ClipboardItems.Remove("Clipboard_" & source)

                ' Mode 2 leads to moves, and mode 1 (below) leads to copies.
                If entry.Mode = 2 Then  'Mode: 1=copy,2=cut 
                    If entry.IsFolder = False Then
                        Dim index As Integer
                        Dim key As String
                        Dim itemIds As String
                        Dim folderIds As String
                        Dim itemId As Integer
                        For index = 1 To entry.Items.Count
                            key = entry.Items(index)
                            ParseItemKey(key, itemId)
                            ' A key with two or more underscores (first and last positions differ)
                            ' is treated as a folder key and passed whole. Any other key,
                            ' including one without an underscore, counts as an entry and
                            ' contributes the id that ParseItemKey extracts.
                            If key.IndexOf("_") <> key.LastIndexOf("_") Then
                                AppendDelimited(folderIds, key, ",", False)
                            Else
                                AppendDelimited(itemIds, itemId, ",", False)
                            End If
                        Next
                        If itemIds <> "" Then
                            If source = 1 Then
                                TodoDb.Move(itemIds, tvTreeView.SelectedNode.Tag)
                            Else
                                InfoDb.Move(itemIds, tvInfo.SelectedNode.Tag)
                            End If
                        End If
                        If folderIds <> "" Then
                            If source = 1 Then
                                MainFolders.MoveFolders(folderIds, tvTreeView.SelectedNode.Tag)
                            Else
                                InfoFolders.MoveFolders(folderIds, tvInfo.SelectedNode.Tag)
                            End If
                        End If
                        ReloadView()
                    ElseIf source = 1 Then
                        TodoDb.Move(entry.Items(1), tvTreeView.SelectedNode.Tag)
                    Else
                        InfoDb.Move(entry.Items(1), tvInfo.SelectedNode.Tag)
                    End If
                ElseIf entry.Mode = 1 Then  'Mode: 1=copy,2=cut 
                    Dim index As Integer
                    Dim key As String
                    Dim itemIds As String
                    Dim folderIds As String
                    Dim itemId As Integer
                    For index = 1 To entry.Items.Count
                        key = entry.Items(index)
                        ParseItemKey(key, itemId)
                        If key.IndexOf("_") = key.LastIndexOf("_") Then
                            AppendDelimited(itemIds, itemId, ",", False)
                        Else
                            AppendDelimited(folderIds, key, ",", False)
                        End If
                    Next
                    If itemIds <> "" Then
                        MainFolders.CopyItems(itemIds, tvTreeView.SelectedNode.Tag)
                    End If
                    If folderIds <> "" Then
                        MainFolders.CopyFolders(folderIds, tvTreeView.SelectedNode.Tag)
                    End If
                    ReloadView()
                End If
            End If
        End Sub

        ''' <summary> 
        ''' Remember the selected list items in a collection.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub CopyListItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyItemsMenuItem.Click
            ' Stores the selected lvListView names as source 1 with mode 2, so a later paste moves
            ' them. The Refresh calls only repaint the controls.
            Select Case CurrentSection
                Case Is < 7
                    StoreClipboard(1, 2, False, GetSelectedNames(lvListView))
                    lvListView.Refresh()
                    tvTreeView.Refresh()
            End Select
        End Sub

        ''' <summary> 
        ''' Selected items.
        ''' </summary>
        ''' <param name="listView"> The listview object.</param>
        Private Function GetSelectedNames(ByVal listView As ListView) As String
            ' Joins the Name of each selected item with commas and drops the final comma, so "a"
            ' and "b" give "a,b". With nothing selected the function falls through and returns
            ' Nothing.
            Dim builder As New System.Text.StringBuilder
            For i As Integer = 0 To listView.Items.Count - 1
                If listView.Items.Item(i).Selected Then
                    builder.Append(listView.Items.Item(i).Name & ",")
                End If
            Next
            Dim names As String = builder.ToString
            If names.Length Then
                Return Strings.Left(names, names.Length - 1)
            End If
        End Function

        ''' <summary> 
        ''' Remember the selected list items in a collection.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub CutListItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutItemsMenuItem.Click
            Select Case CurrentSection
                Case Is < 7
                    ' Stores mode 1, which PasteClipboard carries out through CopyItems and
                    ' CopyFolders.
                    StoreClipboard(1, 1, False, GetSelectedNames(lvListView))
                    lvListView.Refresh()
                    tvTreeView.Refresh()
            End Select
        End Sub

        ''' <summary> 
        ''' Select a destination root folder for a group of entries.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub BrowseTreeFolderMove(ByVal sender As Object, ByVal e As EventArgs) Handles MoveToFolderMenuItem.Click
            Dim folderName, title As String
            Dim folderId As Integer
            title = ResourceStrings.GetString(30214)
            ' Val turns the node Tag into the starting folder id. A Tag with no leading number
            ' gives 0.
            folderId = Val(tvTreeView.SelectedNode.Tag)
            If MhtBuilder.BrowseFolder(title, folderName, folderId) Then
                ' If the chosen folder is the one already selected, nothing happens. Otherwise the
                ' selection is moved there.
                If folderId = Val(tvTreeView.SelectedNode.Tag) Then Exit Sub
                MoveToFolder(folderId)
            End If
        End Sub

        ''' <summary> 
        ''' Select a destination subfolder for a group of entries.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub BrowseTreeFolderCopy(ByVal sender As Object, ByVal e As EventArgs) Handles CopyToFolderMenuItem.Click
            Dim folderName, title As String
            Dim folderId As Integer
            title = ResourceStrings.GetString(30214)
            folderId = Val(tvTreeView.SelectedNode.Tag)
            If MhtBuilder.BrowseFolder(title, folderName, folderId) Then
                If folderId = Val(tvTreeView.SelectedNode.Tag) Then Exit Sub
                ' The same dialog flow as the move handler, but the selection goes to
                ' UpdateFolderMap instead of MoveToFolder.
                UpdateFolderMap(folderId)
            End If
        End Sub

        ''' <summary> 
        ''' Remember the selected info list items in a collection.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub CutInfoItems(ByVal sender As Object, ByVal e As EventArgs) Handles CutInfoMenuItem.Click
            Select Case CurrentSection
                Case 11
                    ' Only section 11 stores anything: info list names go in as source 4 with mode
                    ' 2, so a paste moves them.
                    StoreClipboard(4, 2, False, GetSelectedNames(lvInfo))
                    lvInfo.Refresh()
                    tvInfo.Refresh()
                Case Else
                    Exit Sub
            End Select
        End Sub

        ''' <summary> 
        ''' Select a destination root folder for a group of entries.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub BrowseInfoFolderMove(ByVal sender As Object, ByVal e As EventArgs) Handles MoveInfoToFolderMenuItem.Click
            Dim folderName, title As String
            Dim folderId As Integer
            title = ResourceStrings.GetString(30089)
            folderId = Val(tvInfo.SelectedNode.Tag)
            ' The same browse-then-move flow as the tree version, starting from tvInfo's selected
            ' folder and using a different title string.
            If MhtBuilder.BrowseFolder(title, folderName, folderId) Then
                If folderId = Val(tvInfo.SelectedNode.Tag) Then Exit Sub
                MoveToFolder(folderId)
            End If
        End Sub

        ''' <summary> 
        ''' Select a destination subfolder for a group of entries.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub BrowseInfoFolderCopy(ByVal sender As Object, ByVal e As EventArgs) Handles CopyInfoToFolderMenuItem.Click
            Dim folderName, title As String
            Dim folderId As Integer
            title = ResourceStrings.GetString(30089)
            folderId = Val(tvInfo.SelectedNode.Tag)
            ' Skips the copy when the user picks the folder that is already selected.
            If MhtBuilder.BrowseFolder(title, folderName, folderId) Then
                If folderId = Val(tvInfo.SelectedNode.Tag) Then Exit Sub
                UpdateFolderMap(folderId)
            End If
        End Sub

        ''' <summary> 
        ''' Reloads the folder tree.
        ''' </summary>
        Private Sub RefreshCategories(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshCategoriesButton.Click
            MainFolders.Reload(False, "", "", Nothing)
        End Sub

        ''' <summary> 
        ''' Occurs before the context menu is displayed.
        ''' </summary>
        ''' <param name="sender"> The sender object.</param>
        ''' <param name="e"> The passed event arguments.</param>
        Private Sub OnListMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuOne.Opening
            ' While the item text is still numeric, ResourceLoadMenuStrings fills in the whole
            ' menu. After that, the check skips the reload.
            If IsNumeric(ToolStripMenuItemClickSeventeen.Text) Then
                MhtBuilder.ResourceLoadMenuStrings(ContextMenuOne)
            End If
            ' Each view item is visible only in the other view: item Seventeen shows in Details
            ' view and switches to large icons, and Eighteen does the reverse.
            ToolStripMenuItemClickSeventeen.Visible = lvListView.View = View.Details
            ToolStripMenuItemClickEighteen.Visible = lvListView.View = View.LargeIcon
            Dim canPaste As Boolean
            ' Paste and its separator appear only when the selected "C_" node lies under root 1.
            ' The name check uses ActiveTree, but the tag comes from tvTreeView.
            If ActiveTree.SelectedNode.Name Like "C_*" Then canPaste = IsNodeUnder(1, tvTreeView.SelectedNode.Tag)
            ToolStripMenuItemClickTwenty.Visible = canPaste
            ToolStripSeparatorTwelve.Visible = canPaste
            ToolStripMenuItemClickTwentyOne.Visible = ActiveTree.SelectedNode.Name Like "C_*"
        End Sub

        ''' <summary>
        ''' Despite the handler name, this switches the list to large icons.
        ''' </summary>
        Private Sub OnCopyMenuClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemClickSeventeen.Click
            OnLargeIconsClick(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Despite the handler name, this switches the list to details view.
        ''' </summary>
        Private Sub OnPasteMenuClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemClickEighteen.Click
            OnDetailsViewClick(Nothing, Nothing)
        End Sub

        Private Sub OnRefreshClick3(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshMenuItem.Click
            ReloadView()
        End Sub

        Private Sub OnReloadClick2(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemClickTwentyOne.Click
            ReloadFolders()
        End Sub

        ''' <summary>
        ''' Reuses the main paste routine, which works out the source from CurrentSection.
        ''' </summary>
        Private Sub OnPasteShortcutClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemClickTwenty.Click
            PasteClipboard(Nothing, Nothing)
        End Sub

        ''' <summary> 
        ''' Occurs before the context menu is displayed.
        ''' </summary>
        Private Sub OnTreeMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuTwo.Opening
            If IsNumeric(ToolStripMenuItemClickTwentyTwo.Text) Then
                MhtBuilder.ResourceLoadMenuStrings(ContextMenuTwo)
            End If
            Dim canPaste As Boolean
            ' On this menu the paste item depends on the selected node lying under root 4.
            If ActiveTree.SelectedNode.Name Like "C_*" Then canPaste = IsNodeUnder(4, ActiveTree.SelectedNode.Tag)
            ToolStripMenuItemClickTwentyFour.Visible = canPaste
            ToolStripSeparatorFourteen.Visible = canPaste
            ClickMenuItem1.Visible = ActiveTree.SelectedNode.Name Like "C_*"
        End Sub

        Private Sub OnReloadTreeClick(ByVal sender As Object, ByVal e As EventArgs) Handles ClickMenuItem1.Click
            ReloadFolders()
        End Sub

        Private Sub OnRefreshTreeClick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTreeMenuItem.Click
            ReloadView()
        End Sub

        Private Sub OnSearchClick3(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemClickTwentyTwo.Click
            ' Forwards to OnNewTodayClick with no sender or arguments.
            OnNewTodayClick(Nothing, Nothing)
        End Sub

        Private Sub OnTreePasteClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemClickTwentyFour.Click
            PasteClipboard(Nothing, Nothing)
        End Sub

        Private Sub OnAboutClick(ByVal sender As Object, ByVal e As EventArgs) Handles AboutButton.Activate
            ' A form shown with ShowDialog is not disposed when it closes, so Dispose is called
            ' explicitly once the dialog returns.
            Dim dialog As New TemplateWizardForm

            dialog.ShowDialog()
            dialog.Dispose()

        End Sub
    End Class
End Namespace

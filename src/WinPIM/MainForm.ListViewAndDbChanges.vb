' Connects the main window's ribbon buttons, list view and tree view to record operations, and
' reacts to database change notifications. The view buttons pass a mode number to SetViewMode,
' which forwards it to BindWindows and keeps one button checked. Mouse handlers on the list
' remember the clicked row, pick a context menu and open records on double click. Database events
' enter through DispatchHandleAction, which moves them to the UI thread before HandleDataAction
' removes nodes, updates levels or adjusts the "(n)" counts shown in tree node text. Toolbar
' handlers duplicate, open or create items from the focused tree node, the focused list item or
' _cachedFirstId, depending on pCurrentFolder.
Imports Divelements.SandRibbon

Namespace WinPIM
Partial Friend Class MainForm
    Inherits RibbonForm
	Implements IMessageFilter
    ''' <summary>
    ''' Row id of the last right-clicked list item; NewItemClick duplicates it when the current
    ''' folder is 7 or 9.
    ''' </summary>
    Dim _copySourceId As Integer
    Dim _activeMode As Integer
    ''' <summary>
    ''' Record id used instead of a focused item when the folder is 7, or when neither view has
    ''' focus in OpenSelectedRecord.
    ''' </summary>
    Dim _cachedFirstId As Integer
    Public ContactItem As WinPIM16.DBContact.Item
    Dim _lastMouseY As Single
    Dim _lastMouseX As Single
    ''' <summary>
    ''' While True, HandleDataAction ignores actions 1 and 3.
    ''' </summary>
    Dim _isBusy As Boolean
    Dim _deferCalls As Boolean
    ''' <summary>
    ''' Set by DispatchHandleAction when a change arrives while _deferCalls is True; the change is
    ''' still processed at once.
    ''' </summary>
    Dim _callDeferred As Boolean
    Friend WithEvents NewButton As Divelements.SandRibbon.Button

#Region "View buttons"

    Private Sub DetailViewClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles DetailViewButton.Activate
        SetViewMode(2)
    End Sub

    Private Sub IconViewClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles IconViewButton.Activate
        SetViewMode(0)
    End Sub

    Private Sub ListViewClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles ListViewButton.Activate
        SetViewMode(1)
    End Sub

    ''' <summary>
    ''' Modes 0, 1, 2 and 3 map to icon, list, detail and the fifth ribbon button; each button is
    ''' checked only when its mode matches.
    ''' </summary>
    Private Sub SetViewMode(ByVal pType As Short)
        BindWindows.BindWindowsChangeView(pType)
        IconViewButton.Checked = (pType = 0)
        ListViewButton.Checked = (pType = 1)
        DetailViewButton.Checked = (pType = 2)
        FifthRibbonButton2.Checked = (pType = 3)
    End Sub
#End Region

    Private Sub OnPreviewRefresh() Handles DBDirect.BindRecordeChange
        UpdatePreviewVisibility()
    End Sub
    ''' <summary>
    ''' Only ever shows the preview pane and never hides it: folder 13 never shows it, and folder 11
    ''' keeps it hidden while the Memo CanEdit setting is 0.
    ''' </summary>
    Public Sub UpdatePreviewVisibility()
        If pLogged = False Then Exit Sub

        If ContentChunk.Visible = False Then
            If pCurrentFolder <> 13 Then
                If Not (pCurrentFolder = 11 And CStr(GetCustomSetting("Memo", "CanEdit", 1)) = 0) Then
                    ContentChunk.Visible = True
                End If
            End If
        End If
    End Sub
    Private Sub SaveChangesClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs)
        ' Saving is skipped while an item name is being edited, and the pane is hidden only when
        ' the save reports success.
        If IsEditItemName() = True Then Exit Sub
        If BindWindows.SaveBingChanges Then ContentChunk.Visible = False
    End Sub


    Private Sub HidePreviewClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs)
        ApplyFolderCheck(lvListView.FocusedItem)
        ContentChunk.Visible = False
    End Sub

#Region "LvListView"

    ''' <summary>
    ''' A right click on a row points ContactItem at that row and chooses a menu: large icon view
    ''' always gets the contact menu, folder rows get the folder menu, and a click inside the column
    ''' of type 73 gets the category menu.
    ''' </summary>
    Private Sub ResultListMouseUp(ByVal xeventSender As System.Object, ByVal xeventArgs As System.Windows.Forms.MouseEventArgs)
        'Enregistrement de la dernière ligne où l'utilisateur à cliqué
        Dim xItem As ListViewItem
		xItem = lvListView.GetItemAt(xeventArgs.X, xeventArgs.Y)
        If Not xItem Is Nothing Then
            ApplyFolderCheck(xItem)
            If xeventArgs.Button = Windows.Forms.MouseButtons.Right Then
                _activeMode = 4
                ConvertUIDToRowId(xItem.Name, _copySourceId)
                ContactItem.SetPointer(CStr(_copySourceId))
                If lvListView.View <> View.LargeIcon Then
                    If xItem.ImageKey = "FOLDER" Then
                        FolderContextMenu.Show(lvListView, xeventArgs.X, xeventArgs.Y)
                        ' This early exit also skips the status text update below.
                        Exit Sub
                    Else
                        If IsClickOnColumn(lvListView, 73, xeventArgs) = True Then
                            CategoryMenu.Show(lvListView, xeventArgs.X, xeventArgs.Y)
                        Else
                            ContactContextMenu.Show(lvListView, xeventArgs.X, xeventArgs.Y)
                        End If
                    End If
                Else
                    ContactContextMenu.Show(lvListView, xeventArgs.X, xeventArgs.Y)
                End If
            End If
        End If
		' Refreshes the status text with the item count after any mouse-up that does not open the
		' folder menu.
		SetTruncatedText(ResourceStrings.GetTranslationFormat(30131, CStr(lvListView.Items.Count), CStr(lvListView.GetNativeMessageResult()), ""))
	End Sub

    Private Sub ResultListDoubleClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.Windows.Forms.MouseEventArgs)
        Dim xRowId As Integer
        Dim xOption As String
        If xeventArgs.Clicks = 2 And xeventArgs.Button = Windows.Forms.MouseButtons.Left Then
            ' Errors anywhere in the rest of this handler are ignored.
            On Error Resume Next
            Dim xItem As ListViewItem = lvListView.GetItemAt(xeventArgs.X, xeventArgs.Y)
            If xItem Is Nothing Then
                ' A double click on empty space refreshes the view, but only while the New button
                ' is enabled.
                If NewButton.Enabled Then
                    OnRefreshClick(xeventSender, xeventArgs)
                End If
                Exit Sub
            End If
            ' Rows carrying a non-empty Tag are not opened.
            If xItem.Tag <> "" Then Exit Sub
            ConvertUIDToRowId(xItem.Name, xRowId)
            If Not tvTreeView.SelectedNode.Parent Is Nothing Then
                ' Builds the path of the selected node relative to the root, e.g. root "Contacts"
                ' and path "Contacts\Friends" give "Friends"; the +1 skips the separator after the
                ' root text.
                xOption = StripGroupSuffix(tvTreeView.SelectedNode.FullPath).Substring(StripGroupSuffix(tvTreeView.Nodes("C_0").Text).Length + 1)
            End If
            ' The search text is passed only when the search node is selected.
            BindWindows.Show(xRowId, False, xOption, IIf(Me.tvTreeView.SelectedNode.Name = "search", pSearchText, ""))
            Exit Sub
        End If
    End Sub

    Private Sub RememberMousePosition(ByVal xeventSender As System.Object, ByVal xeventArgs As System.Windows.Forms.MouseEventArgs)
        'Sauvegarde des positions du curseur souris
        _lastMouseX = xeventArgs.X
        _lastMouseY = xeventArgs.Y
    End Sub
    ''' <summary>
    ''' Finds the column whose id property equals pColumnType, sums the widths of columns displayed
    ''' to its left, adds the first item's X offset so horizontal scrolling is counted, and tests
    ''' whether the mouse X falls inside that column. Example: widths 100 and 80 before it and an
    ''' offset of -20 give a start of 160; a width of 50 accepts X from 160 to 210.
    ''' </summary>
    Private Function IsClickOnColumn(ByVal pView As ListView, ByVal pColumnType As Integer, ByVal xeventArgs As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim pColumnIndex As Integer
        Dim ipPos As Integer
        Dim ipMouseBound As Integer
        Dim xIntColumnDisplayIndex As Integer
        Dim xColumnIndexPos As Integer

        ipPos = 0
        For pColumnIndex = 0 To pView.Columns.Count - 1
            GetColumnIDPropertie(pView.Columns(pColumnIndex).Name, xColumnIndexPos)
            Select Case xColumnIndexPos
                Case pColumnType
                    xIntColumnDisplayIndex = pView.Columns(pColumnIndex).DisplayIndex
                    For ipPos = 0 To pView.Columns.Count - 1
                        If pView.Columns(ipPos).DisplayIndex < xIntColumnDisplayIndex Then
                            ipMouseBound = ipMouseBound + pView.Columns(ipPos).Width
                        End If
                    Next ipPos
                    ipMouseBound = ipMouseBound + pView.Items(0).Bounds.X
                    If xeventArgs.X >= ipMouseBound And xeventArgs.X <= (ipMouseBound + pView.Columns(pColumnIndex).Width) Then
                        Return True
                    End If
                    ' Only the first matching column is checked; with no match or a click outside
                    ' it, the function returns False by default.
                    Exit For
            End Select
        Next pColumnIndex
    End Function
#End Region

    Private Sub OpenSelectedRecord(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnOpen.Click
        Dim xid As Integer
        ' The id comes from the focused tree node first, then the focused list item, then
        ' _cachedFirstId.
        If tvTreeView.Focused Then
            ConvertUIDToRowId(tvTreeView.SelectedNode.Name, xid)
        Else
            If pListView.Focused Then
                GetColumnIDPropertie(pListView.FocusedItem.Name, xid)
            Else
                xid = _cachedFirstId
            End If
        End If
        Dim xOption As String = ""
        If pCurrentFolder < 7 Then
            If tvTreeView.SelectedNode.Name = "search" Then
                xOption = pSearchText
            End If
        End If
        BindWindows.Show(xid, False, "", xOption)
    End Sub

    Private Sub NewItemClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnDuplicate.Click
        Dim xFolderList As String
        Dim xIdList As String
        Dim xNameList As String
        Dim xId As Integer
        HideBindWindow()
        ' Folders 7 and 9 duplicate the last right-clicked record and refresh only when the
        ' duplicate succeeds.
        If Not (pCurrentFolder = 7 Or pCurrentFolder = 9) Then
            If tvTreeView.Focused Then
                With tvTreeView
                    ' Only group nodes are duplicated, never the root C_0 or C_1; the copy's name
                    ' gets a translated suffix.
                    If .SelectedNode.Name Like "C_*" And Not .SelectedNode.Name = "C_1" And Not .SelectedNode.Name = "C_0" Then
                        Dim xSuffix As String = " " & ResourceStrings.GetTranslation(20403)
                        ConvertUIDToRowId(.SelectedNode.Name, xId)
                        ItemStore.Duplicate(CStr(xId), -1, StripGroupSuffix(.SelectedNode.Text) & xSuffix)
                        ' When _pendingClick is set, the selection moves to the new copy.
                        If _pendingClick Then
                            .SelectedNode = FindCopiedNode(.SelectedNode)
                        End If
                    End If
                End With
            Else
                ' Splits the selection into record ids with their names and folder ids; records
                ' are duplicated and folders are copied.
                GetViewListId(lvListView, xIdList, xFolderList, xNameList)
                If xIdList <> "" Then
                    ItemStore.Duplicate(xIdList, -1, xNameList)
                End If
                If xFolderList <> "" Then
                    ItemStore.CopyList(xFolderList)
                End If
            End If
        Else
            If ItemStore.Duplicate(CStr(_copySourceId), -1, "") Then
                RefreshFolderView()
            End If
        End If
    End Sub

#Region "Database changes"
    ''' <summary>
    ''' Ignores folders 7 and above. Action 0 refreshes field captions, 2 removes nodes and marks
    ''' the recycle bin full, 4 removes nodes without touching the bin, and 1 or 3 update the level
    ''' of the listed ids.
    ''' </summary>
    Private Sub HandleDataAction(ByVal pAction As Short, ByVal pIdList As String, ByVal pOption As Short)
        If pCurrentFolder >= 7 Then Exit Sub
        Dim xIds As String
        Dim xParts() As String
        Dim xLevel As Integer
        Select Case pAction
            Case 0
                BindWindows.GetFieldCaption()
            Case 2
                RemoveNodesByIds(pIdList)
                SetRecycleBinImage()
                RebuildFolderTree()
            Case 1, 3
                If _isBusy Then Exit Sub
                If pAction = 1 And tvTreeView.SelectedNode.Name = "search" Then Exit Sub
                ' The level comes from the selected node's numeric Tag and defaults to 1.
                If IsNumeric(tvTreeView.SelectedNode.Tag) Then
                    xLevel = CInt(tvTreeView.SelectedNode.Tag)
                End If
                If xLevel = 0 Then xLevel = 1
                xIds = ExtractIdsForLevel(pIdList, xLevel)
                If xIds <> "" Then
                    ItemStore.UpdateLevel(xIds, xLevel)
                End If
                If pAction <> 3 Then
                    ' When entries carry tab-separated fields and none is hidden, each entry adds
                    ' one to its group node, found from the second field, and one to the root;
                    ' otherwise the whole tree is rebuilt.
                    If InStr(pIdList, vbTab) > 0 And ExtractHiddenIds(pIdList) = "" Then
                        ' Counts are left untouched while loading.
                        If Not pLoading Then
                            For Each xEntry As String In Split(pIdList, ",")
                                xParts = Split(xEntry, vbTab)
                                If xParts.Length > 1 Then
                                    UpdateNodeCount(tvTreeView.Nodes.Find("C_" & xParts(1), True)(0), 1)
                                End If
                                UpdateNodeCount(tvTreeView.Nodes("C_0"), 1)
                            Next
                        End If
                    Else
                        RebuildFolderTree()
                    End If
                Else
                    ' Action 3 refreshes the affected items instead of changing counts.
                    ItemStore.RefreshItems(xIds)
                End If
            Case 4
                RemoveNodesByIds(pIdList)
                RebuildFolderTree()
        End Select
    End Sub

    ''' <summary>
    ''' A list without tabs is returned unchanged. Otherwise an id is kept when its entry has no
    ''' second field, the search node is selected, or the second field equals pLevel, and dropped
    ''' when the third field is 9. Example: "5&lt;TAB&gt;2,6&lt;TAB&gt;1,7&lt;TAB&gt;1&lt;TAB&gt;9"
    ''' at level 1 gives "6".
    ''' </summary>
    Private Function ExtractIdsForLevel(ByVal pList As String, ByVal pLevel As Integer) As String
        If InStr(pList, vbTab) = 0 Then Return pList
        Dim i As Integer
        Dim xResult As String
        Dim xFields() As String
        Dim xItems() As String
        Dim xSearch As Boolean = tvTreeView.SelectedNode.Name = "search"
        xItems = Split(pList, ",")
        For i = 0 To xItems.Length - 1
            xFields = Split(xItems(i), vbTab)
            If xFields.Length < 2 OrElse xSearch OrElse CDbl(xFields(1)) = pLevel Then
                If xFields.Length <= 2 Then
                    AppendToList(xResult, xFields(0), ",", False)
                Else
                    If Val(xFields(2)) = 9 Then Continue For
                    AppendToList(xResult, xFields(0), ",", False)
                End If
            End If
        Next i
        Return xResult
    End Function

    ''' <summary>
    ''' Returns the ids whose third field is 9, the entries ExtractIdsForLevel drops; the example
    ''' above gives "7".
    ''' </summary>
    Private Function ExtractHiddenIds(ByVal pList As String) As String
        If InStr(pList, vbTab) = 0 Then Return ""
        Dim xFields() As String
        Dim i As Integer
        Dim xResult As String
        Dim xItems() As String = Split(pList, ",")
        For i = 0 To xItems.Length - 1
            xFields = Split(xItems(i), vbTab)
            If xFields.Length > 2 Then
                If Val(xFields(2)) <> 9 Then Continue For
                AppendToList(xResult, xFields(0), ",", False)
            End If
        Next i
        Return xResult
    End Function

    ''' <summary>
    ''' Reads the last " (n)" suffix from the node text, adds pDelta, clamps at zero and drops the
    ''' suffix for zero. Example: "Friends (4)" with delta 1 gives "Friends (5)", and "Friends (1)"
    ''' with -1 gives "Friends". CShort raises an overflow error if the sum leaves the Short range.
    ''' </summary>
    Private Sub UpdateNodeCount(ByVal pNode As TreeNode, Optional ByVal pDelta As Short = 1)
        Dim xPos As Short = CShort(InStrRev(pNode.Text, " ("))
        Dim xText As String
        Dim xCount As Integer
        If xPos <> 0 Then
            Dim xEnd As Short = CShort(InStr(xPos, pNode.Text, ")"))
            xCount = CInt(Val(Mid(pNode.Text, xPos + 2, xEnd - xPos - 2)))
            xText = Strings.Left(pNode.Text, xPos - 1)
        Else
            xCount = 0
            xText = pNode.Text
        End If
        pDelta = CShort(xCount + pDelta)
        If pDelta < 0 Then pDelta = 0
        If pDelta <> 0 Then
            xText = xText & " (" & CStr(CInt(pDelta)) & ")"
        End If
        ' Assigns the text only when it changed, so an unchanged node is not redrawn.
        If pNode.Text <> xText Then
            pNode.Text = xText
        End If
    End Sub

    Private Sub SetRecycleBinImage()
        ' Stores the full-bin flag in the registry settings so the state persists beyond this
        ' session.
        SaveRegSetting("WinPIM", "Setting", "RecycleBin", CStr(1))
        FirstRibbonButton.Image = My.Resources.RecycleBinFull
    End Sub

    ''' <summary>
    ''' Change events may arrive on another thread; Invoke runs HandleDataAction synchronously on
    ''' the UI thread, and errors on this path are ignored.
    ''' </summary>
    Private Sub DispatchHandleAction(ByVal pAction As Short, ByVal pIdList As String, ByVal pOption As Short) Handles DBDirect.DBChange
        If _deferCalls Then _callDeferred = True
        On Error Resume Next
        If Me.InvokeRequired Then
            Dim xCallback As New InfoCallback(AddressOf HandleDataAction)
            Me.Invoke(xCallback, New Object() {pAction, pIdList, pOption})
            Exit Sub
        End If
        HandleDataAction(pAction, pIdList, pOption)
    End Sub

    Private Sub RemoveNodesByIds(ByVal pIdList As String)
        lvListView.RemoveItemsByKeys(pIdList)
        Dim xIds() As String = Split(pIdList, ",")
        For i As Integer = 0 To UBound(xIds)
            ' Searches the tree recursively for nodes named "C_" plus each id, removing the first
            ' match.
            If tvTreeView.Nodes.Find("C_" & xIds(i), True).Length <> 0 Then
                tvTreeView.Nodes.Find("C_" & xIds(i), True)(0).Remove()
            End If
        Next i
        ' Refreshes the selection after removal, since the selected node may have been among those
        ' removed.
        RefreshSelection()
    End Sub
#End Region

#Region "Edition button"
    Private Sub OnMaintenanceClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnMaintenance.Click
        RunMaintenance()
    End Sub

    Private Sub ImportFileClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnEditLoadTemplate.Click
        Dim xFileDialog As New OpenFileDialog
        xFileDialog.Filter = "*.dot|*.dot"

        xFileDialog.InitialDirectory = pDocumentPath
        xFileDialog.ShowDialog()

        Dim xFilename As String = xFileDialog.FileName
        xFileDialog.Dispose()
        ' Cancelling the dialog leaves the file name empty, so nothing is loaded.
        If xFilename = "" Then Exit Sub

        LoadCustomTemplate(xFilename)
    End Sub
#End Region

#Region "Click on new item on toolbar"
    Private Sub NewContactClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnNew.Click
        'Appel du formulaire contact
        Dim xId As Integer
        If pCurrentFolder = 7 Then
            xId = _cachedFirstId
        Else
            If GetFocusedItem(pListView) Is Nothing = False Then
                GetColumnIDPropertie(GetFocusedItem(pListView).Name, xId)
            End If
        End If
        ' Zero means no record id was found, so nothing is created.
        If xId = 0 Then Exit Sub
        Dim xNewContact As WinPIM16.DBContact.Item = New WinPIM16.DBContact.Item(CStr(xId))
        ItemStore.Add(False, "", "", xNewContact)
    End Sub
    Private Sub OpenAsAppointmentClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnNewAppointment.Click
        'Appel du formulaire rendez-vous
        OpenSelectedItems(CShort(1))
    End Sub
    Private Sub OpenAsTaskClick(ByVal xeventSender As System.Object, ByVal xeventArgs As System.EventArgs) Handles bnNewTask.Click
        'Appel du formulaire tache
        OpenSelectedItems(CShort(2))
    End Sub
    ''' <summary>
    ''' Module 1 opens an appointment dated today, 2 a task at noon and 3 a note, each with the UIDs
    ''' of the selected rows.
    ''' </summary>
    Private Sub OpenSelectedItems(ByVal xModule As Short)
        Dim xListId As String
        Dim xUID As String

        If pCurrentFolder = 7 Then
            xListId = CStr(_cachedFirstId)
        Else
            xListId = GetViewListId(pListView, "")
        End If
        If xListId = "" Then Exit Sub

        Dim xSafeIds As String = ""
        ' Only parts that parse as Long reach the query text, e.g. "3, 8,x" becomes "3,8" and then
        ' the list ('3','8').
        For Each xPart As String In Split(xListId, ",")
            Dim xNum As Long
            If Long.TryParse(Trim(xPart), xNum) Then
                If xSafeIds <> "" Then xSafeIds = xSafeIds & ","
                xSafeIds = xSafeIds & CStr(xNum)
            End If
        Next
        xUID = CType(BindWindows, WinPIM16.DBDirect).Query("select UID from main where ROWID in ('" & Replace(xSafeIds, ",", "','") & "')")
        ' The query returns UIDs separated by null characters, which become commas for the new
        ' windows.
        xUID = Replace(xUID, vbNullChar, ",")

        Select Case xModule
            Case 1
                DBAppointment.NewWindow(Today, xUID, Date.MinValue, Date.MinValue, "", "", "", False, "")
            Case 2
                DBTask.NewWindow(xUID, "", "", 0, "", #12:00:00 PM#, False)
            Case 3
                DBNote.NewWindow(1, Nothing, xUID, "", False, "", "", 0)
        End Select
    End Sub
#End Region
End Class
End Namespace

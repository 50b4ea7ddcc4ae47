' Maps clicks on the minimized ribbon to tabs, switches views when the selected tab changes, and
' drives the info tree: loading info_*.xml items, committing label edits, tag checks, drag and
' drop, shortcut keys and the folder context menu. HandleRibbonInvalidated stores repainted
' rectangles from the ribbon's tab row in _invalidRects. HandleMinimizedRibbonClick and
' CountBitmapColumns read those rectangles to turn a click position into a tab index, so they
' depend on the ribbon having repainted first. A label edit is committed in one of three ways: as
' a row subject rename, as a tag rename rewritten across every tagged row, or as a renamed search
' group saved to settings.
Namespace CyveRo
Partial Friend Class MainForm
	Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

#Region " 變數定義 "
    Public WithEvents lvInfo As SortableListView
    Friend WithEvents MainRibbon As Divelements.SandRibbon.Ribbon
    Friend WithEvents QuickAccessBar As Divelements.SandRibbon.QuickAccessToolBar
    Friend WithEvents EditButton As Divelements.SandRibbon.Button
    Friend WithEvents ContentChunk As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents DropContextMenu As ContextMenuStrip
    Friend WithEvents FolderContextMenu As ContextMenuStrip
    Friend WithEvents NewFolderButton As Divelements.SandRibbon.Button

    ''' <summary>
    ''' Read only by HandleTreeDragDrop here, where a non-Nothing value is what allows the drop menu
    ''' to appear.
    ''' </summary>
    Dim _currentNode As TreeNode
    ''' <summary>
    ''' Set to the tree node whose drag has just started.
    ''' </summary>
    Dim _dragSourceNode As TreeNode
    ''' <summary>
    ''' Holds the tree node name that was selected when SyncInfoListSelection last ran.
    ''' </summary>
    Dim _lastSelectedKey As String
    ''' <summary>
    ''' While True, HandleTabSelectionChanged ignores every tab change.
    ''' </summary>
    Dim _layoutSuspended As Boolean
    ''' <summary>
    ''' Keyed "W_" plus the rectangle's left edge, so each left edge is stored once; item 1, the
    ''' first one stored, is the reference row the click and pixel logic measure from.
    ''' </summary>
    Dim _invalidRects As Collection
    ''' <summary>
    ''' Fallback tab for HandleTabSelectionChanged when the ribbon reports no SelectedTab; also set
    ''' briefly while chunks are re-localized.
    ''' </summary>
    Dim _previousTab As Divelements.SandRibbon.RibbonTab
#End Region


    ''' <summary>
    ''' Keeps only rectangles whose top is one pixel below the quick access bar, and drops any that
    ''' start within 3 px of the sixth item beside the help button. Two invalidations at Left=40
    ''' yield a single entry "W_40".
    ''' </summary>
    Private Sub HandleRibbonInvalidated(sender As Object, e As InvalidateEventArgs)
        Dim pin As Rectangle = e.InvalidRect
        If pin.Top <> Me.QuickAccessBar.Bounds.Height + 1 Then Exit Sub
        If Me.MainRibbon.HelpButton.ParentItem.Items.Count > 5 Then
            If Me.MainRibbon.HelpButton.ParentItem.Items(5).Bounds.Left > 0 Then
                If e.InvalidRect.Left >= Me.MainRibbon.HelpButton.ParentItem.Items(5).Bounds.Left - 3 Then Exit Sub
            End If
        End If
        If _invalidRects.Contains("W_" & e.InvalidRect.Left) = False Then
            _invalidRects.Add(e.InvalidRect, "W_" & e.InvalidRect.Left, Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Entries from index 2 on are hit-tested against the click. When there are exactly 6 entries,
    ''' the tab index is the number of other entries lying further left: with entries at X
    ''' 60,120,180,240,300 and a click in the one at 180, ps=2. With any other count, the index
    ''' comes from counting text runs in the rendered ribbon.
    ''' </summary>
    Private Sub HandleMinimizedRibbonClick(sender As Object, e As MouseEventArgs)
        If Me.MainRibbon.Minimized Then
            Me.MainRibbon.Invalidate(_invalidRects(1), True)
            Dim ps As Integer = -1
            Dim Rect As Rectangle
            For ff = 2 To _invalidRects.Count
                Rect = _invalidRects(ff)
                If Rect.Contains(e.Location) Then
                    If _invalidRects.Count <> 6 Then
                        ps = CountBitmapColumns(Rect.X - 1)
                    Else
                        Dim dq As Integer = Rect.X
                        ps = 0
                        For oo As Integer = 2 To _invalidRects.Count
                            If oo <> ff Then
                                If _invalidRects.Item(oo).x < dq Then
                                    ps += 1
                                End If
                            End If
                        Next
                    End If
                    Exit For
                End If
            Next
            ' No entry contained the click, so each of the first five tabs is passed through
            ' LocalizeRibbonChunks via _previousTab, which is then cleared.
            If ps = -1 Then

                For ff = 0 To 4
                    _previousTab = Me.MainRibbon.Tabs(ff)
                    Me.LocalizeRibbonChunks()
                Next
                _previousTab = Nothing
            End If
            If ps >= 0 Then
                ' Each case returns when g_shtItemKey already holds the value tied to that tab
                ' index, so no tab is reselected.
                Select Case ps
                    Case 0
                        If g_shtItemKey <= 6 Then
                            Exit Sub
                        End If
                    Case 1
                        If g_shtItemKey = 7 Then
                            Exit Sub
                        End If
                    Case 2
                        If g_shtItemKey = 9 Then
                            Exit Sub
                        End If
                    Case 3
                        If g_shtItemKey = 11 Then
                            Exit Sub
                        End If
                    Case 4
                        If g_shtItemKey = 13 Then
                            Exit Sub
                        End If
                End Select
                ' The Tag stays "Minimized" only while SelectedTab is assigned, and _previousTab
                ' is set first so the selection handler has a tab even if SelectedTab reads
                ' Nothing.
                Me.MainRibbon.Tag = "Minimized"
                _previousTab = Me.MainRibbon.Tabs.Item(ps)
                Me.MainRibbon.SelectedTab = Me.MainRibbon.Tabs.Item(ps)
                Me.MainRibbon.Tag = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renders the ribbon to a bitmap and scans it in 5 px steps, from just right of the reference
    ''' rectangle up to lf. Each window is searched within 5 rows of that rectangle's middle for a
    ''' pixel exactly equal to the renderer's RibbonText colour. A run of consecutive hit windows
    ''' counts once, so labels at x 20–45 and 70–100 with lf=110 return 2.
    ''' </summary>
    Private Function CountBitmapColumns(lf As Integer) As Integer

        Me.MainRibbon.CreateGraphics().Dispose()
        Dim oBM As New Bitmap(Me.MainRibbon.Width, Me.MainRibbon.Height)
        Me.MainRibbon.DrawToBitmap(oBM, New Rectangle(0, 0, Me.MainRibbon.Width, Me.MainRibbon.Height))
        ' Row through the vertical middle of the reference rectangle; the text search spans mf-5
        ' to mf+5.
        Dim mf As Integer = _invalidRects.Item(1).Top + _invalidRects.Item(1).Height / 2
        Dim ct As Color = Me.Ribbon.Renderer.ColorTable.RibbonText
        Dim sF As Boolean
        For gg = _invalidRects.Item(1).X + 1 To lf Step 5
            sF = False
            For fg = gg To gg + 5
                For xd As Integer = mf - 5 To mf + 5
                    Dim c As Color = oBM.GetPixel(fg, xd)
                    If c = ct Then
                        sF = True
                        Exit For
                    End If
                Next
                If sF Then Exit For
            Next
            If sF Then
                CountBitmapColumns += 1
                ' Moves right until a window holds no text, so one label is not counted twice; the
                ' For step then moves a further 5 px.
                Do
                    gg += 5
                    sF = False
                    For fg1 = gg To gg + 5
                        For xd As Integer = mf - 5 To mf + 5
                            Dim c As Color = oBM.GetPixel(fg1, xd)
                            If c = ct Then
                                sF = True
                                Exit For
                            End If
                        Next
                        If sF Then Exit For
                    Next
                Loop While sF
            End If
        Next
        ' The count has accumulated in the function's own name, so it is returned without an
        ' explicit Return.
        oBM.Dispose()
    End Function

    ''' <summary>
    ''' With On Error Resume Next, a failing statement is skipped and execution goes on at the next
    ''' one. Each info_*.xml file's comma-separated "Items" value becomes children of the first node
    ''' named "Info"; files with an empty value are skipped.
    ''' </summary>
    Private Sub LoadInfoFiles()
        On Error Resume Next
        Dim g_strInfoFileName() As String = IO.Directory.GetFiles(g_strDataDirectory, "info_*.xml")
        If g_strInfoFileName.Length > 0 Then
            For fg1 As Int16 = 0 To g_strInfoFileName.Length - 1
                Dim strTmp As String = g_objCyveroData.GetInfo("CyveRoInfo", "Items", g_strInfoFileName(fg1))
                Dim strItemCount() As String
                Dim fg As Int16
                If strTmp <> "" Then
                    strItemCount = Split(strTmp, ",")
                    fg = 0
                    fg = UBound(strItemCount)
                Else
                    Continue For
                End If
                For fg2 As Int16 = 0 To fg
                    Dim objInfo As TreeNodeCollection = tvInfo.Nodes.Find("Info", True)(0).Nodes
                    ' The position suffix keeps keys distinct when two items share the same text;
                    ' the Tag records which file the item came from.
                    Dim TreeNode1 As TreeNode = objInfo.Add("InfoEx_" & strItemCount(fg2) & "_" & fg2, strItemCount(fg2))
                    TreeNode1.Tag = g_strInfoFileName(fg1)
                    ' A blank child is added when the file's Property equals 1, giving the node a
                    ' child placeholder.
                    If g_objCyveroData.GetInfo("CyveRoInfo", "Property", g_strInfoFileName(fg1)) = 1 Then
                        TreeNode1.Nodes.Add("")
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub HandleTabSelectionChanged(sender As Object, e As EventArgs)
        ' Returns while layout is suspended or while g_strSearchText is empty.
        If Me._layoutSuspended = True Or g_strSearchText = "" Then Exit Sub
        Dim rt As Divelements.SandRibbon.RibbonTab
        If Me.MainRibbon.SelectedTab IsNot Nothing Then
            rt = Me.MainRibbon.SelectedTab
        Else
            rt = _previousTab
        End If
        If rt IsNot Nothing Then
            ' The bind window is closed through the confirmation routine when g_shtItemKey is 11,
            ' and hidden otherwise.
            If Me.ContentChunk.Visible = True Then
                Select Case g_shtItemKey
                    Case 11
                        Me.ConfirmBindWindowClose()
                    Case Else
                        Me.HideBindWindow()
                End Select
            End If

            Select Case rt.Name
                Case "TabContacts"
                    Me.SwitchView(1)
                Case "TabCalendar"
                    Me.SwitchView(7)
                Case "TabTask"
                    Me.SwitchView(9)
                Case "TabNote"
                    Me.SwitchView(11)
                Case "TabMail"
                    Me.SwitchView(13)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Cancels the edit with message 60013 when another search node already has the trimmed text.
    ''' Otherwise it rewrites the first "old,," in the node's Tag to "new,,", e.g. "Work,,x" renamed
    ''' to Home becomes "Home,,x". The ";;"-separated SearchGroup setting has its first group equal
    ''' to the old Tag replaced, and is saved under the current type key.
    ''' </summary>
    Private Sub ValidateSearchLabel(ByRef e As NodeLabelEditEventArgs)
        Dim tmpUserInput As String = Trim(e.Label)
        For Each nodTmp As TreeNode In g_tvwInfo.Nodes("search").Nodes
            If nodTmp.Name <> e.Node.Name Then
                If nodTmp.Text = tmpUserInput Then
                    MsgBox(ResourceStrings.GetText(60013), MsgBoxStyle.Exclamation)
                    e.CancelEdit = True
                    Exit Sub
                End If
            End If
        Next
        Dim g_strSearchData_Filter As String = GetCurrentTypeKey()
        Dim strSaveTmp As String = e.Node.Tag
        strSaveTmp = Replace(strSaveTmp, e.Node.Text & ",,", tmpUserInput & ",,", 1, 1, vbBinaryCompare)

        Dim strRegTmp As String = ReadSetting(g_strSearchData_Filter, "SearchGroup", "")
        Dim groups As String() = Split(strRegTmp, ";;")
        For index As Integer = 0 To groups.Length - 1
            If groups(index) = e.Node.Tag Then groups(index) = strSaveTmp : Exit For
        Next
        strRegTmp = Join(groups, ";;")
        WriteSetting(g_strSearchData_Filter, "SearchGroup", strRegTmp)
        e.Node.Tag = strSaveTmp
    End Sub

    ''' <summary>
    ''' Re-enables the buttons that DisableEditButtons turned off. A blank trimmed label stores
    ''' nothing. Nodes named search* go to ValidateSearchLabel; a selected T_ node is a tag rename;
    ''' any other node renames the Subject of the row whose rowid GetRowID returns.
    ''' </summary>
    Private Sub CommitNodeLabelEdit(sender As Object, e As NodeLabelEditEventArgs)
        Me.EditButton.Enabled = True
        Me.NewFolderButton.Enabled = True
        Dim tmpUserInput As String = Trim(e.Label)
        If Len(tmpUserInput) = 0 Then Exit Sub
        If e.Node.Name Like "search*" = False Then
            If Me.tvInfo.SelectedNode.Name Like "T_*" = False Then
                Dim intRetRowID As Integer
                GetRowID(Me.tvInfo.SelectedNode.Name, intRetRowID)
                g_objCyveroData.Execute("update main set Subject='" & Replace(tmpUserInput, "'", "''") & "' where rowid=" & intRetRowID, True)
                Me.UpdateTitle()
            Else
                ' Tags are stored comma-wrapped, as in ",work,home,", so the old tag is matched as
                ' ",name,". Renaming work to "job,urgent" turns that Tag into ",home," and then
                ' ",home,job,urgent,", appending only tags not already present.
                Dim strCategorySearch As String = "," & Me.tvInfo.SelectedNode.Name.Substring(2) & ","
                Dim strSQL As String = g_objCyveroData.Query("select ROWID,Tag from main where Tag like '%" & Replace(strCategorySearch, "'", "''") & "%'")
                ' Query rows are separated by vbNullChar and columns by Chr(1); rows with fewer
                ' than two fields are skipped.
                Dim strSplitReturn() = Split(strSQL, vbNullChar)
                Dim strTmp() As String
                Dim strRowIDs As String

                ' One UPDATE is built with a CASE ROWID branch for each matching row, limited to
                ' the collected rowids.
                strSQL = "update main set Tag = case ROWID "
                For fg As Integer = 0 To strSplitReturn.Length - 1
                    Dim strSplitReturn2() = Split(strSplitReturn(fg), Chr(1))
                    strTmp = Split(tmpUserInput, ",")
                    If strSplitReturn2.Length < 2 Then Continue For
                    strSplitReturn2(1) = Replace(strSplitReturn2(1), strCategorySearch, ",", 1, -1)
                    For fg1 As Int16 = 0 To strTmp.Length - 1
                        If InStr(strSplitReturn2(1), "," & strTmp(fg1) & ",", vbTextCompare) Then Continue For
                        strSplitReturn2(1) = strSplitReturn2(1) & strTmp(fg1) & ","
                    Next
                    strSplitReturn2(1) = Replace(strSplitReturn2(1), "'", "''", 1, -1)
                    strSQL = strSQL & " when '" & strSplitReturn2(0) & "' then '" & strSplitReturn2(1) & "'"
                    AppendWithSeparator(strRowIDs, "'" & strSplitReturn2(0) & "'", ",", False)
                Next
                strSQL = strSQL & " end where rowid in (" & strRowIDs & ")"
                g_objCyveroData.Execute(strSQL, True)
                ' The node is renamed before the tree is rebuilt, and the first new tag is saved
                ' as the Memo SelectedNodeKey.
                Me.tvInfo.SelectedNode.Name = "T_,"
                WriteSetting("Memo", "SelectedNodeKey", "T_" & strTmp(0))
                Me.RefreshCategoryTree(True)
            End If
        Else
            ValidateSearchLabel(e)
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Does nothing unless contacts are loaded and the list is visible. It selects and shows the
    ''' first item, or shows nonote.htm when the list is empty, then records the tree selection,
    ''' updates the title and fits columns to the sort column.
    ''' </summary>
    Private Sub SyncInfoListSelection()
        If Me._contactsLoaded = False Or lvInfo.Visible = False Then Exit Sub
        If lvInfo.Items.Count <> 0 Then
            lvInfo.Items(0).Selected = True
            Me.ShowItemDetails(lvInfo.Items(0), False)
        Else
            Me.ShowPreviewPage("nonote.htm")
        End If
        _lastSelectedKey = Me.tvInfo.SelectedNode.Name

        Me.UpdateTitle()


        FitColumnWidths(Me.lvInfo, Me.lvInfo.SortColumn)
    End Sub

    ''' <summary>
    ''' Keeps the buttons off for the whole label edit; CommitNodeLabelEdit turns them back on.
    ''' </summary>
    Private Sub DisableEditButtons(sender As Object, e As NodeLabelEditEventArgs)
        Me.EditButton.Enabled = False
        Me.NewFolderButton.Enabled = False
    End Sub

    Private Sub ClearTagChecks()


        ' Without a "T_" root there are no tag checks to clear.
        If Me.tvInfo.Nodes.ContainsKey("T_") = False Then Exit Sub
        Dim nodTmp As TreeNode
        For Each nodTmp In Me.tvInfo.Nodes.Item("T_").Nodes
            nodTmp.Checked = False
        Next
    End Sub


    ''' <summary>
    ''' Saves the column layout when the selection leaves a C_, S_ or T_ node for a node outside
    ''' that prefix. And binds tighter than Or, so each line is one prefix pair, and moves within a
    ''' prefix save nothing.
    ''' </summary>
    Private Sub HandleTreeSelectionChanging(sender As Object, e As TreeViewCancelEventArgs)
        If Me.tvInfo.SelectedNode Is Nothing Then GoTo Done
        If Me.tvInfo.SelectedNode.Name Like "C_*" And Not e.Node.Name Like "C_*" Or _
        Me.tvInfo.SelectedNode.Name Like "S_*" And Not e.Node.Name Like "S_*" Or _
        Me.tvInfo.SelectedNode.Name Like "T_*" And Not e.Node.Name Like "T_*" Then
            Me.SaveColumnLayout()
        End If
Done:
    End Sub

    Private Sub HandleTreeDragDrop(sender As Object, e As DragEventArgs)
        Dim pt As Point = New Point(e.X, e.Y)
        ' Drop coordinates arrive in screen space and are converted so the menu opens at the drop
        ' point in the tree.
        pt = Me.tvInfo.PointToClient(pt)
        If _currentNode Is Nothing = False Then
            Me.DropContextMenu.Show(Me.tvInfo, pt)
        End If
    End Sub

    Private Sub HandleTreeDragEnter(sender As Object, e As DragEventArgs)
        ' Only ListViewItem data is accepted, as a move; everything else shows no drop effect.
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub HandleDataRefresh(sender As Object, e As EventArgs)
        Me.ClearDropHighlight()
    End Sub

    Private Sub HandleListDragDrop(sender As Object, e As DragEventArgs)
        Me.UpdateDropHighlight(sender, e)
    End Sub

    Private Sub HandleTreeItemDrag(sender As Object, e As ItemDragEventArgs)
        _dragSourceNode = e.Item
        ' Only C_ nodes other than C_0 and C_1 start a drag, carrying the node in TreeNode format.
        If _dragSourceNode.Name Like "C_*" And _dragSourceNode.Name <> "C_1" And _dragSourceNode.Name <> "C_0" Then
            sender.DoDragDrop(New DataObject("System.Windows.Forms.TreeNode", _dragSourceNode), DragDropEffects.Move)
        End If
    End Sub

    Private Sub HandleKeyDown(sender As Object, e As KeyEventArgs)
        ' Each key check is independent: Delete deletes, Ctrl+X calls CopySelection and Ctrl+V
        ' pastes.
        If e.KeyCode = Keys.Delete Then
            Me.OnDeleteSelected(sender, e)
        End If
        If e.KeyCode = Keys.X And e.Control = True Then
            Me.CopySelection(sender, e)
        End If
        If e.KeyCode = Keys.V And e.Control = True Then
            Me.PasteClipboard(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' A plain click on a named tag node (T_ plus more text) makes it the only checked tag. A
    ''' Ctrl+click toggles it, but unchecking the last checked tag is reversed, so one always stays
    ''' checked. Clicking any other node clears all tag checks, and clicking empty space does
    ''' nothing.
    ''' </summary>
    Private Sub HandleTreeCheckClick(sender As Object, e As MouseEventArgs)
        Dim tnTmp As TreeNode = Me.tvInfo.HitTest(e.Location).Node
        If tnTmp Is Nothing = False Then
            If tnTmp.Name Like "T_*" And tnTmp.Name.Length > 2 Then
                If (Control.ModifierKeys And Keys.Control) = 0 Then
                    Me.ClearTagChecks()
                    tnTmp.Checked = True
                Else
                    tnTmp.Checked = Not (tnTmp.Checked)

                    If tnTmp.Checked = False Then
                        For Each ss As TreeNode In Me.tvInfo.Nodes("T_").Nodes
                            If ss.Checked Then GoTo Done1
                        Next
                        tnTmp.Checked = True
                    End If
                End If
            Else
                Me.ClearTagChecks()
            End If
Done1:
        End If
    End Sub

    Private Sub HandleTreeRightClick(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tnTmp As TreeNode = Me.tvInfo.HitTest(e.Location).Node
            If tnTmp Is Nothing = False Then
                ' Nodes are compared by name; when the node under the pointer differs from the
                ' current selection, it becomes selected before the menu opens.
                If Me.tvInfo.SelectedNode IsNot Nothing AndAlso Me.tvInfo.SelectedNode.Name = tnTmp.Name Then
                Else
                    tvInfo.SelectedNode = tnTmp
                End If
                ' The folder menu appears only for C_ nodes, search* nodes and named tag nodes,
                ' not for the bare "T_" root.
                If tnTmp.Name Like "C_*" Or tnTmp.Name Like "search*" Or (tnTmp.Name Like "T_*" And tnTmp.Name.Length > 2) Then
                    Me.FolderContextMenu.Show(Me.tvInfo, e.X, e.Y)
                End If
            End If
        End If
    End Sub

End Class
End Namespace

' Handles the main form's ribbon tabs and the note views. Ribbon events keep the selected tab in
' line with Class5.CurrentView. While the ribbon is minimized, a mouse-down is mapped to a tab
' using rectangles gathered from Invalidated events in collection_1, or failing that by counting
' text runs in a rendered bitmap. Events on the tvInfo tree rename tags or item subjects in
' Class5.dbnote_0 after a label edit, and handle tag checks, drags and context menus. Events on
' the lvInfo list open, sort and drag items, and method_135 creates a new item with a folder path
' taken from the selected C_ node.
Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Each chunk whose Text is numeric is treated as a resource id: its Text is replaced by the
    ''' looked-up string and then passed to Class5.common_0.ResourceLoadRibbonStrings. A replacement
    ''' that is not numeric is skipped on later calls.
    ''' </summary>
    Private Sub LocalizeRibbonChunks()
        Dim ctl As Object
        Dim tabActive As Divelements.SandRibbon.RibbonTab
        ' With no selected tab it falls back to ribbonTab_0, which HandleMinimizedRibbonClick
        ' points at each tab in turn so that tabs not shown can be loaded too.
        If RibMain.SelectedTab Is Nothing Then
            tabActive = ribbonTab_0
        Else
            tabActive = RibMain.SelectedTab
        End If
        ' ctl is Object, so Text is late-bound and every chunk must expose a Text property.
        For Each ctl In tabActive.Chunks
            If IsNumeric(ctl.Text) Then
                ctl.Text = ResourceStrings.GetString(ctl.Text)
                Class5.common_0.ResourceLoadRibbonStrings(ctl)
            End If
        Next
    End Sub

    Private Sub OnRibbonResized(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibMain.ClientSizeChanged
        ' Nothing is done while bool_6 is set or Class5.LanguageCode is empty.
        If bool_6 Or Class5.LanguageCode = "" Then Exit Sub
        ' HandleMinimizedRibbonClick sets this Tag around its tab switch, so a size change during the switch
        ' re-minimizes the ribbon instead of running the branch below.
        If RibMain.Tag = "Minimized" Then
            If RibMain.Minimized = False Then
                RibMain.Minimized = True
            End If
        Else
            ' The layout is resized on every size change outside the minimized tab switch, before
            ' the button image and tab are updated.
            ResizeMainControl()
            If RibMain.Minimized Then
                ' button_51 shows the ribbon state: RibbonDown while minimized, RibbonUp while
                ' expanded.
                button_51.Image = My.Resources.RibbonDown
            Else
                ' While expanded, the selected tab is kept in line with CurrentView: 7, 9, 11 and 13
                ' pick calendar, task, note and mail, and anything else picks contacts.
                Select Case Class5.CurrentView
                    Case 7
                        ' This branch reads SelectedTab.Name, so it expects a selected tab while
                        ' the ribbon is expanded; a tab is assigned only when the names differ.
                        If RibMain.SelectedTab.Name <> "TabCalendar" Then RibMain.SelectedTab = TabCalendar
                    Case 9
                        If RibMain.SelectedTab.Name <> "TabTask" Then RibMain.SelectedTab = TabTask
                    Case 11
                        If RibMain.SelectedTab.Name <> "TabNote" Then RibMain.SelectedTab = TabNote
                    Case 13
                        If RibMain.SelectedTab.Name <> "TabMail" Then RibMain.SelectedTab = TabMail
                    Case Else
                        If RibMain.SelectedTab.Name <> "TabContacts" Then RibMain.SelectedTab = TabContacts
                End Select
                button_51.Image = My.Resources.RibbonUp
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records ribbon rectangles invalidated on the row just below the quick access toolbar, where
    ''' Top equals the toolbar height plus one; these become the hit areas for tab clicks while
    ''' minimized.
    ''' </summary>
    Private Sub method_108(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles RibMain.Invalidated
        Dim rec As Rectangle = e.InvalidRect
        If rec.Top = QuickAccessToolBar_0.Bounds.Height + 1 Then
            If RibMain.HelpButton.ParentItem.Items.Count > 5 Then
                If RibMain.HelpButton.ParentItem.Items(5).Bounds.Left > 0 Then
                    ' Rectangles at or right of item 5 beside the help button, less 3 pixels, are
                    ' not stored. For example, with that item's Left at 900, any rectangle with
                    ' Left 897 or more is dropped. The check applies only once that item has a
                    ' positive Left.
                    If e.InvalidRect.Left >= RibMain.HelpButton.ParentItem.Items(5).Bounds.Left - 3 Then
                        Exit Sub
                    End If
                End If
            End If
            ' Keyed by left edge, so each position is stored once. collection_1 is a 1-based
            ' Collection, and its first entry is the rectangle that HandleMinimizedRibbonClick repaints and
            ' CountBitmapColumns scans from.
            If Not collection_1.Contains("W_" & e.InvalidRect.Left) Then
                collection_1.Add(e.InvalidRect, "W_" & e.InvalidRect.Left)
            End If
        End If
    End Sub

    Private Sub HandleMinimizedRibbonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RibMain.MouseDown
        Dim rec As System.Drawing.Rectangle
        Dim index As Integer
        Dim index2 As Integer
        If RibMain.Minimized Then
            ' Repaints the first stored rectangle before hit-testing, whether or not a tab is hit.
            RibMain.Invalidate(collection_1.Item(1), True)
            Dim tabPos As Integer = -1
            ' Only entries 2 onward are hit-tested; on a hit, the jump leaves index and rec on the
            ' matching entry.
            For index = 2 To collection_1.Count
                rec = collection_1.Item(index)
                If rec.Contains(e.Location) Then
                    GoTo m1
                End If
            Next
            ' No stored rectangle contains the click, so tabPos stays -1.
            GoTo m2
m1:
            ' With exactly six entries, the tab position is the rank of the hit rectangle by X
            ' among entries 2 to 6. For X values 10, 60, 120, 200 and 260, a hit on 120 has two
            ' smaller values and gives tabPos 2.
            If collection_1.Count = 6 Then
                Dim x As Integer = rec.X
                tabPos = 0
                For index2 = 2 To collection_1.Count
                    If index2 <> index Then
                        If collection_1.Item(index2).x < x Then
                            tabPos += 1
                        End If
                    End If
                Next
            Else
                ' Otherwise the position is the number of text runs found left of the hit
                ' rectangle, one pixel short of its X.
                tabPos = CountBitmapColumns(rec.X - 1)
            End If
m2:
            ' With no tab hit, strings are loaded for all five tabs by pointing ribbonTab_0 at
            ' each in turn, because LocalizeRibbonChunks reads it when no tab is selected. It is cleared
            ' afterwards.
            If tabPos = -1 Then
                For index = 0 To 4
                    ribbonTab_0 = RibMain.Tabs(index)
                    LocalizeRibbonChunks()
                Next
                ribbonTab_0 = Nothing
            End If
            If tabPos >= 0 Then
                ' Clicking the tab that matches the current CurrentView does nothing: tab 0 matches
                ' 6 or less, and tabs 1 to 4 match 7, 9, 11 and 13.
                Select Case tabPos
                    Case 0
                        If Class5.CurrentView <= 6 Then GoTo m3
                    Case 1
                        If Class5.CurrentView = 7 Then GoTo m3
                    Case 2
                        If Class5.CurrentView = 9 Then GoTo m3
                    Case 3
                        If Class5.CurrentView = 11 Then GoTo m3
                    Case 4
                        If Class5.CurrentView = 13 Then GoTo m4
                End Select
                ' The Tag is set only while the tab changes, so that OnRibbonResized keeps the ribbon
                ' minimized through the resize this causes.
                RibMain.Tag = "Minimized"
                ' ribbonTab_0 is pointed at the target tab as well, so the handlers that fall back
                ' to it while SelectedTab is Nothing still find this tab.
                ribbonTab_0 = RibMain.Tabs(tabPos)
                RibMain.SelectedTab = RibMain.Tabs(tabPos)
                RibMain.Tag = ""
                ' Skips the Exit Sub and ends the method the same way.
                GoTo m5
m3:
m4:
                Exit Sub
            End If
        End If
m5:
    End Sub

    ''' <summary>
    ''' Renders the ribbon to a bitmap and counts separate runs of pixels that equal the renderer's
    ''' RibbonText colour, along the middle of the first collection_1 rectangle and from its left
    ''' edge up to limitX. The caller uses the count as a tab index.
    ''' </summary>
    Private Function CountBitmapColumns(ByVal limitX As Integer) As Integer
        Dim var, eleft, eleft2 As Object

        RibMain.CreateGraphics().Dispose()
        Dim bmap As New Bitmap(RibMain.Width, RibMain.Height)
        RibMain.DrawToBitmap(bmap, New Rectangle(0, 0, RibMain.Width, RibMain.Height))
        ' td is the vertical centre of the first rectangle, and each probe checks the 11 rows from
        ' td-5 to td+5. The assignment rounds to Integer: Top 30 and Height 25 give 42.5, which is
        ' stored as 42 because VB rounds halves to even.
        Dim td As Integer = collection_1.Item(1).Top + collection_1.Item(1).Height / 2
        Dim cText As Color = RibbonManager_0.Renderer.ColorTable.RibbonText
        Dim lef As Integer = 0
        ' Scans in steps of 5 pixels, and each step checks an inclusive 6-pixel window from var to
        ' var+5, so neighbouring windows overlap by one column.
        For var = collection_1.Item(1).X + 1 To limitX Step 5
            Dim xi As Integer
            Dim bFind As Boolean
            bFind = False
            For eleft = var To var + 5
                For xi = td - 5 To td + 5
                    Dim c1 As Color = bmap.GetPixel(eleft, xi)
                    If c1 = cText Then
                        bFind = True
                        Exit For
                    End If
                Next
                If bFind Then Exit For
            Next

            ' On a text hit, one run is counted and the window keeps moving right in steps of 5
            ' until a window has no text pixel, so the letters of one label are counted once.
            If bFind Then
                lef += 1
                ' Changing var inside the For loop moves the outer scan past the run just counted.
                var += 5
                Do
                    bFind = False
                    For eleft2 = var To var + 5
                        For xi = td - 5 To td + 5
                            Dim c1 As Color = bmap.GetPixel(eleft2, xi)
                            If c1 = cText Then
                                bFind = True
                                Exit For
                            End If
                        Next
                        If bFind Then Exit For
                    Next
                    If Not bFind Then Exit Do
                    var += 5
                Loop
            End If
        Next
        ' lef is the number of label runs between the first rectangle and limitX.
        bmap.Dispose()
        Return lef
    End Function

    ''' <summary>
    ''' Maps the newly selected tab by Name to the view code passed to method_15: contacts 1,
    ''' calendar 7, task 9, note 11 and mail 13. These match the CurrentView values that
    ''' OnRibbonResized checks. Any other name calls nothing.
    ''' </summary>
    Private Sub HandleTabSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibMain.SelectedTabChanged
        If bool_6 Or Class5.LanguageCode = "" Then Exit Sub
        Dim tabselect As Divelements.SandRibbon.RibbonTab
        If RibMain.SelectedTab Is Nothing Then
            tabselect = ribbonTab_0
        Else
            tabselect = RibMain.SelectedTab
        End If
        ' Both SelectedTab and ribbonTab_0 can be Nothing, for example after
        ' HandleMinimizedRibbonClick clears ribbonTab_0 at the end of its loading loop.
        If tabselect Is Nothing Then Exit Sub
        ' This runs before method_15 for the new tab, so it sees CurrentView as it was on entry.
        If RibbonChunk_4.Visible Then
            Select Case Class5.CurrentView
                Case 11
                    ExitBindView()
                Case Else
                    RemoveMouseHover_BindWindow()
            End Select
        End If
        Select Case tabselect.Name
            Case "TabContacts"
                method_15(1)
            Case "TabCalendar"
                method_15(7)
            Case "TabTask"
                method_15(9)
            Case "TabNote"
                method_15(11)
            Case "TabMail"
                method_15(13)
        End Select
    End Sub

    Private Sub CommitNodeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvInfo.AfterLabelEdit
        ' Button_1 is enabled again before the blank check, so a cancelled or blank edit also
        ' undoes method_116.
        Button_1.Enabled = True
        Dim tmp As String = Trim(e.Label)
        ' A cancelled edit gives a Nothing Label, which Trim turns into an empty string, so
        ' nothing is saved.
        If Len(tmp) = 0 Then Exit Sub
        If tvInfo.SelectedNode.Name Like "T_*" Then
            ' Tags are kept wrapped in commas, as in ",work,home,", so searching for ",work," does
            ' not also match a tag such as "homework".
            Dim strTag As String = "," & tvInfo.SelectedNode.Name.Substring(2) & ","
            Dim dt As String = Class5.dbnote_0.Query("select ROWID,Tag from main where Tag like '%" & Replace(strTag, "'", "''") & "%'")
            ' The query result is one string with rows separated by NUL characters and the ROWID
            ' and Tag fields separated by ChrW(1).
            Dim dtArr() As String = Split(dt, vbNullChar)
            ' One UPDATE with a CASE on ROWID changes every row, limited to the list gathered
            ' through Class5.AppendDelimited.
            Dim sql As String = "update main set Tag = case ROWID "
            Dim rowid As String
            Dim TagArr() As String

            Dim ii As Integer
            Dim i As Short
            For ii = 0 To dtArr.Length - 1
                Dim sArr() As String = Split(dtArr(ii), ChrW(1))
                ' The new label may hold several comma-separated tags. With Tag ",work,home," and
                ' "work" renamed to "job,home", removing ",work," leaves ",home,". Then "job" is
                ' appended to give ",home,job,", and "home" is skipped because it is already
                ' present; CompareMethod.Text makes that check ignore case.
                TagArr = Split(tmp, ",")
                ' A row without a Tag field gets no CASE branch and is not added to the rowid
                ' list.
                If sArr.Length < 2 Then Continue For
                sArr(1) = Replace(sArr(1), strTag, ",")
                For i = 0 To TagArr.Length - 1
                    If InStr(sArr(1), "," & TagArr(i) & ",", CompareMethod.Text) <> 0 Then Continue For
                    sArr(1) = sArr(1) & TagArr(i) & ","
                Next
                sArr(1) = Replace(sArr(1), "'", "''")
                sql = sql & " when '" & sArr(0) & "' then '" & sArr(1) & "'"
                Class5.AppendDelimited(rowid, "'" & sArr(0) & "'", ",", False)
            Next
            sql = sql & " end where rowid in (" & rowid & ")"

            Class5.dbnote_0.Execute(sql, True)

            tvInfo.SelectedNode.Name = "T_,"

            ' Saves "T_" plus the first of the new tags as the Memo SelectedNodeKey setting before
            ' method_205 runs.
            Class5.smethod_87("Memo", "SelectedNodeKey", "T_" & TagArr(0))
            method_205(True)
        Else
            Dim idx As Integer
            ' Other nodes are items: ParseItemId fills idx from the node name, and the trimmed
            ' label becomes that row's Subject.
            Class5.ParseItemId(tvInfo.SelectedNode.Name, idx)
            Dim sql As String = "update main set Subject='" & Replace(tmp, "'", "''") & "' where rowid=" & idx
            Class5.dbnote_0.Execute(sql, True)
            UpdateTitle()
        End If
    End Sub

    Private Sub method_116(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvInfo.BeforeLabelEdit
        ' Button_1 stays disabled for the whole edit, until CommitNodeLabelEdit enables it again.
        Button_1.Enabled = False
    End Sub

    Private Sub ClearTagChecks()
        ' Unchecks every tag under the T_ root; it does nothing when there is no T_ root.
        If tvInfo.Nodes.ContainsKey("T_") Then
            For Each tni As TreeNode In tvInfo.Nodes("T_").Nodes
                tni.Checked = False
            Next
        End If
    End Sub

    Private Sub HandleTreeSelectionChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvInfo.BeforeSelect
        ' On the first selection there is no previous node, so nothing is saved.
        If Not tvInfo.SelectedNode Is Nothing Then
            ' SaveMemoColumns runs only when the selection leaves a C_, S_ or T_ group for a node
            ' outside it.
            If (tvInfo.SelectedNode.Name Like "C_*" And Not e.Node.Name Like "C_*") Or (tvInfo.SelectedNode.Name Like "S_*" And Not e.Node.Name Like "S_*") Or (tvInfo.SelectedNode.Name Like "T_*" And Not e.Node.Name Like "T_*") Then SaveMemoColumns()
        End If
    End Sub

    Private Sub HandleTreeDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvInfo.DragDrop
        Dim p As Point = New Point(e.X, e.Y)
        ' The drop point comes in screen coordinates and is converted so that DragMenu opens where
        ' the drop happened, but only when treeNode_0 holds a node.
        p = tvInfo.PointToClient(p)
        If treeNode_0 Is Nothing Then Exit Sub
        DragMenu.Show(tvInfo, p)
    End Sub

    Private Sub HandleTreeDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvInfo.DragEnter
        ' DragEnter sets Move only for ListViewItem data; during DragOver the effect is left to
        ' UpdateDropTarget.
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub method_121(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvInfo.DragLeave
        ClearDropTarget()
    End Sub

    Private Sub method_122(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvInfo.DragOver
        UpdateDropTarget(sender, e)
    End Sub

    Private Sub HandleTreeItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvInfo.ItemDrag
        treeNode_1 = CType(e.Item, TreeNode)
        ' Only folder nodes other than C_0 and C_1 start a drag, but treeNode_1 keeps the pressed
        ' node in every case.
        If (treeNode_1.Name Like "C_*" And treeNode_1.Name <> "C_1" And treeNode_1.Name <> "C_0") Then
            sender.DoDragDrop(New DataObject("System.Windows.Forms.TreeNode", treeNode_1), DragDropEffects.Move)
        End If

    End Sub

    Private Sub method_124(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvInfo.KeyDown
        ' Delete, Ctrl+X and Ctrl+V on the tree go to the folder menu handlers, which receive the
        ' KeyEventArgs as their EventArgs.
        If e.KeyCode = Keys.Delete Then mFolderDelete_Click(sender, e)
        If e.KeyCode = Keys.X And e.Control Then mFolderCut_Click(sender, e)
        If e.KeyCode = Keys.V And e.Control Then mFolderPaste_Click(sender, e)
    End Sub

    Private Sub method_125(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvInfo.MouseDown
        Dim tn As TreeNode = tvInfo.HitTest(e.Location).Node
        If tn Is Nothing Then
            GoTo m2
        End If
        ' Length > 2 leaves out the T_ root itself. A plain click checks only this tag. A
        ' Ctrl-click toggles it, but unchecking the last checked tag checks it again, so at least
        ' one tag stays checked.
        If tn.Name Like "T_*" And tn.Name.Length > 2 Then
            If (ModifierKeys And Keys.Control) = 0 Then
                ClearTagChecks()
                tn.Checked = True
            Else
                tn.Checked = Not tn.Checked
                If Not tn.Checked Then
                    For Each tn1 As TreeNode In tvInfo.Nodes("T_").Nodes
                        If tn1.Checked Then GoTo m2
                    Next
                    tn.Checked = True
                End If
            End If
        Else
            ' Clicking any non-tag node clears every tag check; clicking empty space changes
            ' nothing.
            ClearTagChecks()
        End If
m2:
    End Sub

    Private Sub HandleTreeRightClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvInfo.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim tn As TreeNode = tvInfo.HitTest(e.Location).Node
            If tn Is Nothing Then Exit Sub
            If tvInfo.SelectedNode IsNot Nothing AndAlso tvInfo.SelectedNode.Name = tn.Name Then
            Else
                ' A right-click first selects the node under the pointer unless it is already
                ' selected. The menu is shown only for folders and for individual tags.
                tvInfo.SelectedNode = tn
            End If
            If tn.Name Like "C_*" Or (tn.Name Like "T_*" And tn.Name.Length > 2) Then
                FolderMenu.Show(tvInfo, e.X, e.Y)
            End If
        End If
    End Sub

    Private Sub LoadItemsByQuery(ByVal query As String, Optional ByRef selectedIndex As Integer = 0, Optional ByVal resetColumns As Boolean = True)
        ' Leaves the bind view and clears the mail BindPanel Tag before the list is refilled.
        ' Columns are rebuilt when asked for or when there are none, and selectedIndex goes by
        ' reference to LoadItems.
        ExitBindView()
        If Class5.dbmail_0.BindPanel IsNot Nothing Then Class5.dbmail_0.BindPanel.Tag = ""
        If resetColumns Or lvInfo.Columns.Count = 0 Then Class5.noteModule.ResetColumns()
        Class5.noteModule.LoadItems(query, selectedIndex)
        If lvInfo.Items.Count = 0 Then
            ShowNoItem("nonote.htm")
        End If
    End Sub

    Private Sub SortInfoByColumn(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvInfo.ColumnClick
        method_208(lvInfo, e, lvInfo.SortColumn)
    End Sub

    Private Sub method_129(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvInfo.ItemDrag
        DoDragDrop_Calendar(sender)
    End Sub

    Private Sub method_130(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvInfo.KeyDown
        If Not lvInfo.FocusedItem Is Nothing Then
            If lvInfo.FocusedItem.Name Like "C_*" Then
                If e.KeyCode = Keys.Delete Then
                    mNoteDel_Click(sender, e)
                End If
                If e.KeyCode = Keys.X And e.Control Then mNoteCut_Click(sender, e)
            End If
        End If
        ' Ctrl+V pastes whenever the selected tree node is a folder, whatever item has focus; this
        ' line expects a selected tree node.
        If tvInfo.SelectedNode.Name Like "C_*" Then
            If e.KeyCode = Keys.V And e.Control Then mFolderPaste_Click(sender, e)
        End If
    End Sub

    Private Sub method_131(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvInfo.KeyUp
        If lvInfo.FocusedItem Is Nothing Then Exit Sub
        ShowSelectedInfo(lvInfo.FocusedItem, False)
    End Sub

    Private Sub method_132(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvInfo.MouseDown
        If e.Clicks = 2 And (e.Button = MouseButtons.Left) Then
            Dim listitem As ListViewItem = lvInfo.GetItemAt(e.X, e.Y)
            If listitem Is Nothing Then
                ' A double-click on empty space in a folder or search view starts a new item
                ' through Button_39_Activate.
                If (tvInfo.SelectedNode.Name Like "C_*") Or (tvInfo.SelectedNode.Name = "search") Then
                    Button_39_Activate(Nothing, Nothing)
                End If
                Exit Sub
            End If
            ' In the other views the list shows child nodes of the tree, so a double-click moves
            ' the tree selection to the node with the focused item's name, using the first match
            ' found anywhere in the tree.
            If Not (tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name = "search" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*") Then
                tvInfo.SelectedNode.Expand()
                If tvInfo.SelectedNode.Nodes.ContainsKey(lvInfo.FocusedItem.Name) Then
                    tvInfo.SelectedNode = tvInfo.Nodes.Find(lvInfo.FocusedItem.Name, True)(0)
                End If
                Exit Sub
            End If
            Dim folder As String
            If Not tvInfo.SelectedNode.Parent Is Nothing And tvInfo.SelectedNode.Name Like "C_*" Then
                ' Folder is the node path without the root: after StripCount, a root text of
                ' "Notes" and a path of "Notes\Work\Ideas" give "Work\Ideas". For the root or for
                ' non-folder views, folder stays Nothing.
                folder = StripCount(tvInfo.SelectedNode.FullPath).Substring(StripCount(tvInfo.Nodes.Item("C_0").Text).Length + 1)
            End If
            Dim strArr() As String = Split(listitem.Tag, "_")
            ' The part of the item's Tag before the first underscore is the id to open, and the
            ' search view also passes Class5.SearchKey.
            Class5.dbnote_0.Show(strArr(0), False, folder, IIf(tvInfo.SelectedNode.Name = "search", Class5.SearchKey, ""))
        End If
    End Sub

    Private Sub method_133(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvInfo.MouseMove
        ' Keeps the last pointer position over the list in float_3 for X and float_2 for Y.
        float_3 = e.X
        float_2 = e.Y
    End Sub

    Private Sub Button_39_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_39.Activate
        Dim date1 As DateTime
        If tvInfo.SelectedNode.Name Like "S_*" Then
            ' Under an S_ node a new item starts today; elsewhere date1 is DateTime's default
            ' value, DateTime.MinValue.
            date1 = DateTime.Now.Date
        Else
            date1 = Nothing
        End If
        method_135(date1)
    End Sub

    Private Sub method_135(ByVal startDate As DateTime)
        Dim ct As Integer = 1
        Dim folder As String
        If Not tvInfo.SelectedNode Is Nothing Then
            ' ct comes from the folder node's Tag, converted to Integer. It defaults to 1, and a
            ' value of 0 is raised to 1 below.
            If tvInfo.SelectedNode.Name Like "C_*" Then ct = tvInfo.SelectedNode.Tag
            If Not tvInfo.SelectedNode.Parent Is Nothing And tvInfo.SelectedNode.Name Like "C_*" Then
                folder = StripCount(tvInfo.SelectedNode.FullPath).Substring(StripCount(tvInfo.Nodes.Item("C_0").Text).Length + 1)
            Else
                ' For the root or a non-folder node the folder is the text of the C_1 child; with
                ' no selection it is resource string 30117.
                folder = StripCount(tvInfo.Nodes("C_0").Nodes("C_1").Text)
            End If
        Else
            folder = ResourceStrings.GetString(30117)
        End If
        If ct = 0 Then ct = 1
        Class5.dbnote_0.NewWindow(ct, startDate, folder, "", False)
    End Sub

End Class
End Namespace

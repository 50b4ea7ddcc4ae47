' Drives the main form's contact list and folder tree. It saves and restores the list's column
' layout, routes ribbon buttons and list mouse and key events to commands that open, create,
' delete and copy contacts, and keeps each folder node's trailing " (n)" count and the recycle bin
' icon up to date. Column layout leaves through GetListColumns as a tab-joined record and comes
' back through _PublicColumns as a comma list of twip widths. A right-click stores the clicked
' item's id in int_2, which mContactDel later uses in views 7 and 9. CountTreeCount parses comma
' lists of tab-separated entries with GetTreeCount and GetTreeCountIsRecylebin before adjusting
' counts.
Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Target node for new contacts in AddEditContact when bool_14 is set; otherwise the tree
    ''' selection is used.
    ''' </summary>
    Private treeNode_0 As TreeNode
    Private bool_1 As Boolean
    Private bool_2 As Boolean
    Private bool_3 As Boolean
    Private string_2 As String
    ''' <summary>
    ''' Id parsed from the last right-clicked list item's name; deletion in views 7 and 9 acts on
    ''' this id.
    ''' </summary>
    Private int_2 As Integer
    Private int_3 As Integer
    Private int_5 As Integer
    ''' <summary>
    ''' Chooses treeNode_0 over the tree selection in AddEditContact, and makes mContactDel reselect
    ''' a node after deleting a folder.
    ''' </summary>
    Private bool_14 As Boolean
    ''' <summary>
    ''' Must already hold an array of at least six slots: GetListColumns writes slots 2 to 5 and
    ''' joins the whole array.
    ''' </summary>
    Private object_0 As Object
    ''' <summary>
    ''' Contact pointer used by open and same-company commands when the item list is not focused or
    ''' the view is 7.
    ''' </summary>
    Private int_14 As Integer
    ''' <summary>
    ''' Last mouse Y over the list, with float_3 holding X; both are updated on every mouse move.
    ''' </summary>
    Private float_2 As Single
    Private float_3 As Single
    ''' <summary>
    ''' When True, CountTreeCount ignores shortcut ids 1 and 3.
    ''' </summary>
    Private bool_19 As Boolean
    Private d As Boolean
    Private t As Integer

    Friend WithEvents Button_0 As Divelements.SandRibbon.Button
    Friend WithEvents Button_2 As Divelements.SandRibbon.Button
    Friend WithEvents Button_3 As Divelements.SandRibbon.Button
    Friend WithEvents Button_4 As Divelements.SandRibbon.Button

    ''' <summary>
    ''' Returns Nothing when the list has no columns. Otherwise it returns object_0 joined by tabs,
    ''' with slot 2 holding comma-separated widths in twips, slot 3 the sort direction, slot 4 the
    ''' sort column and slot 5 the display order. At 96 DPI a 100 px column becomes 1500 twips.
    ''' </summary>
    Public Function GetListColumns() As String
        If lvListView.Columns.Count <= 0 Then
            Exit Function
        End If
        Dim i As Int16
        Dim sColumns As String
        For i = 0 To lvListView.Columns.Count - 1
            ' The "Recent" column is added only for the Recent node, so its width is never saved.
            If lvListView.Columns(i).Name = "Recent" Then
                Continue For
            End If
            ' The first width gets no leading comma, so "1500,750" rather than ",1500,750".
            If sColumns = "" Then
            Else
                sColumns = sColumns & ","
            End If

            ' CShort requires the width in twips to fit the Int16 range.
            sColumns = sColumns & CShort(VB6.PixelsToTwipsX(lvListView.Columns(i).Width))
        Next

        object_0(2) = sColumns
        object_0(3) = lvListView.SortDirection
        object_0(4) = lvListView.SortColumn
        ' Fills ColumnOrder, which the loop below reads by column index, so this call must come
        ' first.
        GetColumnOrder(lvListView)

        Dim sColumnI As String
        Dim ci As Int16
        With lvListView
            For ci = 0 To .Columns.Count - 1
                sColumnI = sColumnI & ColumnOrder(ci) & ","
            Next
        End With
        ' Drops the trailing comma, e.g. "2,0,1," becomes "2,0,1".
        sColumnI = Strings.Left(sColumnI, Len(sColumnI) - 1)
        object_0(5) = sColumnI

        GetListColumns = Join(object_0, vbTab)

    End Function

    ''' <summary>
    ''' Rebuilds every column. Width slot 0 belongs to the Name column, and slot k+1 belongs to the
    ''' field Class5.ColumnOrder(k). A missing, blank or zero width falls back to 1350 twips, which
    ''' is 90 px at 96 DPI.
    ''' </summary>
    Private Sub _PublicColumns(Optional ByVal ColumnSize As String = "")
        lvListView.Columns.Clear()
        Dim HeaderColumn As ColumnHeader
        If Class5.ColumnOrder IsNot Nothing Then
            Dim usertableCnt As Int16
            Dim aSize As Object = Split(ColumnSize, ",")
            ' Resizes the width array to exactly one slot per field plus Name. Surplus widths are
            ' dropped, and new slots are empty, so Val returns 0 and the default applies.
            ReDim Preserve aSize(UBound(Class5.ColumnOrder) + 1)
            For usertableCnt = 0 To UBound(aSize)
                If Val(aSize(usertableCnt)) = 0 Then
                    aSize(usertableCnt) = 1350
                End If
                aSize(usertableCnt) = VB6.TwipsToPixelsX(CShort(aSize(usertableCnt)))
            Next

            lvListView.Columns.Add("Name", ResourceStrings.GetString(21602) & "  ", CInt(aSize(0)))

            Dim cnt As Int16
            Dim Index As Int16
            Dim fieldID As Int16
            Dim Caption As String

            ' Starts at 1 so that after the increment, cnt - 1 points at the first field's width
            ' slot.
            cnt = 1

            If (UBound(Class5.ColumnOrder) < 0) = False Then
                For Index = 0 To UBound(Class5.ColumnOrder)
                    Caption = Class5.dbcontact_0.FieldDefineName(Class5.ColumnOrder(Index))

                    cnt = cnt + 1
                    HeaderColumn = lvListView.Columns.Add("", Caption, CInt(aSize(cnt - 1)))
                    fieldID = Class5.ColumnOrder(Index)
                    ' Fields 80, 51 and 81 are tagged "Date". Field 73 becomes a 28 px icon-only
                    ' column named "_73", which ValidateMousePointIsMemo later locates by parsing
                    ' that name.
                    Select Case fieldID
                        Case 80, 51, 81
                            HeaderColumn.Tag = "Date"
                        Case 73 ' Flag
                            HeaderColumn.Name = "_" & 73
                            HeaderColumn.Width = 28
                            HeaderColumn.Text = ""
                            HeaderColumn.ImageKey = "FLAG"
                    End Select
                Next

            End If
        Else
            lvListView.Columns.Add("Name", ResourceStrings.GetString(21602) & "  ", 100)
        End If

        ' The extra "Recent" date column exists only while the Recent node is selected.
        If tvTreeView.SelectedNode.Name <> "Recent" Then Exit Sub

        HeaderColumn = lvListView.Columns.Add("", ResourceStrings.GetString(50082), 100)
        HeaderColumn.Tag = "Date"
        HeaderColumn.Name = "Recent"
    End Sub

    ''' <summary>
    ''' Disposes the default login form before and after use, so each login shows a freshly loaded
    ''' instance. The result is the form's isLogin flag, and bRestart triggers
    ''' Class5.smethod_21(False).
    ''' </summary>
    Private Function DBLogin() As Boolean
        frmLogin.Dispose()

        With frmLogin
            ' The form loads when it shows (a form shown and hidden before ShowDialog is disabled by
            ' Mono's ShowDialog, which disables every open form).
            .FilterDb()
            .cboUser.Text = Class5.string_4
            .TopMost = True
            .ShowDialog()
            DBLogin = .isLogin

            If .bRestart Then
                Class5.smethod_21(False)
            End If
            frmLogin.Dispose()
        End With
    End Function

    Private Sub Button_0_Activate(sender As Object, e As EventArgs) Handles Button_0.Activate
        Class5.dbcontact_0.NewWindow(False, "", "", False)
    End Sub

    ''' <summary>
    ''' Views 11 and 13 create a note or mail folder instead. Otherwise, with Class5.bool_3 set, it
    ''' creates a folder record captioned by resource 30130, stores it through AddEditContact, then
    ''' finds or builds its "C_&lt;pointer&gt;" tree node and opens the label for renaming.
    ''' </summary>
    Private Sub Button_1_Activate(sender As Object, e As EventArgs) Handles Button_1.Activate

        Select Case Class5.CurrentView
            Case 11
                FolderCreate_Note(sender, e)
                Return
            Case 13
                FolderCreate_Mail(sender, e)
                Return
        End Select

        If Class5.bool_3 = False Then
            Exit Sub
        End If

        ' With full permission and a non-root node selected, the pending edit is saved instead of
        ' creating anything.
        If Class5.IsFullPermission AndAlso tvTreeView.SelectedNode.Parent IsNot Nothing Then
            SaveEditingItem()
            Exit Sub
        End If

        Class5.dbcontact_0.NewContact()
        Class5.dbcontact_0.SetField(39, ResourceStrings.GetString(30130))

        ' When the "Private" setting is nonzero, fields 84 and 85 are stamped with Class5.user_0.
        If Class5.smethod_86("Setting", "Private", 0) <> 0 Then
            Class5.dbcontact_0.SetField(85, Class5.user_0)
            Class5.dbcontact_0.SetField(84, Class5.user_0)
        End If

        AddEditContact(True)

        Dim aNode As TreeNode
        Dim pNode As TreeNode
        ' Find returns an array, and a nonzero length means the node already exists.
        If tvTreeView.Nodes.Find("C_" & Class5.dbcontact_0.GetPointer(), True).Length Then
            aNode = tvTreeView.Nodes.Find("C_" & Class5.dbcontact_0.GetPointer(), True)(0)
        Else
            aNode = New TreeNode(Class5.dbcontact_0.GetField(39))
            aNode.Tag = Class5.dbcontact_0.GetPointer()
            aNode.ImageKey = "Folder"
            aNode.SelectedImageKey = "Folder"
            aNode.Name = "C_" & Class5.dbcontact_0.GetPointer()
            ' Parent 1 hangs under the root node "C_0"; any other parent must already exist in the
            ' tree, or the (0) index fails.
            If Class5.dbcontact_0.Parent = 1 Then
                pNode = tvTreeView.Nodes("C_0")
            Else
                pNode = tvTreeView.Nodes.Find("C_" & Class5.dbcontact_0.Parent, True)(0)
            End If

            pNode.Nodes.Add(aNode)
        End If
        tvTreeView.SelectedNode = aNode
        tvTreeView.LabelEdit = True
        aNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Puts the current record into the group parsed from the target node's name. If ParseItemId
    ''' yields 0, group 1 is used. New records also get field 75 set to 9 before AddContact(False).
    ''' </summary>
    Private Sub AddEditContact(ByRef isNew As Boolean)
        Dim InsertGroupID As Integer
        Dim FocusedTreeNode As TreeNode

        If bool_14 Then
            FocusedTreeNode = treeNode_0
        Else
            FocusedTreeNode = GetTreeViewSelectNode(Nothing)
        End If

        ' SET CONTACT FIELD
        Class5.ParseItemId(FocusedTreeNode.Name, InsertGroupID)
        If InsertGroupID = 0 Then
            Class5.dbcontact_0.Group = 1
        Else
            Class5.dbcontact_0.Group = InsertGroupID
        End If
        If isNew Then
            Class5.dbcontact_0.SetField(75, 9)
        End If
        Class5.dbcontact_0.AddContact(False)
    End Sub

    ''' <summary>
    ''' Switches to details view, which is ignored in view 11. Without full permission, groups show
    ''' only while sorting on column 0.
    ''' </summary>
    Private Sub Button_46_Activate(sender As Object, e As EventArgs) Handles Button_46.Activate

        If Class5.CurrentView = 11 Then Exit Sub

        lvListView.ClearGroup()
        If Not Class5.IsFullPermission Then
            lvListView.ShowGroups = lvListView.SortColumn = 0
        End If
        lvListView.View = View.Details
        lvListView.ApplySort()
    End Sub

    ''' <summary>
    ''' Large-icon view always shows groups without full permission.
    ''' </summary>
    Private Sub Button_45_Activate(sender As Object, e As EventArgs) Handles Button_45.Activate
        lvListView.ClearGroup()
        If Not Class5.IsFullPermission Then
            lvListView.ShowGroups = True
        End If
        lvListView.View = View.LargeIcon
        lvListView.ApplySort()
    End Sub

    ''' <summary>
    ''' Without full permission, MenuItem_71 ends up checked when column 0 is clicked and the
    ''' "Contact/ListGroup" setting is true, and unchecked for any other column. The sort then runs
    ''' with the previous SortColumn passed in.
    ''' </summary>
    Private Sub lvListView_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvListView.ColumnClick
        If Not Class5.IsFullPermission Then
            If e.Column = 0 Then
                If Not MenuItem_71.Checked And Class5.smethod_86("Contact", "ListGroup", True) Then
                    MenuItem_71_Activate(MenuItem_71, Nothing)

                End If
            Else
                If MenuItem_71.Checked Then
                    MenuItem_71_Activate(MenuItem_71, Nothing)
                End If
            End If
        End If

        method_208(lvListView, e, lvListView.SortColumn)
    End Sub

    Private Sub lvListView_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles lvListView.ItemDrag
        DoDragDrop_Calendar(sender)
    End Sub

    Private Sub lvListView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lvListView.KeyDown

        ' Delete and Ctrl+X/C/V map to delete, cut, copy and paste. Each test is separate, so only
        ' the key that matches fires.
        If e.KeyCode = Keys.Delete Then
            mContactDel_Click(sender, e)
        End If

        If e.KeyCode = Keys.X And e.Control Then
            mContactCut_Click(sender, e)
        End If

        If e.KeyCode = Keys.C And e.Control Then
            mContactCopy_Click(sender, e)
        End If

        If e.KeyCode = Keys.V And e.Control Then
            mFolderPaste_Click(sender, e)
        End If

    End Sub

    Private Sub lvListView_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lvListView.KeyUp
        ' Any key release, such as arrow navigation, refreshes the preview for the focused item.
        If lvListView.FocusedItem IsNot Nothing Then
            ShowItemPreview(lvListView.FocusedItem)
        End If
    End Sub

    ''' <summary>
    ''' Buttons 2, 4 and 3 select window positions 2, 0 and 1.
    ''' </summary>
    Private Sub Button_2_Activate(sender As Object, e As EventArgs) Handles Button_2.Activate
        Call ChangeWinView(2)
    End Sub

    Private Sub Button_4_Activate(sender As Object, e As EventArgs) Handles Button_4.Activate
        Call ChangeWinView(0)
    End Sub

    Private Sub Button_3_Activate(sender As Object, e As EventArgs) Handles Button_3.Activate
        Call ChangeWinView(1)
    End Sub

    ''' <summary>
    ''' Leaves exactly one of Button_4, Button_3, Button_2 and Button_31 checked for positions 0 to
    ''' 3. A value outside 0 to 3 unchecks all four.
    ''' </summary>
    Private Sub ChangeWinView(ByVal winViewpostion As Int16)
        Class5.dbcontact_0.BindWindowsChangeView(winViewpostion)

        Button_4.Checked = winViewpostion = 0
        Button_3.Checked = winViewpostion = 1
        Button_2.Checked = winViewpostion = 2
        Button_31.Checked = winViewpostion = 3

    End Sub

    ''' <summary>
    ''' Any bound-record change offers the save and cancel chunk.
    ''' </summary>
    Private Sub EContact_BindRecordeChange() Handles DBContact_0.BindRecordeChange
        ShowSaveChangeControl()
    End Sub

    ''' <summary>
    ''' Shows RibbonChunk_4 only when Class5.bool_3 is set, the chunk is hidden and the view is not
    ''' 13. In view 11 it also needs a nonzero "Memo/CanEdit" setting.
    ''' </summary>
    Public Sub ShowSaveChangeControl()
        If Class5.bool_3 = False Then Exit Sub
        If Not RibbonChunk_4.Visible Then
        Else
            Exit Sub
        End If

        If Class5.CurrentView = 13 Then Exit Sub
        If Class5.CurrentView = 11 And Class5.smethod_86("Memo", "CanEdit", 1) = 0 Then
        Else
            RibbonChunk_4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' If SaveEditingItem returns True, nothing more happens. Otherwise the chunk hides only when
    ''' SaveBingChanges succeeds.
    ''' </summary>
    Private Sub mSaveChange_Click(sender As Object, e As EventArgs)
        If SaveEditingItem() Then Exit Sub
        If Class5.dbcontact_0.SaveBingChanges() Then
            RibbonChunk_4.Visible = False
        End If
    End Sub

    Private Sub mCancelChange_Click(sender As Object, e As EventArgs)
        ' Re-showing the preview for the focused item replaces the unsaved values on screen.
        ShowItemPreview(lvListView.FocusedItem)

        RibbonChunk_4.Visible = False
    End Sub

    ''' <summary>
    ''' Previews the item under the cursor. On a right-click in details view, folder items get
    ''' FolderMenu, a click inside the field 73 column gets ItemTag, and anything else gets
    ''' ContactItemMenu. The status count refreshes after every click.
    ''' </summary>
    Private Sub lvListView_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lvListView.MouseClick
        Dim lvItem As ListViewItem

        lvItem = lvListView.GetItemAt(e.X, e.Y)

        If lvItem IsNot Nothing Then
            ShowItemPreview(lvItem)

            If e.Button = MouseButtons.Right Then
                int_3 = 4
                Class5.ParseItemId(lvItem.Name, int_2)
                If lvListView.View <> View.LargeIcon Then
                    If lvItem.ImageKey = "FOLDER" Then
                        FolderMenu.Show(lvListView, e.X, e.Y)
                        Exit Sub
                    Else
                        If ValidateMousePointIsMemo(lvListView, 73, e) Then
                            ItemTag.Show(lvListView, e.X, e.Y)
                        Else
                            ContactItemMenu.Show(lvListView, e.X, e.Y)
                        End If
                    End If
                Else
                    ContactItemMenu.Show(lvListView, e.X, e.Y)
                End If
            End If
        End If

        SetStatusText(ResourceStrings.FormatString(30131, lvListView.Items.Count, lvListView.GetNativeMessageResult(), ""))

    End Sub

    Private Sub lvListView_MouseDown(sender As Object, e As MouseEventArgs) Handles lvListView.MouseDown
        Dim item01 As ListViewItem
        Dim contactPointer As Integer
        Dim nodeV As String
        ' On Error Resume Next makes any failure below end silently, e.g. a missing "C_0" node
        ' leaves nodeV empty or stops the open.
        If e.Clicks = 2 And e.Button = Windows.Forms.MouseButtons.Left Then
            On Error Resume Next
            item01 = lvListView.GetItemAt(e.X, e.Y)
            If item01 Is Nothing Then
                ' Double-clicking empty space opens a new window, but only while Button_0 is
                ' enabled.
                If Button_0.Enabled = True Then Call Button_0_Activate(sender, e)
                Exit Sub
            Else
                ' Items with a non-empty Tag are not opened.
                If Not item01.Tag = "" Then Exit Sub

                Class5.ParseItemId(item01.Name, contactPointer)
                If tvTreeView.SelectedNode.Parent IsNot Nothing Then
                    ' Cuts the root's stripped text and one separator off the front of the
                    ' selected node's stripped full path, leaving the path below the root.
                    nodeV = StripCount(tvTreeView.SelectedNode.FullPath).Substring(StripCount(tvTreeView.Nodes("C_0").Text).Length + 1)
                End If

                Class5.dbcontact_0.Show(contactPointer, False, nodeV, CStr(IIf(tvTreeView.SelectedNode.Name = "search", Class5.SearchKey, "")))

            End If
        End If

    End Sub

    Private Sub lvListView_MouseMove(sender As Object, e As MouseEventArgs) Handles lvListView.MouseMove
        float_3 = e.X
        float_2 = e.Y
    End Sub

    ''' <summary>
    ''' Finds the column whose name parses to fieldID and sums the widths of columns displayed to
    ''' its left. It adds the first item's Bounds.X as the left offset, then tests whether e.X falls
    ''' inside. For example, widths 100 and 80 before it, a 28 px target and an offset of 0 give
    ''' True for 180 to 208. The list needs at least one item.
    ''' </summary>
    Private Function ValidateMousePointIsMemo(ByVal listView As ListView, ByVal fieldID As Integer, ByVal e As MouseEventArgs) As Boolean
        ValidateMousePointIsMemo = False

        Dim columns_index As Integer
        Dim ColumnIndex As Integer
        Dim found As Boolean
        For columns_index = 0 To listView.Columns.Count - 1
            Class5.ParseItemId(listView.Columns.Item(columns_index).Name, ColumnIndex)
            If ColumnIndex = fieldID Then
                found = True
                Exit For
            End If
        Next

        If Not found Then Exit Function

        Dim displayIndex As Integer
        displayIndex = listView.Columns.Item(columns_index).DisplayIndex
        Dim currentPointX As Integer = 0
        For i As Integer = 0 To listView.Columns.Count - 1

            If listView.Columns.Item(i).DisplayIndex < displayIndex Then
                currentPointX += listView.Columns.Item(i).Width
            End If
        Next

        ' Left margin
        currentPointX += listView.Items.Item(0).Bounds.X

        If e.X >= currentPointX And e.X <= currentPointX + listView.Columns.Item(columns_index).Width Then
            ValidateMousePointIsMemo = True
        End If
    End Function

    ''' <summary>
    ''' The pointer comes from the tree node if the tree has focus, from int_14 if Class5.gclass0_0
    ''' lacks focus, or else from its focused item. A search key is passed only below view 7 on the
    ''' "search" node.
    ''' </summary>
    Private Sub mContactOpen_Click(sender As Object, e As EventArgs) Handles mContactOpen.Click
        Dim Pointer As Integer
        Dim searchCmd As String
        If tvTreeView.Focused Then
            Class5.ParseItemId(tvTreeView.SelectedNode.Name, Pointer)
        ElseIf Not Class5.gclass0_0.Focused Then
            Pointer = int_14
        Else
            Class5.ParseItemId(Class5.gclass0_0.FocusedItem.Name, Pointer)
        End If

        searchCmd = ""
        If Class5.CurrentView < 7 Then
            If tvTreeView.SelectedNode.Name = "search" Then searchCmd = Class5.SearchKey
        End If

        Class5.dbcontact_0.Show(Pointer, False, "", searchCmd)
    End Sub

    Private Sub mContactDel_Click(sender As Object, e As EventArgs) Handles mContactDel.Click
        Dim Pointer As String

        ' Ends any bound edit before deleting.
        ExitBindView()

        Dim pointerString As String

        ' In views 7 and 9, deletion acts on int_2 from the last right-click and clears the editor
        ' on success.
        If Class5.CurrentView = 7 Or Class5.CurrentView = 9 Then
            If Class5.contactModule.TryExecute(int_2, -1, "") Then
                ClearEditContact()
                Exit Sub
            End If
            Exit Sub
        End If

        Dim prefixText As String
        Dim selectText As String
        Dim nodeID As Integer
        ' From the list, the selected pointers go to TryExecute, and any linked pointer string is
        ' then removed separately.
        If tvTreeView.Focused = False Then
            GetListViewSelectNode(lvListView, Pointer, pointerString, selectText)
            If Pointer = "" Then
            Else
                Class5.contactModule.TryExecute(Pointer, -1, selectText)
            End If

            If pointerString <> "" Then Class5.contactModule.RemoveLinked(pointerString)

            Exit Sub
        End If

        With tvTreeView
            ' Only folder nodes named "C_*" can be deleted from the tree; the fixed nodes "C_0"
            ' and "C_1" are excluded.
            If .SelectedNode.Name Like "C_*" _
                    And (Not .SelectedNode.Name = "C_1") _
                    And (Not .SelectedNode.Name = "C_0") Then
            Else
                Exit Sub
            End If

            prefixText = " " & ResourceStrings.GetString(20403)
            Class5.ParseItemId(.SelectedNode.Name, nodeID)

            Class5.contactModule.TryExecute(nodeID, -1, StripCount(.SelectedNode.Text) & prefixText)
            If bool_14 = True Then
                .SelectedNode = GetTreeViewSelectNode(.SelectedNode)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Does nothing in views 7 and up. Id 0 refreshes field captions. Ids 2 and 4 remove the listed
    ''' ids from list and tree, and id 2 also marks the recycle bin full. Ids 1 and 3 filter the
    ''' argument by the selected folder, update the list items, and then id 1 adjusts counts while
    ''' id 3 refreshes.
    ''' </summary>
    Private Sub CountTreeCount(ByVal shortcutID As Int16, ByVal argument As String, ByVal husBeenCount As Int16)
        If Class5.CurrentView >= 7 Then Exit Sub

        Dim cnt() As String
        Dim newFiles As String
        Dim cid As Integer

        Select Case shortcutID
            Case 0
                Class5.dbcontact_0.GetFieldCaption()

            Case 2
                ModifyCountOfRecycleBin(argument)
                RecycleBoxCount()
                method_51()

            Case 1, 3
                If bool_19 Then Exit Sub
                If shortcutID = 1 And tvTreeView.SelectedNode.Name = "search" Then Exit Sub

                If IsNumeric(tvTreeView.SelectedNode.Tag) Then
                    cid = tvTreeView.SelectedNode.Tag
                End If
                ' A non-numeric or zero node Tag falls back to folder 1.
                If cid = 0 Then cid = 1
                newFiles = GetTreeCount(argument, cid)
                If newFiles <> "" Then
                    Class5.contactModule.UpdateItems(newFiles, cid)
                End If
                If shortcutID <> 3 Then
                    ' For a single entry "12<tab>5" with no third field of 9, nodes "C_5" and
                    ' "C_0" each gain one in their count.
                    If InStr(argument, vbTab) > 0 And GetTreeCountIsRecylebin(argument) = "" Then

                        If Not Class5.IsFullPermission Then
                            cnt = Split(argument, vbTab)
                            TreeNodeText(tvTreeView.Nodes.Find("C_" & cnt(1), True)(0), 1)
                            TreeNodeText(tvTreeView.Nodes("C_0"), 1)
                        End If
                    Else
                        method_51()
                    End If
                Else
                    Class5.contactModule.RefreshItems(newFiles)

                End If

            Case 4
                ModifyCountOfRecycleBin(argument)
                method_51()

        End Select

    End Sub

    ''' <summary>
    ''' Input without a tab is returned unchanged. Otherwise each comma entry must hold at least
    ''' "id&lt;tab&gt;folder". It keeps ids whose folder equals cid, or every id on the "search"
    ''' node, and skips any whose third field is 9. For
    ''' "12&lt;tab&gt;5,13&lt;tab&gt;5&lt;tab&gt;9,14&lt;tab&gt;6" with cid 5 it returns "12".
    ''' </summary>
    Private Function GetTreeCount(ByVal contactString As String, ByVal cid As Integer) As String
        If InStr(contactString, vbTab) = 0 Then
            GetTreeCount = contactString
            Exit Function
        End If
        Dim flag As Boolean
        Dim values() As String
        Dim aString() As String
        Dim cnt As Integer
        flag = (tvTreeView.SelectedNode.Name = "search")
        aString = Split(contactString, ",")
        For cnt = 0 To aString.Length - 1
            values = Split(aString(cnt), vbTab)
            If CDbl(values(1)) = cid Or flag Then
                If values.Length <= 2 Then
                    Class5.AppendDelimited(GetTreeCount, values(0), ",", False)
                ElseIf Val(values(2)) <> 9 Then
                    Class5.AppendDelimited(GetTreeCount, values(0), ",", False)
                End If
            End If
        Next cnt
    End Function

    ''' <summary>
    ''' Collects ids whose third tab field is 9, e.g. "12&lt;tab&gt;5,13&lt;tab&gt;5&lt;tab&gt;9"
    ''' gives "13". It returns "" when the input has no tab.
    ''' </summary>
    Private Function GetTreeCountIsRecylebin(ByVal contactString As String) As String
        If InStr(contactString, vbTab) = 0 Then
            Return ""
        End If
        Dim aString() As String
        Dim cnt As Integer
        aString = Split(contactString, ",")
        For cnt = 0 To aString.Length - 1
            Dim values() As String
            values = Split(aString(cnt), vbTab)
            If values.Length > 2 Then
                If Val(values(2)) = 9 Then
                    Class5.AppendDelimited(GetTreeCountIsRecylebin, values(0), ",", False)
                End If
            End If
        Next cnt

    End Function

    ''' <summary>
    ''' Reads the count from the last " (n)" in the text, adds the delta and clamps the result at 0.
    ''' A zero count drops the suffix: "Work (3)" with -1 gives "Work (2)", "Work (1)" with -1 gives
    ''' "Work", and "Work" with +1 gives "Work (1)".
    ''' </summary>
    Private Sub TreeNodeText(ByVal node01 As TreeNode, Optional ByVal numberOfComponent As Int16 = 1)
        Dim intLeftStrPosition As Int16
        Dim textName As String
        Dim nodeCount As Integer
        intLeftStrPosition = InStrRev(node01.Text, " (")
        If intLeftStrPosition = 0 Then
            nodeCount = 0
            textName = node01.Text
        Else
            Dim rightStrPosition As Int16
            rightStrPosition = InStr(intLeftStrPosition, node01.Text, ")")
            nodeCount = Val(Mid(node01.Text, intLeftStrPosition + 2, rightStrPosition - intLeftStrPosition - 2))
            textName = Strings.Left(node01.Text, intLeftStrPosition - 1)

        End If

        numberOfComponent = nodeCount + numberOfComponent
        If numberOfComponent < 0 Then numberOfComponent = 0

        If numberOfComponent <> 0 Then textName = textName & " (" & numberOfComponent & ")"
        ' Skips the assignment when the text is already correct.
        If node01.Text = textName Then Exit Sub
        node01.Text = textName
    End Sub

    ''' <summary>
    ''' Passes RecycleBin = 1 to Class5.smethod_2 under "WinPIM/Setting" and shows the full-bin
    ''' image.
    ''' </summary>
    Private Sub RecycleBoxCount()
        Class5.smethod_2("WinPIM", "Setting", "RecycleBin", 1)

        Button_27.Image = My.Resources.RecycleBinFull

    End Sub

    ''' <summary>
    ''' Each id is removed from the list if present there, otherwise from the tree. The updates are
    ''' batched between BeginUpdate and EndUpdate.
    ''' </summary>
    Private Sub ModifyCountOfRecycleBin(ByVal idList As String)
        Dim aStr() As String
        Dim rowCount As Integer
        aStr = Split(idList, ",")
        lvListView.BeginUpdate()
        For rowCount = 0 To UBound(aStr)
            If lvListView.Items.ContainsKey("C_" & aStr(rowCount)) Then
                lvListView.Items.RemoveByKey("C_" & aStr(rowCount))
            Else
                If tvTreeView.Nodes.Find("C_" & aStr(rowCount), True).Length Then
                    tvTreeView.Nodes.Find("C_" & aStr(rowCount), True)(0).Remove()

                End If
            End If
        Next
        BackSeachToComm()
        lvListView.EndUpdate()
        Class5.contactModule.ShowSelectedItems()
    End Sub

    Private Sub mTemplateNew_Click(sender As Object, e As EventArgs) Handles mTemplateNew.Click
        TemplateNew()
    End Sub

    ''' <summary>
    ''' Lists .dot files in Class5.DataFolder. A cancelled dialog leaves FileName empty, so nothing
    ''' opens.
    ''' </summary>
    Private Sub mTemplateEdit_Click(sender As Object, e As EventArgs) Handles mTemplateEdit.Click
        Dim DotOpenFileDialog As OpenFileDialog = New OpenFileDialog
        DotOpenFileDialog.Filter = "*.dot|*.dot"
        DotOpenFileDialog.InitialDirectory = Class5.DataFolder
        DotOpenFileDialog.ShowDialog()

        Dim fileName As String = DotOpenFileDialog.FileName
        DotOpenFileDialog.Dispose()

        If fileName = "" Then
        Else
            TemplateOpen(fileName)
        End If
    End Sub

    Private Sub mCreateSameCompany_Click(sender As Object, e As EventArgs) Handles mCreateSameCompany.Click
        Dim aPointer As Integer

        If Class5.CurrentView = 7 Then
            aPointer = int_14
        ElseIf Class5.gclass0_0.FocusedItem IsNot Nothing Then
            Class5.ParseItemId(Class5.gclass0_0.FocusedItem.Name, aPointer)

        End If

        ' A pointer of 0, meaning nothing is focused, converts to False and opens nothing.
        ' Otherwise it opens a new window with the final flag True, unlike Button_0.
        If aPointer Then
            Class5.dbcontact_0.SetPointer(aPointer)
            Class5.dbcontact_0.NewWindow(False, "", "", True)
        End If
    End Sub

    Private Sub mCreateAppointment_Click(sender As Object, e As EventArgs) Handles mCreateAppointment.Click
        CreateDbinfo(1)

    End Sub

End Class
End Namespace

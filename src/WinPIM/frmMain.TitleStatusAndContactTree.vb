' Keeps the main window in step with the data: the tag nodes, the contact folder tree, the title
' bar, the status label and the mail buttons. ResetViews clears the view flags and asks
' GetStartupViewMode which view to open, using either a .wpx file named on the command line or the
' DefaultView setting. InitContactTree builds the contact tree only while the form's bool_0 is
' False, and ResetViews clears it again. The tree's drag handlers share two nodes: ItemDrag stores
' the dragged node in treeNode_1, UpdateDropTarget stores the highlighted target in treeNode_0,
' and DragDrop reads treeNode_0. Other routines hand the command line to another running instance
' through window messages.
Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Brings the children of the "T_" root into line with tagCounts, which maps each tag (a node
    ''' name without its "T_" prefix) to "name,count". Matched entries are removed from the caller's
    ''' table, so whatever is left after the loop is new and gets a node.
    ''' </summary>
    Private Sub UpdateTagNodes(ByVal tagCounts As Hashtable, ByVal total As Integer)
        If CBool(Class5.smethod_86("Memo", "ShowTag", 1)) = False Then Exit Sub
        Dim tagNode, nextNode As TreeNode
        Dim rootNode As TreeNode
        rootNode = tvInfo.Nodes("T_")

        ' total And Not Class5.bool_0 is True only when total is nonzero and Class5.bool_0 is
        ' False, because Not True gives 0 and Not False gives -1.
        If total And Not Class5.bool_0 Then
            rootNode.Text = ResourceStrings.GetString(33028) & " (" & total & ")"
        Else
            rootNode.Text = ResourceStrings.GetString(33028)
        End If

        tagNode = rootNode.FirstNode
        Dim entry As String
        Dim commaPos As Int16
        Do While tagNode IsNot Nothing
            ' The next sibling is read before Remove, because a removed node no longer links to
            ' its siblings.
            nextNode = tagNode.NextNode
            If Not tagCounts.ContainsKey(tagNode.Name.Substring(2)) Then
                tagNode.Remove()
            Else
                entry = CStr(tagCounts.Item(tagNode.Name.Substring(2)))
                ' InStr is 1-based. For "Work,3", commaPos is 5, Substring(0, 4) gives "Work" and
                ' Substring(5) gives "3", so the label is "Work (3)".
                commaPos = InStr(entry, ",")
                If Not Class5.bool_0 Then
                    tagNode.Text = entry.Substring(0, commaPos - 1) & " (" & CInt(entry.Substring(commaPos)) & ")"
                Else
                    tagNode.Text = entry.Substring(0, commaPos - 1)
                End If
                tagCounts.Remove(tagNode.Name.Substring(2))
            End If
            tagNode = nextNode
        Loop

        ' Only tags that had no existing node are still in the table here.
        For Each entry In tagCounts.Values
            commaPos = InStr(entry, ",")
            If Not Class5.bool_0 Then
                rootNode.Nodes.Add("T_" & entry.Substring(0, commaPos - 1), _
                                    entry.Substring(0, commaPos - 1) & " (" & CInt(entry.Substring(commaPos)) & ")")
            Else
                rootNode.Nodes.Add("T_" & entry.Substring(0, commaPos - 1), _
                                    entry.Substring(0, commaPos - 1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the fixed nodes: the "C_0" root with an empty "C_1" child, and a "Recent" root. It
    ''' then restores the last selected node and the list settings.
    ''' </summary>
    Private Sub InitContactTree()
        ' ResetViews clears bool_0 so the tree is rebuilt.
        If bool_0 Then Exit Sub
        tvTreeView.Dock = DockStyle.Fill
        tvTreeView.TreeViewNodeSorter = New WinPIM15.TreeViewSorter
        tvTreeView.Nodes.Clear()
        Dim node As TreeNode = tvTreeView.Nodes.Add("C_0", ResourceStrings.GetString(30214), "CONTACT", "CONTACT")
        node.Tag = 0
        node.Expand()
        node = tvTreeView.Nodes.Add("Recent", ResourceStrings.GetString(50073), "AContactsRecent", "AContactsRecent")
        node.Tag = "Recent"
        node = tvTreeView.Nodes.Item("C_0").Nodes.Add("C_1", "", "CONTACT", "CONTACT")
        node.Tag = CStr(1)

        method_51()
        Dim selectedKey As String = Class5.smethod_86("Contact", "SelectedNodeKey", "")
        ' Find searches all levels, so a saved key that names a nested folder is still found. A
        ' key that no longer exists falls back to the root.
        If selectedKey = "" OrElse tvTreeView.Nodes.Find(selectedKey, True).Length = 0 Then
            tvTreeView.SelectedNode = tvTreeView.Nodes("C_0")
        Else
            tvTreeView.SelectedNode = tvTreeView.Nodes.Find(selectedKey, True)(0)
        End If

        If CBool(Class5.smethod_86("ListView", "ToolTips", True)) = True Then
            ' A non-empty tooltip text turns the list's tooltips on. An empty string turns them
            ' off.
            cTT.SetToolTip(lvListView, " ")
        Else
            cTT.SetToolTip(lvListView, "")
        End If


        If Class5.bool_0 Then
            ' When Class5.bool_0 is set, grouping is stored as off before it is read back, so the
            ' list never opens grouped.
            Class5.smethod_87("Contact", "ListGroup", 0)
        End If
        MenuItem_71.Checked = Class5.smethod_86("Contact", "ListGroup", 1)
        lvListView.ShowGroups = MenuItem_71.Checked
        ' The index beside the list: # and A to Z, filled once.
        If lvNav.Items.Count = 0 Then
            lvNav.Items.Add("#")
            For letter As Integer = Asc("A") To Asc("Z")
                lvNav.Items.Add(Chr(letter))
            Next
        End If
        MenuItem_72.Checked = Class5.smethod_86("Contact", "ListGroupHideIndex", 0)

        bool_0 = True
    End Sub

    Private Sub RefreshFieldCaptions()
        Class5.dbcontact_0.GetFieldCaption()
        RefreshContactList()
    End Sub

    Private Sub ClearListView()
        lvListView.BeginUpdate()
        lvListView.Items.Clear()
        lvListView.EndUpdate()
    End Sub

    Public Sub UpdateTitle()
        Dim title As String
        If Class5.bool_0 Then
            title = ResourceStrings.GetString(22413) & " - "
        ElseIf Class5.IsPortableMode Then
            title = ResourceStrings.GetString(20106) & " - "
        End If
        ' When neither branch above runs, title is still Nothing, which concatenates as an empty
        ' string. The text from resource 21119 is shown in parentheses only while Class5.bool_3 is
        ' False.
        title = title & Class5.string_4 & IIf(Class5.bool_3, "", "(" & ResourceStrings.GetString(21119) & ")")
        ' Only views 7 and 9 add a suffix. Any other view shows just the base title.
        Select Case Class5.CurrentView
            Case 7
                title = title & " - " & ResourceStrings.GetString(30111)
            Case 9
                title = title & " - " & ResourceStrings.GetString(30113)
        End Select
        Me.Text = title

    End Sub

    ''' <summary>
    ''' Reads Name75 and falls back to Name71. A name that has no character with a negative Asc
    ''' value is then prefixed, but only when the first character of resource 2000 has a negative
    ''' Asc value.
    ''' </summary>
    Private Sub LoadRegisteredName()
        Const newNameKey As String = "Name75"
        Const oldNameKey As String = "Name71"
        Const registerSection As String = "Register6"
        Class5.NameU = Class5.smethod_1("WinPIM", registerSection, newNameKey, "")
        If Class5.NameU = "" Then
            Class5.NameU = Class5.smethod_1("WinPIM", registerSection, oldNameKey, "")
        End If
        If Class5.NameU = "" Then Exit Sub

        Dim position As Short
        ' If the loop finishes without Exit For, position ends at Len + 1. The test below
        ' therefore leaves early only when some character had a negative Asc value.
        For position = 1 To Len(Class5.NameU)
            If Asc(Mid(Class5.NameU, position, 1)) < 0 Then
                Exit For
            End If
        Next
        If position <= Len(Class5.NameU) Then Exit Sub

        Dim languageMark As String = ResourceStrings.GetString(2000)
        If Asc(Strings.Left(languageMark, 1)) < 0 Then
            If Len(languageMark) > 2 Then
                ' The prefix is the third character of the resource text, or "@" when that text
                ' has two characters or fewer.
                Class5.NameU = Mid(languageMark, 3, 1) & Class5.NameU
            Else
                Class5.NameU = "@" & Class5.NameU
            End If
        End If

    End Sub

    Public Sub ResetViews()
        bool_1 = False
        bool_0 = False
        bool_2 = False
        bool_3 = False
        bool_4 = False
        Class5.CurrentView = -1

        ' The start module: GetStartupViewMode also sets StartupView and may write the Calendar
        ' settings. Contacts open in the list view mode last used.
        Dim viewMode As Int16 = GetStartupViewMode()
        ' A result of 6 or less, including 0 when GetStartupViewMode matches no case, is replaced
        ' by the stored ListView ViewMode.
        If viewMode <= 6 Then
            viewMode = Class5.smethod_86("ListView", "ViewMode", "1")
        End If
        method_15(viewMode)

    End Sub

    Private Function GetStartupViewMode() As Int16
        ' Matches a command line that ends in .wpx followed by a closing quote. Mid then drops the
        ' first and last characters, which are the surrounding quotes.
        If Command() Like "*.wpx""" Then
            Dim fileName As String = LCase(GetFileName(Mid$(Command(), 2, Len(Command()) - 2)))
            Select Case fileName
                Case "contacts.wpx"
                    StartupView = 0
                Case "calendar.wpx"
                    StartupView = 2
                Case "tasks.wpx"
                    StartupView = 3
                Case "note2_index.wpx", "note2_body.wpx"
                    StartupView = 4
                Case "mail_index.wpx", "mail_body.wpx"
                    ' A .wpx name not listed here leaves StartupView at its previous value.
                    StartupView = 5
            End Select
        Else
            StartupView = Class5.smethod_86("Setting", "DefaultView", 0)
        End If

        Select Case StartupView
            Case 0
                Return Class5.smethod_86("ListView", "ViewMode", 1)
            Case 1
                ' Startup view 1 turns on the calendar's today view and turns off the day and week
                ' views, then opens view 7, the same as view 2.
                Class5.smethod_87("Calendar", "TodayView", True)
                Class5.smethod_87("Calendar", "DayView", False)
                Class5.smethod_87("Calendar", "WeekView", False)
                Return 7
            Case 2
                Return 7
            Case 3
                Return 9
            Case 4
                Return 11
            Case 5
                ' Any other StartupView matches no case, and the function returns its default of
                ' 0.
                Return 13
        End Select

    End Function

    Public Sub SaveListViewSettings()
        ' With no columns there are no widths or order to save.
        If lvListView.Columns.Count = 0 Then Exit Sub

        Class5.smethod_87("ListView", "ViewMode", lvListView.View)
        Class5.smethod_87("ListView", "ListView", object_0(1))
        Class5.smethod_87("ListView", "SortOrder", lvListView.SortDirection)

        Dim index As Short
        For index = 0 To lvListView.Columns.Count - 1
            ' The "Recent" column is skipped, so its HeaderN number is left unused and the other
            ' columns keep their index + 1.
            If lvListView.Columns(index).Name = "Recent" Then Continue For
            Class5.smethod_87("ListView", "Header" & CStr(index + 1), Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsX(lvListView.Columns(index).Width))
        Next

        ' ColumnOrder is read only after GetColumnOrder has been called on the list.
        GetColumnOrder(lvListView)


        Dim columnList As String
        With lvListView
            For index = 0 To .Columns.Count - 1
                If lvListView.Columns(index).Name = "Recent" Then Continue For
                columnList = columnList & ColumnOrder(index) & ","
            Next
        End With

        ' Drops the trailing comma. For example, "0,2,1," becomes "0,2,1".
        columnList = Strings.Left(columnList, Len(columnList) - 1)
        Class5.smethod_87("ListView", "ColOrder", columnList)
        Class5.smethod_87("ListView", "SortIndex", lvListView.SortColumn)

    End Sub

    Public Sub UpdateMailButtons(ByVal count As Integer, Optional ByVal forceRefresh As Boolean = False)
        If Button_47.Checked Then
            ShowMailInBindWindow(count, True)
        End If
        ' An Integer And a Boolean gives count when bool_3 is True (-1) and 0 when it is False.
        ' The button is therefore enabled only for a nonzero count.
        Button_42.Enabled = count And Class5.bool_3
        Dim isReceived As Boolean
        ' Folder names containing "outbox" or "drafts" count as not received, which disables the
        ' buttons below. InStr is case-sensitive here.
        isReceived = (InStr(tvMail.SelectedNode.Name, "outbox") = 0) And (InStr(tvMail.SelectedNode.Name, "drafts") = 0)
        Button_7.Enabled = isReceived And (count > 0) And Class5.bool_3
        Button_8.Enabled = isReceived And (count > 0) And Class5.bool_3
        Button_9.Enabled = isReceived And (count > 0) And Class5.bool_3
        MenuItem_0.Enabled = isReceived And (count > 0) And Class5.bool_3
        Button_10.Enabled = True

    End Sub

    Public Sub SetStatusText(ByVal text As String)
        ' Ampersands are doubled so the label shows them as text and does not treat them as
        ' mnemonic markers.
        text = Replace(text, "&", "&&")
        ' The Using block disposes the Graphics object on every exit path, including the early
        ' Exit Sub calls.
        Using canvas As Graphics = Me.CreateGraphics
        Dim textFont As Font = Me.Font
        Dim available As Integer = Label_1.ParentItem.Bounds.Width - Label_1.Bounds.Left
        If available <= 0 Then Exit Sub

        If canvas.MeasureString(text, textFont).Width <= available Then
            Label_1.Text = text
            Exit Sub
        End If

        ' Halves the text while even the half is too wide, stopping once fewer than 3 characters
        ' are left. Length / 2 is a Double that is rounded for Left, so 25 characters become 12
        ' (12.5 rounds to even).
        Do While canvas.MeasureString(Strings.Left(text, text.Length / 2), textFont).Width > available
            text = Strings.Left(text, text.Length / 2)
            If text.Length < 3 Then Exit Do
        Loop

        ' Then trims one character at a time until the text is narrower than the space, or only
        ' one character is left.
        Do
            If text.Length > 1 Then
                text = Mid(text, 1, text.Length - 1)
            End If
        Loop Until canvas.MeasureString(text, textFont).Width < available OrElse text.Length <= 1

        Label_1.Text = text
        End Using

    End Sub

    ''' <summary>
    ''' Adds the hex value of each character, halves the sum, adds 7 and keeps two hex digits. For
    ''' "FF": 15 + 15 = 30, then 30 / 2 + 7 = 22, which gives "16".
    ''' </summary>
    Private Function GetChecksum(ByVal text As String) As String
        Dim total, position As Integer
        For position = 1 To Len(text)
            total = total + Val("&H" & Mid(text, position, 1))
        Next

        Const checksumOffset As Double = 7
        Dim checksum As String = Hex(total / 2 + checksumOffset)

        ' Longer results keep their last two digits, and a single digit gets a leading zero.
        If Len(checksum) > 2 Then
            checksum = Strings.Right(checksum, 2)
        End If
        If Len(checksum) < 2 Then
            checksum = "0" & checksum
        End If
        Return checksum
    End Function

    ''' <summary>
    ''' Copies a file from string_29 into the data folder only when the data folder lacks it and the
    ''' source exists. An existing file is never overwritten.
    ''' </summary>
    Private Sub CopyDefaultFile(ByVal fileName As String)
        If Class5.FileExists((Class5.DataFolder & fileName)) = True Then Exit Sub
        If Class5.FileExists((Class5.string_29 & fileName)) = False Then Exit Sub
        My.Computer.FileSystem.CopyFile(Class5.string_29 & fileName, Class5.DataFolder & fileName)
    End Sub

    Private Function ForwardToRunningInstance() As Boolean
        Dim instanceWnd As Integer
        instanceWnd = FindInstanceWindow(0)
        If instanceWnd <= 0 Then Exit Function
        ' The reply to message 14 sizes a buffer filled with nulls. Message 13 then fills it, with
        ' length + 1 leaving room for the terminator.
        Dim length As Integer = SendMessageInt(instanceWnd, 14, 0, 0)
        Dim instanceInfo As String = New String(vbNullChar, length)
        If SendMessageA(instanceWnd, 13, length + 1, instanceInfo) = 0 Then Exit Function
        instanceInfo = TrimNulls(instanceInfo)
        Dim parts As Object = Split(LCase(instanceInfo), vbTab)
        Dim message As String
        ' The command line is forwarded only if the other instance's first two tab-separated
        ' fields equal this install's MailFolder and MailUser, ignoring case.
        If LCase(Class5.smethod_1("WinPIM", "Setting", "MailFolder", "")) = parts(0) And LCase(Class5.smethod_1("WinPIM", "Setting", "MailUser", "")) = parts(1) Then
            If LCase(Command()) Like "mailto:*" Then
                message = "new" & vbTab & "6" & vbTab & Command()
            Else
                ' Math.Max keeps the count passed to Mid from going negative when the command line
                ' is shorter than two characters.
                message = "file" & vbTab & LCase(Mid$(Command(), 2, Math.Max(Len(Command()) - 2, 0)))
            End If
            If SendMessageA(instanceWnd, 12, 0, message.ToString) <> 0 Then
                ' True only when the last SendMessageA returns nonzero. Every other path returns
                ' the default False.
                ForwardToRunningInstance = True
            End If
        End If
    End Function

    Public Function SendToInstance(ByRef message As String, ByVal instance As Integer) As Boolean
        Dim instanceWnd As Integer
        instanceWnd = FindInstanceWindow(instance)
        If instanceWnd <= 0 Then Exit Function
        If SendMessageA(instanceWnd, 12, 0, message.ToString) <> 0 Then
            SendToInstance = True
        End If
    End Function

    Private Sub PanelClient_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles PanelClient.SplitterMoved
        ' An unset Tag also passes this test, because Nothing equals "" in a Visual Basic string
        ' comparison.
        If PanelClient.Tag = "" Then
            ResizeMainControl()
            If Class5.CurrentView = 7 Then
                RedrawCalendar()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the node for a folder key, creating its parent chain first by recursion. Each
    ''' created node is cached in folderNodes, so siblings share one parent node. folderData values
    ''' are split on Chr(1) into id, caption and parent id.
    ''' </summary>
    Private Function GetFolderNode(ByVal tree As TreeView, _
                        ByVal key As String, _
                        ByVal folderData As Microsoft.VisualBasic.Collection, _
                        ByVal folderNodes As Microsoft.VisualBasic.Collection) As TreeNode
        If folderNodes.Contains(key) = True Then
            Return folderNodes.Item(key)
        End If

        Dim folderNode As TreeNode
        If folderData.Contains(key) Then
            Dim fields() As String = Split(folderData.Item(key), Chr(1))

            ' A parent id of 1 is attached under "C_0". For example, "5", "Work", "1" is placed
            ' under the C_0 key.
            If fields(2) = 1 Then
                fields(2) = 0
            End If

            Dim parentNode As TreeNode = GetFolderNode(tree, "C_" & fields(2), folderData, folderNodes)
            If parentNode IsNot Nothing Then
                folderNode = parentNode.Nodes.Add(key, fields(1), "FOLDER", "FOLDER")
                folderNode.Tag = fields(0)
                folderNodes.Add(folderNode, key)
                Return folderNode
            End If
        End If
        ' When the key is neither cached nor in folderData, or its parent cannot be resolved,
        ' folderNode is still Nothing and no node is added.
        Return folderNode
    End Function

    Private Sub ShowItemPreview(ByRef item As ListViewItem)
        If item Is Nothing Then Exit Sub

        Dim itemId As Integer
        Class5.ParseItemId(item.Name, itemId)
        If Button_47.Checked And item.ImageKey <> "FOLDER" Then
            ShowBindWindow(itemId, Button_31)
        End If

    End Sub

    Private Function IsSubItem(ByVal item As ListViewItem) As Boolean
        ' True when the name has more than one underscore. "C_5" gives 2 and 2, so False; "C_5_12"
        ' gives 2 and 4, so True. A name with no underscore gives 0 and 0, so False.
        Return Not (InStr(item.Name, "_") = InStrRev(item.Name, "_"))
    End Function


    Private Sub tvTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvTreeView.AfterLabelEdit
        ' Re-enabled before the empty-label check, so a cancelled edit also restores the button
        ' that BeforeLabelEdit disabled.
        Button_42.Enabled = True
        Dim newLabel As String = e.Label
        ' A cancelled or unchanged edit leaves Label as Nothing, whose length is 0, so nothing is
        ' written.
        If Len(newLabel) = 0 Then
            Exit Sub
        End If
        Dim folderId As Integer
        Class5.ParseItemId(e.Node.Name, folderId)
        ' Single quotes are doubled so a label containing an apostrophe stays inside the SQL
        ' string literal.
        Class5.dbcontact_0.Execute("update main set FullName='" & Replace(newLabel, "'", "''") & "' where ROWID=" & folderId, True)
        UpdateTitle()
    End Sub

    Private Sub tvTreeView_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvTreeView.BeforeLabelEdit
        Button_42.Enabled = False
    End Sub

    Private Sub tvTreeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTreeView.BeforeSelect
        If e.Node.Name = "search" Then Exit Sub
        ' SelectedNode is still the folder being left at this point, so its column layout is saved
        ' before the new folder loads.
        SaveFolderColumns()
    End Sub
    Private Sub tvTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvTreeView.DragDrop
        Dim dropPoint As New Point(e.X, e.Y)
        dropPoint = tvTreeView.PointToClient(dropPoint)
        If treeNode_0 IsNot Nothing Then
            ' treeNode_0 is the last target that UpdateDropTarget accepted.
            DragMenu.Show(tvTreeView, dropPoint)
        End If
    End Sub
    Private Sub tvTreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvTreeView.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub tvTreeView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvTreeView.DragLeave
        ClearDropTarget()
    End Sub
    Private Sub tvTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvTreeView.DragOver
        UpdateDropTarget(sender, e)
    End Sub
    Private Sub UpdateDropTarget(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim targetPoint As New Point(e.X, e.Y)
        ' Screen coordinates are converted through Class5.treeView_0, while GetNodeAt runs on the
        ' sender.
        targetPoint = Class5.treeView_0.PointToClient(targetPoint)
        Dim targetNode As TreeNode = CType(sender, TreeView).GetNodeAt(targetPoint)
        Dim canDrop As Boolean

        If targetNode IsNot Nothing Then
            If targetNode.Name Like "C_*" Then
                ' While gclass0_0 has focus, any folder except the selected one and "C_0" accepts
                ' the drop.
                If Class5.gclass0_0.Focused Then
                    If targetNode.Name <> Class5.treeView_0.SelectedNode.Name Then
                        canDrop = True
                    End If
                    If targetNode.Name = "C_0" Then
                        canDrop = False
                    End If
                Else
                    ' For a dragged tree node, its own subtree, its current parent, itself and
                    ' "C_1" are refused. A descendant is found because its FullPath begins with
                    ' the dragged node's path plus the separator.
                    If targetNode.FullPath Like treeNode_1.FullPath & Class5.treeView_0.PathSeparator & "*" Or (treeNode_1.Parent IsNot Nothing AndAlso targetNode.Name = treeNode_1.Parent.Name) Or treeNode_1.Name = targetNode.Name Then
                        canDrop = False
                    Else
                        canDrop = targetNode.Name <> "C_1"
                    End If
                End If
            ElseIf targetNode.Name Like "T_*" And targetNode.Name.Length > 2 Then
                canDrop = True
            End If
        End If

        If canDrop Then
            e.Effect = DragDropEffects.Move

            ' When the target changes, the old highlight is removed before the new node is
            ' colored.
            If treeNode_0 IsNot Nothing AndAlso targetNode.Name <> treeNode_0.Name Then
                ClearDropTarget()
            End If

            If targetNode.BackColor.ToString <> RibbonManager_0.Renderer.ColorTable.HighlightColor.ToString Then
                targetNode.BackColor = RibbonManager_0.Renderer.ColorTable.HighlightColor
            End If
            treeNode_0 = targetNode

        Else
            e.Effect = DragDropEffects.None
            ClearDropTarget()
        End If
    End Sub
    Private Sub ClearDropTarget()
        ' Only the highlight is removed. treeNode_0 keeps its value, and DragDrop tests it.
        If treeNode_0 Is Nothing Then Exit Sub
        If treeNode_0.BackColor.ToArgb = Color.White.ToArgb Then Exit Sub
        treeNode_0.BackColor = Color.White

    End Sub
    Private Sub tvTreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvTreeView.ItemDrag
        treeNode_1 = CType(e.Item, TreeNode)
        ' treeNode_1 keeps the dragged node so that UpdateDropTarget can refuse drops onto itself
        ' or its subtree.
        sender.DoDragDrop(New DataObject("System.Windows.Forms.TreeNode", treeNode_1), DragDropEffects.Move)
    End Sub

    Private Sub tvTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvTreeView.KeyDown

        If e.KeyCode = Keys.Delete Then
            Me.mContactDel_Click(sender, e)
        End If

        ' The three key tests are independent, so each matching key runs its own handler.
        If e.KeyCode = Keys.X And e.Control = True Then
            Me.mFolderCut_Click(sender, e)
        End If

        If e.KeyCode = Keys.V And e.Control = True Then
            Me.mFolderPaste_Click(sender, e)
        End If
    End Sub

    Private Sub tvTreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTreeView.MouseUp

        If e.Button <> MouseButtons.Right Then Exit Sub

        Dim clickedNode As TreeNode = tvTreeView.HitTest(e.Location).Node
        If clickedNode Is Nothing Then Exit Sub
        ' The node under the pointer is selected first, so the menu acts on the clicked node and
        ' not the old selection.
        If tvTreeView.SelectedNode.Name <> clickedNode.Name Then
            tvTreeView.SelectedNode = clickedNode
        End If

        If Not clickedNode.Name Like "C_*" Then
            Dim popupLocation As New System.Drawing.Point(e.X, e.Y)
            ContextPopup_0.ShowStandalone(tvTreeView, popupLocation, False)
        Else
            FolderMenu.Show(tvTreeView, e.X, e.Y)
        End If

    End Sub
    Public Sub SaveFolderColumns()
        Dim selectedKey As String
        If (tvTreeView.SelectedNode IsNot Nothing) Then
            selectedKey = tvTreeView.SelectedNode.Name
        End If
        ' InStr returns the position of "C_" or 0, and And with a Boolean makes any nonzero
        ' position True. A selection that is Nothing gives 0 and skips the save.
        If (lvListView.Columns.Count > 0 And InStr(selectedKey, "C_")) Then
            Dim folderId As Integer
            Class5.ParseItemId(selectedKey, folderId)
            ' The root "C_0" stores its layout in row 1.
            If folderId = 0 Then folderId = 1
            Dim savedLayout As String = CType(lvListView.Tag, String)
            Dim currentLayout As String = GetListColumns()
            ' The last loaded layout is kept in the list's Tag, so an unchanged layout causes no
            ' database write.
            If savedLayout = currentLayout Then Exit Sub

            ' The layout is written to the Photo column of the folder's row, with single quotes
            ' doubled.
            Class5.dbcontact_0.Execute("update main set Photo='" & Replace(currentLayout, "'", "''") & "' where rowid=" & folderId, True)

        End If
    End Sub

End Class
End Namespace

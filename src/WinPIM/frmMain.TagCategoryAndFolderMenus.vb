' Handles the drag, right-click and context-menu actions of the main form's list views and tree
' views. These cover tagging items with dates, setting mail categories, printing, and creating,
' renaming, deleting, cutting and pasting folders. Class5.CurrentView picks which tree, menu and
' data store each handler works on: values below 7, 7, 11 and 13 take separate branches. Each
' menu's Opening handler first loads resource strings while a known item's caption is still
' numeric, then sets item visibility from the selected node. Folder creation writes a record, then
' finds or builds the tree node named "C_" plus the new id, and starts label editing on it.
Imports System.ComponentModel
Imports WinPIM15

Namespace WinPIM
Partial Class frmMain

    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

#Region " Windows Form Designer generated code "

#End Region

    Dim bool_0 As Boolean

    Private Sub lvPlan_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvPlan.DragEnter
        ' When CurrentView is 7, any dragged data is accepted as a copy.
        If Class5.CurrentView = 7 Then
            e.Effect = DragDropEffects.Copy
        Else
            ' The format name is the one DoDragDrop_Calendar puts into its DataObject, so rows
            ' dragged through that helper are accepted. Any other data gets None, which shows the
            ' no-drop cursor.
            If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") = False Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Copy
            End If
        End If
    End Sub

    Private Sub lvPlan_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvPlan.ItemDrag
        ' sender is passed rather than lvPlan, so the helper works late-bound on whichever list
        ' view raised the drag.
        DoDragDrop_Calendar(sender)
    End Sub

    ''' <summary>
    ''' Copies the selected rows into an array and starts a drag carrying it. dragSource is typed
    ''' Object, so SelectedItems and DoDragDrop are resolved at run time. The drag allows Copy or
    ''' Move, but lvPlan_DragEnter only ever grants Copy.
    ''' </summary>
    Private Sub DoDragDrop_Calendar(ByVal dragSource As Object)
        Dim ListViewItems() As ListViewItem
        Dim DragDrop_number As Integer
        Dim DragDrop_item As ListViewItem

        ' While Class5.bool_3 is False no drag starts at all.
        If Class5.bool_3 = False Then Exit Sub

        ' The upper bound is Count - 1, so 3 selected rows give ReDim(2), slots 0 to 2. With
        ' nothing selected, ReDim(-1) gives an empty array.
        ReDim ListViewItems(CInt(dragSource.SelectedItems.Count - 1))

        DragDrop_number = 0
        For Each DragDrop_item In dragSource.SelectedItems
            ListViewItems(DragDrop_number) = DragDrop_item
            DragDrop_number += 1
        Next

        'Begin dragging from the list view
        dragSource.DoDragDrop(New DataObject("System.Windows.Forms.ListViewItem()", ListViewItems), DragDropEffects.Copy Or DragDropEffects.Move)
    End Sub

    Private Sub lvPlan_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPlan.MouseMove
        ' The pointer position over lvPlan is kept in form fields and refreshed on every move: X
        ' in float_3, Y in float_2.
        float_3 = e.X
        float_2 = e.Y
    End Sub

    Private Sub lvPlan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPlan.MouseUp
        Dim i As Integer
        ' Only a right click counts, and only with at least one row and a focused row. Plain And
        ' evaluates all three tests, but FocusedItem is only compared with Nothing here, not
        ' dereferenced.
        If e.Button = MouseButtons.Right And lvPlan.Items.Count > 0 And Not lvPlan.FocusedItem Is Nothing Then
            ' Rows whose Name starts with "Contact_" get no menu.
            If Not lvPlan.FocusedItem.Name Like "Contact_*" Then
                If lvPlan.Items.Count <> 0 Then
                    ' ParseItemId is given i to fill with the id taken from the focused row's
                    ' Name; i starts at 0.
                    Class5.ParseItemId(lvPlan.FocusedItem.Name, i)
                End If
                ' When CurrentView is 7 the task menu is shown and the id goes to int_12. Otherwise
                ' the calendar menu is used with int_9.
                If Class5.CurrentView <> 7 Then
                    int_9 = i
                    CalendarItemMenu.Show(lvPlan, e.X, e.Y)
                Else
                    int_12 = i
                    TaskItemMenu.Show(lvPlan, e.X, e.Y)
                End If
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub ItemTag_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles ItemTag.Opening
        ' A caption that is still numeric is taken as not yet loaded, so ResourceLoadMenuStrings
        ' fills the whole ItemTag menu. Once the caption is text, later openings skip the call.
        If IsNumeric(mTagToday.Text) Then common_0.ResourceLoadMenuStrings(ItemTag)
    End Sub

    Private Sub mTagToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagToday.Click
        ' The date items differ only in the arguments to method_223: the date, a number (0 for
        ' single days, 4 for weeks), a flag set only by Done and a flag set only by Clean.
        method_223(Today, 0, False, False)
    End Sub

    Private Sub mTagTommorow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagTommorow.Click
        method_223(Today.AddDays(1), 0, False, False)
    End Sub

    Private Sub mTagThisWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagThisWeek.Click
        ' Weekday returns 1 for the first day of a week that starts on Class5.WeekStartDay, so
        ' -Weekday + 2 moves to the week's second day. Example: week starts Sunday, today is
        ' Wednesday, Weekday is 4, AddDays(-2) gives Monday. When today is the first day, Weekday
        ' is 1 and the result is the next day.
        method_223(Today.AddDays(-Weekday(Today, Class5.WeekStartDay) + 2), 4, False, False)
    End Sub

    Private Sub mTagNextWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagNextWeek.Click
        ' Same start day as mTagThisWeek, moved 7 days further on.
        method_223(Today.AddDays(-Weekday(Today, Class5.WeekStartDay) + 2 + 7), 4, False, False)
    End Sub

    Private Sub mTagNoDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagNoDate.Click
        ' Nothing for a Date parameter is the default Date value; mTagClean passes it too, but
        ' with the last flag set.
        method_223(Nothing, 0, False, False)
    End Sub

    Private Sub mTagDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagDone.Click
        method_223(Today, 0, True, False)
    End Sub

    Private Sub mTagClean_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagClean.Click
        method_223(Nothing, 0, False, True)
    End Sub

    Private Sub mTagCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTagCustomize.Click
        Dim newdate As Date
        newdate = Class5.dbappointment_0.SelectDate(Nothing, "")
        ' A result equal to the default Date value ends the handler without calling method_223.
        If newdate = Nothing Then Exit Sub
        method_223(newdate, 0, False, False)
    End Sub

    Private Sub CategoryMenu_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles CategoryMenu.Opening
        Dim cats() As String

        If IsNumeric(mCatN0.Text) Then common_0.ResourceLoadMenuStrings(CategoryMenu)

        ' The menu is rebuilt on each opening. Items from index 2 up are removed, keeping the
        ' first two fixed entries. The loop runs backwards so that each removal does not shift the
        ' indexes still to be visited.
        For i As Integer = CategoryMenu.Items.Count - 1 To 2 Step -1
            CategoryMenu.Items.RemoveAt(i)
        Next

        Dim item As ToolStripItem

        Dim b As String = Class5.dbmail_0.Categories
        If b <> "" Then
            ' The stored list is comma-separated. Empty pieces are skipped, so "Work,,Home" yields
            ' the two items Work and Home, each wired to CategoryAdd_Composite.
            cats = Split(b, ",")
            For i As Integer = 0 To UBound(cats)
                If cats(i) <> "" Then
                    item = CategoryMenu.Items.Add(cats(i))
                    AddHandler item.Click, AddressOf CategoryAdd_Composite
                End If
            Next
        End If

    End Sub

    Private Sub CategoryAdd_Composite(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clicked item's caption, read late-bound, becomes a single-name category list.
        CategoryAdd(sender.text)
    End Sub

    Private Function CategoryColumnGet() As Integer
        For i As Integer = 0 To lvMail.Columns.Count - 1
            Dim newPOS As Integer
            ' newPOS has no initializer. A VB local declared inside a loop keeps its value from
            ' the previous pass instead of going back to 0.
            Class5.ParseItemId(lvMail.Columns(i).Name, newPOS)
            ' The category column is the one whose name maps to 20 through ParseItemId. If no
            ' column matches, the function ends without Return and yields 0.
            If newPOS = 20 Then Return i
        Next
    End Function

    ''' <summary>
    ''' Sets the category column text of every selected lvMail row to categoryList, then stores the
    ''' matching Categories ROWIDs for those rows in [main]. categoryList is comma-separated names,
    ''' or "" to clear.
    ''' </summary>
    Private Sub CategoryAdd(ByVal categoryList As String)

        Dim i As Integer = CategoryColumnGet()
        Dim idsToUpdate As String

        idsToUpdate = Class5.GetSelectedIds(lvMail)
        For k As Integer = 0 To lvMail.Items.Count - 1
            If lvMail.Items(k).Selected Then
                ' A row with no subitem at index i gets one inserted there. Otherwise the existing
                ' subitem's text is replaced.
                If lvMail.Items(k).SubItems.Count <= i Then
                    lvMail.Items(k).SubItems.Insert(i, New ListViewItem.ListViewSubItem(Nothing, categoryList))
                Else
                    lvMail.Items(k).SubItems(i).Text = categoryList
                End If
            End If
        Next

        ' The list view rows are updated even when GetSelectedIds returns no ids. Only the database
        ' write is skipped.
        If idsToUpdate = "" Then Exit Sub

        ' An empty list writes Categories='' and so clears the selected rows.
        If categoryList = "" Then
        Else
            ' Single quotes are doubled before the names are put inside SQL string literals.
            categoryList = Replace(categoryList, "'", "''")
            ' The names become a quoted IN list, and Query returns the matching ROWIDs separated
            ' by vbNullChar.
            categoryList = Class5.dbmail_0.Query("select ROWID from Categories where Name in ('" & Replace(categoryList, ",", "','") & "')")
            ' Example: "Work,Home" finds ROWIDs 3 and 7, returned as "3" & vbNullChar & "7". That
            ' is stored as ",3,7,", with commas at both ends so that each id can be matched as
            ' ",id,".
            categoryList = "," & Replace(categoryList, vbNullChar, ",") & ","
        End If

        ' The comma-separated ids from GetSelectedIds are turned into a quoted IN list in the same
        ' way as the names.
        Class5.dbmail_0.Execute("update [main] set Categories='" & categoryList & "' where ROWID in ('" & Replace(idsToUpdate, ",", "','") & "')", False)

    End Sub

    Private Sub mCatN0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCatN0.Click
        ' An empty list clears the categories of the selected rows.
        CategoryAdd("")
    End Sub

    Private Sub mCatN99_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCatN99.Click
        Dim cats As String = ""
        Dim i As Integer

        i = CategoryColumnGet()

        ' lvMail must have a focused row here. Its current category text, if that column exists in
        ' the row, seeds the dialog.
        If lvMail.FocusedItem.SubItems.Count > i Then cats = lvMail.FocusedItem.SubItems.Item(i).Text

        ' The dialog gives names, as the category menu does; CategoryAdd stores their ids in the
        ' selected rows, one or more.
        common_0.SelectCategory(Class5.dbmail_0, cats)
        CategoryAdd(cats)
    End Sub

    Private Sub mMailNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailNew.Click
        ' The mail menu items forward to existing form handlers; the ribbon button handlers get
        ' Nothing as event arguments.
        Class5.dbmail_0.NewWindow("", 0, False)
    End Sub

    Private Sub mMailSendReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailSendReceive.Click
        Button_10_Activate(sender, Nothing)
    End Sub

    Private Sub mMailRemote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailRemote.Click
        Button_12_Activate(sender, Nothing)
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Uses the same numeric-caption test as ItemTag_Opening.
        If IsNumeric(mMailNew.Text) Then common_0.ResourceLoadMenuStrings(ContextMenuStrip1)
    End Sub

    Private Sub mMailPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailPrint.Click
        ' Printing uses method_352 when the mail view is current, otherwise method_439 with 13 and
        ' int_13.
        If Class5.CurrentView = 13 Then
            method_352()
        Else
            method_439(13, int_13)
        End If
    End Sub

    Private Sub mNotePrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNotePrint.Click
        ' Printing uses method_352 when the note view is current, otherwise method_439 with 12 and
        ' int_15.
        If Class5.CurrentView = 11 Then
            method_352()
        Else
            method_439(12, int_15)
        End If
    End Sub


    Private Sub FolderCreate_Mail(ByVal sender As Object, ByVal e As EventArgs)
        Dim tnnew As TreeNode
        Dim tnparent As TreeNode

        ' Under a node named "folder_*", only a tree node with the default name is added; no mail
        ' record is written on this path.
        If tvMail.SelectedNode.Name Like "folder_*" Then
            tnnew = tvMail.SelectedNode.Nodes.Add("", ResourceStrings.GetString(30130), "FOLDER", "FOLDER")
            tvMail.SelectedNode = tnnew
        Else

            Dim folderId As Integer

            With Class5.dbmail_0
                ' The new folder is stored as a mail record: Group 0, Mailbox 0 and the default
                ' name as Subject. AddMail returns its id, which names the node "C_" plus the id.
                .Group = 0
                .NewMail()
                .SetField(DBMail.EMailFields.Mailbox, 0)
                .SetField(DBMail.EMailFields.Subject, ResourceStrings.GetString(30130))
                .SetField(DBMail.EMailFields.CodePage, 9)
                folderId = .AddMail("", Nothing)
            End With

            Dim tnList() As TreeNode
            tnList = tvMail.Nodes.Find("C_" & folderId, True)
            ' If a node for that id already exists, it is reused instead of being added twice.
            If tnList.Length <> 0 Then
                tnnew = tnList(0)
            Else
                tnnew = New TreeNode(Class5.dbmail_0.GetField(DBMail.EMailFields.Subject))
                tnnew.Tag = folderId
                tnnew.ImageKey = "Folder"
                tnnew.SelectedImageKey = "Folder"
                tnnew.Name = "C_" & folderId
                ' Parent 0 puts the node under the root named "folder". Otherwise the parent's
                ' "C_" node must already be in the tree, since Find(...)(0) is taken without a
                ' check.
                If Class5.dbmail_0.Parent = 0 Then
                    tnparent = tvMail.Nodes.Item("folder")
                Else
                    tnparent = tvMail.Nodes.Find("C_" & Class5.dbmail_0.Parent, True)(0)
                End If
                tnparent.Nodes.Add(tnnew)
            End If
            tvMail.SelectedNode = tnnew
        End If

        tvMail.Focus()
        ' DoEvents lets the tree process the focus and selection change before label editing
        ' starts on the selected node.
        System.Windows.Forms.Application.DoEvents()
        tvMail.LabelEdit = True
        tvMail.SelectedNode.BeginEdit()
    End Sub

    Private Sub FolderCreate_Note(ByVal sender As Object, ByVal e As EventArgs)
        ' When bool_2 is set and a non-root node is selected, IsReadOnlyMode runs and no folder is
        ' created.
        If Class5.bool_2 = True AndAlso tvInfo.SelectedNode.Parent Is Nothing = False Then
            Class5.IsReadOnlyMode()
            Exit Sub
        End If

        ExitBindView()
        Dim tnnew As TreeNode
        Dim tnparent As TreeNode
        Dim noteId As Integer

        ' Parent comes from the selected node's Tag when its SelectedImageKey is "FOLDER", with 0
        ' mapped to 1; every other node gives 1. So Tag 0 and Tag 1 both give group 1, and Tag 5
        ' gives 5.
        With Class5.dbnote_0
            Dim Parent As Integer
            If tvInfo.SelectedNode.SelectedImageKey = "FOLDER" Then
                Parent = tvInfo.SelectedNode.Tag
                If Parent = 0 Then Parent = 1
            Else
                Parent = 1
            End If
            .NewNote()
            .SetField(DBNote.NoteFields.Subject, ResourceStrings.GetString(30130))
            .SetField(DBNote.NoteFields.DateStart, Now)
            ' When the "Private" setting is not 0, ClassName and ProgID are both set to
            ' Class5.string_4; when it is 0 they are left unset.
            If Class5.smethod_86("Setting", "Private", 0) = 0 Then
            Else
                .SetField(DBNote.NoteFields.ClassName, Class5.string_4)
                .SetField(DBNote.NoteFields.ProgID, Class5.string_4)
            End If
            .SetField(DBNote.NoteFields.CodePage, 9)
            .SetField(DBNote.NoteFields.Group, Parent)
            ' AddNote returns the new note's id, used below to name its tree node "C_" plus the
            ' id.
            noteId = .AddNote("", False)
        End With

        If tvInfo.Nodes.Find("C_" & noteId, True).Length = 0 Then
            tnnew = New TreeNode(Class5.dbnote_0.GetField(DBNote.NoteFields.Subject))
            tnnew.Tag = noteId
            tnnew.ImageKey = "Folder"
            tnnew.SelectedImageKey = "Folder"
            tnnew.Name = "C_" & noteId
            ' Group 1 corresponds to the root node "C_0". Any other parent must already have its
            ' own "C_" node in the tree.
            If Class5.dbnote_0.Parent = 1 Then
                tnparent = tvInfo.Nodes.Item("C_0")
            Else
                tnparent = tvInfo.Nodes.Find("C_" & Class5.dbnote_0.Parent, True)(0)
            End If
            tnparent.Nodes.Add(tnnew)
        Else
            tnnew = tvInfo.Nodes.Find("C_" & noteId, True)(0)
        End If

        tvInfo.SelectedNode = tnnew
        tvInfo.Focus()
        System.Windows.Forms.Application.DoEvents()
        tvInfo.LabelEdit = True
        tnnew.BeginEdit()
    End Sub

    ''' <summary>
    ''' Decides whether the pending folder move may drop onto parentId. folderType is matched
    ''' against the 1-based Class5.collection_0. FolderMenu_Opening passes 4 for the note tree and 1
    ''' for views below 7.
    ''' </summary>
    Private Function FolderMove_DropAllowed(ByVal folderType As Integer, ByVal parentId As Integer) As Boolean
        Dim fti As Class5.FolderType_Info

        ' parentId 0 marks the root for the information-tree check. Parent 1 is looked up as
        ' "C_0", the same mapping FolderCreate_Note uses.
        Dim isRoot As Boolean = parentId = 0
        If parentId = 1 Then
            parentId = 0
        End If

        Dim i As Integer
        For i = 1 To Class5.collection_0.Count
            fti = Class5.collection_0(i)
            If fti.type_ = folderType Then
                Exit For
            End If
        Next i

        ' If no entry matched, the For loop leaves i at Count + 1, and the drop is refused.
        If i > Class5.collection_0.Count Then Return False

        'Check to see if it is a child of itself
        If fti.isTreeView_ Then

            Dim tn1, tn2 As TreeNode
            tn1 = Class5.treeView_0.Nodes.Find("C_" & CStr(parentId), True)(0)
            tn2 = Class5.treeView_0.Nodes.Find("C_" & fti.collection_0(1), True)(0)
            ' tn1 is the drop target; tn2 is the node named by the first entry of
            ' fti.collection_0. Example: tn2 at "Root\A" and tn1 at "Root\A\B" match "Root\A\*",
            ' so a folder cannot go inside its own subtree. Dropping on its current parent or on
            ' itself is refused too.
            If tn1.FullPath Like tn2.FullPath & Class5.treeView_0.PathSeparator & "*" _
             Or tn1.Name = tn2.Parent.Name _
             Or tn2.Name = tn1.Name Then
                Return False
            End If

        Else

            'changing the parent in an information tree 
            'has no effect, so don't allow it
            If isRoot Then Return False

        End If

        Return True
    End Function

    Private Sub FolderMenu_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles FolderMenu.Opening
        Dim enableCut As Boolean
        Dim enablePaste As Boolean
        Dim enableSep As Boolean
        Dim enableEdit As Boolean

        If IsNumeric(mFolderNew.Text) Then common_0.ResourceLoadMenuStrings(FolderMenu)

        ' Properties is shown outside the mail view, while Empty and IMAP appear only in it.
        mFolderProp.Visible = Class5.CurrentView <> 13
        mFolderEmpty.Visible = Class5.CurrentView = 13
        mFolderIMAP.Visible = Class5.CurrentView = 13

        Select Case Class5.CurrentView

            Case 13

                Dim tn As String = tvMail.SelectedNode.Name
                ' Mail folders can be renamed or deleted when they are local "C_" nodes, or
                ' account "folder_" nodes whose name contains "/".
                enableEdit = tn Like "C_*" Or (tn Like "folder_*" And InStr(tn, "/") > 0)

                If enableEdit And tn Like "folder_*" Then
                    Dim accountNumber As Integer = mailModule.GetAccountNumber(Nothing)
                    Dim s As String
                    Dim nameWithoutFlag As String
                    s = Class5.smethod_86("MailAccount" & accountNumber, "NotSelectable", "")
                    ' The prefix "folder_<account>\" is stripped before the lookup. Example:
                    ' account 2 and "folder_2\Inbox/Sub" gives "Inbox/Sub", which is disabled if
                    ' the NotSelectable setting contains "?Inbox/Sub?".
                    nameWithoutFlag = Mid(tn, ("folder_" & accountNumber & "\").Length + 1)
                    If InStr(s, "?" & nameWithoutFlag & "?") <> 0 Then enableEdit = False
                End If

                mFolderRename.Enabled = enableEdit
                mFolderDelete.Enabled = enableEdit

                'show/hide empty menu entry for deleted and spam
                If tvMail.SelectedNode.Name <> "deleted" And _
                tvMail.SelectedNode.Name <> "spam" Then
                    mFolderEmpty.Visible = False
                Else
                    mFolderEmpty.Visible = True

                    'set menu text depending on selected node
                    If tvMail.SelectedNode.Name = "spam" Then
                        ' Both captions use format 33022, with a different resource string for the
                        ' "spam" node and the "deleted" node.
                        mFolderEmpty.Text = ResourceStrings.FormatString(33022, ResourceStrings.GetString(32092), "", "")
                    Else
                        mFolderEmpty.Text = ResourceStrings.FormatString(33022, ResourceStrings.GetString(32006), "", "")
                    End If
                End If

                mFolderIMAP.Visible = tvMail.SelectedNode.Name Like "folder_*"

            Case 11

                ' 11 = Note
                mFolderNew.Visible = tvInfo.SelectedNode.Name Like "C_*"
                mFolderSep.Visible = tvInfo.SelectedNode.Name Like "C_*"
                mFolderProp.Visible = tvInfo.SelectedNode.Name Like "C_*"
                mFolderSep2.Visible = tvInfo.SelectedNode.Name Like "C_*"

                ' The root "C_0" can be neither renamed nor deleted; "C_1" can be renamed but not
                ' deleted.
                enableEdit = tvInfo.SelectedNode.Name <> "C_0"
                mFolderRename.Enabled = enableEdit

                mFolderDelete.Enabled = enableEdit And tvInfo.SelectedNode.Name <> "C_1"

                enableCut = mFolderDelete.Enabled And tvInfo.SelectedNode.Name Like "C_*"
                ' The node's Tag is the parent id handed to FolderMove_DropAllowed.
                enablePaste = FolderMove_DropAllowed(4, tvInfo.SelectedNode.Tag)

            Case Is < 7

                enableEdit = tvTreeView.SelectedNode.Name <> "C_0"
                mFolderRename.Enabled = enableEdit

                mFolderDelete.Enabled = enableEdit And tvTreeView.SelectedNode.Name <> "C_1"

                enableCut = mFolderDelete.Enabled
                ' enableSep is set only in this branch; views 7 and 13 leave it, enableCut and
                ' enablePaste False.
                enableSep = enableCut
                enablePaste = FolderMove_DropAllowed(1, tvTreeView.SelectedNode.Tag)

        End Select

        mFolderCut.Visible = enableCut
        mFolderPaste.Visible = enablePaste

        ' The clipboard separator shows whenever any of the clipboard items it belongs to is
        ' shown.
        mFolderSepClip.Visible = enableSep Or enableCut Or enablePaste

    End Sub

    Private Sub mFolderProp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderProp.Click
        mContactProp_Click(sender, e)
    End Sub

    Private Sub mFolderDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderDelete.Click
        Dim ids As String

        Select Case Class5.CurrentView
            Case Is < 7
                ' Below 7, folders are deleted through the contact delete handler; mail folders go
                ' through mail delete.
                mContactDel_Click(sender, e)

            Case 11


                'deleting a notebook?
                If tvInfo.SelectedNode.Name Like "T_*" Then
                    ' ask before deleting the notebook
                    If MsgBox(ResourceStrings.FormatString(33034, StripCount(tvInfo.SelectedNode.Text), "", ""), vbOKCancel) <> vbOK Then Exit Sub

                    Dim itemsFound As String
                    ' Wrapping the notebook id in commas, as in ",8,", matches it only as a whole
                    ' entry of a comma-delimited Tag.
                    itemsFound = "," & tvInfo.SelectedNode.Name.Substring(2) & ","

                    ' select all notes that contain our tag
                    Dim list As String
                    list = Class5.dbnote_0.Query("select ROWID,Tag from main where Tag like '%" + itemsFound + "%'")

                    Dim lists() As String
                    ' Rows come back separated by vbNullChar, and ROWID and Tag within a row by
                    ' Chr(1). A row without both fields is skipped, such as the single empty piece
                    ' from an empty result.
                    lists = Split(list, vbNullChar)

                    Dim sql As String
                    ' for transaction based update
                    sql = "update main set Tag = case ROWID "

                    Dim i As Integer
                    For i = 0 To lists.Length - 1
                        Dim vals As String()
                        vals = Split(lists(i), Chr(1))
                        If vals.Length < 2 Then Continue For
                        ' Example with notebook 3: Tag ",3,8," becomes ",8,", and Tag ",3,"
                        ' becomes ",", which is stored as empty.
                        vals(1) = Replace(vals(1), itemsFound, ",")
                        If vals(1) = "," Then
                            vals(1) = ""
                        End If
                        vals(1) = Replace(vals(1), "'", "''")
                        ' Each row gets its own WHEN branch, so one UPDATE statement rewrites
                        ' every affected Tag.
                        sql = sql + " when '" + vals(0) + "' then '" + vals(1) + "'"

                        ' AppendDelimited collects each ROWID into ids, which limits the WHERE clause
                        ' to the rows that have a CASE branch.
                        Class5.AppendDelimited(ids, vals(0), ",", False)
                    Next
                    sql = sql & " end where rowid in (" & ids & ")"

                    ' phew... now run this update
                    Class5.dbnote_0.Execute(sql, True)

                    Dim tn1 As TreeNode
                    ' The node to reselect is the next sibling, then the previous one, then the
                    ' parent. It is saved to settings before method_205(True) rebuilds the tree
                    ' from them.
                    If tvInfo.SelectedNode.NextNode Is Nothing Then
                        If Not tvInfo.SelectedNode.PrevNode Is Nothing Then
                            tn1 = tvInfo.SelectedNode.PrevNode
                        Else
                            tn1 = tvInfo.SelectedNode.Parent
                        End If
                    Else
                        tn1 = tvInfo.SelectedNode.NextNode
                    End If

                    Class5.smethod_87("Memo", "SelectedNodeKey", tn1.Name)
                    method_205(True)
                Else
                    ' Nodes that are not notebooks are deleted through the note delete handler.
                    mNoteDel_Click(sender, e)
                End If

            Case 13
                mMailDel_Click(sender, e)

        End Select
    End Sub

    Private Sub mFolderNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderNew.Click
        ' New Folder reuses the ribbon's Button_1 handler.
        Button_1_Activate(sender, e)
    End Sub

    Private Sub mFolderRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderRename.Click
        ' Rename starts label editing on the tree of the current view; view 7 and any other view
        ' fall through with no action.
        Select Case Class5.CurrentView
            Case Is < 7
                tvTreeView.StartNodeEdit()
            Case 11
                tvInfo.StartNodeEdit()
            Case 13
                tvMail.StartNodeEdit()

        End Select
    End Sub

End Class
End Namespace

' Runs the main form's search, search history, find-next and bound-preview behaviour, choosing the
' list, tree and data module for each action from Class5.CurrentView. DoSearch reads the search
' box, builds a query filter for the current view, routes the results into a reused "search" tree
' node, and then records the key through SaveSearchHistory; LoadSearchHistory reads the same comma
' list back into a ribbon combo. The preview pane's second panel hosts either a contact or a mail
' panel, and its Tag records which one is attached. RibbonChunk_4 is visible while bound edits are
' pending: ExitBindView, SaveBindChanges and CancelBindChanges resolve them before a delete or a
' view change.
Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Set to True once SeekListViewByPY has found and selected a matching item.
    ''' </summary>
    Private bool_5 As Boolean
    ''' <summary>
    ''' Note id acted on by the note menu, open and delete handlers when the current view is not 11.
    ''' </summary>
    Private int_15 As Integer
    ''' <summary>
    ''' Tree node of the last FindNextInNode hit; together with short_6 it lets the next call resume
    ''' after that hit.
    ''' </summary>
    Private treeNode_2 As TreeNode
    Friend WithEvents RibbonChunk_3 As Divelements.SandRibbon.RibbonChunk

    ''' <summary>
    ''' Sends the ribbon delete command to the delete handler for the current view: 9, 11 and 13
    ''' have their own handlers, and every other view code falls through to contacts.
    ''' </summary>
    Private Sub Button_42_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_42.Activate
        Select Case Class5.CurrentView
            Case 9
                mnuTaskDel_Click(sender, e)
            Case 11
                mNoteDel_Click(sender, e)
            Case 13
                mMailDel_Click(sender, e)
            Case Else
                mContactDel_Click(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the comma-separated history stored under the view's section and key
    ''' "Search", with one gallery button per entry and an underlined resource-string entry appended
    ''' last. When no history is stored, the combo is left empty and that last entry is not added.
    ''' </summary>
    Private Sub LoadSearchHistory(ByVal cboSearch As Divelements.SandRibbon.ComboBox)
        Dim i As Integer
        Dim aryIndexes() As String
        Dim GB As Divelements.SandRibbon.GalleryButton

        Dim sSection As String
        Select Case Class5.CurrentView
            Case 7
                sSection = "Calendar"
            Case 9
                sSection = "Task"
            Case 11
                sSection = "Memo"
            Case 13
                sSection = "Mail"
            Case Else
                sSection = "Contact"
        End Select

        cboSearch.Items.Clear()
        Dim ss As String = Class5.smethod_86(sSection, "Search", "")

        If ss = "" Then Exit Sub
        aryIndexes = Split(ss, ",")
        For i = 0 To UBound(aryIndexes)
            GB = New Divelements.SandRibbon.GalleryButton
            GB.Text = aryIndexes(i)
            GB.MinimumSize = New System.Drawing.Size(115, 13)
            GB.Padding = New Divelements.SandRibbon.WidgetEdges(2, 2, 2, 2)

            cboSearch.Items.Add(GB)
        Next i

        GB = New Divelements.SandRibbon.GalleryButton
        GB.Text = ResourceStrings.GetString(50071)
        GB.Font = New System.Drawing.Font(GB.Font, System.Drawing.FontStyle.Underline)
        GB.MinimumSize = New System.Drawing.Size(115, 13)
        GB.Padding = New Divelements.SandRibbon.WidgetEdges(2, 2, 2, 2)

        cboSearch.Items.Add(GB)
    End Sub

    ''' <summary>
    ''' Moves str to the front of the stored history and drops any case-insensitive duplicate of it.
    ''' For example, stored "a,b,c" with str "b" builds ",b," and then ",b,a,c,", and trimming gives
    ''' "b,a,c".
    ''' </summary>
    Private Sub SaveSearchHistory(ByVal str As String)
        Dim s As String
        Dim i As Integer
        Dim aryIndexes() As String

        Dim sSection As String
        Select Case Class5.CurrentView
            Case 7
                sSection = "Calendar"
            Case 9
                sSection = "Task"
            Case 11
                sSection = "Memo"
            Case 13
                sSection = "Mail"

            Case Else
                sSection = "Contact"
        End Select

        s = Class5.smethod_86(sSection, "Search", "")
        If s = "" Then
            ' Wrapping each value in commas lets InStr match whole entries only, so "ab" does not
            ' count as containing "a".
            s = "," & str & ","
        Else
            aryIndexes = Split(s, ",")
            s = "," & str & ","
            For i = 0 To UBound(aryIndexes)
                ' CompareMethod.Text makes the duplicate test case-insensitive, and empty pieces
                ' from stray commas are skipped.
                If InStr(s, "," & aryIndexes(i) & ",", CompareMethod.Text) = 0 And aryIndexes(i) <> "" Then
                    s = s & aryIndexes(i) & ","
                End If
            Next
        End If
        ' Strips the leading and trailing commas added during the build before the list is stored.
        s = Mid(s, 2, s.Length - 2)
        Class5.smethod_87(sSection, "Search", s)
    End Sub

    ''' <summary>
    ''' Returns True only when the pinyin lookup on the trimmed search text gives an id. That item
    ''' is then selected through SeekListviewByPY2. The third argument is False only in view 11.
    ''' </summary>
    Private Function SeekPYOver(ByVal iWithTopItem As Short) As Boolean
        Dim sID As String
        sID = cPinYin_0.SeekPYOver(Trim(Class5.textBox_0.Text), iWithTopItem, Class5.CurrentView <> 11, Class5.gclass0_0)

        If sID = "" Then Exit Function
        SeekListviewByPY2(sID)

        SeekPYOver = sID <> ""
    End Function

    ''' <summary>
    ''' Untrimmed counterpart of SeekPYOver that reports its success through bool_5 rather than a
    ''' return value.
    ''' </summary>
    Private Sub SeekListViewByPY()
        Dim sID As String
        sID = cPinYin_0.SeekListviewByPY(Class5.textBox_0.Text, Class5.CurrentView <> 11, Class5.gclass0_0)

        If sID = "" Then Exit Sub
        SeekListviewByPY2(sID)
        bool_5 = True
    End Sub

    ''' <summary>
    ''' Selects the item with the given id in the list for the current view. View 11 also refreshes
    ''' the note preview, views below 6 use lvListView, and any other view does nothing.
    ''' </summary>
    Private Sub SeekListviewByPY2(ByVal sFocusedItem As String)

        Select Case Class5.CurrentView
            Case 11
                With lvInfo
                    Class5.SelectListItem(lvInfo, sFocusedItem)
                    ShowSelectedInfo(.FocusedItem, False)
                End With

            Case Is < 6
                With lvListView
                    Class5.SelectListItem(lvListView, sFocusedItem)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Shows the focused contact in the preview. If no contact is focused while Button_47 is
    ''' checked, it calls BindWindowsChangeView(-1) and hides both bind ribbon chunks.
    ''' </summary>
    Private Sub BackSeachToComm()
        Dim lvTag As ListViewItem

        lvTag = lvListView.FocusedItem
        If lvTag Is Nothing Then
            If Button_47.Checked Then
                Class5.dbcontact_0.BindWindowsChangeView(-1)
                RibbonChunk_3.Visible = False
                RibbonChunk_4.Visible = False
            End If
        Else

            ShowItemPreview(lvTag)
        End If

    End Sub

    ''' <summary>
    ''' Runs a search on the search box text for the current view and selects the "search" tree
    ''' node, which is created on first use and reused afterwards. bTreeNode True searches
    ''' everything; otherwise the search is limited to the previously selected folder, plus its
    ''' subfolders when bSubNode is True.
    ''' </summary>
    Private Sub DoSearch(Optional ByVal bTreeNode As Boolean = True, Optional ByVal bSubNode As Boolean = True)
        Dim sPKValue As String
        Dim sCondt As String
        Dim oldParent As Integer
        Dim sAddErrFlag As String
        Dim sAccounts As String
        Dim sNoteParents As String
        Dim sTaskIds As String
        Dim sIds As String
        Dim sAddresss As String
        Dim sAccount() As String
        Dim i As Integer
        Dim searchNode As TreeNode
        Dim Ltmp As ListView
        Dim tmp As Object

        ' Gray text is treated as an empty box: sPKValue stays Nothing, so the test below compares
        ' it equal to "" and exits.
        If Class5.textBox_0.ForeColor <> System.Drawing.Color.Gray Then
            sPKValue = Class5.textBox_0.Text
        Else
            Class5.textBox_0.Focus()
        End If

        If sPKValue = "" Then Exit Sub
        Class5.SearchKey = sPKValue

        Select Case Class5.CurrentView
            Case Is <= 6
                lvListView.Items.Clear()

                sCondt = Class5.common_0.InAllFields(30110, Class5.SearchKey, "")

                oldParent = 0
                ' A tag that fails to parse leaves oldParent at 0. Tag 0 widens the search to
                ' everything under parent 1, tag 1 forces a folder-limited search, and any other
                ' tag keeps the caller's bTreeNode.
                Integer.TryParse(tvTreeView.SelectedNode.Tag, oldParent)
                If oldParent = 0 Then
                    bTreeNode = True
                    oldParent = 1
                ElseIf oldParent = 1 Then
                    bTreeNode = False
                End If

                If tvTreeView.Nodes.ContainsKey("search") Then
                    searchNode = tvTreeView.Nodes("search")
                Else
                    searchNode = tvTreeView.Nodes.Add("search", ResourceStrings.GetString(10483), "ZSearch", "ZSearch")
                    searchNode.Tag = ""
                End If

                tvTreeView.SelectedNode = searchNode

                If bTreeNode = False Then
                    Class5.contactModule.ShowData(lvListView, sCondt, oldParent, bSubNode)
                Else
                    Class5.contactModule.ShowData(lvListView, sCondt, 1, True)
                End If

                BackSeachToComm()

            Case 13 'mail
                Integer.TryParse(tvMail.SelectedNode.Tag, oldParent)

                If tvMail.Nodes.ContainsKey("search") = False Then
                    searchNode = tvMail.Nodes.Add("search", ResourceStrings.GetString(10483), "ZSearch", "ZSearch")
                    searchNode.Tag = ""
                Else
                    searchNode = tvMail.Nodes("search")
                End If

                tvMail.SelectedNode = searchNode

                ' Quotes each lowercased account address for an SQL IN list and doubles any
                ' embedded single quotes. For example, "abc,d'e" becomes "'abc','d''e'"; empty
                ' pieces are skipped, and with no accounts the search stops.
                sAddresss = LCase(Class5.dbmail_0.GetAllAccountsAddress(Nothing, True, False, ""))
                sAccount = Split(sAddresss, ",")
                For i = 0 To UBound(sAccount)
                    If sAccount(i) = "" Then Continue For
                    If sAccounts <> "" Then sAccounts = sAccounts & ","
                    sAccounts = sAccounts & "'" & Replace(sAccount(i), "'", "''") & "'"
                Next
                If sAccounts = "" Then Exit Sub

                sCondt = sCondt & " and Account in (" & sAccounts & ")"
                If bTreeNode = False Then
                    If bSubNode = False Then
                        sAddErrFlag = "'" & oldParent & "'"
                    Else
                        ' GetCategoryIds receives the database object through an Object variable,
                        ' and the result is assigned back afterwards, so the same object reference
                        ' is kept whatever the call does with its argument.
                        tmp = Class5.dbmail_0
                        Class5.GetCategoryIds(tmp, oldParent, sAddErrFlag)
                        Class5.dbmail_0 = tmp
                    End If
                    ' The first query gives the row ids in the chosen folders. The second keeps
                    ' only those whose body text contains the key. Returned ids are separated by
                    ' Chr(0) and are turned into a quoted list, so "5", Chr(0), "9" becomes
                    ' '5','9'.
                    sIds = Class5.dbmail_0.Query("select ROWID from main where Parent in (" & sAddErrFlag & ")")
                    sIds = Class5.dbmail_0.QueryBody("select ROWID from main where ROWID in ('" & Replace(sIds, Chr(0), "','") & "') and BodyText like '%" & Replace(Class5.SearchKey, "'", "''") & "%'")
                    sCondt = sCondt & " and Parent in (" & sAddErrFlag & ")"
                Else
                    sIds = Class5.dbmail_0.QueryBody("select ROWID from main where BodyText like '%" & Replace(Class5.SearchKey, "'", "''") & "%'")

                End If

                ' A mail matches when its body matched through the id list or when any field
                ' matches through InAllFields. Both are limited by the account and folder
                ' conditions collected in sCondt.
                Class5.mailModule.ShowData(sCondt & " and (ROWID in ('" & Replace(sIds, Chr(0), "','") & "') or (" & Class5.common_0.InAllFields(10414, Class5.SearchKey, "") & "))")

                If lvMail.Items.Count = 0 Then
                    ShowNoItem("nomail.htm")
                Else
                    Ltmp = lvMail
                    tmp = 0
                    ' The ByRef-style call takes Object and ListView variables, so lvMail and the
                    ' value 0 are passed through temporaries.
                    Class5.SelectListItem(Ltmp, tmp)

                    UpdateMailButtons(lvMail.Items(0).Tag, False)
                End If

            Case 11 'note
                ' Uses the same 0 and 1 folder rules as the contact branch. The search node's Tag
                ' is set only when the node is first created.
                If IsNumeric(tvInfo.SelectedNode.Tag) Then
                    oldParent = CInt(tvInfo.SelectedNode.Tag)
                End If

                If oldParent = 0 Then
                    bTreeNode = True
                    oldParent = 1
                ElseIf oldParent = 1 Then
                    bTreeNode = False
                End If

                If tvInfo.Nodes.ContainsKey("search") = False Then
                    searchNode = tvInfo.Nodes.Add("search", ResourceStrings.GetString(10483), "ZSearch", "ZSearch")
                    searchNode.Tag = oldParent
                Else
                    searchNode = tvInfo.Nodes("search")
                End If

                tvInfo.SelectedNode = searchNode

                lvInfo.Items.Clear()
                If bTreeNode = False Then
                    If bSubNode = False Then
                        sNoteParents = "'" & oldParent & "'"
                    Else
                        tmp = Class5.dbnote_0
                        Class5.GetCategoryIds(tmp, oldParent, sNoteParents)
                        Class5.dbnote_0 = tmp
                    End If
                    LoadItemsByQuery(Class5.common_0.InAllFields(30117, Class5.SearchKey, "") & " and Parent in (" & sNoteParents & ")", 0, True)
                Else
                    LoadItemsByQuery(Class5.common_0.InAllFields(30117, Class5.SearchKey, ""), 0, True)
                End If

                If lvInfo.Items.Count = 0 Then
                    ShowNoItem("nonote.htm")
                Else
                    lvInfo.Items(0).Selected = True
                    ShowSelectedInfo(lvInfo.Items(0), False)
                End If

            Case 9
                Dim sTaskCondt As String = Class5.common_0.InAllFields(30115, Class5.SearchKey, "")
                ' Limits the task search to the folder ids collected from root 0, when there are
                ' any.
                Class5.GetChildFolders(0, sTaskIds, False, Nothing)
                If sTaskIds <> "" Then
                    sTaskCondt = sTaskCondt & " and Parent in (" & sTaskIds & ")"
                End If
                Class5.taskModule.RefreshTasks(sTaskCondt)

            Case 7
                PanelPreview.Panel1Collapsed = True
                picCal.Visible = False
                With lvTime
                    .SetBounds(0, 0, PanelPreview.Panel2.Width, PanelPreview.Panel2.Height)
                    .Columns(0).Width = 200
                    ' The second column takes two thirds of the width left after the fixed first
                    ' column. For example, a width of 800 gives (800 - 200) * 2 / 3 = 400.
                    .Columns(1).Width = (.Width - .Columns(0).Width) * 2 / 3
                End With
                Ltmp = lvTime
                Class5.FitColumns(Ltmp)
                lvTime.Dock = DockStyle.Fill
                lvTime.Visible = True
                lvTime.BringToFront()

                Class5.calendarModule.LoadAppointments(Class5.common_0.InAllFields(30114, Class5.SearchKey, ""))
        End Select

        ' After any view's search, the result list gets a white background and the search image,
        ' the key is added to history, and the status bar shows the item count.
        Class5.gclass0_0.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        Class5.gclass0_0.BackgroundImage = My.Resources.search
        SaveSearchHistory(Class5.SearchKey)

        If Class5.gclass0_0 IsNot Nothing Then
            SetStatusText(ResourceStrings.FormatString(30131, Class5.gclass0_0.Items.Count, Class5.gclass0_0.GetNativeMessageResult(), ""))
        End If
    End Sub

    ''' <summary>
    ''' Resolves pending bind edits first. With the tree focused, it deletes the selected "C_"
    ''' folder except C_0 and C_1. Otherwise it deletes the selected notes and folders found in
    ''' lvInfo when lvInfo.GetNativeMessageResult() is nonzero.
    ''' </summary>
    Private Sub DeleteNote(ByVal sender As Object, ByVal e As System.EventArgs)
        ExitBindView()
        Dim sIds As String
        Dim sMsg As String
        Dim sFolders As String
        Dim sText As String
        Dim iFolder As Integer

        If tvInfo.Focused Then
            If tvInfo.SelectedNode.Name Like "C_*" And tvInfo.SelectedNode.Name <> "C_0" And tvInfo.SelectedNode.Name <> "C_1" Then
                sText = " " & ResourceStrings.GetString(20403)
                Class5.ParseItemId(tvInfo.SelectedNode.Name, iFolder)
                Class5.noteModule.Delete(iFolder, -1, StripCount(tvInfo.SelectedNode.Text) & sText)
                Class5.common_0.PlaySound(WinPIM15.Common.YQSound.Delete, 1)
                Exit Sub
            End If
        ElseIf lvInfo.GetNativeMessageResult() <> 0 Then
            GetSelectedNoteIds(lvInfo, sIds, sFolders, sMsg)
            If sIds <> "" Then
                Class5.noteModule.Delete(sIds, -1, sMsg)
            End If
            If sFolders <> "" Then
                Class5.noteModule.DeleteFolders(sFolders)
            End If
            Class5.common_0.PlaySound(WinPIM15.Common.YQSound.Delete, 1)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first find-next over a note folder: the node's own items are searched first, then each
    ''' child subtree, and the method returns False when nothing matches. A blank first child is a
    ''' placeholder, so the node is expanded to load its real children and is looked up again by
    ''' name in Class5.treeView_0. Because tn is ByRef, the caller also receives the node found by
    ''' that lookup.
    ''' </summary>
    Private Function FindNextInTreeNode(ByRef tn As TreeNode) As Boolean
        Dim child As TreeNode
        Dim i As Short
        Dim sName As String

        If tn.GetNodeCount(False) = 0 Then
            Return FindNextInNode(tn)
        End If

        child = tn.FirstNode
        If Trim(child.Text) = "" Then
            sName = tn.Name
            tn.Expand()
            tn = Class5.treeView_0.Nodes.Find(sName, True)(0)
            ' If expansion still gives no real child, the method returns False without searching
            ' the node's own items.
            If tn.GetNodeCount(False) = 0 OrElse tn.GetNodeCount(False) <= 0 OrElse Trim(tn.FirstNode.Text) = "" Then
                Exit Function
            End If
            child = tn.FirstNode
            tn.Collapse()
        End If

        If FindNextInNode(tn) Then Return True

        For i = 1 To tn.GetNodeCount(False)
            If FindNextInTreeNode(child) Then Return True
            child = child.NextNode
        Next
    End Function

    ''' <summary>
    ''' Searches the node's flat item list, which is split from its "Items" info, for the search
    ''' text, ignoring case. The number of fields per row comes from "Fields", and the matching
    ''' index is rounded down to the start of its row to build the list item name. For example, with
    ''' 3 fields a hit at index 7 selects item "_6", because 7 \ 3 * 3 = 6.
    ''' </summary>
    Private Function FindNextInNode(ByVal tn As TreeNode) As Boolean
        Dim vInfo As Object
        Dim aryItems As Object
        Dim iFields As Short
        Dim iStart As Short
        Dim i As Short
        Dim sItem As String
        Dim sFind As String

        vInfo = Class5.dbnote_0.GetInfo(tn.Text, "Fields", tn.Tag)
        aryItems = Split(vInfo, ",")
        iFields = UBound(aryItems) + 1
        vInfo = Class5.dbnote_0.GetInfo(tn.Text, "Items", tn.Tag)
        aryItems = Split(vInfo, ",")
        ' Repeating a search on the same node resumes just after the previous hit, so successive
        ' calls step through the matches.
        If treeNode_2 IsNot Nothing AndAlso treeNode_2.Name = tn.Name AndAlso short_6 >= 0 Then
            iStart = short_6 + 1
        End If

        sFind = Class5.textBox_0.Text
        For i = iStart To UBound(aryItems)
            sItem = aryItems(i)
            If InStr(1, sItem, sFind, CompareMethod.Text) <> 0 Then
                With tvInfo
                    If .SelectedNode.Text <> tn.Text Then
                        .SelectedNode = tn
                    End If
                End With
                With lvInfo
                    Class5.SelectListItem(lvInfo, tn.Name & "_" & (i \ iFields) * iFields)
                    .FocusedItem.EnsureVisible()
                End With
                treeNode_2 = tn
                short_6 = i
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' In view 11 this deletes the notes selected in the UI; in other views it deletes note int_15
    ''' and redraws the calendar only when the delete succeeds.
    ''' </summary>
    Private Sub mNoteDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mNoteDel.Click
        If Class5.CurrentView = 11 Then
            DeleteNote(sender, e)
        Else
            If Class5.noteModule.Delete(int_15, -1, "") Then
                RedrawCalendar()
            End If
        End If
    End Sub

    Private Sub mNoteOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mNoteOpen.Click
        Dim tmp As Integer

        If Class5.CurrentView = 11 Then
            Class5.ParseItemId(lvInfo.FocusedItem.Name, tmp)
            ' A note opened from the "search" node also receives the current search key.
            Class5.dbnote_0.Show(tmp, False, "", IIf(tvInfo.SelectedNode.Name = "search", Class5.SearchKey, ""))
        Else
            Class5.dbnote_0.Show(int_15, False, "", "")
        End If
    End Sub

    ''' <summary>
    ''' Toggling Checked raises Button_47_CheckedChanged, which does the actual layout work.
    ''' </summary>
    Private Sub Button_47_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_47.Activate
        Button_47.Checked = Not Button_47.Checked
    End Sub

    ''' <summary>
    ''' When bind edits are pending, calls BindWindowCheckChange on the contact database and hides
    ''' the pending-changes chunk.
    ''' </summary>
    Private Sub RemoveMouseHover_BindWindow()
        If RibbonChunk_4.Visible = False Then Exit Sub

        Class5.dbcontact_0.BindWindowCheckChange()
        RibbonChunk_4.Visible = False
    End Sub

    ''' <summary>
    ''' Does nothing unless bind edits are pending. It then asks the user: Yes saves through
    ''' SaveBindChanges, and No discards the edits by hiding the chunk.
    ''' </summary>
    Private Sub ExitBindView()
        If RibbonChunk_4.Visible = False Then Exit Sub

        If MsgBox(ResourceStrings.GetString(30404), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'Save change
            SaveBindChanges(Nothing, Nothing)
        Else
            RibbonChunk_4.Visible = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the bound preview panel to match Button_47. Note and mail views attach the
    ''' mail panel, and the other views attach the contact panel, resize the layout and show the
    ''' contact ribbon chunk.
    ''' </summary>
    Private Sub Button_47_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_47.CheckedChanged

        Select Case Class5.CurrentView
            Case 11
                ExitBindView()
                If tvInfo.SelectedNode.Name Like "C_*" Then
                    ' For notes, the preview panel is toggled only while a "C_" folder is
                    ' selected.
                    PanelPreview.Panel2Collapsed = Not Button_47.Checked
                End If

                If Button_47.Checked Then
                    RemoveMouseHover_BindWidow()
                End If
                If lvInfo.FocusedItem IsNot Nothing Then
                    ShowSelectedInfo(lvInfo.FocusedItem, False)
                End If

            Case 13
                PanelPreview.Panel2Collapsed = Not Button_47.Checked
                If Button_47.Checked Then
                    RemoveMouseHover_BindWidow()
                End If
                Class5.dbmail_0.BindPanel.Visible = Button_47.Checked
                If lvMail.FocusedItem IsNot Nothing Then
                    UpdateMailButtons(lvMail.FocusedItem.Tag, False)
                End If

            Case Else
                RemoveMouseHover_BindWindow()

                PanelPreview.Panel2Collapsed = Not Button_47.Checked
                PanelPreview_Resize(sender, e)

                InitContactPanel()
                Class5.dbcontact_0.BindPanel.Visible = Button_47.Checked

                RibbonChunk_3.Visible = Button_47.Checked

                If Button_47.Checked Then
                    BackSeachToComm()
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Panel2.Tag records which panel is attached, so the contact panel is re-parented only when
    ''' switching from another panel. RemoveMouseHover_BindWidow sets the tag to "Mail".
    ''' </summary>
    Private Sub InitContactPanel()

        If PanelPreview.Panel2.Tag <> "Contact" Then
            PanelPreview.Panel2.Tag = "Contact"
            Class5.dbcontact_0.BindContacts().Parent = PanelPreview.Panel2
        End If
    End Sub

    ''' <summary>
    ''' Attaches the mail bind panel to the preview area, re-parenting it only when the tag shows
    ''' another panel was attached.
    ''' </summary>
    Private Sub RemoveMouseHover_BindWidow()
        If PanelPreview.Panel2.Tag <> "Mail" Then
            PanelPreview.Panel2.Tag = "Mail"
            Class5.dbmail_0.BindMail().Parent = PanelPreview.Panel2
        End If
    End Sub

    ''' <summary>
    ''' Shows a contact in the bind panel. The first time the chunk appears, Button_31 is selected
    ''' as the only checked button of the four; afterwards Button_31 is checked again whenever none
    ''' of them is. The search key is passed only while the "search" node is selected.
    ''' </summary>
    Private Sub ShowBindWindow(ByVal ID As Integer, ByVal button_53 As Divelements.SandRibbon.Button)
        InitContactPanel()

        If RibbonChunk_3.Visible = False Then
            RibbonChunk_3.Visible = True
            Button_31.Checked = True
            Button_4.Checked = False
            Button_3.Checked = False
            Button_2.Checked = False
        End If
        If Button_4.Checked = False And Button_3.Checked = False And Button_2.Checked = False And Button_31.Checked = False Then Button_31.Checked = True
        Class5.dbcontact_0.ShowInBindWindow(ID, button_53, IIf(tvTreeView.SelectedNode.Name = "search", Class5.SearchKey, ""))
        RibbonChunk_4.Visible = False
    End Sub

    Private Sub ShowMailInBindWindow(ByVal ID As Integer, ByVal sShowBody As Boolean)
        ' The folder path stays empty for the search node, or when no mail node is selected.
        Dim currTreeNode As String = vbNullString

        RemoveMouseHover_BindWidow()

        If Not tvMail.SelectedNode Is Nothing Then
            If tvMail.SelectedNode.Name = "search" Then
            Else
                currTreeNode = Class5.mailModule.GetSelectedFolderPath()
            End If
        End If

        Dim s As String = Class5.dbmail_0.ShowInBindWindow(ID, sShowBody, Class5.SearchKey, currTreeNode)

        RibbonChunk_4.Visible = False
        If s = "" Then Exit Sub

        ' A numeric result that converts to True starts the mark-read timer when the Mail
        ' "MarkRead" setting is on. With the default MarkReadTime of 5 the interval is 5000 ms,
        ' and disabling before enabling restarts the countdown for this ID.
        If IsNumeric(s) Then
            If CBool(s) Then
                If CBool(Class5.smethod_86("Mail", "MarkRead", 1)) Then
                    TimerMail.Interval = CDbl(Class5.smethod_86("Mail", "MarkReadTime", 5)) * 1000
                    TimerMail.Enabled = False
                    TimerMail.Tag = ID
                    TimerMail.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub MenuItem_65_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_65.Activate
        PanelPreview.Orientation = System.Windows.Forms.Orientation.Horizontal
    End Sub

    Private Sub MenuItem_64_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_64.Activate
        PanelPreview.Orientation = System.Windows.Forms.Orientation.Vertical
    End Sub

    Private Sub NoteItemMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles NoteItemMenu.Opening
        Dim itmTmp As Integer

        ' While mNoteOpen's text is still numeric, the menu captions are loaded from resources.
        If IsNumeric(mNoteOpen.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(NoteItemMenu)
        End If

        mNoteCut.Visible = Class5.CurrentView = 11
        mNoteMove.Visible = Class5.CurrentView = 11
        mNoteShortcut.Visible = Class5.CurrentView = 11
        mNoteClipSep.Visible = Class5.CurrentView = 11

        If Class5.CurrentView <> 11 Then
            itmTmp = int_15
        Else
            Class5.ParseItemId(lvInfo.FocusedItem.Name, itmTmp)
        End If

        ' The note is int_15 outside view 11 or the focused list item in view 11. The contacts
        ' entry and its separator are shown only when that note's Contacts field is non-empty.
        Class5.noteModule.LoadChildren(itmTmp)
        mNoteContacts.Visible = Class5.noteModule.GetFieldByCol(WinPIM15.DBNote.NoteFields.Contacts) <> ""
        mNoteContactsSep.Visible = Class5.noteModule.GetFieldByCol(WinPIM15.DBNote.NoteFields.Contacts) <> ""
    End Sub

    ''' <summary>
    ''' The pending-changes chunk is hidden before saving and shown again if SaveBingChanges reports
    ''' failure, so a failed save keeps the edits pending. Nothing happens in read-only mode.
    ''' </summary>
    Private Sub SaveBindChanges(ByVal sender As Object, ByVal e As System.EventArgs)
        If Class5.IsReadOnlyMode() Then Exit Sub

        RibbonChunk_4.Visible = False

        If Not Class5.dbmail_0.SaveBingChanges() Then
            RibbonChunk_4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Discards bind edits by clearing the mail bind panel's Tag, then redraws the preview of the
    ''' focused note.
    ''' </summary>
    Private Sub CancelBindChanges(ByVal sender As Object, ByVal e As System.EventArgs)

        Class5.dbmail_0.BindPanel.Tag = ""
        RibbonChunk_4.Visible = False
        ShowSelectedInfo(lvInfo.FocusedItem, False)
    End Sub

End Class
End Namespace

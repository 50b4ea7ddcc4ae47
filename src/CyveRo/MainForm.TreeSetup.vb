' Builds and refreshes the main form's navigation trees, the letter strip and the window title,
' and adds or removes indexes on a database's Main table. BuildTree runs once until
' InitializeState clears the _treeBuilt flag. LoadDiaryNodes and LoadTagNodes bring the diary and
' tag branches of tvInfo into line with a hashtable: nodes the table lacks are removed, and
' missing ones are added. PopulateLetterGroups empties the main list on every call but fills
' CanvasView with "#" and A–Z only the first time.
Namespace CyveRo
    Partial Friend Class MainForm
        Inherits Divelements.SandRibbon.RibbonForm

        Public WithEvents lvListView As SortableListView
        Public WithEvents tvTreeView As CountedTreeView
        Public WithEvents tvInfo As CountedTreeView
        Friend WithEvents Ribbon As Divelements.SandRibbon.RibbonManager
        Public WithEvents ContactToolTip As ToolTip

        ''' <summary>
        ''' InitializeState resets this and the private load flags below to False.
        ''' </summary>
        Public IsLocked As Boolean
        Private _diaryLoaded As Boolean
        Private _planInitialized As Boolean
        Private _ribbonReady As Boolean
        Private _contactsLoaded As Boolean
        Private _appointmentsLoaded As Boolean
        ''' <summary>
        ''' Set only at the end of BuildTree, so a run that throws before then is repeated on the
        ''' next call.
        ''' </summary>
        Private _treeBuilt As Boolean

        Friend WithEvents CanvasView As SortableListView

        Friend WithEvents ListGroupMenuItem As Divelements.SandRibbon.MenuItem

        ''' <summary>
        ''' Table keys of length 8 become month nodes under a parent keyed by the key's first six
        ''' characters, which sits under "S_". Table values must convert with CDate. Because of On
        ''' Error Resume Next, a failing statement is skipped and the loop continues.
        ''' </summary>
        Private Sub LoadDiaryNodes(ByVal Table As Hashtable)
            ' The default of 1 means the diary branch is shown unless the setting is stored as
            ' false.
            If AppState.ReadSetting("Memo", "ShowDiary", 1) = False Then
                Exit Sub
            End If
            Dim aN = tvInfo.Nodes("S_")
            aN.Text = ResourceStrings.GetString(30112)
            On Error Resume Next
            Dim Memos As New Collection
            AppState.MhtBuilder.GetAllNodes(tvInfo.Nodes("S_").Nodes, Memos)
            ' Counts down while removing tree nodes whose name is not a table key. The removed
            ' nodes stay in Memos, so the Contains test below still finds them.
            For j = Memos.Count To 1 Step -1
                If (Not Table.ContainsKey(Memos(j).Name)) Then Memos(j).Remove()
            Next
            Dim tn As TreeNode
            For Each x In Table.Keys
                If x.Length = 8 Then
                    If Memos.Contains(x) Then
                        ' Find searches the whole of tvInfo, not only "S_", so a node elsewhere
                        ' with the same key would be renamed instead.
                        With tvInfo.Nodes.Find(x.Substring(0, 6), True)(0)
                            .Text = CDate(Table(x)).Year & ResourceStrings.GetString(10701)
                        End With
                        With tvInfo.Nodes.Find(x, True)(0)
                            .Text = CDate(Table(x)).ToString("MMM")
                        End With
                    Else
                        ' A parent is created only when no node with the six-character key exists
                        ' yet. Otherwise the existing node is reused and its year text refreshed.
                        If tvInfo.Nodes.Find(x.Substring(0, 6), True).Length = 0 Then
                            tn = aN.Nodes.Add(x.Substring(0, 6), CDate(Table(x)).Year & ResourceStrings.GetString(10701))
                        Else
                            tn = tvInfo.Nodes.Find(x.Substring(0, 6), True)(0)
                            tn.Text = CDate(Table(x)).Year & ResourceStrings.GetString(10701)
                        End If
                        With tn.Nodes.Add(x, CDate(Table(x)).ToString("MMM"))
                            .Tag = Table(x)
                        End With
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Table maps each tag key to "name,count", and each value must contain a comma. The table
        ''' is changed: matched entries are removed, and whatever is left is added as new nodes. For
        ''' "Work,12", InStr returns 5, so the name is Substring(0, 4) = "Work" and the count is
        ''' Substring(5) = "12". Outside network mode the text is "Work (12)".
        ''' </summary>
        Private Sub LoadTagNodes(ByVal Table As Hashtable, ByVal Count As Integer)
            If AppState.ReadSetting("Memo", "ShowTag", 1) = False Then
                Exit Sub
            End If
            Dim tn = tvInfo.Nodes("T_")
            ' Count And Not IsNetworkMode is a bitwise And with -1 or 0, so the total is shown
            ' only when Count is nonzero and network mode is off.
            If Count And Not AppState.IsNetworkMode Then tn.Text = ResourceStrings.GetString(33028) & " (" & Count & ")" Else tn.Text = ResourceStrings.GetString(33028)
            Dim ntn As TreeNode = tn.FirstNode
            Dim nextNode As TreeNode
            Do While ntn IsNot Nothing
                ' The next sibling is taken before ntn may be removed, since a removed node no
                ' longer links to its siblings.
                nextNode = ntn.NextNode
                ' Child names carry a "T_" prefix, and Substring(2) strips it to get the table
                ' key.
                If Table.ContainsKey(ntn.Name.Substring(2)) Then
                    Dim vl As String = Table(ntn.Name.Substring(2))
                    Dim p As Short = InStr(vl, ",")
                    If Not AppState.IsNetworkMode Then
                        ntn.Text = vl.Substring(0, p - 1) & " (" & CInt(vl.Substring(p)) & ")"
                    Else
                        ntn.Text = vl.Substring(0, p - 1)
                    End If
                    Table.Remove(ntn.Name.Substring(2))
                Else
                    ntn.Remove()
                End If
                ntn = nextNode
            Loop
            For Each vl As String In Table.Values
                Dim p As Short = InStr(vl, ",")
                If Not AppState.IsNetworkMode Then
                    ' New nodes are named from the text before the comma, so a later call matches
                    ' them only if that text equals the table key.
                    tn.Nodes.Add("T_" & vl.Substring(0, p - 1), vl.Substring(0, p - 1) & " (" & CInt(vl.Substring(p)) & ")")
                Else
                    tn.Nodes.Add("T_" & vl.Substring(0, p - 1), vl.Substring(0, p - 1))
                End If
            Next
        End Sub

        ''' <summary>
        ''' New_db is late-bound. The index list is searched for names wrapped in ChrW(1), so
        ''' "idxEnd" cannot match inside a longer name. Under On Error Resume Next, a failing
        ''' statement is skipped. Read-only databases are left untouched.
        ''' </summary>
        Private Sub EnsureIndexes(ByVal New_db)
            On Error Resume Next
            If AppState.IsReadOnlyDatabase = False Then
                Dim r As String = New_db.Query("PRAGMA index_list(Main)")
                ' These three indexes are dropped whenever they are listed.
                If InStr(r, ChrW(1) & "idxCreator" & ChrW(1)) <> 0 Then New_db.Execute("drop index IF EXISTS idxCreator")
                If InStr(r, ChrW(1) & "idxReadAccess" & ChrW(1)) <> 0 Then New_db.Execute("drop index IF EXISTS idxReadAccess")
                If InStr(r, ChrW(1) & "idxModifyAccess" & ChrW(1)) <> 0 Then New_db.Execute("drop index IF EXISTS idxModifyAccess")
                If InStr(r, ChrW(1) & "idxDeletedTime" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxDeletedTime on Main(DeletedTime)")
                If InStr(r, ChrW(1) & "idxCategories" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxCategories on Main(Categories)")
                ' Every type except DBAppointment gets Parent and Type indexes.
                If TypeName(New_db) <> "DBAppointment" Then
                    If InStr(r, ChrW(1) & "idxParent" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxParent on Main(Parent)")
                    If InStr(r, ChrW(1) & "idxType" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxType on Main(Type)")
                End If
                ' Non-contact types get Contacts, Start and End indexes. Appointments stop there.
                ' Other types also get Status and DateCompleted and then exit, so only DBContact
                ' reaches the email, TaskTag and MapList indexes below.
                If New_db.GetType().Name <> "DBContact" Then
                    If InStr(r, ChrW(1) & "idxContacts" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxContacts on Main(Contacts)")
                    If InStr(r, ChrW(1) & "idxStart" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxStart on Main(Start)")
                    If InStr(r, ChrW(1) & "idxEnd" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxEnd on Main(End)")
                    If TypeName(New_db) = "DBAppointment" Then Exit Sub
                    If InStr(r, ChrW(1) & "idxStatus" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxStatus on Main(Status)")
                    If InStr(r, ChrW(1) & "idxDateCompleted" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxDateCompleted on Main(DateCompleted)")
                    Exit Sub
                End If
                If InStr(r, ChrW(1) & "idxEmailAddress" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxEmailAddress on Main(EmailAddress)")
                If InStr(r, ChrW(1) & "idxEmail2Address" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxEmail2Address on Main(Email2Address)")
                If InStr(r, ChrW(1) & "idxTaskTag" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxTaskTag on Main(TaskTag)")
                If InStr(r, ChrW(1) & "idxMapList" & ChrW(1)) = 0 Then New_db.Execute("create index IF NOT EXISTS idxMapList on Main(MapList)")
            End If
        End Sub

        ''' <summary>
        ''' Builds the contact tree with a "C_0" root (Tag = integer 0) holding a "C_1" child (Tag =
        ''' string "1"), plus top-level "Recent" and "search" nodes. It then calls RebuildFolderTree
        ''' and restores the last selected node.
        ''' </summary>
        Private Sub BuildTree()
            If _treeBuilt = True Then
                Exit Sub
            End If
            tvTreeView.Dock = System.Windows.Forms.DockStyle.Fill
            tvTreeView.TreeViewNodeSorter = New CyveRo16.TreeViewSorter
            tvTreeView.Nodes.Clear()
            Dim vr As TreeNode
            vr = tvTreeView.Nodes.Add("C_0", ResourceStrings.GetString(30214), "CONTACT", "CONTACT")
            vr.Tag = 0
            vr.Expand()
            vr = tvTreeView.Nodes.Add("Recent", ResourceStrings.GetString(50073), "AContactsRecent", "AContactsRecent")
            vr.Tag = "Recent"
            vr = tvTreeView.Nodes("C_0").Nodes.Add("C_1", "", "CONTACT", "CONTACT")
            vr.Tag = CStr(1)
            vr = tvTreeView.Nodes.Add("search", ResourceStrings.GetString(60009), "ZSearch", "ZSearch")
            vr.Tag = ""
            RebuildFolderTree()
            Dim ks As String = AppState.ReadSetting("Contact", "SelectedNodeKey", "")
            ' A saved key that is empty, or no longer found anywhere in the tree, falls back to
            ' the "C_0" root.
            If (ks <> "") AndAlso tvTreeView.Nodes.Find(ks, True).Length > 0 Then
                tvTreeView.SelectedNode = tvTreeView.Nodes.Find(ks, True)(0)
            Else
                tvTreeView.SelectedNode = tvTreeView.Nodes("C_0")
            End If
            If AppState.ReadSetting("ListView", "ToolTips", True) Then
                ' A non-empty tooltip string turns the list tooltip on, and an empty one turns it
                ' off.
                ContactToolTip.SetToolTip(lvListView, " ")
            Else
                ContactToolTip.SetToolTip(lvListView, "")
            End If
            ' In network mode the stored setting is forced to 0 before being read, so the grouping
            ' menu item always ends up unchecked there.
            If AppState.IsNetworkMode Then AppState.WriteSetting("Contact", "ListGroup", 0)
            ListGroupMenuItem.Checked = AppState.ReadSetting("Contact", "ListGroup", 1)
            _treeBuilt = True
        End Sub

        ''' <summary>
        ''' Refreshes field captions and then resets the list and letter strip.
        ''' </summary>
        Private Sub RefreshView2()
            AppState.FieldCaptions.GetFieldCaption()
            PopulateLetterGroups()
        End Sub

        Private Sub ResetListView()
            ' Clearing is wrapped in a batch update so the list repaints once.
            lvListView.BeginBatchUpdate()
            lvListView.ClearItems()
            lvListView.EndBatchUpdate()
        End Sub

        ''' <summary>
        ''' The early exit on a non-empty CanvasView keeps repeat calls from adding the 27 letter
        ''' items again, so its colour and width are also set only once.
        ''' </summary>
        Private Sub PopulateLetterGroups()
            On Error Resume Next
            ResetListView()
            With lvListView
                .GridLines = AppState.ReadSetting("ListView", "GridLines", False)
            End With
            If CanvasView.Items.Count Then Exit Sub
            CanvasView.Items.Add("#")
            For i = Asc("A") To Asc("Z")
                CanvasView.Items.Add(Chr(i))
            Next
            CanvasView.BackColor = Ribbon.Renderer.ColorTable.ScrollButtonDisabledBackground
            CanvasView.Columns(0).Width = CanvasView.Width
        End Sub

        Public Sub UpdateTitle()
            Dim vt As String
            ' If neither mode applies, vt stays Nothing, which concatenation treats as an empty
            ' string.
            If AppState.IsNetworkMode Then
                vt = ResourceStrings.GetString(22413) & " - "
            ElseIf AppState.IsPortableMode Then
                vt = ResourceStrings.GetString(20106) & " - "
            End If
            vt = vt & AppState.AppTitle & IIf(AppState.IsRegistered, "", "(" & ResourceStrings.GetString(21119) & ")")
            ' Only views 7 and 9 add a suffix to the title.
            Select Case AppState.CurrentView
                Case 7
                    vt = vt & " - " & ResourceStrings.GetString(30111)
                Case 9
                    vt = vt & " - " & ResourceStrings.GetString(30113)
            End Select
            Me.Text = vt
        End Sub

        ''' <summary>
        ''' Reads the registered name from "Name75", falling back to "Name71". If no character of
        ''' the name gives a negative Asc code, the name may be prefixed. The prefix is the third
        ''' character of resource string 2000, or "@" if that string is two characters or shorter.
        ''' Either way, this happens only when that string's first character gives a negative code.
        ''' </summary>
        Private Sub ValidateRegistration()
            Dim valid As Boolean
            AppState.RegisteredName = AppState.GetRegistryValue("CyveRo", "Register6", "Name75", "")
            If AppState.RegisteredName = "" Then
                AppState.RegisteredName = AppState.GetRegistryValue("CyveRo", "Register6", "Name71", "")
            End If
            If AppState.RegisteredName <> "" Then
                For h As Short = 1 To Len(AppState.RegisteredName)
                    If Asc(Mid(AppState.RegisteredName, h, 1)) < 0 Then valid = True : Exit For
                Next
                If valid = False Then
                    Dim s = ResourceStrings.GetString(2000)
                    If Asc(Strings.Left(s, 1)) < 0 Then
                        If Len(s) > 2 Then
                            AppState.RegisteredName = Mid(s, 3, 1) & AppState.RegisteredName
                        Else
                            AppState.RegisteredName = "@" & AppState.RegisteredName
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Clears all load flags so that BuildTree and the other guarded steps run again, and sets
        ''' CurrentView to -1.
        ''' </summary>
        Public Sub InitializeState()
            _diaryLoaded = False
            _treeBuilt = False
            _planInitialized = False
            IsLocked = False
            _ribbonReady = False
            _contactsLoaded = False
            _appointmentsLoaded = False
            AppState.CurrentView = -1
            Dim xl As Short = ResolveViewMode()
            If xl <= 6 Then
                xl = AppState.ReadSetting("ListView", "ViewMode", "1")
            End If

        End Sub

    End Class
End Namespace

Imports System.Windows.Forms
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>The contact jobs through the main window: contacts, folders, the recycle bin, relations, columns and views.</summary>
Public Class ContactJobsTests

    ' The main window on a module (a ribbon tab: method_15 selects it, its change comes back to method_15).
    Private Shared Function Open(ByVal view As Short) As frmMain
        Dim main As frmMain = ProgramSession.Main()
        ' The language the start (method_46) sets; the tab change does nothing without one.
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", view)
        Return main
    End Function

    ' The main window on the contacts module, its root folder selected.
    Private Shared Function Contacts() As frmMain
        Dim main As frmMain = Open(1)
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        ' The list's selection is read from its window (Mono has none before it is made).
        main.lvListView.Handle.ToInt32()
        ' The window is not shown, so selecting the node raised no AfterSelect: the list is filled as it does.
        ProgramSession.Invoke(main, "RefreshContactList")
        Return main
    End Function

    ' A contact made with the ribbon's new contact button and its window's Save; its row selected.
    Private Shared Function AddContact(ByVal main As frmMain, ByVal name As String, Optional ByVal company As String = "") As ListViewItem
        ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
        Dim w As ItemWindow = LastWindow()
        w.Box(DBContact.ContactFields.FullName).Text = name
        w.Box(DBContact.ContactFields.Company).Text = company
        Dim item As ListViewItem = main.lvListView.Items("C_" & w.Save())
        w.Close()
        For Each row As ListViewItem In main.lvListView.Items
            row.Selected = row Is item
        Next
        item.Focused = True
        Return item
    End Function

    <Fact>
    Public Sub ContactIsCreatedOpenedEditedInPlaceAndShownOnItsTabs()
        Dim main As frmMain = Contacts()
        Dim item As ListViewItem = AddContact(main, "Ann Lee")
        Dim id As Integer = CInt(Mid(item.Name, 3))
        Assert.Equal("Ann Lee", item.Text)

        ' A double click on the row opens the contact.
        Dim p As Drawing.Point = item.Bounds.Location + New Drawing.Size(3, 3)
        ProgramSession.Invoke(main, "lvListView_MouseDown", main.lvListView, New MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0))
        Assert.Equal(id, LastWindow().ID)
        LastWindow().Close()

        ' A click shows it in the reading pane; an edit there shows Save, which writes it.
        ProgramSession.Invoke(main, "ShowItemPreview", item)
        Dim pane As ItemWindow = Class5.dbcontact_0.BindPanel
        pane.Box(DBContact.ContactFields.FullName).Text = "Ann Stone"
        Assert.True(main.RibbonChunk_4.Visible)
        ProgramSession.Invoke(main, "Button_5_Activate", main.Button_5, EventArgs.Empty)
        Assert.False(main.RibbonChunk_4.Visible)
        Assert.Equal("Ann Stone", Class5.dbcontact_0.Query("select FullName from main where ROWID=" & id))
        Assert.Equal("Ann Stone", item.Text)

        ' The details tab of the pane.
        ProgramSession.Invoke(main, "Button_3_Activate", main.Button_3, EventArgs.Empty)
        Assert.True(main.Button_3.Checked)
        Assert.Equal(1, pane.Controls.OfType(Of TabControl)().Single().SelectedIndex)
    End Sub

    <Fact>
    Public Sub ContactEditedInTheReadingPaneIsSavedWithCtrlS()
        Dim main As frmMain = Contacts()
        Dim item As ListViewItem = AddContact(main, "Dee Ash")
        ProgramSession.Invoke(main, "ShowItemPreview", item)
        Class5.dbcontact_0.BindPanel.Box(DBContact.ContactFields.FullName).Text = "Dee Oak"
        Assert.True(main.Button_47.Checked)
        ' Ctrl+S as the window's key filter gets it: Ctrl down, S down, the character 19, S up.
        For Each key As Integer() In {New Integer() {256, 17}, New Integer() {256, 83}, New Integer() {258, 19}, New Integer() {257, 83}}
            main.PreFilterMessage(Message.Create(IntPtr.Zero, key(0), New IntPtr(key(1)), IntPtr.Zero))
        Next
        Assert.False(main.RibbonChunk_4.Visible)
        Assert.Equal("Dee Oak", Class5.dbcontact_0.Query("select FullName from main where ROWID=" & Mid(item.Name, 3)))
    End Sub

    <Fact>
    Public Sub NewContactOfTheSameCompanyAndItemsLinkedToAContact()
        Dim main As frmMain = Contacts()
        Dim item As ListViewItem = AddContact(main, "Bob Ray", "Acme")
        ProgramSession.Invoke(main, "mCreateSameCompany_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Acme", LastWindow().Value(DBContact.ContactFields.Company))
        LastWindow().Close()

        ' An appointment, a task and a note that name the contact.
        Dim uid As String = Class5.dbcontact_0.Query("select UID from main where ROWID=" & Mid(item.Name, 3))
        For Each handler As String In {"mCreateAppointment_Click", "mCreateTask_Click", "mCreateNote_Click"}
            ProgramSession.Invoke(main, handler, Nothing, EventArgs.Empty)
            Dim w As ItemWindow = LastWindow()
            w.Save()
            w.Close()
            Assert.Equal(uid, w.DB.Query("select Contacts from main where ROWID=" & w.ID))
        Next
    End Sub

    <Fact>
    Public Sub FolderIsCreatedRenamedAndTakesAContactCutFromTheList()
        Dim main As frmMain = Contacts()
        ProgramSession.Invoke(main, "Button_1_Activate", main.Button_1, EventArgs.Empty)
        Dim folder As TreeNode = main.tvTreeView.SelectedNode
        Dim folderId As Integer = CInt(folder.Tag)
        Assert.Same(main.tvTreeView.Nodes("C_0"), folder.Parent)
        ProgramSession.Invoke(main, "tvTreeView_AfterLabelEdit", main.tvTreeView, New NodeLabelEditEventArgs(folder, "Friends"))
        Assert.Equal("Friends" & ChrW(1) & "9", Class5.dbcontact_0.Query("select FullName,Type from main where ROWID=" & folderId))
        ' A contact added to a folder whose name holds " (" counts up the count at its end.
        Dim named As New TreeNode("Home (old) (3)")
        ProgramSession.Invoke(main, "TreeNodeText", named, CShort(1))
        Assert.Equal("Home (old) (4)", named.Text)
        ' A folder in it.
        ProgramSession.Invoke(main, "Button_1_Activate", main.Button_1, EventArgs.Empty)
        Assert.Same(folder, main.tvTreeView.SelectedNode.Parent)
        Assert.Equal(CStr(folderId), Class5.dbcontact_0.Query("select Parent from main where ROWID=" & CInt(main.tvTreeView.SelectedNode.Tag)))

        ' A contact of the root cut and pasted into the folder moves there.
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        ProgramSession.Invoke(main, "RefreshContactList")
        Dim item As ListViewItem = AddContact(main, "Cy Young")
        ProgramSession.Invoke(main, "mContactCut_Click", Nothing, EventArgs.Empty)
        main.tvTreeView.SelectedNode = folder
        ProgramSession.Invoke(main, "mFolderPaste_Click", Nothing, EventArgs.Empty)
        Assert.Equal(CStr(folderId), Class5.dbcontact_0.Query("select Parent from main where ROWID=" & Mid(item.Name, 3)))
        ProgramSession.Invoke(main, "RefreshContactList")
        Assert.Equal({item.Name}, main.lvListView.Items.Cast(Of ListViewItem)().Select(Function(row) row.Name).ToArray())
        ' Another one moved there with the row menu's Move, the folder picked in its chooser and OK.
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        ProgramSession.Invoke(main, "RefreshContactList")
        item = AddContact(main, "Di Moss")
        Dim pick As EventHandler = Nothing
        pick = Sub()
                   Dim chooser As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Controls.OfType(Of TreeView)().Any())
                   If chooser Is Nothing Then Return
                   RemoveHandler Application.Idle, pick
                   Dim tree As TreeView = chooser.Controls.OfType(Of TreeView)().Single()
                   tree.SelectedNode = tree.Nodes.Find("Friends", True).Single()
                   chooser.AcceptButton.PerformClick()
               End Sub
        AddHandler Application.Idle, pick
        ProgramSession.Invoke(main, "mContactMove_Click", Nothing, EventArgs.Empty)
        Assert.Equal(CStr(folderId), Class5.dbcontact_0.Query("select Parent from main where ROWID=" & Mid(item.Name, 3)))

        ' A note folder.
        Open(11)
        main.tvInfo.SelectedNode = main.tvInfo.Nodes("C_0")
        ProgramSession.Invoke(main, "Button_1_Activate", main.Button_1, EventArgs.Empty)
        folder = main.tvInfo.SelectedNode
        Assert.Same(main.tvInfo.Nodes("C_0"), folder.Parent)
        Assert.Equal("9" & ChrW(1) & "1", Class5.dbnote_0.Query("select Type,Parent from main where ROWID=" & CInt(folder.Tag)))
    End Sub

    <Fact>
    Public Sub ContactGoesToTheRecycleBinComesBackAndIsDeletedPermanently()
        Dim main As frmMain = Contacts()
        ' Without the recycle bin menu's confirmation (Setting\RecycleConfirm), no question is asked.
        Class5.smethod_87("Setting", "RecycleConfirm", False)
        Dim item As ListViewItem = AddContact(main, "Dee Fox")
        Dim id As String = Mid(item.Name, 3)
        ProgramSession.Invoke(main, "Button_42_Activate", main.Button_42, EventArgs.Empty)
        Assert.False(main.lvListView.Items.ContainsKey(item.Name))
        Assert.NotEqual("", Class5.dbcontact_0.Query("select DeletedTime from main where ROWID=" & id))

        ' The recycle bin window lists it; its Restore brings it back.
        ProgramSession.Invoke(main, "Button_27_Activate", main.Button_27, EventArgs.Empty)
        Dim bin As frmFinder = My.Forms.frmFinder
        Dim row As ListViewItem = bin.lvReport.Items.Cast(Of ListViewItem)().Single(Function(r) r.Text = "Dee Fox")
        row.Selected = True
        ProgramSession.Invoke(bin, "mRecycle_Click", Nothing, EventArgs.Empty)
        bin.Close()
        Assert.Equal("", Class5.dbcontact_0.Query("select DeletedTime from main where ROWID=" & id))
        Assert.True(main.lvListView.Items.ContainsKey(item.Name))

        ' Delete permanently (the recycle bin menu's second item).
        ProgramSession.Invoke(main, "RefreshContactList")
        AddContact(main, "Eve Gray")
        Dim other As String = Mid(main.lvListView.FocusedItem.Name, 3)
        ProgramSession.Invoke(main, "MenuItem_70_Activate", Nothing, EventArgs.Empty)
        Assert.Equal("", Class5.dbcontact_0.Query("select ROWID from main where ROWID=" & other))
        Assert.False(Class5.bSpecialMode)
    End Sub

    <Fact>
    Public Sub RelationsOfAContactListTheItemsLinkedToIt()
        Dim main As frmMain = Contacts()
        AddContact(main, "Gil Hart")
        ProgramSession.Invoke(main, "mCreateTask_Click", Nothing, EventArgs.Empty)
        Dim task As ItemWindow = LastWindow()
        task.Value(DBTask.TaskFields.Subject) = "Call Gil"
        task.Save()
        task.Close()

        ProgramSession.Invoke(main, "Button_30_Activate", main.Button_30, EventArgs.Empty)
        Dim relations As Form = Application.OpenForms.Cast(Of Form)().Last()
        Dim rows As ListView = relations.Controls.OfType(Of ListView)().Single()
        Assert.Equal({"Call Gil"}, rows.Items.Cast(Of ListViewItem)().Select(Function(row) row.Text).ToArray())
        Assert.Equal({Language.GetString(21921), Language.GetString(21929)}, rows.Columns.Cast(Of ColumnHeader)().Select(Function(column) column.Text).ToArray())
        relations.Close()
    End Sub

    <Fact>
    Public Sub ListColumnsAreChosenInTheFieldsDialogFromTheMenuOverTheListHeader()
        ' The Fields menu opens over the list's header, not over its rows.
        Dim main As frmMain = Contacts()
        AddContact(main, "Ida Kerr")
        Dim header As Boolean
        For Each y As Integer In {3, main.lvListView.TopItem.Bounds.Bottom - 2}
            Cursor.Position = main.lvListView.PointToScreen(New Drawing.Point(20, y))
            Dim e As New System.ComponentModel.CancelEventArgs
            ProgramSession.Invoke(main, "FieldsMenu_Opening", main.FieldsMenu, e)
            Assert.Equal(header, e.Cancel)
            header = True
        Next

        ' The task list's columns: % is added in frmFields.
        main = Open(9)
        Dim saved As String = Class5.smethod_86("Task", "ListFields", "")
        Dim dialog As New frmFields
        dialog.Show()
        dialog.lstSource.Items.Cast(Of ListViewItem)().Single(Function(field) field.Text = "%").Checked = True
        dialog._cmdAdd_0.PerformClick()
        dialog.cmdOK.PerformClick()
        Assert.Contains("%", main.lvTask.Columns.Cast(Of ColumnHeader)().Select(Function(column) column.Text))
        Assert.EndsWith(",10", CStr(Class5.smethod_86("Task", "ListFields", "")))
        ' With every field taken off, the dialog opens again with none chosen.
        dialog = New frmFields
        dialog.Show()
        dialog._cmdRemove_1.PerformClick()
        dialog.cmdOK.PerformClick()
        dialog = New frmFields
        ProgramSession.Invoke(dialog, "frmFields_Load", dialog, EventArgs.Empty)
        Assert.Equal(0, dialog.lstDesc.Items.Count)
        dialog.Dispose()
        Class5.smethod_87("Task", "ListFields", saved)
        Class5.taskModule.ResetColumns()
    End Sub

    <Fact>
    Public Sub ListViewsReadingPaneAndSkinOfTheMainWindow()
        ' The new-items chunk and the views chunk go with the module shown, from notes back to contacts.
        Open(11)
        Dim main As frmMain = Contacts()
        Assert.Contains(main.RibbonChunk_0, main.TabContacts.Chunks)
        Assert.Contains(main.RibbonChunk_14, main.TabContacts.Chunks)
        Assert.DoesNotContain(main.RibbonChunk_0, main.TabNote.Chunks)

        ProgramSession.Invoke(main, "Button_45_Activate", main.Button_45, EventArgs.Empty)
        Assert.Equal(View.LargeIcon, main.lvListView.View)
        ProgramSession.Invoke(main, "Button_46_Activate", main.Button_46, EventArgs.Empty)
        Assert.Equal(View.Details, main.lvListView.View)

        ' The index beside the list, kept in Contact\ListGroup.
        Dim grouped As Boolean = main.MenuItem_71.Checked
        ProgramSession.Invoke(main, "MenuItem_71_Activate", main.MenuItem_71, EventArgs.Empty)
        Assert.Equal(Not grouped, main.lvListView.ShowGroups)
        Assert.Equal(Not grouped, CBool(Class5.smethod_86("Contact", "ListGroup", grouped)))
        ProgramSession.Invoke(main, "MenuItem_71_Activate", main.MenuItem_71, EventArgs.Empty)
        ' A letter of the index goes to the first contact it begins.
        AddContact(main, "Abe Ames")
        AddContact(main, "Zoe Zane")
        main.lvNav.Handle.ToInt32()
        ' The window is not laid out (no program folder in this session): the list gets a size.
        main.lvListView.Size = New Drawing.Size(400, 300)
        main.lvNav.Items.Cast(Of ListViewItem)().Single(Function(letter) letter.Text = "A").Selected = True
        ProgramSession.Invoke(main, "lvNav_MouseClick", main.lvNav, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.StartsWith("A", main.lvListView.FocusedItem.Text)
        ' The reading pane opens on the brief card (Button_31), as the module shows it first.
        main.RibbonChunk_3.Visible = False
        ProgramSession.Invoke(main, "ShowItemPreview", main.lvListView.FocusedItem)
        Assert.True(main.Button_31.Checked)
        Dim card As TabControl = Class5.dbcontact_0.BindPanel.Controls.OfType(Of TabControl)().Single()
        Assert.Equal(3, card.SelectedIndex)
        Assert.StartsWith(main.lvListView.FocusedItem.Text, card.SelectedTab.Controls(0).Text)

        ' The reading pane off and on again, at the right and at the bottom; the recycle bin's
        ' confirmation is another setting.
        Dim confirm As String = CStr(Class5.smethod_86("Setting", "RecycleConfirm", 1))
        For Each shown As Boolean In {False, True}
            ProgramSession.Invoke(main, "Button_47_Activate", main.Button_47, EventArgs.Empty)
            Assert.Equal(Not shown, main.PanelPreview.Panel2Collapsed)
            Assert.Equal(confirm, CStr(Class5.smethod_86("Setting", "RecycleConfirm", 1)))
        Next
        ProgramSession.Invoke(main, "MenuItem_64_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(Orientation.Vertical, main.PanelPreview.Orientation)
        ProgramSession.Invoke(main, "MenuItem_65_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(Orientation.Horizontal, main.PanelPreview.Orientation)

        ' The next skin, which the main window takes again when it starts.
        ProgramSession.Invoke(main, "Button_25_Activate", main.Button_25, EventArgs.Empty)
        Dim skin As Integer = main.RibbonManager_0.Renderer.ColorScheme
        Assert.Equal(CStr(skin), CStr(Class5.smethod_86("Setting", "ColorScheme", "")))
        main.RibbonManager_0.Renderer.ColorScheme = 0
        ProgramSession.Invoke(main, "method_9", True)
        Assert.Equal(skin, CInt(main.RibbonManager_0.Renderer.ColorScheme))
    End Sub
    <Fact>
    Public Sub ContactsLinkedToAFolderKeepTheLinksTheyHad()
        Dim main As frmMain = Contacts()
        ProgramSession.Invoke(main, "Button_1_Activate", main.Button_1, EventArgs.Empty)
        Dim folder As Integer = CInt(main.tvTreeView.SelectedNode.Tag)
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        ProgramSession.Invoke(main, "RefreshContactList")
        ' A contact linked to the folder (the drop menu's Map), then it and a new one linked again.
        Dim first As String = AddContact(main, "Al Link").Name
        ProgramSession.Invoke(main, "method_384", folder)
        AddContact(main, "Bo Link")
        main.lvListView.Items(first).Selected = True
        ProgramSession.Invoke(main, "method_384", folder)
        Dim ids As String = Mid(first, 3) & "," & Mid(main.lvListView.FocusedItem.Name, 3)
        Assert.Equal("," & folder & "," & ChrW(0) & "," & folder & ",", Class5.dbcontact_0.Query("select MapList from main where ROWID in (" & ids & ") order by ROWID"))
    End Sub
End Class

Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Task module"

    ''' <summary>
    ''' Appointments of the day list beside the tasks (lvPlan, a comma list of ids) dropped on a day
    ''' of dpNav move to that day at their own time. A repeated appointment moves only its
    ''' occurrence of the day shown (AppointmentView.MoveAppointment); subscribed ones stay.
    ''' </summary>
    Private Sub lvModuleFunction(ByVal ids As String, ByVal day As Date)
        If ids = "" Or Class5.IsReadOnlyMode() Then Exit Sub
        For Each id As String In Split(ids, ",")
            If Val(id) = 0 Then Continue For
            Class5.dbappointment_0.GetBuffer(CInt(id))
            If Class5.calendarModule.HasUrl Then
                MsgBox(ResourceStrings.GetString(50149), MsgBoxStyle.Exclamation, Nothing)
                Continue For
            End If
            Dim startTime As Date = CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartTime))
            Class5.calendarModule.MoveAppointment(CInt(id), day.Date.Add(startTime.TimeOfDay), dpNav.SelectionStart.Date.Add(startTime.TimeOfDay), startTime.TimeOfDay.TotalMinutes = 0)
        Next
    End Sub

#End Region

#Region "Session and dialogs"

    ' The window is locked: showing it again (another copy's "active" or "search") asks for the
    ' login first. Nothing locks it yet.
    Private bool_17 As Boolean
    ' Runs the IMAP folder sync's progress on the form's thread (Class10_0.Progress, method_278).
    Private delegate0_0 As Action(Of Short, String()) = Sub(signal As Short, values As String()) method_278(signal, values)

    ''' <summary>
    ''' Before a dialog reads or changes the data (print, wizard, closing the contacts): the unsaved
    ''' edit of the item panel is saved or dropped, as the user answers (ExitBindView).
    ''' </summary>
    Public Sub method_43()
        ExitBindView()
    End Sub

    ''' <summary>
    ''' Signs in again (the other version's RestartSession): the other windows close, the main
    ''' window saves its modules and hides, and the login dialog opens; a login shows the main window
    ''' again on the data of that login, leaving the dialog ends the program. userId is accepted as
    ''' the callers pass it.
    ''' </summary>
    Private Sub method_354(Optional ByVal userId As String = "")
        On Error Resume Next
        Dim others As New List(Of Form)
        For Each openForm As Form In Application.OpenForms
            ' The reading pane's item window sits in the main window and stays with it.
            If Not openForm Is Me AndAlso openForm.TopLevel Then others.Add(openForm)
        Next
        For Each openForm As Form In others
            openForm.Close()
            openForm.Dispose()
        Next
        Me.Hide()
        SaveAndCloseModules()
        If Not DBLogin() Then
            Class5.smethod_21(False)
            Exit Sub
        End If
        ' Shown first: under Mono a list whose columns come back while the window is hidden
        ' (SaveAndCloseModules clears them) stays undrawn.
        Me.Show()
        method_9(True)
    End Sub

    ''' <summary>
    ''' The properties of a folder of contacts or notes (frmProp: its note, picture, colour, access
    ''' and, for contacts, its columns), its name as the title, its path and its item count (the
    ''' unread ones in brackets) at the top; with showColumns it opens on the columns. The folder
    ''' tree is read again after, and a contact folder's list when its columns changed.
    ''' </summary>
    Private Sub ShowFolderProperties(ByVal folderId As Integer, Optional ByVal folderName As String = "", Optional ByVal folderPath As String = "", Optional ByVal unread As Integer = 0, Optional ByVal total As Integer = -1, Optional ByVal showColumns As Boolean = False)
        If folderId = 0 Then folderId = 1
        Dim dialog As New frmProp
        dialog.Mark = folderId
        If folderName <> "" Then dialog.Text = folderName
        dialog.lblLocation.Text = folderPath
        If total >= 0 Then
            dialog.lblInclude.Text = CStr(total) & IIf(unread > 0, " (" & unread & ")", "")
        Else
            dialog.lblInclude.Text = ""
        End If
        If showColumns And Class5.CurrentView <> 11 Then dialog.tsTabStrip.SelectedIndex = 2
        dialog.ShowDialog(Me)
        Dim changed As Boolean = dialog.changed
        dialog.Dispose()
        If Class5.CurrentView = 11 Then
            method_205(True)
        Else
            method_51()
            If changed AndAlso tvTreeView.SelectedNode IsNot Nothing Then method_56(tvTreeView, New TreeViewEventArgs(tvTreeView.SelectedNode))
        End If
    End Sub

    ''' <summary>
    ''' A folder's properties with its counts (the other version's PopUpGroup; UpdateGroupStatus's
    ''' ShowGroupStatus): name, path, unread and total items; with showColumns on the columns (the
    ''' contacts' Fields menu).
    ''' </summary>
    Private Sub method_104(ByVal folderId As Integer, ByVal folderName As String, ByVal folderPath As String, ByVal unread As Integer, ByVal total As Integer, ByVal showColumns As Boolean)
        ShowFolderProperties(folderId, folderName, folderPath, unread, total, showColumns)
    End Sub

    ''' <summary>The server folder of an IMAP folder node's name ("folder_account\path"): the path.</summary>
    Private Function smethod_98(ByVal nodeName As String) As String
        If Not nodeName Like "folder_*" OrElse InStr(nodeName, "\") = 0 Then Return ""
        Return Mid(nodeName, InStr(nodeName, "\") + 1)
    End Function

#End Region

#Region "Contact ribbon menu"

    ''' <summary>
    ''' The mail-merge templates under a ribbon menu item (the contacts' merge menu on the ribbon):
    ''' the entries of the list menu's merge item (Class5.ModuleMenuEnable), each picking that
    ''' entry; the item is enabled when there is one.
    ''' </summary>
    Private Sub smethod_78(ByVal menuOwner As Divelements.SandRibbon.MenuItem)
        Class5.ModuleMenuEnable(mTemplateMerge)
        Dim menu As Divelements.SandRibbon.Menu = CType(menuOwner.Items(0), Divelements.SandRibbon.Menu)
        menu.Items.Clear()
        For Each entry As ToolStripItem In mTemplateMerge.DropDownItems
            Dim item As New Divelements.SandRibbon.MenuItem
            item.Text = entry.Text
            item.Tag = entry
            AddHandler item.Activate, Sub(sender As Object, e As EventArgs) CType(CType(sender, Divelements.SandRibbon.MenuItem).Tag, ToolStripItem).PerformClick()
            menu.Items.Add(item)
        Next
        menuOwner.Enabled = menu.Items.Count > 0
    End Sub

#End Region

#Region "List and tree helpers"

    ''' <summary>
    ''' The contact tree's node to go on with: with no node the selected one; else, after that node
    ''' goes, its next sibling, else the one before it, else its parent.
    ''' </summary>
    Private Function GetTreeViewSelectNode(ByVal node As TreeNode) As TreeNode
        If node Is Nothing Then Return tvTreeView.SelectedNode
        If node.NextNode IsNot Nothing Then Return node.NextNode
        If node.PrevNode IsNot Nothing Then Return node.PrevNode
        Return node.Parent
    End Function

    ''' <summary>
    ''' The rows selected in the contact list: the contacts' ids, the names of the rows that only
    ''' link a contact into the folder ("C_folder_id", for ContactManager.RemoveLinked), and the text
    ''' that names them in the delete question (the first one's name, "..." when there are more).
    ''' </summary>
    Private Sub GetListViewSelectNode(ByVal list As ListView, ByRef ids As String, ByRef linked As String, ByRef caption As String)
        ids = ""
        linked = ""
        caption = ""
        For Each item As ListViewItem In list.SelectedItems
            If IsSubItem(item) Then
                Class5.AppendDelimited(linked, item.Name, ",", False)
            Else
                Dim id As Integer
                Class5.ParseItemId(item.Name, id)
                Class5.AppendDelimited(ids, CStr(id), ",", False)
            End If
            If caption = "" Then
                caption = item.Text
            ElseIf Not caption.EndsWith(", ...") Then
                caption &= ", ..."
            End If
        Next
    End Sub

    ''' <summary>
    ''' The rows selected in the note list: the notes' ids (a row that links a note into the folder,
    ''' "C_id_folder", stands for its note), no folders (the note list holds none), and the text
    ''' that names them in the delete question (the first one's subject, "..." when there are
    ''' more).
    ''' </summary>
    Private Sub GetSelectedNoteIds(ByVal list As ListView, ByRef ids As String, ByRef folders As String, ByRef caption As String)
        ids = ""
        folders = ""
        caption = ""
        For Each item As ListViewItem In list.SelectedItems
            Dim parts() As String = Split(item.Name, "_")
            If parts.Length < 2 Then Continue For
            Class5.AppendDelimited(ids, CStr(CInt(Val(parts(1)))), ",", True)
            If caption = "" Then
                caption = item.Text
            ElseIf Not caption.EndsWith(", ...") Then
                caption &= ", ..."
            End If
        Next
    End Sub

    ''' <summary>A contact deleted from the calendar or the task list leaves it: the calendar is drawn again, the task list read again.</summary>
    Private Sub ClearEditContact()
        If Class5.CurrentView = 7 Then
            RedrawCalendar()
        Else
            method_203()
        End If
    End Sub

    ''' <summary>A folder name being edited in the contact tree is ended and kept (True); False when no name is being edited.</summary>
    Private Function SaveEditingItem() As Boolean
        If tvTreeView.SelectedNode IsNot Nothing AndAlso tvTreeView.SelectedNode.IsEditing Then
            tvTreeView.SelectedNode.EndEdit(False)
            Return True
        End If
        Return False
    End Function

#End Region

#Region "State no code sets yet"

    ' The program runs for the first time: the component check counts 50 more (its button shows)
    ' and the sync worker syncs nothing. Nothing tells a first start yet.
    Private bFirstStart As Boolean
    ' The news link of the status bar (Hyperlink_0) opens sNewsUrl unless bMagicBoolean is set.
    ' Nothing fills the link yet.
    Private bMagicBoolean As Boolean
    Private sNewsUrl As String = ""

#End Region

#Region "Called by other forms"

    ''' <summary>After an import brought contact groups (frmWizard): the contact folder tree is built again with its counts.</summary>
    Public Sub cmdRefresh1_Click()
        method_51()
    End Sub

    ''' <summary>
    ''' An IMAP account the options list (frmOption): when the mail tree is built, the account's
    ''' node shows its server folders (method_26); an account not in the tree yet makes the tree
    ''' again (method_22).
    ''' </summary>
    Public Sub ShowaMail(ByVal account As Integer, ByVal selectKey As String)
        If tvMail.Nodes.Count = 0 Then Exit Sub
        If tvMail.Nodes.ContainsKey("folder_" & account) Then
            method_26(CShort(account), selectKey)
        Else
            method_22()
        End If
    End Sub

#End Region

End Class
End Namespace

Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ' Contact sync of the cloud accounts. The calendar sync (GClass2_0) starts it when it ends.
    Private WithEvents CardDavSync_0 As New CyveRo.CardDavSync

#Region "Ribbon"

    Private Sub Button_15_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_15.Activate
        bool_9 = True
        bool_10 = False
        bool_8 = False
        ' The current view is reset so it no longer equals 7 when method_15(7) runs.
        Class5.CurrentView = -1
        bool_13 = True
        method_15(7)
    End Sub

    Private Sub Button_41_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_41.Activate
        Class5.dbappointment_0.NewWindow(dateTime_0, "", Date.MinValue, Date.MinValue, "", "", "", False)
    End Sub

    Private Sub Button_50_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_50.Activate
        ' Stops a send/receive that is running, as closing the program does.
        If My.Forms.FrmSendReceive.bBusy Then
            My.Forms.FrmSendReceive.cmdStop_Click()
            Label_3.Visible = False
        End If
    End Sub

    Private Sub MenuItem_44_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_44.Activate
        ' Exit from the file menu leaves the program as the tray menu's exit does.
        mTrayExit_Click(sender, e)
    End Sub

    Private Sub MenuItem_80_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_80.Activate
        Dim dialog As New frmTemplate
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here.
        dialog.ShowDialog()
        dialog.Dispose()
    End Sub

#End Region

#Region "Recent contacts"

    ''' <summary>
    ''' Each check item maps to one bit of Recent_Contacts: 1, 2, 3, 4 and 6. The default 255 shows
    ''' every filter as on when nothing is stored yet.
    ''' </summary>
    Private Sub ContextPopup_0_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles ContextPopup_0.BeforePopup
        ' Captions are loaded only while the item text is still numeric.
        If IsNumeric(MenuItem_81.Text) Then Class5.common_0.ResourceLoadRibbonStrings(sender)
        Dim flags As Integer = CInt(Class5.smethod_86("Contact", "Recent_Contacts", 255))
        MenuItem_81.Checked = Class5.smethod_40(flags, 1)
        MenuItem_82.Checked = Class5.smethod_40(flags, 2)
        MenuItem_83.Checked = Class5.smethod_40(flags, 3)
        MenuItem_84.Checked = Class5.smethod_40(flags, 4)
        MenuItem_85.Checked = Class5.smethod_40(flags, 6)

        ' Recent_Date is one of three exclusive choices, 1 to 3 with a default of 2.
        Dim recentDate As Integer = CInt(Class5.smethod_86("Contact", "Recent_Date", 2))
        MenuItem_87.Checked = (recentDate = 1)
        MenuItem_88.Checked = (recentDate = 2)
        MenuItem_89.Checked = (recentDate = 3)
    End Sub

    Private Sub MenuItem_81_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_81.Activate
        ' The item is toggled first so that the stored bit follows the new check state.
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(1, sender.Checked)
    End Sub

    Private Sub MenuItem_82_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_82.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(2, sender.Checked)
    End Sub

    Private Sub MenuItem_83_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_83.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(3, sender.Checked)
    End Sub

    Private Sub MenuItem_84_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_84.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(4, sender.Checked)
    End Sub

    Private Sub MenuItem_85_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_85.Activate
        sender.Checked = Not sender.Checked
        SetRecentContactsFlag(6, sender.Checked)
    End Sub

    Private Sub SetRecentContactsFlag(ByVal index As Integer, ByVal enabled As Boolean)
        ' The flags are read again from the settings, so bits set through other items are kept.
        Dim flags As Integer = CInt(Class5.smethod_86("Contact", "Recent_Contacts", 255))
        If enabled Then
            Class5.SetBit(flags, index)
        Else
            Class5.ClearBit(flags, index)
        End If
        Class5.smethod_87("Contact", "Recent_Contacts", flags)
        RefreshContactList()
    End Sub

    Private Sub MenuItem_87_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_87.Activate
        SetRecentDate(1)
    End Sub

    Private Sub MenuItem_88_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_88.Activate
        SetRecentDate(2)
    End Sub

    Private Sub MenuItem_89_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_89.Activate
        SetRecentDate(3)
    End Sub

    Private Sub SetRecentDate(ByVal value As Integer)
        Class5.smethod_87("Contact", "Recent_Date", value)
        RefreshContactList()
    End Sub

#End Region

#Region "Sync"

    Private Sub CSyncNet_0_Progress(ByVal percent As Integer, ByVal message As String) Handles CSyncNet_0.Progress, CFolderSync_0.Progress
        ' Progress of 0 or less is never reported, and its message is dropped as well.
        If percent > 0 Then
            BackgroundWorker_1.ReportProgress(percent, message)
        End If
    End Sub

    Private Sub Class14_0_StatusChanged(ByVal iType As Integer, ByVal sInfo As String) Handles Class14_0.StatusChanged
        ' The Outlook step codes 21 to 24 name the item kind being synchronised.
        If iType > 0 Then
            BackgroundWorker_1.ReportProgress(iType, sInfo)
        End If
    End Sub

    ''' <summary>
    ''' The Outlook sync has ended: a "folder" left in its status text starts the folder sync, with
    ''' the marker removed so it is not passed on again.
    ''' </summary>
    Private Sub Class14_0_ProgressChanged(ByVal sPara As String) Handles Class14_0.ProgressChanged
        If InStr(sPara, "folder") > 0 Then
            CFolderSync_0.StartSync(Replace(sPara, "folder", ""))
        End If
    End Sub

    ''' <summary>
    ''' The calendar sync of the cloud accounts is followed by their contact sync, which gets the
    ''' same status text, so an automatic run stays automatic.
    ''' </summary>
    Private Sub GClass2_0_SyncCompleted(ByVal sPara As String) Handles GClass2_0.SyncCompleted
        CardDavSync_0.StartSync(sPara)
    End Sub

    Private Sub CardDavSync_0_Progress(ByVal sInfo As String, ByVal iProgress As Integer) Handles CardDavSync_0.Progress
        If iProgress > 0 Then
            BackgroundWorker_1.ReportProgress(iProgress, sInfo)
        End If
    End Sub

#End Region

#Region "Data changes"

    Private Sub DBContact_0_DBChange(ByVal action As Short, ByVal ids As String, ByVal flag As Short) Handles DBContact_0.DBChange
        ' DBChange may arrive on a worker thread. Invoke runs CountTreeCount on the UI thread and
        ' waits for it.
        If Me.InvokeRequired Then
            Me.Invoke(New Long4Delegate(AddressOf CountTreeCount), action, ids, flag)
        Else
            CountTreeCount(action, ids, flag)
        End If
    End Sub

#End Region

#Region "Window"

    ''' <summary>
    ''' Minimizing with the ToTray setting hides the window and shows the tray icon. Called again
    ''' while the window is in the tray (the tray menu's open item), it brings the window back.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Class5.string_29 = "" Then Exit Sub
        If g_bInTray AndAlso sender Is mTrayOpen Then
            g_bInTray = False
            Me.WindowState = FormWindowState.Normal
            Me.Show()
            Me.ShowInTaskbar = True
            NotifyIcon_0.Visible = False
            Me.Activate()
        ElseIf Me.WindowState = FormWindowState.Minimized Then
            If sender Is mTrayOpen Then
                Me.WindowState = FormWindowState.Normal
            ElseIf CBool(Class5.smethod_86("Setting", "ToTray", 0)) Then
                g_bInTray = True
                NotifyIcon_0.Visible = True
                Me.ShowInTaskbar = False
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The window comes up after the login dialog; it takes the focus, and the list of the
        ' open module gets the keys (focusing it before the window shows has no effect).
        Me.Activate()
        If Not Class5.gclass0_0 Is Nothing Then Class5.gclass0_0.Focus()
    End Sub

#End Region

#Region "Lists"

    Private Sub lvInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvInfo.MouseUp
        ' A left click shows the note in the reading pane, as the keys do (method_131).
        If e.Button = MouseButtons.Left Then ShowSelectedInfo(lvInfo.FocusedItem, False)
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim lvItem As ListViewItem = lvInfo.GetItemAt(e.X, e.Y)
        ' A note row gets the note menu; empty list space gets the list menu.
        If lvItem Is Nothing Then
            ContactMenu1.Show(lvInfo, e.X, e.Y)
        ElseIf lvItem.Name Like "C_*" Then
            NoteItemMenu.Show(lvInfo, e.X, e.Y)
        End If
    End Sub

    Private Sub lvPlan_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPlan.MouseDown
        ' Only a left double-click opens an item.
        If e.Clicks <> 2 Or e.Button <> MouseButtons.Left Then Exit Sub

        Dim item As ListViewItem = lvPlan.GetItemAt(e.X, e.Y)
        ' Empty space starts a new item: a task beside the calendar, an appointment beside the
        ' task list.
        If item Is Nothing Then
            If Class5.CurrentView = 7 Then
                Button_38_Activate(Nothing, Nothing)
            Else
                Class5.dbappointment_0.NewWindow(dateTime_0, "", Date.MinValue, Date.MinValue, "", "", "", False)
            End If
            Exit Sub
        End If

        Dim itemId As Integer
        Class5.ParseItemId(item.Name, itemId)
        ' The name prefix decides which editor opens. Other names are appointments.
        If item.Name Like "Task_*" Then
            Class5.taskModule.ShowTask(itemId, False)
        ElseIf item.Name Like "Mail_*" Then
            Class5.dbmail_0.Show(itemId, False, "")
        ElseIf item.Name Like "Contact_*" Then
            Class5.dbcontact_0.Show(itemId, False, "", "")
        Else
            Class5.calendarModule.ShowAppointment(itemId, 0, dateTime_0, False)
        End If
    End Sub

    Private Sub ContactMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContactMenu.Opening
        ' Menu texts are loaded from resources only while an item's text is still numeric.
        If IsNumeric(mContactBig.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(ContactMenu)
        End If
        ' Only the item that switches to the other view is shown.
        mContactBig.Visible = lvListView.View = View.Details
        mContactDetails.Visible = lvListView.View = View.LargeIcon
        Dim canPaste As Boolean
        ' Paste is offered only on a folder node that lies under the contact tree's root.
        If Class5.treeView_0.SelectedNode.Name Like "C_*" Then canPaste = FolderMove_DropAllowed(1, tvTreeView.SelectedNode.Tag)
        mContactPaste.Visible = canPaste
        mCantactPasteSep.Visible = canPaste
        ' Reload is offered only on folder nodes.
        mContactProp.Visible = Class5.treeView_0.SelectedNode.Name Like "C_*"
    End Sub

    Private Sub ContactMenu1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContactMenu1.Opening
        If IsNumeric(mNoteNew.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(ContactMenu1)
        End If
        Dim canPaste As Boolean
        ' Paste is offered only on a folder node that lies under the note tree's root.
        If Class5.treeView_0.SelectedNode.Name Like "C_*" Then canPaste = FolderMove_DropAllowed(4, Class5.treeView_0.SelectedNode.Tag)
        mNotePaste.Visible = canPaste
        mNoteRefreshSep.Visible = canPaste
        mNoteProp.Visible = Class5.treeView_0.SelectedNode.Name Like "C_*"
    End Sub

    Private Sub mContactNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactNew.Click
        MenuItem_66_Activate(sender, e)
    End Sub

    Private Sub mNoteNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNoteNew.Click
        Button_39_Activate(Nothing, Nothing)
    End Sub

    Private Sub mContactBig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactBig.Click
        Button_45_Activate(Nothing, Nothing)
    End Sub

    Private Sub mContactDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactDetails.Click
        Button_46_Activate(Nothing, Nothing)
    End Sub

    Private Sub mContactRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactRefresh.Click, mNoteRefresh.Click, mnuTaskRefresh.Click
        method_203()
    End Sub

    Private Sub mContactProp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactProp.Click, mNoteProp.Click
        ' The properties of the folder shown, of contacts or of notes, with its counts
        ' (UpdateGroupStatus); mail folders have none.
        If Class5.CurrentView = 11 Or Class5.CurrentView <= 6 Then UpdateGroupStatus()
    End Sub

#End Region

#Region "Clipboard"

    ''' <summary>
    ''' Remembers cut or copied entries in Class5.collection_0, one entry per source (1 contacts,
    ''' 4 notes); a new cut or copy replaces the earlier one of the same source.
    ''' </summary>
    Private Sub StoreClipboard(ByVal source As Integer, ByVal mode As Integer, ByVal isFolder As Boolean, ByVal ids As String)
        If Class5.collection_0.Contains("Clipboard_" & source) Then
            Class5.collection_0.Remove("Clipboard_" & source)
        End If

        Dim entry As Class5.FolderType_Info
        entry.type_ = source
        entry.Mode = mode
        entry.isTreeView_ = isFolder

        Dim parts() As String = Split(ids, ",")
        entry.collection_0 = New Collection
        For i As Integer = 0 To parts.Length - 1
            ' Each id is also its own key; items are read back by 1-based index when pasting.
            If Not entry.collection_0.Contains(parts(i)) Then entry.collection_0.Add(parts(i), parts(i))
        Next

        Class5.collection_0.Add(entry, "Clipboard_" & source)
    End Sub

    ''' <summary>The names of the selected items of a list, comma separated.</summary>
    Private Function GetSelectedNames(ByVal listView As ListView) As String
        Dim names As String = ""
        For i As Integer = 0 To listView.Items.Count - 1
            If listView.Items.Item(i).Selected Then
                Class5.AppendDelimited(names, listView.Items.Item(i).Name, ",", False)
            End If
        Next
        Return names
    End Function

    Private Sub mFolderCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderCut.Click
        ' Only folder nodes ("C_" names) can be cut, except the roots C_0 and C_1.
        If Not Class5.treeView_0.SelectedNode.Name Like "C_*" Or Class5.treeView_0.SelectedNode.Name = "C_1" Or Class5.treeView_0.SelectedNode.Name = "C_0" Then Exit Sub
        Select Case Class5.CurrentView
            Case 11
                StoreClipboard(4, 2, True, tvInfo.SelectedNode.Tag)
                tvInfo.Refresh()
                lvInfo.Refresh()
            Case Is < 7
                StoreClipboard(1, 2, True, tvTreeView.SelectedNode.Tag)
                tvTreeView.Refresh()
                lvListView.Refresh()
        End Select
    End Sub

    ''' <summary>
    ''' Pastes the cut or copied entries of the view's source into the selected folder. Each
    ''' stored cut or copy is pasted once.
    ''' </summary>
    Private Sub mFolderPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderPaste.Click, mContactPaste.Click, mNotePaste.Click
        If Not Class5.treeView_0.SelectedNode.Name Like "C_*" Then Exit Sub
        Dim source As Integer
        Select Case Class5.CurrentView
            Case 11
                If Not FolderMove_DropAllowed(4, tvInfo.SelectedNode.Tag) Then Exit Sub
                source = 4
            Case Is < 7
                If Not FolderMove_DropAllowed(1, tvTreeView.SelectedNode.Tag) Then Exit Sub
                source = 1
        End Select
        If source = 0 Then Exit Sub
        If Not Class5.collection_0.Contains("Clipboard_" & source) Then Exit Sub

        Dim entry As Class5.FolderType_Info = Class5.collection_0.Item("Clipboard_" & source)
        Class5.collection_0.Remove("Clipboard_" & source)
        Dim target As Integer = CInt(Class5.treeView_0.SelectedNode.Tag)

        If entry.isTreeView_ Then
            ' A folder entry holds the node's Tag; the folder row moves under the target.
            If source = 1 Then
                Class5.dbcontact_0.Move(entry.collection_0(1), target)
            Else
                Class5.dbnote_0.Move(entry.collection_0(1), target)
            End If
        Else
            Dim index As Integer
            Dim key As String
            Dim itemIds As String = ""
            Dim ghostKeys As String = ""
            Dim itemId As Integer
            ' Keys with two underscores are linked entries ("C_folder_id"); the others are items.
            For index = 1 To entry.collection_0.Count
                key = entry.collection_0(index)
                Class5.ParseItemId(key, itemId)
                If key.IndexOf("_") <> key.LastIndexOf("_") Then
                    Class5.AppendDelimited(ghostKeys, key, ",", False)
                Else
                    Class5.AppendDelimited(itemIds, CStr(itemId), ",", False)
                End If
            Next
            If entry.Mode = 2 Then  'Mode: 1=copy,2=cut
                If itemIds <> "" Then
                    If source = 1 Then
                        Class5.dbcontact_0.Move(itemIds, target)
                    Else
                        Class5.dbnote_0.Move(itemIds, target)
                    End If
                End If
                ' A cut link leaves its folder and is linked into the target.
                If ghostKeys <> "" Then
                    If source = 1 Then
                        Class5.contactModule.RemoveLinked(ghostKeys)
                        Class5.contactModule.SetMapListEntry(ghostKeys, target)
                    Else
                        Class5.noteModule.SetMapListEntry(ghostKeys, target)
                    End If
                End If
            Else
                If itemIds <> "" Then Class5.contactModule.ImportContacts(itemIds, target)
                If ghostKeys <> "" Then Class5.contactModule.SetMapListEntry(ghostKeys, target)
            End If
        End If
        method_203()
    End Sub

    Private Sub mContactCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactCut.Click
        If Class5.CurrentView < 7 Then
            StoreClipboard(1, 2, False, GetSelectedNames(lvListView))
            lvListView.Refresh()
            tvTreeView.Refresh()
        End If
    End Sub

    Private Sub mContactCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactCopy.Click
        If Class5.CurrentView < 7 Then
            StoreClipboard(1, 1, False, GetSelectedNames(lvListView))
            lvListView.Refresh()
            tvTreeView.Refresh()
        End If
    End Sub

    Private Sub mNoteCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNoteCut.Click
        If Class5.CurrentView = 11 Then
            StoreClipboard(4, 2, False, GetSelectedNames(lvInfo))
            lvInfo.Refresh()
            tvInfo.Refresh()
        End If
    End Sub

    Private Sub mContactMove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactMove.Click, mNoteMove.Click
        Dim folderName, title As String
        Dim folderId As Integer
        Dim tree As TreeView = IIf(Class5.CurrentView = 11, tvInfo, tvTreeView)
        title = ResourceStrings.GetString(IIf(Class5.CurrentView = 11, 30089, 30214))
        ' The dialog opens on the current folder. Val turns a non-numeric Tag into 0.
        folderId = Val(tree.SelectedNode.Tag)
        If Class5.common_0.BrowseFolder(title, folderName, folderId) Then
            ' Choosing the folder that is already selected does nothing.
            If folderId = Val(tree.SelectedNode.Tag) Then Exit Sub
            method_383(folderId)
        End If
    End Sub

    Private Sub mContactShortcut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactShortcut.Click, mNoteShortcut.Click
        Dim folderName, title As String
        Dim folderId As Integer
        Dim tree As TreeView = IIf(Class5.CurrentView = 11, tvInfo, tvTreeView)
        title = ResourceStrings.GetString(IIf(Class5.CurrentView = 11, 30089, 30214))
        folderId = Val(tree.SelectedNode.Tag)
        If Class5.common_0.BrowseFolder(title, folderName, folderId) Then
            If folderId = Val(tree.SelectedNode.Tag) Then Exit Sub
            method_384(folderId)
        End If
    End Sub

    ''' <summary>
    ''' Dropping notes on a tag node adds that tag to each selected note (mnuDragAdd) or removes it
    ''' (mnuDragDel). The Tag column keeps tags between commas, such as ",work,home,".
    ''' </summary>
    Private Sub mnuDragAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDragAdd.Click
        Dim noteTag As String = treeNode_0.Name.Substring(2) & ","
        Dim idList As String = Replace(Class5.GetSelectedIds(lvInfo), ",", "','")
        ' Rows come back separated by vbNullChar, with fields separated by Chr(1).
        Dim rows() As String = Split(Class5.dbnote_0.Query("select ROWID,Tag from main where rowid in ('" & idList & "')"), vbNullChar)
        Dim updatedIds As String = ""
        ' All changed rows are written in one UPDATE, with one WHEN branch per row.
        Dim sql As String = "update main set Tag = case ROWID "
        For i As Integer = 0 To rows.Length - 1
            Dim fields() As String = Split(rows(i), Chr(1))
            If fields.Length < 2 Then Continue For
            If InStr(fields(1), "," & noteTag, vbTextCompare) = 0 Then
                ' An empty Tag becomes "," so that the new entry still gets a leading comma.
                If fields(1) = "" Then fields(1) = ","
                If Strings.Right(fields(1), 1) <> "," Then fields(1) &= ","
                fields(1) &= noteTag
                fields(1) = Replace(fields(1), "'", "''")
                sql &= " when '" & fields(0) & "' then '" & fields(1) & "'"
                Class5.AppendDelimited(updatedIds, "'" & fields(0) & "'", ",", False)
            End If
        Next
        ' A CASE with no ELSE yields NULL, so the WHERE clause lists exactly the changed rows.
        If updatedIds = "" Then Exit Sub
        sql = sql & " end where rowid in (" & updatedIds & ")"
        Class5.dbnote_0.Execute(sql, True)
        method_203()
    End Sub

    Private Sub mnuDragDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDragDel.Click
        Dim noteTag As String = "," & treeNode_0.Name.Substring(2) & ","
        Dim idList As String = Replace(Class5.GetSelectedIds(lvInfo), ",", "','")
        Dim rows() As String = Split(Class5.dbnote_0.Query("select ROWID,Tag from main where rowid in ('" & idList & "')"), vbNullChar)
        Dim updatedIds As String = ""
        Dim sql As String = "update main set Tag = case ROWID "
        For i As Integer = 0 To rows.Length - 1
            Dim fields() As String = Split(rows(i), Chr(1))
            If fields.Length < 2 Then Continue For
            If InStr(fields(1), noteTag, vbTextCompare) > 0 Then
                ' Replacing the comma-wrapped tag with one comma keeps the neighbours delimited.
                fields(1) = Replace(fields(1), noteTag, ",", 1, -1, vbTextCompare)
                If fields(1) = "," Then fields(1) = ""
                fields(1) = Replace(fields(1), "'", "''")
                sql = sql & " when '" & fields(0) & "' then '" & fields(1) & "'"
                Class5.AppendDelimited(updatedIds, "'" & fields(0) & "'", ",", False)
            End If
        Next
        If updatedIds = "" Then Exit Sub
        sql = sql & " end where rowid in (" & updatedIds & ")"
        Class5.dbnote_0.Execute(sql, True)
        method_203()
    End Sub

#End Region

End Class
End Namespace

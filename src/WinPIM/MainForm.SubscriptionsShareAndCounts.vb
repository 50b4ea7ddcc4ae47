' Implements the main form's handlers for calendar subscription menus, sharing, forwarding,
' address maps, task list clicks and status-bar item counts. The calendar handlers share one key:
' CalendarMenu.Tag holds a node whose Name, minus its first four characters, names a tab-separated
' entry in the "Calendar" config section. In that entry, field 2 is the subscription URL and field
' 3 is the chosen style number. Several popups load their localized captions only when a caption
' is still numeric, so the resource load runs once. Every count refresher formats resource 30131
' with the list's item count and its native message result, then hands the text to
' SetTruncatedText.
Imports Divelements.SandRibbon
Imports WinPIM16

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Rebuilds the style submenu each time the calendar menu opens. Clearing it first stops items
    ''' and Click handlers from piling up over repeated openings.
    ''' </summary>
    Private Sub CalendarMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CalendarMenu.Opening
        If IsNumeric(CalendarMenuItem.Text) Then
            AppState.MhtBuilder.ResourceLoadMenuStrings(CalendarMenu)
        End If
        CalendarSubmenu.DropDownItems.Clear()
        Dim s, items() As String
        Dim i As Integer
        ' Three fixed labels come first, then nine profile-defined names. All twelve are joined
        ' with tabs so that a single Split produces the item list.
        s = ResourceStrings.GetString(40041) & vbTab & ResourceStrings.GetString(21252) & vbTab & ResourceStrings.GetString(21253)
        ' Keys NT_3 to NT_11 default to the resource label plus i-2. So NT_3 falls back to
        ' "<label> 1" and NT_11 to "<label> 9".
        For i = 3 To 11
            s = s & vbTab & AppState.ProfileGetString("Calendar", "NT_" & i, ResourceStrings.GetString(21254) & " " & i - 2)
        Next
        items = Split(s, vbTab)
        For i = 0 To UBound(items)
            With CalendarSubmenu.DropDownItems.Add(items(i))
                ' The Tag is the item's position after the split, 0 to 11. CalendarItemClick
                ' stores it as the style number.
                .Tag = i
                AddHandler .Click, AddressOf CalendarItemClick
            End With
        Next
    End Sub

    ''' <summary>
    ''' Saves the clicked style into field 3 of the subscription's config entry. It then applies the
    ''' style to every database row with the same URL and redraws the groups.
    ''' </summary>
    Private Sub CalendarItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim config() As String
        Dim tmp As String = AppState.ReadConfigString("Calendar", Mid(CalendarMenu.Tag.Name, 5), "")
        config = Split(tmp, vbTab)
        ' Pads short entries so index 3 exists. For example, "a<tab>b<tab>url" has 3 fields,
        ' becomes 5 elements after ReDim, and is rejoined as "a<tab>b<tab>url<tab>5<tab>" when the
        ' tag is 5. An empty entry splits to one empty field, so the URL used below is empty.
        If config.Length < 4 Then ReDim Preserve config(4)
        config(3) = sender.tag
        AppState.WriteConfigString("Calendar", Mid(CalendarMenu.Tag.Name, 5), Join(config, vbTab))
        ' Single quotes in the URL are doubled so that it stays inside the SQL string literal.
        DirectCast(AppState.db, DBDirect).Execute("update main set Style=" & sender.tag & " where URL='" & Replace(config(2), "'", "''") & "'", False)
        ViewGroups()
    End Sub

    ''' <summary>
    ''' Removes a subscription only after the user confirms with OK. The prompt shows the node's
    ''' text.
    ''' </summary>
    Private Sub RemoveSubscription(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalendarMenuItem.Click
        If MsgBox(ResourceStrings.GetString(21909) & vbCrLf & CalendarMenu.Tag.Text, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information) = MsgBoxResult.Ok Then
            Dim config() As String
            Dim tmp As String = AppState.ReadConfigString("Calendar", Mid(CalendarMenu.Tag.Name, 5), "")
            config = Split(tmp, vbTab)
            ' Entries with fewer than three fields have no URL, so nothing is removed.
            If config.Length >= 3 Then
                Dim URL As String = config(2)
                'Remove this URL from the subscribe list
                tmp = AppState.ReadConfigString("Calendar", "Subscribe", "")
                ' The value of tmp after DeleteString is written back as the new comma-separated
                ' Subscribe list.
                AppState.DeleteString(tmp, URL, ",")
                AppState.WriteConfigString("Calendar", "Subscribe", tmp)
                DirectCast(AppState.db, DBDirect).Execute("delete from main where URL='" & Replace(URL, "'", "''") & "'", False)
                ' Clears the appointment index filter and name before the info tree and groups are
                ' rebuilt without the deleted rows.
                AppState.AppointmentIndex.UserFilter = ""
                AppState.AppointmentIndex.Name = ""
                ReloadInfoTree()
                ViewGroups()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the subscription URL to the clipboard. Nothing is copied when the entry has fewer
    ''' than three fields or the URL is empty; Clipboard.SetText does not accept an empty string.
    ''' </summary>
    Private Sub CopyUrlClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyUrlMenuItem.Click
        Dim tmp As String = AppState.ReadConfigString("Calendar", Mid(CalendarMenu.Tag.Name, 5), "")
        Dim config() As String
        config = Split(tmp, vbTab)
        If config.Length >= 3 Then
            If config(2) = "" Then Exit Sub
            Clipboard.SetText(config(2))
        End If
    End Sub

    ''' <summary>
    ''' Routes the ribbon Share button by the current view: 11 goes to the info list and 13 to the
    ''' mail list. Any other view does nothing.
    ''' </summary>
    Private Sub ShareByViewType(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShareButton.Activate
        Select Case AppState.CurrentView
            Case 11
                ShareInfoItem(sender, e)
            Case 13
                ShareMailItem(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' When CheckToggleButton is checked, the mail display's bound file is shared. Otherwise the
    ''' focused row's index is resolved through GetBindFile and passed as a string. With no focused
    ''' row, nothing happens.
    ''' </summary>
    Private Sub ShareInfoItem(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sel As Integer
        If CheckToggleButton.Checked Then
            AppState.CurrentDisplay.Share(AppState.MailDisplay.BindFile)
        ElseIf lvInfo.FocusedItem IsNot Nothing Then
            AppState.GetBindFile(lvInfo.FocusedItem.Name, sel)
            AppState.CurrentDisplay.Share(CStr(sel))
        End If
    End Sub
    ''' <summary>
    ''' Same choice as ShareInfoItem, but it reads lvMail and shares through the mail display.
    ''' </summary>
    Private Sub ShareMailItem(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sel As Integer
        If CheckToggleButton.Checked Then
            AppState.MailDisplay.Share(AppState.MailDisplay.BindFile)
        ElseIf lvMail.FocusedItem IsNot Nothing Then
            AppState.GetBindFile(lvMail.FocusedItem.Name, sel)
            AppState.MailDisplay.Share(CStr(sel))
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the popup before it shows. RibbonMenuItem52 appears when either the admin flag or
    ''' the view-control flag is set.
    ''' </summary>
    Private Sub UpdateSyncVisibility(ByVal sender As Object, ByVal e As BeforePopupEventArgs) Handles SyncPopup.BeforePopup
        RebuildRibbonPopup(sender)
        RibbonMenuItem52.Visible = AppState.bUserAdmin Or AppState.bShowViewControl
    End Sub

    ''' <summary>
    ''' Opens the map on the contact's Home address fields.
    ''' </summary>
    Private Sub OpenContactMap(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactMapButton.Activate
        AppState.MapForm.OpenMap(ContactItem.GetField(DBContact.ContactFields.Home_Street), ContactItem.GetField(DBContact.ContactFields.Home_City), ContactItem.GetField(DBContact.ContactFields.Home_State), ContactItem.GetField(DBContact.ContactFields.Homo_Country), ContactItem.GetField(DBContact.ContactFields.Home_Postal_Code))
    End Sub
    ''' <summary>
    ''' Opens the map on the contact's Work address fields.
    ''' </summary>
    Private Sub OpenSecondaryAddressMap(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondaryMapButton.Activate
        AppState.MapForm.OpenMap(ContactItem.GetField(DBContact.ContactFields.Work_Street), ContactItem.GetField(DBContact.ContactFields.Work_City), ContactItem.GetField(DBContact.ContactFields.Work_State), ContactItem.GetField(DBContact.ContactFields.Work_Country), ContactItem.GetField(DBContact.ContactFields.Work_Postal_Code))
    End Sub
    ''' <summary>
    ''' Opens the map on the contact's Other address fields.
    ''' </summary>
    Private Sub OpenWorkAddressMap(ByVal sender As Object, ByVal e As System.EventArgs) Handles WorkMapButton.Activate
        'Open other address
        AppState.MapForm.OpenMap(ContactItem.GetField(DBContact.ContactFields.Other_Street), ContactItem.GetField(DBContact.ContactFields.Other_City), ContactItem.GetField(DBContact.ContactFields.Other_State), ContactItem.GetField(DBContact.ContactFields.Other_Countery_Region), ContactItem.GetField(DBContact.ContactFields.Other_Postal_Code))
    End Sub
    ''' <summary>
    ''' The map menu items reuse the button handlers, so both paths pass the same fields.
    ''' </summary>
    Private Sub OpenContactMapClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactMapMenuItem.Click
        OpenContactMap(sender, e)
    End Sub

    Private Sub OpenSecondaryMapClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondaryMapMenuItem.Click
        OpenSecondaryAddressMap(sender, e)
    End Sub
    Private Sub OpenWorkMapClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WorkMapMenuItem.Click
        OpenWorkAddressMap(sender, e)
    End Sub

    ''' <summary>
    ''' A right-click on empty list space shows ContextMenuOne. A right-click on a row shows nothing
    ''' here.
    ''' </summary>
    Private Sub ListRightClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            If lvListView.HitTest(e.X, e.Y).Item Is Nothing Then
                Me.ContextMenuOne.Show(lvListView, e.X, e.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The count text is built from the total row count and the list's native message result.
    ''' </summary>
    Private Sub RefreshContactCount()
        SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvListView.Items.Count), CStr(lvListView.GetNativeMessageResult()), ""))
    End Sub

    Private Sub RefreshInfoCount()
        SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvInfo.Items.Count), CStr(lvInfo.GetNativeMessageResult()), ""))
    End Sub

    Private Sub RefreshMailCount()
        SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvMail.Items.Count), CStr(lvMail.GetNativeMessageResult()), ""))
    End Sub

    ''' <summary>
    ''' Acts only when the button is released where the recorded press position was, so a drag is
    ''' not treated as a click.
    ''' </summary>
    Private Sub TaskListMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not e.X = _lastMouseX Or Not e.Y = _lastMouseY Then Exit Sub
        Dim ijk, n As Integer
        Dim w As Integer
        Dim ds As System.Windows.Forms.ListView
        ' ijk becomes the x offset where column 0 is drawn, found by adding the widths of columns
        ' displayed before it. If column 0 has display index 2 and the columns at indices 0 and 1
        ' are 50 and 30 wide, ijk is 80.
        n = lvTask.Columns(0).DisplayIndex
        ijk = 0
        For w = 0 To lvTask.Columns.Count - 1
            If lvTask.Columns(w).DisplayIndex < n Then ijk = ijk + lvTask.Columns(w).Width
        Next
        Dim mail As System.Windows.Forms.ListViewItem
        mail = lvTask.GetItemAt(e.X, e.Y)
        If mail Is Nothing Then
            If e.Button = MouseButtons.Right Then Me.AppointmentMenu.Show(lvTask, e.X, e.Y)
        Else
            If Not mail.StateImageIndex = 0 Then
                ' The state icon is a 16-pixel box starting at ijk + Tag*16, with the Tag taken
                ' from SubItems(1). A Tag of 2 with ijk 80 covers x 112 to 128. Rows with state
                ' image 2 lose their children; other non-zero states are marked.
                If (e.X >= ijk + (mail.SubItems(1).Tag * 16)) And (e.X <= ijk + ((mail.SubItems(1).Tag + 1) * 16)) Then
                    If Not (mail.StateImageIndex = 2) Then
                        AppState.TaskList.Mark(CInt(mail.Tag), True)
                    Else
                        AppState.TaskList.RemoveItemWithChildren(mail.Index)
                    End If
                End If
            End If
            ' Past 24 pixels, only a right-click does anything. On columns 2 and 9 it shows the
            ' category menu for mail and contact rows. Elsewhere, contact rows get the contact
            ' menu (mode 4), mail rows get ContextMenu (mode 3), and other rows get the
            ' appointment menu.
            If e.X > 24 Then
                If e.Button = MouseButtons.Right Then
                    If Not (IsClickOnColumn(lvTask, 2, e) Or IsClickOnColumn(lvTask, 9, e)) Then
                        If Not (mail.Name Like "Mail_*") Then
                            If Not (mail.Name Like "Contact_*") Then
                                Me.AppointmentMenu.Show(lvTask, e.X, e.Y)
                            Else
                                ' The list goes through the local ds for SelectLVIndex and is
                                ' assigned back to lvTask afterwards.
                                ds = lvTask
                                AppState.SelectLVIndex(ds, mail.Index)
                                lvTask = ds
                                ContactItem = New DBContact.Item(CStr(mail.Tag))
                                Me._activeMode = 4
                                Me._copySourceId = CInt(mail.Tag)
                                ContactContextMenu.Show(lvTask, e.X, e.Y)
                            End If
                        Else
                            ds = lvTask
                            AppState.SelectLVIndex(ds, mail.Index)
                            lvTask = ds
                            _currentMailId = CInt(mail.Tag)
                            _activeMode = 3
                            _copySourceId = CInt(mail.Tag)
                            ContextMenu.Show(lvTask, e.X, e.Y)
                        End If
                    Else
                        If Not (mail.Name Like "Mail_*" Or mail.Name Like "Contact_*") Then
                            Me.AppointmentMenu.Show(lvTask, e.X, e.Y)
                        Else
                            CategoryMenu.Show(lvTask, e.X, e.Y)
                        End If
                    End If
                End If
            ElseIf e.Button = MouseButtons.Left Then
                OpenTaskItem(mail)
            ElseIf e.Button = MouseButtons.Right Then
                If mail.Name Like "Mail_*" Or mail.Name Like "Contact_*" Then
                    ds = lvTask
                    AppState.SelectLVIndex(ds, mail.Index)
                    lvTask = ds
                    CategoryMenu.Show(lvTask, e.X, e.Y)
                End If
            End If
        End If
        ' The count is refreshed after every handled click, because marking or removing rows can
        ' change it.
        SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvTask.Items.Count), CStr(lvTask.GetNativeMessageResult()), ""))
    End Sub

    Private Sub RefreshTaskCount()
        SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvTask.Items.Count), CStr(lvTask.GetNativeMessageResult()), ""))
    End Sub

    Private Sub RefreshTimeCount() Handles lvTime.ItemsChanged
        SetTruncatedText(ResourceStrings.FormatString(30131, CStr(lvTime.Items.Count), CStr(lvTime.GetNativeMessageResult()), ""))
    End Sub

    ''' <summary>
    ''' Walks the task rows from index 0 and calls RemoveItemWithChildren on each row whose state is
    ''' Expanded. The loop ends when index equals the item count, which is read fresh on every pass.
    ''' </summary>
    Private Sub ToggleCompletedTasks(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleCompletedButton.Activate
        Dim index As Integer
        Do Until index = lvTask.Items.Count
            Select Case AppState.TaskList.GetItemState(index, 0)
                Case TaskListController.ExpandState.Expanded
                    AppState.TaskList.RemoveItemWithChildren(index)
            End Select
            index = index + 1
        Loop
    End Sub

    Private Sub NewSmsClick(ByVal sender As Object, ByVal e As System.EventArgs)
        AppState.MODRecord.NewSMS("", False)
    End Sub

    ''' <summary>
    ''' Stops when NewMail returns True. Only view 11 goes on to forward a note.
    ''' </summary>
    Private Sub ForwardClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ForwardButton.Activate
        If AppState.NewMail() Then Exit Sub
        If AppState.CurrentView <> 11 Then Exit Sub
        ForwardNote(sender, e)
    End Sub


    Private Sub ForwardNote(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.CurrentView = 11 Then
            If lvInfo.FocusedItem IsNot Nothing Then
                ' Only rows whose name matches "C_*" are forwarded. With the toggle checked, the
                ' bound file is sent; otherwise the note file is resolved from the row's index.
                If lvInfo.FocusedItem.Name Like "C_*" Then
                    If Not CheckToggleButton.Checked Then
                        Dim sel As Integer
                        AppState.GetNoteFileIndex(lvInfo.FocusedItem.Name, sel)
                        Dim f As String = AppState.CurrentDisplay.NoteFile(sel, "", False)
                        AppState.MailDisplay.Forward(0, f, True)
                    Else
                        AppState.MailDisplay.Forward(0, AppState.MailDisplay.BindFile, True)
                    End If
                End If
            End If
        Else
            ' Outside view 11, the note is taken from _modeElevenId instead of from a focused row.
            Dim f As String = AppState.CurrentDisplay.NoteFile(_modeElevenId, "", False)
            AppState.MailDisplay.Forward(0, f, True)
        End If
    End Sub


    ''' <summary>
    ''' ShowDialog blocks, so _isBusy stays True for as long as the settings dialog is open. The
    ''' progress value is reset before each showing.
    ''' </summary>
    Private Sub SettingsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingsButton.Activate
        _isBusy = True
        My.Forms.SettingsForm.ProgressMinimum = 0
        My.Forms.SettingsForm.ProgressValue = 0
        My.Forms.SettingsForm.ShowDialog()
        _isBusy = False
    End Sub

    Private Sub AboutClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutButton.Activate
        ' The Using block disposes the form once its modal dialog closes.
        Using f As New MoveableForm
            f.ShowDialog()
        End Using
    End Sub

    Private Sub RecycleConfirmClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenuItem.Activate
        CutMenuItem.Checked = Not CutMenuItem.Checked
        ' The flag is stored as the text of the Boolean and read back by RecycleMenuOpening.
        AppState.ProfileWriteString("Setting", "RecycleConfirm", CStr(CutMenuItem.Checked))
    End Sub

    Private Sub RecycleMenuOpening(ByVal sender As Object, ByVal e As BeforePopupEventArgs) Handles EditPopup.BeforePopup
        If IsNumeric(CutMenuItem.Text) Then
            AppState.MhtBuilder.ResourceLoadRibbonStrings(EditPopup)
        End If
        ' When the setting is missing, the default of 1 shows the item as checked.
        CutMenuItem.Checked = AppState.ProfileGetString("Setting", "RecycleConfirm", 1)
    End Sub

    Private Sub NewWindowClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewWindowButton.Activate
        AppState.MapForm.NewWindow(False, "", "", Nothing, 1, "", "", False)
    End Sub

    Private Sub ReloadClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReloadButton.Activate
        OnNewActionClick(sender, e)
    End Sub

    ''' <summary>
    ''' gNewItemHomeView is True only while OnNewActionClick runs, which separates this path from a
    ''' plain reload.
    ''' </summary>
    Private Sub ReloadAllClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReloadAllButton.Activate
        AppState.gNewItemHomeView = True
        OnNewActionClick(sender, e)
        AppState.gNewItemHomeView = False
    End Sub

    ''' <summary>
    ''' Loads localized captions into the popup's first item while ItemsMenuItem still shows a
    ''' numeric caption.
    ''' </summary>
    Private Sub ItemsMenuOpening(ByVal sender As Object, ByVal e As BeforePopupEventArgs) Handles ItemsPopup.BeforePopup
        If IsNumeric(ItemsMenuItem.Text) Then
            AppState.MhtBuilder.ResourceLoadRibbonStrings(sender.Items(0))
        End If
    End Sub

End Class
End Namespace

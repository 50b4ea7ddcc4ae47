' Handles ribbon, menu and list events of the main form: the week default, a view switch, drops
' onto the status bar, calendar subscriptions, sharing and forwarding, contact maps, and the
' right-click menus and count text of the lists. Subscriptions live in Calendar settings: a comma
' list of URLs under "Subscribe", plus one tab-joined record per URL, keyed by the CRC32 of that
' URL. Button_32 adds a URL and starts method_423 on a background thread. That thread runs
' SubscribeCalendar for new or stale entries and, if anything changed, hands FillTree and
' method_203 back to the UI thread through Invoke. The iCal menu handlers reach the same record
' through a key taken from the tree node's name. The task list's right-click menus set int_2 and
' int_3, which the status-bar drop reads later.
Imports WinPIM15
Imports Divelements.SandRibbon
Imports System.Threading

Namespace WinPIM
Partial Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    Private Sub MenuItem_76_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_76.Activate

        ' Stores 0 as the Calendar WeekDefault setting; MenuItem_77 stores 1 instead.
        Class5.smethod_87("Calendar", "WeekDefault", 0)

    End Sub

    Private Sub MenuItem_77_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_77.Activate

        Class5.smethod_87("Calendar", "WeekDefault", 1)

    End Sub

    Private Sub MenuItem_49_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_49.Activate

        bool_9 = False
        bool_10 = False
        bool_8 = True

        ' CurrentView is reset to -1 before method_15(7) is called, so 7 is not already the
        ' current view when that call runs.
        Class5.CurrentView = -1

        bool_13 = True
        Call method_15(7)

    End Sub

    Private Sub Button_27_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_27.Activate

        With frmFinder
            .Show()
            .TabStrip.SelectedIndex = 5
            ' The finder's search (setFindValue) runs only when the RecycleBin setting is 1. A
            ' missing setting defaults to -1.
            If Class5.smethod_1("WinPIM", "Setting", "RecycleBin", CStr(-1)) = 1 Then .setFindValue()
            .txtFind.Focus()
        End With

    End Sub

    Private Sub method_421(ByVal sender As Object, ByVal e As DragEventArgs) Handles sbStatusBar.DragDrop

        ' The drop acts on whatever is focused in the current view; a tree node passes its single
        ' Tag with 1, and a list passes its selected ids with -1.
        Select Case Class5.CurrentView

            Case Is < 7

                With Me

                    If .tvTreeView.Focused Then
                        Class5.contactModule.TryExecute(CStr(treeNode_1.Tag), 1, "")
                    End If

                    If .lvListView.Focused Then
                        Class5.contactModule.TryExecute(Class5.GetSelectedIds(lvListView), -1, "")
                    End If

                End With

            Case 13
                If tvMail.Focused Then
                    Class5.mailModule.Delete(CStr(treeNode_1.Tag), 1, "")
                End If
                If lvMail.Focused Then
                    Class5.mailModule.Delete(Class5.GetSelectedIds(lvMail), -1, "")
                End If
            Case 11
                If tvInfo.Focused Then
                    Call Class5.noteModule.Delete(CStr(treeNode_1.Tag), 1, "")
                End If
                If lvInfo.Focused Then
                    Call Class5.noteModule.Delete(Class5.GetSelectedIds(lvInfo), -1, "")
                End If
            Case 9
                Dim i As Integer
                Dim sTask, sContact, sEmail As String
                ' Walks the task rows from the bottom up and sorts the selected ones by name
                ' prefix into three comma lists (task, contact, mail) of their Tags. Only lists
                ' that end up non-empty are passed on, and method_203 runs afterwards.
                For i = lvTask.Items.Count - 1 To 0 Step -1
                    If lvTask.Items(i).Selected Then
                        If lvTask.Items(i).Name Like "Task_*" Then Class5.AppendDelimited(sTask, CStr(lvTask.Items(i).Tag), ",", False)
                        If lvTask.Items(i).Name Like "Contact_*" Then Class5.AppendDelimited(sContact, CStr(lvTask.Items(i).Tag), ",", False)
                        If lvTask.Items(i).Name Like "Mail_*" Then Class5.AppendDelimited(sEmail, CStr(lvTask.Items(i).Tag), ",", False)
                    End If
                Next
                If sTask = "" Then
                Else
                    Class5.taskModule.RecordExists(sTask, -1, "")
                End If
                If sContact = "" Then
                Else
                    Class5.contactModule.TryExecute(sContact, -1, "")
                End If
                If sEmail = "" Then
                Else
                    Class5.mailModule.Delete(sEmail, -1, "")
                End If
                Call method_203()
                Exit Select
            ' int_3 and int_2 are set by the item menus, e.g. 3 for mail and 4 for contact in
            ' TaskListMouseUp. Any other code deletes an appointment.
            Case 7
                Select Case int_3
                    Case 2
                        Call Class5.dbtask_0.Delete(int_2, False)
                    Case 3
                        Call Class5.dbmail_0.Delete(int_2)
                    Case 4
                        Call Class5.dbcontact_0.Delete(int_2, False)
                    Case Else
                        Call Class5.dbappointment_0.Delete(int_2, Date.MinValue, False)
                End Select
                Exit Select

        End Select

    End Sub

    Private Sub method_422(ByVal sender As Object, ByVal e As DragEventArgs) Handles sbStatusBar.DragOver

        With sbStatusBar
            ' The drop position is in screen coordinates, so it is mapped into the status bar's
            ' client space before the hit test. Only a point inside Button_27 accepts the drop, as
            ' a Move.
            Dim pt As Point = .PointToClient(New Point(e.X, e.Y))
            If Not Button_27.Bounds.Contains(pt) Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Move
            End If
        End With

    End Sub

    Private Sub Button_32_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_32.Activate

        Dim strText As String

        ' Returns when the input box reports false; the entered URL comes back in strText.
        If Not Class5.common_0.InputBoxEx(ResourceStrings.GetString(50148), strText, ResourceStrings.GetString(50147), "") Then Return

        ' Read-only mode stops here, before any setting is written.
        If Class5.IsReadOnlyMode() Then Return

        Dim strSubscribe As String = Class5.smethod_86("Calendar", "Subscribe", "")
        ' Only a URL equal to one in the stored list (case aside) counts as already subscribed.
        For Each strOld As String In Split(strSubscribe, ",")
            If String.Compare(strOld, strText, True) = 0 Then Return
        Next

        ' Example: a stored list of "a,b" plus the URL "c" is saved as "a,b,c".
        Call Class5.AppendDelimited(strSubscribe, strText, ",", False)
        Call Class5.smethod_87("Calendar", "Subscribe", strSubscribe)

        ' The setting key for a subscription is the CRC32 of its URL, so the same URL always maps
        ' to the same record.
        Dim strKey As String = GetCRC32(strText)
        ' SubscribedCalendars keeps every key wrapped in ",," pairs. Example: starting empty and
        ' adding A gives ",,A,,"; adding B after that gives ",,A,,B,,".
        If Class5.calendarModule.SubscribedCalendars <> "" Then
            Class5.calendarModule.SubscribedCalendars = Class5.calendarModule.SubscribedCalendars & strKey & ",,"
        ElseIf Class5.calendarModule.SubscribedCalendars = "" Then
            Class5.calendarModule.SubscribedCalendars = ",," & strKey & ",,"
        End If
        ' An empty record marks the URL as new, so method_423 subscribes to it on its first pass.
        Call Class5.smethod_87("Calendar", strKey, "")

        ' Only one refresh thread runs at a time; if one is still alive, no second thread is
        ' started.
        If thread_2 IsNot Nothing Then
            If thread_2.IsAlive Then Return
        End If

        thread_2 = New Thread(AddressOf method_423)
        thread_2.Priority = ThreadPriority.BelowNormal
        thread_2.Start()


    End Sub
    ''' <summary>
    ''' Runs on the background thread. It works through every stored URL: new ones (empty record)
    ''' are subscribed to for the first time, and the others are refreshed once their stored
    ''' timestamp is old enough.
    ''' </summary>
    Private Sub method_423()

        ' Any error is skipped and execution carries on with the next statement, so a single bad
        ' URL does not end the loop.
        On Error Resume Next

        Dim strSubscribe As String = Class5.smethod_86("Calendar", "Subscribe", "")
        If strSubscribe = "" Then Return

        Dim strSplitSubscribe() As String = Split(strSubscribe, ",")

        Dim i As Integer
        Dim strKey As String
        Dim bChanged As Boolean
        Dim strName As String
        Dim strFile As String
        For i = 0 To UBound(strSplitSubscribe)

            strKey = GetCRC32(strSplitSubscribe(i))
            Dim str_Value As String = Class5.smethod_86("Calendar", strKey, "")
            If str_Value = "" Then
                If Class5.calendarModule.SubscribeCalendar(strSplitSubscribe(i), strName, strFile) Then
                    bChanged = True
                    ' The record has five tab-separated fields: 0 is the refresh time, 1 the name,
                    ' 2 the URL, 3 the style (starting at "0"), and 4 the file. CalendarItemClick,
                    ' mICalDel and mICalCopy read these fields by the same positions.
                    Call Class5.smethod_87("Calendar", strKey, Now() & vbTab & strName & vbTab & strSplitSubscribe(i) & vbTab & "0" & vbTab & strFile)
                Else
                    ' A new URL whose first subscription fails is removed from the Subscribe list,
                    ' and the shortened list is saved at once.
                    Class5.RemoveItem(strSubscribe, strSplitSubscribe(i), ",")
                    Call Class5.smethod_87("Calendar", "Subscribe", strSubscribe)
                End If
                Continue For
            End If

            Dim str_Arr() As String = Split(str_Value, vbTab)
            ' A record with fewer than two fields is widened to five, and its time is set to one
            ' day ago, which forces the refresh below.
            If str_Arr.Length < 2 Then ReDim Preserve str_Arr(4) : str_Arr(0) = Now.AddDays(-1).ToString

            ' Entries refreshed within about the last hour are skipped. Example: a refresh 30
            ' minutes ago gives 0 and is skipped; one 3 hours ago gives 3 and is refreshed.
            If DateDiff(DateInterval.Hour, Class5.ParseDate(str_Arr(0)), Now) <= 1 Then Continue For

            If Class5.calendarModule.SubscribeCalendar(strSplitSubscribe(i), strName, strFile) Then
                str_Arr(0) = Now()
                bChanged = True
                Call Class5.smethod_87("Calendar", strKey, Join(str_Arr, vbTab))
            End If

        Next

        If bChanged Then
            Dim method As New NoArgDelegate(AddressOf method_424)
            ' FillTree and method_203 touch controls, so they are run on the UI thread through
            ' Invoke rather than on this worker thread.
            Invoke(method)
        End If

    End Sub

    Private Sub method_424()

        FillTree()
        method_203()

    End Sub

    Private Sub mICalRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mICalRename.Click

        tvFilter.LabelEdit = True
        ' iCalMenu.Tag holds the tree node the menu was opened for; label editing is switched on
        ' before BeginEdit is called on it.
        iCalMenu.Tag.BeginEdit()

    End Sub

    Private Sub iCalMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles iCalMenu.Opening

        ' A numeric Text means the menu captions have not been loaded from resources yet.
        If IsNumeric(mICalDel.Text) Then Class5.common_0.ResourceLoadMenuStrings(iCalMenu)
        ' The style items are cleared and rebuilt on every opening, so each item is given its
        ' Click handler exactly once.
        mICalStyle.DropDownItems.Clear()

        Dim strStyle As String = ResourceStrings.GetString(40041) & vbTab & ResourceStrings.GetString(21252) & vbTab & ResourceStrings.GetString(21253)
        Dim i As Integer
        ' Three fixed styles come first, then nine named ones (NT_3 to NT_11), twelve in all. Each
        ' item's Tag is its position, 0 to 11, which CalendarItemClick stores as the style.
        For i = 3 To 11
            ' A style with no stored name falls back to resource 21254 plus its number. Example:
            ' NT_3 becomes that text followed by " 1".
            strStyle = strStyle & vbTab & Class5.smethod_86("Calendar", "NT_" & i, ResourceStrings.GetString(21254) & " " & (i - 2))
        Next

        Dim str() As String = Split(strStyle, vbTab)

        For i = 0 To UBound(str)
            With mICalStyle.DropDownItems.Add(str(i))
                .Tag = i
                AddHandler .Click, AddressOf CalendarItemClick
            End With
        Next

    End Sub
    Private Sub CalendarItemClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The record key is the node's name from its fifth character on.
        Dim strIniFile As String = Class5.smethod_86("Calendar", Mid(iCalMenu.Tag.Name, 5), "")
        Dim strSplit() As String = Split(strIniFile, vbTab)
        ' A short record is widened so that index 3, the style field, can be written.
        If strSplit.Length < 4 Then ReDim Preserve strSplit(4)

        strSplit(3) = sender.tag

        Call Class5.smethod_87("Calendar", Mid(iCalMenu.Tag.Name, 5), Join(strSplit, vbTab))

        ' Every stored appointment from this calendar's URL (field 2) gets the new style; quotes
        ' in the URL are doubled for the SQL literal.
        Class5.dbappointment_0.Execute("update main set Style=" & sender.tag & " where URL='" & Replace(strSplit(2), "'", "''") & "'", False)

        method_203()

    End Sub

    Private Sub mICalDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mICalDel.Click

        ' Nothing is removed unless the user confirms with OK.
        If MsgBox(ResourceStrings.GetString(21909) & vbCrLf & iCalMenu.Tag.text, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Return

        Dim strIniFile As String = Class5.smethod_86("Calendar", Mid(iCalMenu.Tag.Name, 5), "")
        Dim strSplit() As String = Split(strIniFile, vbTab)
        ' Records without a URL field (index 2) are left untouched.
        If strSplit.Length < 3 Then Return

        Dim strURL As String = strSplit(2)
        strIniFile = Class5.smethod_86("Calendar", "Subscribe", "")
        Class5.RemoveItem(strIniFile, strURL, ",")
        Class5.smethod_87("Calendar", "Subscribe", strIniFile)

        ' Deletes every appointment that came from this URL.
        Class5.dbappointment_0.Execute("delete from main where URL='" & Replace(strURL, "'", "''") & "'", False)

        ' Both downloader caches are cleared so FillTree rebuilds them without the deleted
        ' calendar.
        Class5.calendarModule.SharedUsers = ""
        Class5.calendarModule.SubscribedCalendars = ""
        FillTree()
        method_203()

    End Sub
    Private Sub mICalCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mICalCopy.Click

        Dim strIniFile As String = Class5.smethod_86("Calendar", Mid(iCalMenu.Tag.Name, 5), "")
        Dim strSplit() As String = Split(strIniFile, vbTab)
        ' Copies the subscription's URL to the clipboard, but only when the record has a non-empty
        ' URL field.
        If strSplit.Length < 3 Then Return
        If strSplit(2) = "" Then Return

        Clipboard.SetText(strSplit(2))

    End Sub
    Private Sub Button_33_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_33.Activate

        ' Sharing is only wired for the notes view (11) and the mail view (13); any other view
        ' does nothing.
        Select Case Class5.CurrentView
            Case 11
                ShareInfoItem(sender, e)
            Case 13
                ShareMailItem(sender, e)
        End Select

    End Sub
    Private Sub ShareInfoItem(ByVal sender As Object, ByVal e As System.EventArgs)

        ' With Button_47 checked, the bound file is shared rather than a single item. Otherwise
        ' the id is parsed from the focused item's name, and nothing happens when no item has
        ' focus.
        If Button_47.Checked Then
            Class5.dbnote_0.Share(Class5.dbmail_0.BindFile)
        Else
            Dim iItemID As Integer
            If lvInfo.FocusedItem Is Nothing Then Return
            Class5.ParseItemId(lvInfo.FocusedItem.Name, iItemID)
            Class5.dbnote_0.Share(CStr(iItemID))
        End If

    End Sub
    Private Sub ShareMailItem(ByVal sender As Object, ByVal e As System.EventArgs)

        If Button_47.Checked Then
            Class5.dbmail_0.Share(Class5.dbmail_0.BindFile)
        Else
            Dim iItemID As Integer
            If lvMail.FocusedItem Is Nothing Then Return
            Class5.ParseItemId(lvMail.FocusedItem.Name, iItemID)
            Class5.dbmail_0.Share(CStr(iItemID))
        End If

    End Sub

    Private Sub Popup_10_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_10.BeforePopup

        RebuildRibbonPopup(sender)

        ' MenuItem_51 is shown only when gIsAdmin or bool_12 is set.
        MenuItem_51.Visible = Class5.gIsAdmin Or Class5.bool_12

    End Sub

    Private Sub MenuItem_53_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_53.Activate

        ' Passes the Home street, city, state, country and postal code fields to OpenMap;
        ' MenuItem_54 and MenuItem_55 do the same with the Company and Other fields.
        Class5.dbcontact_0.OpenMap(Class5.dbcontact_0.GetField(DBContact.ContactFields.Home_Street), Class5.dbcontact_0.GetField(DBContact.ContactFields.Home_City), Class5.dbcontact_0.GetField(DBContact.ContactFields.Home_State), Class5.dbcontact_0.GetField(DBContact.ContactFields.Home_Country), Class5.dbcontact_0.GetField(DBContact.ContactFields.Home_PostalCode))

    End Sub

    Private Sub MenuItem_54_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_54.Activate

        Class5.dbcontact_0.OpenMap(Class5.dbcontact_0.GetField(DBContact.ContactFields.Company_Street), Class5.dbcontact_0.GetField(DBContact.ContactFields.Company_City), Class5.dbcontact_0.GetField(DBContact.ContactFields.Company_State), Class5.dbcontact_0.GetField(DBContact.ContactFields.Company_Country), Class5.dbcontact_0.GetField(DBContact.ContactFields.Company_PostalCode))

    End Sub

    Private Sub MenuItem_55_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_55.Activate

        Class5.dbcontact_0.OpenMap(Class5.dbcontact_0.GetField(DBContact.ContactFields.Other_Street), Class5.dbcontact_0.GetField(DBContact.ContactFields.Other_City), Class5.dbcontact_0.GetField(DBContact.ContactFields.Other_State), Class5.dbcontact_0.GetField(DBContact.ContactFields.Other_Country), Class5.dbcontact_0.GetField(DBContact.ContactFields.Other_PostalCode))

    End Sub

    ''' <summary>
    ''' The context-menu map items reuse the ribbon handlers, so both entry points open the same
    ''' address.
    ''' </summary>
    Private Sub mMapHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMapHome.Click

        MenuItem_53_Activate(sender, e)

    End Sub

    Private Sub mMapCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMapCompany.Click

        MenuItem_54_Activate(sender, e)

    End Sub

    Private Sub mMapOther_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMapOther.Click

        MenuItem_55_Activate(sender, e)

    End Sub

    Private Sub ListRightClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvListView.MouseUp

        ' Only a right click on empty space opens ContactMenu; a right click on an item falls
        ' through without any action here.
        If e.Button <> MouseButtons.Right Then Exit Sub

        If lvListView.HitTest(e.X, e.Y).Item Is Nothing Then
            ContactMenu.Show(lvListView, e.X, e.Y)
            Exit Sub
        End If

    End Sub

    Private Sub RefreshContactCount() Handles lvListView.SelectAllRequested

        ' The status text formats resource 30131 with the total item count and the value of
        ' GetNativeMessageResult; the other count handlers below do the same for their own lists.
        SetStatusText(ResourceStrings.FormatString(30131, lvListView.Items.Count, lvListView.GetNativeMessageResult(), ""))

    End Sub

    Private Sub RefreshInfoCount() Handles lvInfo.SelectAllRequested

        SetStatusText(ResourceStrings.FormatString(30131, lvInfo.Items.Count, lvInfo.GetNativeMessageResult(), ""))

    End Sub

    Private Sub RefreshMailCount() Handles lvMail.SelectAllRequested

        SetStatusText(ResourceStrings.FormatString(30131, lvMail.Items.Count, lvMail.GetNativeMessageResult(), ""))

    End Sub

    Private Sub TaskListMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTask.MouseUp

        ' iColWidth becomes the combined width of the columns displayed to the left of column 0,
        ' which is where column 0's text starts.
        Dim iColIndex As Integer = lvTask.Columns(0).DisplayIndex
        Dim iColWidth As Integer = 0
        Dim i As Integer

        For i = 0 To lvTask.Columns.Count - 1
            If lvTask.Columns(i).DisplayIndex < iColIndex Then iColWidth = iColWidth + lvTask.Columns(i).Width
        Next i

        Dim Item As ListViewItem

        Item = lvTask.GetItemAt(e.X, e.Y)

        If Item Is Nothing Then

            If e.Button = MouseButtons.Right Then TaskItemMenu.Show(lvTask, e.X, e.Y)

        Else

            If Item.StateImageIndex Then

                ' The expand glyph is 16 pixels wide and is indented by the level stored in
                ' SubItems(1).Tag. Example: with no columns to the left and a level of 2, the
                ' glyph spans x from 32 to 48.
                If e.X >= iColWidth + Item.SubItems(1).Tag * 16 And _
                    e.X <= iColWidth + (Item.SubItems(1).Tag + 1) * 16 Then

                    ' State image 2 collapses the row by removing its child rows; any other
                    ' non-zero state expands it through ShowChildren.
                    If Item.StateImageIndex <> 2 Then
                        Call Class5.taskModule.ShowChildren(CInt(Item.Tag), True)
                    Else
                        Call Class5.taskModule.RemoveItemWithChildren(Item.Index)
                    End If

                End If

            End If

            ' Clicks within the first 24 pixels are handled separately below: a left click goes to
            ' method_221, and a right click shows ItemTag for mail and contact rows.
            If e.X > 24 Then

                If e.Button = MouseButtons.Right Then

                    ' A right click over the memo columns (2 or 9) opens ItemTag for mail and
                    ' contact rows, and TaskItemMenu for all other rows.
                    If ValidateMousePointIsMemo(lvTask, 2, e) Or ValidateMousePointIsMemo(lvTask, 9, e) Then

                        If Not (Item.Name Like "Mail_*" Or Item.Name Like "Contact_*") Then
                            TaskItemMenu.Show(lvTask, e.X, e.Y)
                        Else
                            ItemTag.Show(lvTask, e.X, e.Y)
                        End If

                    ElseIf Item.Name Like "Mail_*" Then

                        Class5.SelectListItem(lvTask, Item.Index)

                        ' Records the mail row (int_3 = 3, with its id in int_2) so that a later
                        ' drop on the status bar in view 7 deletes that mail.
                        int_13 = Item.Tag
                        int_3 = 3
                        int_2 = CInt(Item.Tag)

                        MailItemMenu.Show(lvTask, e.X, e.Y)

                    ElseIf Not Item.Name Like "Contact_*" Then

                        TaskItemMenu.Show(lvTask, e.X, e.Y)

                    Else

                        Class5.SelectListItem(lvTask, Item.Index)
                        ' Moves the contact pointer to this row's contact before ContactItemMenu
                        ' opens, and records the row as a contact (int_3 = 4) for a later drop.
                        Class5.dbcontact_0.SetPointer(CStr(Item.Tag))
                        int_3 = 4
                        int_2 = CInt(Item.Tag)
                        ContactItemMenu.Show(lvTask, e.X, e.Y)

                    End If

                End If

            ElseIf e.Button = MouseButtons.Left Then

                method_221(Item)

            ElseIf e.Button = MouseButtons.Right Then

                If Item.Name Like "Mail_*" Or Item.Name Like "Contact_*" Then

                    Class5.SelectListItem(lvTask, Item.Index)
                    ItemTag.Show(lvTask, e.X, e.Y)

                End If

            End If

        End If

        ' The count text is refreshed after every mouse-up, because the click may have changed the
        ' selection or added or removed rows.
        SetStatusText(ResourceStrings.FormatString(30131, lvTask.Items.Count, lvTask.GetNativeMessageResult(), ""))

    End Sub

    Private Sub RefreshTaskCount() Handles lvTask.SelectAllRequested

        SetStatusText(ResourceStrings.FormatString(30131, lvTask.Items.Count, lvTask.GetNativeMessageResult(), ""))

    End Sub

    Private Sub RefreshTimeCount() Handles lvTime.SelectAllRequested

        SetStatusText(ResourceStrings.FormatString(30131, lvTime.Items.Count, lvTime.GetNativeMessageResult(), ""))

    End Sub

    Private Sub Button_35_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_35.Activate

        Dim Item As Integer

        ' lvTask.Items.Count is read again on each pass, because collapsing a row removes its
        ' children and shrinks the list.
        Do While Item <> lvTask.Items.Count

            Select Case Class5.taskModule.GetItemState(Item, 0)
                Case TaskListController.ExpandState.Expanded
                    Call Class5.taskModule.RemoveItemWithChildren(Item)
            End Select

            Item += 1

        Loop

    End Sub

    Private Sub Button_36_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_36.Activate

        Class5.dbsms.NewSMS("", False)

    End Sub

    Private Sub Popup_11_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_11.BeforePopup

        ' Loads the popup's strings from resources only while a caption is still numeric.
        If IsNumeric(MenuItem_57.Text) Then Class5.common_0.ResourceLoadRibbonStrings(Popup_11)

    End Sub

    Private Sub Button_37_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_37.Activate

        If Class5.CurrentView = 11 Then
            ForwardNote(sender, e)
        End If

    End Sub
    Private Sub ForwardNote(ByVal sender As Object, ByVal e As System.EventArgs)

        If Class5.CurrentView = 11 Then

            If lvInfo.FocusedItem Is Nothing Then Exit Sub

            ' Only items whose name starts with "C_" are forwarded. With Button_47 checked the
            ' bound file goes; otherwise the focused note is sent as its note file.
            If lvInfo.FocusedItem.Name Like "C_*" Then
                If Button_47.Checked Then
                    Class5.dbmail_0.Forward(0, Class5.dbmail_0.BindFile, True)
                Else
                    ' In the list the focused note goes as its file.
                    Dim iItemID As Integer
                    Class5.ParseItemId(lvInfo.FocusedItem.Name, iItemID)
                    Class5.dbmail_0.Forward(0, Class5.dbnote_0.NoteFile(False, iItemID, "", False), True)
                End If
            End If

            Exit Sub

        End If

        ' Outside the notes view, the note identified by int_15 is written to a file and that file
        ' is forwarded.
        Dim strTempNote As String = Class5.dbnote_0.NoteFile(False, int_15, "", False)
        Class5.dbmail_0.Forward(0, strTempNote, True)


    End Sub
    Private Sub MenuItem_59_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_59.Activate

        ' bool_19 is true only while the wizard dialog is open, and both counters are set to 0
        ' before it is shown.
        bool_19 = True
        frmWizard.short_2 = 0
        frmWizard.short_1 = 0
        frmWizard.ShowDialog()
        bool_19 = False

    End Sub

    Private Sub MenuItem_60_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_60.Activate

        ' The Using block disposes the modal form once it closes.
        Using Form As New frmMoveable

            Form.ShowDialog()
        End Using


    End Sub

End Class
End Namespace

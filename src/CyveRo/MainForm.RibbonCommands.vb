' Dispatches the main form's ribbon menu commands, text commands written into SearchTextBox, list
' tooltips, and ItemListView mouse and drag events to helper routines of the form. ProcessCommand
' treats the search box as a mailbox: it reads a tab-separated command and at once overwrites the
' box with a reply line. Menu popup handlers refresh captions, check marks, visibility and enabled
' state from settings and global flags each time a menu opens. Toggle handlers flip a check mark,
' persist it with WriteSetting and reapply layout through LayoutPanels, which sizes the list,
' sidebar or calendar for the current intPIM.
Imports Rebex.Net
Imports System.Data.SQLite
Imports Microsoft.Win32
Imports System.Text
Imports CyveRo16
Imports System.IO
Imports LumenWorks.Framework.IO.Csv
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Rebex.Mime
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web


Namespace CyveRo
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    ''' <summary>
    ''' Parses the box text as fields split on tab, for example "open" tab "2" tab "15" gives str =
    ''' {"open","2","15"}, which opens appointment 15. The second field is compared with numeric
    ''' Case values, so "2" matches Case 2.
    ''' </summary>
    Private Sub ProcessCommand(sender As Object, e As EventArgs) Handles SearchTextBox.TextChanged

        Dim str() As String = Split(SearchTextBox.Text, vbTab)
        ' The command is read before the box is overwritten with strRowID, AppTitle and boolDonor
        ' joined by tabs. This assignment can raise TextChanged again, and that pass then has
        ' strRowID as its first field.
        SearchTextBox.Text = strRowID + vbTab + AppTitle + vbTab + CStr(boolDonor)
        Select Case str(0)

            ' Listed first with an empty body, so a first field equal to strRowID, including the
            ' reply just written, is ignored.
            Case strRowID

            Case "active"
                ' A pending login must succeed before the window is restored; a cancelled dialog
                ' leaves the form hidden and LoginRequired still set.
                If LoginRequired Then
                    If Not ShowLoginDialog() Then Exit Sub
                    LoginRequired = False
                End If
                With Me
                    .WindowState = ._restoreWindowState
                    .Show()
                End With

            Case "open"
                Select Case str(1)
                    Case 1
                        dbContacts.Show(CInt(str(2)), True, "", "")
                    Case 2
                        AppointmentIndex.ShowAppointment(CInt(str(2)), 0, Nothing, True)
                    Case 3
                        dbTask.Show(CInt(str(2)), True)
                End Select

            Case "new"
                Select Case str(1)
                    Case 1
                        dbContacts.NewWindow(False, "", "", Nothing, 1, "", "", False)
                    Case 2
                        intPIM = 9
                        SelectedDate = Today
                        dbAppointment.NewWindow(Today.Date, "", Nothing, Nothing, "", "", "", False, "")
                    Case 3
                        intPIM = 9
                        SelectedDate = Today
                        dbTask.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)
                    Case 4
                        Me.OpenNewWindow(Nothing, 0)
                    Case 6
                        ' The third field, used as the new mail's first argument, is optional;
                        ' without it the mail window opens with an empty string.
                        If UBound(str) > 1 Then
                            dbMail.NewWindow(str(2), 0, False, Nothing)
                        Else
                            dbMail.NewWindow("", 0, False, Nothing)
                        End If
                End Select

            Case "search"
                ' Unlike "active", a successful login here does not clear LoginRequired.
                If LoginRequired Then
                    If Not ShowLoginDialog() Then Exit Sub
                End If
                ReportViews.Show()
                ReportViews.txtFind.Focus()
                ReportViews.Activate()

            Case "file"

                ' Each extension test is separate, so a path is handled by the opener whose
                ' pattern it matches.
                If str(1) Like "*.vcf" Then dbContacts.NewWindow(str(1))
                If str(1) Like "*.ics" Then AppointmentIndex.OpenNewWindow(str(1))
                If str(1) Like "*.eml" Then dbMail.ShowFile(str(1))

            Case "free"
                RemoveFromOpener()

            Case "end"
                EndOK = True

        End Select
    End Sub

    Private Sub HandleCleanupClick(sender As Object, e As EventArgs) Handles RibbonMenuItemTwo2.Activate

        SetWindowStyle()
    End Sub


    Private Sub OpenWebsite(sender As Object, e As EventArgs) Handles WebsiteMenuItem.Activate

        LoadPage("http://www.organizer.example", 2)
    End Sub

    Private Sub HandleRelayClick(sender As Object, e As EventArgs) Handles ResetLayoutMenuItem.Activate

        ResetLayout()
    End Sub

    Private Sub RunRepairTool(sender As Object, e As EventArgs) Handles RepairMenuItem.Activate

        ' Starts the executable from strRunPath with normal focus and does not wait for it to
        ' exit.
        Shell(strRunPath & "fix16.exe", AppWinStyle.NormalFocus, False, -1)
    End Sub

    Private Sub ShowOptions(sender As Object, e As EventArgs) Handles RibbonMenuItemSix.Activate

        OpenOptions(Me)
    End Sub

    Private Sub ShowDialogAndRefresh(sender As Object, e As EventArgs) Handles RibbonMenuItemSeven.Activate

        ' The dialog is disposed after it closes, and ValidateRegistration runs only once it has
        ' been dismissed.
        frmPreferences.ShowDialog()
        frmPreferences.Dispose()
        ValidateRegistration()
    End Sub

    Private Sub ShowSettingsDialog(sender As Object, e As EventArgs) Handles LicenseMenuItem.Activate

        frmLicense.ShowDialog()
        frmLicense.Dispose()
    End Sub

    Private Sub UpdateRibbonPopupState(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles FileMenuPopup.BeforePopup

        ' RebuildRibbonPopup runs only while RibbonMenuItemTwo2's caption parses as a number.
        If IsNumeric(RibbonMenuItemTwo2.Text) Then RebuildRibbonPopup(sender)
        If boolCloud Then

            If boolDonor Then
                RibbonMenuItem15.Text = ResourceStrings.GetString(22415)
            Else
                RibbonMenuItem15.Text = ResourceStrings.GetString(22416)

            End If

        Else
            ' Nothing in this handler sets these three items visible again, so once hidden they
            ' stay hidden on later openings.
            RibbonMenuItemSix.Visible = False
            RibbonMenuItemSeven.Visible = False
            RibbonMenuItem15.Visible = False


        End If

    End Sub

    Private Sub UpdateRibbonEnabledState(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles PlanMenuPopup.BeforePopup

        If IsNumeric(SaveMenuItem.Text) Then RebuildRibbonPopup(sender)
        SaveMenuItem.Enabled = boolPIM
        ' The item is enabled only when boolPIM is set and boolEncrypt is not.
        RibbonMenuItemEleven.Enabled = boolPIM And Not boolEncrypt

    End Sub



    Private Sub ShowRelatedItems(sender As Object, e As EventArgs) Handles RelationMenuItem.Activate
        Dim intRowID, intRowID1 As Integer
        ' The focused item takes precedence; if none is focused, the first selected item is used,
        ' and with no selection ShowRelation gets an empty string.
        If lvListView.FocusedItem IsNot Nothing Then

            GetUnicIDfromListview(lvListView.FocusedItem.Name, intRowID)
            ' The list item's name is converted to a row id, and the UID for that row in table
            ' main is passed to ShowRelation.
            dbContacts.ShowRelation(dbContacts.Query("select UID from main where rowid=" & intRowID))
        Else
            If lvListView.SelectedIdentifiers() > 0 Then
                GetUnicIDfromListview(lvListView.FirstSelectedIdentifier().Name, intRowID1)
                dbContacts.ShowRelation(dbContacts.Query("select UID from main where rowid=" & intRowID1))
            Else
                dbContacts.ShowRelation("")
            End If

        End If
    End Sub

    Private Sub HandleRefreshClick(sender As Object, e As EventArgs) Handles ResortMenuItem.Activate

        ShowSelectedTab()
    End Sub

    Private Sub LoadCalendarMenuState(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles CalendarMenuPopup.BeforePopup

        Dim intSync As Integer

        If IsNumeric(RibbonMenuItemSixteen.Text) Then
            MhtBuilder.ResourceLoadRibbonStrings(sender.Items(0))
        End If

        ' MonthDefault defaults to 1. Value 0 checks RibbonMenuItem18 and RibbonMenuItem162, value
        ' 1 checks RibbonMenuItem19 and RibbonMenuItem17, and any other value leaves all four
        ' unchecked.
        intSync = CInt(ReadSetting("Calendar", "MonthDefault", 1))
        RibbonMenuItem18.Checked = intSync = 0
        RibbonMenuItem19.Checked = intSync = 1
        RibbonMenuItem162.Checked = intSync = 0
        RibbonMenuItem17.Checked = intSync = 1

        RibbonMenuItemSixteen.Checked = _showAdjacentDays
    End Sub

    Private Sub ToggleOtherDays(sender As Object, e As EventArgs) Handles RibbonMenuItemSixteen.Activate
        RibbonMenuItemSixteen.Checked = Not RibbonMenuItemSixteen.Checked
        _showAdjacentDays = RibbonMenuItemSixteen.Checked
        ' The new state is saved under "Setting"/"OtherDays". The trees are reloaded only when
        ' none of IsWeekView, IsLocked or DayMode is set.
        WriteSetting("Setting", "OtherDays", _showAdjacentDays)
        If Not (IsWeekView Or IsLocked Or DayMode) Then SaveAndLoadTrees()
    End Sub

    Private Sub ShowDaysView(sender As Object, e As EventArgs) Handles DayViewMenuItem.Activate
        SetViewMode(3)
    End Sub



    Private Sub ShowListTooltip(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs)
        Dim rowid As Integer
        Dim TTmessage As String
        Dim Kind As Short
        Dim Title As String
        Dim ContactTitle As String
        Dim boolTitle As Boolean
        If ContactToolTip.Tag Is Nothing Then ContactToolTip.Tag = ""
        Select Case e.AssociatedControl.Name

            Case "lvListView", "lvPlan", "lvTask", "lvMail", "lvInfo"

                Dim lvTest As ListView = e.AssociatedControl
                ' Hit-tests at the last recorded mouse position rather than at the tooltip's own
                ' position, which gives both the row and the cell under the pointer.
                Dim item As ListViewItem = lvTest.HitTest(CInt(_lastMouseX), CInt(_lastMouseY)).Item
                Dim lvsub As ListViewItem.ListViewSubItem = lvTest.HitTest(CInt(_lastMouseX), CInt(_lastMouseY)).SubItem

                If item Is Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
                If Not lvsub Is Nothing Then
                    ' A cell whose name has no underscore switches to the cell-text branch below
                    ' instead of the item detail tooltip.
                    If InStr(lvsub.Name, "_") = 0 Then boolTitle = True
                End If
                ' Kind comes from the item name prefix (Time_ 1, Task_ 2, Mail_ 3, Contact_ 4).
                ' Unprefixed items fall back on intPIM: 7 gives 1, 9 gives 2, 11 gives 5, 13
                ' cancels the tooltip, and anything else gives 4.
                If Not boolTitle Then
                    If item.Name Like "Task_*" Then
                        Kind = 2
                    ElseIf item.Name Like "Mail_*" Then
                        Kind = 3
                    ElseIf item.Name Like "Contact_*" Then
                        Kind = 4
                    ElseIf item.Name Like "Time_*" Then
                        Kind = 1
                    Else
                        Select Case intPIM
                            Case 7
                                Kind = 1
                            Case 9
                                Kind = 2
                            Case 11
                                Kind = 5
                            Case 13
                                Kind = 3
                                e.Cancel = True
                                Exit Sub
                            Case Else
                                Kind = 4
                        End Select
                    End If
                    ' The tag caches Kind joined to the item name, for example Kind 2 and
                    ' "Task_15" give "2Task_15", so the detail text is rebuilt only when the
                    ' pointer moves to a different item or kind.
                    If ContactToolTip.Tag <> Kind & item.Name Then
                        GetRowIDfromListview(item.Name, rowid)
                        ContactToolTip.Tag = Kind & item.Name
                        Select Case Kind
                            Case 1
                                TTmessage = AppointmentIndex.GetAppointmentDescription(rowid)
                                ContactToolTip.ToolTipTitle = dbAppointment.GetBufferField(DBAppointment.AppointmentFields.Subject)
                            Case 2
                                TTmessage = TaskIndex.MakeDetailString(rowid, False)
                                ContactToolTip.ToolTipTitle = TaskIndex.GetField(DBTask.TaskFields.taskTitle)
                            Case 3
                                TTmessage = MailIndex.MakeDetailString(rowid)
                                ContactToolTip.ToolTipTitle = MailIndex.GetField(DBMail.EMailFields.tgSubject)
                            Case 4
                                Dim strID As String = ""
                                If tvTreeView.SelectedNode IsNot Nothing Then strID = tvTreeView.SelectedNode.Name
                                Dim ContactT As New DBContact.Item(rowid)
                                ' The flag passed to Tips is True when the tree selection is
                                ' "C_0", "Recent" or starts with "search", or when the item name
                                ' has more than one underscore.
                                TTmessage = dbContacts.Tips(ContactT, IIf(strID = "C_0" Or strID = "Recent" Or strID Like "search*", True, False) Or HasMultipleUnderscores(item), False, False, ContactTitle)
                                ContactToolTip.ToolTipTitle = ContactTitle
                            Case 5
                                ' Nodes whose name starts with "Info" get no tooltip. Otherwise
                                ' the flag also becomes True when strSearch is non-empty.
                                If Not tvInfo.SelectedNode.Name Like "Info*" Then
                                    Dim NoteT As New DBNote.Item(rowid)
                                    TTmessage = dbNotes.Tips(NoteT, strSearch <> "" Or HasMultipleUnderscores(item) Or tvInfo.SelectedNode.Name = "C_0" Or tvInfo.SelectedNode.Name Like "search*")
                                    ContactToolTip.ToolTipTitle = NoteT.GetField(DBNote.NoteFields.tgTitle)
                                Else
                                    e.Cancel = True

                                End If
                        End Select


                        ' An empty detail string is replaced by a single space before SetToolTip
                        ' is called.
                        If TTmessage <> "" Then ContactToolTip.SetToolTip(e.AssociatedControl, TTmessage) Else ContactToolTip.SetToolTip(e.AssociatedControl, " ")
                    End If
                Else
                    Title = lvsub.Name
                    ' An unnamed cell shows its own text only when it is truncated. Line breaks
                    ' are replaced by spaces before measuring, and the text counts as cut off when
                    ' it is wider than the cell bounds minus 2 pixels.
                    If Title = "" Then
                        Dim Repl As String = Replace(lvsub.Text, vbCrLf, " ")
                        Repl = Replace(Repl, vbLf, " ")


                        Using g As System.Drawing.Graphics = CreateGraphics()
                            If g.MeasureString(Repl, lvsub.Font).Width > lvsub.Bounds.Width - 2 Then Title = lvsub.Text
                        End Using
                    End If
                    ' Titles starting with ChrW(1) are cleared, which cancels the tooltip.
                    If Title Like ChrW(1) & "*" Then Title = ""
                    If Title <> "" Then
                        ' The same title as last time returns early without resetting the tooltip.
                        If ContactToolTip.Tag.ToString = Title Then Exit Sub
                        ContactToolTip.Tag = Title
                        ContactToolTip.ToolTipTitle = ""
                        ContactToolTip.SetToolTip(e.AssociatedControl, Title)

                    Else
                        e.Cancel = True

                    End If
                End If


        End Select
    End Sub

    Private Sub ToggleContactGroups(sender As Object, e As EventArgs) Handles ListGroupMenuItem.Activate
        ' When RemoveFromOpener returns True, the toggle is abandoned with the check mark
        ' unchanged.
        If RemoveFromOpener() Then Exit Sub
        ListGroupMenuItem.Checked = Not ListGroupMenuItem.Checked
        CanvasView.Visible = ListGroupMenuItem.Checked
        ' Calls with a Nothing event argument apply the state without saving it.
        If e IsNot Nothing Then WriteSetting("Contact", "ListGroup", ListGroupMenuItem.Checked)
        LayoutPanels(Nothing, Nothing)
        lvListView.ShowGroups = ListGroupMenuItem.Checked
    End Sub

    Private Sub LayoutPanels(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentSplit.Resize
        ' Layout is skipped until a view name is set, and while _layoutSuspended is True.
        If strViewName = "" Or _layoutSuspended Then Exit Sub
        ' For intPIM up to 6, the list fills Panel1. With grouping on, it is narrowed by the
        ' sidebar's width, and the sidebar is placed at the list's right edge at full height.
        If intPIM <= 6 Then
            ' In large-icon view the icon list is created before resizing and the icons are
            ' resized afterwards.
            If lvListView.View = View.LargeIcon Then lvListView.CreateIconList()
            If Not ListGroupMenuItem.Checked Then
                lvListView.SetBounds(0, 0, ContentSplit.Panel1.Width, ContentSplit.Panel1.Height)
            Else
                lvListView.SetBounds(0, 0, ContentSplit.Panel1.Width - CanvasView.Width, ContentSplit.Panel1.Height)
                CanvasView.SetBounds(lvListView.Width, 0, CanvasView.Width, ContentSplit.Panel1.Height)
            End If
            If lvListView.View = View.LargeIcon Then lvListView.ResizeIcons()
        End If
        ' For the calendar view, a locked layout is rebuilt; otherwise the controls are cleared
        ' and the calendar is redrawn into the buffer.
        If intPIM = 7 Then
            If CalendarCanvas.Visible Then
                If IsLocked Then
                    RebuildLayout()
                Else
                    ClearControls()
                    Me.DrawCalendar(_bufferGraphics, True, True, True, True)
                End If
            End If
        End If
    End Sub

    Private Sub OnSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles ContentSplit.SplitterMoved
        ' A fixed splitter triggers no relayout.
        If Not ContentSplit.IsSplitterFixed Then LayoutPanels(sender, e)
    End Sub

    Private Sub OnSidebarMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CanvasView.MouseClick
        ' A left click on a selected sidebar entry searches the items for that entry's text.
        If e.Button = Windows.Forms.MouseButtons.Left And CanvasView.SelectedIdentifiers > 0 Then SearchItemsByText(CanvasView.FirstSelectedIdentifier.Text)
    End Sub

    Private Sub RefreshSidebar(sender As Object, e As EventArgs) Handles CanvasView.MouseLeave
        CanvasView.Refresh()
    End Sub

    Private Sub ClearSidebarSelection(sender As Object, e As MouseEventArgs) Handles CanvasView.MouseMove
        ' Moving over the sidebar deselects its first selected entry, so a selection stays only
        ' until the pointer moves.
        If CanvasView.SelectedIdentifiers > 0 Then CanvasView.FirstSelectedIdentifier.Selected = False
    End Sub

    Private Sub ToggleHideIndex(sender As Object, e As EventArgs) Handles ItemsMenuItem.Activate

        ItemsMenuItem.Checked = Not ItemsMenuItem.Checked
        ' Only the check mark and the saved setting change; no relayout is done here.
        WriteSetting("Contact", "ListGroupHideIndex", ItemsMenuItem.Checked)
    End Sub


    ''' <summary>
    ''' Bound to DragDrop despite its name; it forwards the drop to HandleDragDrop with True as the
    ''' third argument, the same flag the other ItemListView handlers pass.
    ''' </summary>
    Private Sub HandleDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
               Handles ItemListView.DragDrop
        HandleDragDrop(sender, e, True)
    End Sub

    ''' <summary>
    ''' Bound to DragEnter, so entering and moving over ItemListView share OnPlanDragOver.
    ''' </summary>
    Private Sub HandleDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
               Handles ItemListView.DragEnter
        OnPlanDragOver(sender, e)
    End Sub

    Private Sub HandleDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
               Handles ItemListView.DragOver
        OnPlanDragOver(sender, e)
    End Sub
    Private Sub HandleItemMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                    Handles ItemListView.MouseDown
        ' A double click goes to HandleMouseUpAction only for the left button. Any other click
        ' goes to HandleMouseDown, after which focus moves to OverviewScrollBar when it is
        ' visible.
        If e.Clicks = 2 Then
            If e.Button = Windows.Forms.MouseButtons.Left Then HandleMouseUpAction(sender, e, True)
        Else
            HandleMouseDown(sender, e, True)
            If OverviewScrollBar.Visible Then OverviewScrollBar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Bound to MouseMove despite its name; it forwards to HandleMouseMove.
    ''' </summary>
    Private Sub HandleItemMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles ItemListView.MouseMove
        HandleMouseMove(sender, e, True)
    End Sub

    Private Sub HandleItemMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                    Handles ItemListView.MouseUp
        ' Completes the press started in HandleItemMouseClick through the shared release routine.
        HandleMouseRelease(sender, e, True)
    End Sub

End Class

End Namespace

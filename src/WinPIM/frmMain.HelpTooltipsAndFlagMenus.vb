' Handles one group of the main window's ribbon menus, tooltips, calendar scrolling and flag
' menus. Several popups load their captions from resources the first time they open, then set
' checks and visibility from shared flags and saved settings. A single tooltip fills in text for
' list items or cells, and caches what it last showed in its Tag. The calendar preview scrolls
' picCal and picBarHeader with two scroll bars, and adds Up/Down links for entries hidden above or
' below. The contact and mail flag menus all pass a date, a span and done/clear flags to
' method_223.
Imports System.Reflection
Imports System.Resources
Imports System.Web
Imports WinPIM
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    Private Sub MenuItem_35_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_35.Activate
        ' Class5.string_29 is used as a path prefix for the program started here.
        ' PanelPreview_Resize does nothing while it is empty.
        Shell(Class5.string_29 & "fix15.exe", AppWinStyle.NormalFocus)
    End Sub

    Private Sub MenuItem_36_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_36.Activate
        WinPIM15.Common.OpenCompareTable()
    End Sub

    Private Sub MenuItem_37_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_37.Activate
        ' Disposing the My.Forms default instance makes the next access build a new form.
        ' LoadRegisteredName then runs after the dialog has closed, so any change made in the
        ' dialog is read back.
        My.Forms.FrmRegist.ShowDialog()
        My.Forms.FrmRegist.Dispose()
        LoadRegisteredName()
    End Sub

    Private Sub MenuItem_38_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_38.Activate
        My.Forms.FrmAbout.ShowDialog()
        My.Forms.FrmAbout.Dispose()
    End Sub

    Private Sub Popup_6_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_6.BeforePopup
        ' While a caption still reads as a number, its resource text has not been loaded yet, so
        ' the popup is rebuilt first. Once real text is in place, the check fails and no rebuild
        ' happens.
        If IsNumeric(MenuItem_32.Text) Then RebuildRibbonPopup(sender)

        ' When Class5.bool_2 is not set, MenuItem_47 takes one of two resource captions, chosen by
        ' whether fewer than 30 days remain. When it is set, that item and MenuItem_36/37 are
        ' hidden.
        If Not Class5.bool_2 Then
            If WinPIM15.Common.GetRemainingDays() < 30 Then
                MenuItem_47.Text = ResourceStrings.GetString(22416)
            Else
                MenuItem_47.Text = ResourceStrings.GetString(22415)
            End If
        Else
            MenuItem_36.Visible = False
            MenuItem_37.Visible = False
            MenuItem_47.Visible = False
        End If
    End Sub

    Private Sub Popup_7_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_7.BeforePopup
        If IsNumeric(MenuItem_59.Text) Then RebuildRibbonPopup(sender)
        ' Both items are enabled and disabled together, always as the inverse of Class5.bool_0.
        MenuItem_59.Enabled = Not Class5.bool_0
        MenuItem_41.Enabled = Not Class5.bool_0
    End Sub

    Private Sub Button_30_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_30.Activate
        Dim FocusID As Integer
        Dim lvIndex As Integer
        ' The record id comes from the list item's Name, parsed by ParseItemId. The UID for that
        ' rowid is handed to ShowRelation. The focused item wins over the first selected one, and
        ' an empty string is passed when neither is available.
        If lvListView.FocusedItem IsNot Nothing Then
            Class5.ParseItemId(lvListView.FocusedItem.Name, FocusID)
            Class5.dbcontact_0.ShowRelation(Class5.dbcontact_0.Query("select UID from main where rowid=" & FocusID))
        ElseIf lvListView.GetNativeMessageResult() > 0 Then
            Class5.ParseItemId(lvListView.SelectedItems(0).Name, lvIndex)
            Class5.dbcontact_0.ShowRelation(Class5.dbcontact_0.Query("select UID from main where rowid=" & lvIndex))
        Else
            Class5.dbcontact_0.ShowRelation("")
        End If
    End Sub

    Private Sub MenuItem_45_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_45.Activate
        MenuItem_3_Activate(sender, e)
    End Sub

    Private Sub Popup_8_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_8.BeforePopup
        If IsNumeric(MenuItem_46.Text) Then
            ' The strings are loaded only while the caption is still numeric. The check mark is
            ' then refreshed from bool_11 on every opening.
            Class5.common_0.ResourceLoadRibbonStrings(sender.Items(0))
        End If
        MenuItem_46.Checked = bool_11
    End Sub

    Private Sub MenuItem_46_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_46.Activate
        MenuItem_46.Checked = Not MenuItem_46.Checked
        bool_11 = MenuItem_46.Checked
        ' The new state is saved under Setting/OtherDays. The view is redrawn through method_298
        ' only when none of bool_8, bool_10 or bool_9 is set.
        Class5.smethod_87("Setting", "OtherDays", bool_11)
        If Not (bool_8 Or bool_10 Or bool_9) Then
            method_298()
        End If
    End Sub

    Private Sub Button_31_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_31.Activate
        ChangeWinView(3)
    End Sub

    ''' <summary>
    ''' cTT.Tag caches a key for what the tooltip last showed. For items the key is the type digit
    ''' joined to the item name, and for cells it is the cell text, so the same target is not
    ''' queried again on the next popup. The hit test uses the point held in float_3/float_2.
    ''' </summary>
    Private Sub cTT_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles cTT.Popup
        If cTT.Tag Is Nothing Then cTT.Tag = ""
        Dim lvIndex As Integer
        Dim lvType As Short
        Dim lvList As ListView
        Dim lvItem As ListViewItem
        Dim lvSub As ListViewItem.ListViewSubItem
        Dim ttHeader As String
        Dim ttText As String
        Dim strText As String
        Dim sHeight As SizeF
        Dim b_hdr As Boolean

        Select Case e.AssociatedControl.Name
            Case "lvListView", "lvPlan", "lvTask", "lvMail", "lvInfo"
                lvList = CType(e.AssociatedControl, ListView)
                With lvList
                    lvItem = (CType(.HitTest(float_3, float_2), ListViewHitTestInfo)).Item
                    If Not lvItem Is Nothing Then
                        lvSub = (CType(.HitTest(float_3, float_2), ListViewHitTestInfo)).SubItem
                        If Not lvSub Is Nothing Then
                            ' A sub-item whose Name has no underscore, including an empty Name,
                            ' takes the cell-text branch below. A missing sub-item leaves b_hdr
                            ' False, so the whole-item tooltip is used.
                            If InStr(lvSub.Name, "_") = 0 Then b_hdr = True
                        End If
                        If Not b_hdr Then
                            Dim tips As String
                            ' The item's Name prefix decides the record type. Only unprefixed
                            ' names fall back to the current view: view 7 gives 1, 9 gives 2, 11
                            ' gives 5, and 13 never shows a tooltip. Any other view gives 4.
                            If lvItem.Name Like "Task_*" Then
                                lvType = 2
                            ElseIf lvItem.Name Like "Mail_*" Then
                                lvType = 3
                            ElseIf lvItem.Name Like "Contact_*" Then
                                lvType = 4
                            ElseIf lvItem.Name Like "Time_*" Then
                                lvType = 1
                            Else
                                Select Case Class5.CurrentView
                                    Case 7
                                        lvType = 1
                                    Case 9
                                        lvType = 2
                                    Case 11
                                        lvType = 5
                                    Case 13
                                        lvType = 3
                                        e.Cancel = True
                                        Exit Sub
                                    Case Else
                                        lvType = 4
                                End Select
                            End If
                            ' The record is looked up again only when the type-plus-name key
                            ' differs from the cached one.
                            If cTT.Tag <> lvType & lvItem.Name Then
                                Class5.ParseItemId(lvItem.Name, lvIndex)
                                cTT.Tag = lvType & lvItem.Name
                                Select Case lvType
                                    Case 1 'Calendar
                                        tips = Class5.calendarModule.GetAppointmentDescription(lvIndex)
                                        ' GetBufferField takes no index, so it reads the record
                                        ' left by the description call above. Keep that call
                                        ' first.
                                        cTT.ToolTipTitle = Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.subject)
                                    Case 2 'Task
                                        tips = Class5.taskModule.GetTaskTooltip(lvIndex)
                                        cTT.ToolTipTitle = Class5.taskModule.GetFieldByCol(DBTask.TaskFields.Subject)
                                    Case 3 'Mail
                                        tips = Class5.mailModule.GetMailTooltip(lvIndex)
                                        cTT.ToolTipTitle = Class5.mailModule.GetFieldByCol(DBMail.EMailFields.Subject)
                                    Case 4 'Contact
                                        Dim tvKey As String
                                        tvKey = tvTreeView.SelectedNode.Name
                                        ' The second argument is True for the C_0, Recent and
                                        ' search tree nodes, or when IsSubItem reports the item.
                                        ' ttHeader is passed in and then used as the title.
                                        tips = Class5.dbcontact_0.Tips(lvIndex, IIf(tvKey = "C_0" Or tvKey = "Recent" Or tvKey = "search", True, False) Or IsSubItem(lvItem), True, False, False, ttHeader)
                                        cTT.ToolTipTitle = ttHeader
                                    Case 5 'Info
                                        If Not tvInfo.SelectedNode.Name Like "Info*" Then
                                            ' Notes under a tree node named Info* get no tooltip.
                                            ' For other nodes the flag is True during a search,
                                            ' for sub-items, or under node C_0.
                                            tips = Class5.dbnote_0.Tips(lvIndex, CBool(Class5.SearchKey <> "") Or IsSubItem(lvItem) Or tvInfo.SelectedNode.Name = "C_0")
                                            cTT.ToolTipTitle = Class5.dbnote_0.GetField(DBNote.NoteFields.Subject)
                                        Else
                                            e.Cancel = True
                                        End If
                                End Select
                                If tips <> "" Then
                                    cTT.SetToolTip(lvList, tips)
                                Else
                                    ' An empty result is replaced by a single space before it is
                                    ' set on the list.
                                    cTT.SetToolTip(lvList, " ")
                                End If
                            End If
                        Else
                            ' For an unnamed cell, line breaks are flattened to spaces and the
                            ' text is measured. The full text is shown only when it is wider than
                            ' the cell minus 2 pixels, that is, when it is cut off. A named cell
                            ' shows its Name instead.
                            Select Case lvSub.Name
                                Case ""
                                    ttText = Replace(lvSub.Text, vbCrLf, " ")
                                    ttText = Replace(ttText, vbLf, " ")
                                    Using g As Graphics = CreateGraphics()
                                        sHeight = g.MeasureString(ttText, lvSub.Font)
                                    End Using
                                    If sHeight.Width > lvSub.Bounds.Width - 2 Then
                                        strText = lvSub.Text
                                    End If
                                Case Else
                                    strText = lvSub.Name
                            End Select
                            ' Text that starts with ChrW(1) is treated as empty, so no tooltip
                            ' appears.
                            If strText Like ChrW(1) & "*" Then strText = ""
                            If strText <> "" Then
                                ' If the same text is already showing, the method returns and
                                ' leaves the current tooltip as it is.
                                If cTT.Tag.ToString = strText Then Exit Sub
                                cTT.Tag = strText
                                cTT.ToolTipTitle = ""
                                cTT.SetToolTip(lvList, strText)
                            Else
                                e.Cancel = True
                            End If
                        End If
                    Else
                        e.Cancel = True
                    End If
                End With
        End Select
    End Sub

    Private Sub MenuItem_71_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_71.Activate
        ' The toggle is ignored while frmPrint is open.
        If Application.OpenForms("frmPrint") IsNot Nothing Then Exit Sub
        MenuItem_71.Checked = Not MenuItem_71.Checked
        lvNav.Visible = MenuItem_71.Checked
        ' Calls that pass Nothing for e flip the grouping without saving it to Contact/ListGroup.
        If Not e Is Nothing Then
            Class5.smethod_87("Contact", "ListGroup", MenuItem_71.Checked)
        End If

        ' The layout is redone before ShowGroups changes, so lvNav is placed or released first.
        PanelPreview_Resize(Nothing, Nothing)
        lvListView.ShowGroups = MenuItem_71.Checked
    End Sub

    Private Sub PanelPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelPreview.Resize
        If Class5.string_29 = "" Or g_bInTray Then Exit Sub
        ' Views up to 6 split Panel1: the list fills it, or leaves room for lvNav on the right
        ' when grouping is on. In view 7 the visible calendar is either previewed when bool_10 is
        ' set, or rebuilt and redrawn.
        If Class5.CurrentView <= 6 Then
            If MenuItem_71.Checked Then
                lvListView.SetBounds(0, 0, PanelPreview.Panel1.Width - lvNav.Width, PanelPreview.Panel1.Height)
                lvNav.SetBounds(lvListView.Width, 0, lvNav.Width, PanelPreview.Panel1.Height)
            Else
                lvListView.SetBounds(0, 0, PanelPreview.Panel1.Width, PanelPreview.Panel1.Height)
            End If
        End If

        If Class5.CurrentView = 7 Then
            If picCal.Visible Then
                If bool_10 Then
                    CalendarPreview()
                Else
                    InitCaldendar()
                    method_238(graphics_0, True, True, True, True)
                End If
            End If
        End If
    End Sub

    Private Sub PanelPreview_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles PanelPreview.SplitterMoved
        ' A fixed splitter skips the relayout.
        If Not PanelPreview.IsSplitterFixed Then PanelPreview_Resize(sender, e)
    End Sub

    Private Sub lvNav_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvNav.MouseClick
        ' When GetNativeMessageResult is above zero, the first selected nav entry's text is passed
        ' to TranslateIDFind. The entry is then deselected.
        If e.Button = MouseButtons.Left And lvNav.GetNativeMessageResult() > 0 Then
            lvListView.TranslateIDFind(lvNav.SelectedItems(0).Text)
            ' The integer result is used as a Boolean here, so any nonzero value shows the preview
            ' of the first selected list item.
            If lvListView.GetNativeMessageResult() Then ShowItemPreview(lvListView.SelectedItems(0))
            lvNav.SelectedItems(0).Selected = False
        End If
    End Sub

    Private Sub lvNav_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvNav.MouseLeave
        lvNav.Refresh()
    End Sub

    Private Sub lvNav_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvNav.MouseMove
        ' Moving over lvNav clears any selection it holds.
        If lvNav.GetNativeMessageResult() > 0 Then
            lvNav.SelectedItems(0).Selected = False
        End If
    End Sub

    Private Sub MenuItem_72_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_72.Activate
        MenuItem_72.Checked = Not MenuItem_72.Checked
        ' The setting is saved before the contact list is re-shown, so ShowSelectedItems runs with
        ' the new choice.
        Class5.smethod_87("Contact", "ListGroupHideIndex", MenuItem_72.Checked)
        Class5.contactModule.ShowSelectedItems()
    End Sub

    Private Sub picBarHeader_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picBarHeader.DragDrop
        method_323(sender, e, True)
    End Sub

    Private Sub picBarHeader_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picBarHeader.DragEnter
        method_282(sender, e)
    End Sub

    Private Sub picBarHeader_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picBarHeader.DragOver
        method_282(sender, e)
    End Sub

    Private Sub picBarHeader_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBarHeader.MouseDown
        ' A left double click goes to method_324. Any single press goes to method_327, and
        ' vsAllDay then takes the focus if it is shown.
        If e.Clicks = 2 Then
            If e.Button = MouseButtons.Left Then
                Me.method_324(sender, e, True)
            End If
        Else
            method_327(sender, e, True)
            If vsAllDay.Visible Then vsAllDay.Focus()
        End If
    End Sub

    Private Sub picBarHeader_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBarHeader.MouseMove
        method_328(sender, e, True)
    End Sub

    Private Sub picBarHeader_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBarHeader.MouseUp
        method_329(sender, e, True)
    End Sub

    Private Sub vsCalendar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsCalendar.ValueChanged
        ' Setting Value raises ValueChanged again, so the clamped value is handled by that nested
        ' call. For example, picCal 1000 high with a 400 panel and Value 700 clamps to 600; the
        ' nested call then passes because 400+600 is not above 1000.
        If PanelPreview.Panel2.Height + vsCalendar.Value > picCal.Height Then
            Dim iVal As Integer = picCal.Height - PanelPreview.Panel2.Height
            vsCalendar.Value = iVal
            Exit Sub
        End If
        ' Moving picCal up by Value scrolls it within Panel2. The Up/Down links below are rebuilt
        ' only when bool_13 is set.
        picCal.Top = -vsCalendar.Value
        If Not bool_13 Then Exit Sub
        ' Each Dispose removes the control from picCal.Controls, so index 0 always points at the
        ' next link.
        Do While picCal.Controls.Count > 0
            picCal.Controls(0).Dispose()
        Loop
        picCal.Controls.Clear()
        Dim i As Integer
        ' Index 0 of MCalBounds is skipped, and header entries never get links. At most one Down
        ' link and one Up link are made per HKCUDay, named by direction plus day.
        For i = 1 To UBound(MCalBounds)
            With MCalBounds(i)
                If Not .IsHead Then
                    ' This entry lies entirely below the visible area, whose bottom is
                    ' Panel2.Height + Value.
                    If .Bounds.Top > PanelPreview.Panel2.Height + vsCalendar.Value Then
                        If PanelPreview.Panel2.Controls.Find("Down" & .HKCUDay.ToString, True).Length = 0 Then
                            Dim MyButton As New LinkLabel
                            MyButton.Name = "Down" & .HKCUDay.ToString
                            AddHandler MyButton.MouseClick, AddressOf PreviewBar_Day_LinkMouseDown
                            ' The Tag is the scroll value that brings the entry's bottom into
                            ' view. Top 900, height 20 and a 400 panel give 521, which shows rows
                            ' down to 921.
                            MyButton.Tag = .Bounds.Top + .Bounds.Height - PanelPreview.Panel2.Height + 1
                            MyButton.Parent = picCal
                            MyButton.Image = ImageList1.Images("DOWN")
                            ' The link's y is in picCal coordinates, so Value + panel height - 16
                            ' keeps it at the bottom edge of what is visible.
                            MyButton.SetBounds(CalBounds_Up_Down_Left(.Bounds), PanelPreview.Panel2.Height - 16 + vsCalendar.Value, 16, 16)
                            MyButton.Visible = True
                        Else
                            Dim MyButton As LinkLabel = PanelPreview.Panel2.Controls.Find("Down" & .HKCUDay.ToString, True)(0)
                            ' A later hidden entry of the same day can only lower the target,
                            ' never raise it; the target is of the same kind as the one made above.
                            Dim downValue As Integer = .Bounds.Top + .Bounds.Height - PanelPreview.Panel2.Height + 1
                            If downValue < MyButton.Tag Then MyButton.Tag = downValue
                        End If
                    End If
                    ' This entry ends above the top of the visible area. The Up link's Tag keeps
                    ' the largest Top seen for the day, which is the hidden entry closest to the
                    ' view.
                    If .Bounds.Top + .Bounds.Height < vsCalendar.Value Then
                        If PanelPreview.Panel2.Controls.Find("Up" & .HKCUDay.ToString, True).Length Then
                            Dim MyButton As LinkLabel = PanelPreview.Panel2.Controls.Find("Up" & .HKCUDay.ToString, True)(0)
                            If .Bounds.Top > MyButton.Tag Then MyButton.Tag = .Bounds.Top
                        Else
                            Dim MyButton As New LinkLabel
                            MyButton.Name = "Up" & .HKCUDay.ToString
                            AddHandler MyButton.MouseClick, AddressOf PreviewBar_Day_LinkMouseDown
                            MyButton.Tag = .Bounds.Top
                            MyButton.Parent = picCal
                            MyButton.Image = ImageList1.Images("UP")
                            MyButton.SetBounds(CalBounds_Up_Down_Left(.Bounds), vsCalendar.Value, 16, 16)
                            MyButton.Visible = True
                        End If
                    End If
                End If
            End With
        Next
    End Sub

    Private Sub PreviewBar_Day_LinkMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The link's Tag holds the target scroll value, and it is read late-bound.
        CalendarDayTail(sender.tag)
    End Sub

    Private Sub CalendarDayTail(ByVal y As Integer)
        ' The target is clamped to 0..Maximum. The assignment then raises ValueChanged, which
        ' scrolls and rebuilds the links.
        If y < 0 Then y = 0
        If y > vsCalendar.Maximum Then
            vsCalendar.Value = vsCalendar.Maximum
        Else
            vsCalendar.Value = y
        End If
    End Sub

    Private Function CalBounds_Up_Down_Left(ByVal rect As Rectangle) As Integer
        ' The width of the time text in font_0 plus 9 sets the left time column, and that width is
        ' also stored in the field columnLeft.
        Using gr As Graphics = picCal.CreateGraphics
        With gr
            Dim Fmt As New Date(ticks:=432000000000)
            Dim sHeight As SizeF = .MeasureString(
                Fmt.ToShortTimeString, font_0)
            Dim iTextLen As Integer = CInt(sHeight.Width)
            columnLeft = 9 + iTextLen
            If Not bool_9 Then
                ' Integer division splits the rest of the width into 7 equal columns. Walking w
                ' down from 6 finds the column that holds the rect's center, and the link sits 16
                ' pixels left of that column's right edge. For example, columnLeft 50 and width
                ' 709 give columns of 94; a center at 300 stops at w=2 and returns 316.
                Dim scNext As Single = (picCal.Width - columnLeft) \ 7

                Dim w As Integer = 6
                While rect.X + (rect.Width / 2) <= columnLeft + scNext * w

                    w -= 1
                    ' A center at or left of columnLeft drives w below 0, and the function exits
                    ' returning 0.
                    If w < 0 Then Exit Function
                End While
                Return (w + 1) * scNext - 16 + columnLeft
            End If
            ' When bool_9 is set, the link goes at picCal's right edge minus 16.
            Return picCal.Width - 16
        End With
        End Using
    End Function

    Private Sub Timer_0_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_0.Tick
        If Timer_0.Tag = "UP" Then
            ' The timer fires only once: each tick moves one struct1_0.Minor step, up when Tag is
            ' "UP" and down otherwise, then disables itself.
            CalendarDayTail(vsCalendar.Value - struct1_0.Minor)
        Else
            CalendarDayTail(vsCalendar.Value + struct1_0.Minor)
        End If
        Timer_0.Enabled = False
    End Sub

    Private Sub vsAllDay_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsAllDay.ValueChanged
        ' The limit is picTitle's bottom plus picBarHeader's height, minus Panel1's height.
        ' Clamping re-raises ValueChanged, and that nested call moves picBarHeader.
        If PanelPreview.Panel1.Height + vsAllDay.Value > picBarHeader.Height + picTitle.Top + picTitle.Height Then
            vsAllDay.Value = picBarHeader.Height + picTitle.Top + picTitle.Height - PanelPreview.Panel1.Height
        Else
            ' picBarHeader scrolls under the title strip, starting at picTitle's bottom edge.
            picBarHeader.Top = picTitle.Top + picTitle.Height - vsAllDay.Value
        End If
    End Sub

    Private Sub picTitle_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picTitle.DragDrop
        method_323(sender, e, True)
    End Sub

    Private Sub picTitle_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picTitle.DragOver
        method_282(sender, e)
    End Sub

    Private Sub picTitle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTitle.MouseDown
        If e.Clicks = 2 Then
            If e.Button = MouseButtons.Left Then
                Me.method_324(sender, e, True)
            End If
        Else
            method_327(sender, e, True)
        End If
    End Sub

    Private Sub picTitle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTitle.MouseUp
        method_329(sender, e, True)
    End Sub

    Private Sub mContactTagToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagToday.Click
        ' method_223 takes a date, a span, a done flag and a clear flag. The contact and mail
        ' menus make the same calls.
        method_223(Today.Date, 0, False, False)
    End Sub

    Private Sub mContactTagTommorow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagTommorow.Click
        method_223(Today.Date.AddDays(1), 0, False, False)
    End Sub

    Private Sub mContactTagThisWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagThisWeek.Click
        ' Weekday gives 1 for the week's first day, so -Weekday+2 lands on the week's second day.
        ' When today is day 4 this moves back 2 days; when today is day 1 it moves forward 1. Next
        ' week adds 7 to that.
        method_223(Today.AddDays(-Weekday(Today, Class5.WeekStartDay) + 2), 4, False, False)
    End Sub

    Private Sub mContactTagNextWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagNextWeek.Click
        method_223(Today.AddDays(-Weekday(Today, Class5.WeekStartDay) + 2 + 7), 4, False, False)
    End Sub

    Private Sub mContactTagNoDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagNoDate.Click
        method_223(Nothing, 0, False, False)
    End Sub

    Private Sub mContactTagDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagDone.Click
        method_223(Today, 0, True, False)
    End Sub

    Private Sub mContactTagClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagClear.Click
        method_223(Nothing, 0, False, True)
    End Sub

    Private Sub mContactTagCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContactTagCustomize.Click
        Dim iDate As Date = Class5.dbappointment_0.SelectDate(Nothing, "")
        ' A default (Nothing) date from SelectDate leaves the flag unchanged.
        If iDate = Nothing Then Exit Sub
        method_223(iDate, 0, False, False)
    End Sub

    Private Sub mMailTagToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagToday.Click
        method_223(Today.Date, 0, False, False)
    End Sub

    Private Sub mMailTagTommorow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagTommorow.Click
        method_223(Today.Date.AddDays(1), 0, False, False)
    End Sub

    Private Sub mMailTagThisWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagThisWeek.Click
        method_223(Today.AddDays(-Weekday(Today, Class5.WeekStartDay) + 2), 4, False, False)
    End Sub

    Private Sub mMailTagNextWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagNextWeek.Click
        method_223(Today.AddDays(-Weekday(Today, Class5.WeekStartDay) + 2 + 7), 4, False, False)
    End Sub

    Private Sub mMailTagNoDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagNoDate.Click
        method_223(Nothing, 0, False, False)
    End Sub

    Private Sub mMailTagDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagDone.Click
        method_223(Today, 0, True, False)
    End Sub

    Private Sub mMailTagClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagClear.Click
        method_223(Nothing, 0, False, True)
    End Sub

    Private Sub mMailTagCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailTagCustomize.Click
        Dim iDate As Date = Class5.dbappointment_0.SelectDate(Nothing, "")
        If iDate = Nothing Then Exit Sub
        method_223(iDate, 0, False, False)
    End Sub

    Private Sub MenuItem_47_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_47.Activate
        FrmEvaluation.ShowDialog()
    End Sub

    Private Sub dpNav_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dpNav.DragDrop
        With dpNav
            Dim ptScreenCoords As New Point(e.X, e.Y)
            ' Drag coordinates are in screen space, so they are converted before the hit test. A
            ' default Time means the drop is not on a date, and nothing happens.
            Dim ptClientCoords As Point = .PointToClient(ptScreenCoords)

            Dim dt As Date = CType(.HitTest(ptClientCoords.X, ptClientCoords.Y), MonthCalendar.HitTestInfo).Time
            If dt = Nothing Then Exit Sub
            Select Case Class5.CurrentView
                Case 7
                    ' In view 7, a drag not from lvPlan stores the date in dateTime_2 and resets
                    ' bool_14 before DragMenu opens at the drop point. In view 9, a drag from
                    ' lvPlan sends its selected ids with the date to lvModuleFunction.
                    If Not lvPlan.Focused Then

                        dateTime_2 = dt
                        bool_14 = False

                        DragMenu.Show(dpNav, ptClientCoords)
                    Else
                        Me.method_363(lvPlan, dt)
                    End If
                Case 9
                    If Not lvPlan.Focused Then
                        method_363(lvTask, dt)
                    Else
                        Dim strIndex As String = Class5.GetSelectedIds(lvPlan)
                        lvModuleFunction(strIndex, dt)
                    End If
            End Select
        End With
    End Sub

    Private Sub dpNav_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dpNav.DragEnter
        ' The effects are swapped between the two views: a focused lvPlan means Copy in view 7 but
        ' Move in view 9. Other views leave the effect as it is.
        Select Case Class5.CurrentView
            Case 7
                If lvPlan.Focused Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.Move
                End If
            Case 9
                If lvPlan.Focused Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.Copy
                End If
        End Select
    End Sub

    Private Sub dpNav_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dpNav.DragOver
        With dpNav
            Dim ptScreenCoords As New Point(e.X, e.Y)
            Dim ptClientCoords As Point = .PointToClient(ptScreenCoords)

            Dim dt As Date = CType(.HitTest(ptClientCoords.X, ptClientCoords.Y), MonthCalendar.HitTestInfo).Time
            ' The effect is rechecked on every move, so points between dates show None.
            If dt <> Nothing Then
                dpNav_DragEnter(sender, e)
            Else
                e.Effect = DragDropEffects.None
            End If
        End With
    End Sub

    Private Sub MenuItem_48_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_48.Activate
        ' Only bool_8 is left set. Setting CurrentView to -1 means method_15(7) does not start
        ' from view 7.
        bool_9 = False
        bool_10 = False
        bool_8 = True
        Class5.CurrentView = -1
        bool_13 = False
        method_15(7)
    End Sub

    Private Sub Popup_9_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_9.BeforePopup
        If IsNumeric(MenuItem_49.Text) Then
            Class5.common_0.ResourceLoadRibbonStrings(sender.Items(0))
        End If
        Dim lvIndex As Integer
        ' The saved WeekDefault is read, with "0" as the default. 0 checks MenuItem_76 and
        ' MenuItem_49, 1 checks MenuItem_77 and MenuItem_48, and any other value checks none of
        ' them.
        lvIndex = Class5.smethod_86("Calendar", "WeekDefault", "0")
        MenuItem_76.Checked = (lvIndex = 0)
        MenuItem_77.Checked = (lvIndex = 1)
        MenuItem_49.Checked = (lvIndex = 0)
        MenuItem_48.Checked = (lvIndex = 1)
    End Sub

End Class

End Namespace

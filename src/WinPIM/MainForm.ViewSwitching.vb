' Switches the main window between its views, which are contact views 0 to 6, calendar 7, task 9,
' memo 11 and mail 13, and keeps each view's splitter layout in AppState settings. SwitchView
' first calls SaveLayoutForView for the view being left. It then rebuilds the chunks of the ribbon
' tab, hides every content control and shows again only the ones the new view needs.
' SetSplitterDistance restores the saved splitter positions. Save and restore must use the same
' section and key names, and UpdateCommandStates finishes by setting command availability from
' AppState.IsEditable.
Namespace WinPIM
Partial Friend Class MainForm
  Inherits Divelements.SandRibbon.RibbonForm
  Implements System.Windows.Forms.IMessageFilter

  ''' <summary>
  ''' Writes the current layout under the section for AppState.CurrentView. Contact, memo and mail
  ''' views store the four reading-pane keys below. Task and calendar write their two splitter keys
  ''' here and leave section unassigned. Any other view writes nothing.
  ''' </summary>
  Private Sub SaveLayoutForView()
    Dim section As String
    Select Case AppState.CurrentView
      Case Is <= 6 : section = "Contact"
      Case 11 : section = "Memo"
      Case 13 : section = "Mail"
      Case 9
        AppState.WriteSetting("Task", "LeftSplitter", MainSplitContainer.SplitterDistance)
        AppState.WriteSetting("Task", "Splitter", MainSplitter.SplitterDistance)
      Case 7
        AppState.WriteSetting("Calendar", "LeftSplitter", MainSplitContainer.SplitterDistance)
        AppState.WriteSetting("Calendar", "Splitter", MainSplitter.SplitterDistance)
    End Select
    ' An unassigned String is Nothing, and in VB Nothing compares equal to "", so views 7, 9 and
    ' unlisted views leave here.
    If section = "" Then Exit Sub
    AppState.WriteSetting(section, "ReadOrientation", ContentSplit.Orientation)
    AppState.WriteSetting(section, "ReadSplitter", ContentSplit.SplitterDistance)
    ' Stored as 1 or 0 so SwitchView can read it back into CheckToggleButton.Checked.
    AppState.WriteSetting(section, "ReadWindow", IIf(CheckToggleButton.Checked, 1, 0))
    AppState.WriteSetting(section, "Splitter", MainSplitter.SplitterDistance)
  End Sub

  ''' <summary>
  ''' Compares the primary screen's height-to-width ratio with 0.75. For example, 1920x1080 gives
  ''' 0.5625, which returns True, and 1024x768 gives exactly 0.75, which returns False. The result
  ''' picks the default reading-pane orientation and split.
  ''' </summary>
  Private Function IsWideScreen() As Boolean
    Dim bounds As Rectangle = Screen.PrimaryScreen.Bounds()
    Return bounds.Height / bounds.Width < 0.75
  End Function

  Public Sub SwitchView(ByRef view As Short)
    Dim section, tabName As String, tabIndex As Short
    ' The layout is saved before the early exit and before the controls are hidden, because the
    ' repositioning below changes the splitter distances.
    If AppState.CurrentView > 0 Then SaveLayoutForView()
    ' Selecting the view that is already active does nothing, unless _layoutSuspended forces a
    ' full rebuild.
    If AppState.CurrentView = view And Not _layoutSuspended Then Exit Sub
    ' Index 0 is contacts, 3 calendar, 4 memo, 5 mail and 7 task. Indexes 1, 2 and 6 are never set
    ' here, so they stay False. Unlisted view numbers leave every flag False and tabName
    ' unassigned.
    Dim flags(7) As Boolean
    Select Case view
      Case 0 To 6
        flags(0) = True : tabName = "TabContacts" : tabIndex = 0
      Case 7
        flags(3) = True : tabName = "TabCalendar" : tabIndex = 1
      Case 9
        flags(7) = True : tabName = "TabTask" : tabIndex = 2
      Case 11
        flags(4) = True : tabName = "TabNote" : tabIndex = 3
      Case 13
        flags(5) = True : tabName = "TabMail" : tabIndex = 4
    End Select
    Dim tab As Divelements.SandRibbon.RibbonTab
    ' While the ribbon is minimized, SelectedTab is Nothing. The code then falls back to the
    ' remembered tab and tags the ribbon "Minimized" until the switch clears the tag.
    If MainRibbon.SelectedTab Is Nothing Then
      tab = _previousTab
      MainRibbon.Tag = "Minimized"
    Else
      tab = MainRibbon.SelectedTab
      _previousTab = tab
    End If

    ' Chunks are placed by index: navigation at 0, file at 1, edit at 2 (4 for mail) and
    ' RibbonChunk01 at 3 for the calendar.
    _previousTab.Chunks.Insert(0, NavigationChunk)
    If Not flags(3) Then
      _previousTab.Chunks.Insert(1, FileChunk)
      CopyButton.Visible = flags(5)
      RefreshButton2.Visible = flags(5)
      If flags(0) Or flags(6) Or flags(4) Or flags(5) Then
        _previousTab.Chunks.Insert(IIf(flags(5), 4, 2), EditChunk)
        DeleteButton2.Visible = flags(0) : RenameButton.Visible = flags(0)
        If flags(0) Then
          RenameButton.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Menu
        Else
          RenameButton.DropDownStyle = Divelements.SandRibbon.DropDownStyle.None
        End If
      End If

      If flags(4) Or flags(6) Or flags(5) Then
        ' The Contains checks keep repeated switches from appending the same chunk twice.
        If Not _previousTab.Chunks.Contains(SecondaryRibbonChunk) Then _previousTab.Chunks.Add(SecondaryRibbonChunk)
        EditNoteButton.Visible = flags(4) Or flags(6)
      End If
    End If
    If flags(3) Or flags(6) Then _previousTab.Chunks.Insert(3, RibbonChunk01)
    If flags(0) Or flags(6) Or flags(4) Then
      If Not _previousTab.Chunks.Contains(ContentChunk) Then _previousTab.Chunks.Add(ContentChunk)
    End If

    If flags(0) Or flags(3) Or flags(7) Then
      If Not _previousTab.Chunks.Contains(RibbonChunk) Then _previousTab.Chunks.Add(RibbonChunk)
    End If

    ' If the target tab is not selected, the method selects it and returns early.
    ' AppState.CurrentView has not been assigned yet at that point.
    If tab.Name <> tabName Then
      _previousTab = MainRibbon.Tabs(tabIndex)
      MainRibbon.SelectedTab = MainRibbon.Tabs(tabIndex)
      MainRibbon.Tag = ""
      Exit Sub
    End If
    LocalizeRibbonChunks() : MainRibbon.Tag = ""
    NewButton.Visible = flags(0) : NewButton3.Visible = flags(3)
    PrintButton2.Visible = flags(7) : ExportButton.Visible = flags(4)
    ImportButton.Visible = flags(5) : PrintButton.Visible = flags(5)
    EditButton.Visible = flags(0) Or flags(4) Or flags(5)
    NewFolderButton.Visible = flags(0) Or flags(4) Or flags(5)

    ' The shared shortcut stays only on the active view's primary button. The other buttons get
    ' Keys.None, so one key combination is never bound to several visible buttons.
    NewButton.Shortcut = IIf(flags(0), CType(131150, Integer), System.Windows.Forms.Keys.None)
    NewButton3.Shortcut = IIf(flags(3), CType(131150, Integer), Keys.None)
    PrintButton2.Shortcut = IIf(flags(7), CType(131150, Integer), Keys.None)
    ExportButton.Shortcut = IIf(flags(4), CType(131150, Integer), Keys.None)
    ImportButton.Shortcut = IIf(flags(5), CType(131150, Integer), Keys.None)

    ' From here on, SaveLayoutForView on the next switch writes into this view's section.
    AppState.CurrentView = view
    tvTreeView.Visible = False : tvInfo.Visible = False
    ' From this point, a runtime error skips its statement and execution continues with the next
    ' one.
    On Error Resume Next
    lvListView.Visible = False : CanvasView.Visible = False
    If Not AppState.ContactPreview.BindPanel Is Nothing Then AppState.ContactPreview.BindPanel.Visible = False
    LeftChunk.Visible = False
    HeaderPanel.Visible = False : GridPicture.Visible = False : DropPictureBox.Visible = False
    CalendarCanvas.Visible = False : lvTime.Visible = False : lvTask.Visible = False : CalendarPanel.Visible = False
    DayScrollBar.Visible = False : DayScrollBar.Tag = 0 : OverviewScrollBar.Visible = False
    MainSplitContainer.Visible = False : lvInfo.Visible = False : lvMail.Visible = False
    WebsiteLinkLabel.Visible = False
    If MainSplitter.Focused Then MainSplitter.Panel1.Focus()
    ' The tag marks the splitter as being repositioned. It is cleared once the layout has been
    ' restored.
    MainSplitter.Tag = "ADJUST"
    ' Sets the tree and list pair that other code reaches through AppState. Calendar and task
    ' views have no tree.
    Select Case AppState.CurrentView
      Case Is <= 6
        AppState.ActiveTreeView = tvTreeView
        AppState.ActiveListView = lvListView
        section = "Contact"
      Case 11
        AppState.ActiveTreeView = tvInfo
        AppState.ActiveListView = lvInfo
        section = "Memo"
        SetSplitterDistance(MainSplitter, AppState.ReadSetting("Memo", "Splitter", Calendar.Width))
      Case 13
        AppState.ActiveTreeView = tvMail
        AppState.ActiveListView = lvMail
        section = "Mail"
      Case 9
        AppState.ActiveListView = lvTask
        AppState.ActiveTreeView = Nothing
        SetSplitterDistance(MainSplitter, AppState.ReadSetting("Task", "Splitter", Calendar.Width))
      Case 7
        AppState.ActiveListView = lvTime
        AppState.ActiveTreeView = Nothing
        SetSplitterDistance(MainSplitter, AppState.ReadSetting("Calendar", "Splitter", Calendar.Width))
      Case Else
        AppState.ActiveListView = Nothing
        AppState.ActiveTreeView = Nothing
    End Select

    RemoveHandler AppState.SearchBox.GotFocus, AddressOf SearchBoxEnter
    RemoveHandler AppState.SearchBox.LostFocus, AddressOf SearchBoxLeave
    AddHandler AppState.SearchBox.GotFocus, AddressOf SearchBoxEnter
    AddHandler AppState.SearchBox.LostFocus, AddressOf SearchBoxLeave
    tvInfo.Visible = flags(4)
    RefreshView()
    ' The left panel stays collapsed only for the locked calendar. Every other case expands it
    ' again.
    If Not MainSplitter.Panel1Collapsed Then
      If AppState.CurrentView = 7 And IsLocked Then
        MainSplitter.Panel1Collapsed = True
      End If
    Else
      If Not (AppState.CurrentView = 7 And IsLocked) Then MainSplitter.Panel1Collapsed = False
    End If
    If Not MainSplitter.Visible Then MainSplitter.Visible = True
    LayoutPanels()

    ' Only contact, memo and mail views have a reading pane. In WinForms, Orientation 1 is
    ' Vertical (side by side) and 0 is Horizontal (stacked). Wide screens therefore default to
    ' side by side, split at half the width. Other screens default to stacked, split at half the
    ' height.
    If section <> "" Then
      SetSplitterDistance(MainSplitter, AppState.ReadSetting(section, "Splitter", 150))
      ContentSplit.Panel1Collapsed = False : ContentSplit.IsSplitterFixed = False : ContentSplit.SplitterWidth = MainSplitter.SplitterWidth
      If IsWideScreen() Then
        ContentSplit.Orientation = AppState.ReadSetting(section, "ReadOrientation", 1)
        SetSplitterDistance(ContentSplit, AppState.ReadSetting(section, "ReadSplitter", MainSplitter.Width / 2))
      Else
        ContentSplit.Orientation = AppState.ReadSetting(section, "ReadOrientation", 0)
        SetSplitterDistance(ContentSplit, AppState.ReadSetting(section, "ReadSplitter", MainSplitter.Height / 2))
      End If
      ' ReadWindow defaults to 1, so the reading pane shows unless it was saved as off.
      CheckToggleButton.Checked = AppState.ReadSetting(section, "ReadWindow", 1)
      If Not CheckToggleButton.Checked Then
        ContentSplit.Panel2Collapsed = True
      Else
        ContentSplit.Panel2Collapsed = False
      End If
      LayoutPanels(Nothing, Nothing)
    ElseIf AppState.CurrentView = 7 Then
      ContentSplit.Orientation = Orientation.Horizontal
      ContentSplit.IsSplitterFixed = True
      If IsLocked Then
        ContentSplit.Panel1Collapsed = True
      Else
        ContentSplit.Panel1Collapsed = False
      End If
      ContentSplit.Panel2Collapsed = False
    Else
      ContentSplit.Panel2Collapsed = True
    End If

    MainSplitter.Tag = ""
    If AppState.CurrentView = 7 Then UpdateCalendarLayout()
    lvListView.Visible = flags(0) And AppState.CurrentView < 4
    CanvasView.Visible = flags(0) And ListGroupMenuItem.Checked And AppState.CurrentView < 4
    tvTreeView.Visible = flags(0) Or flags(1)
    If Not AppState.ContactPreview.BindPanel Is Nothing Then
      If flags(0) Then ShowContactsPanel()
      ' Panel2.Tag records which preview, "Contact" or "Mail", currently owns the reading pane. A
      ' panel is shown only when the tag matches.
      AppState.ContactPreview.BindPanel.Visible = flags(0) And CheckToggleButton.Checked And ContentSplit.Panel2.Tag = "Contact"
      LeftChunk.Visible = AppState.ContactPreview.BindPanel.Visible And lvListView.Items.Count > 0
    Else
      LeftChunk.Visible = False
    End If
    If Not AppState.MailPreview.BindPanel Is Nothing Then
      If flags(4) Or flags(5) Then ShowMailPanel()
      AppState.MailPreview.BindPanel.Visible = (flags(4) Or flags(5)) And CheckToggleButton.Checked And ContentSplit.Panel2.Tag = "Mail"
    End If
    CalendarCanvas.Visible = view = 7 And Not AllDayEvents And Not DayMode
    HeaderPanel.Visible = flags(3) And Not IsLocked
    GridPicture.Visible = view = 7 And AllDayEvents
    DropPictureBox.Visible = view = 7 And AllDayEvents
    lvInfo.Visible = flags(4)
    EditChunk.Items(3).Visible = flags(4)
    lvTask.Visible = flags(7)
    lvPlan.Visible = flags(7) Or flags(3)
    lvMail.Visible = flags(5)
    tvMail.Visible = flags(5)
    If flags(5) Then WebsiteLinkLabel.Visible = lvMail.Dock = DockStyle.None
    CalendarPanel.Visible = flags(4) And CBool(AppState.ReadSetting("Memo", "ShowDiaryCalendar", 0)) Or flags(7) Or flags(3)
    MainSplitContainer.Visible = flags(7) Or flags(3) And Not IsLocked
    If Not AppState.ActiveListView Is Nothing Then
      If AppState.ActiveListView.Items.Count <> 0 Then
        If AppState.ActiveListView.FocusedItem Is Nothing Then
          ' A non-empty list with no focused item gets its first item selected when the native
          ' result is 0. Focus then moves to the first selected item.
          If AppState.ActiveListView.GetNativeMessageResult() = 0 Then AppState.ActiveListView.Items(0).Selected = True
          AppState.ActiveListView.FocusedItem = AppState.ActiveListView.GetFirstSelectedItem()
        End If
      End If
    End If
    ' The mail preview tag is cleared on every switch, whatever the view.
    AppState.MailPreview.BindPanel.Tag = ""
    Select Case AppState.CurrentView
      Case 0 To 3
        ' View 1 shows the contact list as details. Views 0, 2 and 3 show large icons.
        Select Case AppState.CurrentView
          Case 1
            lvListView.View = View.Details
          Case Else
            lvListView.View = View.LargeIcon
        End Select
      Case 7
        ' An unset Date equals Nothing, so the calendar opens on today.
        If SelectedDate = Nothing Then SelectedDate = Today
        lvTime.Visible = view = 7 And DayMode And Not AllDayEvents
        CalendarCanvas.Visible = Not lvTime.Visible
        DayScrollBar.Maximum = 100
        DayScrollBar.SmallChange = 1
        ' A locked calendar rebuilds its layout. Otherwise the calendar is redrawn into
        ' _bufferGraphics after its controls are cleared and the buffer is prepared.
        If IsLocked Then
          RebuildLayout()
        Else
          ClearControls()
          PrepareCalendarBuffer()
          DrawCalendar(_bufferGraphics, True, True, True, False)
        End If
      Case 9
        LoadPlanForDate(Calendar.SelectionStart)
      Case 11
        ' Count is And-ed bitwise with a Boolean whose True is -1. The result is nonzero only when
        ' the list has items and a focused item, so an empty list shows the placeholder page.
        If lvInfo.Items.Count And Not lvInfo.FocusedItem Is Nothing Then
          ShowItemDetails(lvInfo.FocusedItem, True)
        Else
          ShowPreviewPage("nonote.htm")
        End If
      Case 13
        If lvMail.Items.Count And lvMail.FocusedItem Is Nothing Then AppState.SelectListItem(lvMail, 0)
        If lvMail.Items.Count And Not lvMail.FocusedItem Is Nothing Then
          UpdateMailButtons(CInt(lvMail.FocusedItem.Tag), True)
        Else
          ShowPreviewPage("nomail.htm")
        End If
    End Select
    UpdateCommandStates()
    UpdateTitle()
    AppState.UpdateStatus()
    Select Case AppState.CurrentView
      ' Calendar and task views get no context popup. Every other view uses _contextPopup.
      Case 7, 9
        PopupManager.PopupWidget = Nothing
      Case Else
        PopupManager.PopupWidget = _contextPopup
    End Select
    Select Case AppState.CurrentView
      Case 7
        SetSplitterDistance(MainSplitContainer, AppState.ReadSetting("Calendar", "LeftSplitter", MainSplitContainer.Height / 2))
      Case 9
        SetSplitterDistance(MainSplitContainer, AppState.ReadSetting("Task", "LeftSplitter", MainSplitContainer.Height / 2))
      Case 13
        ' For mail, section is "Mail", so this reads the Mail LeftSplitter key.
        SetSplitterDistance(MainSplitContainer, AppState.ReadSetting(section, "LeftSplitter", MainSplitContainer.Height / 2))
    End Select
    MainSplitter.Refresh()
    SetTruncatedText(ResourceStrings.GetString(30119))
    If Not AppState.ActiveListView Is Nothing Then AppState.ActiveListView.Focus()
    AppState.FinishViewChange()
  End Sub

  ''' <summary>
  ''' Uses the requested distance only if it lies strictly between 0 and the splitter's extent along
  ''' its orientation. Otherwise the splitter is centred. For example, a horizontal splitter 400
  ''' high given 500 or 0 is set to 200.
  ''' </summary>
  Private Sub SetSplitterDistance(ByVal splitter As SplitContainer, ByVal distance As Integer)
    Dim size As Integer
    If splitter.Orientation = Orientation.Horizontal Then
      size = splitter.Height
    Else
      size = splitter.Width
    End If
    If distance < size And distance > 0 Then
      splitter.SplitterDistance = distance
    Else
      splitter.SplitterDistance = size \ 2
    End If
  End Sub

  ''' <summary>
  ''' First sets the commands specific to the current view from AppState.IsEditable, then the
  ''' commands shared by all views.
  ''' </summary>
  Private Sub UpdateCommandStates()
    Select Case AppState.CurrentView
      Case 9
        PrintButton2.Enabled = AppState.IsEditable
        FifthButton.Enabled = AppState.IsEditable
        RibbonButton04.Enabled = AppState.IsEditable
        RibbonButton05.Enabled = AppState.IsEditable
      Case 13
        ImportButton.Enabled = AppState.IsEditable
        FirstButton.Enabled = AppState.IsEditable
        ReplyAllButton.Enabled = AppState.IsEditable
        ForwardButton2.Enabled = AppState.IsEditable
        CopyButton.Enabled = AppState.IsEditable
        FourthButton.Enabled = AppState.IsEditable
        SixthButton.Enabled = AppState.IsEditable
      Case 11
        ExportButton.Enabled = AppState.IsEditable
      Case 7
        NewButton3.Enabled = AppState.IsEditable
        RibbonButton01.Checked = IsLocked : NinthButton.Checked = DayMode
        ' SeventhButton is checked only when the calendar is not locked, not in week view and not
        ' in day mode.
        EighthButton.Checked = IsWeekView : SeventhButton.Checked = Not (IsLocked Or IsWeekView Or DayMode)
      Case Is <= 6
        NewButton.Enabled = AppState.IsEditable
    End Select
    EditButton.Enabled = AppState.IsEditable
    RibbonButton06.Enabled = AppState.IsEditable
    DeleteButton.Enabled = AppState.IsEditable

    ' Because this runs after the Select, NewButton3 follows IsEditable in every view, not only in
    ' the calendar.
    NewButton3.Enabled = AppState.IsEditable
  End Sub

End Class
End Namespace

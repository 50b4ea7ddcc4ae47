Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ' The tab shown last; with the ribbon minimized no tab is selected and this one is used.
    Private ribbonTab_0 As Divelements.SandRibbon.RibbonTab
    ' The window is hidden in the tray.
    Private g_bInTray As Boolean
    ' The ribbon's button that minimizes and restores it (BTNCloseCalr1_Activate).
    Private button_51 As Divelements.SandRibbon.Button

    ''' <summary>
    ''' Shows a module: up to 6 contacts, 7 calendar, 9 tasks, 11 notes, 13 mail. The outgoing
    ''' module's layout is saved before the same-module check, so reselecting the current module
    ''' still stores its splitters.
    ''' </summary>
    Public Sub method_15(ByVal view As Short)
        Dim section, tabName As String, tabIndex As Short
        ' The search box is made before the first module shows.
        If comboBox_0 Is Nothing Then InitRibbonSearch()
        ' View 0 is never saved on leaving.
        If Class5.CurrentView > 0 Then SavePanelSize()
        ' bool_6 forces a full rebuild even when the view is unchanged.
        If Class5.CurrentView = view And Not bool_6 Then Exit Sub
        ' Index 0 is contacts, 3 is calendar, 7 is tasks, 4 is notes and 5 is mail. Unlisted views
        ' leave every flag False and tabName empty.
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
        ' With the ribbon minimized no tab is selected, so the remembered tab receives the chunks.
        If RibMain.SelectedTab Is Nothing Then
            tab = ribbonTab_0
            RibMain.Tag = "Minimized"
        Else
            tab = RibMain.SelectedTab
            ribbonTab_0 = tab
        End If

        ' The new-item chunk serves every tab and stands first on the one shown; the save and
        ' cancel chunk of in-place edits serves contacts and notes.
        If Not ribbonTab_0.Chunks.Contains(RibbonChunk_0) Then ribbonTab_0.Chunks.Insert(0, RibbonChunk_0)
        If flags(0) Or flags(4) Then
            If Not ribbonTab_0.Chunks.Contains(RibbonChunk_4) Then ribbonTab_0.Chunks.Add(RibbonChunk_4)
        End If
        ' The share chunk serves notes and mail; its forward button (Button_37) notes alone.
        If flags(4) Or flags(5) Then
            If Not ribbonTab_0.Chunks.Contains(RibbonChunk_12) Then ribbonTab_0.Chunks.Add(RibbonChunk_12)
            Button_37.Visible = flags(4)
        End If
        ' So does the views chunk (large icons, details and the reading pane) for contacts, notes
        ' and mail.
        If flags(0) Or flags(4) Or flags(5) Then
            If Not ribbonTab_0.Chunks.Contains(RibbonChunk_14) Then ribbonTab_0.Chunks.Add(RibbonChunk_14)
        End If

        ' When the target tab is not the one shown, only the tab is switched. CurrentView keeps its
        ' old value and the tab change (HandleTabSelectionChanged) comes back here.
        If tab.Name <> tabName Then
            ribbonTab_0 = RibMain.Tabs(tabIndex)
            RibMain.SelectedTab = RibMain.Tabs(tabIndex)
            RibMain.Tag = ""
            Exit Sub
        End If
        LocalizeRibbonChunks() : RibMain.Tag = ""
        Button_0.Visible = flags(0) : Button_41.Visible = flags(3)
        Button_38.Visible = flags(7) : Button_39.Visible = flags(4)
        Button_40.Visible = flags(5)
        Button_1.Visible = flags(0) Or flags(4) Or flags(5)

        ' Only the active module's new button keeps Ctrl+N and the rest get Keys.None, so one key
        ' press never reaches two buttons.
        Button_0.Shortcut = IIf(flags(0), CType(131150, Integer), Keys.None)
        Button_41.Shortcut = IIf(flags(3), CType(131150, Integer), Keys.None)
        Button_38.Shortcut = IIf(flags(7), CType(131150, Integer), Keys.None)
        Button_39.Shortcut = IIf(flags(4), CType(131150, Integer), Keys.None)
        Button_40.Shortcut = IIf(flags(5), CType(131150, Integer), Keys.None)

        Class5.CurrentView = view
        tvTreeView.Visible = False : tvInfo.Visible = False
        ' From here on, any failing statement is skipped and the method carries on with the next one.
        On Error Resume Next
        lvListView.Visible = False : lvNav.Visible = False
        If Not Class5.dbcontact_0.BindPanel Is Nothing Then Class5.dbcontact_0.BindPanel.Visible = False
        RibbonChunk_3.Visible = False
        PanelCalendarInfo.Visible = False : picTitle.Visible = False : picBarHeader.Visible = False
        picCal.Visible = False : lvTime.Visible = False : lvTask.Visible = False : PanelCalendar.Visible = False
        vsCalendar.Visible = False : vsCalendar.Tag = 0 : vsAllDay.Visible = False
        PanelFilter.Visible = False : lvInfo.Visible = False : lvMail.Visible = False
        If PanelClient.Focused Then PanelClient.Panel1.Focus()
        ' The tag stays "ADJUST" while splitters are repositioned and is cleared again further down.
        PanelClient.Tag = "ADJUST"
        Select Case Class5.CurrentView
            Case Is <= 6
                Class5.treeView_0 = tvTreeView
                Class5.gclass0_0 = lvListView
                section = "Contact"
            Case 11
                Class5.treeView_0 = tvInfo
                Class5.gclass0_0 = lvInfo
                section = "Memo"
                SetPPPSplitterDistance(PanelClient, Class5.smethod_86("Memo", "Splitter", dpNav.Width))
            Case 13
                Class5.treeView_0 = tvMail
                Class5.gclass0_0 = lvMail
                section = "Mail"
            Case 9
                Class5.gclass0_0 = lvTask
                Class5.treeView_0 = Nothing
                SetPPPSplitterDistance(PanelClient, Class5.smethod_86("Task", "Splitter", dpNav.Width))
            Case 7
                Class5.gclass0_0 = lvTime
                Class5.treeView_0 = Nothing
                SetPPPSplitterDistance(PanelClient, Class5.smethod_86("Calendar", "Splitter", dpNav.Width))
            Case Else
                Class5.gclass0_0 = Nothing
                Class5.treeView_0 = Nothing
        End Select

        ' The search box clears its shown text on entry unless it was typed, and ends the search
        ' when left empty.
        RemoveHandler Class5.textBox_0.GotFocus, AddressOf SearchText_ClearIfUntagged
        RemoveHandler Class5.textBox_0.LostFocus, AddressOf SearchText_CheckEmpty
        AddHandler Class5.textBox_0.GotFocus, AddressOf SearchText_ClearIfUntagged
        AddHandler Class5.textBox_0.LostFocus, AddressOf SearchText_CheckEmpty
        tvInfo.Visible = flags(4)
        RefreshListViewInfo()
        If Not PanelClient.Panel1Collapsed Then
            If Class5.CurrentView = 7 And bool_10 Then
                PanelClient.Panel1Collapsed = True
            End If
        Else
            If Not (Class5.CurrentView = 7 And bool_10) Then PanelClient.Panel1Collapsed = False
        End If
        If Not PanelClient.Visible Then PanelClient.Visible = True
        ResizeMainControl()

        ' section is set only for contacts, notes and mail, the modules with a reading pane.
        If section <> "" Then
            SetPPPSplitterDistance(PanelClient, Class5.smethod_86(section, "Splitter", 150))
            PanelPreview.Panel1Collapsed = False : PanelPreview.IsSplitterFixed = False : PanelPreview.SplitterWidth = PanelClient.SplitterWidth
            ' A wide screen defaults to a side-by-side reading pane (Vertical), otherwise to one
            ' stacked below (Horizontal). Either way the split defaults to half the size.
            If IsRotated() Then
                PanelPreview.Orientation = Class5.smethod_86(section, "ReadOrientation", 1)
                SetPPPSplitterDistance(PanelPreview, Class5.smethod_86(section, "ReadSplitter", PanelClient.Width / 2))
            Else
                PanelPreview.Orientation = Class5.smethod_86(section, "ReadOrientation", 0)
                SetPPPSplitterDistance(PanelPreview, Class5.smethod_86(section, "ReadSplitter", PanelClient.Height / 2))
            End If
            ' The reading pane is shown unless it was explicitly turned off.
            Button_47.Checked = Class5.smethod_86(section, "ReadWindow", 1)
            If Not Button_47.Checked Then
                PanelPreview.Panel2Collapsed = True
            Else
                PanelPreview.Panel2Collapsed = False
            End If
            PanelPreview_Resize(Nothing, Nothing)
        ElseIf Class5.CurrentView = 7 Then
            PanelPreview.Orientation = Orientation.Horizontal
            PanelPreview.IsSplitterFixed = True
            If bool_10 Then
                PanelPreview.Panel1Collapsed = True
            Else
                PanelPreview.Panel1Collapsed = False
            End If
            PanelPreview.Panel2Collapsed = False
        Else
            PanelPreview.Panel2Collapsed = True
        End If

        PanelClient.Tag = ""
        ' Views 4 to 6 show only the tree, not the list.
        lvListView.Visible = flags(0) And Class5.CurrentView < 4
        lvNav.Visible = flags(0) And MenuItem_71.Checked And Class5.CurrentView < 4
        tvTreeView.Visible = flags(0) Or flags(1)
        If Not Class5.dbcontact_0.BindPanel Is Nothing Then
            If flags(0) Then InitContactPanel()
            Class5.dbcontact_0.BindPanel.Visible = flags(0) And Button_47.Checked And PanelPreview.Panel2.Tag = "Contact"
            RibbonChunk_3.Visible = Class5.dbcontact_0.BindPanel.Visible And lvListView.Items.Count > 0
        Else
            RibbonChunk_3.Visible = False
        End If
        If Not Class5.dbmail_0.BindPanel Is Nothing Then
            If flags(4) Or flags(5) Then RemoveMouseHover_BindWidow()
            Class5.dbmail_0.BindPanel.Visible = (flags(4) Or flags(5)) And Button_47.Checked And PanelPreview.Panel2.Tag = "Mail"
        End If
        picCal.Visible = view = 7 And Not bool_13 And Not bool_9
        PanelCalendarInfo.Visible = flags(3) And Not bool_10
        picTitle.Visible = view = 7 And bool_13
        picBarHeader.Visible = view = 7 And bool_13
        lvInfo.Visible = flags(4)
        lvTask.Visible = flags(7)
        lvPlan.Visible = flags(7) Or flags(3)
        lvMail.Visible = flags(5)
        tvMail.Visible = flags(5)
        ' And binds tighter than Or, so the diary setting only affects notes. Calendar and task
        ' modules always show the panel.
        PanelCalendar.Visible = flags(4) And CBool(Class5.smethod_86("Memo", "ShowDiaryCalendar", 0)) Or flags(7) Or flags(3)
        ' Reads as flags(7) Or flags(5) Or (flags(3) And Not bool_10), so the today view hides the
        ' filter panel but the task module does not; in mail it holds the folder tree tvMail.
        PanelFilter.Visible = flags(7) Or flags(5) Or flags(3) And Not bool_10
        If Not Class5.gclass0_0 Is Nothing Then
            If Class5.gclass0_0.Items.Count <> 0 Then
                If Class5.gclass0_0.FocusedItem Is Nothing Then
                    If Class5.gclass0_0.GetNativeMessageResult() = 0 Then Class5.gclass0_0.Items(0).Selected = True
                    Class5.gclass0_0.FocusedItem = Class5.gclass0_0.GetFirstSelectedItem()
                End If
            End If
        End If
        Class5.dbmail_0.BindPanel.Tag = ""
        Select Case Class5.CurrentView
            Case 0 To 3
                Select Case Class5.CurrentView
                    Case 1
                        lvListView.View = System.Windows.Forms.View.Details
                    Case Else
                        lvListView.View = System.Windows.Forms.View.LargeIcon
                End Select
            Case 7
                ' An unset Date equals its default value, so the calendar opens on today.
                If dateTime_0 = Nothing Then dateTime_0 = Today
                lvTime.Visible = view = 7 And bool_9 And Not bool_13
                picCal.Visible = Not lvTime.Visible
                vsCalendar.Maximum = 100
                vsCalendar.SmallChange = 1
                If bool_10 Then
                    CalendarPreview()
                Else
                    InitCaldendar()
                    method_238(graphics_0, True, True, True, False)
                End If
            Case 9
                method_183(dpNav.SelectionStart)
            Case 11
                ' True is -1, so Count And True gives Count. The test is nonzero only when there
                ' are items and one is focused.
                If lvInfo.Items.Count And Not lvInfo.FocusedItem Is Nothing Then
                    ShowSelectedInfo(lvInfo.FocusedItem, True)
                Else
                    ShowNoItem("nonote.htm")
                End If
            Case 13
                If lvMail.Items.Count And lvMail.FocusedItem Is Nothing Then Class5.SelectListItem(lvMail, 0)
                If lvMail.Items.Count And Not lvMail.FocusedItem Is Nothing Then
                    UpdateMailButtons(CInt(lvMail.FocusedItem.Tag), True)
                Else
                    ShowNoItem("nomail.htm")
                End If
        End Select
        CheckButtonStatus()
        UpdateTitle()
        Select Case Class5.CurrentView
            Case 7
                SetPPPSplitterDistance(PanelFilter, Class5.smethod_86("Calendar", "LeftSplitter", PanelFilter.Height / 2))
            Case 9
                SetPPPSplitterDistance(PanelFilter, Class5.smethod_86("Task", "LeftSplitter", PanelFilter.Height / 2))
            Case 13
                SetPPPSplitterDistance(PanelFilter, Class5.smethod_86(section, "LeftSplitter", PanelFilter.Height / 2))
        End Select
        PanelClient.Refresh()
        SetStatusText(ResourceStrings.GetString(30119))
        If Not Class5.gclass0_0 Is Nothing Then Class5.gclass0_0.Focus()
        Class5.smethod_122()
    End Sub

    ''' <summary>
    ''' The ribbon's own items that the designer does not make, on its quick access bar: the search
    ''' box (comboBox_0, whose text box is Class5.textBox_0) with its history, the search button
    ''' (mnuFSS_Activate) with the popup of the search kinds (popup_20), and the button that
    ''' minimizes and restores the ribbon (button_51).
    ''' </summary>
    Private Sub InitRibbonSearch()
        comboBox_0 = New Divelements.SandRibbon.ComboBox
        AddHandler comboBox_0.TextBoxKeyUp, AddressOf comboBox_0_TextBoxKeyUp
        AddHandler comboBox_0.BeforeDropDown, AddressOf comboBox_0_BeforeDropDown
        AddHandler comboBox_0.SelectedItemChanged, AddressOf comboBox_0_SelectedItemChanged
        Class5.textBox_0 = comboBox_0.TextBox

        popup_20 = New Divelements.SandRibbon.Popup
        AddHandler popup_20.BeforePopup, AddressOf popup_20_BeforePopup
        Dim searchButton As New Divelements.SandRibbon.Button
        searchButton.Image = My.Resources.Search16
        searchButton.PopupWidget = popup_20
        AddHandler searchButton.Activate, AddressOf mnuFSS_Activate

        button_51 = New Divelements.SandRibbon.Button
        button_51.Image = IIf(RibMain.Minimized, My.Resources.RibbonDown, My.Resources.RibbonUp)
        AddHandler button_51.Activate, AddressOf BTNCloseCalr1_Activate

        QuickAccessToolBar_0.Items.Add(comboBox_0)
        QuickAccessToolBar_0.Items.Add(searchButton)
        QuickAccessToolBar_0.Items.Add(button_51)
    End Sub

End Class
End Namespace

' Drives the main form's contact context menu and a few ribbon and search helpers. Each time the
' menu opens, UpdateMenuVisibility shows or hides the dial, name-action, phone, SMS, e-mail, web,
' QQ and ICQ items. It decides from which fields of ContactItem are non-empty and which AppState
' feature flags are on, and labels the items with a localized prefix plus the field value. The
' click handlers read the same fields back, often picking the field from the clicked item's Tag,
' and pass them to AppState services such as Dialer, WebGo, RunNameAction and aMessage.NewSMS.
' AppState.gViewFlag selects the SearchForm tab in ShowSelectedTab and the ribbon tab in
' OnRibbonResized. Option Strict Off is required for the late-bound Tag, Text and Visible accesses
' on Object values below.
Option Strict Off
Option Explicit On
Imports CyveRo16
Namespace CyveRo
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Runs on every Opening of the menu, so visibility and captions always reflect the contact and
    ''' flags current at that moment.
    ''' </summary>
    Private Sub UpdateMenuVisibility(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContactContextMenu.Opening
        Dim enable As Boolean
        Dim foundBoolean As Boolean

        ' Numeric caption text means the menu captions are still resource numbers rather than
        ' loaded strings, so they are localized before use.
        If IsNumeric(FileMenuItem.Text) Then AppState.MhtBuilder.ResourceLoadMenuStrings(ContactContextMenu)

        AppState.ResourceLoadSubMenu(EditMenuItem3)

        ' enable starts False, and ApplyContactField only ever turns it True. After these seven
        ' calls it is True if any of the seven tagged fields holds a value.
        ApplyContactField(ViewZoomMenuItem, 10429, enable)
        ApplyContactField(ViewListMenuItem, 10429, enable)
        ApplyContactField(ViewDayMenuItem, 10429, enable)
        ApplyContactField(ViewWeekMenuItem, 10429, enable)
        ApplyContactField(ViewMonthMenuItem, 10429, enable)
        ApplyContactField(ToolsMenuItem2, 10429, enable)
        ApplyContactField(ToolsOptionsMenuItem, 10429, enable)
        ' The separator appears only when at least one dial item has data and dialing is allowed.
        NotesMenuSeparator.Visible = enable And (AppState.DialEnabled Or AppState.AllFeaturesEnabled)

        ' Reset so that the name-action separator depends only on the two items that follow.
        enable = False
        ApplyContactField(ToolsImportMenuItem, 10430, enable)
        ApplyContactField(ToolsExportMenuItem, 10430, enable)
        TasksMenuSeparator.Visible = enable And (AppState.NameActionEnabled Or AppState.AllFeaturesEnabled)

        FileRecentMenuItem.Visible = AppState.RecentMenuEnabled Or AppState.AllFeaturesEnabled
        ToolsMenuSeparator.Visible = AppState.SmsEnabled
        HelpAboutMenuItem2.Visible = AppState.SmsEnabled

        ' Phone number menu
        foundBoolean = False
        StripMenuItem23.Text = ResourceStrings.ResourceLoadStringEx(10488, ResourceStrings.ResourceLoadString(30069), "", "")
        StripMenuItem23.Visible = Not ContactItem.IsEmptyAddress(DBContact.ContactFields.cnPhone1, foundBoolean)
        StripMenuItem24.Text = ResourceStrings.ResourceLoadStringEx(10488, ResourceStrings.ResourceLoadString(30068), "", "")
        StripMenuItem24.Visible = Not ContactItem.IsEmptyAddress(DBContact.ContactFields.cnPhone2, foundBoolean)
        StripMenuItem25.Text = ResourceStrings.ResourceLoadStringEx(10488, ResourceStrings.ResourceLoadString(30103), "", "")
        StripMenuItem25.Visible = Not ContactItem.IsEmptyAddress(DBContact.ContactFields.cnFax1, foundBoolean)
        ' foundBoolean starts False and is passed ByRef only to the three IsEmptyAddress calls
        ' above, so the separator follows whatever those calls leave in it.
        MenuSeparator.Visible = foundBoolean
        HelpMenuItem3.Visible = AppState.SmsEnabled

        'Email send to menu item
        HelpContentsMenuItem3.Enabled = Len(ContactItem.GetField(DBContact.ContactFields.cnEmail)) <> 0
        HelpIndexMenuItem.Enabled = Len(ContactItem.GetField(DBContact.ContactFields.cnEmail)) <> 0

        ContactsDeleteMenuItem.Visible = Len(ContactItem.GetField(DBContact.ContactFields.cnInternetWebPage)) <> 0
        ContactsNewMenuItem.Visible = Len(ContactItem.GetField(DBContact.ContactFields.cnHomePage)) <> 0

        ' A bitwise Or of two lengths is non-zero exactly when either length is non-zero; for
        ' example, 0 Or 12 gives 12, so the separator shows.
        HelpMenuSeparator.Visible = (Len(ContactItem.GetField(DBContact.ContactFields.cnInternetWebPage)) Or
                                     Len(ContactItem.GetField(DBContact.ContactFields.cnHomePage))) <> 0

        TasksMenuItem.Text = ResourceStrings.ResourceLoadStringEx(60025, "&QQ", "", "")
        TasksNewMenuItem.Text = ResourceStrings.ResourceLoadStringEx(60025, "I&CQ", "", "")
        ' Under Option Strict Off, the Boolean converts to -1 or 0 before And. A QQ value of
        ' length 9 gives 9 And -1 = 9, which is visible, while a disabled feature gives 9 And 0 =
        ' 0.
        TasksMenuItem.Visible = Len(ContactItem.GetField(DBContact.ContactFields.cnQQ)) _
                                And (AppState.QQEnabled Or AppState.AllFeaturesEnabled)
        ' Shown only when the IM field has a value, that field's defined name is exactly "ICQ",
        ' and the ICQ feature is on.
        TasksNewMenuItem.Visible =
            Len(ContactItem.GetField(DBContact.ContactFields.cnIM)) _
            And CType(AppState.aDBDirect, DBDirect).FieldName(DBContact.ContactFields.cnIM) = "ICQ" _
            And (AppState.IcqEnabled Or AppState.AllFeaturesEnabled)

        ' Mail account entries are attached under the send item only when the contact has an
        ' e-mail address.
        If Len(ContactItem.GetField(DBContact.ContactFields.cnEmail)) Then AppState.AddMailAccountItems(HelpIndexMenuItem)

        ' Hidden for gViewFlag 7 and above, which covers the values 7, 9, 11 and 13 that the code
        ' below maps to the calendar, task, note and mail tabs.
        ToolStripMenuItemClickTen.Visible = AppState.gViewFlag < 7
        ClickMenuItem5.Visible = AppState.gViewFlag < 7
        ToolStripMenuItemClickEleven.Visible = AppState.gViewFlag < 7
        ToolStripMenuItemClickTwelve.Visible = AppState.gViewFlag < 7
        EditMenuSeparator.Visible = AppState.gViewFlag < 7

    End Sub


    ''' <summary>
    ''' The field number comes from the control's Tag, which must convert with CShort or an
    ''' exception is raised. resourceId does two jobs: it chooses the caption format string, and it
    ''' selects the feature gate, Dial for 10429 and NameAction for 10430. foundBoolean is only
    ''' promoted from False to True and never reset, so callers can collect an "any field present"
    ''' result across several calls.
    ''' </summary>
    Private Sub ApplyContactField(ByVal aControl As System.Object, ByVal resourceId As Integer,
                                  Optional ByRef foundBoolean As Boolean = False)

        Dim tmpControl As Object = aControl
        Dim fld As Short = CShort(tmpControl.Tag)

        If Not foundBoolean Then
            foundBoolean = Not (ContactItem.GetField(CType(fld, DBContact.ContactFields)) = "")
        End If

        ' Visibility starts from whether the field has data; the feature checks below can only
        ' hide the item further.
        tmpControl.Visible = Not (ContactItem.GetField(CType(fld, DBContact.ContactFields)) = "")

        If resourceId = 10429 And Not (AppState.DialEnabled Or AppState.AllFeaturesEnabled) Then
            tmpControl.Visible = False
        End If

        If resourceId = 10430 And Not (AppState.NameActionEnabled Or AppState.AllFeaturesEnabled) Then
            tmpControl.Visible = False
        End If

        ' Every item gets a caption, even a hidden one. The caption is the formatted field label,
        ' then ": ", then the raw field value.
        tmpControl.Text = ResourceStrings.ResourceLoadStringEx(resourceId, AppState.aDBDirect.FieldDefineName(fld), "", "") & ": " & ContactItem.GetField(CType(fld, DBContact.ContactFields))
        tmpControl = Nothing

    End Sub

    ''' <summary>
    ''' The seven dial handlers share one body. Each reads the field named by its own Tag, so it
    ''' dials the number ApplyContactField displayed on that item.
    ''' </summary>
    Private Sub OnDialPhone1Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewZoomMenuItem.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    Private Sub OnDialPhone2Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewListMenuItem.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    Private Sub OnDialPhone3Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewDayMenuItem.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    Private Sub OnDialPhone4Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewWeekMenuItem.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    Private Sub OnDialPhone5Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewMonthMenuItem.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    Private Sub OnDialPhone6Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsMenuItem2.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    Private Sub OnDialPhone7Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsOptionsMenuItem.Click
        AppState.Dialer.DialPhone(CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))), ContactItem.GetPointer())
    End Sub

    ''' <summary>
    ''' Both name-action items pass full name, company and the item's tagged field, so only the Tag
    ''' distinguishes them.
    ''' </summary>
    Private Sub OnNameActionClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsImportMenuItem.Click
        AppState.RunNameAction(CStr(ContactItem.GetField(DBContact.ContactFields.cnFullName)),
                               CStr(ContactItem.GetField(DBContact.ContactFields.cnCompany)),
                               CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))))
    End Sub

    Private Sub OnNameActionAltClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolsExportMenuItem.Click
        AppState.RunNameAction(CStr(ContactItem.GetField(DBContact.ContactFields.cnFullName)),
                               CStr(ContactItem.GetField(DBContact.ContactFields.cnCompany)),
                               CStr(ContactItem.GetField(CType(sender.Tag, DBContact.ContactFields))))
    End Sub

    ''' <summary>
    ''' With no focused list item, ContactIndex keeps its default of 0 and NewSMS receives "0".
    ''' </summary>
    Private Sub OnNewSmsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenuItem3.Click
        Dim ContactIndex As Integer
        If lvListView.FocusedItem IsNot Nothing Then
            AppState.GetPointerFromID(lvListView.FocusedItem.Name, ContactIndex)
        End If
        AppState.aMessage.NewSMS(CStr(ContactIndex), False)
    End Sub

    Private Sub OnRefreshClick4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpAboutMenuItem2.Click
        SendSmsFromList()
    End Sub

    ''' <summary>
    ''' In report mode, the selection is taken from the SearchForm report list instead of the main
    ''' list. The selected pointers go to NewSMS as one string.
    ''' </summary>
    Public Sub SendSmsFromList()
        Dim aList As ListView
        If AppState.ReportMode Then
            aList = My.Forms.SearchForm.lvReport
        Else
            aList = lvListView
        End If
        Dim pointers As String = AppState.GetSelectedPointers(aList, "")
        AppState.aMessage.NewSMS(pointers, False)
    End Sub

    Private Sub OnMailToClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpContentsMenuItem3.Click
        AppState.WebGo(ContactItem.MailTo(), 1)
    End Sub

    Private Sub OnPanelToggleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelToggleMenuItem.Click
        AppState.TogglePanel(False)
    End Sub

    Private Sub OnModuleManagementClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModuleManagementMenuItem.Click
        AppState.ModuleManager.ModuleManagement(ContactItem)
    End Sub

    Private Sub OnSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsMenuItem.Click
        AppState.ShowSettings()
    End Sub

    Private Sub OnOpenHomepageClick(ByVal sender As Object, ByVal e As EventArgs) Handles ContactsNewMenuItem.Click
        OpenUrl(CStr(ContactItem.GetField(DBContact.ContactFields.cnHomePage)))
    End Sub

    Private Sub OnOpenWebsiteClick(ByVal sender As Object, ByVal e As EventArgs) Handles ContactsDeleteMenuItem.Click
        OpenUrl(CStr(ContactItem.GetField(DBContact.ContactFields.cnInternetWebPage)))
    End Sub

    Private Sub OnOpenQqClick(ByVal sender As Object, ByVal e As EventArgs) Handles TasksMenuItem.Click
        AppState.WebGo(CStr("tencent://message/?uin=" & ContactItem.GetField(DBContact.ContactFields.cnQQ)), 0)
    End Sub

    Private Sub OnOpenIcqClick(ByVal sender As Object, ByVal e As EventArgs) Handles TasksNewMenuItem.Click
        AppState.WebGo(CStr("icq:" & ContactItem.GetField(DBContact.ContactFields.cnIM)), 0)
    End Sub

    Private Sub OpenUrl(ByVal url As String)
        If url <> "" Then
            If InStr(url, "://") <> 0 Then
                url = url
            Else
                url = "http://" & url
            End If
            AppState.WebGo(url, 2)
        End If
    End Sub

    ''' <summary>
    ''' Removes a trailing " (number)" from each backslash-separated part of a tree path. For
    ''' "Friends (12)", InStrRev returns the 1-based position 8, and Substring(9, 2) gives "12",
    ''' which is numeric. The part becomes Substring(0, 7), which is "Friends". A part such as "Work
    ''' (a)" is left unchanged. The loop counter is Short, which limits paths to 32767 parts.
    ''' </summary>
    Private Function StripGroupSuffix(ByVal path As String) As String
        Dim parts() As String = Split(path, "\")
        For i As Short = 0 To CShort(parts.Length - 1)
            Dim pos As Short = CShort(InStrRev(parts(i), " ("))
            If pos <> 0 Then
                ' Parts not ending in ")" are skipped before the Substring arithmetic, which
                ' assumes the closing parenthesis is the last character.
                If Strings.Right(parts(i), 1) <> ")" Then Continue For
                If IsNumeric(parts(i).Substring(pos + 1, parts(i).Length - pos - 2)) Then
                    parts(i) = parts(i).Substring(0, pos - 1)
                End If
            End If
        Next
        Return Join(parts, "\")
    End Function

    ''' <summary>
    ''' Shows SearchForm and pre-fills txtGroup's text and Tag with the group chosen in the current
    ''' view. The tab index follows gViewFlag: 7 gives 1, 9 gives 2, 11 gives 3, 13 gives 4, and any
    ''' other value gives 0.
    ''' </summary>
    Private Sub ShowSelectedTab()
        Dim aForm As SearchForm = My.Forms.SearchForm
        aForm.Show()
        Select Case AppState.gViewFlag
            Case 7
                aForm.TabStrip.SelectedIndex = 1
            Case 9
                aForm.TabStrip.SelectedIndex = 2
            Case 11
                aForm.TabStrip.SelectedIndex = 3
                ' Only a note node with a numeric Tag that is not the search node supplies a path;
                ' otherwise txtGroup gets a default caption and Tag 0.
                If IsNumeric(tvInfo.SelectedNode.Tag) And Not tvInfo.SelectedNode.Name = "search" Then
                    aForm.txtGroup.Text = StripGroupSuffix(tvInfo.SelectedNode.FullPath)
                    aForm.txtGroup.Tag = tvInfo.SelectedNode.Tag
                Else
                    aForm.txtGroup.Text = ResourceStrings.ResourceLoadString(30089)
                    aForm.txtGroup.Tag = 0
                End If
            Case 13
                aForm.TabStrip.SelectedIndex = 4
                If tvMail.SelectedNode.Name = "search" Then
                    aForm.txtGroup.Text = ResourceStrings.ResourceLoadString(10414)
                    aForm.txtGroup.Tag = Nothing
                Else
                    ' The folder name is appended only while the text has no backslash, so
                    ' repeated calls do not keep extending it. The result builds on whatever
                    ' txtGroup already holds.
                    If InStr(aForm.txtGroup.Text, "\") = 0 Then
                        aForm.txtGroup.Text = aForm.txtGroup.Text & "\" & AppState.MailFolders.GetFolderName(tvMail.SelectedNode.Text)
                    End If
                    aForm.txtGroup.Tag = tvMail.SelectedNode.Tag
                End If
            Case Else
                aForm.TabStrip.SelectedIndex = 0
                Dim aNode As TreeNode = AppState.GetSelectedGroupNode(Nothing)
                If aNode.Name = "Recent" Or aNode.Name = "search" Then
                    ' The Recent and search nodes are not real groups, so node "C_0" is used
                    ' instead. It is found recursively, and indexing (0) throws if no such node
                    ' exists.
                    aNode = tvTreeView.Nodes.Find("C_0", True)(0)
                End If
                aForm.txtGroup.Text = StripGroupSuffix(aNode.FullPath)
                aForm.txtGroup.Tag = aNode.Tag
        End Select
        aForm.txtFind.Focus()
        ' Tag is an Object compared late-bound to "". The find text is copied only when that Tag
        ' is non-empty.
        If AppState.FindTextBox.Tag <> "" Then
            aForm.txtFind.Text = AppState.FindTextBox.Text
        End If
        aForm = Nothing
    End Sub

    ''' <summary>
    ''' Falls back to _previousTab when no tab is selected. A chunk whose text is numeric is treated
    ''' as holding a resource id and is replaced with the loaded string. Once replaced, the text is
    ''' normally no longer numeric, so later calls skip that chunk.
    ''' </summary>
    Private Sub LocalizeRibbonChunks()
        Dim aChunk As Object
        Dim aTab As Divelements.SandRibbon.RibbonTab
        If MainRibbon.SelectedTab IsNot Nothing Then
            aTab = MainRibbon.SelectedTab
        Else
            aTab = _previousTab
        End If
        For Each aChunk In aTab.Chunks
            If IsNumeric(aChunk.Text) Then
                aChunk.Text = ResourceStrings.ResourceLoadString(CInt(aChunk.Text))
                AppState.MhtBuilder.ResourceLoadRibbonStrings(aChunk)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing while layout is suspended or before a database is open. A Tag of "Minimized"
    ''' forces the ribbon back to minimized. Otherwise, panels are laid out, the tab matching
    ''' gViewFlag is selected, and the toggle button image is set to match the state.
    ''' </summary>
    Private Sub OnRibbonResized(ByVal sender As Object, ByVal e As EventArgs)
        If _layoutSuspended Or AppState.CurrentDatabase = "" Then Exit Sub
        ' Any runtime error in the rest of this handler, such as a Nothing SelectedTab on .Name,
        ' is skipped and execution continues with the next statement.
        On Error Resume Next
        If MainRibbon.Tag = "Minimized" Then
            If Not MainRibbon.Minimized Then MainRibbon.Minimized = True
        Else
            LayoutPanels()
            If Not MainRibbon.Minimized Then
                Select Case AppState.gViewFlag
                    Case 7
                        If MainRibbon.SelectedTab.Name <> "TabCalendar" Then MainRibbon.SelectedTab = TabCalendar
                    Case 9
                        If MainRibbon.SelectedTab.Name <> "TabTask" Then MainRibbon.SelectedTab = TabTask
                    Case 11
                        If MainRibbon.SelectedTab.Name <> "TabNote" Then MainRibbon.SelectedTab = TabNote
                    Case 13
                        If MainRibbon.SelectedTab.Name <> "TabMail" Then MainRibbon.SelectedTab = TabMail
                    Case Else
                        If MainRibbon.SelectedTab.Name <> "TabContacts" Then MainRibbon.SelectedTab = TabContacts
                End Select
                RibbonMinimizeButton.Image = My.Resources.RibbonUp
            Else
                RibbonMinimizeButton.Image = My.Resources.RibbonDown
            End If
        End If
    End Sub

End Class
End Namespace

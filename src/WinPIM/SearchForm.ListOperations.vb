' Applies bulk edits to the rows selected in the search result list, and holds the list's
' selection helpers, context-menu setup and click handlers. AssignCategories and ApplyAccessRights
' each ask for confirmation, get the user's choice, and then call CollectSelectedIds. That splits
' the selected items into five comma-separated row id lists, one for each of the five data tables.
' Each list is passed to SaveCategories or SaveAccess together with the matching table object,
' which runs an SQL update. Option Compare Text makes the string tests below, such as Like "E*",
' "Folder" and "ICQ", case-insensitive.
Option Compare Text

Imports System.Text
Imports System.Math
Imports WinPIM16
Imports System.Runtime.InteropServices
Imports System.Reflection

Namespace WinPIM
Partial Class SearchForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exits without changes when the list is empty, when the confirmation is not OK, or when
    ''' SelectCategory returns False; cs starts as a single comma before it is handed to
    ''' SelectCategory.
    ''' </summary>
    Private Sub AssignCategories() 'save categories to all tables
        If lvReport.Items.Count = 0 Then Exit Sub
        If MsgBox(ResourceStrings.FormatString(21942, ResourceStrings.GetString(21950), "", ""), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) <> MsgBoxResult.Ok Then Exit Sub
        Dim cs As String = ","
        If AppState.MhtBuilder.SelectCategory(cs) = False Then Exit Sub 'user selected cancel
        Dim catC As String
        Dim catA As String
        Dim catT As String
        Dim catN As String
        Dim catM As String
        ' Passing False keeps the list items in place; only the id lists are built.
        CollectSelectedIds(catC, catA, catT, catN, catM, False)
        SaveCategories(AppState.ContactDb, cs, catC)
        SaveCategories(AppState.AppointmentDb, cs, catA)
        SaveCategories(AppState.TaskDb, cs, catT)
        SaveCategories(AppState.NoteDb, cs, catN)
        SaveCategories(AppState.MailDb, cs, catM)
    End Sub

    ''' <summary>
    ''' An empty id list means nothing was selected for this table, so no SQL runs. An empty newcat
    ''' writes an empty Categories value, clearing the selected rows. Otherwise the string returned
    ''' by AddCategories is what gets stored. The table object is late bound, so AddCategories and
    ''' Execute are resolved at run time.
    ''' </summary>
    Private Sub SaveCategories(ByRef tab As Object, ByVal newcat As String, ByVal items As String)
        If items = "" Then Exit Sub
        Dim starcat As String
        If newcat <> "" Then
            starcat = tab.AddCategories(newcat)
        Else
            starcat = ""
        End If
        ' Quotes each id for the IN clause, e.g. "12,15" becomes "'12','15'".
        items = "'" & Replace(items, ",", "','") & "'"
        tab.Execute("update main set Categories='" & Replace(starcat, "'", "''") & "' where ROWID in (" & items & ")")
    End Sub

    ''' <summary>
    ''' Walks the list from last to first, so removing an item when Unhighlight is True does not
    ''' shift the items still to be visited. On tabs 1 to 5 (SelectedIndex 0 to 4), each item's Tag
    ''' is already a row id, and the tab decides which list it joins. On later tabs, Tag is a type
    ''' code that picks the list, and the row id comes from GetRowId on the item's Name.
    ''' </summary>
    Private Sub CollectSelectedIds(ByRef ci As String, ByRef ai As String, ByRef ti As String, ByRef ni As String, ByRef mi As String, Optional ByVal Unhighlight As Boolean = False)
        Dim sc As New StringBuilder
        Dim sa As New StringBuilder
        Dim st As New StringBuilder
        Dim sn As New StringBuilder
        Dim sm As New StringBuilder
        If Unhighlight Then lvReport.BeginUpdate()
        For i As Integer = lvReport.Items.Count - 1 To 0 Step -1
            With lvReport.Items(i)
                ' Unselected items are neither collected nor removed.
                If .Selected = False Then GoTo SkipItem
                If TabStrip.SelectedIndex + 1 < 6 Then
                    Select Case TabStrip.SelectedIndex + 1
                        Case 1 : sc.Append(.Tag & ",")
                        Case 2 : sa.Append(.Tag & ",")
                        Case 3 : st.Append(.Tag & ",")
                        Case 4 : sn.Append(.Tag & ",")
                        Case 5 : sm.Append(.Tag & ",")
                    End Select
                    GoTo ToNextItem
                End If
                Dim RowId As Integer
                AppState.GetRowId(.Name, RowId)
                ' The type codes map onto the lists in the order the callers use them: 30110
                ' contacts, 30114 appointments, 30115 tasks, 30117 notes, 10414 mail. Any other
                ' code is left out of every list but is still removed when Unhighlight is set.
                Select Case CInt(.Tag)
                    Case 30110 : sc.Append(RowId & ",")
                    Case 30114
                        ' On the seventh tab, an appointment item whose Name starts with "E" is
                        ' not collected. Instead, its second column's Tag is appended with a comma
                        ' separator to that row's Except value, which is written back at once.
                        If TabStrip.SelectedIndex + 1 = 7 Then
                            ' Both statements after Then belong to the single-line If, so the GoTo
                            ' runs only for names that do not start with "E".
                            If Not .Name Like "E*" Then sa.Append(RowId & ",") : GoTo ToNextItem
                            'unhighlight an exception
                            Dim rex As String = AppState.AppointmentDb.Query("select Except from main where rowid=" & RowId)
                            AppState.Append2Char(rex, CStr(.SubItems(1).Tag), ",")
                            AppState.AppointmentDb.Execute("update main set Except='" & Replace(rex, "'", "''") & "' where rowid=" & RowId, False)
                        Else
                            sa.Append(RowId & ",")
                        End If
                    Case 30115 : st.Append(RowId & ",")
                    Case 30117 : sn.Append(RowId & ",")
                    Case 10414 : sm.Append(RowId & ",")
                End Select
ToNextItem:
                'unhighlight
                If Unhighlight Then lvReport.RemoveItemAt(i)
SkipItem:
            End With
        Next i
        ' The list shrinks by the number of selected indices, and the selection is then cleared so
        ' these removed rows are not counted again.
        If Unhighlight Then
            lvReport.EndUpdate()
            lvReport.VirtualListSize -= lvReport.SelectedIndices.Count
            lvReport.SelectedIndices.Clear()
        End If
        'removing last comma
        ci = sc.ToString : ai = sa.ToString : ti = st.ToString : ni = sn.ToString : mi = sm.ToString
        ' Each id was appended with a trailing comma, e.g. "7,3,", which becomes "7,3"; ids appear
        ' in reverse list order because of the backward walk.
        TrimTrailingComma(ci)
        TrimTrailingComma(ai)
        TrimTrailingComma(ti)
        TrimTrailingComma(ni)
        TrimTrailingComma(mi)
    End Sub

    ''' <summary>
    ''' Removes from the highest selected position downward, then shrinks the virtual size and
    ''' clears the selection, as CollectSelectedIds does.
    ''' </summary>
    Private Sub RemoveSelectedItems()
        For Idx As Integer = lvReport.SelectedIndices.Count - 1 To 0 Step -1
            lvReport.RemoveItemAt(lvReport.SelectedIndices(Idx))
        Next Idx
        lvReport.VirtualListSize -= lvReport.SelectedIndices.Count
        lvReport.SelectedIndices.Clear()
    End Sub

    ''' <summary>
    ''' Drops the last character whenever the string is non-empty, without checking that it is a
    ''' comma; a non-zero Length counts as True.
    ''' </summary>
    Private Sub TrimTrailingComma(ByRef ListString As String)
        Dim EmptySt As Integer
        If ListString.Length Then
            EmptySt = ListString.Length - 1
            ListString = Strings.Left(ListString, EmptySt)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as AssignCategories. The read and modify user lists both start as a single comma
    ''' and are handed to SetAccess with the application title.
    ''' </summary>
    Private Sub ApplyAccessRights() 'save access rights to all table
        If lvReport.Items.Count = 0 Then Exit Sub
        If MsgBox(ResourceStrings.FormatString(21942, ResourceStrings.GetString(33400), "", ""), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) <> MsgBoxResult.Ok Then Exit Sub
        Dim sra As String = ","
        Dim sma As String = ","
        If AppState.MhtBuilder.SetAccess(AppState.AppTitle, sra, sma) = False Then Exit Sub 'user cancel
        Dim cids As String
        Dim aids As String
        Dim tids As String
        Dim nids As String
        Dim mids As String
        CollectSelectedIds(cids, aids, tids, nids, mids, False)
        SaveAccess(AppState.ContactDb, sra, sma, cids)
        SaveAccess(AppState.AppointmentDb, sra, sma, aids)
        SaveAccess(AppState.TaskDb, sra, sma, tids)
        SaveAccess(AppState.NoteDb, sra, sma, nids)
        SaveAccess(AppState.MailDb, sra, sma, mids)
    End Sub

    ''' <summary>
    ''' The id list is quoted as in SaveCategories and, being ByRef, is left quoted in the caller's
    ''' variable, which the callers do not read again. The read and modify lists are mapped to user
    ''' row ids separately for each table, and both columns are written in one update.
    ''' </summary>
    Private Sub SaveAccess(ByRef tab As Object, ByRef ra As String, ByRef ma As String, ByRef ids As String)
        If ids = "" Then Exit Sub
        ids = "'" & Replace(ids, ",", "','") & "'"
        Dim lra As String = LookupUserIds(tab, ra)
        Dim lma As String = LookupUserIds(tab, ma)
        tab.Execute("update main set ReadAccess='" & lra & "',ModifyAccess='" & lma & "' where ROWID in (" & ids & ")")
    End Sub

    ''' <summary>
    ''' Returns the default empty value for an empty name list. For "Ann, Bob" the query becomes
    ''' name in ('Ann','Bob'), with any quote in a name doubled first. Null-separated query results
    ''' become comma-separated and are wrapped in commas, e.g. "3" &amp; vbNullChar &amp; "4" gives
    ''' ",3,4,". An empty result stays empty.
    ''' </summary>
    Private Function LookupUserIds(ByRef tab As Object, ByVal usf As String) As String
        If usf = "" Then Exit Function
        usf = Replace(usf, "'", "''")
        usf = Replace(usf, ", ", ",")
        usf = Replace(usf, ",", "','")
        Dim isf As String = tab.Query("select ROWID from users where name in ('" & usf & "')")
        LookupUserIds = Replace(isf, vbNullChar, ",")
        If LookupUserIds = "" Then Exit Function
        LookupUserIds = "," & LookupUserIds & ","
    End Function

    ''' <summary>
    ''' Flips every item's selected state, then refreshes the count shown in the status bar.
    ''' </summary>
    Private Sub InvertSelection()
        Dim cnt As Integer = lvReport.Items.Count
        If cnt Then
            For i As Integer = 0 To cnt - 1
                lvReport.Items(i).Selected = Not lvReport.Items(i).Selected
            Next i
        End If
        UpdateStatusText()
    End Sub

    ''' <summary>
    ''' Selects every item through AppState and refreshes the status text.
    ''' </summary>
    Private Sub RunListOperation()
        AppState.SelectAllItems(lvReport)
        UpdateStatusText()
    End Sub

    ''' <summary>
    ''' Formats resource 30131 with the item count and the value returned by GetNativeMessageResult.
    ''' </summary>
    Private Sub UpdateStatusText()
        StatusLabel.Text = ResourceStrings.FormatString(30131, CStr(lvReport.Items.Count), CStr(lvReport.GetNativeMessageResult()), "")
    End Sub

    ''' <summary>
    ''' Opens ShowDialogForTab only when SelectDataPath returns True.
    ''' </summary>
    Private Sub HandleAutoRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printButton.Click
        If AppState.SelectDataPath() Then ShowDialogForTab()
    End Sub

    Private Sub HandleShowDetails(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteButton.Click
        ShowDetails()
    End Sub

    Private Sub HandleDeleteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles recycleButton.Click
        DeleteSelection()
    End Sub

    Private Sub HandleNewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles emptyButton.Click
        CreateItem()
    End Sub

    ''' <summary>
    ''' When EditMenu's text is still numeric, the menu strings are loaded from resources before the
    ''' visibility rules below apply. Edit, import and one separator appear only on the first tab,
    ''' and subset and print are hidden on the sixth. Subset is disabled when the focused item's
    ''' ImageKey is "Folder".
    ''' </summary>
    Private Sub HandleMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GridContextMenu.Opening
        If IsNumeric(EditMenu.Text) Then AppState.MhtBuilder.ResourceLoadMenuStrings(GridContextMenu)
        EditMenu.Visible = (TabStrip.SelectedIndex = 0)
        ImportMenuItem.Visible = (TabStrip.SelectedIndex = 0)
        MenuSeparatorSix.Visible = (TabStrip.SelectedIndex = 0)
        SubsetMenuItem.Visible = (TabStrip.SelectedIndex <> 5)
        SubsetMenuItem.Enabled = (lvReport.FocusedItem Is Nothing OrElse lvReport.FocusedItem.ImageKey <> "Folder")
        SeparatorBottom.Visible = (TabStrip.SelectedIndex <> 5)
        PrintMenuItem.Visible = (TabStrip.SelectedIndex <> 5)
        MenuSeparatorEight.Visible = (TabStrip.SelectedIndex <> 5)
        ' On the first tab, the contact menu entries are shown only when the user has the matching
        ' access flag or is an admin.
        If TabStrip.SelectedIndex = 0 Then
            AppState.SetPathAllowSafe(ExportMenuItem)
            AppState.SetSafeMenuState(AboutMenuItem)
            UpdateRowDisplay(ExitMenuItem, 10429)
            UpdateRowDisplay(CopyMenuItem, 10429)
            UpdateRowDisplay(PasteMenuItem, 10429)
            UpdateRowDisplay(DeleteMenuItem, 10429)
            UpdateRowDisplay(SelectAllMenuItem, 10429)
            UpdateRowDisplay(ClearMenuItem, 10429)
            UpdateRowDisplay(UndoMenuItem, 10429)
            UpdateRowDisplay(ViewMenuItem, 10430)
            UpdateRowDisplay(ZoomMenuItem, 10430)
            EditMenu.Visible = AppState.ContactFullAccess Or AppState.IsAdmin
            MenuSeparatorOne.Visible = AppState.TaskFullAccess Or AppState.IsAdmin
            MenuSeparatorTwo.Visible = AppState.AppointmentFullAccess Or AppState.IsAdmin
            MenuSeparatorThree.Visible = AppState.MailCanModify Or AppState.IsAdmin
            ToolsMenuItem.Visible = AppState.MailCanModify Or AppState.IsAdmin
            OptionsMenuItem.Visible = AppState.MailCanModify Or AppState.IsAdmin
            ReportMenuItem.Text = ResourceStrings.FormatString(60025, "&QQ", "", "")
            ChartMenuItem.Text = ResourceStrings.FormatString(60025, "I&CQ", "", "")
            MenuSeparatorFive.Visible = AppState.ContactModifyShared Or AppState.IsAdmin
            ReportMenuItem.Visible = AppState.ContactModifyShared Or AppState.IsAdmin
            ' Chart is visible only with shared-modify access or admin rights, and only when
            ' contact field 6 is named "ICQ".
            ChartMenuItem.Visible = (AppState.ContactModifyShared Or AppState.IsAdmin) And AppState.ContactDb.FieldName(6) = "ICQ"
            SearchMenuItem.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30069), "", "")
            ' Each of these three entries appears only when the current contact has a non-empty
            ' address for the given index.
            SearchMenuItem.Visible = Not _contact.IsEmptyAddress(11, False)
            ToolbarMenuItem2.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30068), "", "")
            ToolbarMenuItem2.Visible = Not _contact.IsEmptyAddress(23, False)
            OptionsMenuItem2.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30103), "", "")
            OptionsMenuItem2.Visible = Not _contact.IsEmptyAddress(55, False)
            ' Len returns an Integer, and a non-zero length converts to True. Here the two lengths
            ' are combined with a bitwise Or, so Tools is enabled when either field has text.
            ToolsMenuItem.Enabled = Len(_contact.GetField(CType(5, DBContact.ContactFields))) Or Len(_contact.GetField(CType(43, DBContact.ContactFields)))
            HelpMenuItem.Enabled = Len(_contact.GetField(CType(7, DBContact.ContactFields)))
            AboutMenuItem.Enabled = Len(_contact.GetField(CType(7, DBContact.ContactFields)))
            FilterMenuItem.Enabled = Len(_contact.GetField(CType(10, DBContact.ContactFields)))
            SortMenuItem.Enabled = Len(_contact.GetField(CType(35, DBContact.ContactFields)))
            ReportMenuItem.Enabled = Len(_contact.GetField(CType(45, DBContact.ContactFields)))
            ChartMenuItem.Enabled = Len(_contact.GetField(CType(6, DBContact.ContactFields)))
        End If
    End Sub

    Private Sub HandleAccessClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changeAccessMenuItem.Click
        ApplyAccessRights()
    End Sub

    Private Sub HandleCategoryClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changeCategoryMenuItem.Click
        AssignCategories()
    End Sub

    Private Sub HandleOpenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contactDeleteMenuItem.Click
        ShowDetails()
    End Sub

    Private Sub HandleClearClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectAllListMenuItem.Click
        RunListOperation()
    End Sub

    Private Sub HandleInvertClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectInvertMenuItem.Click
        InvertSelection()
    End Sub

    Private Sub HandleSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles templateNewMenuItem.Click
        AppState.NewTemplate()
    End Sub

    ''' <summary>
    ''' Lets the user pick a .dot file starting in the template folder and edits the chosen file;
    ''' cancelling the dialog does nothing.
    ''' </summary>
    Private Sub HandleExportClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles templateEditMenuItem.Click
        OpenDataDialog.Filter = "*.dot|*.dot"
        OpenDataDialog.InitialDirectory = AppState.TemplatePath
        If OpenDataDialog.ShowDialog() = DialogResult.OK Then
            Dim fileName As String = OpenDataDialog.FileName
            AppState.EditTemplate(fileName)
        End If
    End Sub

    ''' <summary>
    ''' Each dial menu item's Tag holds a contact field number. That field's value is dialed
    ''' together with the current contact's pointer. The seven dial handlers are identical and
    ''' differ only in which menu item raises them.
    ''' </summary>
    Private Sub HandleDialPhone1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub

    Private Sub HandleDialPhone2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub

    Private Sub HandleDialPhone3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub

    Private Sub HandleDialPhone4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub

    Private Sub HandleDialPhone5(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub

    Private Sub HandleDialPhone6(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub

    Private Sub HandleDialPhone7(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearMenuItem.Click
        AppState.Dialer.DialPhone(CStr(_contact.GetField(CType(sender.Tag, DBContact.ContactFields))), _contact.GetPointer())
    End Sub
End Class
End Namespace

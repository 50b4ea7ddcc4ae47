' Runs the contact export and import wizard's setup and several of its handlers. InitializePage
' fills EntryListBox with actions whose item data encodes a file type as a positive number or an
' operation as a negative one, or skips the list when FileType 7 or Operation 8 was set
' beforehand. ShowSelectedStep decodes the chosen entry into FileType and Operation and shows the
' matching controls, loading mail accounts or field lists where needed. ExportSelectedContacts
' writes vCards and leaves the last target path in _currentFileName, which ViewResultFile later
' opens. HandleFormClosed refreshes the main view and clears FileType and Operation.
Option Strict Off
Option Explicit On

Imports Compatibility = Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Text

Namespace WinPIM
    Partial Friend Class ExportForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Builds vCards for the selected contacts, either one .vcf file per contact or one
        ''' combined file when chkOne is checked. In combined mode the StringBuilder is created once
        ''' and written after the loop; otherwise a new builder is created and written for each
        ''' contact.
        ''' </summary>
        Private Sub ExportSelectedContacts()
            Dim i As Integer
            Dim n As Integer
            Dim strIds As String

            Dim strResult As String
            Dim arrFields() As String

            Dim sb As System.Text.StringBuilder

            Dim arrRows As Object
            Dim label As String

            Dim listView As ListView = If(AppState.ReportMode, My.Forms.ReportViews.lvReport, My.Forms.MainForm.lvListView)

            ' Export contacts

            strIds = GetSelectedIds()
            ' An empty selection exports nothing and leaves the progress bar untouched.
            If strIds <> "" Then
                ' The column order fixes the index of each value in arrFields, so arrFields(0) is
                ' FullName, which names the per-contact files. With the 20 custom fields added
                ' below, 64 columns are selected.
                label = "FullName,Gender,Birthday,NickName,CompanyName,Department,JobTitle," & "BusinessTelephoneNumber,BusinessTelephone2Number,HomeTelephoneNumber,HomeTelephone2Number,MobileTelephoneNumber,MobileTelephone2Number,PagerNumber,BusinessFaxNumber,HomeFaxNumber," & "OfficeLocation,BusinessAddress,BusinessAddressPostalCode,DefaultAddress,BusinessAddressCity,BusinessAddressState, BusinessAddressCountry," & "HomeAddress,HomeAddressPostalCode,HomeAddressCity,HomeAddressState,HomeAddressCountry," & "OtherAddress,OtherAddressPostalCode,OtherAddressCity,OtherAddressState,OtherAddressCountry," & "WebPage,BusinessHomePage,ICQ,EmailAddress,Email2Address,Spouse,Messenger,Categories,QQ,Note,UID"
                For i = 1 To 20
                    label = label & ",CustomField" & i
                Next

                ' Single quotes are doubled and each comma becomes a quoted separator, so the ids
                ' "12,15" end up in the query as ('12','15').
                strIds = Replace(Replace(strIds, "'", "''"), ",", "','")
                strResult = AppState.ContactDb.Query("select " & label & " from main where rowid in ('" & strIds & "')")
                ' The query result is one string with rows separated by NUL characters and fields
                ' within a row separated by ChrW(1).
                arrRows = Split(strResult, vbNullChar)
                pbProgressBar.Maximum = UBound(arrRows) + 1
                For n = 0 To UBound(arrRows)
                    ' The value is only updated on every tenth row: with 25 rows the maximum is 25
                    ' and rows 0, 10 and 20 set it to 1, 2 and 3. The bar is then filled after the
                    ' loop.
                    If n / 10 = n \ 10 Then pbProgressBar.Value = (n \ 10) + 1
                    arrFields = Split(arrRows(n), ChrW(1))
                    ' In combined mode the target path is taken from the text box only before the
                    ' builder exists, so it stays fixed for the whole run.
                    If chkOne.CheckState = CheckState.Checked Then
                        If sb Is Nothing Then
                            _currentFileName = txtFileName.Text
                        End If
                    Else
                        ' In per-contact mode the text box holds a folder, and each file is named
                        ' after the contact's full name made safe for the file system.
                        _currentFileName = AppState.CombinePath(txtFileName.Text, AppState.SafeFileName(arrFields(0), " ") & ".vcf")
                    End If
                    ' When ConfirmOverwrite returns False, this contact is not exported. In combined
                    ' mode the prompt is shown once, and declining it ends the export.
                    If (chkOne.CheckState = CheckState.Checked And sb IsNot Nothing) OrElse AppState.ConfirmOverwrite(_currentFileName) Then
                        ' And binds tighter than Or, so a new builder is made in per-contact mode
                        ' for each contact, and in combined mode only on the first accepted
                        ' contact.
                        If chkOne.CheckState = CheckState.Checked And sb Is Nothing Or chkOne.CheckState = CheckState.Unchecked Then sb = New StringBuilder
                        ' A checked or indeterminate UTF-8 box both count as True in IIf, choosing
                        ' "UTF-8". Otherwise the charset name comes from the configured code page.
                        AppState.ContactDb.ExportvCard(arrFields, sb, IIf(chkUTF8.CheckState, "UTF-8", AppState.GetCharsetName(AppState.Options.CodePage)))
                        ' In combined mode the vCard just stays in the builder; only per-contact
                        ' mode writes here.
                        If chkOne.CheckState <> CheckState.Unchecked Then Continue For
                        File.WriteAllText(_currentFileName, sb.ToString)
                    ElseIf chkOne.CheckState = CheckState.Checked Then
                        Exit For
                    End If
                Next
                pbProgressBar.Value = pbProgressBar.Maximum
                ' The builder is still Nothing if the combined-file prompt was declined, so in
                ' that case nothing is written.
                If chkOne.CheckState = CheckState.Checked And sb IsNot Nothing Then
                    File.WriteAllText(_currentFileName, sb.ToString)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Lets the user pick one of _columnNames in the listEmails dialog and adds it to
        ''' MappingList with an empty second column and a Tag of -1, then scrolls to it and selects
        ''' it.
        ''' </summary>
        Private Sub AddContactItem(ByVal sender As Object, ByVal e As System.EventArgs)
            My.Forms.listEmails.FieldNames = Join(_columnNames, vbTab)
            My.Forms.listEmails.ShowDialog()
            If My.Forms.listEmails.Accepted Then
                Dim listViewItem As ListViewItem = MappingList.Items.Add(My.Forms.listEmails.SelectedField)
                listViewItem.SubItems.Add("")
                listViewItem.Tag = -1
                listViewItem.EnsureVisible()
                listViewItem.Selected = True
            End If
            ' Disposing the default instance makes the next My.Forms.listEmails access create a
            ' fresh form, so the dialog does not keep its old state.
            My.Forms.listEmails.Dispose()
        End Sub

        Private Sub SelectAllItems(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim i As Short

            ' The Short counter limits this loop to 32,767 items.
            For i = 0 To ContactListView.Items.Count - 1
                ContactListView.Items.Item(i).Checked = True
            Next
        End Sub

        ''' <summary>
        ''' Opens the last file written, using _currentFileName: text-based file types in Notepad,
        ''' types 3 and 4 through AppState.OpenFile. Other types do nothing.
        ''' </summary>
        Private Sub ViewResultFile(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Any failure to launch or open the file is ignored, so the handler never raises an
            ' error.
            On Error Resume Next
            cmdCancel.Focus()

            Select Case FileType
                Case 1, 2, 5, 6
                    ' The path is wrapped in quotes so that a path with spaces reaches Notepad as
                    ' one argument.
                    Shell(String.Concat("notepad.exe """, _currentFileName, """"), AppWinStyle.NormalFocus)
                Case 3, 4
                    AppState.OpenFile(_currentFileName, 0)
                Case Else
                    Exit Sub
            End Select
        End Sub

        ''' <summary>
        ''' Fills cboAccount from the numbered MailAccount settings and cboMailBox from the main
        ''' form's mail folder tree. The first entry of each is selected when there is one.
        ''' </summary>
        Private Sub LoadMailAccounts()
            Dim i As Short
            Dim column As Collection
            Dim item As TreeNode

            ' Populate mail account
            With cboAccount
                .Items.Clear()
                i = 1
                ' Accounts are read as MailAccount1, MailAccount2 and so on until one has no Mail
                ' value, so a gap in the numbering ends the scan.
                Do While AppState.ReadSetting("MailAccount" & i, "Mail", "") <> ""
                    ' Accounts with any Deleted value are skipped, and only accounts whose Type is
                    ' 0 are listed. Each entry carries its account number as item data.
                    If AppState.ReadSetting("MailAccount" & i, "Deleted", "") <> "" Then
                    ElseIf AppState.ReadSetting("MailAccount" & i, "Type", 0) = 0 Then
                        .Items.Add(New Compatibility.VB6.ListBoxItem(AppState.ReadSetting("MailAccount" & i, "From", "") & " (" & LCase(AppState.ReadSetting("MailAccount" & i, "Mail", "")) & ")", CInt(i)))
                    End If
                    i = i + 1
                Loop
                If .Items.Count <> 0 Then .SelectedIndex = 0
            End With

            ' Populate imap
            With cboMailBox
                .Items.Clear()
                column = New Collection
                ' GetAllNodes gathers the tree's nodes into the collection, which is then filtered
                ' here.
                AppState.Helper.GetAllNodes(My.Forms.MainForm.tvMail.Nodes, column)
                For Each item In column
                    ' Val returns 0 for a missing or non-numeric tag, so only folders with a
                    ' positive numeric tag are offered. Nodes named "outbox" or starting with
                    ' "folder_" are left out.
                    If Val(item.Tag) > 0 And Not item.Name Like "folder_*" And item.Name <> "outbox" Then
                        .Items.Add(New Compatibility.VB6.ListBoxItem(AppState.FolderDisplayName(item.Text), item.Tag))
                    End If
                Next
                If .Items.Count <> 0 Then .SelectedIndex = 0
            End With
        End Sub

        ''' <summary>
        ''' Sets up the first wizard page when the form loads. The report tab or the current module
        ''' selects which import and export actions are listed, and when only one action results the
        ''' wizard advances at once.
        ''' </summary>
        Private Sub InitializePage(ByVal sender As Object, ByVal e As System.EventArgs)

            AppState.Helper.ResourceLoadFormStrings(Me)

            ' Edits still pending in the main form are saved first, so the database holds them
            ' before anything is read from it.
            If AppState.PendingChanges Then My.Forms.MainForm.SavePendingChanges()
            ' Entries with positive item data, which ShowSelectedStep treats as file types, are
            ' added only when this check passes.
            Dim canImport As Boolean = AppState.HasAccess(False, 4)
            StartDatePicker.CanBeEmpty = False
            EndDatePicker.CanBeEmpty = False

            If FileType = 7 Then Text = ResourceStrings.GetString(21339)

            If Operation = 8 Then Text = ResourceStrings.GetString(21340)

            ' FileType 7 and Operation 8 bypass the action list and go straight to page 6.
            If FileType <> 7 And Operation <> 8 Then

                ' Report tabs 0 to 4 map to the sources 6, 7, 9, 11 and 13. Any other tab index
                ' keeps the previous ImportSource.
                If AppState.ReportMode Then
                    Select Case My.Forms.ReportViews.TabStrip.SelectedIndex

                        Case 0 : ImportSource = 6
                        Case 1 : ImportSource = 7
                        Case 2 : ImportSource = 9
                        Case 3 : ImportSource = 11
                        Case 4 : ImportSource = 13
                    End Select
                Else
                    ImportSource = AppState.CurrentModule
                End If

                With EntryListBox

                    ' Positive item data becomes FileType and negative becomes Operation in
                    ' ShowSelectedStep. Captions with string 30145 go with positive codes and
                    ' those with 30150 with negative ones, and the negative entries appear only
                    ' outside report mode.
                    Select Case ImportSource

                        Case 9 ' Calendar
                            Text = ResourceStrings.GetString(30115)
                            If canImport Then
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21359), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 2)
                            End If
                            If Not AppState.ReportMode Then
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -2)
                            End If
                        Case 7
                            Text = ResourceStrings.GetString(30114)
                            If canImport Then
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21362), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 5)
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21363), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 6)
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21361), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 3)

                                If AppState.ReportMode Then
                                    .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21359), "", ""))
                                    Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 2)
                                End If

                            End If
                            If Not AppState.ReportMode Then
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -2)
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21362), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -5)
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21363), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -6)
                            End If
                        ' Sources 6 and below share one set of entries.
                        Case Is < 7
                            Text = ResourceStrings.GetString(30110)
                            If canImport Then
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21359), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 2)
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21360), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 1)
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21361), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 3)
                            End If
                            If Not AppState.ReportMode Then
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -2)
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21360), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -1)
                            End If
                        Case 11
                            Text = ResourceStrings.GetString(30117)
                            If canImport Then
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21364), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 4)
                            End If
                            If Not AppState.ReportMode Then
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21364), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -4)
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -2)
                            End If
                        Case 13
                            Text = ResourceStrings.GetString(10414)
                            If canImport Then
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21365), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 9)
                                .Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21366), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, 10)
                            End If
                            If Not AppState.ReportMode Then
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21365), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -9)
                                .Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21366), "", ""))
                                Compatibility.VB6.SetItemData(EntryListBox, .Items.Count - 1, -10)
                            End If
                    End Select
                    ' A nonzero count converts to True, so the first entry is selected whenever
                    ' the list has any.
                    If .Items.Count Then .SelectedIndex = 0
                End With

                cmdBack.Enabled = False
            Else
                ' Bypass path: the action panel is hidden, page 6 is shown and Next is the only
                ' way forward.
                _pageIndex = 1
                PanelAction.Visible = False
                ShowPage(6)
                If FileType = 7 Then
                    txtFolder.Text = AppState.ReadSetting("Setting", "BackupToFolder", "")
                    ' The BackupFiles setting defaults to 1, so a missing value leaves the box
                    ' checked. The box is hidden in portable mode.
                    chkFiles.CheckState = CShort(AppState.ReadSetting("Setting", "BackupFiles", 1))
                    chkFiles.Visible = Not AppState.IsPortable
                End If
                cmdBack.Visible = False
                cmdNext.Text = ResourceStrings.GetString(20000)
                cmdNext.Enabled = True
            End If

            ' A blank image one pixel wide, one pixel shorter than FieldCombo's preferred height,
            ' sets the size used by ImageList3.
            Dim bmp As New Bitmap(1, FieldCombo.PreferredHeight - 1)
            ImageList3.Images.Add(bmp)
            ImageList3.ImageSize = New Size(1, FieldCombo.PreferredHeight - 1)

            ' With exactly one action there is nothing to choose, so Next is triggered directly.
            ' With no entries or several, the user picks one.
            If EntryListBox.Items.Count <> 1 Then Return
            OnNextClick(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Turns the selected action into FileType or Operation and shows the controls that action
        ''' needs on page 0, filling field lists or date and import choices for FileType 2 or
        ''' Operation 2.
        ''' </summary>
        Private Sub ShowSelectedStep()
            Dim intMethod As Integer
            Dim blnCalendar As Boolean
            Dim arrValues() As String
            Dim strValues As String
            Dim n As Integer

            If EntryListBox.Items.Count = 0 Then Exit Sub
            With EntryListBox

                ' An item data value of 3 gives FileType 3 and Operation 0. A value of -5 gives
                ' FileType 0 and Operation 5, and 0 clears both.
                intMethod = Compatibility.VB6.GetItemData(EntryListBox, .SelectedIndex)
                If intMethod <= 0 Then
                    FileType = 0
                    Operation = -intMethod
                Else
                    FileType = intMethod
                    Operation = 0
                End If
                _pageIndex = 1

                ' Account and mailbox pickers appear only for Operations 9 and 10, which are also
                ' the only ones that load mail accounts.
                lblMailImport.Visible = Operation = 9 Or Operation = 10
                cboAccount.Visible = Operation = 9 Or Operation = 10
                cboMailBox.Visible = Operation = 9 Or Operation = 10
                chkUTF8.Visible = FileType = 1 Or FileType = 2
                If Operation = 9 Or Operation = 10 Then
                    Call LoadMailAccounts()
                End If

                ' In report mode blnCalendar stays False, so report exports always take the
                ' field-list path below.
                If Not AppState.ReportMode Then blnCalendar = ImportSource >= 7 And Not AppState.CurrentModule = 11
                chkOne.Visible = False
                ' The combine-into-one-file box is offered only for file types 1, 4 and 5.
                If (FileType = 5 Or FileType = 4) Then
                    chkOne.Text = ResourceStrings.GetString(21347)
                    chkOne.Visible = True
                End If
                If FileType = 1 Then
                    chkOne.Text = ResourceStrings.GetString(21347)
                    chkOne.Visible = True
                End If
                txtFileName.ReadOnly = False

                ' n holds the resource id of the file name caption and is read after this Select.
                Select Case FileType
                    Case Is > 0
                        Select Case FileType
                            Case 1, 4, 5, 6, 9, 10
                                n = 21322
                            Case Else
                                n = 30148
                        End Select


                        Select Case FileType
                            Case 1
                                cmdView.Visible = False
                                lblView.Visible = False
                            Case 4
                                cmdView.Visible = False
                                lblView.Visible = False
                            Case 5
                                cmdView.Visible = False
                                lblView.Visible = False
                                If Not AppState.ReportMode Then cmdNext.Text = ResourceStrings.GetString(21329) ' Export
                            Case 6
                                cmdView.Visible = False
                                lblView.Visible = False
                                cmdNext.Text = ResourceStrings.GetString(21329) ' Export
                            Case 9, 10
                                cmdView.Visible = False
                                lblView.Visible = False
                                optSelect.Checked = True
                        End Select

                        lblProgress.Text = ResourceStrings.GetString(30149)
                    Case Else
                        Select Case Operation
                            Case 4
                                n = 30152
                            Case Else
                                n = 30152
                        End Select
                        Select Case Operation
                            Case 4
                                cmdNext.Text = ResourceStrings.GetString(21329) ' Export
                            ' For these operations the file name box becomes read-only. Operation
                            ' 4 only changes the button caption.
                            Case 1, 5, 6, 9, 10
                                cmdNext.Text = ResourceStrings.GetString(21329) ' Export
                                txtFileName.ReadOnly = True
                        End Select

                        ' Operations show no progress bar and no view button.
                        pbProgressBar.Visible = False
                        lblProgress.Text = ResourceStrings.GetString(30153)
                        lblView.Visible = False
                        cmdView.Visible = False
                End Select
                lblFileName.Text = ResourceStrings.GetString(n)

                ' Add columns
                If FileType = 2 Or Operation = 2 Then
                    ContactListView.Items.Clear()
                    FieldCombo.Items.Clear()
                    If Not blnCalendar Then
                        ' Module 11 offers two fixed fields with item data 2 and 21 instead of the
                        ' contact database's field list.
                        If AppState.CurrentModule = 11 Then
                            FieldCombo.Items.Add(New Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21342), 2))
                            FieldCombo.Items.Add(New Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(33028), 21))
                        Else
                            ' Fields arrive as a single comma-separated string, and each becomes a
                            ' row of ContactListView.
                            strValues = AppState.ContactDb.GetSortedFields(False, False, False, True)
                            arrValues = Split(strValues, ",")
                            ContactListView.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                            For n = 0 To UBound(arrValues)
                                AddFieldItem(arrValues(n))
                            Next n

                            ' After the database fields, field 86 is added, and the first row is
                            ' checked by default.
                            AddFieldItem(86)
                            ContactListView.Items(0).Checked = True
                        End If
                        AppState.AutoSizeColumns(ContactListView)
                    Else
                        ' The date range is derived from the main form's selected date using
                        ' offsets 1 and -1.
                        StartDatePicker.DateValue = AppState.Helper.DateInSameMonth(My.Forms.MainForm.SelectedDate, 1)
                        EndDatePicker.DateValue = AppState.Helper.DateInSameMonth(My.Forms.MainForm.SelectedDate, -1)

                        With cboImport
                            .Items.Clear()
                            .Items.Add(ResourceStrings.FormatString(21371, ResourceStrings.GetString(30114), "", ""))
                            .Items.Add(ResourceStrings.FormatString(21371, ResourceStrings.GetString(30115), "", ""))
                            ' Source 7 preselects the first import option and any other source the
                            ' second.
                            .SelectedIndex = IIf(ImportSource = 7, 0, 1)
                            .Visible = True
                        End With
                    End If
                End If
                ' View stays disabled until something has been produced.
                cmdBack.Enabled = True
                cmdNext.Enabled = True
                cmdView.Enabled = False

                _fraPage_0.Visible = True
                PanelAction.Visible = False
            End With
        End Sub

        ''' <summary>
        ''' When the wizard closes, the main view is refreshed if an operation ran, and FileType and
        ''' Operation are reset so they do not carry into the next use.
        ''' </summary>
        Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
            If Operation <> 0 Then My.Forms.MainForm.RefreshView()
            Operation = 0
            FileType = 0
            ' Disposing lets My.Forms create a fresh instance the next time the form is opened.
            Dispose()
        End Sub
    End Class
End Namespace

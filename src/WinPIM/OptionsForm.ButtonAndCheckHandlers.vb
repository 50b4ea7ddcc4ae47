' Handles the options dialog's check-box changes and button clicks. Check boxes switch a paired
' text box between read-only and editable, or enable a related control. Buttons open file, folder,
' font and input dialogs and write the result back into the form or the registry. Mail accounts
' are read from numbered registry keys "MailAccount1", "MailAccount2" and so on. LoadAccounts
' rebuilds lvAccount from those keys and runs again after an account is added or the default
' changes. The cmdChange, cmdRestore and cmdRestoreAll handlers change the second column of
' lvField, and each first requires FormValidate(False, 0) to return True.
Imports System.Threading
Namespace WinPIM
Partial Friend Class OptionsForm
    Inherits System.Windows.Forms.Form
	Public WithEvents _Label1_14 As System.Windows.Forms.Label
	Public WithEvents fraListView As System.Windows.Forms.GroupBox
	Public WithEvents chkGridLines As System.Windows.Forms.CheckBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents chkTips As System.Windows.Forms.CheckBox
	Public WithEvents lvField As SortableListView
	Public WithEvents _lvField_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvField_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents tsTabStrip As System.Windows.Forms.TabControl
	Friend WithEvents PreviewCombo As System.Windows.Forms.ComboBox
	Friend WithEvents ProgramPanel As System.Windows.Forms.Panel
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents colorNoteBack As WinPIM16.ComboBoxColorPicker
	Public WithEvents colorNoteFore As WinPIM16.ComboBoxColorPicker
	Public WithEvents chkNoteGrid As System.Windows.Forms.CheckBox
	Public WithEvents chkHideDiary As System.Windows.Forms.CheckBox
	Friend WithEvents SendMsgLink As System.Windows.Forms.LinkLabel
	Friend WithEvents Column4Header As System.Windows.Forms.ColumnHeader
	Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
	Public WithEvents ImageList3 As System.Windows.Forms.ImageList
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents cmdPreDefine As System.Windows.Forms.Button
	Public WithEvents chkBackupMail As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Reacts only when cboCountry itself has focus, so index changes made while another control is
    ''' active, or with no active control, show nothing. Choosing the last entry shows tooltip 51.
    ''' </summary>
    Private Sub OnCountryChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCountry.SelectedIndexChanged
        If Me.ActiveControl Is Nothing Then Exit Sub
        If Me.ActiveControl.Name <> "cboCountry" Then Exit Sub
        If cboCountry.SelectedIndex = cboCountry.Items.Count - 1 Then
            Tooltip(Me, 51)
        End If
    End Sub

    ''' <summary>
    ''' CBool(CheckState) is False only for Unchecked (0), so both Checked and Indeterminate make
    ''' txtAppLead editable.
    ''' </summary>
    Private Sub OnAppReminderChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppReminder.CheckStateChanged
        txtAppLead.ReadOnly = Not CBool(chkAppReminder.CheckState)
    End Sub
    ''' <summary>
    ''' The CheckState value converts to Boolean, so any state other than Unchecked, Indeterminate
    ''' included, enables cmdFolder.
    ''' </summary>
    Private Sub OnBackUpChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackUp.CheckStateChanged
        cmdFolder.Enabled = chkBackUp.CheckState
    End Sub
    ''' <summary>
    ''' Only Unchecked makes txtInternal read-only; Indeterminate leaves it editable, the same as
    ''' Checked.
    ''' </summary>
    Private Sub OnCheckMailChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckMail.CheckStateChanged
        txtInternal.ReadOnly = chkCheckMail.CheckState = System.Windows.Forms.CheckState.Unchecked

    End Sub
    ''' <summary>
    ''' As with chkBackUp, any non-Unchecked state enables chkDefaultUser.
    ''' </summary>
    Private Sub OnDefaultMailChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefaultMail.CheckStateChanged
        chkDefaultUser.Enabled = chkDefaultMail.CheckState
    End Sub
    Private Sub OnReadChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRead.CheckStateChanged
        txtRead.ReadOnly = chkRead.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Sub
    Private Sub OnTaskReminderChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTaskReminder.CheckStateChanged
        txtTaskLead.ReadOnly = Not CBool(chkTaskReminder.CheckState)
    End Sub
    Private Sub OnCloseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Renamed.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Prompts with the focused field's current second-column text as the default. On confirmation
    ''' it writes txt into column 1, inserting that subitem when the item has only its main text.
    ''' </summary>
    Private Sub OnEditFieldClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
        Dim txt As String
        If FormValidate(False, 0) = False Then Exit Sub
        With lvField.FocusedItem
            If AppState.MhtBuilder.InputBoxEx(ResourceStrings.GetString(21653), txt, "", .SubItems.Item(1).Text) = True Then
                If lvField.FocusedItem.SubItems.Count <= 1 Then
                    lvField.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, txt))
                Else
                    lvField.FocusedItem.SubItems.Item(1).Text = txt
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Clears "Default" on every listed account's registry key, then sets 1 on the focused one, so
    ''' exactly one listed account is marked. For example, with tags "1" and "3" and "3" focused,
    ''' MailAccount1 gets "" and MailAccount3 gets 1. The reload refreshes the default suffix on
    ''' each item.
    ''' </summary>
    Private Sub OnSetDefaultAccountClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
        Dim i As Short
        If lvAccount.Items.Count() > 0 And lvAccount.FocusedItem Is Nothing = False Then
            For i = 0 To lvAccount.Items.Count() - 1
                SetRegistry("MailAccount" & lvAccount.Items.Item((i)).Tag, "Default", "")
            Next
            SetRegistry("MailAccount" & lvAccount.FocusedItem.Tag, "Default", 1)
            LoadAccounts()
        End If
    End Sub
    Private Sub OnHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFax.Click
        Tooltip(Me, 1010)
    End Sub
    ''' <summary>
    ''' cmdFile is a control array. GetIndex finds which button was clicked, and the chosen path
    ''' goes to the cboFile entry with the same index. FileName is cleared so no earlier choice is
    ''' preselected.
    ''' </summary>
    Private Sub OnBrowseFileClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFile.Click
        Dim Index As Short = cmdFile.GetIndex(eventSender)
        FileOpenDialog.Filter = ResourceStrings.GetString(21657)
        FileOpenDialog.FileName = ""
        If FileOpenDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then cboFile.Item(Index).Text = FileOpenDialog.FileName
    End Sub
    ''' <summary>
    ''' A choice equal to the built-in folder EXEPath &amp; "backup" is stored as an empty value, so
    ''' the registry holds only folders that differ from the default. Choosing the folder already
    ''' stored writes nothing. LoadBackupFolder runs even after Cancel.
    ''' </summary>
    Private Sub OnBrowseBackupClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFolder.Click
        Dim p As String
        Dim sf As String
        sf = GetRegistry("Setting", "BackupFolder", EXEPath & "backup")
        FolderDialog.SelectedPath = sf
        If FolderDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            p = FolderDialog.SelectedPath
            If p <> sf Then
                If p <> EXEPath & "backup" Then
                    SetRegistry("Setting", "BackupFolder", p)
                Else
                    SetRegistry("Setting", "BackupFolder", "")
                End If
            End If
        End If
        LoadBackupFolder()
    End Sub
    Private Sub OnChooseFontClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFont.Click
        ' The index pairs this button with the txtFontName and txtFontSize entries at the same
        ' position.
        Dim Index As Short = cmdFont.GetIndex(eventSender)
        ' An empty or non-numeric size text (Val gives 0) keeps the picker's own size.
        FontPicker.Font = New System.Drawing.Font(txtFontName.Item(Index).Text, CSng(IIf(Val(txtFontSize.Item(Index).Text) > 0, Val(txtFontSize.Item(Index).Text), FontPicker.Font.Size)))
        ' Only name and size are copied back, so effect options are hidden.
        FontPicker.ShowEffects = False
        If FontPicker.ShowDialog() Then
            txtFontName.Item(Index).Text = FontPicker.Font.Name
            ' The size is stored as AppState.Int of SizeInPoints, not as the raw Single.
            txtFontSize.Item(Index).Text = CStr(AppState.Int(FontPicker.Font.SizeInPoints))
        End If
    End Sub
    ''' <summary>
    ''' Calls the account editor with 0, then reloads the list so any account it saved appears.
    ''' </summary>
    Private Sub OnAddAccountClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        AppState.AccountEditor.MailAccount(0)
        LoadAccounts()
    End Sub
    ''' <summary>
    ''' Scans MailAccount1 upward and stops at the first index whose "Mail" value is empty. Accounts
    ''' marked "Deleted" are skipped without ending the scan. For example, with 1, 2 (deleted) and 3
    ''' present and 4 empty, the list shows 1 and 3. Each item's Tag keeps its index string for the
    ''' other handlers.
    ''' </summary>
    Private Sub LoadAccounts()
        Dim i As Short
        Dim nItem As System.Windows.Forms.ListViewItem
        lvAccount.Items.Clear()
        Do
            ' i starts at 0, so the first key read is MailAccount1.
            i = i + 1
            If GetRegistry("MailAccount" & CStr(i), "Mail", "") = "" Then Exit Do
            If GetRegistry("MailAccount" & CStr(i), "Deleted", "") <> "" Then Continue Do
            nItem = lvAccount.Items.Add(GetRegistry("MailAccount" & CStr(i), "From", ""))
            If GetRegistry("MailAccount" & CStr(i), "Default", "") <> "" Then
                nItem.Text &= " " & ResourceStrings.GetString(30201)
            End If
            If nItem.SubItems.Count <= 1 Then
                nItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, GetRegistry("MailAccount" & CStr(i), "Mail", "")))
            Else
                nItem.SubItems.Item(1).Text = GetRegistry("MailAccount" & CStr(i), "Mail", "")
            End If
            nItem.Tag = CStr(i)
            ' Each load calls MainForm.PasswordInput(i, "") for every listed account whose Type is
            ' 1.
            If Val(GetRegistry("MailAccount" & CStr(i), "Type", "")) = 1 Then
                My.Forms.MainForm.PasswordInput(i, "")
            End If
        Loop
        ' Column 1 holds the mail address and is auto-sized to its content after sorting.
        SortListView(lvAccount)
        lvAccount.Columns(1).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub
    ''' <summary>
    ''' If nothing is focused, the first item is focused so the With block has an item. After
    ''' editing, only that item's text, default suffix and address are re-read, not the whole list.
    ''' </summary>
    Private Sub OnEditAccountClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        If lvAccount.Items.Count = 0 Then Exit Sub
        If lvAccount.FocusedItem Is Nothing Then
            lvAccount.Items.Item(0).Focused = True
        End If
        With lvAccount.FocusedItem
            AppState.AccountEditor.MailAccount(.Tag)
            .Text = GetRegistry("MailAccount" & .Tag, "From", "")
            If GetRegistry("MailAccount" & .Tag, "Default", "") <> "" Then
                .Text &= " " & ResourceStrings.GetString(30201)
            End If
            If lvAccount.FocusedItem.SubItems.Count <= 1 Then
                lvAccount.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, GetRegistry("MailAccount" & .Tag, "Mail", "")))
            Else
                lvAccount.FocusedItem.SubItems.Item(1).Text = GetRegistry("MailAccount" & .Tag, "Mail", "")
            End If
        End With
    End Sub
    ''' <summary>
    ''' After confirmation, resets the focused field's column 1 to the item's own Text. The prompt
    ''' string is built from the current column-1 text and the item text.
    ''' </summary>
    Private Sub OnResetFieldClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestore.Click
        If FormValidate(False, 0) = False Then Exit Sub
        With lvField.FocusedItem
            If MsgBox(ResourceStrings.GetString(21654, .SubItems.Item(1).Text, .Text, ""), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If lvField.FocusedItem.SubItems.Count > 1 Then
                    lvField.FocusedItem.SubItems.Item(1).Text = .Text
                Else
                    lvField.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, .Text))
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' After one confirmation for all items, sets each item's column 1 to its own Text, inserting
    ''' the subitem where missing. ii and lvField.Items.Item(i) refer to the same item.
    ''' </summary>
    Private Sub OnCopyFieldsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestoreAll.Click
        Dim i As Short
        Dim ii As System.Windows.Forms.ListViewItem
        If FormValidate(False, 0) = False Then Exit Sub
        If MsgBox(ResourceStrings.GetString(21655), MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        For i = 0 To lvField.Items.Count - 1
            ii = lvField.Items.Item(i)
            If lvField.Items.Item(i).SubItems.Count <= 1 Then
                lvField.Items.Item(i).SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ii.Text))
            Else
                lvField.Items.Item(i).SubItems.Item(1).Text = ii.Text
            End If
        Next i
    End Sub
    Private Sub OnOpenSoundSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSound.Click
        ' Opens the Windows sound control panel applet (mmsys.cpl) through rundll32, minimized
        ' with focus.
        Shell("rundll32.exe shell32.dll,Control_RunDLL mmsys.cpl,,1", AppWinStyle.MinimizedFocus)
    End Sub
    ''' <summary>
    ''' KeyData carries the modifier flags above the key code. Integer division by &amp;H10000 maps
    ''' Shift, Control and Alt to 1, 2 and 4. For example, Ctrl+S (&amp;H20053) gives Shift = 2 and
    ''' KeyCode = &amp;H53.
    ''' </summary>
    Private Sub OnKeyShortcut(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
    End Sub
End Class
End Namespace

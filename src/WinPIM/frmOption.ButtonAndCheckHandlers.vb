' Handles the option dialog's buttons and check boxes. Check boxes switch related text boxes
' between editable and read-only, or enable related buttons. The account buttons list, add, edit,
' mark deleted and set default mail accounts kept in numbered "MailAccount" sections. The field
' buttons edit or reset the second column of lvField. Helpers fill the backup folder box, hour
' lists and the colors and icons of tvType and tvTask nodes. Values are read with
' Class5.smethod_86 (section, key, default) and written with Class5.smethod_87; AccountShow
' rebuilds the account list after a change.
Option Strict Off
Option Explicit On

Namespace WinPIM
Partial Friend Class frmOption
	Inherits System.Windows.Forms.Form

	Public toolTip_0 As System.Windows.Forms.ToolTip
	Public WithEvents ImageList3 As System.Windows.Forms.ImageList
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents cmdPreDefine As System.Windows.Forms.Button
	Public WithEvents chkBackupMail As System.Windows.Forms.CheckBox
	Friend WithEvents FontDialog_0 As System.Windows.Forms.FontDialog
	Friend WithEvents OpenFileDialog_0 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents FolderBrowserDialog_0 As System.Windows.Forms.FolderBrowserDialog
	Public WithEvents txtBackup As System.Windows.Forms.TextBox
	Public WithEvents cmdFolder As System.Windows.Forms.Button
	Public WithEvents chkBackUp As System.Windows.Forms.CheckBox
	Public WithEvents chkDefaultUser As System.Windows.Forms.CheckBox
	Public WithEvents chkDefaultMail As System.Windows.Forms.CheckBox
	Public WithEvents chkTaskReminder As System.Windows.Forms.CheckBox
	Public WithEvents chkAppReminder As System.Windows.Forms.CheckBox
	Public WithEvents txtAppLead As System.Windows.Forms.TextBox
	Public WithEvents txtTaskLead As System.Windows.Forms.TextBox
	Public WithEvents txtRead As System.Windows.Forms.TextBox
	Public WithEvents txtInternal As System.Windows.Forms.TextBox
	Public WithEvents chkRead As System.Windows.Forms.CheckBox
	Public WithEvents chkCheckMail As System.Windows.Forms.CheckBox
	''' <summary>
	''' Each row's Tag holds its account number as a string, which the delete, default and open
	''' handlers append to "MailAccount" to address that account's values.
	''' </summary>
	Public WithEvents lvAccount As SortableListView
	Public WithEvents cmdOpen As System.Windows.Forms.Button

	''' <summary>
	''' Acts only while the combo itself is the active control, so selection changes made while
	''' another control has focus are ignored; picking the last entry calls Class5.smethod_15 with
	''' 51.
	''' </summary>
	Private Sub cboCountry_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCountry.SelectedIndexChanged
		If Not Me.ActiveControl Is Nothing Then
			If Me.ActiveControl.Name = "cboCountry" Then
				If cboCountry.SelectedIndex = cboCountry.Items.Count - 1 Then Class5.smethod_15(Me, 51)
			End If
		End If
	End Sub

	Private Sub chkAppReminder_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAppReminder.CheckStateChanged
		' CBool of CheckState makes Unchecked (0) read-only, and Checked or Indeterminate
		' editable.
		txtAppLead.ReadOnly = Not CBool(chkAppReminder.CheckState)
	End Sub

	Private Sub chkBackUp_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBackUp.CheckStateChanged
		' With Option Strict Off the CheckState converts to Boolean: Unchecked disables the
		' button, any other state enables it.
		cmdFolder.Enabled = chkBackUp.CheckState
	End Sub


	Private Sub chkCheckMail_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCheckMail.CheckStateChanged
		' Same effect as the CBool form used for the reminders: only Unchecked makes the box
		' read-only.
		txtInternal.ReadOnly = chkCheckMail.CheckState = System.Windows.Forms.CheckState.Unchecked
	End Sub

	Private Sub chkDefaultMail_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDefaultMail.CheckStateChanged
		chkDefaultUser.Enabled = chkDefaultMail.CheckState
	End Sub

	Private Sub chkRead_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRead.CheckStateChanged
		txtRead.ReadOnly = chkRead.CheckState = System.Windows.Forms.CheckState.Unchecked
	End Sub

	Private Sub chkTaskReminder_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTaskReminder.CheckStateChanged
		txtTaskLead.ReadOnly = Not CBool(chkTaskReminder.CheckState)
	End Sub

	Private Sub Close_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Close_Renamed.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Runs only when Class5.smethod_56(False, 0) returns True; the prompt starts from the focused
	''' row's column-1 text.
	''' </summary>
	Private Sub cmdChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChange.Click
		Dim sReply As String
		If Class5.smethod_56(False, 0) = False Then Exit Sub
		With lvField.FocusedItem
			If Class5.common_0.InputBoxEx(ResourceStrings.GetString(21653), sReply, "", .SubItems(1).Text) Then
				' Rows built without a second column get one inserted instead of having it
				' overwritten.
				If lvField.FocusedItem.SubItems.Count <= 1 Then
					lvField.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, sReply))
				Else
					lvField.FocusedItem.SubItems(1).Text = sReply
				End If
			End If
		End With
	End Sub

	Private Sub cmdDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDefault.Click
		Dim i As Short
		' First clears "Default" on every listed account so that only the focused one keeps the
		' mark, then redraws the list so the default marker moves.
		If lvAccount.Items.Count > 0 And Not lvAccount.FocusedItem Is Nothing Then
			For i = 0 To lvAccount.Items.Count - 1
				Class5.smethod_87("MailAccount" & lvAccount.Items(i).Tag, "Default", "")
			Next 
			Class5.smethod_87("MailAccount" & lvAccount.FocusedItem.Tag, "Default", 1)
			AccountShow()
		End If
	End Sub

	Private Sub cmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDel.Click
		If lvAccount.FocusedItem Is Nothing Then Exit Sub
		' The confirmation shows the sender name and address, for example "Me (me@host)", and
		' Cancel is the preselected button.
		If MsgBox(ResourceStrings.FormatString(21120, lvAccount.FocusedItem.Text & " (" & lvAccount.FocusedItem.SubItems(1).Text & ")", "", ""), (MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2)) <> MsgBoxResult.Ok Then Exit Sub
		If lvAccount.Items.Count = 0 Then Exit Sub
		' From here a failing step is skipped and the remaining steps still run.
		On Error Resume Next
		FrmMain.tvMail.Nodes.RemoveByKey("folder_" & lvAccount.FocusedItem.Tag)
		Class5.smethod_87("MailAccount" & lvAccount.FocusedItem.Tag, "ShowFolders", "")
		' The section is flagged as deleted rather than erased, so its "Mail" value stays and
		' AccountShow keeps counting on to the accounts with higher numbers.
		Class5.smethod_87("MailAccount" & lvAccount.FocusedItem.Tag, "Deleted", "1")
		Class5.smethod_87("MailAccount" & lvAccount.FocusedItem.Tag, "PWD", "")
		lvAccount.Items.RemoveAt(lvAccount.FocusedItem.Index)
	End Sub

	Private Sub cmdFax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFax.Click
		Class5.smethod_15(Me, 1010)
	End Sub

	Private Sub cmdFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFile.Click
		' cmdFile, cboFile, cmdFont, txtFontName and txtFontSize are control arrays; the clicked
		' button's index selects the matching box.
		Dim Index As Short = cmdFile.GetIndex(sender)
		OpenFileDialog_0.Filter = ResourceStrings.GetString(21657)
		' Clearing the name keeps an earlier choice from reappearing in the dialog.
		OpenFileDialog_0.FileName = ""
		If OpenFileDialog_0.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			cboFile(Index).Text = OpenFileDialog_0.FileName
		End If
	End Sub

	Private Sub cmdFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFolder.Click
		Dim strTemp As String
		Dim strPath As String
		' The default folder is DataFolder & "backup" when no value is stored.
		strPath = Class5.smethod_86("Setting", "BackupFolder", Class5.DataFolder & "backup")
		FolderBrowserDialog_0.SelectedPath = strPath
		If FolderBrowserDialog_0.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			strTemp = FolderBrowserDialog_0.SelectedPath
			If strTemp <> strPath Then
				' Picking the default folder stores an empty value, so the default keeps applying;
				' for example, choosing DataFolder & "backup" after a custom path clears the
				' setting.
				If strTemp <> Class5.DataFolder & "backup" Then
					Class5.smethod_87("Setting", "BackupFolder", strTemp)
				Else
					Class5.smethod_87("Setting", "BackupFolder", "")
				End If
			End If
		End If
		' Runs even when the dialog is cancelled, redrawing the box from the stored value.
		showBackup()
	End Sub

	Private Sub cmdFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFont.Click
		Dim Index As Short = cmdFont.GetIndex(sender)
		' Val gives 0 for an empty or non-numeric size text; the dialog then keeps its own size.
		FontDialog_0.Font = New System.Drawing.Font(txtFontName(Index).Text, CSng(IIf(Val(txtFontSize(Index).Text) > 0, Val(txtFontSize(Index).Text), FontDialog_0.Font.Size)))
		FontDialog_0.ShowEffects = False
		If FontDialog_0.ShowDialog() <> System.Windows.Forms.DialogResult.None Then
			txtFontName(Index).Text = FontDialog_0.Font.Name
			' Int truncates the point size, so 10.5 is shown as "10".
			txtFontSize(Index).Text = CStr(Int(FontDialog_0.Font.SizeInPoints))
		End If
	End Sub

	Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNew.Click
		' Account 0 is passed to Class5.dbmail_0.MailAccount for a new account, and the list is
		' then rebuilt to show it.
		Class5.dbmail_0.MailAccount(0)
		AccountShow()
	End Sub

	''' <summary>
	''' Scans the accounts numbered 1, 2, 3 and so on and stops at the first one with an empty
	''' "Mail" value. Accounts flagged "Deleted" are skipped without ending the scan.
	''' </summary>
	Private Sub AccountShow()
		Dim i As Short
		Dim litem As System.Windows.Forms.ListViewItem
		lvAccount.Items.Clear()
		Do
			i = i + 1
			If Class5.smethod_86("MailAccount" & i, "Mail", "") = "" Then Exit Do
			If Class5.smethod_86("MailAccount" & i, "Deleted", "") = "" Then
				litem = lvAccount.Items.Add(Class5.smethod_86("MailAccount" & i, "From", ""))
				' The default account gets the resource text 30201 appended to its sender name.
				If Class5.smethod_86("MailAccount" & i, "Default", "") <> "" Then litem.Text = litem.Text & " " & ResourceStrings.GetString(30201)
				If litem.SubItems.Count <= 1 Then
					litem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Class5.smethod_86("MailAccount" & i, "Mail", "")))
				Else
					litem.SubItems(1).Text = Class5.smethod_86("MailAccount" & i, "Mail", "")
				End If
				litem.Tag = CStr(i)
				' Accounts whose "Type" value is 1 are also passed to FrmMain.ShowaMail.
				If Val(Class5.smethod_86("MailAccount" & i, "Type", "")) = 1 Then Call FrmMain.ShowaMail(i, "")
			End If
		Loop 
		Class5.FitColumns(lvAccount)
		' After the shared column fit, the address column is widened to its longest entry.
		lvAccount.Columns(1).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
	End Sub

	Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
		If lvAccount.Items.Count = 0 Then Exit Sub
		' With no focused row, the first row is used.
		If lvAccount.FocusedItem Is Nothing Then lvAccount.Items(0).Focused = True
		With lvAccount.FocusedItem
			Class5.dbmail_0.MailAccount(CShort(.Tag))
			' Only the edited row is refreshed, with its name, default marker and address reread
			' from its section.
			.Text = Class5.smethod_86("MailAccount" & .Tag, "From", "")
			If Class5.smethod_86("MailAccount" & .Tag, "Default", "") <> "" Then .Text = .Text & " " & ResourceStrings.GetString(30201)
			If lvAccount.FocusedItem.SubItems.Count <= 1 Then
				lvAccount.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Class5.smethod_86("MailAccount" & .Tag, "Mail", "")))
			Else
				lvAccount.FocusedItem.SubItems(1).Text = Class5.smethod_86("MailAccount" & .Tag, "Mail", "")
			End If
		End With
	End Sub

	Private Sub cmdRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRestore.Click
		If Class5.smethod_56(False, 0) = False Then Exit Sub
		With lvField.FocusedItem
			' Resetting copies the row's own text from column 0 into column 1 after a Yes answer.
			If MsgBox(ResourceStrings.FormatString(21654, .SubItems(1).Text, .Text, ""), MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
			If lvField.FocusedItem.SubItems.Count > 1 Then
				lvField.FocusedItem.SubItems(1).Text = .Text
			Else
				lvField.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, .Text))
			End If
		End With
	End Sub

	Private Sub cmdRestoreAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRestoreAll.Click
		Dim litem As System.Windows.Forms.ListViewItem
		Dim i As Short
		If Class5.smethod_56(False, 0) = False Then Exit Sub
		If MsgBox(ResourceStrings.GetString(21655), MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
		' Every row gets column 1 reset to its column-0 text, with the column inserted where it is
		' missing.
		For i = 0 To lvField.Items.Count - 1
			litem = lvField.Items.Item(i)
			If lvField.Items.Item(i).SubItems.Count <= 1 Then
				lvField.Items.Item(i).SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, litem.Text))
			Else
				lvField.Items.Item(i).SubItems(1).Text = litem.Text
			End If
		Next 
	End Sub

	Private Sub cmdSound_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSound.Click
		' Opens the Windows Sound control panel through rundll32 without waiting for it to close.
		Shell("rundll32.exe shell32.dll,Control_RunDLL mmsys.cpl,,1", AppWinStyle.MinimizedFocus, False)
	End Sub

	Private Sub frmOption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
	End Sub

	''' <summary>
	''' Starts from Date's default value, midnight, and adds one hour per pass to list 24 short
	''' times. The entry whose hour equals nHour is selected; for example, 9 selects index 9, and a
	''' value outside 0 to 23 selects nothing.
	''' </summary>
	Private Sub FillHours(ByVal cboHours As System.Windows.Forms.ComboBox, ByVal nHour As Integer)
		Dim i As Integer
		Dim d As Date
		With cboHours
			For i = 0 To 23
				.Items.Add(d.ToShortTimeString)
				If DateAndTime.Hour(d) = nHour Then
					.SelectedIndex = cboHours.Items.Count - 1
				End If
				d = DateAdd(DateInterval.Hour, 1, d)
			Next 
		End With
	End Sub

	Private Sub showBackup()
		Dim strBackup As String
		strBackup = Class5.smethod_86("Setting", "BackupFolder", Class5.DataFolder & "backup")
		If strBackup = Class5.DataFolder & "backup" Then
			' The default folder is shown in short form without a tooltip, while a custom folder
			' shows its full path in both.
			txtBackup.Text = "\backup"
		Else
			txtBackup.Text = strBackup
			toolTip_0.SetToolTip(txtBackup, strBackup)
		End If
	End Sub

	''' <summary>
	''' Nodes not named "T_…" take stored colors with fixed defaults and no icon. "T_n" nodes take n
	''' from the name (Mid from character 3, so "T_2" gives 2) and default their back color to the
	''' appointment color for n.
	''' </summary>
	Private Sub ShowTypeColors()
		Dim nodeX As System.Windows.Forms.TreeNode
		For	Each nodeX In tvType.Nodes
			If Not nodeX.Name Like "T_*" Then
				nodeX.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Class5.smethod_86("Calendar", nodeX.Name, 14540253)))
				nodeX.ForeColor = System.Drawing.ColorTranslator.FromOle(CInt(Class5.smethod_86("Calendar", "F" & nodeX.Name, -2147483630)))
				nodeX.ImageKey = ("EMPTY")
				nodeX.SelectedImageKey = ("EMPTY")
			Else
				Dim ICount As Integer
				ICount = CInt(Val(Mid(nodeX.Name, 3)))
				'show Type
				nodeX.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Class5.smethod_86("Calendar", nodeX.Name, System.Drawing.ColorTranslator.ToOle(Class5.dbappointment_0.GetColorHSL((ICount), False)))))
				nodeX.ForeColor = System.Drawing.ColorTranslator.FromOle(CInt(Class5.smethod_86("Calendar", "F" & nodeX.Name, -2147483630)))

				Dim iStyle As Short
				' The default icon style is n for n of 1 or 2 and 0 otherwise; a stored "I" value
				' overrides it. A nonzero result shows "Style" & n, so an unset "T_2" shows
				' "Style2" and an unset "T_5" shows "EMPTY".
				If ICount > 0 And ICount < 3 Then iStyle = ICount Else iStyle = 0
				ICount = CInt(Val(Class5.smethod_86("Calendar", "I" & nodeX.Name, CStr(iStyle))))
				If ICount Then
					nodeX.ImageKey = ("Style" & ICount)
					nodeX.SelectedImageKey = ("Style" & ICount)
				Else
					nodeX.ImageKey = ("EMPTY")
					nodeX.SelectedImageKey = ("EMPTY")
				End If
			End If
		Next nodeX
	End Sub

	Private Sub ShowTaskColors()
		Dim nodeX As System.Windows.Forms.TreeNode
		For	Each nodeX In tvTask.Nodes
			If Not nodeX.Name Like "T_*" Then
				nodeX.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(Class5.smethod_86("Task", nodeX.Name, 14540253)))
				nodeX.ForeColor = System.Drawing.ColorTranslator.FromOle(CInt(Class5.smethod_86("Task", "F" & nodeX.Name, -2147483630)))
			Else
				'show Type
				Dim ICount As Integer
				ICount = CInt(Val(Mid(nodeX.Name, 3)))
				' For "T_n" nodes both colors come from Class5.taskModule, using n and
				' Class5.string_29, not from stored values.
				nodeX.BackColor = Class5.taskModule.GetSubItemColor((ICount), 0, 1, Class5.string_29)
				nodeX.ForeColor = Class5.taskModule.GetItemColor((ICount), 0, 1, Class5.string_29)
			End If
		Next nodeX
	End Sub

	''' <summary>
	''' Strips every square bracket, so "[a]b" becomes "ab".
	''' </summary>
	Private Function SBC(ByVal myText As String) As String
		myText = Replace(myText, "[", "")
		myText = Replace(myText, "]", "")
		SBC = myText
	End Function

	Private Sub lvAccount_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAccount.DoubleClick
		' Double-clicking a row does the same as the matching button, passing that button as
		' sender.
		cmdOpen_Click(cmdOpen, New System.EventArgs())
	End Sub
	Private Sub lvField_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvField.DoubleClick
		cmdChange_Click(cmdChange, New System.EventArgs())
	End Sub

End Class
End Namespace

' Runs the opening steps of the import/export wizard and writes contacts as vCards. On load, the
' form works out a view code in int_0, taken from the current view or from the finder's tab. It
' fills lstAction with actions whose item data is a positive or a negative code.
' View_ImportExportActionSel splits the chosen code into short_2 (positive) or short_1 (negated),
' and most other handlers here branch on those two values. string_0 holds the path from
' txtFileName, which the export and cmdView later read. Field mappings can be saved to and
' reloaded from a tab-separated text file.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form
	' The export file path (a form field, not Class5.string_0).
	Private string_0 As String

	''' <summary>
	''' Exports the selected contacts as vCards. It runs one query for them all, then hands each
	''' record to dbcontact_0.ExportvCard. With chkOne checked, every card goes into the single file
	''' named in txtFileName, written once after the loop. Unchecked, each record gets a fresh
	''' builder and its own file right away. That file's path comes from smethod_92 applied to
	''' txtFileName.Text and the record's first field (via smethod_74) plus ".vcf".
	''' </summary>
	Private Sub Export_vCard_Multiple()
		Dim SB As StringBuilder
		Dim strValue As String
		Dim record() As String
		Dim IDs As Object
		Dim lv As System.Windows.Forms.ListView

		Dim X As Integer
		Dim i As Integer

		If Class5.ReportMode Then
			lv = frmFinder.lvReport
		Else
			lv = frmMain.lvListView
		End If

		' Orgstr's result is treated as a comma-separated list of row ids; an empty result means
		' there is nothing to export.
		strValue = Orgstr()
		If strValue = "" Then Exit Sub
		' FullName comes first because record(0) names the per-contact files, and each record
		' array reaches ExportvCard in this column order.
		Dim FieldStr As String = "FullName,Gender,Birthday,NickName,CompanyName,Department,JobTitle,BusinessTelephoneNumber," & _
			"BusinessTelephone2Number,HomeTelephoneNumber,HomeTelephone2Number,MobileTelephoneNumber,MobileTelephone2Number,PagerNumber,BusinessFaxNumber,HomeFaxNumber," & _
			"OfficeLocation,BusinessAddress,BusinessAddressPostalCode,DefaultAddress,BusinessAddressCity,BusinessAddressState, BusinessAddressCountry," & _
			"HomeAddress,HomeAddressPostalCode,HomeAddressCity,HomeAddressState,HomeAddressCountry," & _
			"OtherAddress,OtherAddressPostalCode,OtherAddressCity,OtherAddressState,OtherAddressCountry," & _
			"WebPage,BusinessHomePage,ICQ,EmailAddress,Email2Address,Spouse,Messenger,Categories,QQ,Note,UID"
		' Appends CustomField1 through CustomField20 to the column list.
		For X = 1 To 20
			FieldStr = FieldStr & ",CustomField" & X
		Next
		' Doubling quotes and then turning each comma into ',' makes every id a quoted SQL
		' literal, so 3,7 becomes '3','7' inside the in (...) list.
		strValue = Replace(strValue, "'", "''")
		strValue = Replace(strValue, ",", "','")
		' The query result separates records with Chr(0) and fields with Chr(1).
		IDs = Split(dbcontact_0.Query("select " & FieldStr & " from main where rowid in ('" & strValue & "')"), Chr(0))
		pbProgressBar.Maximum = UBound(IDs) + 1

		For i = 0 To UBound(IDs)
			' i / 10 equals i \ 10 only when i is a multiple of 10, so the bar moves at i = 0, 10,
			' 20 to values 1, 2, 3.
			If i / 10 = i \ 10 Then pbProgressBar.Value = i \ 10 + 1
			record = Split(IDs(i), Chr(1))
			If chkOne.CheckState = CheckState.Checked Then
				' In single-file mode, the path is read only until the shared builder exists.
				If SB Is Nothing Then string_0 = txtFileName.Text
			Else
				string_0 = smethod_92(txtFileName.Text, smethod_74(record(0), " ") & ".vcf")

			End If
			' Records whose path fails smethod_103 are skipped and produce no output.
			If smethod_103(string_0) Then
				' And binds tighter than Or: a builder is made either in single-file mode when
				' none exists yet, or for every record in per-file mode.
				If chkOne.CheckState = CheckState.Checked And SB Is Nothing Or chkOne.CheckState = CheckState.Unchecked Then
					SB = New StringBuilder
				End If
				dbcontact_0.ExportvCard(record, SB, chkUTF8.CheckState)

				If chkOne.CheckState = CheckState.Unchecked Then File.WriteAllText(string_0, SB.ToString)

			End If
		Next
		pbProgressBar.Value = pbProgressBar.Maximum
		' If no record passed smethod_103, the builder stays Nothing and no single file is
		' written.
		If chkOne.CheckState = CheckState.Checked AndAlso SB IsNot Nothing Then File.WriteAllText(string_0, SB.ToString)
	End Sub

	''' <summary>
	''' Loads a field mapping in which each line reads "source&lt;TAB&gt;target". The first
	''' lsSourceField item whose text equals the source is matched with the first cboYS entry whose
	''' text equals the target. That item is checked, its Tag gets the cboYS index, and its second
	''' column shows the target. Lines without a tab, or with unmatched names, change nothing.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim openDialog As New OpenFileDialog
		openDialog.ShowDialog()
		Dim FileName As String = openDialog.FileName
		' A cancelled dialog leaves FileName empty.
		If FileName = "" Then Exit Sub
		Dim fn1 As Short
		Dim fn As Short = CInt(FreeFile())
		FileOpen(fn, FileName, OpenMode.Input)
		While (Not (EOF(fn)))
			Dim buffer As String = LineInput(fn)
			' InStr gives 0 when there is no tab, and any nonzero position counts as True.
			fn1 = InStr(1, buffer, vbTab)
			If fn1 Then
				' For example, "Name<TAB>FullName" splits into "Name" and "FullName".
				Dim s1 As String = Strings.Left(buffer, fn1 - 1)
				Dim s2 As String = Mid(buffer, fn1 + 1)
				For i As Short = 0 To lsSourceField.Items.Count - 1
					If lsSourceField.Items(i).Text = s1 Then
						For i1 As Short = 0 To cboYS.Items.Count - 1
							If GetItemString(cboYS, i1) = s2 Then
								lsSourceField.Items(i).Checked = True
								lsSourceField.Items(i).Tag = i1
								lsSourceField.Items(i).SubItems(1).Text = s2
								Exit For
							End If
						Next
						Exit For
					End If
				Next
			End If
		End While
		FileClose(fn)
		' Raised by hand so that controls depending on the list refresh after the load.
		lsSourceField_SelectedIndexChanged(lsSourceField, New System.EventArgs())
	End Sub

	''' <summary>
	''' Writes the format that cmdOpen_Click reads: one line per checked source field, holding its
	''' text, a tab, and the cboYS text at the index stored in its Tag. An existing file is first
	''' passed to smethod_126.
	''' </summary>
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		Dim saveDialog As New SaveFileDialog
		saveDialog.ShowDialog()
		Dim FileName As String = saveDialog.FileName
		If FileName = "" Then Exit Sub
		If Dir(FileName) <> "" Then smethod_126(FileName)
		Dim fn As Short = CInt(FreeFile())
		FileOpen(fn, FileName, OpenMode.Output)
		Dim i As Short
		For i = 0 To lsSourceField.Items.Count - 1
			If lsSourceField.Items(i).Checked Then
				PrintLine(fn, lsSourceField.Items(i).Text & Chr(9) & GetItemString(cboYS, lsSourceField.Items(i).Tag))
			End If
		Next
		FileClose(fn)
	End Sub

	Private Sub cmdSelAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelAll.Click
		Dim i As Short
		For i = 0 To lsField.Items.Count - 1
			lsField.Items(i).Checked = True
		Next
	End Sub

	''' <summary>
	''' Opens the last output at string_0, chosen by short_2: code 3 goes through smethod_17, code 4
	''' does nothing, and codes 1, 2, 5 and 6 open in Notepad. On Error Resume Next makes any
	''' failure pass silently.
	''' </summary>
	Private Sub cmdView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdView.Click
		On Error Resume Next
		cmdCancel.Focus()
		Select Case short_2
			Case 3
				smethod_17(string_0, 0)
			Case 4
				Return
			Case 1, 2, 5, 6
				' The path is wrapped in quotes so paths with spaces reach Notepad whole.
				Shell("notepad.exe """ & string_0 & """", AppWinStyle.NormalFocus)
		End Select
	End Sub

	''' <summary>
	''' Fills cboAccount from settings sections MailAccount1, MailAccount2 and so on. It skips
	''' accounts that have a Deleted value or a Type other than 0. Each entry shows "From (mail)"
	''' and carries the account number as item data. It then fills cboMailBox from the nodes of
	''' frmMain.tvMail, carrying each node's Tag as item data.
	''' </summary>
	Private Sub FillAccount()
		Dim i As Short
		With cboAccount
			i = 1
			' The scan stops at the first number with no Mail value, so accounts after a gap in
			' the numbering are never listed.
			Do Until smethod_86("MailAccount" & i, "Mail", "") = ""
				If smethod_86("MailAccount" & i, "Deleted", "") <> "" Then
				ElseIf smethod_86("MailAccount" & i, "Type", 0) = 0 Then
					.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(smethod_86("MailAccount" & i, "From", "") & " (" & LCase(smethod_86("MailAccount" & i, "Mail", "")) & ")", CInt(i)))
				End If
				i = i + 1
			Loop
			If .Items.Count Then .SelectedIndex = 0
		End With

		With cboMailBox
			Dim Col As New Collection
			Dim TN As TreeNode

			common_0.GetAllNodes(frmMain.tvMail.Nodes, Col)
			For Each TN In Col
				' Val gives 0 for a non-numeric Tag, so such nodes are left out, as are "folder_*"
				' nodes and the outbox.
				If (Val(TN.Tag) > 0) And Not TN.Name Like "folder_*" And TN.Name <> "outbox" Then .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(smethod_100(TN.Text), CInt(TN.Tag)))
			Next
			If .Items.Count Then .SelectedIndex = 0
		End With
	End Sub

	''' <summary>
	''' When short_2 is 7 or short_1 is 8, the form skips the action list and goes straight to page
	''' 6 with a single Next button. For 7 it also restores the backup folder and the files choice
	''' from settings. Otherwise lstAction is filled for view code int_0. If that leaves exactly one
	''' action, Next is pressed at once.
	''' </summary>
	Private Sub frmWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim bmp As Bitmap
		common_0.ResourceLoadFormStrings(Me)

		If Class5.bool_15 Then frmMain.method_43()

		' blnScan decides whether the positive-coded actions are offered at all.
		Dim blnScan As Boolean = smethod_56(False, 4)
		cboStart.CanBeEmpty = False
		cboEnd.CanBeEmpty = False
		If short_2 = 7 Then
			Text = ResourceStrings.GetString(21339)
		End If
		If short_1 = 8 Then
			Text = ResourceStrings.GetString(21340)
		End If
		If short_2 = 7 Or short_1 = 8 Then
			short_0 = 1
			PanelAction.Visible = False
			ShowfraPage(6)
			If short_2 = 7 Then
				txtFolder.Text = smethod_86("Setting", "BackupToFolder", "")
				chkFiles.CheckState = CShort(smethod_86("Setting", "BackupFiles", 1))
				chkFiles.Visible = Not Class5.IsPortableMode
			End If
			cmdBack.Visible = False
			cmdNext.Text = ResourceStrings.GetString(20000)
			cmdNext.Enabled = True
		Else
			If Class5.ReportMode = False Then
				int_0 = CurrentView
			Else
				' Finder tabs 0 to 4 map to view codes 6, 7, 9, 11 and 13, the same codes the
				' Select below tests; any other tab leaves int_0 as it was.
				Select Case frmFinder.TabStrip.SelectedIndex
					Case 0
						int_0 = 6
					Case 1
						int_0 = 7
					Case 2
						int_0 = 9
					Case 3
						int_0 = 11
					Case 4
						int_0 = 13
				End Select
			End If
			With lstAction
				Select Case int_0
					Case Is < 7
						Text = ResourceStrings.GetString(30110)
						If blnScan Then
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21359), "", ""))
							' The code attached with SetItemData is read back, sign included, by
							' View_ImportExportActionSel.
							SetItemData(lstAction, .Items.Count - 1, 2)
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21360), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 1)
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21361), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 3)
						End If
						' Negative-coded actions are offered only outside report mode.
						If Not Class5.ReportMode Then
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -2)
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21360), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -1)
						End If
					Case 7
						Text = ResourceStrings.GetString(30114)
						If blnScan Then
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21362), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 5)
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21363), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 6)
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21361), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 3)
							' Only in report mode does view 7 also get positive code 2.
							If Class5.ReportMode Then
								.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21359), "", ""))
								SetItemData(lstAction, .Items.Count - 1, 2)
							End If
						End If
						If Not Class5.ReportMode Then

							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -2)
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21362), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -5)
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21363), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -6)
						End If
					Case 9
						Text = ResourceStrings.GetString(30115)
						If blnScan Then
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21359), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 2)
						End If
						If Not Class5.ReportMode Then
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -2)
						End If
					Case 11
						Text = ResourceStrings.GetString(30117)
						If blnScan Then
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21364), "", ""))

							SetItemData(lstAction, .Items.Count - 1, 4)
						End If
						If Not Class5.ReportMode Then
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21364), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -4)
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21359), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -2)
						End If
					Case 13
						Text = ResourceStrings.GetString(10414)
						If blnScan Then
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21365), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 9)
							.Items.Add(ResourceStrings.FormatString(30145, ResourceStrings.GetString(21366), "", ""))
							SetItemData(lstAction, .Items.Count - 1, 10)
						End If
						If Not Class5.ReportMode Then
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21365), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -9)
							.Items.Add(ResourceStrings.FormatString(30150, ResourceStrings.GetString(21366), "", ""))
							SetItemData(lstAction, .Items.Count - 1, -10)
						End If
				End Select
				If .Items.Count Then .SelectedIndex = 0
			End With
			cmdBack.Enabled = False
		End If
		' ImageList3's image size is tied to cboYS.PreferredHeight minus one, with a blank bitmap
		' of that size added.
		bmp = New Bitmap(1, cboYS.PreferredHeight - 1)
		ImageList3.Images.Add(bmp)
		ImageList3.ImageSize = New Size(1, cboYS.PreferredHeight - 1)
		If lstAction.Items.Count = 1 Then cmdNext_Click(Nothing, Nothing)
	End Sub

	''' <summary>
	''' Turns the chosen action into the mode codes, then configures page 0. A positive code c sets
	''' short_2 = c and short_1 = 0. Zero or negative sets short_2 = 0 and short_1 = -c, so -5 gives
	''' short_1 = 5. It then shows or hides controls per code, picks the file label's resource
	''' string, and for code 2 rebuilds the field lists.
	''' </summary>
	Private Sub View_ImportExportActionSel()
		Dim Action_Renamed As Integer
		Dim j As Integer
		Dim vardate() As String
		Dim strValue As String
		Dim j1 As Integer
		Dim Multi As Boolean

		If lstAction.Items.Count = 0 Then Exit Sub
		Action_Renamed = CInt(GetItemData(lstAction, lstAction.SelectedIndex))
		If Action_Renamed <= 0 Then
			short_2 = 0
			short_1 = CShort(-Action_Renamed)
		Else
			short_2 = CShort(Action_Renamed)
			short_1 = 0
		End If
		short_0 = 1
		' The mail account and mailbox pickers appear only for short_1 9 or 10, and FillAccount
		' fills them then.
		lblMailImport.Visible = short_1 = 9 Or short_1 = 10
		cboAccount.Visible = short_1 = 9 Or short_1 = 10
		cboMailBox.Visible = short_1 = 9 Or short_1 = 10
		chkUTF8.Visible = short_2 = 1 Or short_2 = 2
		If short_1 = 9 Or short_1 = 10 Then FillAccount()

		' Multi is set only outside report mode: true for view 7 or higher unless CurrentView is
		' 11; in report mode it stays False.
		If Class5.ReportMode = False Then Multi = int_0 >= 7 And Not CurrentView = 11
		chkOne.Visible = False
		Select Case short_2
			Case 5
				chkOne.Text = ResourceStrings.GetString(21347)
				chkOne.Visible = True
			Case 1
				chkOne.Text = ResourceStrings.GetString(21347)
				chkOne.Visible = True
		End Select

		txtFileName.ReadOnly = False
		If short_2 <= 0 Then

			Select Case short_1
				Case 4
					j1 = 30152
					cmdNext.Text = ResourceStrings.GetString(21329)
				' These codes also lock the file name box.
				Case 1, 5, 6, 9, 10
					j1 = 30152
					cmdNext.Text = ResourceStrings.GetString(21329)
					txtFileName.ReadOnly = True
				Case Else
					j1 = 30152

			End Select
			pbProgressBar.Visible = False
			lblProgress.Text = ResourceStrings.GetString(30153)
			lblView.Visible = False
			cmdView.Visible = False
		Else
			Select Case short_2
				Case 1, 4, 5, 6, 9, 10
					j1 = 21322
				Case Else
					j1 = 30148
			End Select
			Select Case short_2
				Case 1
					cmdView.Visible = False
					lblView.Visible = False
				Case 4
					cmdView.Visible = False
					lblView.Visible = False
				Case 5
					cmdView.Visible = False
					lblView.Visible = False
					If Not Class5.ReportMode Then cmdNext.Text = ResourceStrings.GetString(21329)
				Case 6
					cmdView.Visible = False
					lblView.Visible = False
					cmdNext.Text = ResourceStrings.GetString(21329)
				Case 9
					cmdView.Visible = False
					lblView.Visible = False
					optSelect.Checked = True
				Case 10
					cmdView.Visible = False
					lblView.Visible = False
					optSelect.Checked = True
			End Select

			lblProgress.Text = ResourceStrings.GetString(30149)
		End If
		lblFileName.Text = ResourceStrings.GetString(j1)

		' Code 2, with either sign, rebuilds lsField and cboYS from scratch.
		If short_2 = 2 Or short_1 = 2 Then
			lsField.Items.Clear()
			cboYS.Items.Clear()

			' In multi mode, cboStart and cboEnd get dates from DateInSameMonth around
			' frmMain.dateTime_0, and cboImport preselects entry 0 for view 7 and entry 1
			' otherwise.
			If Multi = True Then
				cboStart.DateValue = common_0.DateInSameMonth(frmMain.dateTime_0, CShort(1))
				cboEnd.DateValue = common_0.DateInSameMonth(frmMain.dateTime_0, CShort(-1))
				With cboImport
					.Items.Add(ResourceStrings.FormatString(21371, ResourceStrings.GetString(30114), "", ""))
					.Items.Add(ResourceStrings.FormatString(21371, ResourceStrings.GetString(30115), "", ""))
					.SelectedIndex = IIf(int_0 = 7, 0, 1)
					.Visible = True
				End With
			Else
				' View 11 gets two fixed targets with item data 2 and 21; other views list the
				' sorted fields plus field 86.
				If CurrentView = 11 Then
					cboYS.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21342), CShort(2)))
					cboYS.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(33028), CShort(21)))
				Else
					strValue = dbcontact_0.GetSortedFields(False, False, False, True)
					vardate = Split(strValue, ",")
					lsField.Columns(0).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
					For j = 0 To UBound(vardate)
						' Each id from GetSortedFields passes through AddField, which drops ids
						' that have no defined name.
						AddField(CShort(vardate(j)))
					Next
					AddField(CShort(86))
					' This needs at least one field name to have been found.
					lsField.Items(0).Checked = True

				End If
				FitColumns(lsField)


			End If
		End If
		cmdBack.Enabled = True
		cmdNext.Enabled = True
		cmdView.Enabled = False
		_fraPage_0.Visible = True
		PanelAction.Visible = False
	End Sub

	Private Sub frmWizard_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' A nonzero short_1 calls frmMain.method_203 before both codes are cleared.
		If short_1 Then frmMain.method_203()
		short_1 = CShort(0)
		short_2 = CShort(0)
		Dispose()
	End Sub

	Private Sub cmdFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFolder.Click
		Dim FolderDialog As New FolderBrowserDialog
		FolderDialog.ShowDialog()
		Dim folder As String = FolderDialog.SelectedPath
		' A cancelled dialog gives an empty path and leaves txtFolder unchanged.
		If folder = "" Then Exit Sub
		txtFolder.Text = folder
	End Sub


	''' <summary>
	''' Adds a field to lsField, with the id in Tag, and to cboYS, with the same id as item data. An
	''' empty name from FieldDefineName adds nothing.
	''' </summary>
	Private Sub AddField(ByVal fieldId As Short)
		Dim fieldName As String = dbcontact_0.FieldDefineName(fieldId)
		If fieldName <> "" Then
			lsField.Items.Add(fieldName)
			lsField.Items(lsField.Items.Count - 1).Tag = fieldId
			cboYS.Items.Add(fieldName)
			If fieldId <> 78 Then
				SetItemData(cboYS, cboYS.Items.Count - 1, fieldId)
			Else
				SetItemData(cboYS, cboYS.Items.Count - 1, 78)
			End If
		End If
	End Sub

	Private Sub txtBorder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBorder.TextChanged
		' Every edit to txtBorder is passed to smethod_105.
		smethod_105(txtBorder)
	End Sub

	''' <summary>
	''' Stores the path in string_0 and enables Next only when it suits the mode. If short_1 is
	''' positive, the file must exist and be non-empty. Otherwise some codes need smethod_6 to pass,
	''' and the rest accept any text. Errors jump to Error1, which disables Next.
	''' </summary>
	Private Sub txtFileName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFileName.TextChanged
		On Error GoTo Error1
		If Trim(txtFileName.Text) = "" Then
			cmdNext.Enabled = False
		Else
			string_0 = txtFileName.Text
			If short_1 > 0 Then
				' FileLen raises an error for a missing file, which lands in Error1.
				cmdNext.Enabled = (FileLen(string_0) > 0)
			ElseIf Class5.ReportMode = False Then
				If short_2 <> 1 And int_0 <> 13 Then
					cmdNext.Enabled = (Len(string_0) > 0)
				Else
					cmdNext.Enabled = smethod_6(string_0)
				End If
			Else
				' A nonzero chkOne.CheckState, checked or indeterminate, counts as True here.
				If short_2 = 1 Or short_2 = 4 Or short_2 = 5 Or short_2 = 9 Or short_2 = 10 Or chkOne.CheckState Then
					cmdNext.Enabled = smethod_6(string_0)
				Else
					cmdNext.Enabled = (Len(string_0) > 0)
				End If
			End If
		End If
		Exit Sub
Error1:
		cmdNext.Enabled = False
	End Sub

	Private Sub txtFolder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFolder.TextChanged
		Dim folderPath As String = txtFolder.Text
		smethod_4(folderPath)
		' Next stays disabled while the chosen folder equals Class5.DataFolder.
		cmdNext.Enabled = (folderPath <> Class5.DataFolder)
	End Sub
End Class
End Namespace

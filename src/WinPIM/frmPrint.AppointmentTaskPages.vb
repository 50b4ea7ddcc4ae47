' Prints the appointment or task list from the main or finder window as a paged table through a
' PrintDocument page callback, and prints a WebBrowser document with the Internet Explorer page
' footer blanked. method_14 measures and caches the rows once. On each call it walks every row to
' find the page breaks and draws only the rows of the requested page. It calls method_19 for the
' header at the top of a page and method_15 for each row's last-column text. Both drawing methods
' share the column edges in int_15. method_17 saves and clears the footer before printing, and
' method_18 must run afterwards to restore it.
Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
Partial Friend Class frmPrint
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Scale factor for the small fixed gaps, used as multiples such as 4 * float_0 and 6 *
	''' float_0.
	''' </summary>
	Private float_0 As Single
	''' <summary>
	''' Y of the table's top edge, computed as int_4 + 3 * int_8 both here and in method_19.
	''' </summary>
	Private short_3 As Short
	''' <summary>
	''' True while the saved footer in string_0 has not been written back yet.
	''' </summary>
	Private bool_2 As Boolean
	Private string_1 As String
	''' <summary>
	''' Record id of each cached row; index 1 is the first row and index 0 is unused, so it stays in
	''' step with ad.
	''' </summary>
	Private w() As Integer
	Private ab As Integer
	''' <summary>
	''' The short_118 value the row cache was built for; a different value forces a rebuild.
	''' </summary>
	Private ac As Short
	''' <summary>
	''' Height of each cached row in the same 1-based order as w.
	''' </summary>
	Private ad() As Integer

	''' <summary>
	''' CallBack of PrintDocument
	''' </summary>
	''' <param name="pageNo">PageNo<c>Ref</c></param>
	Private Sub method_14(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pageNo As Short, Optional ByVal layout As Short = 0, Optional ByVal showGrid As Boolean = False)
		Dim rect As Rectangle
		Dim page As Short
		Dim text As String
		Dim col As Short
		Dim lv As System.Windows.Forms.ListView
		Dim pageFormat As System.Drawing.StringFormat
		Dim i As Short
		Dim colCount As Short
		Dim brush As System.Drawing.SolidBrush
		Dim indent As Integer
		Dim indentWidth As Integer
		Dim x As Integer
		Dim y As Integer
		Dim item As Struct9
		Dim isTask As Boolean
		Static items As Collection
		Dim size As SizeF
		Dim db As Object
		Dim fieldNote As Integer
		Dim fieldContact As Short
		Dim fieldSubject As Integer
		Dim skip As Boolean
		Dim lvSource As System.Windows.Forms.ListView
		' Type 9 prints tasks in three columns. Appointments get three columns in report mode
		' (date, time, text) and two otherwise (time, text).
		If Class5.short_118 = 9 Then
			colCount = 3
			If Class5.ReportMode Then
				lvSource = My.Forms.frmFinder.lvReport
			Else
				lvSource = My.Forms.frmMain.lvTask
			End If
			db = Class5.dbtask_0
			fieldNote = 4
			fieldSubject = 3
			fieldContact = 8
			isTask = True
		Else
			If Class5.ReportMode Then
				colCount = 3
				lvSource = My.Forms.frmFinder.lvReport
			Else
				colCount = 2
				If Class5.CurrentView = 7 Then
					lvSource = My.Forms.frmMain.lvTime
				Else
					lvSource = My.Forms.frmMain.lvPlan
				End If
			End If
			db = Class5.dbappointment_0
			fieldNote = 5
			fieldSubject = 3
			fieldContact = 9
			isTask = False
		End If
		' Columns run from index 1 to colCount; int_15(colCount + 1) is the right edge of the last
		' one.
		ReDim int_15(colCount + 1)
		size = e.Graphics.MeasureString(#10:00:00 PM#.ToShortTimeString() & " " & #10:00:00 PM#.ToShortTimeString(), font_0)
		Dim timeWidth As Short = CShort(size.Width)
		size = e.Graphics.MeasureString(#12/20/2002#.ToShortDateString() & " ", font_0)
		Dim dateWidth As Short = CShort(size.Width)
		int_15(1) = int_6
		If Class5.short_118 = 9 Then
			If layout = 2 Then
				' Tasks with layout 2 start all three columns at the same x, so columns 1 and 2
				' have zero width and are never drawn. For example, int_6 = 50, int_13 = 600 and
				' float_0 = 1 give 454 for all three edges, so only the text column to 646
				' remains.
				int_15(1) = CInt(int_6 + int_13 / 3 * 2 + 4 * float_0)
				int_15(2) = int_15(1)
				int_15(3) = int_15(1)
			Else
				int_15(2) = int_15(1) + dateWidth
				int_15(3) = int_15(2) + dateWidth
			End If
		ElseIf Class5.ReportMode Then
			int_15(2) = int_6 + dateWidth
			int_15(3) = int_15(2) + timeWidth
		Else
			int_15(2) = int_6 + timeWidth
		End If
		If layout = 1 Then
			' Layout 1 uses only the left two thirds of the printable width.
			int_15(colCount + 1) = CInt(int_13 / 3 * 2 + int_6 - 4 * float_0)
		Else
			int_15(colCount + 1) = CInt(int_13 + int_6 - 4 * float_0)
		End If
		' From here on, any failing statement is skipped and the next one runs, so a bad row does
		' not abort the page.
		On Error Resume Next
		lv = lvSource
		item = Nothing
		' The cache is rebuilt when no page count exists yet (short_2 = 0) or the item type
		' changed since the last build.
		If short_2 = 0 Or ac <> Class5.short_118 Then
			ReDim ad(0)
			ReDim w(0)
			items = New Collection
			For i = 0 To lv.Items.Count - 1
				skip = False
				' With the selection option checked, only the selected list items are printed.
				skip = optSelection.Checked And Not lv.Items(i).Selected
				If Not skip Then
					If lv.Name = "lvTime" Then
						skip = lv.Items(i).Name Like "Task_*"
					End If
					If lv.Name = "lvTask" Then
						skip = lv.Items(i).Name Like "Mail_*" Or lv.Items(i).Name Like "Contact_*"
					End If
				End If
				If Not skip Then
					ReDim Preserve ad(UBound(ad) + 1)
					ReDim Preserve w(UBound(w) + 1)
					' ab, read right after, becomes both the database position and the collection
					' key for this row.
					Class5.ParseItemId(lv.Items(i).Name, ab)
					w(UBound(ad)) = ab
					db.SetPointer(ab)
					item = Nothing
					item.string_1 = method_15(db, fieldNote, fieldContact, fieldSubject)
					' The texts of the columns before the last, joined by tabs.
					If Class5.short_118 = 9 Then
						text = Class5.smethod_66(CDate(Class5.dbtask_0.GetField(CType(1, WinPIM15.DBTask.TaskFields)))) & vbTab & Class5.smethod_66(CDate(Class5.dbtask_0.GetField(CType(2, WinPIM15.DBTask.TaskFields))))
						item.color_0 = Class5.taskModule.GetItemColor(CShort(Class5.dbtask_0.GetField(CType(13, WinPIM15.DBTask.TaskFields))), CShort(Class5.dbtask_0.GetField(CType(9, WinPIM15.DBTask.TaskFields))), CShort(Class5.dbtask_0.GetField(CType(11, WinPIM15.DBTask.TaskFields))), CStr(Class5.dbtask_0.GetField(CType(26, WinPIM15.DBTask.TaskFields))))
					ElseIf Class5.ReportMode Then
						text = Class5.smethod_66(CDate(Class5.dbappointment_0.GetField(CType(1, WinPIM15.DBAppointment.AppointmentFields)))) & vbTab & Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetField(CType(1, WinPIM15.DBAppointment.AppointmentFields))), CDate(Class5.dbappointment_0.GetField(CType(2, WinPIM15.DBAppointment.AppointmentFields))), "", False)
					Else
						text = Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetField(CType(1, WinPIM15.DBAppointment.AppointmentFields))), CDate(Class5.dbappointment_0.GetField(CType(2, WinPIM15.DBAppointment.AppointmentFields))), "", False)
					End If
					item.string_0 = text
					items.Add(item, CStr(ab))
					' Row height is the wrapped height of the last column's text at that column's
					' width, plus a 6 * float_0 gap. Other columns are assumed to fit on one line.
					size = e.Graphics.MeasureString(item.string_1, font_0, int_15(colCount + 1) - int_15(colCount))
					ad(UBound(ad)) = CInt(size.Height)
					ad(UBound(ad)) = CInt(ad(UBound(ad)) + 6 * float_0)
				End If
			Next
			ac = Class5.short_118
		End If
		page += 1
		short_3 = CShort(int_4 + 3 * int_8)
		y = short_3 + int_3 + int_9
		' With no rows, the header is still drawn once so the page is not blank.
		If UBound(ad) = 0 Then
			method_19(e, colCount, isTask, layout, showGrid)
		End If
		brush = New System.Drawing.SolidBrush(Color.Black)
		size = e.Graphics.MeasureString("AAA", font_0)
		indentWidth = CInt(size.Width)
		For i = 1 To UBound(ad)
			' Every row is walked to keep page and y correct, but only rows on the requested page
			' are drawn; pageNo = 0 draws all rows.
			If page = pageNo Or pageNo = 0 Then
				item = CType(items(CStr(w(i))), Struct9)
				' The first row placed on a page triggers the header.
				If y = short_3 + int_3 + int_9 Then
					method_19(e, colCount, isTask, layout, showGrid)
				End If
				If Class5.short_118 = 9 Then
					brush.Dispose()
					brush = New System.Drawing.SolidBrush(item.color_0)
				End If
				For col = 1 To colCount
					x = int_15(col) + IIf(showGrid, 2, 0) * float_0
					If col = colCount Then
						text = item.string_1
					Else
						text = Split(item.string_0, vbTab)(col - 1)
					End If
					' On the time view with the page option unchecked, each cell is blanked, which
					' also suppresses the grid line below the row.
					If lv.Name = "lvTime" And chkPage.CheckState = CheckState.Unchecked Then
						text = ""
					End If
					indent = 0
					If layout = 0 And Class5.short_118 = 9 And col = 3 And Not Class5.ReportMode Then
						' The indent level stored in the task list's Tag shifts the text right by
						' that many widths of "AAA" and narrows it by the same amount.
						indent = CInt(My.Forms.frmMain.lvTask.Items("Task_" & CStr(w(i))).SubItems(1).Tag)
						If indent <> 0 Then
							x = x + indent * indentWidth
						End If
					End If
					rect.X = x
					rect.Y = y
					rect.Width = int_15(col + 1) - int_15(col) - indent * indentWidth
					rect.Height = int_11 - y - int_5
					' Zero-width columns, such as those from layout 2, are skipped.
					If rect.Width > 0 Then
						e.Graphics.DrawString(text, font_0, brush, rect)
					End If
				Next
				If showGrid And text <> "" Then
					e.Graphics.DrawLine(Pens.Gray, int_15(1), y + ad(i) - 4 * float_0, int_15(1) + int_15(colCount + 1) - int_15(1) + 4 * float_0, y + ad(i) - 4 * float_0)
				End If
			End If
			y = y + ad(i)
			' A new page starts when the next row would pass the bottom limit int_11 - int_5.
			If i < UBound(w) Then
				If y + ad(i + 1) > int_11 - int_5 Then
					page += 1
					y = short_3 + int_3 + int_9
				End If
			End If
		Next
		brush.Dispose()
		' Total page count; keeping it nonzero lets the next call reuse the cached rows.
		short_2 = page
		If lv.Name <> "lvTime" Then
			If chkPage.CheckState Then
				rect.X = int_6
				rect.Y = CInt(CSng(int_4) + int_8)
				rect.Width = int_13
				rect.Height = int_8
				pageFormat = New System.Drawing.StringFormat
				pageFormat.Alignment = StringAlignment.Far
				pageFormat.LineAlignment = StringAlignment.Center
				e.Graphics.DrawString("(" & CStr(pageNo) & "/" & CStr(short_2) & ")", font_0, Brushes.Black, rect, pageFormat)
			End If
		End If
		' Layout 1 returns without touching HasMorePages, pageNo or the copy counter.
		If layout = 1 Then
			Exit Sub
		End If
		' After the last page, another copy starts at page 1 until int_17 reaches the copy count,
		' and then int_17 resets to 1.
		e.HasMorePages = pageNo <> short_2
		If e.HasMorePages Then
			pageNo += 1
		Else
			e.HasMorePages = int_17 <> txtCopies.Value
			If e.HasMorePages Then
				int_17 += 1
			Else
				int_17 = 1
			End If
			pageNo = 1
		End If
		lv = Nothing
	End Sub

	''' <summary>
	''' Builds a row's wrapped text from the given field numbers of the record that db currently
	''' points to. With the index option, each comma-separated contact id adds that contact's field
	''' 39 and tips after a blank line; empty ids such as in "12,,15" are skipped.
	''' </summary>
	Private Function method_15(ByVal record As Object, ByVal noteField As Short, ByVal contactField As Short, ByVal subjectField As Short) As String
		Dim str As String
		Dim contacts() As String
		Dim k As Short
		If chkSubject.CheckState Then
			str = Class5.smethod_64(CStr(record.GetField(subjectField)), Class5.smethod_65(CStr(record.GetField(noteField))))
		Else
			' Without the subject option, the subject and note are joined with a line break only
			' when both are present.
			If record.GetField(subjectField) <> "" Then
				str = CStr(record.GetField(subjectField))
			End If
			If record.GetField(noteField) <> "" Then
				If str <> "" Then
					str = str & vbCrLf
				End If
				str = str & record.GetField(noteField)
			End If
		End If
		If chkIndex.CheckState Then
			If record.GetField(contactField) <> "" Then
				contacts = Split(CStr(record.GetField(contactField)), ",")
				For k = 0 To UBound(contacts)
					If contacts(k) <> "" Then
						Class5.dbcontact_0.SetPointer(contacts(k))
						str = str & vbCrLf & vbCrLf & Class5.dbcontact_0.GetField(CType(39, WinPIM15.DBContact.ContactFields))
						str = str & vbCrLf & Class5.dbcontact_0.Tips(Class5.dbcontact_0.GetPointer(), False, True, True, False)
					End If
				Next
			End If
		End If
		method_15 = str
	End Function

	''' <summary>
	''' On the first completed document, this keeps the current footer and writes an empty one so
	''' the printout has none, then previews or prints according to bool_0.
	''' </summary>
	Private Sub method_17(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
		If Not bool_2 Then
			Dim keyName As String = "Software\Microsoft\Internet Explorer\PageSetup"
			Using registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName, True)
				If registryKey IsNot Nothing Then
					string_0 = CStr(registryKey.GetValue("footer"))
					registryKey.SetValue("footer", "")
					bool_2 = True
				End If
			End Using
		End If
		If bool_0 Then sender.ShowPrintPreviewDialog() Else sender.Print()
	End Sub

	''' <summary>
	''' Writes the saved footer back once and clears the flag, so a second call does nothing.
	''' </summary>
	Private Sub method_18()
		If bool_2 Then
			Dim keyName As String = "Software\Microsoft\Internet Explorer\PageSetup"
			Using registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName, True)
				If registryKey IsNot Nothing Then
					registryKey.SetValue("footer", string_0)
				End If
			End Using
			bool_2 = False
		End If
	End Sub

	''' <summary>
	''' Draws the page header: the day summary beside a task or calendar icon, then either a full
	''' grid frame with column lines or a single rule above the table, and then bold column titles.
	''' </summary>
	Private Sub method_19(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal colCount As Short, ByVal isTask As Boolean, Optional ByVal layout As Short = 0, Optional ByVal showGrid As Boolean = False)
		Dim headerPos As Point
		Dim str As String
		Dim col As Short
		If Class5.ReportMode Then
			str = My.Forms.frmMain.BuildDayTooltip(Today.Date)
		Else
			str = My.Forms.frmMain.BuildDayTooltip(My.Forms.frmMain.dateTime_0)
		End If
		If isTask Then
			e.Graphics.DrawImage(My.Resources.Task32, int_6, int_4)
		Else
			e.Graphics.DrawImage(My.Resources.Calendar32, int_6, int_4)
		End If
		e.Graphics.DrawString(str, font_0, Brushes.Black, CSng(int_6 + 36), CSng(int_4))
		short_3 = CShort(int_4 + 3 * int_8)
		' The frame spans from the first column edge to the last one, plus 4.
		Dim tableWidth As Integer = int_15(UBound(int_15)) - int_15(1) + 4
		Dim tableHeight As Integer = int_11 - short_3 - int_5
		If showGrid Then
			For col = 2 To UBound(int_15) - 1
				e.Graphics.DrawLine(Pens.Gray, int_15(col), short_3, int_15(col), short_3 + tableHeight)
			Next
			e.Graphics.DrawLine(Pens.Black, int_15(1), short_3 + int_9, int_15(1) + tableWidth, short_3 + int_9)
			e.Graphics.DrawLine(Pens.Black, int_15(1), short_3, int_15(1), short_3 + tableHeight)
			e.Graphics.DrawLine(Pens.Black, int_15(1), short_3, int_15(1) + tableWidth, short_3)
			e.Graphics.DrawLine(Pens.Black, int_15(1) + tableWidth, short_3, int_15(1) + tableWidth, short_3 + tableHeight)
			e.Graphics.DrawLine(Pens.Black, int_15(1), short_3 + tableHeight, int_15(1) + tableWidth + 1, short_3 + tableHeight)
		Else
			e.Graphics.DrawLine(Pens.Black, int_15(1), short_3 - CInt(int_8 / 2), int_15(1) + tableWidth, short_3 - CInt(int_8 / 2))
		End If
		Dim plainFont As Font = font_0
		' The bold copy temporarily replaces font_0 for the titles and is disposed before the
		' plain font is restored.
		font_0 = VB6.Support.FontChangeBold(font_0, True)
		headerPos.Y = short_3 + int_3
		For col = 1 To colCount
			headerPos.X = int_15(col) + IIf(showGrid, 2, 0)
			If Class5.short_118 <> 9 Then
				If col <> colCount Then
					If Class5.ReportMode Then
						Select Case col
							Case 1
								str = ResourceStrings.GetString(20300)
							Case 2
								str = ResourceStrings.GetString(30333)
						End Select
					Else
						str = ResourceStrings.GetString(30333)
					End If
				Else
					str = ResourceStrings.GetString(30114)
				End If
			Else
				Select Case col
					Case 1
						str = ResourceStrings.GetString(21905)
					Case 2
						str = ResourceStrings.GetString(21906)
					Case 3
						str = ResourceStrings.GetString(30115)
				End Select
			End If
			' Columns with zero width get no title.
			If int_15(col + 1) - int_15(col) <> 0 Then
				e.Graphics.DrawString(str, font_0, Brushes.Black, headerPos)
			End If
		Next
		font_0.Dispose()
		font_0 = plainFont
	End Sub

	Private Sub cboFont_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
		On Error GoTo ErrExit
		' The first entry does nothing; any other entry opens the font dialog.
		If cboFont.SelectedIndex = 0 Then
			Exit Sub
		End If
		method_28()
		FontDialog_0.Font = font_0
		If FontDialog_0.ShowDialog() = DialogResult.OK Then
			font_0 = FontDialog_0.Font
			' The chosen font name and point size are saved per item type, so tasks and
			' appointments each keep their own print font.
			Class5.smethod_87("Setting", "PrintFontName" & CStr(Class5.short_118), font_0.Name)
			Class5.smethod_87("Setting", "PrintFontSiez" & CStr(Class5.short_118), CShort(font_0.SizeInPoints))
			method_0()
		End If
ErrExit:
	End Sub
End Class
End Namespace

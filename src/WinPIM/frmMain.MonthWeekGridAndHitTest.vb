' Hit-tests, draws and navigates the calendar picture box in the week layout and the month grid.
' method_292 draws the week as two columns of three day slots, with Sunday in the lower half of
' Saturday's slot. It draws each day with DrawDayCell and sets bool_8, which switches method_288,
' method_290, IsDateVisible and UpdateFirstVisibleDate to their week branches. Drawing goes to
' bitmap_0 through graphics_0, and method_293 then shows that bitmap on picCal. The hit tests read
' the grid geometry set during drawing (int_4, int_5, int_6, int_7, float_0, float_1). Right
' clicks go through method_288 to a context menu for the item's type, and the mouse wheel either
' scrolls or moves the selection by a week.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
	Inherits Divelements.SandRibbon.RibbonForm
	Implements System.Windows.Forms.IMessageFilter
	''' <summary>
	''' When True, DrawDayCell draws no lunar date, even for the Chinese languages.
	''' </summary>
	Dim bool_7 As Boolean

	''' <summary>
	''' Height of the three-row day grid: the picture height on screen, or three row heights in
	''' print.
	''' </summary>
	Dim int_7 As Integer
	''' <summary>
	''' Number of week rows IsDateVisible covers when bool_11 is set.
	''' </summary>
	Dim int_8 As Integer

	Dim short_0 As Short
	''' <summary>
	''' Appointment id of the last right-clicked calendar item, or 0 when the click hit no item.
	''' </summary>
	Dim int_9 As Integer
	''' <summary>
	''' Header band colour of an unselected day; the selected day uses solidBrush_1.
	''' </summary>
	Dim solidBrush_2 As SolidBrush
	''' <summary>
	''' Off-screen buffer for the on-screen view, made anew on each on-screen redraw and shown by
	''' method_293.
	''' </summary>
	Dim bitmap_0 As Bitmap

	''' <summary>
	''' Returns the record id of the item under the mouse point (float_3, float_2) in the cell of
	''' dateValue, or of dateTime_0 when dateValue is the Date default. It sets itemType to 1 for an
	''' appointment, 2 task, 3 mail, 4 contact or 5 note. When the view is not 7 or nothing is hit,
	''' it returns 0 and leaves itemType unchanged.
	''' </summary>
	Private Function method_288(Optional ByVal dateValue As Date = Nothing, Optional ByRef itemType As Short = 0) As Integer
		Dim itemIndex As Integer
		Dim cellIndex, itemRow As Short
		Dim cellText As String
		Dim dayCol, weekRow As Short
		Dim slot As Single
		Dim cellRect As Rectangle
		Dim itemKey As String
		If Class5.CurrentView = 7 Then
			Dim cellDate As Date
			If dateValue = Nothing Then
				cellDate = dateTime_0
			Else
				cellDate = dateValue
			End If
			method_286(cellDate, cellRect)
			If dateValue <> Nothing Then
				method_267(dateValue, dayCol, weekRow)
			Else
				method_267(dateTime_0, dayCol, weekRow)
			End If
			' Cells are numbered row by row; week row 2, column 3 gives 1 * 7 + 3 = 10.
			cellIndex = CShort((weekRow - 1) * 7 + dayCol)
			If string_4(cellIndex) <> "" Then
				' Drops the first and last character, so the split sees only the commas between
				' items.
				cellText = Mid(string_4(cellIndex), 2, Len(string_4(cellIndex)) - 2)
			End If
			If cellText <> "" Then
				Dim dayOfWeek As Short
				Dim itemTitle As String
				Dim textSize As SizeF
				Dim textHeight As Integer
				Dim parts As Object = Split(cellText, ",")
				' A cell with one item (key number 0 and no inner comma) is hit only over its
				' title. The title's measured height is at least struct1_0.Major and at most the
				' cell height minus 1.
				If UBound(parts) = 0 And InStr(1, string_4(cellIndex), ",0" & vbTab) > 0 Then
					itemKey = ExtractTagValue(string_4(cellIndex), 0)
					' The title is rebuilt from the record so its wrapped height can be tested
					' against the click; the key prefix picks the module, and Mid strips the
					' prefix to leave the id.
					If itemKey Like "M_*" Then
						Class5.mailModule.LoadChildren(CInt(Mid(itemKey, 3)))
						itemTitle = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Subject))
					ElseIf itemKey Like "T_*" Then
						Class5.taskModule.LoadChildren(CInt(Mid(itemKey, 3)))
						itemTitle = CStr(Class5.taskModule.GetFieldByCol(WinPIM15.DBTask.TaskFields.Subject))
					ElseIf itemKey Like "CT_*" Then
						Class5.contactModule.SelectTask(CInt(Mid(itemKey, 4)))
						itemTitle = Class5.contactModule.ComposeDisplayName(CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FullName)), CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.Company)))
					ElseIf itemKey Like "D_*" Then
						Class5.noteModule.LoadChildren(CInt(Mid(itemKey, 3)))
						itemTitle = CStr(Class5.noteModule.GetFieldByCol(WinPIM15.DBNote.NoteFields.Subject))
					Else
						Class5.dbappointment_0.GetBuffer(CInt(itemKey))
						' In the week layout the title starts with the start and end time;
						' otherwise it starts with the start time only when that is not midnight.
						If Not bool_8 Then
							itemTitle = CStr(IIf(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.StartTime) <> #12:00:00 AM#, Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.StartTime).ToShortTimeString & " ", "") & Class5.calendarModule.GetAppointmentLabel())
						Else
							itemTitle = Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.StartTime)), CDate(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.EndTime)), "", False) & " " & Class5.calendarModule.GetAppointmentLabel()
						End If
					End If
					' Measured at the column width less 7 pixels, so a long title wraps and its
					' hit band grows with it.
					textSize = graphics_0.MeasureString(itemTitle, font_0, CInt(float_1 - 7))
					textHeight = CInt(textSize.Height)
					textHeight = Math.Max(struct1_0.Major, textHeight + 2)
					textHeight = Math.Min(textHeight, cellRect.Bottom - cellRect.Top - 1)
					If float_3 >= cellRect.Left And float_3 <= cellRect.Right And float_2 >= cellRect.Top And float_2 <= cellRect.Top + textHeight Then
						itemIndex = 1
					End If
				Else
					If float_3 >= cellRect.Left And float_3 <= cellRect.Right And float_2 >= cellRect.Top And float_2 <= cellRect.Bottom Then
						If bool_8 Then
							dayOfWeek = CShort(Weekday(cellDate, FirstDayOfWeek.Monday))
							' The Monday-based weekday gives the row within its column: Monday to
							' Wednesday are rows 1 to 3 on the left, Thursday to Saturday are rows
							' 1 to 3 on the right, and Sunday is 3.5.
							Select Case dayOfWeek
								Case 1, 2, 3
									slot = dayOfWeek
								Case 4, 5, 6
									slot = dayOfWeek - 3
								Case 7
									slot = 3.5F
							End Select
							' Row 0 is the day-number band, and row n is item n-1. Example: slot
							' 2, float_0 = 100, int_4 = 0, struct1_0.Minor = 16, y = 150 gives
							' (150 - 100) \ 16 = 3, which is item 2.
							itemRow = CShort((float_2 - int_4 - (slot - 1) * float_0) \ struct1_0.Minor)
						Else
							method_267(cellDate, dayCol, weekRow)
							slot = weekRow
							' The month grid also skips its top header band of struct1_0.Minor, so
							' row 0 is again the cell's day-number band.
							itemRow = CShort((float_2 - int_4 - struct1_0.Minor - (slot - 1) * float_0) \ struct1_0.Minor)
						End If
					End If
					' Outside the cell itemRow stays 0, so nothing is hit; inside, the row counts
					' only if the cell text holds item number itemRow - 1.
					If InStr(1, string_4(cellIndex), "," & CStr(itemRow - 1) & vbTab) > 0 And itemRow > 0 Then
						itemIndex = itemRow
					End If
				End If
			End If
		End If
		If itemIndex > 0 Then
			' Here itemIndex is the 1-based item number; below it is replaced by the record id
			' from the key.
			itemKey = ExtractTagValue(string_4(cellIndex), CShort(itemIndex - 1))
			If itemKey = "" Then
				itemIndex = 0
			Else
				If itemKey Like "T_*" Then
					itemType = 2
				ElseIf itemKey Like "M_*" Then
					itemType = 3
				ElseIf itemKey Like "CT_*" Then
					itemType = 4
				ElseIf itemKey Like "D_*" Then
					itemType = 5
				Else
					itemType = 1
				End If
				' Example: "CT_42" gives type 4 and, with Mid from position 4, id 42; "T_7" gives
				' 7; the plain key "15" gives 15.
				If itemType <= 1 Then
					itemIndex = CInt(itemKey)
				ElseIf itemType <> 4 Then
					itemIndex = CInt(Mid(itemKey, 3))
				Else
					itemIndex = CInt(Mid(itemKey, 4))
				End If
			End If
		End If
		Return itemIndex
	End Function

	''' <summary>
	''' Returns the key stored between ",itemNo&lt;Tab&gt;" and the next comma, or Nothing when that
	''' item number is absent. Example: ",0&lt;Tab&gt;15,1&lt;Tab&gt;T_7," with itemNo 1 gives
	''' "T_7". A comma must follow the key.
	''' </summary>
	Private Function ExtractTagValue(ByVal cellText As String, ByVal itemNo As Short) As String
		Dim startPos As Short = CShort(InStr(1, cellText, "," & CStr(itemNo) & vbTab))
		Dim endPos As Short
		Dim result As String
		If startPos > 0 Then
			startPos = CShort(InStr(startPos, cellText, vbTab))
			endPos = CShort(InStr(startPos, cellText, ","))
			result = Mid(cellText, startPos + 1, endPos - startPos - 1)
		End If
		Return result
	End Function

	''' <summary>
	''' Maps a point on picCal to the day under it. It returns Nothing in the week-number column,
	''' above the grid, or outside the month unless wholeCell is set. On a run-time error it returns
	''' whatever value was set before the error.
	''' </summary>
	Private Function method_290(ByVal x As Single, ByVal y As Single, Optional ByRef wholeCell As Boolean = False) As Date
		Dim weekNumberWidth As Integer
		On Error GoTo L0
		' Week numbers take a left column of struct1_0.Minor + 10 in the month grid; the week
		' layout has none. The setting defaults to "1".
		If Not bool_8 AndAlso CBool(Class5.smethod_86("Calendar", "ShowWeekNumbers", CStr(1))) Then
			weekNumberWidth = struct1_0.Minor + 10
		End If
		Dim dayOffset As Short
		If x <= weekNumberWidth Then
			Return Nothing
		End If
		Dim col As Short = CShort(Int((x - weekNumberWidth) / float_1) + 1)
		Dim row, firstDayCol As Short
		If bool_8 Then
			row = CShort(Int((y - int_4) / float_0) + 1)
			Dim weekStart As Date = dateTime_0.AddDays(-Weekday(dateTime_0, FirstDayOfWeek.Monday) + 1)
			' Example: column 2, row 2 gives 3 + 1 = 4 days after Monday, which is Friday.
			method_290 = weekStart.AddDays((col - 1) * 3 + row - 1)
			' Sunday takes the lower half of Saturday's row, where the fractional row index is
			' over 2.5.
			If col = 2 And row = 3 AndAlso (y - int_4) / float_0 > 2.5 Then
				Return weekStart.AddDays(6)
			End If
		Else
			row = CShort(Int((y - int_4 - struct1_0.Minor) / float_0) + 1)
			firstDayCol = CShort(Weekday(Class5.common_0.DateInSameMonth(dateTime_1, 1), CType(Class5.WeekStartDay, FirstDayOfWeek)))
			' Example: the first day in column 3 and a click in row 2, column 5 give 7 + 5 - 3 =
			' 9, which is the 10th.
			dayOffset = CShort((row - 1) * 7 + col - firstDayCol)
			' With wholeCell, grid days before and after the month are also returned; otherwise
			' the offset must fall inside the month and below the header band.
			If wholeCell Then
				If col > 0 And row > 0 Then
					Return Class5.common_0.DateInSameMonth(dateTime_1, 1).AddDays(dayOffset)
				End If
			ElseIf y > int_4 + struct1_0.Minor And dayOffset >= 0 And dayOffset < Class5.common_0.DaysInMonth(dateTime_1, 0, 0) Then
				method_290 = Class5.common_0.DateInSameMonth(dateTime_1, 1).AddDays(dayOffset)
			End If
		End If
L0:
	End Function

	''' <summary>
	''' Draws the week that contains dateTime_0, either into a fresh bitmap for the screen or into
	''' one week slot of a print page. With drawItems False only the day cells are drawn, and when
	''' bool_13 is set method_239 draws instead.
	''' </summary>
	Public Sub method_292(ByRef g As Graphics, ByRef onScreen As Boolean, Optional ByVal drawItems As Boolean = True)
		Dim frameRect As Rectangle
		Dim titleRect As RectangleF
		UpdateFirstVisibleDate(dateTime_0)
		If bool_13 Then
			method_239(g, onScreen, dateTime_0)
			Exit Sub
		End If
		font_0 = VB6.FontChangeBold(font_0, False)
		Dim weekStart, savedDate As Date
		Dim dayNo As Short
		Dim centered As StringFormat
		If onScreen Then
			picCal.SetBounds(0, 0, PanelPreview.Panel2.Width, PanelPreview.Panel2.Height)
			bitmap_0 = New Bitmap(picCal.Width, picCal.Height)
			graphics_0 = Graphics.FromImage(bitmap_0)
			int_4 = 0
			int_5 = 0
			int_7 = picCal.Height
			int_6 = picCal.Width
			' Makes the width even so each of the two columns is a whole number of pixels: 801
			' becomes 802.
			If int_6 \ 2 <> int_6 / 2 Then
				int_6 = int_6 + 1
			End If
			float_0 = CSng((int_7 - int_4) / 3)
			float_1 = CSng(int_6 / 2)
		Else
			With My.Forms.frmPrint
				' The print page is split into .short_0 columns and .int_3 rows of weeks; each
				' week has a title band int_10 high and a 6-pixel gap.
				float_0 = CSng((.int_14 / .int_3 - int_10 - 6) / 3)
				int_7 = CInt(float_0 * 3)
				float_1 = CSng((.int_13 / .short_0 - 8) / 2)
				int_6 = CInt(float_1 * 2)
				' Slot of week .short_1 on its page; a remainder of 0 means the last slot.
				' Example: 2 columns, 3 rows and .short_1 = 4 give row (4 + 1) \ 2 - 1 = 1 and
				' column 4 Mod 2 - 1 = -1, which becomes 1, so the week goes in the right column
				' of the second row.
				dayNo = CShort(.short_1 Mod (.short_0 * .int_3))
				If dayNo = 0 Then
					dayNo = CShort(.short_0 * .int_3)
				End If
				int_4 = .int_4 + ((dayNo + .short_0 - 1) \ .short_0 - 1) * (int_7 + int_10 + 6)
				dayNo = CShort(.short_1 Mod .short_0 - 1)
				If dayNo = -1 Then
					dayNo = CShort(.short_0 - 1)
				End If
				int_5 = .int_6 + dayNo * (int_6 + 8)
			End With
		End If
		If onScreen Then
			g.Clear(SystemColors.Window)
		Else
			centered = New StringFormat
			centered.Alignment = StringAlignment.Center
			centered.LineAlignment = StringAlignment.Center
			font_0 = VB6.FontChangeBold(font_0, True)
			titleRect.X = int_5
			titleRect.Y = int_4
			titleRect.Height = int_10
			titleRect.Width = int_6
			g.DrawString(dateTime_0.ToString("y"), font_0, solidBrush_0, titleRect, centered)
			font_0 = VB6.FontChangeBold(font_0, False)
			int_4 = int_4 + int_10 + 1
		End If
		frameRect.X = int_5
		frameRect.Y = int_4
		frameRect.Width = int_6
		frameRect.Height = int_7
		If Not onScreen Then
			g.DrawRectangle(pen_0, frameRect)
		End If
		' Divider between the Monday–Wednesday column and the Thursday–Sunday column.
		g.DrawLine(pen_0, int_5 + float_1, int_4, int_5 + float_1, int_4 + float_0 * 3)
		' From here on errors are skipped, so one failing load or cell does not stop the rest of
		' the week from drawing.
		On Error Resume Next
		savedDate = dateTime_0
		weekStart = dateTime_0.AddDays(-Weekday(dateTime_0, FirstDayOfWeek.Monday) + 1)
		Class5.mailModule.LoadCalendarTasks(weekStart, 7, False)
		Class5.taskModule.LoadCalendarTasks(weekStart, 7)
		Class5.contactModule.LoadCalendarTasks(weekStart, 7, False)
		Class5.noteModule.LoadCalendarTasks(weekStart, 7)
		' Emptied before the days are drawn; method_288 reads each cell's item text from it.
		Array.Clear(string_4, 0, string_4.Length)
		For dayNo = 0 To 6
			DrawDayCell(g, weekStart.AddDays(dayNo), False, onScreen)
			If drawItems Then
				method_252(g, weekStart.AddDays(dayNo), False)
			End If
		Next
		dateTime_0 = savedDate
		If onScreen Then
			' Needs graphics_0 and bitmap_0 from the on-screen setup above.
			method_293(dateTime_0)
			Me.Text = CStr(Class5.string_4 & IIf(Class5.bool_3, "", "(" & ResourceStrings.GetString(21119) & ")") & " - " & VB6.Format(weekStart, "long date") & " - " & VB6.Format(weekStart.AddDays(6), "long date"))
			lblMonth.Text = VB6.Format(weekStart, "long date") & " - " & VB6.Format(weekStart.AddDays(6), "long date")
			dateTime_1 = weekStart
		End If
		' Set last, in print as well, so later hit tests and navigation use their week branches.
		bool_8 = True
	End Sub

	''' <summary>
	''' Moves the selection to newDate. The old day must be redrawn unselected before dateTime_0 is
	''' overwritten; then the new day is drawn selected and the buffer is shown.
	''' </summary>
	Private Sub method_293(ByVal newDate As Date)
		DrawDayCell(graphics_0, dateTime_0, False, True)
		DrawDayCell(graphics_0, newDate, True, True)
		dateTime_0 = newDate
		picCal.Image = bitmap_0
		lblToday.Text = BuildDayTooltip(newDate)
	End Sub

	''' <summary>
	''' Draws one day's header band, day number, optional lunar date and today outline inside
	''' GetWeekdayCellBounds(dayDate). A selected day is also passed to SetCalendarSelection.
	''' </summary>
	Private Sub DrawDayCell(ByRef g As Graphics, ByVal dayDate As Date, ByVal selected As Boolean, ByVal markToday As Boolean)
		Dim outerRect, textRect As Rectangle
		Dim cellRect As Rectangle = GetWeekdayCellBounds(dayDate)
		outerRect.X = cellRect.X - 1
		outerRect.Width = cellRect.Width + 1
		outerRect.Y = cellRect.Y - 1
		outerRect.Height = cellRect.Y + struct1_0.Minor
		' Only the header band, of height struct1_0.Minor - 1, is filled, not the whole cell.
		g.FillRectangle(IIf(selected, solidBrush_1, solidBrush_2), cellRect.X, cellRect.Y, cellRect.Width, struct1_0.Minor - 1)
		Dim lunarFormat As StringFormat
		Dim numberFormat As New StringFormat
		numberFormat.Alignment = StringAlignment.Far
		numberFormat.LineAlignment = StringAlignment.Center
		lunarFormat = New StringFormat
		lunarFormat.LineAlignment = StringAlignment.Center
		textRect.X = cellRect.X + 2
		textRect.Y = cellRect.Y + 2
		textRect.Width = cellRect.Width - 2
		textRect.Height = struct1_0.Minor
		' The day number is right-aligned and the lunar date left-aligned in the same textRect, so
		' both fit in the band.
		g.DrawString(CStr(DateAndTime.Day(dayDate)), font_0, solidBrush_0, textRect, numberFormat)
		If Not bool_7 And (Class5.LanguageCode = "chs" Or Class5.LanguageCode = "cht") Then
			' Class5.short_5 = 0 hides the lunar date, 1 shows the short form, and any other value
			' shows the long form.
			If Class5.short_5 <> 0 Then
				Class5.LunarCalendar.DateNow = dayDate
				If Class5.short_5 <> 1 Then
					Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.LongDate
				Else
					Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.ShortDate
				End If
				g.DrawString(CStr(Class5.LunarCalendar.ChineseDate), font_0, solidBrush_0, textRect, lunarFormat)
			End If
		End If
		If Today = dayDate AndAlso markToday Then
			g.DrawRectangle(Pens.Red, cellRect.X, cellRect.Y, cellRect.Width, cellRect.Height)
		End If
		If selected Then
			SetCalendarSelection(dayDate)
		End If
	End Sub

	''' <summary>
	''' Keeps dateTime_1, which CalendarFirstDay turns into the first day of a 42-day grid, in step
	''' with newDate. In the week layout it moves only when the week leaves the span firstDay to
	''' firstDay + 41.
	''' </summary>
	Private Sub UpdateFirstVisibleDate(ByVal newDate As Date)
		Dim firstDay As Date = Class5.dbappointment_0.CalendarFirstDay(dateTime_1)
		If bool_9 Then
			If newDate < firstDay Or newDate > firstDay Then
				dateTime_1 = newDate
			End If
		ElseIf bool_8 Then
			Dim weekStart As Date = newDate.AddDays(-Weekday(newDate, CType(IIf(bool_13, Class5.WeekStartDay, FirstDayOfWeek.Monday), FirstDayOfWeek)) + 1)
			If weekStart < firstDay Then
				dateTime_1 = weekStart
			End If
			' Example: a week starting at firstDay + 38 ends at firstDay + 44, which is past
			' firstDay + 41, so dateTime_1 moves to that week's last day.
			If weekStart.AddDays(6) > firstDay.AddDays(41) Then
				dateTime_1 = weekStart.AddDays(6)
			End If
		Else
			dateTime_1 = newDate
		End If
	End Sub

	Private Sub HandleMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picCal.MouseUp
		Dim itemType As Short
		If bool_10 Then
			Exit Sub
		End If
		If Not bool_13 Then
			Dim itemId As Integer
			' MouseButtons.Left is &H100000 and Right is &H200000, so the division gives 1 or 2.
			Dim button As Short = CShort(e.Button \ 1048576)
			bool_14 = False
			bool_15 = False
			' Active only when Class5.CurrentView = 7, the same condition method_288 checks.
			If button = 2 AndAlso Class5.CurrentView = 7 Then
				' Date.MinValue equals the Date default, so the hit test uses the cell of
				' dateTime_0. itemType starts at 0; a miss leaves it at 0, which goes to Case Else
				' with id 0.
				itemId = method_288(Date.MinValue, itemType)
				int_3 = itemType
				int_2 = itemId
				Select Case itemType
					Case 2
						int_12 = itemId
						TaskItemMenu.Show(picCal, e.X, e.Y)
					Case 3
						int_13 = itemId
						MailItemMenu.Show(picCal, e.X, e.Y)
					Case 4
						int_14 = itemId
						' The contact pointer is set before the contact menu opens.
						Class5.dbcontact_0.SetPointer(CStr(itemId))
						ContactItemMenu.Show(picCal, e.X, e.Y)
					Case 5
						int_15 = itemId
						NoteItemMenu.Show(picCal, e.X, e.Y)
					Case Else
						int_9 = itemId
						CalendarItemMenu.Show(picCal, e.X, e.Y)
				End Select
			End If
		Else
			method_329(sender, e, False)
		End If
	End Sub

	''' <summary>
	''' In the scrolled layouts the wheel moves vsCalendar by SmallChange, kept between 0 and the
	''' picture height less the panel height. Otherwise it moves the selected date by a week,
	''' backward for a positive delta.
	''' </summary>
	Private Sub HandleMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picCal.MouseWheel
		If bool_13 Or bool_10 Then
			If e.Delta >= 0 Then
				If vsCalendar.Value - vsCalendar.SmallChange >= 0 Then
					vsCalendar.Value = vsCalendar.Value - vsCalendar.SmallChange
				Else
					vsCalendar.Value = 0
				End If
			ElseIf vsCalendar.Value + vsCalendar.SmallChange <= picCal.Height - PanelPreview.Panel2.Height Then
				vsCalendar.Value = vsCalendar.Value + vsCalendar.SmallChange
			Else
				vsCalendar.Value = picCal.Height - PanelPreview.Panel2.Height
			End If
		Else
			Dim newDate As Date = DateAdd(DateInterval.Day, CDbl(IIf(e.Delta > 0, -7, 7)), dateTime_0)
			' In the month grid, a date that is still visible only moves the selection through
			' method_262; a date outside the grid goes to method_298 instead.
			If Not bool_8 Then
				If Not IsDateVisible(newDate) Then
					dateTime_0 = newDate
					method_298()
				Else
					method_262(newDate, 0)
				End If
			Else
				dateTime_0 = newDate
				method_292(graphics_0, True, True)
			End If
		End If
	End Sub

	Private Function IsDateVisible(ByVal checkDate As Date) As Boolean
		Dim weekStart As Date
		Dim result As Boolean
		If bool_8 Then
			weekStart = dateTime_0.AddDays(-Weekday(dateTime_0, CType(IIf(bool_13, Class5.WeekStartDay, FirstDayOfWeek.Monday), FirstDayOfWeek)) + 1)
			If checkDate >= weekStart Then
				' The week covers 0 to 6 days after its start, with the time of day included in
				' the difference.
				result = Date.FromOADate(checkDate.ToOADate - weekStart.ToOADate) <= Date.FromOADate(6)
			End If
		ElseIf bool_9 Then
			result = checkDate = dateTime_0
		Else
			weekStart = Class5.dbappointment_0.CalendarFirstDay(dateTime_1)
			If Not bool_11 Then
				result = Month(checkDate) = Month(dateTime_1)
			Else
				' With int_8 = 6, this covers firstDay through firstDay + 41, the last cell.
				result = checkDate >= weekStart And checkDate <= weekStart.AddDays(int_8 * 7 - 1)
			End If
		End If
		Return result
	End Function

End Class
End Namespace

' Draws the main calendar canvas as a month grid, or hands off to the agenda, day or week drawing
' routines, and also moves the focused task in the task list. DrawCalendar first fixes the anchor
' date and loads data, then recreates the back buffer and measures the header font. It then
' branches by mode. For the month grid it works out the row count and the cell geometry, either on
' screen or within one slot of a printed page. It then paints the header, day cells, appointments,
' grid lines and week numbers, in that order, onto the Graphics it is given. The layout fields are
' rewritten on every month draw.
Namespace WinPIM
Partial Friend Class MainForm
	Inherits Divelements.SandRibbon.RibbonForm
	Implements System.Windows.Forms.IMessageFilter

#Region " MAIN "

	Private _gridTop As Integer
	Private _gridLeft As Integer
	Private _dayLabelWidth As Integer
	Private _gridHeight As Integer
	''' <summary>
	''' Number of week rows in the month grid, 4, 5 or 6, set from the anchor month on every month
	''' draw.
	''' </summary>
	Private _visibleWeekCount As Integer
	Private _rowHeight As Single
	Private _columnWidth As Single
	''' <summary>
	''' Cleared on every draw with Array.Clear, so it must already be allocated before DrawCalendar
	''' first runs.
	''' </summary>
	Private _dayEntries() As String
	''' <summary>
	''' When set, the grid fills all its cells with dates from the neighbouring months and loads 42
	''' days of data instead of one month.
	''' </summary>
	Private _showAdjacentDays As Boolean

	''' <summary>
	''' Height of the letter "A" in DayFont; the header band height and the day-number box are both
	''' derived from it.
	''' </summary>
	Private HeaderHeight As Integer
	Private _gridPen As Pen
	Private _textBrush As SolidBrush
	Private _buttonGroupBrush As SolidBrush
	''' <summary>
	''' Recreated on each draw at the canvas size; the old bitmap is disposed first.
	''' </summary>
	Private _backBuffer As Bitmap
	Private _layout As LayoutMetrics
	Private _anchorDate As Date

	Private Sub MoveFocusedTaskDown()
		' Read-only mode blocks both move operations before any list item is read.
		If AppState.IsReadOnlyMode() Then Exit Sub

		If lvTask.FocusedItem IsNot Nothing Then
			Dim targetId, taskId As Integer

			taskId = CInt(lvTask.FocusedItem.Tag)

			' Only an item for which HasChildren is true is moved. Its target is two
			' GetParentTaskId steps away: first from the focused row, then from the row keyed
			' "Task_" plus that result.
			If AppState.TaskList.HasChildren(CShort(lvTask.FocusedItem.Index)) Then
				targetId = AppState.TaskList.GetParentTaskId(CShort(lvTask.FocusedItem.Index))
				targetId = AppState.TaskList.GetParentTaskId(CShort(lvTask.Items.Item("Task_" & targetId).Index))
				AppState.TaskStore.Move(taskId, targetId)
				' Selection and focus are set again through the item key so that the moved task
				' stays focused.
				lvTask.Items.Item("Task_" & taskId).Selected = True
				lvTask.Items.Item("Task_" & taskId).Focused = True
			End If

		End If
	End Sub

	Private Sub MoveFocusedTaskUp()
		If AppState.IsReadOnlyMode() Then Exit Sub

		If lvTask.FocusedItem IsNot Nothing Then
			Dim targetId, taskId, i, stateCurrent, stateOther As Integer

			' Rows whose name doesn't match "Task_*" are never moved.
			If lvTask.FocusedItem.Name Like "Task_*" Then
			Else : Exit Sub
			End If

			taskId = CInt(lvTask.FocusedItem.Tag)

			AppState.TaskList.GetItemState(lvTask.FocusedItem.Index, stateCurrent)
			' Scans upward for the nearest row whose item state equals the focused row's. If that
			' row is not a task the method exits. If none matches, targetId stays 0, which the If
			' below treats as false, so nothing moves.
			For i = lvTask.FocusedItem.Index - 1 To 0 Step -1
				AppState.TaskList.GetItemState(i, stateOther)
				If stateCurrent = stateOther Then
					If lvTask.Items(i).Name Like "Task_*" Then
						targetId = CInt(lvTask.Items(i).Tag)
					Else : Exit Sub
					End If
					Exit For
				End If
			Next

			' Move task if valid.
			If targetId Then
				AppState.TaskStore.Move(taskId, targetId)
				lvTask.Items.Item("Task_" & taskId).Selected = True
				lvTask.Items.Item("Task_" & taskId).Focused = True
			End If
		End If
	End Sub


	Private Sub DrawCalendar(ByRef g As Graphics, ByRef onScreen As Boolean, _
			ByRef showAppointments As Boolean, Optional ByVal keepAnchor As Boolean = False, Optional ByVal skipLoad As Boolean = False)

		Dim slot As Short

		If Me.WindowState = FormWindowState.Minimized Then Exit Sub
		Dim cellRect As RectangleF, centerFormat As StringFormat, disabledBrush As SolidBrush, leftFormat As StringFormat

		Dim col As Short, weekdayIndex As Short, firstDay As Date
		Dim yearValue As Short, lineStartX As Integer, monthValue As Short, row As Short, cellNumber As Short
		Dim loadStart As Date
		Dim loadCount As Integer
		Dim showLunar As Boolean
		Dim daysInMonth As Short
		Dim lunarText As String
		Dim isHoliday As Boolean
		Dim dayBrush As SolidBrush
		Dim boxOffset, firstWeekday, dayNumber As Short
		Dim weekNumberWidth As Integer
		Dim dayTop, titleHeight As Integer
		Dim printLayout As PrintForm


		' The agenda is used when AllDayEvents is set. On screen, showAppointments then overrides
		' that choice, so a screen draw with showAppointments False falls through to the other
		' views.
		Dim agendaMode As Boolean = AllDayEvents

		If AllDayEvents Then
			If onScreen = True Then
				agendaMode = showAppointments
			End If
		End If

		Dim resetAnchor As Boolean = Not keepAnchor

		' An unset anchor equals Date.MinValue, which compares equal to Nothing, so the first draw
		' always anchors on SelectedDate even when keepAnchor is True.
		If resetAnchor Or _anchorDate2 = Nothing Then
			_anchorDate2 = SelectedDate
		End If

		If skipLoad = False Then
			AppState.AppointmentIndex.LoadCalendarTasks(_anchorDate2)
		End If

		Array.Clear(_dayEntries, 0, _dayEntries.Length)

		If onScreen Then
			DayFont = CalendarCanvas.Font
		End If

		If _bufferGraphics IsNot Nothing Then _bufferGraphics.Dispose()
		' The canvas may still show the last buffer until a new one is set.
		If _backBuffer IsNot Nothing AndAlso _backBuffer IsNot CalendarCanvas.Image Then _backBuffer.Dispose()
		_backBuffer = New Bitmap(CalendarCanvas.Width, CalendarCanvas.Height)
		_bufferGraphics = Graphics.FromImage(_backBuffer)

		HeaderHeight = CInt(g.MeasureString("A", DayFont).Height)
		_layout.Major = System.Math.Max(HeaderHeight + 4, 20)
		' Header band height. For example, HeaderHeight 15 gives Major = Max(19, 20) = 20 and
		' Minor = 22; a larger font, say 18, gives 22 and 24.
		_layout.Minor = _layout.Major + 2

		If agendaMode Then
			DrawAgendaView(g, onScreen, SelectedDate)
			Exit Sub
		ElseIf DayMode Then
			' Day mode loads 42 days (six weeks of seven) starting at the grid's first cell, then
			' only synchronises the selection and draws nothing here.
			AppState.EventList.LoadCalendarTasks(AppState.CalendarView.CalendarFirstDay(_anchorDate2), 42, False)
			AppState.TaskList.LoadCalendarTasks(AppState.CalendarView.CalendarFirstDay(_anchorDate2), 42)
			AppState.ReminderList.LoadCalendarTasks(AppState.CalendarView.CalendarFirstDay(_anchorDate2), 42, False)
			AppState.NoteList.LoadCalendarTasks(AppState.CalendarView.CalendarFirstDay(_anchorDate2), 42)
			SyncSelectedDate(SelectedDate, 0)
			Exit Sub
		End If

		If skipLoad = False Then
			' View 7 keeps the week flag; any other view clears it, unless skipLoad is set.
			If AppState.CurrentView <> 7 Then
				IsWeekView = False
			End If
		End If

		If IsWeekView Then
			DrawWeekView(g, onScreen, True)
			Exit Sub
		End If

		CalendarCanvas.SetBounds(0, 0, ContentSplit.Panel2.Width, ContentSplit.Panel2.Height)
		If _bufferGraphics IsNot Nothing Then _bufferGraphics.Dispose()
		If _backBuffer IsNot Nothing Then _backBuffer.Dispose()
		_backBuffer = New Bitmap(CalendarCanvas.Width, CalendarCanvas.Height)
		_bufferGraphics = Graphics.FromImage(_backBuffer)


		DayFont = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(DayFont, False)

		yearValue = CShort(Year(SelectedDate))
		monthValue = CShort(Month(SelectedDate))

		firstDay = AppState.CalendarView.CalendarFirstDay(_anchorDate2)
		' firstDay is the date of cell 1. A 31-day month whose 1st lands in the last column starts
		' six days earlier, so firstDay plus 35 is day 30, still inside the month, and six rows
		' are needed. A non-leap February starting in column one gives firstDay = Feb 1 and plus
		' 28 = Mar 1, so four rows.
		If firstDay.AddDays(35).Month = _anchorDate2.Month Then
			_visibleWeekCount = 6
		ElseIf (_anchorDate2.Month = 2 And firstDay.Month = 2) And firstDay.AddDays(28).Month = 3 Then
			_visibleWeekCount = 4
		Else
			_visibleWeekCount = 5
		End If

		If CBool(AppState.ReadSetting("Calendar", "ShowWeekNumbers", "1")) Then
			' The week-number strip sits left of the grid and is 10 pixels wider than the header
			' band; it is 0 when the setting is off.
			weekNumberWidth = _layout.Minor + 10
		End If


		If onScreen Then
			_gridTop = 0
			_gridLeft = weekNumberWidth
			_gridHeight = CalendarCanvas.Height
			_dayLabelWidth = CalendarCanvas.Width - _gridLeft
			' Rows share the height left below the header. For example, 622 pixels, Minor 22 and 5
			' weeks give 120-pixel rows.
			_rowHeight = CSng((_gridHeight - _gridTop - _layout.Minor) / _visibleWeekCount)
			_columnWidth = CSng(_dayLabelWidth / 7)
		Else
			printLayout = My.MyApplication.FormInstances.WorkHours
			'Height (section/page) for calendar block = control.height / row = 8
			_rowHeight = CSng(((printLayout.TableHeight / printLayout.CellPadding) - _layout.Minor - HeaderHeight - 10) / _visibleWeekCount)
			'Drawing height for calendar
			_gridHeight = CInt(_rowHeight * _visibleWeekCount + _layout.Minor)
			'Width (section/page) for calendar block = control.width / column = 8
			_columnWidth = CSng(((printLayout.TableWidth / printLayout.ColumnsPerRow) - 8 - weekNumberWidth) / 7)
			'Drawing width for calendar
			_dayLabelWidth = CInt(_columnWidth * 7)

			' Turns the 1-based SlotIndex into a 1-based position on the page; a remainder of 0
			' means the last slot. With 3 columns and 4 rows, slot 14 gives position 2.
			slot = CShort(printLayout.SlotIndex Mod (printLayout.ColumnsPerRow * printLayout.CellPadding))
			If slot = 0 Then slot = CShort(printLayout.ColumnsPerRow * printLayout.CellPadding)
			' Page row index = ceiling(position / ColumnsPerRow) - 1. For position 2 this is
			' (2+2)\3 - 1 = 0, the top row.
			_gridTop = printLayout.TableTop + ((slot + printLayout.ColumnsPerRow - 1) \ printLayout.ColumnsPerRow - 1) * (_gridHeight + HeaderHeight + 10)
			' Zero-based column: slot 14 Mod 3 - 1 = 1, the middle column; a remainder of 0 maps
			' to the last column.
			slot = CShort(printLayout.SlotIndex Mod printLayout.ColumnsPerRow) - 1
			If slot = -1 Then slot = CShort(printLayout.ColumnsPerRow - 1)
			_gridLeft = printLayout.TableLeft + slot * (_dayLabelWidth + 8 + weekNumberWidth) + weekNumberWidth
		End If

		centerFormat = New StringFormat

		centerFormat.Alignment = System.Drawing.StringAlignment.Center
		centerFormat.LineAlignment = System.Drawing.StringAlignment.Center


		If onScreen Then
			g.Clear(SystemColors.Window)

		Else

			'draw title
			DayFont = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(DayFont, True)
			DayFont = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(DayFont, DayFont.Size + 2)
			titleHeight = CInt(g.MeasureString("A", DayFont).Height)
			cellRect.Y = _gridTop
			cellRect.Height = titleHeight
			cellRect.X = _gridLeft
			cellRect.Width = _dayLabelWidth
			g.DrawString(SelectedDate.ToString("y"), DayFont, _textBrush, cellRect, centerFormat)
			' On paper the grid starts one pixel below the month title, and the font is restored
			' to its previous weight and size.
			_gridTop = _gridTop + titleHeight + 1
			DayFont = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(DayFont, False)
			DayFont = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(DayFont, DayFont.Size - 2)

		End If

		'draw calendar border
		If onScreen = False Then
			g.DrawRectangle(_gridPen, CInt(_gridLeft), CInt(_gridTop), _dayLabelWidth, CInt(_gridHeight))
		End If

		' The header band spans the full grid width plus one pixel so the shading meets the right
		' edge.
		g.FillRectangle(_buttonGroupBrush, _gridLeft, _gridTop, _dayLabelWidth + 1, _layout.Minor)

		' The line at column 0 is drawn only when a week-number strip lies to its left.
		For col = If(weekNumberWidth <> 0, CShort(0), CShort(1)) To 6
			g.DrawLine(_gridPen, CSng(_gridLeft + col * _columnWidth), CSng(_gridTop), CSng(_gridLeft + col * _columnWidth), _gridTop + _gridHeight)
		Next

		For col = 0 To 6
			weekdayIndex = AppState.WeekStartDay - 1 + col

			If weekdayIndex > 6 Then weekdayIndex = weekdayIndex - 7

			cellRect.X = _gridLeft + 1 + col * _columnWidth
			cellRect.Y = _gridTop
			cellRect.Width = _columnWidth - 2
			cellRect.Height = _layout.Minor


			g.DrawString(AppState.GetWeekdayName(CShort(col + 1), _hideLunarDates, g, DayFont, CShort(_columnWidth)), DayFont, _textBrush, cellRect, centerFormat)
		Next

		' Lunar labels appear only for the two Chinese language codes, when lunar dates are not
		' hidden and LunarMode is non-zero.
		If _hideLunarDates = False And (AppState.LanguageCode = "chs" Or AppState.LanguageCode = "cht") Then
			If AppState.LunarMode <> 0 Then showLunar = True
		End If

		' From here to the end, any run-time error skips its statement and drawing continues.
		On Error Resume Next
		' Column (1 to 7) of the 1st of SelectedDate's month, counted from the configured week
		' start.
		firstWeekday = CShort(Weekday(DateSerial(yearValue, monthValue, 1), CType(AppState.WeekStartDay, FirstDayOfWeek)))

		daysInMonth = AppState.MhtBuilder.DaysInMonth(SelectedDate, 0, 0)

		If skipLoad = False Then
			' With adjacent days, all 42 cells are loaded from firstDay. Otherwise only the
			' month's own days are loaded, starting from the date DateInSameMonth returns.
			If _showAdjacentDays = True Then
				loadStart = firstDay
				loadCount = 42
			Else
				loadStart = AppState.MhtBuilder.DateInSameMonth(_anchorDate2, 1)
				loadCount = daysInMonth
			End If
			AppState.EventList.LoadCalendarTasks(loadStart, CShort(loadCount), False)
			AppState.TaskList.LoadCalendarTasks(loadStart, CShort(loadCount))
			AppState.ReminderList.LoadCalendarTasks(loadStart, CShort(loadCount), False)
			AppState.NoteList.LoadCalendarTasks(loadStart, CShort(loadCount))
		End If

		Dim rightFormat As StringFormat = New StringFormat
		rightFormat.Alignment = System.Drawing.StringAlignment.Far
		rightFormat.LineAlignment = StringAlignment.Center

		leftFormat = New StringFormat
		leftFormat.LineAlignment = StringAlignment.Center

		Dim taskFilter As String
		' The filter built here is reused for every cell when deciding whether a day gets a bold
		' number.
		AppState.AppointmentIndex.AppendFilters(taskFilter)

		disabledBrush = New SolidBrush(Ribbon.Renderer.ColorTable.RibbonDisabledText)

		For row = 0 To _visibleWeekCount - 1
			For col = 0 To 6
				cellNumber = CShort(row * 7 + col + 1)
				' Maps cell to day of month. For example, firstWeekday 4 gives cell 1 a value of
				' -2 and cell 4 a value of 1.
				dayNumber = CShort(cellNumber - firstWeekday + 1)

				' And binds tighter than Or, so a cell is drawn when its day is within the month
				' or when adjacent days are shown.
				If dayNumber > 0 And dayNumber <= daysInMonth Or _showAdjacentDays = True Then

				Else
					Continue For
				End If

				weekdayIndex = AppState.WeekStartDay - 1 + col
				If weekdayIndex > 6 Then
					weekdayIndex = weekdayIndex - 7
				End If

				' Cells from another month than the anchor are shaded with the header colour and
				' use the disabled text colour.
				If _showAdjacentDays = True And Month(firstDay.AddDays(cellNumber - 1)) <> Month(_anchorDate2) Then
					g.FillRectangle(_buttonGroupBrush, CSng((_gridLeft + col * _columnWidth + 1)), CSng(_gridTop + _layout.Minor + row * _rowHeight + 1), CSng(_columnWidth - 2), CSng((_rowHeight - 2)))
					dayBrush = disabledBrush
				Else
					dayBrush = _textBrush
				End If

				If AppState.CurrentView <> 7 Then
					' A day number is bold when GetTaskIdsForDate returns a non-empty string for
					' that date; view 7 leaves the weight unchanged.
					DayFont = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(DayFont, AppState.AppointmentIndex.GetTaskIdsForDate(firstDay.AddDays(cellNumber - 1), taskFilter, Date.MinValue) <> "")
				End If

				'draw day of month
				dayTop = _gridTop + _layout.Minor + 4

				cellRect.X = _gridLeft + 4 + col * _columnWidth
				cellRect.Y = dayTop + row * _rowHeight
				cellRect.Width = _columnWidth - 8
				cellRect.Height = HeaderHeight + 2


				' The day number is right-aligned in a strip HeaderHeight + 2 high, 4 pixels below
				' the header band; the lunar label shares this strip on the left.
				g.DrawString(Day(firstDay.AddDays(cellNumber - 1)), DayFont, dayBrush, cellRect, rightFormat)


				If showLunar Then
					lunarText = GetLunarLabel(firstDay.AddDays(cellNumber - 1))
					isHoliday = False

					If AppState.LunarMode = 1 Then
						' In LunarMode 1, a label that contains none of these five resource
						' strings is drawn in green.
						If InStr(lunarText, ResourceStrings.GetText(42000)) = 0 And InStr(lunarText, ResourceStrings.GetText(42001)) = 0 And InStr(lunarText, ResourceStrings.GetText(42003)) = 0 And InStr(lunarText, ResourceStrings.GetText(30346)) = 0 And InStr(lunarText, ResourceStrings.GetText(20318)) = 0 Then
							isHoliday = True
						End If
					End If

					g.DrawString(lunarText, DayFont, IIf(isHoliday, System.Drawing.Brushes.Green, dayBrush), cellRect, leftFormat)
				End If


				'draw red box if today
				If firstDay.AddDays(cellNumber - 1) = Today Then
					If showAppointments Then
						' The red box is inset by one pixel when appointments are drawn.
						boxOffset = 1
					End If
					Using todayPen As New Pen(System.Drawing.Color.Red)
						g.DrawRectangle(todayPen, _gridLeft + col * _columnWidth + boxOffset, _gridTop + row * _rowHeight + _layout.Minor + boxOffset, _columnWidth - boxOffset, _rowHeight - boxOffset - 1)
					End Using
				End If
			Next
		Next


		'draw appointments of each day
		For row = 0 To _visibleWeekCount - 1
			For col = 0 To 6
				cellNumber = CShort(row * 7 + col + 1)


				If _hideLunarDates = False Then
					If showAppointments = True Then
						' Appointments are drawn in a second pass, after all cells are painted,
						' and only for dates between CalStart and CalEnd.
						If (firstDay.AddDays(cellNumber - 1) >= AppState.CalendarView.CalStart And firstDay.AddDays(cellNumber - 1) <= AppState.CalendarView.CalEnd) = True Then
							DrawDayAppointments(g, firstDay.AddDays(cellNumber - 1), False)
						End If
					End If
				End If
			Next
		Next

		'draw grid row lines
		If _hideLunarDates = False Then

			If weekNumberWidth <> 0 Then
				lineStartX = CInt(_gridLeft - weekNumberWidth)
			Else
				lineStartX = _gridLeft
			End If

			' Each line marks the top of a row, starting at the bottom of the header, and extends
			' left over the week-number strip.
			For col = 0 To _visibleWeekCount - 1
				g.DrawLine(_gridPen, lineStartX, _gridTop + _layout.Minor + col * _rowHeight, _gridLeft + _dayLabelWidth, _gridTop + _layout.Minor + col * _rowHeight)
			Next
		End If

		If weekNumberWidth <> 0 Then
			'draw week number
			g.RotateTransform(-90)

			For row = 0 To _visibleWeekCount - 1
				' After a -90 degree rotation, screen y maps to negative x. So X is minus the
				' bottom edge of the row, Y is the left edge of the strip, and the text runs
				' upward along the row.
				cellRect.X = -(_rowHeight * (row + 1) + _gridTop + _layout.Minor)
				cellRect.Y = _gridLeft - weekNumberWidth
				cellRect.Height = weekNumberWidth
				cellRect.Width = _rowHeight

				' The week number is taken from the first date of each row, with week 1 being the
				' week containing 1 January.
				g.DrawString(ResourceStrings.FormatText(30247, DatePart(DateInterval.WeekOfYear, firstDay.AddDays(row * 7), CType(AppState.WeekStartDay, FirstDayOfWeek), FirstWeekOfYear.Jan1), "", ""), DayFont, _textBrush, cellRect, centerFormat)
			Next

			' Undoes the rotation so later drawing on the same Graphics is not turned.
			g.RotateTransform(90)
		End If

		disabledBrush.Dispose()
		leftFormat.Dispose()
		rightFormat.Dispose()
		centerFormat.Dispose()

		' Only screen draws update the selection, the title and the status text, which shows the
		' anchor month rather than SelectedDate.
		If onScreen Then
			SyncSelectedDate(SelectedDate, 0)
			UpdateTitle()

			StatusLabel2.Text = _anchorDate2.ToString("y")
		End If
	End Sub

#End Region
End Class
End Namespace

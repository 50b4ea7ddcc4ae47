' Runs the main form's periodic checks and several of its menu and button handlers. The timer
' handler enforces demo and licence limits and keeps a per-machine run count in the info database.
' It also refreshes the day's data when the date changes, starts scheduled mail checks, downloads
' news once on a background thread, and redraws the calendar when today is in view. The other
' handlers share form fields. dateTime_0 is the shown date and bool_9 or bool_8 select the day or
' week view. int_2, int_3 and dateTime_2 describe a dragged calendar item, and treeNode_0 and
' treeNode_1 are the drop target and the dragged folder.
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
	Inherits Divelements.SandRibbon.RibbonForm
	Implements System.Windows.Forms.IMessageFilter

	''' <summary>
	''' When set, the timer skips redrawing the calendar image, even if today is in view.
	''' </summary>
	Dim bool_16 As Boolean
	''' <summary>
	''' Time of the last automatic mail check. Its default value makes the first eligible tick check
	''' at once.
	''' </summary>
	Public dateTime_5 As Date
	''' <summary>
	''' Set when a limit check fails. The next tick closes the form, so the close happens after the
	''' message box the failing tick showed.
	''' </summary>
	Private bool_20 As Boolean

	''' <summary>
	''' The Static locals keep their values across ticks, so the machine code, the remembered run
	''' count and the last day seen persist for the whole session.
	''' </summary>
	Private Sub TimerCheck_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerCheck.Tick
		Dim bool_check As Boolean
		Dim string_multiple As String
		Dim o_CRC As New WinPIM15.CRC
		Static date_lastcheck As Date
		Static string_machinecode As String
		Static date_serialnumber As Date
		Static int_multiple_num As Integer
		Static date_activesheet As Date
		Static bool_newsloaded As Boolean

		' Until Class5.bool_15 is set, every tick does nothing.
		If Class5.bool_15 = False Then Exit Sub
		If bool_20 = True Then
			Me.Close()
			Exit Sub
		End If
		' DateDiff counts minute boundaries crossed, so this is true only when exactly one
		' boundary passed since the previous tick. On the first tick date_lastcheck is still its
		' default, so the difference is far larger and this is false.
		Dim bool_min As Boolean = (Math.Abs(DateAndTime.DateDiff(DateInterval.Minute, date_lastcheck, DateAndTime.Now)) = 1)
		date_lastcheck = DateAndTime.Now
		' check to see if in demo version...
		Static int_DemoDisplay As Integer = -1
		If Class5.bool_0 = True Then
			' In this branch the counter is read once, with -1 as the "not yet read" marker, from
			' the CompanyName column of row 1.
			If int_DemoDisplay = -1 Then int_DemoDisplay = CInt(Val(Class5.common_0.InfoDB.Query("select CompanyName from main where ROWID=1")))
		Else
			' Both fields arrive in one string separated by Chr(1). The second field holds
			' comma-separated pairs of machine code and count, for example "A1B2,5,C3D4,2".
			Dim string_count As String = Class5.common_0.InfoDB.Query("select CompanyName,BusinessAddressCountry from main where ROWID=1")
			If string_count <> "" Then
				Dim line() As String = Split(string_count, CStr(Chr(1)))
				int_DemoDisplay = CInt(Val(line(0))) '2014.11.17
				string_multiple = line(1)
			End If
			' UBound being 0 means exactly one process with this name is running, so the count is
			' kept only while a single instance runs.
			If (Class5.string_0 <> "") And UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) = 0 Then
				' The machine code is computed once per session. A registry value (with a fallback
				' name) plus the licence date formatted as YYMMDD is hashed with CRC, and the hex
				' of that becomes the code.
				If string_machinecode = "" Then
					If date_serialnumber = Nothing Then date_serialnumber = method_378()
					string_machinecode = Class5.smethod_1("CyveRo", "Register6", "Name75", "")
					If string_machinecode = "" Then string_machinecode = Class5.smethod_1("CyveRo", "Register6", "Name71", "")
					Dim byte_0() As Byte = System.Text.Encoding.Unicode.GetBytes(string_machinecode & VB6.Format(date_serialnumber, "YYMMDD"))
					o_CRC.CalculateBytes(byte_0)
					string_machinecode = Hex(o_CRC.Value)
				End If
				Dim string_array() As String = Split(string_multiple, ",")
				Dim int_array As Short
				' Only the even positions hold machine codes. On a match, int_array is left
				' pointing at the code, and its count sits at int_array + 1.
				For int_array = 0 To UBound(string_array) Step 2
					If string_machinecode = string_array(int_array) Then GoTo goshow
				Next
				' When nothing matched, the loop leaves int_array past UBound. The test at
				' gonext_show relies on this to append a new pair.
				GoTo gonext_show
				goshow:
				string_array(int_array + 1) = Val(string_array(int_array + 1)) + 1
				' int_multiple_num is the count this session saw on its previous tick. If the
				' stored count grew by more than the smethod_119 limit, increments came from
				' elsewhere. Example: remembered 10, now 12 after this tick's increment, limit 1,
				' so 2 > 1 trips the warning.
				If string_array(int_array + 1) - int_multiple_num > Class5.smethod_119() Then
					If date_lastcheck <> Nothing Then
						If bool_min And Not (Class5.short_0 = 1) Then
							int_22 = 260
							MsgBox(ResourceStrings.GetString(30405), 48 + 16384)
							bool_20 = True
							Exit Sub
						End If
					End If
				End If
				' Remember the count just written, for the next tick's comparison.
				int_multiple_num = CInt(string_array(int_array + 1))
				gonext_show:
				If int_array <= UBound(string_array) Then
					' A matched pair was updated in place, so the array is joined back. Otherwise
					' this machine is appended with count 0.
					string_multiple = Join(string_array, ",")
				Else
					If string_multiple <> "" Then string_multiple &= ","
					string_multiple &= string_machinecode & "," & CStr(0)
				End If
				' Quotes are doubled because the value is placed inside a SQL string literal.
				string_multiple = Replace(string_multiple, "'", "''")
				Class5.common_0.InfoDB.Execute("update main set BusinessAddressCountry='" & string_multiple & "' where ROWID=1", False) '2015.04.09
			End If
		End If

		' Rnd falls strictly between 0.3 and 0.7 on about 40% of ticks, so the checks below run
		' only on a random share of ticks.
		Randomize()
		Dim single_Evaluation As Single
		single_Evaluation = Rnd()
		If single_Evaluation > 0.3 And single_Evaluation < 0.7 Then
			If Class5.string_0 = "" Then
				' Without registration, the evaluation dialog appears when the counter exceeds 30,
				' bool_2 is off and the dialog is not already open.
				If int_DemoDisplay > 30 And Not Class5.bool_2 AndAlso Not My.Forms.FrmEvaluation.Visible Then
					My.Forms.FrmEvaluation.blnLogout = True
					My.Forms.FrmEvaluation.ShowDialog()
				End If
			Else
				' A licence period is added to the licence date. It is 100 years up to the first
				' cutoff, 2 years before the second, and 1 year after that. If the result is still
				' earlier than date_0, the stored serial is cleared, the user is offered
				' smethod_16 and the form closes next tick.
				date_serialnumber = method_378()
				Dim date_0 As New Date(635850432000000000)
				Dim int_Year As Integer
				If date_serialnumber <= #7/6/2005# Then
					int_Year = 100
				ElseIf date_serialnumber < #8/3/2015# Then
					int_Year = 2
				Else
					int_Year = 1
				End If
				date_serialnumber = date_serialnumber.AddYears(int_Year)
				If date_serialnumber < date_0 Then bool_check = True
				If bool_check Then
					Class5.smethod_2("CyveRo", "Register6", "SN11", "")
					If MsgBox(ResourceStrings.FormatString(30244, CStr(date_serialnumber), "", ""), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
						Class5.smethod_16(Me)
					End If
					bool_20 = True
					Exit Sub
				End If
			End If
		End If

		' The first tick only records today. Later ticks call method_203 once each time the
		' calendar day changes.
		If date_activesheet <> Nothing Then
			If date_activesheet <> Today Then
				date_activesheet = Today
				method_203()
			End If
		Else
			date_activesheet = Today
		End If

		' Any nonzero Reminder setting shows this message on every tick that reaches here.
		If Val(Class5.smethod_86("Setting", "Reminder", 0)) Then MsgBox(ResourceStrings.GetString(30220), 16, Nothing)

		' The check runs when the CheckMail setting is on and at least the configured interval has
		' passed (30 minutes by default). The timestamp is reset even if send/receive is busy, so
		' a skipped check waits a full interval.
		If CBool(Class5.smethod_86("Mail", "CheckMail", 0)) AndAlso DateAndTime.DateDiff(DateInterval.Minute, dateTime_5, DateAndTime.Now) >= Class5.smethod_86("Mail", "CheckMailInernal", 30) Then
			dateTime_5 = DateAndTime.Now
			If Not My.Forms.FrmSendReceive.bBusy Then method_276("*", True, True, True)
		End If

		If Not bool_newsloaded Then
			' The news download is started once per session, on its own thread so the timer is not
			' blocked by the network.
			Dim thread_news As New System.Threading.Thread(AddressOf method_377)
			thread_news.Start()
			bool_newsloaded = True
		End If

		If Not bool_16 Then
			If bool_13 Then
				If Not graphics_0 Is Nothing Then
					' The redraw passes MinValue dates and happens only when today falls in the
					' shown period, so the today marking stays current.
					If method_376() Then
						method_247(graphics_0, Date.MinValue, Date.MinValue, True, 0)
						picCal.Image = bitmap_0
					End If
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Tells whether Today lies in the shown period. The day view compares dates. The month view
	''' compares "yyyymm" text, so any two days of the same month match.
	''' </summary>
	Private Function method_376() As Boolean
		If bool_9 Then
			Return dateTime_0 = Today
		ElseIf Not bool_8 Then
			Return VB6.Format(dateTime_0, "yyyymm") = VB6.Format(Today, "yyyymm")
		Else
			' This steps back to the first day of the week set by Class5.WeekStartDay. If dateTime_0 is
			' the 3rd weekday, it goes back 2 days and the range covers 7 days.
			Dim date_0 As Date = dateTime_0.AddDays(-(Weekday(dateTime_0, Class5.WeekStartDay) - 1))
			Return Today >= date_0 And Today <= date_0.AddDays(6)
		End If
	End Function
	Private Sub method_377()
		' Runs on the worker thread started by the timer. Errors are ignored, so a failed download
		' never reaches the UI.
		On Error Resume Next
		Dim string_news As String
		Dim mywclient As System.Net.WebClient
		mywclient = New System.Net.WebClient()
		' The address comes from the NewsUrl setting, with a built-in default.
		string_news = mywclient.DownloadString(Class5.smethod_1("WinPIM", "Setting", "NewsUrl", "http://news.example/news.xml"))
		' Line breaks are removed before the text is stored under Setting/News.
		string_news = Replace(string_news, vbCrLf, "")
		Class5.smethod_87("Setting", "News", string_news)
	End Sub
	''' <summary>
	''' Reads the licence date. If the licence file exists, its first 8 bytes are copied straight
	''' into a Date. A read failure clears Class5.bool_19 and returns the default date.
	''' </summary>
	Private Function method_378() As Date
		Dim ret_date As Date
		Dim lpString As String = Class5.string_29 & "wpwlic.wp7"
		If Class5.FileExists(lpString) Then
			Dim inByteArray() As Byte
			Try
				inByteArray = File.ReadAllBytes(lpString)
			Catch ex As Exception
				Class5.bool_19 = False
				Return CDate(Nothing)
			End Try
			Class5.common_0.CopyMemory(ret_date, inByteArray, 8)
			Return ret_date
		Else
			Dim myregister_licensekey = Class5.smethod_1("CyveRo", "Register6", "SN11", "")
			' Without the file, the first four characters of the SN11 registry value are read as a
			' hex day count after a fixed base date. For example, "000A" gives base plus 10 days.
			Return CDate(DateAdd(DateInterval.Day, Val("&H" & Microsoft.VisualBasic.Left(myregister_licensekey, 4)), #6/28/1998#))
		End If
	End Function
    Private Sub mFolderEmpty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFolderEmpty.Click
        Dim tab As String = Class5.smethod_51(lvMail)
        ' Deletes everything in the folder shown in lvMail. The list is cleared only if the delete
        ' reports success.
        If Class5.mailModule.Delete(tab, -1, "") Then
            lvMail.Items.Clear()
        End If
    End Sub
    Private Sub Popup_12_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_12.BeforePopup
        RebuildRibbonPopup(sender)
        Class5.smethod_80(Popup_12)
    End Sub

    Private Sub MenuItem_61_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_61.Activate
        mMailModuleNew_Click(sender, e)
    End Sub
    Private Sub mnuTimeCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTimeCopy.Click
        ' The appointment int_9 is loaded into the buffer first. Field 1 of that buffer supplies
        ' the date the copy starts from.
        Class5.dbappointment_0.GetBuffer(int_9)
        Dim date_0 As Date = Class5.dbappointment_0.GetBufferField(1)
        Class5.calendarModule.CopyAppointmentTo(int_9, date_0)
    End Sub
    Private Sub mnuTimeMove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTimeMove.Click
        Class5.dbappointment_0.GetBuffer(int_9)
        ' Appointments of a calendar with a URL cannot be moved, so the user is warned instead.
        If Class5.calendarModule.HasUrl Then
            MsgBox(ResourceStrings.GetString(50149), 48, Nothing)
        Else
            Dim date_0 As Date = Class5.dbappointment_0.GetBufferField(1)
            Class5.calendarModule.MoveAppointment(date_0, int_9, dateTime_0)
        End If
    End Sub
    Private Sub mnuTimeToday_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTimeToday.Click
        method_355(Today.Date)
    End Sub
    Private Sub mnuTimeGoto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTimeGoto.Click
        RibbonChunk_6_ShowFurtherOptions(sender, e)
    End Sub
    Private Sub mFolderIMAP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mFolderIMAP.Click
        Dim int_account As Integer
        ' The account number is parsed out of the selected node's name. The IMAP folder list is
        ' then refreshed, and the tree is rebuilt for that account.
        Class5.ParseItemId(tvMail.SelectedNode.Name, int_account)
        Class5.dbmail_0.IMAPFolders(int_account)
        method_26(CShort(int_account), "")
    End Sub
    Private Sub bMonthNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bMonthNext.Click
        ' GoPrev negates its argument, so -1 moves forward: +1 day, +7 days or +1 month,
        ' depending on the view.
        GoPrev(-1)
    End Sub
    ''' <summary>
    ''' A positive int_25 steps back and a negative one steps forward. The day view redraws either
    ''' the list (method_262) or the graphic view (method_239) depending on bool_13. The month step
    ''' uses DateAdd, which clamps to the shorter month's last day, so the 31st moved back one month
    ''' lands on the 30th or earlier.
    ''' </summary>
    Private Sub GoPrev(ByVal int_25 As Integer)
        If bool_9 Then '2007.02.07
            dateTime_0 = dateTime_0.AddDays(-1 * int_25) '2007.02.07
            If Not bool_13 Then
                method_262(dateTime_0, 0)
            Else
                method_239(graphics_0, True, dateTime_0)
            End If
        ElseIf bool_8 Then
            dateTime_0 = dateTime_0.AddDays(-7 * int_25)
            method_292(graphics_0, True, True)
        Else
            dateTime_0 = DateAdd(DateInterval.Month, -1 * int_25, dateTime_0)
            method_298()
        End If
    End Sub
    Private Sub bMonthPre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bMonthPre.Click
        GoPrev(1)   '2007.11.25
    End Sub
    Private Sub Button_25_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_25.Activate
        If Class5.IsReadOnlyMode() Then Exit Sub
        ' Cycles through schemes 0 to 3, so after 3 it wraps to 0. The choice is saved and the
        ' brushes are rebuilt.
        If (RibbonManager_0.Renderer.ColorScheme >= 3) Then
            RibbonManager_0.Renderer.ColorScheme = 0
        Else
            RibbonManager_0.Renderer.ColorScheme += 1
        End If
        Class5.smethod_87("Setting", "ColorScheme", RibbonManager_0.Renderer.ColorScheme)
        ChangeColorScheme()
    End Sub
    ''' <summary>
    ''' The old brushes and pen are disposed before new ones are made from the current scheme, so
    ''' each scheme change releases the previous GDI objects.
    ''' </summary>
    Private Sub ChangeColorScheme()
        If Not solidBrush_0 Is Nothing Then solidBrush_0.Dispose()
        If Not solidBrush_1 Is Nothing Then solidBrush_1.Dispose()
        If Not solidBrush_2 Is Nothing Then solidBrush_2.Dispose()
        If Not solidBrush_3 Is Nothing Then solidBrush_3.Dispose()
        If Not pen_0 Is Nothing Then pen_0.Dispose()
        solidBrush_0 = New SolidBrush(RibbonManager_0.Renderer.ColorTable.PopupText)
        solidBrush_1 = New SolidBrush(RibbonManager_0.Renderer.ColorTable.HighlightColor)
        solidBrush_2 = New SolidBrush(RibbonManager_0.Renderer.ColorTable.ButtonGroupBackground)
        solidBrush_3 = New SolidBrush(SystemColors.Window)
        PanelClient.BackColor = RibbonManager_0.Renderer.ColorTable.RibbonChunkTextArea1
        pen_0 = New Pen(RibbonManager_0.Renderer.ColorTable.ButtonGroupEdge2)
        dpNav.TitleBackColor = RibbonManager_0.Renderer.ColorTable.ButtonGroupEdge2

        bMonthPre.FlatAppearance.MouseOverBackColor = RibbonManager_0.Renderer.ColorTable.HighlightColor
        bMonthPre.FlatAppearance.MouseDownBackColor = RibbonManager_0.Renderer.ColorTable.RibbonChunkPushed
        bMonthNext.FlatAppearance.MouseOverBackColor = RibbonManager_0.Renderer.ColorTable.HighlightColor
        bMonthNext.FlatAppearance.MouseDownBackColor = RibbonManager_0.Renderer.ColorTable.RibbonChunkPushed
        lblToday.ForeColor = RibbonManager_0.Renderer.ColorTable.RibbonText
        lblMonth.ForeColor = RibbonManager_0.Renderer.ColorTable.RibbonText
        '2013.10.20
        Hyperlink_0.ForeColor = RibbonManager_0.Renderer.ColorTable.StatusBarText
    End Sub
    Private Sub FieldsMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FieldsMenu.Opening
        If Not Class5.gclass0_0 Is Nothing Then
            ' Field selection applies only to the details view. Other list layouts cancel the
            ' menu.
            If Class5.gclass0_0.View <> View.Details Then e.Cancel = True
        End If
        ' A numeric caption means the menu texts are still resource ids, so the strings are loaded
        ' first.
        If IsNumeric(mFields.Text) Then Class5.common_0.ResourceLoadMenuStrings(FieldsMenu)
        If Class5.CurrentView < 6 Then
            ' In views below 6, the menu is suppressed for the Recent and search nodes and for the
            ' large-icon layout.
            If lvListView.Visible And (tvTreeView.SelectedNode.Name = "Recent" Or tvTreeView.SelectedNode.Name = "search") Or lvListView.View = View.LargeIcon Then e.Cancel = True
        End If
        Dim rect_0 As WindowPlacement
        Dim point_0 As CursorPosition
        ' GetCursorPos gives screen coordinates, which are converted to list view coordinates
        ' below.
        GetCursorPos(point_0) '2013.12.20
        If Class5.gclass0_0 Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If
        ' The cursor Y relative to the top of the list view.
        Dim y As Integer = Class5.gclass0_0.PointToClient(New Point(point_0.Columns, point_0.Rows)).Y
        Dim int_5 As Integer = Class5.SendMessageA_1(Class5.gclass0_0.Handle, &H101F, 0, 0) 'LVM_GETHEADER
        If int_5 <> 0 Then
            ' When the list has a separate header window, its screen rectangle supplies the header
            ' extent.
            GetWindowRect(int_5, rect_0)
        End If
        ' A header that is no window of its own (no handle comes back) ends where the first row
        ' shown begins; a list without rows is all header.
        If int_5 = 0 And Not e.Cancel Then rect_0.Height = If(Class5.gclass0_0.TopItem Is Nothing, Class5.gclass0_0.Height, Class5.gclass0_0.TopItem.Bounds.Top)
        ' The menu opens only over the column header.
        If y >= (rect_0.Height - rect_0.Top) Then
            e.Cancel = True
        End If
    End Sub
    Private Sub mFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mFields.Click
        If Class5.CurrentView <= 6 Then
            Dim treeNode_2 As TreeNode = tvTreeView.SelectedNode
            Dim int_23 As Integer, int_24 As Integer
            ' Views up to 6 edit the columns of the selected contact group. The root group (Tag 1)
            ' is queried differently and always gets int_24 = 0.
            Class5.dbcontact_0.GetGroupInfo(treeNode_2.Tag, int_23, int_24, treeNode_2.Tag <> 1)
            If treeNode_2.Tag = 1 Then int_24 = 0
            method_104(treeNode_2.Tag, StripCount(treeNode_2.Text), StripCount(treeNode_2.FullPath), int_24, int_23, True)
            treeNode_2 = Nothing
        Else
            Dim frmFields_1 As New frmFields
            frmFields_1.ShowDialog()
            ' bool_0 reports that the dialog changed fields. In the mail view (13), the columns
            ' are cleared and the selected folder is re-selected so they are rebuilt.
            If frmFields_1.bool_0 Then
                Select Case Class5.CurrentView
                    Case 13
                        Me.lvMail.Columns.Clear()
                        method_159(tvMail, New TreeViewEventArgs(tvMail.SelectedNode))
                End Select
            End If
            frmFields_1.Dispose()
        End If
    End Sub

    Private Sub method_381(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles DragMenu.Closed
        ' Closing the drag menu always clears the drop target highlight, whichever item was
        ' chosen.
        ClearDropTarget()
    End Sub
    '2005.07.26
    Private Sub method_382(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DragMenu.Opening
        If Class5.CurrentView = 7 Then
            ' In calendar view 7, only appointments (int_3 = 1) keep the drop time. Other items
            ' are moved to the whole day, and only appointments offer Copy.
            If int_3 <> 1 Then
                dateTime_2 = dateTime_2.Date
            End If
            mnuDragMove.Text = ResourceStrings.FormatString(11100, CStr(dateTime_2), "", "")
            mnuDragCopy.Text = ResourceStrings.FormatString(11101, CStr(dateTime_2), "", "")
            mnuDragMap.Visible = False
            mnuDragCopy.Visible = int_3 = 1
            mnuDragMove.Visible = True
            mnuDragAdd.Visible = False
            mnuDragDel.Visible = False
        Else
            Dim string_0_name As String = StripCount(treeNode_0.Text)
            mnuDragMove.Text = ResourceStrings.FormatString(11100, string_0_name, "", "")
            mnuDragCopy.Text = ResourceStrings.FormatString(11101, string_0_name, "", "")
            mnuDragMap.Text = ResourceStrings.FormatString(11106, string_0_name, "", "")
            mnuDragAdd.Text = ResourceStrings.FormatString(11104, string_0_name, "", "")
            mnuDragDel.Text = ResourceStrings.FormatString(11105, string_0_name, "", "")
            ' In view 11 with a drop target named "T_*", only Add and Delete are offered.
            ' Otherwise Map and Copy show only when the item list has focus, excluding mail and
            ' the calendar.
            If Not (Class5.CurrentView = 11 And treeNode_0.Name Like "T_*") Then
                mnuDragMap.Visible = Class5.gclass0_0.Focused And Class5.CurrentView <> 13 And (Class5.CurrentView <> 7)
                mnuDragCopy.Visible = Class5.gclass0_0.Focused And Class5.CurrentView < 7
                mnuDragMove.Visible = True
                mnuDragAdd.Visible = False
                mnuDragDel.Visible = False
            Else
                mnuDragMap.Visible = False
                mnuDragCopy.Visible = False
                mnuDragMove.Visible = False
                mnuDragAdd.Visible = True
                mnuDragDel.Visible = True
            End If
        End If
    End Sub
    Private Sub mnuDragMove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDragMove.Click

        ' In the calendar view, int_3 picks the item kind: 1 appointment, 5 note, 3 mail, 4
        ' contact task. Each is given dateTime_2 as its new date.
        If Class5.CurrentView = 7 Then
            Select Case int_3
                Case 1
                    Class5.dbappointment_0.GetBuffer(int_2)
                    If Class5.calendarModule.HasUrl Then
                        MsgBox(ResourceStrings.GetString(50149), MsgBoxStyle.Exclamation, Nothing)
                    Else
                        ' The last argument is true only in the graphic view when the drop time is
                        ' exactly midnight.
                        Class5.calendarModule.MoveAppointment(int_2, dateTime_2, dateTime_0, bool_13 And dateTime_2.TimeOfDay.TotalMinutes = 0)
                    End If
                Case 5
                    Class5.dbnote_0.Execute("update main set Date='" & Class5.FormatDbDate(dateTime_2, False) & "' where rowid=" & int_2, False)
                    method_203()
                Case 3
                    Class5.mailModule.LoadChildren(int_2)
                    ' If flag bit 2 is set, TaskTag 2 is kept. Otherwise the item becomes an
                    ' ordinary task with TaskTag 1. Contacts below follow the same rule.
                    If (Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Flag) And 2) > 0 Then  '2010.08.05
                        Class5.dbmail_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(dateTime_2, False) & "',TaskTag=2 where ROWID=" & int_2, True)
                    Else
                        Class5.dbmail_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(dateTime_2, False) & "',TaskTag=1 where ROWID=" & int_2, True)
                    End If
                    method_203()
                Case 4
                    Class5.contactModule.SelectTask(int_2)
                    If (Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FollowUpFlag) And 2) > 0 Then  '2010.08.05
                        Class5.dbcontact_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(dateTime_2, False) & "',TaskTag=2 where ROWID=" & int_2, True)
                    Else
                        Class5.dbcontact_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(dateTime_2, False) & "',TaskTag=1 where ROWID=" & int_2, True)
                    End If
                    method_203()
            End Select
            Exit Sub
        End If

        ' When the item list has focus, the selected items move to the target folder instead of
        ' the dragged tree folder.
        If Class5.gclass0_0.Focused Then
            method_383(treeNode_0.Tag)
            Exit Sub
        End If

        If Class5.CurrentView = 11 Then  'smemo
            Class5.dbnote_0.Move(treeNode_1.Tag, treeNode_0.Tag)
            Exit Sub
        End If

        If Class5.CurrentView <> 13 Then
            Class5.dbcontact_0.Move(treeNode_1.Tag, CInt(treeNode_0.Tag))
        Else
            Class5.dbmail_0.Move(treeNode_1.Tag, CInt(treeNode_0.Tag))
            '2014.12.29
            Dim string_name As String = treeNode_1.Name
            Dim int_23 As Integer = treeNode_1.Tag
            Dim string_text As String = treeNode_1.Text
            ' The moved mail folder is rebuilt under the target with the same name, text and tag.
            ' Its children are copied to an array and cleared before being added again, because a
            ' node can belong to only one collection.
            treeNode_1.Remove()
            Dim treeNode_temp As TreeNode = treeNode_0.Nodes.Add(string_name, string_text, "FOLDER", "FOLDER")
            treeNode_temp.Tag = CStr(int_23)
            Dim treeNode_children(treeNode_1.Nodes.Count - 1) As TreeNode
            treeNode_1.Nodes.CopyTo(treeNode_children, 0)
            treeNode_1.Nodes.Clear()
            treeNode_temp.Nodes.AddRange(treeNode_children)
            treeNode_0.Expand()
        End If
    End Sub
End Class
End Namespace

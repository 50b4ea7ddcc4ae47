' Handles the main form's task list: toggling check marks, setting follow-up dates and flag tags
' on mail and contact records, marking tasks done or not done, and moving tasks between outline
' levels. Change notifications from DBTask_0 are moved onto the UI thread and handled by action
' code, which inserts, refreshes or deletes list rows. Many steps share the task cursor of
' Class5.dbtask_0, so the pointer is set before fields are read or written. After a status change,
' method_227 decides between a full reload and updating only the focused item. Flag columns are
' updated in place through method_224.
Imports WinPIM15
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
	Inherits Divelements.SandRibbon.RibbonForm
	Implements System.Windows.Forms.IMessageFilter
	
	''' <summary>
	''' isChecked ends True only when the check subitem flips from CHECK_0 to CHECK_1; the other
	''' direction leaves it False.
	''' </summary>
	Private Sub method_221(ByRef item As System.Windows.Forms.ListViewItem)
		Dim isChecked As Boolean
		
		Dim column As Short = taskModule.GetCheckSubItemIndex
		' Text that matches neither marker is left unchanged and isChecked stays False, so the
		' branch below treats the row as unchecked.
		Select Case item.SubItems.Item(column).Text
			Case "" & ChrW(1) & "CHECK_1"
				item.SubItems.Item(column).Text = "" & ChrW(1) & "CHECK_0"
			Case "" & ChrW(1) & "CHECK_0"
				item.SubItems.Item(column).Text = "" & ChrW(1) & "CHECK_1"
				isChecked = True
		End Select
		' The row is selected before dispatch because method_226 works from the selected ids of
		' lvTask.
		Call SelectListItem(lvTask, item.Index)
		
		' Mail and contact rows have no task status, so they get today's date with tag index 0
		' switched on or off through method_223.
		If Not (item.Name Like "Mail_*" Or item.Name Like "Contact_*") Then
			If Not isChecked Then
				Call method_225(item)
			Else
				Call method_226()
			End If
		ElseIf Not isChecked Then 
			Call method_223(Today, 0, False, False)
		Else
			Call method_223(Today, 0, True, False)
		End If
	End Sub
	
	''' <summary>
	''' Writes TaskDate and TaskTag for record int_2. It uses the contact database when int_3 is 4,
	''' defers to method_223 in view 13, and otherwise uses the mail database.
	''' </summary>
	Private Sub method_222( _
			ByVal taskDate As Date, _
			ByVal tagIndex As Short, _
			ByVal tagOn As Boolean, _
			Optional ByVal clearTag As Boolean = False)
		Dim taskTag As Integer
		
		If int_3 = 4 Then
			' clearTag forces tag 0; otherwise mailModule.EncodeTag combines the index and the
			' on/off state.
			taskTag = IIf(clearTag, 0, mailModule.EncodeTag(tagIndex, tagOn))
			Call dbcontact_0.Execute( _
					"update main set TaskDate='" & FormatDbDate(taskDate, False) & "',TaskTag=" & taskTag _
					& " where ROWID=" & int_2, True)
			
			' Views below 7 get flag column 73 updated in place; other views are refreshed through
			' method_203.
			If CurrentView < 7 Then
				Call method_224(73, taskTag, taskDate)
			Else
				Call method_203()
			End If
		ElseIf CurrentView = 13 Then 
			' In view 13 the row comes from the focused mail item, not from int_2.
			Call method_223(taskDate, tagIndex, tagOn, clearTag)
		Else
			Call dbmail_0.Execute( _
					"update main set TaskDate='" & FormatDbDate(taskDate, False) & "',TaskTag=" & IIf(clearTag, 0, mailModule.EncodeTag(tagIndex, tagOn)) _
					& " where ROWID=" & int_2, True)
			
			Call method_203()
		End If
	End Sub
	
	''' <summary>
	''' Gets the row id from the focused item of the list for the current view. View 13 uses the
	''' lvMail Tag. Views 6 and below parse the lvListView item name, and the row is a contact.
	''' Other views use lvTask and count only Contact_ rows as contacts.
	''' </summary>
	Private Sub method_223( _
			ByVal taskDate As Date, _
			ByVal tagIndex As Short, _
			ByVal tagOn As Boolean, _
			Optional ByVal clearTag As Boolean = False)
		' In read-only mode nothing is written and the display is untouched.
		If IsReadOnlyMode Then Exit Sub
		
		Dim rowId, taskTag As Integer
		Dim isContact As Boolean
		
		If CurrentView = 13 Then
			rowId = lvMail.FocusedItem.Tag
		ElseIf CurrentView <= 6 Then 
			Call Class5.ParseItemId((lvListView.FocusedItem.Name), rowId)
			isContact = True
		Else
			rowId = lvTask.FocusedItem.Tag
			isContact = lvTask.FocusedItem.Name Like "Contact_*"
		End If
		
		' With clearTag True the tag is 0 whatever tagIndex and tagOn are.
		taskTag = IIf(clearTag, 0, mailModule.EncodeTag(tagIndex, tagOn))
		If isContact Then
			Call dbcontact_0.Execute( _
					"update main set TaskDate='" & FormatDbDate(taskDate, True) & "',TaskTag=" & taskTag _
					& " where rowid=" & rowId, True)
			' Contacts update flag column 73; mail updates column 16.
			Call method_224(73, taskTag, taskDate)
		Else
			Call dbmail_0.Execute( _
					"update main set TaskDate='" & FormatDbDate(taskDate, True) & "',TaskTag=" & taskTag _
					& " where rowid=" & rowId, True)
			Call method_224(16, taskTag, taskDate)
		End If
		
		' Only when lvTask has focus is the focused row's Tag passed to
		' taskModule.OpenFocusedItem.
		If lvTask.Focused Then
			Call taskModule.OpenFocusedItem(lvTask.FocusedItem.Tag)
		End If
	End Sub
	
	''' <summary>
	''' Finds the column of gclass0_0 whose name parses to columnId, then rewrites the focused
	''' item's tooltip, text and date there and sets the row colour.
	''' </summary>
	Private Sub method_224( _
			ByVal columnId As Integer, _
			ByVal taskTag As String, _
			ByVal taskDate As Date)
		Dim columnTag As Integer
		Dim tagValue As Integer
		Dim toolTip, displayText As String
		Dim oleColor As Integer
		Dim columnIndex As Integer
		
		If gclass0_0 Is Nothing Then Exit Sub
		
		' If no column matches, the loop ends with columnIndex equal to Count, which the next test
		' catches.
		For columnIndex = 0 To gclass0_0.Columns.Count - 1
			Call ParseItemId(gclass0_0.Columns.Item(columnIndex).Name, columnTag)
			If columnId = columnTag Then
				Exit For
			End If
		Next 
		
		If columnIndex = gclass0_0.Columns.Count Then Exit Sub
		
		' taskTag arrives as a String; its Integer value serves both as flag bits and as a day
		' offset below.
		tagValue = taskTag
		Call mailModule.GetFlagTags(taskTag, taskDate, displayText, toolTip)
		
		' A non-empty tooltip gets a line break, so resource string 50074 always ends up on its
		' own last line.
		If toolTip = "" Then
		Else
			toolTip = toolTip & vbNewLine
		End If
		toolTip = toolTip & ResourceStrings.GetString(50074)
		
		' The subitem's Name holds the tooltip text.
		gclass0_0.FocusedItem.SubItems.Item(columnIndex).Name = toolTip
		gclass0_0.FocusedItem.SubItems.Item(columnIndex).Text = displayText
		gclass0_0.FocusedItem.SubItems.Item(columnIndex).Tag = taskDate
		
		' This is an OLE system-colour reference that ColorTranslator.FromOle resolves to the
		' default text colour.
		oleColor = &H80000008
		' Red requires smethod_40 to hold for 0 and not for 1, and a date other than the zero
		' literal. Example: a date 10 days ago with tagValue 3 gives 7 days ago, which is before
		' today, so the row turns red.
		If smethod_40(tagValue, 0) And Not smethod_40(tagValue, 1) And taskDate <> #12:00:00 AM# Then
			If taskDate.AddDays(tagValue) < Today Then
				oleColor = ColorTranslator.ToOle(Color.Red)
			End If
		End If
		
		gclass0_0.FocusedItem.ForeColor = ColorTranslator.FromOle(oleColor)
	End Sub
	
	''' <summary>
	''' Reopens a task: Status 0 and an empty DateCompleted for the row in item.Tag. Nothing happens
	''' while lvTask is empty.
	''' </summary>
	Private Sub method_225(ByVal item As System.Windows.Forms.ListViewItem)
		If lvTask.Items.Count > 0 Then
			With item
				Call Class5.dbtask_0.Execute("update main set Status=0,DateCompleted='' where rowid=" & .Tag, True)
				' For the sort keys that method_227 checks, the whole list is reloaded; otherwise
				' OpenFocusedItem is called with an empty string.
				If Not method_227 Then
					Call taskModule.OpenFocusedItem("")
				Else
					Call taskModule.LoadTasks(dateTime_0, False, False)
				End If
			End With
		End If
	End Sub
	
	Private Sub Button_38_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_38.Activate
		' Opens a blank task window with parent argument 0 and a noon time value; mnuTaskAdd and
		' double-clicking empty space also end here.
		Call Class5.dbtask_0.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)
	End Sub
	
	Private Sub Button_11_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_11.Activate
		Call method_226()
	End Sub
	
	''' <summary>
	''' Marks tasks done: Status 2 and DateCompleted set to today. View 7 uses the single id in
	''' int_12; other views use the comma-separated selected ids of lvTask.
	''' </summary>
	Private Sub method_226()
		Dim idList As String
		
		If CurrentView = 7 Then
			idList = int_12
		Else
			idList = GetSelectedIds((lvTask))
		End If
		
		If idList = "" Then Exit Sub
		
		Dim ids As Object = Split(idList, ",")
		Dim i As Short
		
		' Errors are skipped so one bad id cannot stop the loop before EndUpdate restores
		' redrawing.
		On Error Resume Next
		
		lvTask.BeginUpdate()
		For i = 0 To UBound(ids)
			' The cursor must point at each id before SetField and Update act on it.
			Call Class5.dbtask_0.SetPointer(ids(i))
			Call Class5.dbtask_0.SetField(DBTask.TaskFields.Status, 2)
			Call Class5.dbtask_0.SetField(DBTask.TaskFields.DateCompleted, Today)
			Call Class5.dbtask_0.Update(False, ids(i))
			
			' In view 9, when the ShowDoneTasks filter node shows CHECK_0, the row is removed from
			' the list and its child links cleared, but only if taskModule.HasChildren(0) is
			' False.
			If CurrentView = 9 Then
				If tvFilter.Nodes.Find("ShowDoneTasks", True)(0).ImageKey = "CHECK_0" Then
					If Not taskModule.HasChildren(0) Then
						Call taskModule.ChildDelete(ids(i))
						Call taskModule.RemoveItemWithChildren(lvTask.Items.Item("Task_" & ids(i)).Index)
						lvTask.Items.RemoveByKey("Task_" & ids(i))
					End If
				End If
			End If
		Next 
		lvTask.EndUpdate()
		
		' The reload decision is made once, after all ids are processed.
		If Not method_227 Then
			Call taskModule.OpenFocusedItem("")
		Else
			Call taskModule.LoadTasks(dateTime_0, False, False)
		End If
	End Sub
	
	''' <summary>
	''' True only for the Enum1 modes const_5, const_8 or const_1, and only when lvTask.GetNativeMessageResult is
	''' not 1 or the current task's Parent is 1. The caller then reloads with method_5 instead of
	''' method_43.
	''' </summary>
	Private Function method_227() As Boolean
		' isTopLevel is True when lvTask.GetNativeMessageResult is not 1, or when it is 1 and the
		' cursor task's Parent is 1. Example: result 1 with Parent 5 returns False for any sort
		' key.
		Dim isTopLevel As Boolean
		
		If lvTask.GetNativeMessageResult = 1 Then
			If Class5.dbtask_0.Parent = 1 Then
				isTopLevel = True
			End If
		Else
			isTopLevel = True
		End If
		
		If isTopLevel Then
			' Any other sort key leaves the default False.
			Select Case taskModule.SortKey
				Case TaskListController.SortField.CompletedDate, TaskListController.SortField.CreatedDate, TaskListController.SortField.Status
					method_227 = True
			End Select
		End If
	End Function
	
	Private Sub OnRefreshTreeClick(ByVal sender As Object, ByVal e As System.EventArgs)
		Call method_229()
	End Sub
	
	''' <summary>
	''' View 7 passes int_12 with an empty subject. Otherwise, when GetNativeMessageResult is
	''' positive, it collects the Tags of selected Task_ rows from the bottom up. The subject comes
	''' from the first row collected, which is the lowest selected row.
	''' </summary>
	Private Sub method_229()
		Dim subject, ids As String
		
		If CurrentView = 7 Then
			Call taskModule.RecordExists(int_12, -1, "")
		ElseIf lvTask.GetNativeMessageResult > 0 Then 
			Dim i As Short
			
			For i = lvTask.Items.Count - 1 To 0 Step -1
				If lvTask.Items(i).Name Like "Task_*" And lvTask.Items(i).Selected Then
					If ids = "" Then
						subject = lvTask.Items(i).Text
					End If
					
					Call AppendDelimited(ids, (lvTask.Items(i).Tag), ",", False)
				End If
			Next 
			
			' Example: rows 2 and 5 selected give ids like "tag5,tag2", and the subject is cleared
			' because there is more than one id.
			If InStr(ids, ",") <> 0 Then
				subject = ""
			End If
			
			Call taskModule.RecordExists(ids, -1, subject)
		End If
	End Sub
	
	
	''' <summary>
	''' In view 7 with bool_10 set, it only refreshes the calendar preview. Otherwise it reads the
	''' cursor id before method_201(True), so the row keyed Task_ plus that id can be selected
	''' afterwards.
	''' </summary>
	Private Sub method_230()
		On Error Resume Next
		If CurrentView = 7 And bool_10 Then
			Call CalendarPreview()
			Exit Sub
		End If
		
		Dim pointer As Integer = Class5.dbtask_0.GetPointer
		
		Call method_201(True)
		lvTask.Items.Item("Task_" & pointer).Selected = True
	End Sub
	
	''' <summary>
	''' Handles DBTask change notifications, only in views 7 and 9. Action 1 adds rows, 2 calls
	''' method_233 and recounts the recycle box, 3 refreshes rows, and 4 deletes in view 9.
	''' </summary>
	Private Sub method_231( _
			ByVal action As Short, _
			ByVal taskIds As String, _
			ByVal flags As Short)
		If Not (CurrentView = 7) And Not (CurrentView = 9) Then
			Exit Sub
		End If
		
		On Error Resume Next
		Dim item As System.Windows.Forms.ListViewItem
		
		Select Case action
			Case 1
				' When bool_19 is set, action 1 exits before the refresh steps below.
				If bool_19 Then Exit Sub
				
				' Ids can arrive as tab-separated records; method_232 keeps only the id part.
				taskIds = method_232((taskIds))
				If Class5.dbtask_0.GetPointer = (taskIds) Then
				Else
					Call Class5.dbtask_0.SetPointer((taskIds))
				End If
				
				' Parent 0 rebuilds through method_230. Otherwise the row goes after the existing
				' children: if FindLastChildIndex gives 4 and CountChildren(4) is 2, it is
				' inserted at 7.
				If Class5.dbtask_0.Parent = 0 Then
					Call method_230()
				Else
					Dim parentIndex As Short = taskModule.FindLastChildIndex((Class5.dbtask_0.Parent))
					Call taskModule.InsertTaskItem((taskIds), parentIndex + 1 + taskModule.CountChildren(parentIndex), False)
				End If
				
				' In the plan view the task also gets an lvPlan row, bold when its date is set and
				' earlier than today.
				If CurrentView = 7 Then
					item = lvPlan.Items.Add("Task_" & taskIds, smethod_64((Class5.dbtask_0.GetField(DBTask.TaskFields.Subject)), (Class5.dbtask_0.GetField(DBTask.TaskFields.Description))), "TASK")
					item.Tag = (taskIds)
					
					item.Font = FontChangeBold((item.Font), (Class5.dbtask_0.GetField(DBTask.TaskFields.DateTime_Renamed) < Today And Class5.dbtask_0.GetField(DBTask.TaskFields.DateTime_Renamed) <> #12:00:00 AM#))
				End If
				
			Case 2
				method_233((taskIds))
			Case 3
				taskIds = method_232((taskIds))
				Call taskModule.OpenFocusedItem((taskIds))
				
				If CurrentView = 7 Then
					If lvPlan.Items.ContainsKey("Task_" & taskIds) Then
						' The cursor moves only for a single id; a comma list leaves it where it
						' is.
						If InStr(taskIds, ",") = 0 And Class5.dbtask_0.GetPointer <> (taskIds) Then
							Call Class5.dbtask_0.SetPointer((taskIds))
						End If
						
						With lvPlan.Items.Item("Task_" & taskIds)
							.Text = smethod_64((Class5.dbtask_0.GetField(DBTask.TaskFields.Subject)), (Class5.dbtask_0.GetField(DBTask.TaskFields.Description)))
							.Font = FontChangeBold((.Font), (Class5.dbtask_0.GetField(DBTask.TaskFields.DateTime_Renamed) < Today And Class5.dbtask_0.GetField(DBTask.TaskFields.DateTime_Renamed) <> #12:00:00 AM#))
						End With
					End If
				End If
		End Select
		
		' Afterwards the plan view refreshes the calendar preview, or, when the
		' ShowTasksInCalendar setting (default 1) is on, refreshes the tree and then method_203.
		If CurrentView = 7 Then
			If bool_10 Then
				Call CalendarPreview()
			ElseIf CBool(smethod_86("Calendar", "ShowTasksInCalendar", 1)) Then 
				Call FillTree()
				Call method_203()
			End If
		Else
			Select Case action
				Case 1, 3
					If InStr(taskIds, ",") = 0 AndAlso Class5.dbtask_0.GetPointer <> taskIds Then
						Call Class5.dbtask_0.SetPointer(taskIds)
					End If
				Case 4
					Call Class5.dbtask_0.SetPointer(taskIds)
					Call taskModule.DeleteTask(taskIds)
			End Select
			
			If action = 2 Then
				Call RecycleBoxCount()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Returns the input unchanged when it has no tab. Otherwise it keeps the text before the first
	''' tab in each comma part and rebuilds the list in the function's return variable. Example:
	''' "12&lt;tab&gt;A,15&lt;tab&gt;B" becomes "12,15".
	''' </summary>
	Private Function method_232(ByVal value As String) As String
		If InStr(value, vbTab) = 0 Then
			Return value
		End If
		
		Dim parts As String() = Split((value), ",")
		Dim i As Integer
		
		For i = 0 To (parts.Length - 1)
			Dim fields As String() = Split(parts(i), vbTab)
			Call AppendDelimited(method_232, (fields(0)), ",", False)
		Next 
	End Function
	
	Private Sub DBTask_0_DBChange( _
			ByVal action As Short, _
			ByVal taskIds As String, _
			ByVal flags As Short) Handles DBTask_0.DBChange
		' The event may be raised off the UI thread; Invoke runs method_231 on the form's thread
		' with the three arguments in the same order.
		If InvokeRequired Then
			Invoke(New Long5Delegate(AddressOf method_231), New Object(2) {action, (taskIds), flags})
		Else
			Call method_231(action, (taskIds), flags)
		End If
	End Sub
	
	Private Sub method_234( _
			ByVal sender As Object, _
			ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTask.MouseDown
		Dim item As System.Windows.Forms.ListViewItem
		
		' MouseDown with Clicks 2 catches left double-clicks.
		If e.Clicks = 2 And e.Button = MouseButtons.Left Then
			item = lvTask.GetItemAt(e.X, e.Y)
			If Not (item Is Nothing) Then
				' Contact and mail rows open their record by Tag; Task_ rows call
				' DeleteSelectedTasks.
				If Not item.Name Like "Task_*" Then
					If item.Name Like "Contact_*" Then
						Call dbcontact_0.Show(item.Tag, False, "", "")
					Else
						Call dbmail_0.Show(item.Tag, False, "")
					End If
				Else
					Call DeleteSelectedTasks()
				End If
			Else
				Call Button_38_Activate(Nothing, Nothing)
			End If
		End If
	End Sub
	
	Private Sub method_235( _
			ByVal sender As Object, _
			ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTask.MouseMove
		' The last pointer position over lvTask is kept in float_3 (X) and float_2 (Y).
		float_3 = e.X
		float_2 = e.Y
	End Sub
	
	
	Private Sub TaskItemMenu_Opening( _
			ByVal sender As Object, _
			ByVal e As System.ComponentModel.CancelEventArgs) Handles TaskItemMenu.Opening
		' A numeric menu caption means the resource strings are not yet loaded, so they are loaded
		' once here.
		If IsNumeric(mnuTaskAdd.Text) Then Call common_0.ResourceLoadMenuStrings(TaskItemMenu)
		
		Dim isTaskList As Boolean
		Dim taskId As Integer
		
		' View 9 takes the Tag of the focused row only if that row is also selected; other views
		' use int_12.
		isTaskList = (CurrentView = 9)
		If isTaskList Then
			If lvTask.Items.Count <> 0 AndAlso lvTask.FocusedItem IsNot Nothing AndAlso lvTask.FocusedItem.Selected Then
				taskId = lvTask.FocusedItem.Tag
			End If
		Else
			taskId = int_12
		End If
		
		' Outline items need the task list and a positive id. Edit, delete and done need a nonzero
		' id. Refresh appears only when there is no id.
		mnuTaskIndent.Visible = (isTaskList And taskId > 0)
		mnuTaskOutdent.Visible = (isTaskList And taskId > 0)
		mnuTaskLevel.Visible = (isTaskList And taskId > 0)
		mnuTaskSub.Visible = (isTaskList And taskId > 0)
		
		mnuTaskEdit.Visible = (taskId <> 0)
		mnuTaskDel.Visible = (taskId <> 0)
		mnuTaskDone.Visible = (taskId <> 0)
		mSepTaskEdit.Visible = (taskId <> 0)
		mSepTaskNew.Visible = (taskId <> 0)
		
		' The Contacts field is read after LoadChildren(taskId), so the contacts item follows that
		' task.
		Call taskModule.LoadChildren(taskId)
		mnuTaskContacts.Visible = (taskModule.GetFieldByCol((DBTask.TaskFields.Contacts)) <> "" And taskId > 0)
		mnuTaskContactsSep.Visible = (taskModule.GetFieldByCol((DBTask.TaskFields.Contacts)) <> "" And taskId > 0)
		mSepTaskRefresh.Visible = (taskId = 0)
		mnuTaskRefresh.Visible = (taskId = 0)
	End Sub
	
	Private Sub mnuTaskAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTaskAdd.Click
		Call Button_38_Activate(sender, e)
	End Sub
	
	Private Sub mnuTaskLevel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTaskLevel.Click
		' Same as a new task, except that taskModule.GetParentTaskId(-1) is passed where Button_38
		' passes 0.
		Call Class5.dbtask_0.NewWindow("", "", "", taskModule.GetParentTaskId((-1)), "", #12:00:00 PM#, False)
	End Sub
	
	Private Sub mnuTaskSub_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTaskSub.Click
		Call MenuItem_68_Activate(sender, e)
	End Sub
	
	
	Private Sub mnuTaskOutdent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTaskOutdent.Click
		Call MoveFocusedTaskDown()
	End Sub
	
	''' <summary>
	''' Only acts on a focused row that HasChildren reports true for. GetParentTaskId is applied
	''' twice, to the row and then to its parent's row, so a task C under B under A is moved to A.
	''' </summary>
	Private Sub MoveFocusedTaskDown()
		Dim taskId, targetId As Integer
		
		If IsReadOnlyMode Then Exit Sub
		If lvTask.FocusedItem Is Nothing Then Exit Sub
		
		taskId = lvTask.FocusedItem.Tag
		
		If Not taskModule.HasChildren((lvTask.FocusedItem.Index)) Then Exit Sub
		
		targetId = taskModule.GetParentTaskId((lvTask.FocusedItem.Index))
		targetId = taskModule.GetParentTaskId((lvTask.Items.Item("Task_" & targetId).Index))
		Call Class5.dbtask_0.Move(taskId, targetId)
		
		With lvTask.Items
			.Item("Task_" & taskId).Selected = True
			.Item("Task_" & taskId).Focused = True
		End With
	End Sub
	''' <summary>
	''' Scans upward from the focused Task_ row for the nearest row at the same level, as filled in
	''' by GetItemState. Example: focus at index 6 on level 1 and row 4 on level 1 makes row 4's Tag
	''' the target.
	''' </summary>
	Private Sub MoveFocusedTaskUp()
		Dim targetId, index, level, focusedLevel, taskId As Integer
		Dim found As Boolean
		
		If IsReadOnlyMode Then Exit Sub
		If lvTask.FocusedItem Is Nothing Then Exit Sub
		
		If lvTask.FocusedItem.Name Like "Task_*" Then
			taskId = lvTask.FocusedItem.Tag
			
			taskModule.GetItemState((lvTask.FocusedItem.Index), focusedLevel)
			
			For index = lvTask.FocusedItem.Index - 1 To 0 Step -1
				taskModule.GetItemState(index, level)
				If focusedLevel = level Then
					found = True
					Exit For
				End If
			Next 
			
			If found Then
				' A matching row that is not a task stops the move.
				If lvTask.Items.Item(index).Name Like "Task_*" Then
					targetId = lvTask.Items.Item(index).Tag
				Else
					Exit Sub
				End If
			End If
			
			' targetId stays 0 when no same-level row exists, so nothing is moved.
			If targetId <> 0 Then
				Call Class5.dbtask_0.Move(taskId, targetId)
				
				With lvTask.Items
					.Item("Task_" & taskId).Selected = True
					.Item("Task_" & taskId).Focused = True
				End With
			End If
		Else
			Exit Sub
		End If
	End Sub
	
	Private Sub AdjustHeaderSplit()
		' With neither bool_13 nor bool_10 set, only the calendar info area stays above the
		' splitter.
		If Not (bool_13) And Not (bool_10) Then
			PanelPreview.SplitterDistance = PanelCalendarInfo.Height
		ElseIf struct1_0.Build + PanelCalendarInfo.Height >= PanelPreview.Height / 2 Then 
			PanelPreview.SplitterDistance = PanelPreview.Height / 2
			
			With vsAllDay
				.LargeChange = struct1_0.Minor * 4
				.SmallChange = struct1_0.Minor
				' LargeChange - 1 is added because a WinForms scroll bar's Value can only reach
				' Maximum - LargeChange + 1.
				.Maximum = struct1_0.Build + picTitle.Top + picTitle.Height - PanelPreview.Panel1.Height + .LargeChange - 1
				.SetBounds((PanelPreview.Width - .Width), picTitle.Top, .Width, PanelPreview.Panel1.Height - picTitle.Top)
				.BringToFront()
				.Visible = True
			End With
			
			picBarHeader.SendToBack()
		Else
			PanelPreview.SplitterDistance = struct1_0.Build + PanelCalendarInfo.Height + picTitle.Height
			vsAllDay.Value = 0
			vsAllDay.Visible = False
		End If
		
		' A fixed splitter is drawn one pixel wide; a movable one matches the width of
		' PanelClient's splitter.
		If PanelPreview.IsSplitterFixed Then
			PanelPreview.SplitterWidth = 1
		Else
			PanelPreview.SplitterWidth = PanelClient.SplitterWidth
		End If
	End Sub
End Class
End Namespace

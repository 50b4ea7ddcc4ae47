' Lets the user create, edit and remove mail rules, each stored through Class5.smethod_87 under
' section "Mail" and key RuleN as the rule name followed by tab-separated "type,value" entries.
' Load_Rule lists the stored rules in lvRule, and ShowRule passes the chosen one to ViewRule.
' ViewRule rebuilds the lvCondition and lvAction check lists from fixed templates, then checks and
' fills the entries the record holds. Checking an entry or clicking its "..." value cell asks for
' a value through an input box (ConditionClick) or the folder menu (ActionClick, setPopItemText),
' and marks the form as editing. SaveRule checks the entries and writes the record back, while
' iActiveIndex decides what SetControlStatus enables.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.ToolStripDropDownCloseReason
Imports System.ComponentModel
Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Friend Class frmRule
	
	''' <summary>
	''' Edit state read by SetControlStatus, ShowRule and the cancel handler: 0 viewing, 1 a new
	''' rule not yet saved, 2 a stored rule being changed.
	''' </summary>
	Private iActiveIndex As Short

	''' <summary>
	''' Position in lvRule of the rule that was focused when editing began, so ShowRule and cancel
	''' can keep focus on it.
	''' </summary>
	Private oldSelectIndex As Short

	''' <summary>
	''' Last mouse position over lvAction in pixels, where ActionClick opens the folder menu.
	''' </summary>
	Private iLastX, iLastY As Integer
	
	' right mouse key popup menu control
	Private popupItem As ListViewItem
    ''' <summary>
    ''' Folder UID chosen from the menu, cleared before each showing so mMailFolder_Closing can tell
    ''' whether a choice was made.
    ''' </summary>
    Private activeMenuItemText As String

	''' <summary>
	''' Set once a rule is saved or removed; read when the form closes.
	''' </summary>
	Private menuChanged As Boolean
	
	Private Sub frmRule_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		' Me.Close raises FormClosing, so unsaved edits still get the save prompt.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
	End Sub
	
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		NewRule()
		' ViewRule(0) clears the name and resets both lists to their unchecked templates for the
		' new rule.
		ViewRule(0)
		txtName.Focus()
	End Sub
	
	''' <summary>Adds a rule in the slot after the last stored one and focuses it; it stays new
	''' (state 1) until it is saved.</summary>
	Private Sub NewRule()
		' The scan stops at the first empty slot; removed rules hold "//" rather than "", so their
		' slots are passed over and not reused.
		Dim I As Short = 1
		Do While Class5.smethod_86("Mail", "Rule" & CStr(I), "") <> ""
			I = I + 1
		Loop
		' State 1 keeps cmdRemove disabled and makes lvSelectedIndexChanged leave the state alone.
		iActiveIndex = 1
		' The item name C_N carries the slot number that ParseItemId later reads back when saving.
		Dim item As ListViewItem = lvRule.Items.Add("C_" & I, "", "")
		lvRule.FocusedItem = item
		item.Selected = True
		SetControlStatus()
	End Sub

	''' <summary>Drops the edits: a new rule that was never saved goes, a stored one is shown again
	''' as saved.</summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim index As Integer
		' A new rule with nothing stored under its key yet is dropped from the list.
		If iActiveIndex = 1 AndAlso Not lvRule.FocusedItem Is Nothing Then
			Class5.ParseItemId(lvRule.FocusedItem.Name, index)
			If Class5.smethod_86("Mail", "Rule" & index, "") = "" Then lvRule.Items.Remove(lvRule.FocusedItem)
		End If
		If iActiveIndex = 2 AndAlso oldSelectIndex < lvRule.Items.Count Then lvRule.FocusedItem = lvRule.Items(oldSelectIndex)
		' Resetting to 0 before ShowRule matters: in state 2 ShowRule would only restore focus and
		' not reload the saved record.
		iActiveIndex = 0
		SetControlStatus()
		If lvRule.Items.Count = 0 Then
			ViewRule(0)
		ElseIf lvRule.FocusedItem Is Nothing Then
			ShowRule(lvRule.Items(0))
		Else
			ShowRule(lvRule.FocusedItem)
		End If
	End Sub

	''' <summary>The name of the mail folder with this UID ("" when there is none): its caption,
	''' or for a standard folder without one its kind (spam, drafts, deleted).</summary>
	Private Function GetCmdName(ByVal uid As String) As String
		Dim row As String
		Dim fields() As String
		' Rows are separated by vbNullChar and fields by Chr(1), in the order UID, Subject, Note;
		' the first matching row wins, and an empty uid never matches.
		For Each row In Split(Class5.dbmail_0.Query("select UID,Subject,Note from main where Type=9 and Length(DeletedTime)=0"), vbNullChar)
			fields = Split(row, Chr(1))
			If UBound(fields) >= 2 AndAlso fields(0) = uid AndAlso uid <> "" Then
				If fields(1) <> "" Then Return fields(1)
				Return fields(2)
			End If
		Next
		Return ""
	End Function

	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		
		Dim index As Integer
		
		If lvRule.Items.Count = 0 Then Exit Sub
		
		If MsgBox(ResourceStrings.GetString(21909), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
		
		
		Class5.ParseItemId(lvRule.FocusedItem.Name, index)
		' Writes "//" instead of clearing the key: Load_Rule and NewRule stop at the first empty
		' key, so a blank here would hide every later rule, while "//" splits to a single field
		' and is not listed.
		Class5.smethod_87("Mail", "Rule" & index, "//")
		
		lvRule.Items.RemoveAt(lvRule.FocusedItem.Index)
		
		iActiveIndex = 0
		
		
        SetControlStatus()
		
		' After removal the first remaining rule is shown, or the blank templates when none is
		' left.
		If lvRule.Items.Count = 0 Then
			ViewRule(0)
		Else
			ShowRule(lvRule.Items(0))
		End If
		
		menuChanged = True
		
	End Sub
	
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		' Only a successful save leaves editing mode; on failure the form stays in its edit state
		' with focus on the control that failed.
		If SaveRule = True Then
			iActiveIndex = 0
			Call SetControlStatus()
		End If
	End Sub
	
	Private Function SaveRule() As Boolean
		Dim index As Integer
		Dim I As Short
		Dim data As String
		Dim active As Boolean
		
		' Checks run in the order name, conditions, actions; the first failure shows its message,
		' focuses that control and returns False without writing anything.
		If Trim(txtName.Text) = "" Then
			MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
			txtName.Focus()
			SaveRule = False
			Exit Function
		End If
		
		
		active = False
		
		For I = 0 To lvCondition.Items.Count - 1
			If lvCondition.Items(I).Checked = True Then active = True
		Next I
		
		If active = False Then
			MsgBox(ResourceStrings.GetString(33209), MsgBoxStyle.Exclamation)
			lvCondition.Focus()
			SaveRule = False
			Exit Function
		End If
		
		
		active = False
		
		
		For I = 0 To lvAction.Items.Count - 1
			If lvAction.Items(I).Checked = True Then active = True
		Next I
		
		If active = False Then
			MsgBox(ResourceStrings.GetString(33210), MsgBoxStyle.Exclamation)
			lvAction.Focus()
			SaveRule = False
			Exit Function
		End If
		
		
		' The slot number comes from the focused rule's item name, so the record overwrites the
		' RuleN key it was loaded from or that NewRule picked.
		Class5.ParseItemId(lvRule.FocusedItem.Name, index)
		
		data = ""
		' Each checked entry becomes its type code from SubItems(2).Tag, a comma and its value
		' from Tag, joined by tabs. Example: condition 1 with value abc and move with folder UID
		' 42 give "1,abc" & vbTab & "move,42".
		For I = 0 To lvCondition.Items.Count - 1
			If lvCondition.Items(I).Checked = True Then
				If data <> "" Then data = data & vbTab
				data = data & lvCondition.Items(I).SubItems.Item(2).Tag & "," & lvCondition.Items(I).Tag
			End If
		Next I
		
		For I = 0 To lvAction.Items.Count - 1
			If lvAction.Items(I).Checked = True Then
				If data = "" Then
					
				Else
					data = data & vbTab
				End If
				
				data = data & lvAction.Items(I).SubItems.Item(2).Tag & "," & lvAction.Items(I).Tag
			End If
		Next I
		
		' Stored as name, tab, entries, e.g. "Work" & vbTab & "1,abc" & vbTab & "move,42"; the
		' checks above ensure at least three tab fields, the minimum Load_Rule and ViewRule
		' accept.
		Class5.smethod_87("Mail", "Rule" & index, txtName.Text & vbTab & data)
		
		lvRule.FocusedItem.Text = txtName.Text
		
		SaveRule = True
		
		menuChanged = True
		
	End Function
	
	Private Sub frmRule_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		
		' cmdSave is enabled exactly while iActiveIndex is non-zero, so the prompt appears only
		' with unsaved edits; No closes and drops them.
		If cmdSave.Enabled Then
			Select Case MsgBox(ResourceStrings.GetString(30404), MsgBoxStyle.YesNoCancel)
				Case MsgBoxResult.Cancel
					eventArgs.Cancel = True
				Case MsgBoxResult.Yes
					' A save that fails its checks keeps the form open.
					If SaveRule() = False Then eventArgs.Cancel = True
			End Select
		End If
		
		' Settings are refreshed only when a rule was saved or removed and the main window is up.
		If menuChanged And Class5.bool_15 Then
            Class5.common_0.UpdateSettings()
		End If
		
	End Sub
	
	Private Sub frmRule_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Class5.common_0.ResourceLoadFormStrings(Me)
		
		Me.Icon = Nothing
		
		iActiveIndex = 0
		
		Call SetControlStatus()
		
		' Builds the empty template lists first so the form is usable when no rule is stored;
		' Load_Rule then shows the first rule, if any.
		Call ViewRule(0)
		
		Call Class5.FitColumns(lvRule)
		
		Call Load_Rule()

	End Sub
	
	Private Sub SetControlStatus()
		Dim active As Boolean
		
		' While editing, lvRule and cmdNew are locked so the user cannot switch rules; cmdRemove
		' is off only for a rule not yet saved.
		active = iActiveIndex <> 0
		
		lvRule.Enabled = Not active
		
		cmdNew.Enabled = Not active
		cmdRemove.Enabled = iActiveIndex <> 1
		
		cmdSave.Enabled = active
		cmdCancel.Enabled = active
	End Sub
	
	Private Sub Load_Rule()
		Dim data As String
		Dim item() As String
		Dim I As Short
		
		I = 1
		' Reads Rule1, Rule2 and on until the first empty value; a slot splitting into fewer than
		' three tab fields, such as a removed "//", is skipped but the numbering goes on.
		Do
			data = Class5.smethod_86("Mail", "Rule" & CStr(I), "")
			If data = "" Then Exit Do
			item = Split(data, vbTab)
			If UBound(item) > 1 Then lvRule.Items.Add("C_" & I, item(0), "")
			I = I + 1
		Loop
		
		If lvRule.Items.Count <> 0 Then ShowRule(lvRule.Items(0))
	End Sub
	
	Private Sub ViewRule(ByVal index As Short)
		Dim data As String
		Dim item() As String
		Dim Action() As String
		Dim folderName As String
		Dim I As Short
		
		txtName.Text = ""
		
		' Type codes of the six conditions in the order they are added below; each becomes the
		' item name C_code, used to find the condition when a record loads, and SubItems(2).Tag,
		' written when saving.
		Dim dt As String = "1,5,2,3,11,8"
		item = Split(dt, ",")
		
		With lvCondition
			.Items.Clear()
			.Items.Add(ResourceStrings.FormatString(33201, ResourceStrings.GetString(33007), "...", ""))
			.Items.Add(ResourceStrings.FormatString(33201, ResourceStrings.GetString(21921), "...", ""))
			.Items.Add(ResourceStrings.FormatString(33201, ResourceStrings.GetString(33008), "...", ""))
			.Items.Add(ResourceStrings.FormatString(33201, ResourceStrings.GetString(33012), "...", ""))
			.Items.Add(ResourceStrings.FormatString(33202, "...", "", ""))
			.Items.Add(ResourceStrings.GetString(33203))
			
			' For the first five, SubItems(1) shows a blue "..." value cell and its Tag keeps the
			' template text whose "..." is later replaced by the value.
			For I = 0 To 4
				.Items(I).Name = "C_" & item(I)
				.Items(I).SubItems.Add("...")
				.Items(I).SubItems(1).Tag = .Items(I).Text
				.Items(I).SubItems(1).ForeColor = System.Drawing.Color.Blue
				.Items(I).SubItems.Add("")
				.Items(I).SubItems(2).Tag = item(I)
			Next I
			' The last condition takes no value: its empty value cell means clicks never open an
			' input box and loading never changes its text.
			.Items(5).Name = "C_" & item(5)
			.Items(5).SubItems.Add("")
			.Items(5).SubItems.Add("")
			.Items(5).SubItems(2).Tag = item(5)
			
		End With
		
		' Actions are named by keyword, so an entry such as "move,42" is matched by item name;
		' move and copy take a folder UID, forward a typed address.
		item = Split("move,copy,forward", ",")
		
		With lvAction
			.Items.Clear()
			.Items.Add(ResourceStrings.FormatString(33204, "...", "", ""))
			.Items.Add(ResourceStrings.FormatString(33205, "...", "", ""))
			.Items.Add(ResourceStrings.FormatString(33206, "...", "", ""))
			For I = 0 To .Items.Count - 1
				.Items(I).Name = item(I)
				.Items(I).SubItems.Add("...")
				.Items(I).SubItems(1).Tag = .Items(I).Text
				.Items(I).SubItems(1).ForeColor = System.Drawing.Color.Blue
				.Items(I).SubItems.Add("")
				.Items(I).SubItems(2).Tag = item(I)
			Next I
		End With
		
		' Index 0 leaves the blank templates, for a new rule or an empty list.
		If index = 0 Then Exit Sub
		
		data = Class5.smethod_86("Mail", "Rule" & CStr(index), "")
		
		item = Split(data, vbTab)
		
		' The name is taken only from a record with at least three fields, the same test Load_Rule
		' applies.
		If UBound(item) > 1 Then
			txtName.Text = item(0)
		End If
		
		For I = 1 To UBound(item)
			' Splitting into at most two parts keeps commas inside a value intact.
			Action = Split(item(I), ",", 2)
			
			' A non-numeric type names an action; a numeric one names a condition through its C_
			' item name.
			If Not IsNumeric(Action(0)) Then
				
				With lvAction.Items.Item(Action(0))
					.Checked = True
					
					' Move and copy hold a folder UID: the caption shows the folder's name, and
					' when no live folder has that UID the action is left unchecked.
					If lvAction.Items.Item(Action(0)).Index < 2 Then
						folderName = GetCmdName(Action(1))
						If folderName = "" Then
							.Checked = False
						Else
							.Text = Replace(.SubItems.Item(1).Tag, "...", folderName)
						End If
					Else
						.Text = Replace(.SubItems.Item(1).Tag, "...", Action(1))
					End If
					.Tag = Action(1)
				End With
			Else
				With lvCondition.Items.Item("C_" & Action(0))
					.Checked = True
					' Only conditions with a value cell get the value put into their text.
					If .SubItems.Item(1).Text <> "" Then
						.Text = Replace(.SubItems.Item(1).Tag, "...", Action(1))
					End If
					.Tag = Action(1)
				End With
				
			End If
		Next I
		
	End Sub

    Private Sub lvAction_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvAction.ItemChecked
        ' Errors, such as ActiveControl being Nothing, end the handler silently.
        On Error GoTo Exit_Sub

        Dim lvItem As ListViewItem
        lvItem = e.Item

        ' A first check of an entry with no value yet asks for one: move and copy open the folder
        ' menu, forward (index 2) the input box; the ActiveControl and Focused tests keep checks
        ' made while another control has focus from opening either.
        If lvItem.Checked = True And lvItem.Tag = "" And lvItem.SubItems.Count > 1 Then
            If InStr(lvItem.SubItems(1).Tag, "...") <> 0 Then
                If lvItem.Index <> 2 Then
                    If Me.ActiveControl.Name = "lvAction" Then ActionClick(lvItem)
                Else
                    If lvAction.Focused Then ConditionClick(lvItem)
                End If
            End If
        End If

        ' Any check change made while lvAction is active marks the rule as being edited.
        If Me.ActiveControl.Name = "lvAction" Then Call lvSelectedIndexChanged()
Exit_Sub: 

    End Sub

	Private Sub lvAction_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvAction.MouseDown
		
		Dim item As ListViewItem
		item = lvAction.GetItemAt(eventArgs.X, eventArgs.Y)
		
		If item Is Nothing Then Exit Sub
		
		' A click past the first column on the "..." value cell edits the value; the cell keeps
		' showing "..." because only the item text changes.
		If eventArgs.X > Me.lvAction.Columns(0).Width And item.SubItems(1).Text = "..." Then
			Call lvSelectedIndexChanged()
			
			If item.Index <> 2 Then
				ActionClick(item)
			Else
                ConditionClick(item)
			End If
		End If
		
	End Sub
	
    Private Sub lvAction_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvAction.MouseMove
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ListView_MouseMove(lvAction, X, Y)

        ' Pixel coordinates are kept for ActionClick to place the folder menu.
        iLastX = eventArgs.X
        iLastY = eventArgs.Y

    End Sub

	Private Sub ListView_MouseMove(ByRef listView As System.Windows.Forms.ListView, ByRef x As Single, ByRef y As Single)
        Dim clickItem As ListViewItem
        Dim bSubItemCheck As Boolean

        clickItem = listView.GetItemAt(x, y)

        If clickItem Is Nothing Then Exit Sub

        bSubItemCheck = x > VB6.PixelsToTwipsX(listView.Columns.Item(1).Width) And clickItem.SubItems(1).Text = "..."

    End Sub

	Private Sub lvSelectedIndexChanged()
		
		' Errors are ignored, such as reading FocusedItem.Index when no rule is focused.
		On Error Resume Next
		
		' Editing with an empty rule list first creates a new rule, which then stays in state 1.
		If lvRule.Items.Count = 0 Then
			NewRule()
		End If
		
		' A new rule stays in state 1 so cancel and the Remove button still treat it as unsaved.
		If iActiveIndex = 1 Then Exit Sub
		
		iActiveIndex = 2
		oldSelectIndex = lvRule.FocusedItem.Index
		
		SetControlStatus()
		
	End Sub
	
    Private Sub lvCondition_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvCondition.ItemChecked
        On Error GoTo Exit_Sub

        Dim lvItem As ListViewItem
        lvItem = e.Item

        ' default first time checked
        If lvItem.Checked = True And lvItem.Tag = "" And lvItem.SubItems.Count > 1 Then
            ' Only a check made while lvCondition is active opens the input box; checks set while
            ' another control has focus do not.
            If (InStr((lvItem.SubItems(1).Tag), "...") And Me.ActiveControl.Name = "lvCondition") Then
                ConditionClick(lvItem)
            End If
        End If

        If Me.ActiveControl.Name = "lvCondition" Then Call lvSelectedIndexChanged()
Exit_Sub: 
    End Sub

    Private Sub lvCondition_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvCondition.MouseDown

        Dim item As ListViewItem = lvCondition.GetItemAt(eventArgs.X, eventArgs.Y)

        If item Is Nothing Then Exit Sub

        ' Marks the rule as edited before the input box opens.
        If eventArgs.X > Me.lvCondition.Columns(0).Width And item.SubItems(1).Text = "..." Then
            Call lvSelectedIndexChanged()

            ConditionClick(item)
        End If

    End Sub

    Private Sub lvCondition_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvCondition.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ListView_MouseMove(lvCondition, X, Y)
    End Sub

    Private Sub ConditionClick(ByRef lvItem As ListViewItem)
        Dim sTag As String

        Dim sData As String
        sTag = CStr(lvItem.SubItems(1).Tag)

        lvRule.FocusedItem = lvItem

        ' InputBoxEx gets the template as prompt and the current value as default; False means the
        ' user cancelled.
        If Not Class5.common_0.InputBoxEx(sTag, sData, "", CStr(lvItem.Tag)) Then
            'cancel

            If (lvItem.Tag = "" And lvItem.Checked) Then
                lvItem.Checked = False
            End If

            Exit Sub
        End If

        If sData <> "" Then
            ' Type 11 must be numeric and forward must contain @; a value failing its test becomes
            ' empty, so abc for type 11 leaves the entry unchecked with its template text.
            Select Case lvItem.SubItems(2).Tag
                Case "11" ' numeric
                    If Not (IsNumeric(sData)) Then
                        sData = ""
                    Else
                        lvItem.Text = Replace(sTag, "...", sData)
                    End If
                Case "forward" ' is email
                    If InStr(1, sData, "@") = 0 Then
                        sData = ""
                    Else
                        lvItem.Text = Replace(sTag, "...", sData)
                    End If
                Case Else
                    lvItem.Text = Replace(sTag, "...", sData)
            End Select

        End If

        ' Tag is set before Checked because changing Checked raises ItemChecked again, which asks
        ' for a value only while Tag is still empty.
        lvItem.Tag = sData

        lvItem.Checked = Not (sData = "")

        If sData = "" Then lvItem.Text = sTag

    End Sub
	
    Private Sub ActionClick(ByRef lvItem As ListViewItem)
        Dim sTag As String

        ' popupItem tells the menu handlers which action receives the chosen folder.
        popupItem = lvItem

        sTag = CStr(lvItem.SubItems(1).Tag)

        lvRule.FocusedItem = lvItem

        activeMenuItemText = ""

        ' The menu opens at the last mouse position over lvAction, also when the action was
        ' checked from the keyboard.
        mMailFolder.Show(lvAction, iLastX, iLastY)

    End Sub
	
    Private Sub ShowRule(ByVal lvItem As System.Windows.Forms.ListViewItem)
        Dim get_i As Integer

        ' In state 0 or 1 the rule is focused and its record loaded; while a stored rule is being
        ' edited, focus goes back to that rule instead.
        If (iActiveIndex < 2) Then
            lvRule.FocusedItem = lvItem

            Class5.ParseItemId(lvItem.Name, get_i)

            ViewRule(CShort(get_i))
        Else
            lvRule.Items(oldSelectIndex).Focused = True
        End If

    End Sub
	
    Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
        On Error GoTo Exit_Sub

        ' Only text changed while txtName is the active control marks the rule as edited, so
        ' ViewRule filling the name from another control does not.
        If Not (Me.ActiveControl.Name = "txtName") Then Exit Sub
        lvSelectedIndexChanged()
Exit_Sub: 
        Err.Clear()
    End Sub
	
    Private Sub mDraft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mDraft.Click
        setPopItemText(eventSender, eventArgs)
    End Sub

    Private Sub setPopItemText(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Shared by the fixed spam, drafts and deleted items and the folder items added in
        ' mMailFolder_Opening; each item's Tag holds the folder UID.
        activeMenuItemText = eventSender.Tag

        Dim sCaption As String
        sCaption = CStr(eventSender.Text)

        Dim sText As String

        sText = popupItem.SubItems(1).Tag

        popupItem.Text = Replace(sText, "...", sCaption)
        ' Tag before Checked, so the ItemChecked raised here does not reopen the menu.
        popupItem.Tag = activeMenuItemText
        popupItem.Checked = Not (activeMenuItemText = "")

        ' A fixed item whose Tag was never filled, because no such folder was found, leaves the
        ' action unchecked with its template text.
        If (activeMenuItemText = "") Then
            popupItem.Text = sText
        End If

    End Sub

    Private Sub mDeleted_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mDeleted.Click
        setPopItemText(eventSender, eventArgs)
    End Sub

    Private Sub mSpam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mSpam.Click
        setPopItemText(eventSender, eventArgs)
    End Sub

    Private Sub mMailFolder_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles mMailFolder.Closing

        ' Closed without a choice: an action checked only to get a value is unchecked again.
        If activeMenuItemText = "" Then

            ' check again

            If popupItem.Tag = "" And popupItem.Checked Then

                popupItem.Checked = False
            End If
        End If

    End Sub

    Private Sub mMailFolder_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles mMailFolder.Opening

        ' The folder list is filled only while mDraft's text is numeric; otherwise the menu opens
        ' with the items it already has.
        If Not IsNumeric(mDraft.Text) Then Exit Sub

        Class5.common_0.ResourceLoadMenuStrings(mMailFolder)

        Dim dt As String

        ' Field order here is ROWID, Note, Subject, UID, unlike GetCmdName; Note gives the folder
        ' kind, Subject the caption and UID the value stored in the rule.
        dt = Class5.dbmail_0.Query("select ROWID,Note,Subject,UID from main where Type='9' and Length(DeletedTime)=0")

        Dim list() As String
        Dim li() As String

        list = Split(dt, vbNullChar)

        Dim I As Integer

        For I = 0 To UBound(list)
            li = Split(list(I), Chr(1))

            Dim mnuItem As ToolStripItem


            Select Case li(1)
                ' Inbox, outbox, sent and module folders are not offered as targets.
                Case "inbox", "outbox", "sent"
                Case "module"
                Case "spam"
                    mSpam.Tag = li(3)
                Case "drafts"
                    mDraft.Tag = li(3)
                Case "deleted"
                    mDeleted.Tag = li(3)
                Case Else
                    ' Other folders are added only when they have a caption, each wired to
                    ' setPopItemText with its UID as Tag.
                    If li(2) = "" Then GoTo Next_i

                    mnuItem = mMailFolder.Items.Add(li(2))
                    mnuItem.Tag = li(3)
                    AddHandler mnuItem.Click, AddressOf setPopItemText

            End Select
Next_i: 
        Next I


    End Sub

    Private Sub lvRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvRule.SelectedIndexChanged

        ' While a rule is being edited, ShowRule keeps focus on that rule instead of loading this
        ' one.
        If lvRule.FocusedItem Is Nothing Then Exit Sub
        ShowRule(lvRule.FocusedItem)

    End Sub

End Class
End Namespace

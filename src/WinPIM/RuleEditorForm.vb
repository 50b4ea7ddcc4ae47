' Edits the list of mail rules, each stored as one "Mail" setting named Rule1, Rule2 and so on,
' holding the rule name followed by tab-separated "code,value" entries for its checked conditions
' and actions. FillRule lists the stored rules, and selecting one runs ResetValue, which rebuilds
' the fixed condition and action rows from templates and then checks and fills the rows named in
' the stored text. User edits made through the lists, the folder menu, file dialogs or the input
' box go through changed(), which moves usState into an edit state and locks the rule list until
' SaveRule writes the text back. defUI records that settings were written, so that closing the
' form calls MhtBuilder.UpdateSettings.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.ComponentModel
Namespace WinPIM
Friend Class RuleEditorForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Edit state read by SetButton: 0 is idle, 2 means the shown rule has unsaved edits, and 1 is
    ''' treated like 2 except that Remove stays disabled and changed() leaves it as it is.
    ''' </summary>
    Private usState As Short
    ''' <summary>
    ''' Index in lvRule of the rule being edited when usState became 2; lvRuleSelected refocuses it
    ''' so the selection cannot move away from unsaved edits.
    ''' </summary>
    Private FromState As Short
    ''' <summary>
    ''' Last mouse position over lvAction in pixels, used as the position where FolderMenu opens.
    ''' </summary>
    Private mx, my As Integer
    ''' <summary>
    ''' The action row that a click in the folder menu will update.
    ''' </summary>
    Private myMenu As ListViewItem
    ''' <summary>
    ''' Folder UID chosen from FolderMenu; cleared before the menu opens so the Closing handler can
    ''' tell whether a choice was made.
    ''' </summary>
    Private re As String
    ''' <summary>
    ''' Set after a save or a removal so that closing the form pushes the settings through
    ''' MhtBuilder.UpdateSettings.
    ''' </summary>
    Private defUI As Boolean

    Public Sub New()
        InitializeComponent()
        AddHandler cmdCancel.Click, AddressOf cmdCancel_Click
    End Sub

    Private Sub frmRule_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form, which still goes through the unsaved-changes prompt in
        ' FormClosing.
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Escape
                Me.Close()

        End Select
    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        NewRule()
        ' ResetValue(0) rebuilds the blank template rows without loading any stored rule.
        ResetValue(0)
        Me.txtName.Focus()
    End Sub
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        Dim i As Integer

        If Me.lvRule.Items.Count = 0 Then Exit Sub
        If MsgBox(GetString(21909), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
        ' The stored value is overwritten with "//" rather than emptied. FillRule stops at the
        ' first empty RuleN, so an empty slot would hide every later rule, while "//" splits to a
        ' single field and is simply skipped.
        GetKeyID(lvRule.FocusedItem.Name, i)
        SetStringValue("Mail", "Rule" & i, "//")
        lvRule.Items.RemoveAt(lvRule.FocusedItem.Index)
        usState = 0
        SetButton()

        If lvRule.Items.Count <> 0 Then
            ' usState was reset above, so lvRuleSelected loads this rule instead of refocusing
            ' FromState.
            lvRuleSelected(lvRule.Items.Item(0))
        Else
            ResetValue(0)

        End If
        defUI = True


    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        If SaveRule() Then
            usState = 0
            SetButton()
        End If


    End Sub

    ''' <summary>
    ''' Validates and writes the rule behind lvRule's focused item. Returns False, with nothing
    ''' written, when the name is blank or when no condition or no action is checked.
    ''' </summary>
    Private Function SaveRule() As Boolean
        Dim i As Short
        Dim v As Integer
        Dim sTmp As String
        Dim re As Boolean

        If Trim$(txtName.Text) = "" Then
            MsgBox(GetString(20820), MsgBoxStyle.Exclamation)
            txtName.Focus()
            Exit Function
        End If
        ' re is reused as a flag: any checked condition sets it, and it is then cleared so the
        ' action loop can set it again.
        For i = 0 To lvCondition.Items.Count - 1
            If lvCondition.Items(i).Checked Then
                re = True
            End If
        Next
        If re Then
            re = False
        Else
            MsgBox(GetString(33209), MsgBoxStyle.Exclamation)
            lvCondition.Focus()
            Exit Function
        End If
        For i = 0 To lvAction.Items.Count - 1
            If lvAction.Items(i).Checked Then
                re = True
            End If
        Next
        If Not re Then
            MsgBox(GetString(33210), MsgBoxStyle.Exclamation)
            lvAction.Focus()
            Exit Function
        End If

        GetKeyID(lvRule.FocusedItem.Name, v)

        ' Each checked row adds "code,value". The code is SubItems(2).Tag (a number for
        ' conditions, a word such as copy for actions) and the value is the row's Tag. Example:
        ' name Work, a checked condition with code 11 and value 5, and copy with folder UID u7
        ' give "Work" & tab & "11,5" & tab & "copy,u7".
        For i = 0 To lvCondition.Items.Count - 1
            If lvCondition.Items(i).Checked Then
                If sTmp = "" Then
                Else
                    sTmp = sTmp & vbTab
                End If
                sTmp = sTmp & lvCondition.Items(i).SubItems(2).Tag & "," & lvCondition.Items(i).Tag

            End If
        Next
        For i = 0 To lvAction.Items.Count - 1
            If lvAction.Items(i).Checked Then
                If sTmp = "" Then
                Else
                    sTmp = sTmp & vbTab
                End If

                sTmp = sTmp & lvAction.Items(i).SubItems(2).Tag & "," & lvAction.Items(i).Tag

            End If
        Next

        SetStringValue("Mail", "Rule" & v, Me.txtName.Text & vbTab & sTmp)

        ' Only the list caption changes; the item's key, and so its stored rule number, stays the
        ' same.
        lvRule.FocusedItem.Text = txtName.Text
        SaveRule = True
        defUI = True


    End Function

    Private Sub frmRule_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save is enabled only while usState is not 0, that is, while there are edits. Choosing
        ' Cancel, or Yes followed by a failed validation, keeps the form open.
        If cmdSave.Enabled Then
            Select Case MsgBox(GetString(30404), MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    eventArgs.Cancel = True
                Case MsgBoxResult.Yes
                    If Not SaveRule() Then
                        eventArgs.Cancel = True
                    End If
            End Select
        End If

        If defUI And bolCloudExists Then MhtBuilder.UpdateSettings()
    End Sub

    Private Sub frmRule_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MhtBuilder.ResourceLoadFormStrings(Me)
        Me.Icon = Nothing
        usState = 0
        ' ResetValue(0) builds the rows before FillRule selects the first rule, which fills them
        ' again through ResetValue.
        SetButton()
        ResetValue(0)
        ResourceLoadForm(Me.lvRule)
        FillRule()
    End Sub
    ''' <summary>
    ''' Buttons follow usState: 0 allows picking, creating and removing rules; any other value locks
    ''' lvRule and New and enables Save and Cancel; 1 also disables Remove.
    ''' </summary>
    Private Sub SetButton()
        Dim re As Boolean

        re = (usState <> 0)
        lvRule.Enabled = Not (re)
        cmdNew.Enabled = Not (re)
        cmdRemove.Enabled = Not (usState = 1)
        cmdSave.Enabled = re
        cmdCancel.Enabled = re


    End Sub
    ''' <summary>
    ''' Reads Rule1, Rule2 and so on up to the first empty value. Entries with fewer than three tab
    ''' fields, such as the "//" left by removal, are skipped but still advance v, so each item key
    ''' "C_" &amp; v keeps its stored number.
    ''' </summary>
    Private Sub FillRule()
        Dim v As Short
        Dim tmpstr As String
        Dim TA As Object

        v = 1
        Do
            tmpstr = GetStringValue("Mail", "Rule" & v, "")
            If tmpstr = "" Then
                Exit Do
            Else
                TA = Split(tmpstr, vbTab)
                If UBound(TA) > 1 Then
                    lvRule.Items.Add("C_" & v, TA(0), "")
                End If
            End If
            v = v + 1
        Loop
        If lvRule.Items.Count <> 0 Then
            lvRuleSelected(lvRule.Items.Item(0))
        End If


    End Sub
    ''' <summary>
    ''' With V = 0 only the blank template is built; otherwise the stored rule V is parsed onto the
    ''' rows.
    ''' </summary>
    Private Sub ResetValue(ByVal V As Short)
        Dim v1 As String
        Dim TA() As String
        Dim k As Short
        Dim tmpstr As String
        Dim TA2 As Object

        Me.txtName.Text = ""

        ' Condition codes for the six rows, in order. Each row's key is "C_" & code, which is how
        ' stored conditions find their row.
        v1 = 1 & "," & 5 & "," & 2 & "," & 3 & "," & 11 & "," & 8
        TA = Split(v1, ",")
        With lvCondition
            .Items.Clear()
            .Items.Add(RVAL(33201, GetString(33007), "...", ""))
            .Items.Add(RVAL(33201, GetString(21921), "...", ""))
            .Items.Add(RVAL(33201, GetString(33008), "...", ""))
            .Items.Add(RVAL(33201, GetString(33012), "...", ""))
            .Items.Add(RVAL(33202, "...", "", ""))
            .Items.Add(GetString(33203))
            ' Rows 0 to 4 take a value. SubItems(1) shows a blue "..." as the edit target, and its
            ' Tag keeps the original caption, whose "..." is later replaced by the value. Row 5
            ' gets an empty SubItems(1), so it is a plain checkbox.
            For k = 0 To 4
                .Items.Item(k).Name = "C_" & TA(k)
                .Items.Item(k).SubItems.Add("...")
                .Items.Item(k).SubItems.Item(1).Tag = .Items.Item(k).Text
                .Items.Item(k).SubItems.Item(1).ForeColor = Color.Blue
                .Items.Item(k).SubItems.Add("")
                .Items.Item(k).SubItems.Item(2).Tag = TA(k)

            Next
            .Items.Item(5).Name = "C_" & TA(5)
            .Items.Item(5).SubItems.Add("")
            .Items.Item(5).SubItems.Add("")
            .Items.Item(5).SubItems.Item(2).Tag = TA(5)

        End With

        ' Action rows are keyed by these words, which are also the codes stored for them. The last
        ' row has no "..." edit target.
        TA = Split("move,copy,forward,sound,app,print", ",")
        With lvAction
            .Items.Clear()
            .Items.Add(RVAL(33204, "...", "", ""))
            .Items.Add(RVAL(33205, "...", "", ""))
            .Items.Add(RVAL(33206, "...", "", ""))

            .Items.Add(RVAL(63032, "...", "", ""))
            .Items.Add(RVAL(63033, "...", "", ""))
            .Items.Add(GetString(10012))

            For k = 0 To .Items.Count - 1
                .Items.Item(k).Name = TA(k)
                If k = .Items.Count - 1 Then
                    .Items.Item(k).SubItems.Add("")

                Else
                    .Items.Item(k).SubItems.Add("...")

                End If
                .Items.Item(k).SubItems.Item(1).Tag = .Items.Item(k).Text
                .Items.Item(k).SubItems.Item(1).ForeColor = Color.Blue
                .Items.Item(k).SubItems.Add("")
                .Items.Item(k).SubItems.Item(2).Tag = TA(k)

            Next

        End With
        If V <> 0 Then
            tmpstr = GetStringValue("Mail", "Rule" & V, "")
            TA = Split(tmpstr, vbTab)
            If UBound(TA) > 1 Then
                txtName.Text = TA(0)
            End If
            For k = 1 To UBound(TA)
                ' The limit of 2 keeps any commas inside the value; for example "forward,a,b"
                ' gives code forward and value "a,b".
                TA2 = Split(TA(k), ",", 2)
                ' A non-numeric code is an action looked up by its key; a numeric code maps to a
                ' condition row through "C_".
                If Not IsNumeric(TA2(0)) Then

                    With lvAction.Items.Item(TA2(0))

                        .Checked = True
                        Select Case .Index
                            Case 0, 1
                                ' Move and copy store a folder value; if GetMailStatusText returns
                                ' empty for it, the action is left unchecked.
                                tmpstr = Cntc.GetMailStatusText(TA2(1))

                                If tmpstr = "" Then
                                    .Checked = False
                                Else
                                    .Text = Replace(.SubItems.Item(1).Tag, "...", tmpstr)

                                End If

                            Case 2
                                .Text = Replace(.SubItems.Item(1).Tag, "...", TA2(1))

                            Case 3, 4
                                .Text = Replace(.SubItems.Item(1).Tag, "...", GetBrief(TA2(1)))
                        End Select
                        ' Tag keeps the raw stored value, which SaveRule writes back unchanged.
                        .Tag = TA2(1)

                    End With
                Else
                    With lvCondition.Items.Item("C_" & TA2(0))
                        .Checked = True
                        ' Row 5 has empty SubItems(1) text, so it keeps its own caption.
                        If .SubItems.Item(1).Text <> "" Then
                            .Text = Replace(.SubItems.Item(1).Tag, "...", TA2(1))
                        End If
                        .Tag = TA2(1)

                    End With
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Checking an action that has no value yet opens its editor, but only while lvAction has
    ''' focus. The checks made by ResetValue therefore neither open editors nor mark the rule
    ''' changed.
    ''' </summary>
    Private Sub lvAction_ItemChecked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckedEventArgs) Handles lvAction.ItemChecked
        On Error GoTo getout
        Dim Item As ListViewItem = eventArgs.Item
        If Item.Checked And Item.Tag = "" And Item.SubItems.Count > 1 Then
            If InStr(Item.SubItems(1).Tag, "...") And lvAction.Focused Then lvActionDblClick(Item)
        End If
        If lvAction.Focused Then changed()

getout:
    End Sub
    ''' <summary>
    ''' Routes an action row by index: 0 and 1 to the folder menu, 2 to the input box, 3 to a sound
    ''' file, and 4 to a program file. The last row has no editor.
    ''' </summary>
    Private Sub lvActionDblClick(ByVal Item As System.Windows.Forms.ListViewItem)
        changed()

        Select Case Item.Index
            Case 0, 1
                lvAction_Move(Item)

            Case 2
                lvCondition_Edit(Item)
            Case 3
                lvAction_Sounds("*.Wav;*.MP3|*.Wav;*.MP3", Item)
            Case 4
                lvAction_Sounds("*.exe;*.bat|*.exe;*.bat", Item)
        End Select

    End Sub

    Private Sub lvActionMouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvAction.MouseDown
        Dim itmx As ListViewItem

        itmx = lvAction.GetItemAt(eventArgs.X, eventArgs.Y)

        If itmx Is Nothing Then Exit Sub
        ' A click to the right of the first column, on a row whose edit cell still shows "...",
        ' opens that row's editor.
        If eventArgs.X > lvAction.Columns(0).Width And itmx.SubItems(1).Text = "..." Then
            lvActionDblClick(itmx)
        End If


    End Sub

    ''' <summary>
    ''' Cancelling the dialog unchecks a row whose caption still holds "...", meaning no value was
    ''' chosen. Choosing a file stores the full path in Tag and shows GetBrief of it in the caption.
    ''' </summary>
    Private Sub lvAction_Sounds(ByVal FileFilter As String, ByVal Item As System.Windows.Forms.ListViewItem)
        Dim ofd As New System.Windows.Forms.OpenFileDialog

        ofd.Filter = FileFilter


        If ofd.ShowDialog <> Windows.Forms.DialogResult.OK Then
            If Item.Checked Then
                If Item.Text.IndexOf("...") > 0 Then Item.Checked = False
            End If
        Else
            Item.Tag = ofd.FileName
            Item.Text = Replace(Item.SubItems.Item(1).Tag, "...", GetBrief(ofd.FileName))
            If Not Item.Checked Then Item.Checked = True
        End If
        ofd.Dispose()

    End Sub

    Private Sub lvAction_Move(ByRef Item As System.Windows.Forms.ListViewItem)
        Dim tmpstr As String

        ' myMenu records the target row for DoMenuClick, and re is cleared so FolderMenu_Closing
        ' can see when no folder was picked.
        myMenu = Item
        tmpstr = Item.SubItems(1).Tag
        Me.lvRule.FocusedItem = Item
        re = ""
        Call Me.FolderMenu.Show(Me.lvAction, mx, my)

    End Sub

    Private Sub lvActionMouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvAction.MouseMove
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ListViewMouseMove(lvAction, X, Y)
        ' Kept in pixels for lvAction_Move.
        mx = eventArgs.X
        my = eventArgs.Y
    End Sub
    Private Sub ListViewMouseMove(ByRef Myctrl As ListView, ByRef X As Single, ByRef Y As Single)
        Dim itmx As ListViewItem
        itmx = Myctrl.GetItemAt(X, Y)
        If itmx Is Nothing Then Exit Sub
        If X > VB6.PixelsToTwipsX(Myctrl.Columns(1).Width) And itmx.SubItems(1).Text = "..." Then
        End If
    End Sub

    ''' <summary>
    ''' Starts or continues an edit. With no rules, a new one is created first. A usState of 1 is
    ''' kept; otherwise it becomes 2 and the current rule index is saved in FromState. On Error
    ''' Resume Next covers a missing FocusedItem.
    ''' </summary>
    Private Sub changed()
        On Error Resume Next
        If Me.lvRule.Items.Count = 0 Then NewRule()
        If usState <> 1 Then
            usState = 2
            FromState = lvRule.FocusedItem.Index
            SetButton()
        End If

    End Sub

    Private Sub lvCondition_ItemChecked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckedEventArgs) Handles lvCondition.ItemChecked
        On Error GoTo getout
        Dim Item As ListViewItem = eventArgs.Item

        If Item.Checked And Item.Tag = "" And Item.SubItems.Count > 1 Then
            ' Works like lvAction_ItemChecked, except that the test is whether lvCondition is the
            ' active control.
            If InStr(Item.SubItems(1).Tag, "...") And Me.ActiveControl.Name = "lvCondition" Then lvCondition_Edit(Item)

        End If

        If Me.ActiveControl.Name <> "lvCondition" Then Exit Sub
        changed()
getout:
    End Sub

    Private Sub lvConditionMouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvCondition.MouseDown
        Dim itmx As ListViewItem

        itmx = lvCondition.GetItemAt(eventArgs.X, eventArgs.Y)

        If itmx Is Nothing Then Exit Sub
        ' A click on a row's "..." cell both marks the rule changed and opens the input box.
        If eventArgs.X > lvCondition.Columns(0).Width And itmx.SubItems(1).Text = "..." Then
            changed()
            lvCondition_Edit(itmx)
        End If

    End Sub
    ''' <summary>
    ''' Prompts with the caption template and the current Tag. Code 11 accepts only numbers, and
    ''' forward accepts only text containing "@". Rejected or empty input clears the value, unchecks
    ''' the row and restores the caption. Cancelling the box unchecks a row that was checked without
    ''' a value.
    ''' </summary>
    Private Sub lvCondition_Edit(ByRef Item As System.Windows.Forms.ListViewItem)
        Dim tmp1 As String
        Dim tmp As String
        tmp = Item.SubItems.Item(1).Tag
        Me.lvRule.FocusedItem = Item
        If MhtBuilder.InputBoxEx(tmp, tmp1, "", Item.Tag) Then
            If tmp1 <> "" Then
                Select Case Item.SubItems(2).Tag
                    Case CStr(11)
                        If IsNumeric(tmp1) Then
                            Item.Text = Replace(tmp, "...", tmp1)

                        Else
                            tmp1 = ""

                        End If
                    Case "forward"
                        If InStr(1, tmp1, "@") = 0 Then
                            tmp1 = ""
                        Else
                            Item.Text = Replace(tmp, "...", tmp1)
                        End If
                    Case Else
                        Item.Text = Replace(tmp, "...", tmp1)
                End Select
            End If
            ' Tag is set before Checked, so the ItemChecked handler raised by the next line sees a
            ' value and does not reopen this box.
            Item.Tag = tmp1
            Item.Checked = tmp1 <> ""
            If tmp1 = "" Then Item.Text = tmp
        ElseIf Item.Tag = "" And Item.Checked Then
            Item.Checked = False

        End If

    End Sub

    Private Sub lvConditionMouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvCondition.MouseMove
        Dim button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = (System.Windows.Forms.Control.ModifierKeys) \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ListViewMouseMove(lvCondition, x, y)

    End Sub

    Private Sub lvRuleSelected(ByVal Item As System.Windows.Forms.ListViewItem)
        Dim i As Integer

        ' While usState is 2, the selection is pushed back to FromState so the unsaved rule stays
        ' shown; otherwise the chosen rule is loaded.
        If usState < 2 Then
            lvRule.FocusedItem = Item
            GetKeyID(Item.Name, i)
            ResetValue(i)
        Else
            lvRule.Items.Item(FromState).Focused = True

        End If


    End Sub

    Private Sub lvRuleSelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvRule.SelectedIndexChanged
        If Not lvRule.FocusedItem Is Nothing Then lvRuleSelected(lvRule.FocusedItem)

    End Sub

    Private Sub txtName_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
        On Error GoTo getout

        ' Only typing marks the rule changed; the text that ResetValue sets is assigned while
        ' another control is active.
        If Me.ActiveControl.Name = "txtName" Then changed()

getout:
        Err.Clear()

    End Sub

    Private Sub mDraft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DraftMenuItem.Click
        DoMenuClick(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Shared by all folder menu entries: an entry's Tag is the folder UID and its Text is the
    ''' value shown in the caption. An entry with an empty Tag unchecks the row and restores its
    ''' caption.
    ''' </summary>
    Private Sub DoMenuClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)

        re = eventSender.Tag

        Dim TA As String
        Dim tmpstr As String = eventSender.Text

        TA = myMenu.SubItems.Item(1).Tag

        myMenu.Text = Replace(TA, "...", tmpstr)
        myMenu.Tag = re
        myMenu.Checked = re <> ""
        If re = "" Then myMenu.Text = TA
    End Sub

    Private Sub mDeleted_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DeletedMenuItem.Click
        DoMenuClick(eventSender, eventArgs)
    End Sub

    Private Sub mSpam_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SpamMenuItem.Click
        DoMenuClick(eventSender, eventArgs)
    End Sub

    Private Sub FolderMenu_Closing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles FolderMenu.Closing
        ' If the menu closes with no folder chosen, a row that was checked without a value is
        ' unchecked.
        If re <> "" Then Exit Sub
        If (myMenu.Tag = "" And myMenu.Checked) Then myMenu.Checked = False


    End Sub

    Private Sub FolderMenu_Opening(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles FolderMenu.Opening
        Dim dbh As WinPIM16.DBDirect
        ' The menu is built only while DraftMenuItem's text is numeric; that pass loads the menu
        ' strings and adds the folders.
        If Not IsNumeric(DraftMenuItem.Text) Then Exit Sub
        MhtBuilder.ResourceLoadMenuStrings(FolderMenu)

        dbh = Cloud
        Dim re As String = dbh.Query("select ROWID,Note,Subject,UID from main where Type='9' and Length(DeletedTime)=0")
        Dim TA() As String
        Dim TA2() As String
        Dim mnu As ToolStripItem


        ' Rows are separated by Chr(0) and fields by Chr(1), in query order ROWID, Note, Subject,
        ' UID. Note picks the case and UID becomes the menu Tag.
        TA = Split(re, Chr(0))
        Dim i As Integer
        For i = 0 To UBound(TA)
            TA2 = Split(TA(i), Chr(1))
            Select Case TA2(1)
                Case "inbox"
                Case "outbox"
                Case "sent"
                Case "module"
                Case "spam"
                    SpamMenuItem.Tag = TA2(3)
                Case "drafts"
                    DraftMenuItem.Tag = TA2(3)
                Case "deleted"
                    DeletedMenuItem.Tag = TA2(3)
                ' Other folders with a non-empty Subject become extra entries; inbox, outbox, sent
                ' and module are never offered.
                Case Else

                    If TA2(2) = "" Then
                    Else
                        mnu = FolderMenu.Items.Add(TA2(2))
                        mnu.Tag = TA2(3)
                        AddHandler mnu.Click, AddressOf DoMenuClick
                    End If
            End Select


        Next

    End Sub
End Class
End Namespace

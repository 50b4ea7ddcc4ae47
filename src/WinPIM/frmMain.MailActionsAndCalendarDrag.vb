' Handles the main form's mail actions and its calendar picture box. Ribbon and menu handlers pass
' their work to modules held on Class5. Mail-tree counts are refreshed after database changes, and
' DBChange events are marshalled onto the UI thread before method_270 runs. Deleting mail either
' moves items to Deleted or, for IMAP folders, starts a background move or copy thread after
' filling the shared fields string_0, string_1 and short_1. The calendar drag, drop and mouse
' handlers turn pointer positions into dates and item hits, and bool_13 sends them to other
' handlers instead.
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Used only to delete a folder on the server in method_280. It is separate from Class10_0,
    ''' which is replaced on every header load.
    ''' </summary>
    Dim class10_1 As New ImapMailSync

    'Mail
    Dim string_0 As String
    ''' <summary>
    ''' Account number of the selected IMAP folder, set in method_280. Its digit count also sets
    ''' where the folder path starts in the node name.
    ''' </summary>
    Dim short_1 As Short
    ''' <summary>
    ''' Comma-separated UIDs of the selected messages, filled in method_280 just before a background
    ''' IMAP thread starts.
    ''' </summary>
    Dim string_1 As String

    'Calendar

    Dim float_0 As Single '每行高度

    ''' <summary>
    ''' Passed as the third argument to method_290 on mouse down, where the drop handler passes
    ''' True.
    ''' </summary>
    Dim bool_11 As Boolean

    ''' <summary>
    ''' Set True when the left button goes down over an item whose kind is not 2, and cleared again
    ''' on drop.
    ''' </summary>
    Dim bool_15 As Boolean 'ctrl复制期间是否内部拖动

    ''' <summary>
    ''' In CurrentView 7, DeleteSelectedTasks opens only this task ID.
    ''' </summary>
    Dim int_12 As Integer

    ''' <summary>
    ''' Shows the unread text that method_271 rebuilds whenever the changed mail belongs to the
    ''' inbox.
    ''' </summary>
    Friend WithEvents Label_0 As Divelements.SandRibbon.Label

    ''' <summary>
    ''' Declared WithEvents so its events reach this form. StartHeaderLoad replaces it, and
    ''' method_278 calls SaveMessage on the current instance.
    ''' </summary>
    Private WithEvents Class10_0 As ImapMailSync


    ''' <summary>
    ''' Returns the solar term when the date has one and short_5 is not 2, otherwise the lunar date
    ''' text. short_5 = 1 picks symbol style and any other value picks name style, so short_5 = 2
    ''' always yields the name-style date.
    ''' </summary>
    Private Function GetLunarLabel(ByVal dateTime_6 As DateTime) As String
        With Class5.LunarCalendar
            If Class5.short_5 = 1 Then
                .ChineseDateType = Lunar.TypesOfChineseDate.ChineseDateSymbol
            Else
                .ChineseDateType = Lunar.TypesOfChineseDate.ChineseDateName
            End If

            .DateNow = dateTime_6
            If (.ChineseSolarTerm = "") Or (Class5.short_5 = 2) Then
                GetLunarLabel = .ChineseDate
            Else
                GetLunarLabel = .ChineseSolarTerm
            End If
        End With
    End Function

    Private Sub mnuTaskIndent_Click(sender As Object, e As System.EventArgs) Handles mnuTaskIndent.Click
        MoveFocusedTaskUp()
    End Sub
    Private Sub mnuTaskEdit_Click(sender As Object, e As System.EventArgs) Handles mnuTaskEdit.Click
        DeleteSelectedTasks()
    End Sub
    ''' <summary>
    ''' Opens tasks with ShowTask(id, False) rather than removing them. In view 7 it opens int_12;
    ''' otherwise it opens every selected row, whose Tag holds the task ID.
    ''' </summary>
    Private Sub DeleteSelectedTasks()
        If Class5.CurrentView = 7 Then
            Class5.taskModule.ShowTask(int_12, False)
        Else
            Dim i As Short
            For i = 0 To lvTask.Items.Count - 1
                If lvTask.Items(i).Selected Then
                    Class5.taskModule.ShowTask(CInt(lvTask.Items.Item(i).Tag), False)
                End If
            Next i
        End If
    End Sub

    Private Sub mnuTaskDone_Click(sender As Object, e As System.EventArgs) Handles mnuTaskDone.Click
        Button_11_Activate(sender, e)
    End Sub

    Private Sub mnuTaskDel_Click(sender As Object, e As System.EventArgs) Handles mnuTaskDel.Click
        OnRefreshTreeClick(sender, e)
    End Sub

    ''' <summary>
    ''' Refreshes a mail tree node through UpdateNodeCount, passing int_25 unchanged. With no key,
    ''' the folder of the current dbmail_0 record is matched against the Tag of the built-in nodes,
    ''' which must exist because Find(...)(0) on an empty result throws.
    ''' </summary>
    Private Sub method_271(Optional ByVal string_5 As String = "", Optional ByVal int_25 As Integer = 1)
        If string_5 = "" Then

            Select Case Class5.dbmail_0.GetField(DBMail.EMailFields.Folder)
                Case CInt(tvMail.Nodes.Find("inbox", True)(0).Tag)
                    Class5.mailModule.UpdateNodeCount(tvMail.Nodes.Find("inbox", True)(0), int_25)
                    ' Only an inbox change refreshes the unread label.
                    Label_0.Text = ResourceStrings.FormatString(32066, Class5.mailModule.GetUnreadCount(), "", "")
                Case CInt(tvMail.Nodes.Find("outbox", True)(0).Tag)
                    Class5.mailModule.UpdateNodeCount(tvMail.Nodes.Find("outbox", True)(0), int_25)
                    ' An outbox change also switches the module into outbox mode.
                    Class5.mailModule.SetOutboxMode(True)
                Case CInt(tvMail.Nodes.Find("drafts", True)(0).Tag)
                    Class5.mailModule.UpdateNodeCount(tvMail.Nodes.Find("drafts", True)(0), int_25)
                Case CInt(tvMail.Nodes.Find("spam", True)(0).Tag)
                    Class5.mailModule.UpdateNodeCount(tvMail.Nodes.Find("spam", True)(0), int_25)
                Case CInt(tvMail.Nodes.Find("deleted", True)(0).Tag)
                    Class5.mailModule.UpdateNodeCount(tvMail.Nodes.Find("deleted", True)(0), int_25)
                Case CInt(tvMail.Nodes.Find("sent", True)(0).Tag)
                    Class5.mailModule.UpdateNodeCount(tvMail.Nodes.Find("sent", True)(0), int_25)
                Case Else

                    ' User folders are named "C_" plus the folder ID. If no such node exists,
                    ' nothing is updated.
                    Dim m_Nodes As TreeNode() = tvMail.Nodes.Find("C_" & Class5.dbmail_0.GetField(DBMail.EMailFields.Folder), True)
                    Dim m_Node As TreeNode = Nothing
                    If m_Nodes.Length > 0 Then m_Node = m_Nodes(0)
                    If Not (m_Node Is Nothing) Then
                        Class5.mailModule.UpdateNodeCount(m_Node, int_25)
                    End If

            End Select


        Else
            ' With an explicit key, the node is looked up by that name, and a missing node is
            ' ignored.
            Dim M_Found As TreeNode() = tvMail.Nodes.Find(string_5, True)
            Dim M As TreeNode = Nothing
            If M_Found.Length > 0 Then M = M_Found(0)
            If Not (M Is Nothing) Then
                Class5.mailModule.UpdateNodeCount(M, int_25)
            End If

        End If
    End Sub

    Private Sub method_272() Handles DBMail_0.BindRecordeChange
        ' Shows the save-changes control only while CurrentView is 11.
        If Class5.CurrentView = 11 Then
            Call ShowSaveChangeControl()
        End If
    End Sub

    Private Sub method_273(ByVal short_7 As Short, ByVal string_5 As String, ByVal short_8 As Short) Handles DBMail_0.DBChange
        ' DBChange can arrive off the UI thread. Invoke runs method_270 synchronously on the
        ' form's thread with the same three arguments.
        If Me.InvokeRequired Then
            Me.Invoke(New Long7Delegate(AddressOf method_270), short_7, string_5, short_8)
        Else
            method_270(short_7, string_5, short_8)
        End If
    End Sub

    Private Sub ShowFocusedMail()

        ' An empty list shows the nomail.htm page. If no item has focus, nothing happens.
        If ((lvMail.Items.Count = 0)) Then
            ShowNoItem("nomail.htm")
        Else
            If Not (lvMail.FocusedItem Is Nothing) Then
                lvMail.FocusedItem.Selected = True
                ' The item's Tag holds the mail ID used to enable the matching buttons.
                UpdateMailButtons(CInt(lvMail.FocusedItem.Tag), False)
                lvMail.FocusedItem.EnsureVisible()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds the current dbmail_0 record to the list only if it passes every active filter. Passing
    ''' bool_21 = True skips all the filter checks.
    ''' </summary>
    Private Sub method_275(Optional ByVal bool_21 As Boolean = False)

        ' A runtime error does not stop the method; execution resumes at the following statement.
        On Error Resume Next

        If bool_21 = False Then
            ' Wrapping the sender in commas makes it match only a whole entry, so "b@y" is not
            ' found inside ",ab@y,".
            If InStr(Class5.dbmail_0.GetAllAccountsAddress(tvFilter, True, False, ""), "," & Class5.dbmail_0.GetField(DBMail.EMailFields.FromAddress) & ",") = 0 Then
                Exit Sub
            End If
            If (tvFilter.Nodes.Find("MailNotRead", True)(0).ImageKey = "OPTION_1") Then
                If (Class5.dbmail_0.GetField(DBMail.EMailFields.NotRead) = False) Then
                    Exit Sub
                End If
            End If
            If (tvFilter.Nodes.Find("MailNotReply", True)(0).ImageKey = "OPTION_1") Then
                ' Only the low two bits are tested. Values 1 to 3 exclude the mail, while 4 passes
                ' because 4 And 3 = 0.
                If (CInt(Class5.dbmail_0.GetField(DBMail.EMailFields.Forward_Replied)) And 3) > 0 Then
                    Exit Sub
                End If
            End If
            If tvFilter.Nodes.Find("MailHasAttach", True)(0).ImageKey = "OPTION_1" Then
                If (Class5.dbmail_0.GetField(DBMail.EMailFields.Attachments) = "") Then
                    Exit Sub
                End If
            End If
        End If

        Class5.mailModule.AddItem(Class5.dbmail_0.GetPointer())

        ' Status shows the list count alongside GetNativeMessageResult.
        SetStatusText(ResourceStrings.FormatString(30131, lvMail.Items.Count, lvMail.GetNativeMessageResult(), ""))

    End Sub

    Private Sub Button_10_Activate(sender As Object, e As System.EventArgs) Handles Button_10.Activate
        method_276("*", True, True, False)
    End Sub

    Private Sub Button_12_Activate(sender As Object, e As System.EventArgs) Handles Button_12.Activate
        My.Forms.frmRemote.Show()
    End Sub
    Private Sub Button_40_Activate(sender As Object, e As System.EventArgs) Handles Button_40.Activate
        Class5.dbmail_0.NewWindow("", 0, False)
    End Sub

    Private Sub MenuItem_1_Activate(sender As Object, e As System.EventArgs) Handles MenuItem_1.Activate
        ' Same call as Button_10 except that the third argument is False.
        method_276("*", True, False, False)
    End Sub

    ''' <summary>
    ''' string_5 needs at least three entries. Entry 1 must convert to Short and entry 2 to Integer.
    ''' A new ImapMailSync is created each time so its events come from the fresh instance.
    ''' </summary>
    Private Sub StartHeaderLoad(ByVal string_5 As String())
        Class10_0 = New ImapMailSync()
        ' The "header" transaction covers all writes made by SyncMessages.
        Class5.dbmail_0.BeginTransaction("header")
        ' If SyncMessages throws, Commit is not reached.
        Class10_0.SyncMessages(string_5(0), CShort(string_5(1)), CInt(string_5(2)), False)
        Class5.dbmail_0.Commit("header")
    End Sub

    Private Sub method_278(ByVal int_25 As Integer, ByVal string_5 As String())

        ' An empty code means int_25 is a progress percentage. The bar appears, reset to 0, only
        ' when it is hidden and below 100, and it hides once 100 arrives.
        If string_5(0) = "" Then

            If Not ProgressBar_0.Visible And int_25 < 100 Then
                ProgressBar_0.Visible = True
                ProgressBar_0.Value = 0
                ProgressBar_0.Text = ResourceStrings.GetString(32311)
            End If
            ProgressBar_0.Value = int_25
            If int_25 = 100 Then
                ProgressBar_0.Visible = False
            End If
        Else

            ' The string code is compared as a number: "9" saves a message through Class10_0, and
            ' "7" removes rows.
            Select Case string_5(0)
                Case 9
                    Class10_0.SaveMessage(string_5(1))
                Case 7
                    ' UIDs are separated by null characters. For example, "12" & vbNullChar & "15"
                    ' removes the keys "C_12" and "C_15".
                    Dim str_UIDList() As String = Split(string_5(1), vbNullChar)
                    Dim I As Integer

                    ' Batching the removals between BeginUpdate and EndUpdate avoids a redraw
                    ' after each row.
                    lvListView.BeginUpdate()

                    For I = 0 To UBound(str_UIDList)
                        lvListView.Items.RemoveByKey("C_" & str_UIDList(I))
                    Next
                    lvListView.EndUpdate()
            End Select
        End If

    End Sub

    '回复
    Private Sub Button_7_Activate(sender As Object, e As System.EventArgs) Handles Button_7.Activate
        If Not lvMail.FocusedItem Is Nothing Then
            ' Outside the search node, the URL path of the bound document is passed along. In
            ' search results an empty path is passed.
            If tvMail.SelectedNode.Name <> "search" Then
                Class5.dbmail_0.Reply(CInt(lvMail.FocusedItem.Tag), False, Class5.dbmail_0.BindDocument.Url.AbsolutePath)
            Else
                Class5.dbmail_0.Reply(CInt(lvMail.FocusedItem.Tag), False, "")
            End If
        End If
    End Sub
    '回复所有人
    Private Sub Button_8_Activate(sender As Object, e As System.EventArgs) Handles Button_8.Activate
        If Not lvMail.FocusedItem Is Nothing Then
            If tvMail.SelectedNode.Name = "search" Then
                Class5.dbmail_0.Reply(CInt(lvMail.FocusedItem.Tag), True, "")
            Else
                Class5.dbmail_0.Reply(CInt(lvMail.FocusedItem.Tag), True, Class5.dbmail_0.BindDocument.Url.AbsolutePath)
            End If
        End If
    End Sub

    Private Sub Button_9_Activate(sender As Object, e As System.EventArgs) Handles Button_9.Activate
        If Not lvMail.FocusedItem Is Nothing Then
            If tvMail.SelectedNode.Name = "search" Then
                ' The Tag is passed to Forward as is, and the search node again gets an empty
                ' path.
                Call Class5.dbmail_0.Forward(lvMail.FocusedItem.Tag, "", True)
            Else
                Call Class5.dbmail_0.Forward(lvMail.FocusedItem.Tag, Class5.dbmail_0.BindDocument.Url.AbsolutePath, True)
            End If
        End If
    End Sub

    '根据当前的快速工具条决定是删除邮件还是便笺
    Private Sub OnFocusedAction(sender As Object, e As System.EventArgs)
        If tvMail.Focused Then
            mMailDel_Click(sender, e)
        Else
            method_280()
        End If
    End Sub

    ''' <summary>
    ''' Deletion happens only in view 13. In every other view, int_13 is moved to Deleted and
    ''' method_203 runs.
    ''' </summary>
    Private Sub method_280()

        If Class5.CurrentView = 13 Then
            Class5.dbmail_0.CheckChange_MailNote()

            ' A focused FOLDER node means the folder itself is deleted. A local folder is removed
            ' from the tree only when mailModule.Delete returns True.
            If tvMail.Focused And tvMail.SelectedNode.ImageKey = "FOLDER" Then
                If Not tvMail.SelectedNode.Name Like "folder_*" Then
                    Dim Str_Clause As String = " " & ResourceStrings.GetString(20403)
                    If Class5.mailModule.Delete(CStr(tvMail.SelectedNode.Tag), -1, StripCount(tvMail.SelectedNode.Text) & Str_Clause) Then
                        tvMail.SelectedNode.Remove()
                    End If
                Else
                    ' Any answer other than No goes ahead.
                    Dim str_Prompt As String = ResourceStrings.FormatString(30184, tvMail.SelectedNode.Text, ResourceStrings.GetString(20403), "")
                    If MsgBox(str_Prompt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.No Then
                        Dim ID As String
                        ID = Class5.mailModule.GetFolderName()
                        ' The server folder is deleted first. If that fails, the error is shown
                        ' and local data is left untouched.
                        If Not class10_1.DeleteFolder(ID, Class5.mailModule.GetAccountNumber(Nothing)) Then
                            MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        Class5.mailModule.DeleteFolderItems(Class5.mailModule.GetAccountNumber(Nothing), ID, "")

                        ' Single quotes are doubled so the ROWID stays a valid SQL literal.
                        Class5.dbmail_0.Execute("delete from [Main] where ROWID='" & Replace(CStr(tvMail.SelectedNode.Tag), "'", "''") & "'", True)

                        Class5.common_0.PlaySound(WinPIM15.Common.YQSound.OPTYPE_DEL, 1)
                        tvMail.SelectedNode.Remove()
                    Else
                        Exit Sub
                    End If

                End If
            Else
                Dim IDList As String = Class5.GetSelectedIds(lvMail)
                ' No selected rows means nothing to do.
                If IDList = "" Then Exit Sub
                ' Mail already in the deleted folder, or any mail when Class5.bool_21 is set, is
                ' deleted through mailModule.Delete instead of being moved.
                Dim BoolCheck As Boolean = (tvMail.SelectedNode.Name = "deleted") Or Class5.bool_21

                If Not BoolCheck Then
                    ' For example, "3,7" becomes "3','7", and the surrounding ('...') then gives
                    ' ('3','7').
                    IDList = Replace(Replace(IDList, "'", "''"), ",", "','")
                    If Not tvMail.SelectedNode.Name Like "folder_*" Then

                        Class5.dbmail_0.Move(IDList, Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Deleted))


                    Else

                        short_1 = Class5.mailModule.GetAccountNumber(Nothing)
                        string_2 = Class5.smethod_86("MailAccount" & CStr(short_1), "Map_deleted", "")
                        Dim String_7 As String
                        String_7 = Class5.dbmail_0.Query("select UID from main where ROWID in ('" & IDList & "')")
                        String_7 = Replace(String_7, vbNullChar, ",")
                        ' Skips "folder_", the account digits and one more character. With account
                        ' 2, "folder_2/Work" yields "Work".
                        string_0 = Mid(tvMail.SelectedNode.Name, 9 + short_1.ToString().Length)
                        string_1 = String_7
                        ' If no deleted-folder mapping exists, or the selected node ends with "/"
                        ' plus the mapping (e.g. "/Trash"), the move thread runs and the rows move
                        ' to Deleted locally. Otherwise the copy thread runs and the rows are
                        ' deleted locally. Each thread is started before the local change and runs
                        ' alongside it.
                        If (string_2 = "") Or ("/" & string_2) = Strings.Right(tvMail.SelectedNode.Name, Len(string_2) + 1) Then
                            Dim Th_MailMove As New System.Threading.Thread(AddressOf RunImapMove)
                            Th_MailMove.Start()

                            Class5.dbmail_0.Move(IDList, Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Deleted))

                        Else
                            Dim Th_Delete As New System.Threading.Thread(AddressOf RunImapCopy)
                            Th_Delete.Start()
                            Class5.dbmail_0.Execute("delete from [Main] where ROWID in ('" & IDList & "')", False)

                        End If

                    End If

                ElseIf Class5.mailModule.Delete(IDList, -1, "") Then
                End If
                UpdateTitle()
            End If
        Else
            Class5.dbmail_0.Move(int_13, Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Deleted))
            Call method_203()
        End If
    End Sub

    Private Sub method_281(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles picCal.DragDrop
        ' While bool_13 is set, the drop goes to method_323.
        If bool_13 Then
            method_323(sender, e, False)
            Exit Sub
        End If

        Dim point0 As New Point(e.X, e.Y)
        ' Drag coordinates are in screen space and must be converted before hit-testing.
        point0 = picCal.PointToClient(point0)

        dateTime_2 = method_290(point0.X, point0.Y, True)
        ' A drop that did not come from lvPlan shows DragMenu at the drop point. Items dragged
        ' from lvPlan go straight to method_363 with the drop date.
        If Not lvPlan.Focused Then
            DragMenu.Show(picCal, point0)
        Else
            method_363(lvPlan, dateTime_2)
        End If
        bool_15 = False
        bool_14 = False

    End Sub

    Private Sub method_282(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles picCal.DragEnter
        Dim point0 As Point
        ' While bool_10 is set, no drag effect is assigned.
        If bool_10 Then
            Return
        End If
        If bool_13 Then
            point0 = New Point(e.X, e.Y)
            point0 = picCal.PointToClient(point0)
            ' Starts auto-scrolling when the pointer is within struct1_0.Minor of either edge.
            ' With Minor 20, Value 100 and Y 110, the offset is 10, which is below 20 and not
            ' negative, so scrolling goes UP if Value > 0. DOWN needs the pointer near the panel
            ' bottom and the scroll bar not yet at its maximum.
            If (PanelPreview.Panel2.Height - (point0.Y - vsCalendar.Value) < struct1_0.Minor) And vsCalendar.Value <> vsCalendar.Maximum Then
                Timer_0.Tag = "DOWN"
                Timer_0.Enabled = True
            End If
            If (point0.Y - vsCalendar.Value < struct1_0.Minor) And (point0.Y - vsCalendar.Value >= 0) And vsCalendar.Value > 0 Then
                Timer_0.Tag = "UP"
                Timer_0.Enabled = True
            End If
        End If

        ' Drags from outside lvPlan always get Move. From lvPlan, Copy is offered only for a
        ' ListViewItem array.
        If Not lvPlan.Focused Then
            e.Effect = DragDropEffects.Move
            Return
        End If

        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then e.Effect = DragDropEffects.Copy Else e.Effect = DragDropEffects.None
    End Sub
    Private Sub method_283(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles picCal.DragOver
        ' DragOver reuses the DragEnter logic so auto-scroll and the effect update as the pointer
        ' moves.
        method_282(sender, e)
    End Sub


    Private Sub OnCalendarDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If bool_10 Then
            Exit Sub
        End If

        If Not bool_13 Then
            Dim short_7 As Short
            ' method_288 hit-tests the click, returning the item ID and setting its kind through
            ' short_7. A result of 0 means empty space.
            Dim int_25 As Integer = method_288(Date.MinValue, short_7)
            If int_25 = 0 Then
                ' An empty spot opens a new appointment only when CurrentView is 7.
                If (Class5.CurrentView = 7) Then Class5.dbappointment_0.NewWindow(dateTime_0, "", Date.MinValue, Date.MinValue, "", "", "", False)
                Exit Sub
            End If

            ' Kinds 1 to 5 open the appointment, task, mail, contact or note viewer.
            Select Case short_7
                Case 1 : Class5.calendarModule.ShowAppointment(int_25, 0, dateTime_0, False)
                Case 2 : Class5.taskModule.ShowTask(int_25, False)
                Case 3 : Class5.dbmail_0.Show(int_25, False, "")
                Case 4 : Class5.dbcontact_0.Show(int_25, False, "", "")
                Case 5 : Class5.dbnote_0.Show(int_25, False, "", "")
            End Select
        Else
            method_324(sender, e, False)
        End If
    End Sub

    Private Sub method_285(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picCal.MouseDown

        ' Focus goes to the info panel or the scroll bar first, and picCal becomes the active
        ' control again at the end.
        If PanelCalendarInfo.Visible Then
            PanelCalendarInfo.Focus()
        ElseIf vsCalendar.Visible Then
            vsCalendar.Focus()
        End If

        ' A double click is handled only for the left button. Any second click then stops here.
        If e.Clicks = 2 Then
            If e.Button = MouseButtons.Left Then
                OnCalendarDoubleClick(sender, e)
            End If
            Exit Sub
        End If

        If bool_10 Then
            Exit Sub
        End If

        If bool_13 Then
            method_327(sender, e, False)
            Exit Sub
        End If

        Dim short_7 As Short, Shift As Short

        'Click
        Dim short_9 As Short = e.Button \ &H100000
        ' Shift gives 1, Ctrl 2 and Alt 4.
        Shift = (Control.ModifierKeys \ &H10000)

        Dim Time_0 As Date
        Time_0 = method_290(e.X, e.Y, bool_11)

        If Time_0 <> Date.MinValue Then
            ' bool_8 picks the week-layout selection routine over the month one.
            If Not bool_8 Then Call method_262(Time_0, 0) Else method_293(Time_0)

            If Class5.CurrentView = 7 Then
                Dim rect0 As Rectangle
                Dim Str_Tag As Object
                method_286(Time_0, rect0)
                ' Checks the 16×8 area at the bottom-right corner of the day cell. Button_15 fires
                ' when the day's items need more height than the cell has. For example, in month
                ' view with Minor 15 and 4 items, (3 + 2) × 15 = 75, which exceeds a 60-pixel
                ' cell.
                If e.X >= rect0.Right - 16 + 1 And e.X <= rect0.Right + 1 And e.Y >= rect0.Bottom - 8 + 1 And e.Y <= rect0.Bottom + 1 Then
                    Str_Tag = Split(Class5.calendarModule.GetCombinedDayList(Time_0, Date.MinValue), ",")
                    If bool_8 Then
                        If (rect0.Bottom - rect0.Top) < (UBound(Str_Tag) + 1) * struct1_0.Minor Then Button_15_Activate(sender, e)
                    Else
                        If (rect0.Bottom - rect0.Top) < (UBound(Str_Tag) + 2) * struct1_0.Minor Then Button_15_Activate(sender, e)
                    End If
                End If
            End If

        End If

        bool_14 = False
        ' Stores the press position for later mouse handlers.
        float_3 = e.X
        float_2 = e.Y

        If short_9 = 1 Then
            ' method_288 is called even when Time_0 is Date.MinValue.
            If method_288(Time_0, short_7) <> 0 Then
                If short_7 <> 2 Then
                    bool_15 = True
                End If
            End If
        End If
        Me.ActiveControl = picCal

    End Sub

    ''' <summary>
    ''' Returns the item area of a day cell, shifted down one row by the shared step at the end.
    ''' </summary>
    Private Sub method_286(ByVal dateTime_6 As Date, ByRef rectangle_0 As Rectangle)

        If bool_8 Then
            rectangle_0 = GetWeekdayCellBounds(dateTime_6)
            ' Week layout: the rectangle from GetWeekdayCellBounds loses one row height here, and the shared
            ' step below adds it back to Y.
            rectangle_0.Height -= (struct1_0.Minor)
        Else
            Dim intCol As Short, intRow As Short
            ' Column and row are 1-based. For example, int_5 10, float_1 100 and column 3 give X =
            ' 212 and Width = 96, a 2-pixel inset on each side.
            method_267(dateTime_6, intCol, intRow)
            rectangle_0.X = (int_5 + (intCol - 1) * float_1 + 2)
            rectangle_0.Y = (int_4 + struct1_0.Minor + (intRow - 1) * float_0)
            rectangle_0.Width = (float_1 - 4)
            rectangle_0.Height = (float_0 - int_10 - 8)
        End If

        rectangle_0.Y += (struct1_0.Minor)

    End Sub


    ''' <summary>
    ''' Weekday(d, 2) numbers Monday as 1. Mon–Wed fill the left column and Thu–Sat the right
    ''' column. Sunday starts at row 2.5 in the right column. For days 6 and 7 the height drops by
    ''' half a row: with float_0 100, Saturday sits at int_4 + 200 and Sunday at int_4 + 250, each
    ''' 46 high.
    ''' </summary>
    Private Function GetWeekdayCellBounds(ByVal dateTime_6 As Date) As System.Drawing.Rectangle

        '上下留4像素边缘来拖放便于创建NEW

        Dim DayNum As Short = Weekday(dateTime_6, 2)
        Dim DayRect As New Drawing.Rectangle

        Select Case DayNum
            Case 1, 2, 3
                DayRect.X = int_5
                DayRect.Y = CInt(int_4 + (DayNum - 1) * float_0)
            Case 4, 5, 6
                DayRect.X = CInt(int_5 + 1 + float_1)
                DayRect.Y = CInt(int_4 + (DayNum - 4) * float_0)
            Case 7
                DayRect.X = CInt(int_5 + 1 + float_1)
                DayRect.Y = CInt(int_4 + 2.5 * float_0)
        End Select

        DayRect.Width = CInt(float_1 - 1)
        DayRect.Height = CInt(float_0 - 4)
        If DayNum > 5 Then DayRect.Height = CInt(DayRect.Height - float_0 / 2)

        Return DayRect
    End Function
End Class
End Namespace

' Drives the finder form's report list. The load handler fills the controls and caches the five
' record stores, the resize handler lays the controls out, and the list view's mouse and key
' events open rows, delete rows or show a menu. Each bulk action (delete, set categories, set
' access) first calls method_44, which walks the selected rows and splits their ids into five
' comma-separated lists, one per store. It then runs SQL for each non-empty list. Tabs 1 to 5 keep
' a plain id in each row's Tag, while tabs 6 and 7 parse the id from the row's Name and use the
' Tag to pick the store. method_52 refreshes the status bar counts after selection or list
' changes.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmFinder
    Inherits Form
    ' The user's own mail addresses (a form field, not Class5.string_0).
    Private string_0 As String

    ''' <summary>
    ''' Sets up the form in a fixed order: resource captions, list icons, tab state, the type combo,
    ''' the caption, cached store references and layout. bool_16 is set only at the end, and the
    ''' close handler clears it again.
    ''' </summary>
    Private Sub frmFinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bool_15 Then My.Forms.frmMain.method_43()
        common_0.ResourceLoadFormStrings(Me)

        PanelSearch.BackColor = TabPage1.BackColor

        lvReport.SmallImageList = My.Forms.frmMain.ImageList1
        Class5.dbcontact_0.GetFieldCaption()
        ' The tab is reset to the first page only when bool_15 is False. Either way the tab
        ' handler is called by hand so the page-dependent controls match the selected page.
        If bool_15 = False Then TabStrip.SelectedIndex = 0
        TabStrip_SelectedIndexChanged(TabStrip, e)
        With cboType
            .Items.Add(ResourceStrings.GetString(10700))
            .Items.Add(ResourceStrings.GetString(21723))
            .Items.Add(ResourceStrings.GetString(21724))
            .Items.Add(ResourceStrings.GetString(21725))
            ' Index 3 preselects the fourth of the four entries just added.
            .SelectedIndex = 3
        End With
        method_32()
        cmdStatistic.Text = ResourceStrings.GetString(21922) & " >>"

        ' The addresses are lower-cased once here and kept in the form field for later
        ' comparisons.
        string_0 = LCase(Class5.dbmail_0.GetAllAccountsAddress(Nothing, True, False, ""))
        DBContact_0 = Class5.dbcontact_0
        DBAppointment_0 = Class5.dbappointment_0
        DBTask_0 = Class5.dbtask_0
        DBNote_0 = Class5.dbnote_0
        DBMail_0 = Class5.dbmail_0
        ' Called once by hand because the form's layout depends on sizes that are only final after
        ' the controls above are filled; passing Nothing is fine because the handler never reads
        ' e.
        frmFinder_Resize(sender, Nothing)

        ' The setting is in seconds and AutoPopDelay is in milliseconds, so the default of 10
        ' gives 10000.
        cTT.AutoPopDelay = CDbl(Class5.smethod_86("Setting", "TipsTime", 10)) * 1000
        cTT.SetToolTip(lvReport, " ")
        cTT.Tag = ""
        bool_16 = True
    End Sub

    ''' <summary>
    ''' Rebuilds the caption from resource text and Class5.string_4, clears the search box and
    ''' refreshes the counts in the status bar.
    ''' </summary>
    Private Sub method_32()
        Text = ResourceStrings.GetString(2000) & " - " & Class5.string_4 & " - " & ResourceStrings.GetString(10458)
        Class5.dbcontact_0.GetFieldCaption()
        txtFind.Text = ""
        method_52()
    End Sub

    ''' <summary>
    ''' Picks a key from name and gender: an empty last name gives "COMPANY" whatever the gender,
    ''' gender 0, 1 or 2 picks among the other three, and any other gender with a non-empty last
    ''' name falls through and returns Nothing.
    ''' </summary>
    Private Function method_33(ByVal lastName As String, ByVal gender As Short) As String
        If lastName <> "" Then
            Select Case gender
                Case 0
                    Return "Contact"
                Case 1
                    Return "WOMAN"
                Case 2
                    Return "MAN"
            End Select
        Else
            Return "COMPANY"
        End If
    End Function

    Private Sub frmFinder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Errors are skipped statement by statement, so one failed size assignment does not stop
        ' the rest of the layout.
        On Error Resume Next

        With lvReport
            ' The list fills the space above the status bar with a 10 pixel margin, and gives up
            ' the statistics frame's height plus 10 more when that frame is shown.
            .Height = ClientRectangle.Height - .Top - StatusBar1.Height - 10 - IIf(fraStatistic.Visible, fraStatistic.Height + 10, 0)
            .Width = ClientRectangle.Width - .Left - 10
        End With

        If fraStatistic.Visible Then
            fraStatistic.Top = lvReport.Top + lvReport.Height + 10
        End If

        With TabStrip
            .Width = ClientRectangle.Width - .Left - 10
            .Refresh()
        End With

        With PanelSearch
            .Width = TabStrip.Width - .Left - 15
        End With

        With fraStatistic
            .Width = TabStrip.Width
        End With

        With txtResult
            ' Works in twips so the right margin is 180 twips, which is 12 pixels at 96 DPI, and
            ' converts the result back to pixels.
            .Width = TwipsToPixelsX(PixelsToTwipsX(fraStatistic.Width) - PixelsToTwipsX(.Left) - 180)
        End With

        With cmdFind
            ' The buttons are right-aligned only when the panel leaves more than 350 pixels to
            ' their left; otherwise they keep their designed position. This must run before
            ' method_34 and cmdGroup, which are placed relative to cmdFind.Left.
            If PanelSearch.Width - .Width > 350 Then
                .Left = PanelSearch.Width - .Width
                chkAppend.Left = .Left
                cmdFindSubset.Left = .Left
                cmdStatistic.Left = .Left
                cmdSum.Left = .Left + 10
            End If
        End With

        method_34(cboFields)
        method_34(cboValue)
        method_34(txtFind)

        With cmdGroup
            .Left = cmdFind.Left - .Width - 25
        End With

        With txtGroup
            .Width = cmdGroup.Left - .Left - 10
        End With
        Class5.FitColumns(lvReport)
    End Sub

    ''' <summary>
    ''' Stretches a control so its right edge stops 25 pixels left of cmdFind, so cmdFind must
    ''' already be positioned when this runs.
    ''' </summary>
    Private Sub method_34(ByVal ctl As Control)
        With ctl
            .Width = cmdFind.Left - .Left - 25
        End With
    End Sub

    ''' <summary>
    ''' Drops the cached store references and clears bool_16 and ReportMode, undoing what the load
    ''' handler set.
    ''' </summary>
    Private Sub frmFinder_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        bool_16 = False
        DBContact_0 = Nothing
        DBAppointment_0 = Nothing
        DBTask_0 = Nothing
        DBNote_0 = Nothing
        DBMail_0 = Nothing
        ReportMode = False
    End Sub

    ''' <summary>
    ''' short_1 remembers the last sorted column. Clicking it again flips between ascending and
    ''' descending, while a new column keeps the current direction and falls back to ascending only
    ''' if none was set. A new comparer is assigned each time, which makes the list re-sort at once.
    ''' </summary>
    Private Sub lvReport_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvReport.ColumnClick
        If (e.Column <> short_1) Then
            short_1 = e.Column
            If (lvReport.SortDirection = SortOrder.None) Then
                lvReport.SortDirection = SortOrder.Ascending
            End If
        ElseIf (lvReport.SortDirection = SortOrder.Ascending) Then
            lvReport.SortDirection = SortOrder.Descending
        Else
            lvReport.SortDirection = SortOrder.Ascending
        End If
        lvReport.ListViewItemSorter = New ListViewItemComparer(e.Column, lvReport.SortDirection, lvReport)
    End Sub

    Private Sub lvReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvReport.KeyDown
        If (e.KeyCode = System.Windows.Forms.Keys.Delete) Then
            method_41()
        End If
    End Sub

    Private Sub lvReport_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvReport.MouseDoubleClick
        method_38(lvReport.GetItemAt(e.X, e.Y))
    End Sub

    ''' <summary>
    ''' Opens the record behind a row in its own window. Folder rows and tab 6 rows do nothing.
    ''' </summary>
    Private Sub method_38(ByVal lvItem As ListViewItem)
        Dim all As Long
        If Not lvItem Is Nothing Then
            If lvItem.ImageKey = "Folder" Then Exit Sub
            ' On tabs 1 to 5 the Tag itself is the record id. On tab 7 the id is parsed from the
            ' Name into all, and the Tag value picks which store opens it.
            Select Case ((TabStrip.SelectedIndex) + 1)
                Case 1
                    Call Class5.dbcontact_0.Show(CInt(lvItem.Tag), False, "", string_5)
                Case 2
                    Call calendarModule.ShowAppointment(CInt(lvItem.Tag), 0, Date.MinValue, False)
                Case 3
                    Call Class5.dbtask_0.Show(CInt(lvItem.Tag), False)
                Case 4
                    Call Class5.dbnote_0.Show(CInt(lvItem.Tag), False, "", string_5)
                Case 5
                    Call Class5.dbmail_0.Show(CInt(lvItem.Tag), False, string_5)
                Case 7
                    Class5.ParseItemId(lvItem.Name, all)
                    Select Case lvItem.Tag
                        Case 30110S
                            Call Class5.dbcontact_0.Show(all, False, "", "")
                        Case 30114S
                            Call calendarModule.ShowAppointment(all, 0, Date.MinValue, False)
                        Case 30115S
                            Call Class5.dbtask_0.Show(all, False)
                        Case 30117S
                            Call Class5.dbnote_0.Show(all, False, "", "")
                        Case 10414S
                            Call Class5.dbmail_0.Show(all, False, "")
                    End Select
            End Select
        End If
    End Sub

    Private Sub lvReport_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvReport.MouseMove
        int_1 = e.X
        int_2 = e.Y
    End Sub

    Private Sub lvReport_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvReport.MouseUp
        ' The .NET MouseButtons values are divided down to VB6-style codes, so the right button
        ' (&H200000) becomes 2. Modifier keys become 1, 2 or 4 for Shift, Control or Alt.
        Dim Button As Short = e.Button \ &H100000
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        Dim X As Single = e.X
        Dim Y As Single = e.Y
        Dim item As ListViewItem = lvReport.GetItemAt(CInt(X), CInt(Y))
        Select Case Button
            Case &H2S
                ' The menu opens only on a right click over a row. On the first tab the contact
                ' store's pointer is moved to that row's record first, so menu commands act on it.
                If Not item Is Nothing Then
                    Select Case ((TabStrip.SelectedIndex) + 1)
                        Case 1
                            Call object_0.SetPointer(item.Tag)
                        Case Else
                    End Select
                    ContactItemMenu.Show(CType(sender, Control), e.X, e.Y)
                End If
            Case Else
        End Select
        method_52()
    End Sub

    ''' <summary>
    ''' Deletes the selected rows. The id lists come from method_44 without removing rows, and the
    ''' rows leave the list through method_45 only after the database work.
    ''' </summary>
    Private Sub method_41()
        Dim contactIds As String
        Dim appointmentIds As String
        Dim taskIds As String
        Dim noteIds As String
        Dim mailIds As String
        Dim result As Boolean
        If (lvReport.Items.Count = 0) Then
            Return
        End If
        ' From here on errors are skipped, so a failing statement does not stop the remaining
        ' lists or the list refresh.
        On Error Resume Next
        method_44(contactIds, appointmentIds, taskIds, noteIds, mailIds, False)
        ' Tab 6 needs a confirmation and then deletes rows straight from each store's Main table.
        ' For notes and mail, ExecuteBody runs the same delete as well.
        If (TabStrip.SelectedIndex + 1 = 6) Then
            If (MsgBox(ResourceStrings.GetString(21938), (MsgBoxStyle.Question + (MsgBoxStyle.OkCancel + MsgBoxStyle.Critical))) <> MsgBoxResult.Ok) Then
                Return
            End If
            If (contactIds <> "") Then
                ' An id list such as 3,7 becomes '3','7' inside the IN clause.
                Class5.dbcontact_0.Execute(("delete from [Main] where ROWID in ('" & Replace(contactIds, ",", "','") & "')"), False)
            End If
            If (appointmentIds <> "") Then
                Class5.dbappointment_0.Execute(("delete from [Main] where ROWID in ('" & Replace(appointmentIds, ",", "','") & "')"), False)
            End If
            If (taskIds <> "") Then
                Class5.dbtask_0.Execute(("delete from [Main] where ROWID in ('" & Replace(taskIds, ",", "','") & "')"), False)
            End If
            If (noteIds <> "") Then
                Class5.dbnote_0.Execute(("delete from [Main] where ROWID in ('" & Replace(noteIds, ",", "','") & "')"), False)
                Class5.dbnote_0.ExecuteBody(("delete from [Main] where ROWID in ('" & Replace(noteIds, ",", "','") & "')"))
            End If
            If (mailIds <> "") Then
                Class5.dbmail_0.Execute(("delete from [Main] where ROWID in ('" & Replace(mailIds, ",", "','") & "')"), False)
                Class5.dbmail_0.ExecuteBody(("delete from [Main] where ROWID in ('" & Replace(mailIds, ",", "','") & "')"))
            End If
            method_45()
        Else
            ' The other tabs hand each list to its module with -1 and an empty string. result
            ' keeps only the return of whichever call ran last, and that value decides whether the
            ' rows are removed from the list.
            If (contactIds <> "") Then
                result = contactModule.TryExecute(contactIds, -1, "")
            End If
            If (appointmentIds <> "") Then
                result = calendarModule.SearchAppointments(appointmentIds, -1, "")
            End If
            If (taskIds <> "") Then
                result = taskModule.RecordExists(taskIds, -1, "")
            End If
            If (noteIds <> "") Then
                result = noteModule.Delete(noteIds, -1, "")
            End If
            If (mailIds <> "") Then
                result = mailModule.Delete(mailIds, -1, "")
            End If
            If result Then
                method_45()
            End If
        End If
        method_52()
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then for categories. The current tab's store is passed to the
    ''' category dialog, and tabs 6 and 7 leave obj1 as Nothing. The chosen categories are then
    ''' written to the selected records of every store.
    ''' </summary>
    Private Sub method_42()
        Dim obj1 As Object
        Dim contactIds, appointmentIds, taskIds, noteIds, mailIds As String
        If lvReport.Items.Count = 0 Then Exit Sub

        If MsgBox(ResourceStrings.FormatString(21942, ResourceStrings.GetString(21950), "", ""), MsgBoxStyle.Question Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Select Case TabStrip.SelectedIndex + 1
                Case 1
                    obj1 = Class5.dbcontact_0
                Case 2
                    obj1 = Class5.dbappointment_0
                Case 3
                    obj1 = Class5.dbtask_0
                Case 4
                    obj1 = Class5.dbnote_0
                Case 5
                    obj1 = Class5.dbmail_0
            End Select
            Dim strCategories As String = ","
            If common_0.SelectCategory(obj1, strCategories) Then
                method_44(contactIds, appointmentIds, taskIds, noteIds, mailIds, False)
                method_43(Class5.dbcontact_0, strCategories, contactIds)
                method_43(Class5.dbappointment_0, strCategories, appointmentIds)
                method_43(Class5.dbtask_0, strCategories, taskIds)
                method_43(Class5.dbnote_0, strCategories, noteIds)
                method_43(Class5.dbmail_0, strCategories, mailIds)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns category names into a list of their ROWIDs and overwrites the Categories column of
    ''' every listed record; earlier categories are not merged in. Does nothing when ids is empty.
    ''' </summary>
    Private Sub method_43(ByRef db As Object, ByVal categories As String, ByVal ids As String)
        If ids = "" Then Exit Sub
        Dim strCatID As String
        If categories <> "" Then
            ' Quotes are doubled and ", " is normalised before the split, so Work, Home becomes
            ' Work','Home inside the IN list.
            categories = Replace(categories, "'", "''")
            categories = Replace(categories, ", ", ",")
            categories = Replace(categories, ",", "','")
            strCatID = db.Query("select ROWID from Categories where name in ('" & categories & "')")
            ' The query returns ROWIDs joined by null characters; 4 and 9 become ,4,9, with the
            ' outer commas added. With no categories, or no match, the column is set to an empty
            ' string.
            strCatID = Replace(strCatID, vbNullChar, ",")
            If strCatID <> "" Then strCatID = "," & strCatID & ","
        Else
            strCatID = ""
        End If
        ids = "'" & Replace(ids, ",", "','") & "'"
        db.Execute("update main set Categories='" & strCatID & "' where ROWID in (" & ids & ")")
    End Sub

    ''' <summary>
    ''' Builds one comma-separated id list per store from the selected rows, and removes those rows
    ''' from the list when removeItems is True. A store with no selected rows gets an empty string.
    ''' </summary>
    Private Sub method_44(ByRef contactIds As String, ByRef appointmentIds As String, ByRef taskIds As String, ByRef noteIds As String, ByRef mailIds As String, Optional ByVal removeItems As Boolean = False)
        Dim all As Integer
        Dim builders1 As New System.Text.StringBuilder
        Dim builders2 As New System.Text.StringBuilder
        Dim builders3 As New System.Text.StringBuilder
        Dim builders4 As New System.Text.StringBuilder
        Dim builders5 As New System.Text.StringBuilder
        If removeItems Then lvReport.BeginUpdate()
        ' Walks backwards so RemoveAt does not shift rows that have not been visited yet. Ids
        ' therefore come out in reverse list order.
        For i As Integer = lvReport.Items.Count - 1 To 0 Step -1
            Dim item As ListViewItem = lvReport.Items.Item(i)
            If item.Selected Then
                If Not ((TabStrip.SelectedIndex + 1) < 6) Then
                    Class5.ParseItemId(item.Name, all)
                    Select Case CInt(item.Tag)
                        Case 30110
                            builders1.Append(all & ",")

                        Case 30114
                            If TabStrip.SelectedIndex + 1 <> 7 Then
                                builders2.Append(all & ",")
                            Else
                                ' On tab 7, a selected appointment row whose Name starts with E
                                ' (either case, given Option Compare Text) is not collected.
                                ' Instead its second column's Tag is appended to the Except column
                                ' of the appointment row. This write happens whenever method_44
                                ' runs on tab 7, whichever action called it.
                                If item.Name Like "E*" Then
                                    Dim strExcept As String = Class5.dbappointment_0.Query("select Except from main where rowid=" & all)
                                    Class5.AppendDelimited(strExcept, CStr(item.SubItems(1).Tag), ",")
                                    Class5.dbappointment_0.Execute("update main set Except='" & Replace(strExcept, "'", "''") & "' where rowid=" & all, False)
                                Else
                                    builders2.Append(all & ",")
                                End If
                            End If
                        Case 30115
                            builders3.Append(all & ",")

                        Case 30117
                            builders4.Append(all & ",")
                        Case 10414
                            builders5.Append(all & ",")
                    End Select
                Else
                    Select Case TabStrip.SelectedIndex + 1
                        Case 1
                            builders1.Append(item.Tag & ",")
                        Case 2
                            builders2.Append(item.Tag & ",")
                        Case 3
                            builders3.Append(item.Tag & ",")
                        Case 4
                            builders4.Append(item.Tag & ",")
                        Case 5
                            builders5.Append(item.Tag & ",")
                    End Select
                End If
                If removeItems Then lvReport.Items.RemoveAt(i)
            End If
        Next
        If removeItems Then lvReport.EndUpdate()

        ' Each builder ends with a comma, which method_46 trims; selected ids 5 and 12 give 5,12,
        ' and then 5,12.
        contactIds = builders1.ToString
        appointmentIds = builders2.ToString
        taskIds = builders3.ToString
        noteIds = builders4.ToString
        mailIds = builders5.ToString

        method_46(contactIds)
        method_46(appointmentIds)
        method_46(taskIds)
        method_46(noteIds)
        method_46(mailIds)
    End Sub

    ''' <summary>
    ''' Removes every selected row from the list inside one BeginUpdate/EndUpdate pair, again
    ''' walking backwards to keep indexes valid.
    ''' </summary>
    Private Sub method_45()
        lvReport.BeginUpdate()
        For num1 As Integer = lvReport.Items.Count - 1 To 0 Step -1
            Dim item As ListViewItem = lvReport.Items.Item(num1)
            If item.Selected Then
                lvReport.Items.RemoveAt(num1)
            End If
        Next
        lvReport.EndUpdate()
    End Sub

    ''' <summary>
    ''' Drops the last character of a non-empty string, which is always the trailing comma in
    ''' method_44's lists.
    ''' </summary>
    Private Sub method_46(ByRef text As String)
        If (text.Length <> 0) Then
            text = Strings.Left(text, (text.Length - 1))
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then lets the user pick read and modify users for Class5.string_4.
    ''' The same access lists are written to the selected records of every store.
    ''' </summary>
    Private Sub method_47()
        Dim contactIds, appointmentIds, taskIds, noteIds, mailIds As String
        Dim readUsers As String = ","
        Dim modifyUsers As String = ","
        If lvReport.Items.Count = 0 Then Exit Sub
        If MsgBox(ResourceStrings.FormatString(21942, ResourceStrings.GetString(33400), "", ""), MsgBoxStyle.Question Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            If common_0.SetAccess(Class5.string_4, readUsers, modifyUsers) Then
                method_44(contactIds, appointmentIds, taskIds, noteIds, mailIds, False)
                method_48(Class5.dbcontact_0, readUsers, modifyUsers, contactIds)
                method_48(Class5.dbappointment_0, readUsers, modifyUsers, appointmentIds)
                method_48(Class5.dbtask_0, readUsers, modifyUsers, taskIds)
                method_48(Class5.dbnote_0, readUsers, modifyUsers, noteIds)
                method_48(Class5.dbmail_0, readUsers, modifyUsers, mailIds)
            End If
        End If
    End Sub

    ''' <summary>
    ''' ids is ByRef, so the caller's variable is left in quoted form, such as '3','7', after the
    ''' update.
    ''' </summary>
    Private Sub method_48(ByRef db As Object, ByRef readUsers As String, ByRef modifyUsers As String, ByRef ids As String)
        If ids <> "" Then
            ids = "'" & Replace(ids, ",", "','") & "'"
            Dim read, modify As String
            read = method_49(db, readUsers)
            modify = method_49(db, modifyUsers)
            db.Execute("update main set ReadAccess='" & read & "',ModifyAccess='" & modify & "' where ROWID in (" & ids & ")")
        End If
    End Sub

    ''' <summary>
    ''' Maps user names to a list of their ROWIDs in the same way method_43 does for categories.
    ''' With no names it returns Nothing, which ends up as an empty value in the update.
    ''' </summary>
    Private Function method_49(ByRef db As Object, ByVal userNames As String) As String
        Dim text1 As String
        Dim text2 As String

        If userNames <> "" Then
            userNames = Replace(userNames, "'", "''")
            userNames = Replace(userNames, ", ", ",")
            userNames = Replace(userNames, ",", "','")
            text1 = db.Query("select ROWID from users where name in ('" & userNames & "')")
            text2 = Replace(text1, vbNullChar, ",")
            If text2 <> "" Then text2 = "," & text2 & ","
        End If
        Return text2
    End Function

    ''' <summary>
    ''' Inverts the selection of every row, then updates the counts in the status bar.
    ''' </summary>
    Private Sub method_50()
        Dim num, all As Integer
        all = lvReport.Items.Count
        If all <> 0 Then
            For num = 0 To all - 1
                lvReport.Items.Item(num).Selected = Not lvReport.Items.Item(num).Selected
            Next
        End If
        method_52()
    End Sub

    Private Sub method_51()
        Class5.SelectAllItems(lvReport)
        method_52()
    End Sub

    Private Sub method_52()
        ' Shows the total row count and the selected row count in the status bar.
        ToolStripStatusLabel1.Text = ResourceStrings.FormatString(30131, lvReport.Items.Count, lvReport.SelectedItems.Count, "")
    End Sub

    Private Sub bPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPrint.Click
        If PrintDialog() Then method_0()
    End Sub

    Private Sub mDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mDel.Click
        method_41()
    End Sub

    Private Sub mRecycle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mRecycle.Click
        method_5()
    End Sub

    Private Sub mEmpty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mEmpty.Click
        method_6()
    End Sub
End Class
End Namespace

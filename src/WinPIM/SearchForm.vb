' Option Compare Text makes the string comparisons below ignore case. The form runs searches over
' contacts, appointments, tasks, notes and mail, and the selected tab chooses which one.
' OnFindClicked, reached from the Find button or through PerformFind, first checks CanRunSearch.
' It then clears or keeps the result list, records the search text, and sends control to that
' tab's loader or command handling. It ends by refreshing the list and the status text. The filter
' builders turn the field, type, logic and value controls into SQL fragments, and a non-empty
' _subsetIds limits the results to a comma-separated list of ROWIDs.
Option Compare Text

Namespace WinPIM
Partial Friend Class SearchForm
    Inherits Form

#Region "Windows Form Designer generated code "
    Friend WithEvents SearchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparatorTop As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolbarMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolbarFindButton As System.Windows.Forms.ToolStripButton
    Public WithEvents cmdFindSubset As System.Windows.Forms.Button
    Public WithEvents chkAppend As System.Windows.Forms.CheckBox
    Friend WithEvents SubsetMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeparatorBottom As System.Windows.Forms.ToolStripSeparator
#End Region

    ''' <summary>
    ''' Declared WithEvents so the form can handle events raised by each database object.
    ''' </summary>
    Private WithEvents AppointmentSource As WinPIM16.DBAppointment
    Private WithEvents ContactSource As WinPIM16.DBContact
    Private WithEvents TaskSource As WinPIM16.DBTask
    Private WithEvents NoteSource As WinPIM16.DBNote
    Private WithEvents MailSource As WinPIM16.DBMail


    ''' <summary>
    ''' Maps the 1-based tab to an options page: tab 1 gives 0, tabs 2 and 3 give 8 and 9, tab 4
    ''' gives 12 and tab 5 gives 13. Other tabs leave OptionsPage as it was.
    ''' </summary>
    Private Sub ShowDialogForTab()
        Select Case TabStrip.SelectedIndex + 1
            Case 1
                AppState.OptionsPage = 0
            Case 2, 3
                AppState.OptionsPage = TabStrip.SelectedIndex + 7
            Case 4
                AppState.OptionsPage = 12
            Case 5
                AppState.OptionsPage = 13
        End Select
        My.Forms.WorkHours.ShowDialog()
        ' Disposing the default instance makes the next My.Forms.WorkHours access build a new
        ' form.
        My.Forms.WorkHours.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the form without blocking, and only when AppState.CheckAccess passes.
    ''' </summary>
    Private Sub ShowIfValid()
        If AppState.CheckAccess("", "") Then
            Me.Show()
        End If

    End Sub

    ''' <summary>
    ''' The target is late-bound, and its Tag holds the contact field index. The row is hidden when
    ''' the field is empty. Resources 10429 and 10430 also stay hidden unless their messenger flag
    ''' or AllFieldsEnabled is set. The text is updated even for hidden rows.
    ''' </summary>
    Private Sub UpdateRowDisplay(ByVal target As Object, ByVal resourceId As Integer)
        Dim fieldIndex As Short
        With target
            fieldIndex = .Tag
            .Visible = Not (_contact.GetField(fieldIndex) = "")
            If resourceId = 10429 And Not (AppState.FirstMessengerEnabled Or AppState.AllFieldsEnabled) Then
                .Visible = False
            End If
            If resourceId = 10430 And Not (AppState.SecondMessengerEnabled Or AppState.AllFieldsEnabled) Then
                .Visible = False
            End If
            .Text = ResourceStrings.GetText(resourceId, AppState.ContactDatabase.FieldDefineName(fieldIndex), "", "") & ": " & _
                     _contact.GetField(fieldIndex)

        End With

    End Sub

    Private Sub SaveReportSelection(ByVal settingName As String)
        Dim selection As String
        selection = AppState.GetListSelection(lvReport, "")
        AppState.SaveSelection(settingName, selection)

    End Sub


    ''' <summary>
    ''' Lets other code run the search exactly as a click on cmdFind would.
    ''' </summary>
    Public Sub PerformFind()
        OnFindClicked(cmdFind, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' The left side formats the chosen field by cboType: 0 gives 'yyyy', 1 'mm', 2 'mmdd' and 3
    ''' 'yyyymmdd'. For logic indexes 0 to 4 the combo's own text is the operator. For example, type
    ''' 0 with between and "2020//2021" gives Format$(field,'yyyy') between '2020' and '2021'. Only
    ''' FieldName is called on the late-bound database.
    ''' </summary>
    Private Function BuildFilterClause(ByRef database As Object) As String
        Dim clause As String
        Dim logicOperator As String
        Dim values
        Select Case cboType.SelectedIndex
            Case 0 'year
                clause = "Format$(" & database.FieldName(Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'yyyy')"
            Case 1 'month
                clause = "Format$(" & database.FieldName(Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'mm')"
            Case 2 'day
                clause = "Format$(" & database.FieldName(Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'mmdd')"
            Case 3
                clause = "Format$(" & database.FieldName(Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'yyyymmdd')"
        End Select
        Select Case cboLogic.SelectedIndex
            Case 0 'equal to
                logicOperator = cboLogic.Text
            Case 1 'less than
                logicOperator = cboLogic.Text
            Case 2 'less than or equal to
                logicOperator = cboLogic.Text
            Case 3 'greater than
                logicOperator = cboLogic.Text
            Case 4 'greater than or equal
                logicOperator = cboLogic.Text
            Case 5 'not equal
                logicOperator = "<>"
            Case 6 'between
                logicOperator = " between "
        End Select
        ' A between range is typed as two values in one box, separated by "//".
        values = Split(txtFind.Text, "//")
        Select Case cboType.SelectedIndex
            Case 0
                clause = clause & logicOperator & "'" & Replace(values(0), "'", "''") & "'"
            Case 1
                ' Month values are padded to two digits, so "3" becomes '03' to match the 'mm'
                ' pattern.
                clause = clause & logicOperator & "'" & Compatibility.VB6.Format(Val(values(0)), "00") & "'"
            Case 2
                clause = clause & logicOperator & "'" & Compatibility.VB6.Format(CDate(values(0)), "mmdd") & "'"
            Case 3
                clause = clause & logicOperator & "'" & Compatibility.VB6.Format(CDate(values(0)), "yyyymmdd") & "'"
        End Select

        ' Only between adds an upper bound, built from the second value with the same formatting
        ' as the first.
        Select Case logicOperator
            Case " between "
                Select Case cboType.SelectedIndex
                    Case 0
                        clause = clause & " and '" & Replace(values(1), "'", "''") & "'"
                    Case 1
                        clause = clause & " and '" & Compatibility.VB6.Format(Val(values(1)), "00") & "'"
                    Case 2
                        clause = clause & " and '" & Compatibility.VB6.Format(CDate(values(1)), "mmdd") & "'"
                    Case 3
                        clause = clause & " and '" & Compatibility.VB6.Format(CDate(values(1)), "yyyymmdd") & "'"
                End Select
        End Select
        Return clause
    End Function


    ''' <summary>
    ''' Loads note results. The query returns rows separated by Chr(0) and columns by Chr(1), in the
    ''' select's order: 0 ROWID, 1 BodyText, 2 ModifyTime, 3 Tag, 4 Type, 5 Subject, 6 Date.
    ''' </summary>
    Private Sub LoadResults()
        Dim i As Integer
        Dim rows() As String
        Dim columns() As String
        Dim whereClause As String
        Dim sql As String
        Dim result As String
        Dim selectSql As String
        Dim item As ListViewItem
        Dim searchValue As String

        If cboValue.Visible Then
            searchValue = cboValue.Text
        Else
            searchValue = txtFind.Text
        End If

        selectSql = "select ROWID,BodyText,ModifyTime,Tag,Type,Subject,Date from main"

        whereClause = AppState.NoteHelper.BuildWhereClause(Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex), cboType.SelectedIndex, Compatibility.VB6.GetItemData(cboLogic, cboLogic.SelectedIndex), searchValue, cboValue.SelectedIndex, txtGroup.Tag, chkGroup.Checked)

        ' Keeps only rows whose DeletedTime is empty and whose Type is not '9'.
        whereClause = whereClause & " and Length(main.DeletedTime)=0 and main.Type<>'9'"


        sql = selectSql & " where " & whereClause
        ' For example, a _subsetIds of "12,15" becomes ROWID in ('12','15').
        If _subsetIds <> "" Then
            sql = sql & " and ROWID in ('" & Replace(_subsetIds, ",", "','") & "')"
        End If

        result = AppState.NoteDatabase.Query(sql)

        ' An empty result leaves the list untouched.
        If result = "" Then
            Exit Sub
        End If

        ' From here, a runtime error moves on to the next statement instead of stopping the load.
        On Error Resume Next


        rows = Split(result, Chr(0), , CompareMethod.Binary)
        For i = 0 To UBound(rows)
            columns = Split(rows(i), Chr(1), , CompareMethod.Binary)
            ' Items are keyed "C_" plus ROWID, so in append mode a row already listed is not added
            ' again.
            If lvReport.ContainsItem("C_" & columns(0)) Then GoTo z0
            item = New System.Windows.Forms.ListViewItem
            ' The title is the subject, or the first line of the body when the subject is blank.
            If columns(5).Trim <> "" Then
                item.Text = columns(5).Trim
            Else
                item.Text = AppState.GetFirstLine(columns(1))
            End If

            ' Rows without a Date get the note icon. Dated rows get the diary icon, and their
            ' title is prefixed with the friendly date.
            If columns(6) = "" Then
                item.ImageKey = "ANote"
            Else
                item.ImageKey = "RDiary"
                item.Text = "(" & AppState.MhtBuilder.FriendlyDate(columns(6)) & ") " & item.Text
            End If
            item.Name = "C_" & columns(0)
            item.SubItems.Add(AppState.MhtBuilder.FriendlyDate(columns(2)))
            item.SubItems.Add(AppState.NoteHelper.GetTagNames(columns(3)))
            ' The sub-item tags keep the raw ModifyTime and Type values beside the displayed text.
            item.SubItems.Item(1).Tag = columns(2)
            item.SubItems.Item(2).Tag = columns(4)
            item.Tag = columns(0)
            lvReport.AddItem(item)
z0:
        Next i
        ' Sorting and selection are applied once, after all rows are added.
        lvReport.ApplySortAndSelection()
    End Sub

    ''' <summary>
    ''' Returns the sign's start and end as MMDD strings, the same shape as the 'mmdd' filter
    ''' format. Sign 9 crosses the year end (1222 to 0120), so its start is greater than its end. An
    ''' index outside 0 to 11 leaves both arguments unchanged.
    ''' </summary>
    Private Sub GetZodiacDates(ByVal signIndex As Short, ByRef startDate As String, ByRef endDate As String)
        Select Case signIndex
            Case 0
                startDate = "0321"
                endDate = "0420"
            Case 1
                startDate = "0421"
                endDate = "0521"
            Case 2
                startDate = "0522"
                endDate = "0621"
            Case 3
                startDate = "0622"
                endDate = "0722"
            Case 4
                startDate = "0723"
                endDate = "0823"
            Case 5
                startDate = "0824"
                endDate = "0923"
            Case 6
                startDate = "0924"
                endDate = "1023"
            Case 7
                startDate = "1024"
                endDate = "1122"
            Case 8
                startDate = "1123"
                endDate = "1221"
            Case 9
                startDate = "1222"
                endDate = "0120"
            Case 10
                startDate = "0121"
                endDate = "0219"
            Case 11
                startDate = "0220"
                endDate = "0320"
        End Select
    End Sub

    Private Sub OnFindClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not CanRunSearch() Then Exit Sub

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The empty Then branch means that a checked append box keeps the existing items.
        If chkAppend.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
        Else
            lvReport.ClearItems()
        End If

        ' Doubling single quotes lets the text sit inside an SQL string literal. _searchText is
        ' empty whenever txtFind is hidden.
        _escapedSearchText = Replace(txtFind.Text, "'", "''")
        If Me.txtFind.Visible = 0 Then
            _searchText = ""
        Else
            _searchText = txtFind.Text.Trim
        End If

        ' Tabs are handled 1-based. Tab 6 enables the commands, tab 7 disables the same five, and
        ' the rest load data.
        Select Case TabStrip.SelectedIndex + 1
            Case 6
                EnableFindControls()
            Case 7
                ' A locked recycle bin ends the handler before the list refresh and the status
                ' update.
                If AppState.IsRecycleBinLocked() Then Exit Sub
                SetCommandEnabled(30110, 0)
                SetCommandEnabled(30114, 0)
                SetCommandEnabled(30115, 0)
                SetCommandEnabled(30117, 0)
                SetCommandEnabled(10414, 0)
            Case Else
                Select Case TabStrip.SelectedIndex + 1
                    Case 1
                        Dim groupId As Integer
                        Dim includeSubgroups As Boolean
                        Dim whereClause As String
                        Dim searchValue As String
                        If Not cboValue.Visible Then searchValue = txtFind.Text Else searchValue = cboValue.Text
                        whereClause = AppState.ContactHelper.BuildWhereClause(Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex), cboType.SelectedIndex, Compatibility.VB6.GetItemData(cboLogic, cboLogic.SelectedIndex), searchValue, cboValue.SelectedIndex)
                        If _subsetIds <> "" Then
                            whereClause = whereClause & " and ROWID in ('" & Replace(_subsetIds, ",", "','") & "')"
                        End If
                        ' Group 0 is searched as group 1 with subgroups, and group 1 is searched
                        ' without subgroups. Any other group follows chkGroup.
                        groupId = txtGroup.Tag
                        includeSubgroups = chkGroup.Checked
                        Select Case groupId
                            Case 0
                                groupId = 1
                                includeSubgroups = True
                            Case 1
                                includeSubgroups = False
                        End Select
                        AppState.ContactHelper.FillListView(lvReport, whereClause, groupId, includeSubgroups)
                    Case 2
                        LoadAppointmentResults()
                    Case 3
                        LoadTaskResults()
                    Case 4
                        LoadResults()
                    Case 5
                        LoadMailResults()
                End Select

        End Select
        AppState.RefreshListView(lvReport)
        UpdateStatusText()

    End Sub

    ''' <summary>
    ''' Value index 0 means no category: categories, then emptyOperator, then ''. Otherwise the
    ''' category's ROWID is looked up by name. Categories holds comma-wrapped ids, so id 4 is tested
    ''' as instr(Categories,',4,') followed by foundCondition.
    ''' </summary>
    Private Function BuildCategoryClause(ByRef database As Object, ByVal emptyOperator As String, ByVal foundCondition As String) As String
        Dim clause As String
        If cboValue.SelectedIndex = 0 Then
            clause = "categories" & emptyOperator & "''"
        Else
            Dim categoryId As String
            categoryId = database.Query("select ROWID from categories where name='" & Replace(cboValue.Text, "'", "''") & "'")
            clause = "instr(Categories," & "'," & categoryId & ",')" & foundCondition
        End If
        Return clause

    End Function


    ''' <summary>
    ''' Passes -1, the VB True value, to re-enable the five commands that tab 7 disables with 0. The
    ''' calendar entries are loaded partway through the sequence.
    ''' </summary>
    Private Sub EnableFindControls()
        SetCommandEnabled(30110, -1)
        SetCommandEnabled(30114, -1)
        LoadCalendarEntries()
        SetCommandEnabled(30115, -1)
        SetCommandEnabled(30117, -1)
        SetCommandEnabled(10414, -1)
        UpdateRecycleBinIcon()
    End Sub

End Class
End Namespace

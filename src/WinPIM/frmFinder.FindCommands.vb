' Runs searches and statistics for the finder form. cmdFind_Click first checks the input through
' method_25 and method_26, clears lvReport unless Append is ticked, and builds a filter for the
' selected tab. It then hands off to a loader and finishes in method_28, which sorts, selects and
' enables the follow-up buttons. cmdFindSubset_Click reruns the search, limited to the rows now
' listed, by setting string_3 for one call. cmdSum_Click totals numbers found around a "*"
' pattern. The DBChange handlers pass changes to method_31 on the UI thread. Option Compare Text
' makes = and <> on strings case-insensitive throughout.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM15
Namespace WinPIM
Partial Friend Class frmFinder
	Inherits System.Windows.Forms.Form

    Private WithEvents dbappointment_0 As WinPIM15.DBAppointment

    ''' <summary>
    ''' string_1 holds the first date value checked by method_25; string_2 holds the second half of
    ''' a "from//to" entry and is cleared for single-value searches.
    ''' </summary>
    Private string_1 As String
    Private string_2 As String
    ''' <summary>
    ''' A comma-separated ROWID list, non-empty only while cmdFindSubset_Click runs a search; the
    ''' contact branch turns "4,9" into ROWID in ('4','9').
    ''' </summary>
    Private string_3 As String
    ''' <summary>
    ''' The search text with each single quote doubled for use inside an SQL literal, e.g. O'Brien
    ''' becomes O''Brien.
    ''' </summary>
    Private string_4 As String
    ''' <summary>
    ''' The trimmed search text, or "" when txtFind is hidden.
    ''' </summary>
    Private string_5 As String
    ''' <summary>
    ''' Set to 200 before the date-input message and to 440 before the statistics-pattern message.
    ''' </summary>
    Private int_0 As Integer
    '-------------------------------------------------------------------------------

    Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
        ' strOperator and strCondition stay Nothing unless cboLogic's item data is 8 or 9, and
        ' they then concatenate as empty text.
        Dim strQuery, strOperator, strCondition As String
        '-------------------------------------------------------------------------------
        If method_25() = False Then Exit Sub
        ' The wait cursor is put back to the default in method_28.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' With Append ticked, the earlier results stay in lvReport and new rows are added after
        ' them. The clear and the column reset are skipped.
        If chkAppend.CheckState <> System.Windows.Forms.CheckState.Unchecked Then GoTo CheckDuplicatesOnly
        lvReport.Items.Clear()
        ' Column 2 is used on tab 5 and column 1 on the others. method_28 applies the same column
        ' again after loading.
        lvReport_ColumnClick(lvReport, New System.Windows.Forms.ColumnClickEventArgs(lvReport.Columns(VB.IIf(TabStrip.SelectedIndex + 1 = 5, 2, 1)).Index))
CheckDuplicatesOnly:
        string_4 = Replace(txtFind.Text, "'", "''")
        If txtFind.Visible = False Then
            string_5 = ""
        Else
            string_5 = txtFind.Text.Trim()
        End If

        ' Tabs are counted from 1 here. Tab 6 rebuilds the list through method_22, tab 7 calls
        ' method_21 with five codes and False, and the other tabs build a query.
        If TabStrip.SelectedIndex + 1 = 6 Then
            method_22()
        ElseIf TabStrip.SelectedIndex + 1 = 7 Then
            ' A True result ends the handler here, before FitColumns and method_28 run.
            If IsReadOnlyMode() = False Then
                method_21(30110, False)
                method_21(30114, False)
                method_21(30115, False)
                method_21(30117, False)
                method_21(10414, False)
            Else
                Exit Sub
            End If
        Else
            ' Item data 8 gives a positive match and 9 a negated one. strOperator serves the
            ' equality fields, and strCondition serves the instr tests. For example, 9 gives "<>"
            ' and "=0", so instr(...)=0 means "not in the list".
            If VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) = 8 Then
                strOperator = "="
                strCondition = ">0"
            End If
            If VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) = 9 Then
                strOperator = "<>"
                strCondition = "=0"
            End If

            Select Case TabStrip.SelectedIndex + 1
                Case 1 'Contact
                    Select Case VB6.GetItemData(cboFields, cboFields.SelectedIndex)
                        ' -99 searches every field, so no field name is passed.
                        Case -99
                            strQuery = Class5.common_0.InAllFields(30110, txtFind.Text, "")
                        Case 51, 81, 80
                            strQuery = method_13(Class5.dbcontact_0)
                        Case 201 'Birthday
                            Dim strBirthday_Lower, strBirthday_Upper As String
                            ' method_19 fills the lower and upper mmdd bounds by reference from
                            ' the chosen cboValue entry.
                            method_19(cboValue.SelectedIndex, strBirthday_Lower, strBirthday_Upper)
                            If strOperator <> "<>" Then
                                ' Index 9 joins the bounds with OR, so it matches either side.
                                ' With lower '1220' and upper '0110', both '1225' and '0105'
                                ' match, as a span crossing the year end needs.
                                If cboValue.SelectedIndex <> 9 Then
                                    strQuery = "Format$(Birthday,'mmdd') between '" & strBirthday_Lower & "' and '" & strBirthday_Upper & "'"
                                Else
                                    strQuery = "(Format$(Birthday,'mmdd') >='" & strBirthday_Lower & "' or Format$(Birthday,'mmdd')<='" & strBirthday_Upper & "')"
                                End If
                            Else
                                ' The negated forms are the exact complements of the two positive
                                ' queries above: strict inequalities with the opposite AND/OR
                                ' joining.
                                If cboValue.SelectedIndex = 9 Then
                                    strQuery = "Format$(Birthday,'mmdd') >'" & strBirthday_Upper & "' and Format$(Birthday,'mmdd')<'" & strBirthday_Lower & "'"
                                Else
                                    strQuery = "(Format$(Birthday,'mmdd') <'" & strBirthday_Lower & "' or Format$(Birthday,'mmdd')>'" & strBirthday_Upper & "')"
                                End If
                            End If
                        Case 53 'Birthday Reminder
                            ' The first value entry maps to 1 and any other to 0, e.g. "=" with
                            ' index 0 gives "RemindBirthday=1".
                            strQuery = "RemindBirthday" & strOperator & VB.IIf(cboValue.SelectedIndex <> 0, 0, 1)
                        Case 40 'Gender
                            ' The stored Gender is compared directly with the position of the
                            ' chosen entry in cboValue.
                            strQuery = "Gender" & strOperator & CStr(cboValue.SelectedIndex)
                        Case 73 'FollowUp
                            ' "=" with the first entry and "<>" with the second both mean a
                            ' follow-up exists (TaskTag>0). Every other combination gives
                            ' TaskTag=0.
                            If (strOperator = "=" And cboValue.SelectedIndex = 0) Or (strOperator = "<>" And cboValue.SelectedIndex = 1) Then
                                strQuery = "TaskTag>0"
                            Else
                                strQuery = "TaskTag=0"
                            End If
                        Case 82, 83 'Created by
                            '- Hitta ROWID gemotsvarande användaren
                            Dim CreatedByID As String = Class5.dbcontact_0.Query("select ROWID from users where name='" & Replace(cboValue.Text, "'", "''") & "'")
                            ' The looked-up ROWID is quoted and compared with strOperator against
                            ' the column that FieldName returns for the field code.
                            strQuery = Class5.dbcontact_0.FieldName(CShort(VB6.GetItemData(cboFields, cboFields.SelectedIndex))) & strOperator & "'" & CreatedByID & "'"
                        Case 85 'Modified by
                            '- Hitta ROWID gemotsvarande användaren
                            Dim CreatedByID As String = Class5.dbcontact_0.Query("select ROWID from users where name='" & Replace(cboValue.Text, "'", "''") & "'")
                            ' Searching for ",ID," matches only a whole entry, so ID 2 does not
                            ' hit ",12,", as long as each entry in ModifyAccess is framed by
                            ' commas.
                            strQuery = "instr(ModifyAccess,'," & CreatedByID & ",')" & strCondition
                        Case 84 'Who has access
                            '- Hitta ROWID gemotsvarande användaren
                            Dim CreatedByID As String = Class5.dbcontact_0.Query("select ROWID from users where name='" & Replace(cboValue.Text, "'", "''") & "'")
                            strQuery = "instr(ReadAccess,'," & CreatedByID & ",')" & strCondition
                        Case 78 'Categories
                            strQuery = method_20(Class5.dbcontact_0, strOperator, strCondition)
                        Case Else
                            ' Any other field code limits InAllFields to that one column.
                            strQuery = Class5.common_0.InAllFields(30110, txtFind.Text, Class5.dbcontact_0.FieldName(CShort(VB6.GetItemData(cboFields, cboFields.SelectedIndex))))
                    End Select

                    ' Restricts the results to rows already listed when the search was started by
                    ' cmdFindSubset_Click.
                    If (string_3 <> "") Then strQuery = strQuery & " and ROWID in ('" & Replace(string_3, ",", "','") & "')"
                    ' txtGroup.Tag holds the folder number picked in cmdGroup_Click. 0 becomes
                    ' folder 1 with the flag forced True, 1 forces the flag False, and other
                    ' folders keep the checkbox value.
                    Dim strFolder As Integer = txtGroup.Tag
                    Dim blnSortOrder As Boolean = chkGroup.Checked
                    Select Case strFolder
                        Case Is = 0
                            strFolder = 1
                            blnSortOrder = True
                        Case Is = 1
                            blnSortOrder = False
                    End Select
                    contactModule.ShowData(lvReport, strQuery, strFolder, blnSortOrder)
                Case 2
                    method_16()

                Case 3
                    method_17()

                Case 4
                    method_18()

                Case 5
                    method_14()

            End Select
        End If

        ' Reached on every path except the read-only exit for tab 7.
        FitColumns(lvReport)

        method_28()
    End Sub

    ''' <summary>
    ''' Builds the Categories filter. The first cboValue entry compares the column with '' (e.g.
    ''' "categories=''" for "="). Any other entry looks up the category ROWID by name and tests for
    ''' ",ID," inside Categories with strCondition. dbObject is late-bound, so Query is resolved at
    ''' run time.
    ''' </summary>
    Private Function method_20(ByRef dbObject As Object, ByVal strOperator As String, ByVal strCondition As String) As String
        If cboValue.SelectedIndex = 0 Then
            method_20 = "categories" & strOperator & "''"
        Else
            Dim CategoryID As String = dbObject.Query("select ROWID from categories where name='" & Replace(cboValue.Text, "'", "''") & "'")
            method_20 = "instr(Categories,'," & CategoryID & ",')" & strCondition
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the tab 6 list by calling method_21 with True for five codes. method_24 runs right
    ''' after code 30114 and adds appointment exception rows, which are tagged "30114" too.
    ''' method_23 then reflects the final item count.
    ''' </summary>
    Private Sub method_22()
        method_21(30110, True)
        method_21(30114, True)
        method_24()
        method_21(30115, True)
        method_21(30117, True)
        method_21(10414, True)
        method_23()
    End Sub

    Private Sub method_23()
        ' Stores "1" when lvReport has rows and "0" otherwise, and gives the main form's Button_27
        ' the full or empty image to match.
        Class5.smethod_2("WinPIM", "Setting", "RecycleBin", CStr(VB.IIf(lvReport.Items.Count <> 0, 1, 0)))

        My.Forms.frmMain.Button_27.Image = VB.IIf(lvReport.Items.Count <> 0, My.Resources.Resources.RecycleBinFull, My.Resources.Resources.RecycleBinEmpty)
    End Sub

    ''' <summary>
    ''' Adds one row for each date in an appointment's ExceptList, building all the rows in an array
    ''' first and adding them to lvReport in a single AddRange.
    ''' </summary>
    Private Sub method_24()
        '-------------------------------------------------------------------------------
        Dim ArrData1, ArrIDs, ArrData2 As Object
        Dim ArrItems() As System.Windows.Forms.ListViewItem
        Dim strAppointmentData, strItemID As String
        Dim lngA, lngB, lngC As Integer
        '-------------------------------------------------------------------------------
        strAppointmentData = Class5.dbappointment_0.Query("select ROWID,Body,ExceptList,Subject from Main where ExceptList<>''")
        ' An empty result means no rows. Splitting it would yield one empty record with too few
        ' fields.
        If strAppointmentData = "" Then Exit Sub

        ' Records are separated by vbNullChar and fields by ChrW(1), in the selected order: ROWID,
        ' Body, ExceptList, Subject.
        ArrData1 = Split(strAppointmentData, vbNullChar, -1, CompareMethod.Binary)
        ReDim ArrItems(-1)
        For lngA = 0 To UBound(ArrData1)
            ArrData2 = Split(ArrData1(lngA), ChrW(1), -1, CompareMethod.Binary)
            ArrIDs = Split(ArrData2(2), ",")
            For lngB = 0 To UBound(ArrIDs)
                ' Entries that do not parse as dates are skipped, but lngB still counts them. The
                ' number in the row name is therefore the entry's position in the full list, e.g.
                ' "E2C_17" for the third entry of ROWID 17.
                If IsDate(ArrIDs(lngB)) = True Then
                    strItemID = "E" & CStr(lngB) & "C_" & ArrData2(0)
                    lngC = ArrItems.Length
                    ' Grows the array by one slot per match; ReDim ArrItems(-1) above started it
                    ' empty.
                    ReDim Preserve ArrItems(lngC)
                    ArrItems(lngC) = New System.Windows.Forms.ListViewItem(smethod_64(ArrData2(3), ArrData2(1)) & " (" & CDate(ArrIDs(lngB)) & ")", "CALENDAR")
                    ArrItems(lngC).Name = strItemID

                    ArrItems(lngC).SubItems.Add(ResourceStrings.GetString(30114))
                    ArrItems(lngC).Tag = "30114"
                    ' The raw exception date string is kept on the second column's Tag.
                    ArrItems(lngC).SubItems(1).Tag = ArrIDs(lngB)
                End If
            Next lngB
        Next lngA

        lvReport.Items.AddRange(ArrItems)
    End Sub

    ''' <summary>
    ''' Validates date input for cboLogic item data 1 to 7 and returns True when it passes or needs
    ''' no check. cboLogic position 6 expects "from//to", e.g. "2020-01-01//2020-12-31" fills
    ''' string_1 and string_2. Without "//", method_27 warns. Each Exit Function returns the
    ''' default, False.
    ''' </summary>
    Private Function method_25() As Boolean
        If (VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) > 0 And VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) < 8) Then
            If cboLogic.SelectedIndex <> 6 Then
                string_2 = ""
                string_1 = txtFind.Text
                If method_26(string_1) = False Then Exit Function
            Else
                Dim intPos As Integer = InStr(txtFind.Text, "//")
                If intPos <> 0 Then
                    string_1 = VB.Left(txtFind.Text, intPos - 1)
                    string_2 = Mid(txtFind.Text, intPos + 2)
                    If method_26(string_1) = False OrElse method_26(string_2) = False Then Exit Function
                Else
                    method_27()
                    Exit Function
                End If
            End If
        End If
        Return True
    End Function

    Private Function method_26(ByVal objValue As Object) As Boolean
        ' Tab 4 with field code 10 skips the check entirely.
        If Not (TabStrip.SelectedIndex + 1 = 4 And VB6.GetItemData(cboFields, cboFields.SelectedIndex) = 10) Then
            Select Case cboType.SelectedIndex
                Case 0
                    ' Type 0 expects a year: "2021" is tested as "2021-1-1". Type 1 expects a
                    ' month: "5" is tested as "2000-5-1". Types 2 and 3 expect a full date, and
                    ' other types are accepted unchecked.
                    If IsDate(objValue & "-1-1") = False Then
                        method_27()
                        Exit Function
                    End If
                Case 1
                    If IsDate("2000-" & objValue & "-1") = False Then
                        method_27()
                        Exit Function
                    End If
                Case 2, 3
                    If IsDate(objValue) = False Then
                        method_27()
                        Exit Function
                    End If
            End Select
        End If
        Return True
    End Function

    Private Sub method_27()
        ' Selects the whole entry and focuses it so the user can retype it after the message.
        With txtFind
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
            .Focus()
        End With
        int_0 = 200
        MsgBox(ResourceStrings.GetString(21708), MsgBoxStyle.Information + MsgBoxStyle.OKOnly)
    End Sub

    Private Sub cmdFindSubset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFindSubset.Click
        '-------------------------------------------------------------------------------

        string_3 = smethod_51(lvReport)
        ' The handler is called directly, so it applies the same validation and Append handling as
        ' the Find button.
        cmdFind_Click(cmdFind, New System.EventArgs())
        ' Cleared so that later searches are not limited to this subset.
        string_3 = ""
    End Sub

    Private Sub method_28()
        ' Any failing step in this method is skipped and the next one runs, so method_29 and
        ' method_52 are still reached.
        On Error Resume Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        lvReport.Sort()
        lvReport_ColumnClick(lvReport, New System.Windows.Forms.ColumnClickEventArgs(lvReport.Columns(VB.IIf(TabStrip.SelectedIndex + 1 = 5, 2, 1)).Index))
        ' An empty result shows the message and skips the selection and the button enabling. The
        ' buttons are not disabled here.
        If lvReport.Items.Count > 0 Then
        Else
            MsgBox(ResourceStrings.GetString(21907), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            GoTo EventExitSub
        End If

        SelectListItem(lvReport, 0)
        lvReport.Focus()

        cmdFindSubset.Enabled = True
        cmdSum.Enabled = True

EventExitSub:

        method_29(lvReport.Items.Count <> 0)
        method_52()
    End Sub

    Private Sub method_29(ByVal blnHasItems As Boolean)
        Select Case CShort(TabStrip.SelectedIndex + 1)
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Private Sub cmdGroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGroup.Click
        Dim strTitle As String, strFolderName As String, lngFolder As Integer
        '-------------------------------------------------------------------------------

        lngFolder = Val(txtGroup.Tag)
        ' Uses the zero-based tab index, unlike cmdFind_Click: 0 and 3 use fixed resource titles,
        ' and other tabs use the tab caption.
        Select Case TabStrip.SelectedIndex
            Case 0 'Contacts
                strTitle = ResourceStrings.GetString(30214)
            Case 3
                strTitle = ResourceStrings.GetString(30089)
            Case Else
                strTitle = TabStrip.SelectedTab.Text
        End Select

        ' Only on True are the name and folder number left by BrowseFolder copied back; Tag then
        ' feeds the folder used by cmdFind_Click.
        If common_0.BrowseFolder(strTitle, strFolderName, lngFolder) = True Then
            txtGroup.Text = strFolderName
            txtGroup.Tag = lngFolder
        End If
    End Sub

    Private Sub cmdStatistic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStatistic.Click
        '-------------------------------------------------------------------------------
        fraStatistic.Visible = Not fraStatistic.Visible

        ' A maximized window is laid out again by the resize handler. Otherwise the height changes
        ' by the panel height plus 120 twips, which is 8 pixels at 96 DPI's 15 twips per pixel.
        If WindowState = System.Windows.Forms.FormWindowState.Maximized Then
            frmFinder_Resize(Me, New System.EventArgs())
        Else
            If fraStatistic.Visible = False Then
                Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Height) - VB6.PixelsToTwipsY(fraStatistic.Height) - 120)
            Else
                Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Height) + VB6.PixelsToTwipsY(fraStatistic.Height) + 120)
            End If
        End If

        If fraStatistic.Visible = False Then
            cmdStatistic.Text = ResourceStrings.GetString(21922) & " >>"
        Else
            cmdStatistic.Text = "<< " & ResourceStrings.GetString(21922)
        End If
    End Sub

    Private Sub cmdSum_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSum.Click
        Dim strTokenStart, strTokenEnd, strArea, strValue As String
        Dim lngTokenStart, lngErrors, lngPos, lngLeng, lngA, lngItem As Integer
        Dim sngValue, sngSum As Single
        Dim blnInsert As Boolean
        '-------------------------------------------------------------------------------
        If InStr(txtStatTag.Text, "*", vbTextCompare) = 0 Or Trim(txtStatTag.Text) = "*" Or Trim(txtStatTag.Text) = "" Then
            int_0 = 440
            MsgBox(ResourceStrings.GetString(21928), MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxHelp)
        Else

            ' Only the first "*" splits the pattern, e.g. "$*" gives prefix "$" and suffix "".
            lngTokenStart = InStr(txtStatTag.Text, "*")
            strTokenStart = VB.Left(txtStatTag.Text, lngTokenStart - 1)
            strTokenEnd = Mid(txtStatTag.Text, lngTokenStart + 1)
            For lngItem = 0 To lvReport.Items.Count - 1
                ' cboStatField's item data gives the column to scan.
                strArea = lvReport.Items(lngItem).SubItems(VB6.GetItemData(cboStatField, cboStatField.SelectedIndex)).Text
                lngTokenStart = 0
                blnInsert = False
                Do
                    sngValue = 0
                    ' Suffix-only mode grows the text backwards from each match while it stays
                    ' numeric or blank. For "*kg" on "total 12kg": "2", "12", " 12" give 12, and
                    ' "l 12" stops.
                    If strTokenStart = "" Then
                        lngTokenStart = InStr(lngTokenStart + 1, strArea, strTokenEnd, vbTextCompare)
                        If lngTokenStart = 0 Then Exit Do
                        For lngPos = lngTokenStart - 1 To 1 Step -1
                            strValue = Mid(strArea, lngPos, lngTokenStart - lngPos)
                            If Not (IsNumeric(strValue) Or strValue.Trim() = "") Then Exit For
                            sngValue = Val(strValue)
                        Next lngPos
                        If sngValue <> 0 Then
                            ' lngErrors counts each non-zero value added. Zero values are not
                            ' counted or summed.
                            sngSum = sngSum + sngValue
                            lngErrors = lngErrors + 1
                            blnInsert = True
                        End If
                    Else
                        lngTokenStart = InStr(lngTokenStart + 1, strArea, strTokenStart, vbTextCompare)
                        If lngTokenStart = 0 Then Exit Do
                        ' Prefix-only mode grows the text forwards instead. For "$*" on "$45
                        ' paid": "4", "45", "45 " give 45, and "45 p" stops.
                        If strTokenEnd = "" Then
                            For lngLeng = lngTokenStart + Len(strTokenStart) To Len(strArea)
                                strValue = Mid(strArea, lngTokenStart + Len(strTokenStart), lngLeng - (lngTokenStart + Len(strTokenStart) - 1))
                                If Not (IsNumeric(strValue) Or strValue.Trim() = "") Then Exit For
                                sngValue = Val(strValue)
                            Next lngLeng
                            If sngValue <> 0 Then
                                sngSum = sngSum + sngValue
                                lngErrors = lngErrors + 1
                                blnInsert = True
                            End If
                        Else
                            ' With both prefix and suffix, the text between them is taken only
                            ' when the suffix follows, e.g. "[*]" on "[3.5]" gives 3.5.
                            lngLeng = InStr(lngTokenStart + Len(strTokenStart), strArea, strTokenEnd, vbTextCompare)
                            If lngLeng <> 0 Then
                                strValue = Mid(strArea, lngTokenStart + Len(strTokenStart), lngLeng - lngTokenStart - Len(strTokenStart))
                                If IsNumeric(strValue) Or strValue.Trim() = "" Then sngValue = Val(strValue)
                                If sngValue <> 0 Then
                                    sngSum = sngSum + sngValue
                                    lngErrors = lngErrors + 1
                                    blnInsert = True
                                End If
                            End If
                        End If
                    End If
                Loop
                ' lngA counts rows that gave at least one value.
                If blnInsert = True Then
                    lngA = lngA + 1
                End If
            Next lngItem
            ' The result shows the row count, the value count and the pattern with "*" replaced by
            ' the Single sum, e.g. "$*" with sum 57 shows "$57".
            txtResult.Text = ResourceStrings.FormatString(21927, CStr(lngA), CStr(lngErrors), Replace(txtStatTag.Text, "*", CStr(sngSum)))
        End If
    End Sub

    Private Sub DBMail_0_DBChange(ByVal shtChange As Short, ByVal strID As String, ByVal shtFlag As Short) Handles DBMail_0.DBChange
        ' Calls from another thread are marshalled onto the form's thread through Invoke. The
        ' first number tells method_31 the source: mail 5, contacts 0, notes 4, tasks 3, and
        ' method_30 uses 2.
        If Me.InvokeRequired Then
            Dim d As New Delegate10(AddressOf method_31)
            Me.Invoke(d, New Object() {5, shtChange, strID})
        Else
            method_31(5, shtChange, strID)
        End If
    End Sub
    Private Sub method_30(ByVal shtChange As Short, ByVal strID As String, ByVal shtFlag As Short)
        If Me.InvokeRequired Then
            Dim d As New Delegate10(AddressOf method_31)
            Me.Invoke(d, New Object() {2, shtChange, strID})
        Else
            method_31(2, shtChange, strID)
        End If
    End Sub
    Private Sub DBContact_0_DBChange(ByVal shtChange As Short, ByVal strID As String, ByVal shtFlag As Short) Handles DBContact_0.DBChange
        If Me.InvokeRequired Then
            Dim d As New Delegate10(AddressOf method_31)
            Me.Invoke(d, New Object() {0, shtChange, strID})
        Else
            method_31(0, shtChange, strID)
        End If
    End Sub
    Private Sub DBNote_0_DBChange(ByVal shtChange As Short, ByVal strID As String, ByVal shtFlag As Short) Handles DBNote_0.DBChange
        If Me.InvokeRequired Then
            Dim d As New Delegate10(AddressOf method_31)
            Me.Invoke(d, New Object() {4, shtChange, strID})
        Else
            method_31(4, shtChange, strID)
        End If
    End Sub
    Private Sub DBTask_0_DBChange(ByVal shtChange As Short, ByVal strID As String, ByVal shtFlag As Short) Handles DBTask_0.DBChange
        If Me.InvokeRequired Then
            Dim d As New Delegate10(AddressOf method_31)
            Me.Invoke(d, New Object() {3, shtChange, strID})
        Else
            method_31(3, shtChange, strID)
        End If
    End Sub

    Private Sub frmFinder_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' ReportMode is set to True each time the form is activated.
        ReportMode = True
    End Sub

End Class
End Namespace

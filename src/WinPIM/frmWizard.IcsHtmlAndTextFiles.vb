#If Not PocketPC Then
Imports System.IO
Imports System.Threading
Namespace WinPIM
Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    Dim BookmarkOpt As Boolean

    ''' <summary>
    ''' Collects one target file name per appointment in string_2, with the appointment's ROWID at
    ''' the same index in int_tag. It then reads those appointments in one query and hands each row
    ''' to ExportICS. Index 0 of both arrays is a placeholder, so real entries start at 1 and both
    ''' later loops run from 1 to UBound(string_2).
    ''' </summary>
    Private Sub _ProduceICS()
        Dim strcriteria As String
        ReDim string_2(0)
        Dim int_tag(0) As Integer
        Dim strtemp As String = txtFileName.Text
        Class5.smethod_4(strtemp)
        Dim str_array() As String
        Dim i_array As Integer
        Dim i_fields() As String
        Dim i_num As Short
        Dim str_result As String
        Dim int_aa As Int32

        If ReportMode = False Then

            Dim starttime, endtime As Date
            ' Element 9, or element 7 while frmMain.bool_9 is set, exports just the single day in
            ' frmMain.dateTime_0.
            If int_0 = 9 Or (int_0 = 7 And frmMain.bool_9) Then
                starttime = frmMain.dateTime_0
                endtime = starttime

            Else
                If Not frmMain.bool_8 Then
                    If Not frmMain.bool_13 Then
                        starttime = dbappointment_0.FirstDay
                        ' Adding 41 days gives a 42-day span, six full weeks starting at FirstDay.
                        endtime = starttime.AddDays(41)
                    Else
                        starttime = common_0.DateInSameMonth(dbappointment_0.DrawMonth, 1)
                        endtime = common_0.DateInSameMonth(dbappointment_0.DrawMonth, -1)
                    End If
                Else
                    ' Steps back to the first day of the week: if Weekday returns 3 (a Wednesday
                    ' with Monday first), the date moves back 2 days to Monday, and endtime adds 6
                    ' to cover seven days.
                    starttime = frmMain.dateTime_0.AddDays(-Weekday(frmMain.dateTime_0, IIf(frmMain.bool_13, WeekStartDay, FirstDayOfWeek.Monday)) + 1)
                    endtime = starttime.AddDays(6)

                End If

            End If

            str_result = dbappointment_0.GetAllList(starttime, endtime)
            ' With no appointments in range, string_2 keeps only its placeholder slot and the
            ' export loops below run zero times.
            If str_result = "" Then GoTo skip
            str_array = Split(str_result, ",")
            ' criteria starts as "," so every kept id sits between commas: after 5 it is ",5,",
            ' and a second 5 is found as ",5," and skipped. Val drops zero, negative and
            ' non-numeric entries.
            Dim criteria As String = ","
            For i_array = 0 To UBound(str_array)
                If Val(str_array(i_array)) > 0 Then
                    If InStr(criteria, "," & Trim(str_array(i_array)) & ",") = 0 Then
                        criteria &= Trim(str_array(i_array)) & ","
                        ReDim Preserve string_2(UBound(string_2) + 1)
                        ' int_tag is resized to string_2's bound each time, so a file name and its
                        ' ROWID always share an index.
                        ReDim Preserve int_tag(UBound(string_2))
                        ' The name is the base text, then the index, then the extension; with
                        ' short_2 = 5 and index 2 this gives the base plus "2.ics", otherwise
                        ' "2.vcs".
                        string_2(UBound(string_2)) = strtemp & UBound(string_2) & IIf(short_2 = 5, ".ics", ".vcs")
                        int_tag(UBound(int_tag)) = Trim(str_array(i_array))
                    End If
                End If
            Next
        Else


            For int_aa = 0 To frmFinder.lvReport.Items.Count - 1
                ' optSelect takes only the highlighted rows of the finder report, and optAll takes
                ' every row.
                If (optSelect.Checked And frmFinder.lvReport.Items(int_aa).Selected) Or optAll.Checked Then
                    ReDim Preserve string_2(UBound(string_2) + 1)
                    ReDim Preserve int_tag(UBound(string_2))
                    string_2(UBound(string_2)) = strtemp & UBound(string_2) & IIf(short_2 = 5, ".ics", ".vcs")
                    int_tag(UBound(int_tag)) = frmFinder.lvReport.Items(int_aa).Tag

                End If
            Next


        End If
skip:
        ' The bar counts in tens: 25 files give a Maximum of 25 \ 10 + 1 = 3.
        pbProgressBar.Maximum = UBound(string_2) \ 10 + 1

        For i_num = 1 To UBound(string_2)

            ' Each ROWID is quoted, so the list reads '5','7' inside the IN clause.
            Class5.AppendDelimited(strcriteria, "'" & int_tag(i_num) & "'", ",")
        Next
        ' The order of this column list is the field order ExportICS receives in i_fields.
        str_result = dbappointment_0.Query("select Start,End,Subject,Body,ReminderTimeBeforeStart," _
                                           & "Location,Categories,RecurrenceType,DayOfWeekMask,Interval,PatternEndDate,UID" _
                                           & " " & "from main where ROWID in (" & strcriteria & ")")
        str_array = Split(str_result, Chr(0))
        For i_num = 1 To UBound(string_2)

            If chkOne.CheckState Then string_2(i_num) = txtFileName.Text

            ' Rows are zero-based while file names start at 1, so file i_num takes row i_num - 1.
            i_fields = Split(str_array(i_num - 1), Chr(1))
            ' Without chkOne both flags are True for every record. With chkOne the first flag is
            ' True only for record 1 and the second only for the last record, because all records
            ' share one file.
            dbappointment_0.ExportICS(i_fields, string_2(i_num), (chkOne.CheckState = CheckState.Checked And i_num = 1) Or chkOne.CheckState = CheckState.Unchecked, (chkOne.CheckState = CheckState.Checked And i_num = UBound(string_2)) Or chkOne.CheckState = CheckState.Unchecked)
            ' The bar moves only on multiples of ten: record 20 sets it to 3.
            If i_num / 10 = i_num \ 10 Then pbProgressBar.Value = i_num \ 10 + 1

        Next
    End Sub

    ''' <summary>
    ''' Imports every file in string_2 starting at index 0. With Class5.bool_0 set, all file texts
    ''' are joined by CRLF and sent to the server once as UTF-8 bytes. Otherwise each file is
    ''' imported locally.
    ''' </summary>
    Private Sub _ImportICS()


        Dim strfile1 As String

        Dim i_num As Short
        Dim aa As Integer
        If Class5.bool_0 Then
            For aa = 0 To UBound(string_2)
                Dim str_detail As String = common_0.GetFileContent(string_2(aa))
                Class5.AppendDelimited(strfile1, str_detail, vbCrLf)
            Next
            dbappointment_0.ImportToServer(2, System.Text.Encoding.UTF8.GetBytes(strfile1))
        Else

            ' One transaction wraps all the files and is committed only after the last one.
            dbappointment_0.BeginTransaction("import")
            For i_num = 0 To UBound(string_2)
                dbappointment_0.ImportICS(string_2(i_num))
            Next
            dbappointment_0.Commit("import")
        End If
    End Sub

    ''' <summary>
    ''' Wraps a value in double quotes when it holds a comma or a CRLF, so that "a,b" stays one CSV
    ''' column. InStr returns a position, and any nonzero position counts as True.
    ''' </summary>
    Private Function ValueToString(ByRef strValue As String) As String
        If InStr(1, strValue, ",") Or InStr(1, strValue, vbCrLf) Then
            Return Chr(34) & strValue & Chr(34)
        Else
            Return strValue
        End If
    End Function
    ''' <summary>
    ''' Writes the page's head part. The title tag is emitted only when strTitle is non-empty, but
    ''' its text comes from txtTitle.Text. blnNoStyle jumps past the style rule.
    ''' </summary>
    Private Sub _ProduceHTML(ByVal sbHtml As System.Text.StringBuilder, Optional ByVal strTitle As String = "", Optional ByVal blnNoStyle As Boolean = False)


        method_20(sbHtml, "")
        method_20(sbHtml, "")
        method_20(sbHtml, "")
        Call method_20(sbHtml, "<meta name=""GENERATOR"" content=""" & My.Application.Info.CompanyName & "--" & ResourceStrings.GetString(2000) & """>")
        If strTitle <> "" Then
            method_20(sbHtml, "<title>" & txtTitle.Text & "</title>")
        End If
        If blnNoStyle Then GoTo 1
        method_20(sbHtml, "<STYLE type='text/css'> body, table {font-family:'" & ResourceStrings.GetString(1000) & "'; font-size: 14px; line-height:18px;}</STYLE>")

1:
        Call method_20(sbHtml, "")
    End Sub
    ''' <summary>
    ''' Writes the main list or the finder report as an HTML table, with columns in the order the
    ''' user sees them, and saves it to string_0. When the list is empty only the closing lines are
    ''' written.
    ''' </summary>
    Private Sub _ProduceGeneric()

        Dim i_row, i As Integer
        Dim i_field() As String
        Dim int_arrange As Object
        Dim j_field As String
        Dim i_col, aa As Integer
        Dim clist As New System.Text.StringBuilder()
        Dim obj_list As System.Windows.Forms.ListView
        If ReportMode = False Then
            obj_list = frmMain.lvListView
        Else
            obj_list = frmFinder.lvReport
        End If
        Class5.smethod_118(int_arrange)
        Class5.smethod_96(obj_list)
        If obj_list.Items.Count <> 0 Then
            Call _ProduceHTML(clist, txtTitle.Text, False)
            Call method_20(clist, "")
            Call method_20(clist, "<table border=" & txtBorder.Text & ">")


            Call method_20(clist, "<caption align=top>" & txtBookName.Text & "</caption>")
            Call method_20(clist, "")


            ' For each display position, the inner loop finds the column showing there; if none
            ' matches, that position is skipped.
            For i_col = 0 To obj_list.Columns.Count - 1
                For aa = 0 To obj_list.Columns.Count - 1
                    If obj_list.Columns(aa).DisplayIndex = i_col Then GoTo start
                Next
                GoTo skip
start:
                ' Width is a share of the list: a 150-pixel column in a 600-pixel list gives 25%.
                Call method_20(clist, "    <td width=""" & (obj_list.Columns(aa).Width / obj_list.Width) * 100 & "%"">" & obj_list.Columns(aa).Text & "</td>")

skip:
            Next

            Call method_20(clist, "")

            If optAll.Checked = False Then
                pbProgressBar.Maximum = obj_list.SelectedItems.Count
            Else
                pbProgressBar.Maximum = obj_list.Items.Count
            End If

            ' i_field is indexed by display position, so cells can be written in visible order.
            ReDim i_field(obj_list.Columns.Count - 1)

            For i_row = 0 To obj_list.Items.Count - 1
                If obj_list.Items(i_row).Selected Or optAll.Checked Then
                    i += 1
                    ' i counts exported rows only, and the bar updates on every tenth of them.
                    If i / 10 = i \ 10 Then pbProgressBar.Value = i
                    Call method_20(clist, "")
                    For aa = 0 To obj_list.Columns.Count - 1
                        i_field(obj_list.Columns.Item(aa).DisplayIndex) = obj_list.Items(i_row).SubItems(aa).Text
                    Next

                    For i_col = 0 To obj_list.Columns.Count - 1
                        j_field = i_field(i_col)
                        ' Each value is HTML-encoded once and used both in the link target and in
                        ' the visible text.
                        Dim j_html As String = System.Net.WebUtility.HtmlEncode(j_field)
                        ' The field kind found through int_arrange and FieldOrder picks the cell
                        ' form: kinds 7 and 8 become mail links, and 10 and 35 become web links.
                        Select Case int_arrange(FieldOrder(i_col))
                            Case 7, 8
                                If Len(j_field) <= 0 Then
                                    Call method_20(clist, "")
                                ElseIf InStr(1, j_field, "maito:", CompareMethod.Text) <> 1 Then
                                    Call method_20(clist, "    <td><a href=""mailto:" & j_html & """>" & j_html & "</a></td>")
                                Else
                                    Call method_20(clist, "    <td><a href=""" & j_html & """>" & j_html & "</a></td>")
                                End If
                            Case 10, 35
                                If Len(j_field) > 0 Then
                                    If InStr(1, j_field, "http://", CompareMethod.Text) = 1 Or InStr(1, j_field, "https://", CompareMethod.Text) = 1 Then
                                        Call method_20(clist, "    <td><a href=""" & j_html & """>" & j_html & "</a></td>")
                                    Else
                                        Call method_20(clist, "    <td><a href=""http://" & j_html & """>" & j_html & "</a></td>")

                                    End If
                                Else
                                    Call method_20(clist, "")
                                End If
                            Case WinPIM15.DBContact.ContactFields.Photo
                                If InStr(j_field, "TAG_NO") Then
                                    Call method_20(clist, "")
                                Else
                                    Call method_20(clist, "")
                                End If
                            Case Else
                                If Len(j_field) <= 0 Then
                                    Call method_20(clist, "")
                                Else
                                    Call method_20(clist, "    <td>" & j_html & "</td>")
                                End If
                        End Select
                    Next
                    Call method_20(clist, "")

                End If
            Next
            ' Sets the bar to full, since the loop updates it only every tenth row.
            pbProgressBar.Value = pbProgressBar.Maximum
        End If
        Call method_20(clist, "")
        Call method_20(clist, "")
        Call method_20(clist, "")
        System.IO.File.WriteAllText(string_0, clist.ToString)
    End Sub
    ''' <summary>
    ''' Returns the ids of the chosen rows as comma-separated text, for example "3,8", skipping rows
    ''' whose ImageKey is FOLDER. It returns an empty string when no row qualifies, which
    ''' GetValueCSV checks before exporting contacts.
    ''' </summary>
    Private Function Orgstr() As String


        Dim obj_list As System.Windows.Forms.ListView
        If ReportMode = False Then
            obj_list = frmMain.lvListView
        Else
            obj_list = frmFinder.lvReport
        End If

        Dim int_len, i_num As Integer
        Dim clist As New System.Text.StringBuilder()
        For i_num = 0 To obj_list.Items.Count - 1

            If (optSelect.Checked And obj_list.Items(i_num).Selected) Or optAll.Checked Then
                If obj_list.Items(i_num).ImageKey = "FOLDER" Then Continue For
                ' ParseItemId receives the row's Name together with int_len, and int_len is
                ' appended as the row's id.
                Call WinPIM.Class5.ParseItemId(obj_list.Items(i_num).Name, int_len)
                clist.Append(int_len & ",")
            End If

        Next
        Dim bb As String = clist.ToString()
        ' A nonzero length counts as True, and the trailing comma left by the loop is cut off.
        If bb.Length Then bb = Strings.Left(bb, bb.Length - 1)
        Return bb
    End Function
End Class
End Namespace
#End If

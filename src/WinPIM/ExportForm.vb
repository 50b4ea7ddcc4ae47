' Writes the appointments in view or selected in the report out as ICS/VCS calendar files, reads
' ICS files back into the appointment store, and turns the main or report list view into an HTML
' table file. Export builds the 1-based `_selectedFiles` array together with a parallel array of
' row ids. It then queries those rows in one call and passes each record to `ExportICS`. Import
' walks `_selectedFiles` from index 0. Both export paths report progress through `pbProgressBar`,
' and the HTML export writes to `_currentFileName`.
Imports System.Drawing.Printing
Imports WinPIM16
Imports System.Threading
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Text

Namespace WinPIM
Partial Friend Class ExportForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents StartDatePicker As WinPIM16.DatePicker
    Friend WithEvents EndDatePicker As WinPIM16.DatePicker
    Public WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ContactListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnSubject As System.Windows.Forms.ColumnHeader
    Friend WithEvents MappingList As System.Windows.Forms.ListView
    Friend WithEvents ColumnDate As System.Windows.Forms.ColumnHeader
    Public WithEvents PanelAction As System.Windows.Forms.Panel
    Friend WithEvents EntryListBox As System.Windows.Forms.ListBox
    Friend WithEvents ColumnTag As System.Windows.Forms.ColumnHeader
    Public WithEvents ImageList3 As System.Windows.Forms.ImageList
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ListContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExportMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private Sub ExportSelectedToIcs()
        Dim aidlist As String
        Dim astr As String
        ' Slot 0 of `_selectedFiles` and of the id array stays unused, so the loops below run from
        ' index 1 to UBound and the entry count equals UBound.
        ReDim _selectedFiles(0)
        Dim aoneParallelInt(0) As Integer
        Dim atruncate As String

        atruncate = txtFileName.Text
        addControlCharacter(atruncate)

        Dim ai As Integer
        If ReportMode Then
            For ai = 0 To ReportViews.lvReport.Items.Count - 1
                If (optSelect.Checked And ReportViews.lvReport.Items(ai).Selected) Or optAll.Checked Then
                    ReDim Preserve _selectedFiles(UBound(_selectedFiles) + 1)
                    ReDim Preserve aoneParallelInt(UBound(_selectedFiles))
                    ' File names are the text-box prefix plus the entry index plus the extension;
                    ' for example, the third entry with FileType 5 becomes prefix & "3.ics", and
                    ' any other FileType gives ".vcs".
                    _selectedFiles(UBound(_selectedFiles)) = atruncate & UBound(_selectedFiles) & IIf(FileType = 5, ".ics", ".vcs")
                    aoneParallelInt(UBound(aoneParallelInt)) = CInt(ReportViews.lvReport.Items(ai).Tag)
                End If
            Next
        Else
            Dim adtStartDate, adtEndDate As Date

            ' `And` binds tighter than `Or`, so this reads as ImportSource 9, or ImportSource 7
            ' while in plan mode; either case exports just the selected day.
            If ImportSource = 9 Or ImportSource = 7 And MainForm.PlanMode Then
                adtStartDate = MainForm.SelectedDay
                adtEndDate = adtStartDate
            ElseIf Not MainForm.Week Then
                If MainForm.FullMonth Then
                    adtStartDate = MhtBuilder.DateInSameMonth(gDbAppointment.DrawMonth, 1)
                    adtEndDate = MhtBuilder.DateInSameMonth(gDbAppointment.DrawMonth, -1)
                Else
                    adtStartDate = gDbAppointment.FirstDay
                    ' 41 days after the first drawn day covers the six-week, 42-day month grid.
                    adtEndDate = adtStartDate.AddDays(41)
                End If
            Else
                ' `Weekday` returns 1 to 7 counted from the chosen first day, so subtracting (n -
                ' 1) days lands on the week start. For example, with Monday first, a Wednesday
                ' gives 3 and moves back 2 days to Monday.
                adtStartDate = MainForm.SelectedDay.AddDays(-Weekday(MainForm.SelectedDay, IIf(MainForm.FullMonth, gFirstDayOfWeek, FirstDayOfWeek.Monday)) + 1)
                adtEndDate = adtStartDate.AddDays(6)
            End If

            Dim astidlist As String
            astidlist = gDbAppointment.GetAllList(adtStartDate, adtEndDate)
            If astidlist <> "" Then
                Dim aselarr() As String
                aselarr = Split(astidlist, ",")
                Dim acomma As String
                acomma = ","

                For ai = 0 To UBound(aselarr)
                    ' `acomma` holds the ids already taken, wrapped in commas, such as ",5,7,". A
                    ' repeated 5 is then found and skipped, and blank, zero or non-numeric items
                    ' fail the `Val` test.
                    If Val(aselarr(ai)) > 0 AndAlso InStr(acomma, "," & Trim(aselarr(ai)) & ",") = 0 Then
                        acomma = acomma & Trim(aselarr(ai)) & ","
                        ReDim Preserve _selectedFiles(UBound(_selectedFiles) + 1)
                        ReDim Preserve aoneParallelInt(UBound(_selectedFiles))
                        _selectedFiles(UBound(_selectedFiles)) = atruncate & UBound(_selectedFiles) & IIf(FileType = 5, ".ics", ".vcs")
                        aoneParallelInt(UBound(aoneParallelInt)) = CInt(Trim(aselarr(ai)))
                    End If
                Next
            End If
        End If

        ' The bar counts in steps of ten records. For example, 25 files give a maximum of 3, and
        ' the value becomes 2 at record 10 and 3 at record 20.
        pbProgressBar.Maximum = (UBound(_selectedFiles) \ 10) + 1

        Dim acount As Short
        For acount = 1 To UBound(_selectedFiles)
            ' Builds a quoted, comma-joined id list such as '5','7' for the `ROWID` filter below.
            appendDelimited(aidlist, "'" & CStr(aoneParallelInt(acount)) & "'", ",", False)
        Next

        astr = CType(gDbAppointment, DBDirect).Query("select Start,End,Subject,Body,ReminderTimeBeforeStart,Location,Categories,RecurrenceType,DayOfWeekMask,Interval,PatternEndDate,UID from main where ROWID in (" & aidlist & ")")
        Dim afilecontent() As String
        Dim acontentarr() As Object

        ' Records in the query result are separated by the string decoded from two zero bytes, and
        ' fields within a record by `Chr(1)`. Record acount - 1 is paired with file entry acount.
        acontentarr = Split(astr, System.Text.ASCIIEncoding.Unicode.GetString(New Byte() {&H0, &H0}))

        For acount = 1 To UBound(_selectedFiles)
            ' When the box is checked or indeterminate, every record goes to the single file named
            ' in the text box.
            If chkOne.CheckState <> CheckState.Unchecked Then _selectedFiles(acount) = txtFileName.Text
            afilecontent = Split(acontentarr(acount - 1), Chr(1))
            ' The two flags are true only for the first and the last record when `chkOne` is
            ' Checked, true for every record when Unchecked, and false for every record when
            ' indeterminate.
            gDbAppointment.ExportICS(afilecontent, _selectedFiles(acount), chkOne.CheckState = CheckState.Checked And acount = 1 Or chkOne.CheckState = CheckState.Unchecked, chkOne.CheckState = CheckState.Checked And acount = UBound(_selectedFiles) Or chkOne.CheckState = CheckState.Unchecked)
            ' The real and integer quotients are equal only when acount is a multiple of 10.
            If (acount / 10) = (acount \ 10) Then
                pbProgressBar.Value = (acount \ 10) + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike export, this loop starts at index 0, so every slot of `_selectedFiles` is expected to
    ''' hold a file path.
    ''' </summary>
    Private Sub ImportIcsFiles()
        Dim acount As Integer
        If gbSyncServer Then
            Dim acontent As String = ""
            For acount = 0 To UBound(_selectedFiles)
                ' With a sync server, all file contents are joined with CRLF and sent as one UTF-8
                ' payload.
                appendDelimited(acontent, MhtBuilder.GetFileContent(_selectedFiles(acount), True), vbCrLf, False)
            Next acount
            gDbAppointment.ImportToServer(2, System.Text.Encoding.UTF8.GetBytes(acontent), "")
        Else
            ' Local import wraps every `ImportICS` call in one transaction named "import", which
            ' `Commit` closes after the loop.
            CType(gDbAppointment, DBDirect).BeginTransaction("import")
            For att As Short = 0 To UBound(_selectedFiles)
                gDbAppointment.ImportICS(_selectedFiles(att), True, True, "", Nothing)
            Next att
            CType(gDbAppointment, DBDirect).Commit("import")
        End If
    End Sub

    ''' <summary>
    ''' Wraps the text in double quotes when it contains a comma or CRLF; for example, a,b becomes
    ''' "a,b". `InStr` returns a position, and any nonzero position counts as true.
    ''' </summary>
    Private Function QuoteIfNeeded(ByRef atext As String) As String
        If InStr(1, atext, ",") Or InStr(1, atext, vbCrLf) Then
            QuoteIfNeeded = """" & atext & """"
        Else
            QuoteIfNeeded = atext
        End If
    End Function

    ''' <summary>
    ''' The title line is written only when `atitle` is non-empty, and the body font style is left
    ''' out when `apop` is true.
    ''' </summary>
    Private Sub WriteHtmlHeader(ByVal ahtml As StringBuilder, Optional ByVal atitle As String = "", Optional ByVal apop As Boolean = False)
        AppendLine(ahtml, "")
        AppendLine(ahtml, "")
        AppendLine(ahtml, "")
        AppendLine(ahtml, "<meta name=""GENERATOR"" content=""" & My.Application.Info.CompanyName & "--" & ResourceStrings.getString(2000) & """>")
        If atitle <> "" Then
            AppendLine(ahtml, "<title>" & txtTitle.Text & "</title>")
        End If
        If Not apop Then
            AppendLine(ahtml, "<STYLE type='text/css'> body, table {font-family:'" & ResourceStrings.getString(1000) & "'; font-size: 14px; line-height:18px;}</STYLE>")
        End If
        AppendLine(ahtml, "")
    End Sub

    Private Sub ExportHtmlReport()
        Dim lvControl As SortableListView
        Dim ahtml As New StringBuilder
        Dim aincrement As Integer
        Dim acount, acount2 As Integer
        Dim atexts() As String
        Dim afilters() As String

        If Not ReportMode Then
            ' Exports the main list outside report mode and the report list inside it.
            lvControl = MainForm.lvListView
        Else
            lvControl = ReportViews.lvReport
        End If

        getFilterArray(afilters)

        RefreshControl(lvControl)

        If lvControl.Items.Count <> 0 Then
            WriteHtmlHeader(ahtml, txtTitle.Text, False)

            AppendLine(ahtml, "")
            AppendLine(ahtml, "<table border=" & txtBorder.Text & ">")

            AppendLine(ahtml, "<caption align=top>" & txtBookName.Text & "</caption>")
            AppendLine(ahtml, "")

            ' The outer loop walks display positions and the inner loop finds the column shown
            ' there, so headers follow the on-screen order. The width is a share of the list
            ' width; for example, 150 of 600 pixels gives 25%.
            For acount = 0 To lvControl.Columns.Count - 1
                For acount2 = 0 To lvControl.Columns.Count - 1
                    If lvControl.Columns(acount2).DisplayIndex = acount Then
                        AppendLine(ahtml, "    <td width=""" & lvControl.Columns(acount2).Width / lvControl.Width * 100 & "%"">" & lvControl.Columns(acount2).Text & "</td>")
                        Exit For
                    End If
                Next
            Next

            AppendLine(ahtml, "")

            If Not optAll.Checked Then
                pbProgressBar.Maximum = lvControl.GetNativeMessageResult()
            Else
                pbProgressBar.Maximum = lvControl.Items.Count
            End If

            ReDim atexts(lvControl.Columns.Count - 1)

            For acount = 0 To lvControl.Items.Count - 1
                If lvControl.Items(acount).Selected Or optAll.Checked Then
                    aincrement += 1
                    ' Progress moves on every tenth exported row, counted over exported rows only.
                    If (aincrement / 10) = (aincrement \ 10) Then
                        pbProgressBar.Value = aincrement
                    End If

                    AppendLine(ahtml, "")

                    For acount2 = 0 To lvControl.Columns.Count - 1
                        ' Storing each sub-item at its column's `DisplayIndex` puts the cell texts
                        ' into on-screen order for the loop below.
                        atexts(lvControl.Columns(acount2).DisplayIndex) = lvControl.Items(acount).SubItems(acount2).Text
                    Next

                    For acount2 = 0 To lvControl.Columns.Count - 1
                        Dim atext, atype As String
                        atext = atexts(acount2)
                        ' The filter code picked for the column decides the cell kind: 7 and 8
                        ' become mail links, 10 and 35 become web links, and 73 becomes an empty
                        ' cell.
                        atype = afilters(i_StringUnHtml(acount2))
                        Select Case atype
                            Case "7", "8"
                                If Len(atext) <= 0 Then
                                    AppendLine(ahtml, "")
                                ElseIf InStr(1, atext, "mailto:", CompareMethod.Text) = 1 Then
                                    AppendLine(ahtml, "    <td><a href=""" & System.Net.WebUtility.HtmlEncode(atext) & """>" & System.Net.WebUtility.HtmlEncode(atext) & "</a></td>")
                                Else
                                    AppendLine(ahtml, "    <td><a href=""mailto:" & System.Net.WebUtility.HtmlEncode(atext) & """>" & System.Net.WebUtility.HtmlEncode(atext) & "</a></td>")
                                End If
                            Case "10", "35"
                                If Len(atext) > 0 Then
                                    If InStr(1, atext, "http://", CompareMethod.Text) <> 1 And InStr(1, atext, "https://", CompareMethod.Text) <> 1 Then
                                        AppendLine(ahtml, "    <td><a href=""" & "http://" & System.Net.WebUtility.HtmlEncode(atext) & """>" & System.Net.WebUtility.HtmlEncode(atext) & "</a></td>")
                                    Else
                                        AppendLine(ahtml, "    <td><a href=""" & System.Net.WebUtility.HtmlEncode(atext) & """>" & System.Net.WebUtility.HtmlEncode(atext) & "</a></td>")
                                    End If
                                Else
                                    AppendLine(ahtml, "    <td></td>")
                                End If
                            Case Else
                                If atype <> "73" Then
                                    If Len(atext) > 0 Then
                                        AppendLine(ahtml, "    <td>" & System.Net.WebUtility.HtmlEncode(atext) & "</td>")
                                    Else
                                        AppendLine(ahtml, "    <td></td>")
                                    End If
                                Else
                                    If InStr(atext, "TAG_NO") = 0 Then
                                        AppendLine(ahtml, "    <td></td>")
                                    Else
                                        AppendLine(ahtml, "    <td></td>")
                                    End If
                                End If
                        End Select

                    Next

                    AppendLine(ahtml, "")
                End If
            Next

            ' Fills the bar at the end, since the loop only updates it on multiples of ten.
            pbProgressBar.Value = pbProgressBar.Maximum
        End If

        AppendLine(ahtml, "")
        AppendLine(ahtml, "")
        AppendLine(ahtml, "")
        ' The file is written even when the list is empty; in that case it holds only the closing
        ' blank lines.
        File.WriteAllText(_currentFileName, ahtml.ToString)
    End Sub

End Class
End Namespace

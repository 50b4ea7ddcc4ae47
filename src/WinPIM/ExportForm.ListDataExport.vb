' Writes the items of a list view to a comma-separated text file at _currentFileName. ExportData
' picks the source ListView from report mode and ImportSource. With _useTabSelection it queries
' appointment or task rows through DBDirect; otherwise it reads contact fields, chosen in
' ContactListView, for the IDs that GetSelectedIds returns. Every path ends at the Leave label,
' which resets the progress bar and writes the buffered text. ResolveBracketRefs rewrites
' bracketed names inside a MappingList entry as the indexes of the matching entries.
Namespace WinPIM
Partial Friend Class ExportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must hold the target path before ExportData runs; the file is overwritten there even when
    ''' nothing was selected.
    ''' </summary>
    Private _currentFileName As String
    ''' <summary>
    ''' Only its length is read here, as the cut-off below which ResolveBracketRefs returns the ID
    ''' unchanged.
    ''' </summary>
    Private _columnNames() As String
    ''' <summary>
    ''' The value 9 switches ExportData outside report mode from lvListView to lvTask.
    ''' </summary>
    Private ImportSource As Integer
    ''' <summary>
    ''' True selects the database-query export of appointments or tasks; False selects the contact
    ''' field export.
    ''' </summary>
    Private _useTabSelection As Boolean

    Public WithEvents chkUTF8 As System.Windows.Forms.CheckBox
    Public WithEvents pbProgressBar As System.Windows.Forms.ProgressBar

#Region " Private Methods "
    'Return a concatenated list of items selected, separated by commas
    Private Function GetSelectedIds() As String
        Dim lv As ListView

        ' The report view is used in report mode so that the IDs match the list the user is
        ' looking at.
        If AppState.ReportMode Then
            lv = My.Forms.ReportViews.lvReport
        Else
            lv = My.Forms.MainForm.lvListView
        End If

        Dim i As Integer
        Dim sID As String
        Dim sIDList As New System.Text.StringBuilder
        Dim iID As Int32

        For i = 0 To lv.Items.Count - 1
            ' When optAll is checked every row qualifies; otherwise a row qualifies only if it is
            ' selected.
            If (optSelect.Checked And lv.Items(i).Selected) Or optAll.Checked Then
                ' Folder rows carry no record ID, so they never reach the list.
                If lv.Items(i).ImageKey = "FOLDER" Then Continue For
                ' The number appended comes from the item's Name key, not from its row position.
                AppState.GetItemIDFromKey(lv.Items(i).Name, iID)


                sIDList.Append(iID & ",")
            End If
        Next

        sID = sIDList.ToString

        If sID.Length <> 0 Then
            ' Drops the trailing comma, e.g. "3,7," becomes "3,7"; an empty list stays empty.
            sID = Strings.Left(sID, sID.Length - 1)
        End If

        Return sID

    End Function

    Private Sub ExportData()
        'This routine grabs the values from a listview and exports to a file
        'specified by the user

        Dim sId As String
        Dim sIdList As String
        Dim sRecord As String
        Dim resultStringBuilder As New System.Text.StringBuilder
        Dim lv As System.Windows.Forms.ListView
        Dim i As Integer
        Dim sFields() As String
        Dim sAscIIFields() As String
        Dim sFieldIds() As String
        Dim sIdFields As String
        Dim result As Object
        Dim value As Object
        Dim blnExportAppointments As Boolean
        Dim blnExportTasks As Boolean
        Dim lngNumFields As Short
        Dim lngCounter As Short
        Dim recContact As WinPIM16.DBContact.Item
        Dim strHeader As String
        Dim lngRowCount As Integer
        Dim strFields As String

        'Get the appropriate view
        If AppState.ReportMode Then
            lv = My.Forms.ReportViews.lvReport
        ElseIf ImportSource <> 9 Then
            lv = My.Forms.MainForm.lvListView
        Else
            lv = My.Forms.MainForm.lvTask
        End If

        lngRowCount = lv.Items.Count

        If _useTabSelection Then
            ' Outside report mode this branch always exports tasks.
            If Not AppState.ReportMode Then
                blnExportTasks = True
            Else
                ' Tab index 1 gives appointments and index 2 gives tasks; any other tab sets
                ' neither flag, so the file is written empty.
                Select Case My.Forms.ReportViews.TabStrip.SelectedIndex + 1
                    Case 2
                        blnExportAppointments = True
                    Case 3
                        blnExportTasks = True
                End Select
            End If

            pbProgressBar.Maximum = lngRowCount

            If blnExportAppointments Then
                ' These headings are written in the same order as the database columns in
                ' sAscIIFields, and both arrays hold 15 entries, so column n of each row lines up
                ' with heading n.
                sFields = New String() _
                 {ResourceStrings.GetString(21903), ResourceStrings.GetString(21904), ResourceStrings.GetString(21921), ResourceStrings.GetString(21259), ResourceStrings.GetString(21342), ResourceStrings.GetString(21203), ResourceStrings.GetString(21255), ResourceStrings.GetString(21950), ResourceStrings.GetString(21001), ResourceStrings.GetString(21350), ResourceStrings.GetString(21351), ResourceStrings.GetString(21352), _
                 "ID", ResourceStrings.GetString(30110), ResourceStrings.GetString(30035)}
                sAscIIFields = New String() _
                 {"Start", "End", "Subject", "Location", "Body", "ReminderTimeBeforeStart", "Style", "Categories", "RecurrenceType", "Interval", "DayOfWeekMask", "PatternEndDate", _
                 "UID", "Contacts", "IsBirthday"}

                strHeader = Join(sFields, ",")
                AppendLine(resultStringBuilder, strHeader)

                'get selected items
                If optAll.Checked Then
                    sIdList = AppState.GetAllItemsString(lv)

                Else
                    sIdList = AppState.GetSelectedItemsString(lv, "")
                End If

                ' With no rows to export the file holds only the header line.
                If sIdList = "" Then GoTo Leave

                ' Builds a quoted IN list by doubling single quotes and turning each comma into
                ' ','; e.g. "4,9" becomes ('4','9'). The reply is split into rows on Chr(0), and
                ' each row is then split into columns on Chr(1).
                result = Split(DirectCast(AppState.dbAppointmentDirect, WinPIM16.DBDirect).Query("select " & Join(sAscIIFields, ",") & " from main where ROWID in ('" & Replace(Replace(sIdList, "'", "''"), ",", "','") & "')"), Chr(0))

                For i = 0 To UBound(result)
                    strFields = ""
                    value = Split(CStr(result(i)), Chr(1))
                    For lngCounter = 0 To sAscIIFields.Length - 1
                        If lngCounter > 0 Then strFields = strFields & ","
                        strFields = strFields & QuoteIfNeeded(CStr(value(lngCounter)))
                    Next

                    AppendLine(resultStringBuilder, strFields)
                Next i
            End If

            If blnExportTasks Then
                ' Both task arrays hold 19 entries in matching order; the Select Case below relies
                ' on column positions 7, 14 and 18.
                sFields = New String() _
                 {ResourceStrings.GetString(21921), ResourceStrings.GetString(21905), ResourceStrings.GetString(21906), ResourceStrings.GetString(21917), ResourceStrings.GetString(22002), "%", ResourceStrings.GetString(21342), ResourceStrings.GetString(21203), ResourceStrings.GetString(21255), ResourceStrings.GetString(21950), ResourceStrings.GetString(21001), ResourceStrings.GetString(21350), ResourceStrings.GetString(21351), ResourceStrings.GetString(21352), ResourceStrings.GetString(21353), ResourceStrings.GetString(30207), "ID", ResourceStrings.GetString(30110), "ParentID"}
                sAscIIFields = New String() _
                 {"Subject", "Start", "End", "Importance", "Status", "Complete", "Body", "ReminderDaysBeforeStart", "Style", "Categories", "RecurrenceType", "Interval", "DayOfWeekMask", "PatternEndDate", "Regenerate", "DateCompleted", "UID", "Contacts", "Parent"}
                strHeader = Join(sFields, ",")
                AppendLine(resultStringBuilder, strHeader)

                If Not optAll.Checked Then
                    sIdList = AppState.GetSelectedItemsString(lv, "")
                Else
                    sIdList = AppState.GetAllItemsString(lv)
                End If

                If sIdList = "" Then GoTo Leave

                ' Maps every task ROWID to its UID so that a Parent ROWID can be written as the
                ' parent's UID. Adding a duplicate key to a Collection throws.
                Dim col As New Collection
                result = Split(DirectCast(AppState.dbTaskDirect, WinPIM16.DBDirect).Query("select ROWID,UID from main"), Chr(0))
                For i = 0 To UBound(result)
                    value = Split(CStr(result(i)), Chr(1))
                    col.Add(value(1), CStr(value(0)))
                Next i

                result = Split(DirectCast(AppState.dbTaskDirect, WinPIM16.DBDirect).Query("select " & Join(sAscIIFields, ",") & " from main where ROWID in ('" & Replace(Replace(sIdList, "'", "''"), ",", "','") & "')"), Chr(0))
                For i = 0 To UBound(result)
                    strFields = ""
                    value = Split(CStr(result(i)), Chr(1))
                    For lngCounter = 0 To sAscIIFields.Length - 1
                        ' Column 0 opens the line without a leading comma; every later column is
                        ' written with a leading comma.
                        Select Case lngCounter
                            Case 0
                                strFields = QuoteIfNeeded(CStr(value(lngCounter)))
                            ' A negative reminder value is written as a bare -1 instead of the
                            ' stored text.
                            Case 7
                                If value(lngCounter) >= 0 Then
                                    strFields = strFields & "," & QuoteIfNeeded(CStr(value(lngCounter)))
                                Else
                                    strFields = strFields & ",-1"
                                End If
                            ' The Regenerate flag is written as 1 or 0.
                            Case 14
                                strFields = strFields & "," & IIf(CBool(value(lngCounter)), 1, 0)
                            ' A Parent ROWID of "12", where row 12 has UID "abc", is written as
                            ' ",abc"; an unknown parent leaves the field empty.
                            Case 18
                                If col.Contains(CStr(value(lngCounter))) Then
                                    strFields = strFields & "," & col.Item(value(lngCounter))
                                Else
                                    strFields = strFields & ","
                                End If
                            Case Else
                                strFields = strFields & "," & QuoteIfNeeded(CStr(value(lngCounter)))
                        End Select
                    Next lngCounter
                    AppendLine(resultStringBuilder, strFields)
                Next i
            End If

        Else
            'get selected items
            sId = GetSelectedIds()
            If sId = "" Then GoTo Leave

            ' Each item Tag holds a field number. sIdFields collects those numbers, and strHeader
            ' collects the matching display names in the same order.
            For i = 0 To ContactListView.Items.Count - 1
                AppState.AppendToList(sIdFields, CStr(ContactListView.Items(i).Tag), ",", False)
                AppState.AppendToList(strHeader, AppState.VBCSV.FieldDefineName(CShort(ContactListView.Items(i).Tag)), ",", False)
            Next i

            sFieldIds = Split(sIdFields, ",")
            AppendLine(resultStringBuilder, strHeader)

            'Turn the string into an array
            result = Split(sId, ",")
            If UBound(result) >= 0 Then
                ' The progress bar counts records; it is left untouched when no ID exists.
                pbProgressBar.Maximum = UBound(result) + 1
            End If

            'Loop through each item and get the data for each field to export
            recContact = New WinPIM16.DBContact.Item
            For i = 0 To UBound(result)
                ' The test is False only when i is a multiple of 10, so the bar moves at records
                ' 0, 10, 20 and so on, which cuts down UI updates.
                If (i / 10 <> i \ 10) Then
                    'do nothing
                Else
                    pbProgressBar.Value = i
                End If
                'Set the pointer
                recContact.SetPointer(CStr(result(i)))

                'Get all the fields
                sRecord = ""
                lngNumFields = 0
                For lngCounter = 0 To sFieldIds.Length - 1
                    ' lngNumFields serves only to suppress the comma before the first field.
                    If lngNumFields <> 0 Then
                        sRecord = sRecord & ","
                    End If
                    sRecord = sRecord & QuoteIfNeeded(recContact.FieldString(CShort(sFieldIds(lngCounter)), ""))
                    lngNumFields = lngNumFields + 1
                Next

                AppendLine(resultStringBuilder, sRecord)
            Next

        End If

' Every branch, including an empty selection, ends here, so the file is always rewritten.
Leave:
        pbProgressBar.Maximum = 1
        pbProgressBar.Value = 1

        If chkUTF8.Checked Then
            ' Without an encoding argument, WriteAllText writes UTF-8.
            IO.File.WriteAllText(_currentFileName, resultStringBuilder.ToString)
        Else
            'Use Default encoding, usually ANSI except possibly east and west asian
            IO.File.WriteAllText(_currentFileName, resultStringBuilder.ToString, System.Text.Encoding.Default)
        End If

        lv = Nothing
    End Sub
    ''' <summary>
    ''' Returns IDs below _columnNames.Length as their own number. For any other ID it returns the
    ''' MappingList text, with each "[name]" rewritten as "[index]" of the first MappingList entry
    ''' whose text equals name.
    ''' </summary>
    Private Function ResolveBracketRefs(ByVal ID As Integer) As String
        Dim i As Integer
        Dim lngItemPointer As Integer
        Dim sValue As String

        If ID < _columnNames.Length Then Return CStr(ID)

        sValue = Me.MappingList.Items(ID).Text
        lngItemPointer = 1
        Do While lngItemPointer > 0
            ' InStr gives a 1-based position, so Substring(lngItemPointer) starts just after the
            ' "["; for "[Name]", p=1 and i=6 give Substring(1, 4) = "Name".
            lngItemPointer = InStr(lngItemPointer, sValue, "[")
            If lngItemPointer > 0 Then
                i = InStr(lngItemPointer, sValue, "]")
                If i > 0 Then
                    Dim strQuery As String = sValue.Substring(lngItemPointer, i - lngItemPointer - 1)
                    Dim ITEMIDX As Integer
                    For ITEMIDX = 0 To MappingList.Items.Count - 1
                        If MappingList.Items(ITEMIDX).Text = strQuery Then Exit For
                    Next
                    If ITEMIDX <> MappingList.Items.Count Then
                        ' The brackets are kept: if Name is entry 3, "[Name]" becomes "[3]". If no
                        ' entry matches, the text stays unchanged.
                        sValue = sValue.Substring(0, lngItemPointer) & CStr(ITEMIDX) & sValue.Substring(i - 1)
                    End If
                    ' The search moves past the current "[" so that the same bracket is not
                    ' matched again.
                    lngItemPointer = lngItemPointer + 1
                Else
                    ' A "[" without a closing "]" after it ends the scan.
                    Exit Do
                End If
            End If
        Loop
        Return sValue
    End Function

#End Region

End Class
End Namespace

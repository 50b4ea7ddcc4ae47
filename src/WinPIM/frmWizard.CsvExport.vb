' Exports the records shown in a list view to a CSV file at string_0, building the whole text in a
' StringBuilder before one write. The source list view is chosen from the report mode and int_0.
' When bool_0 is True, appointment or task rows are fetched from their databases by ROWID through
' a single IN query, and each field passes through ValueToString. Otherwise contact records are
' read one at a time with SetPointer and FieldString, using the fields listed in lsField. Each
' header and data line goes through method_20, and the chkUTF8 setting picks the output encoding.
Imports System.Text
Imports System.IO

Namespace WinPIM
Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole CSV in memory and then writes it to string_0. When bool_0 is True it
    ''' exports appointments or tasks, otherwise contacts.
    ''' </summary>
    Private Sub GetValueCSV()

        Dim sMsg As New StringBuilder
        Dim sLine, sFields_Key, sFields_Value, sData As String
        Dim nRecord As Integer
        Dim nField, nStr As Short
        Dim tp As Object
        Dim m As System.Windows.Forms.ListView
        Dim vl As Object
        Dim bAppointment As Boolean
        Dim bTask As Boolean

        ' Report mode reads from the finder's report list; otherwise int_0 equal to 9 selects the
        ' main task list and any other value selects the main list view.
        If Class5.ReportMode = False Then
            If int_0 = 9 Then
                m = frmMain.lvTask
            Else
                m = frmMain.lvListView
            End If
        Else
            m = frmFinder.lvReport
        End If

        'Count Record
        nRecord = m.Items.Count

        ' Outside report mode this branch always exports tasks; in report mode the finder tab
        ' decides, and any tab other than the second or third exports only the header-free empty
        ' text.
        If bool_0 = True Then

            If Class5.ReportMode = True Then
                Select Case frmFinder.TabStrip.SelectedIndex + 1
                    Case 2
                        bAppointment = True
                    Case 3
                        bTask = True
                End Select
            Else
                bTask = True
            End If


            ' The maximum is set from the list view count, but the appointment and task loops
            ' below never move the bar's value.
            pbProgressBar.Maximum = nRecord

            If bAppointment = True Then

                'Make header
                Dim schema() As String
                ' schema holds the localized header captions and strQuery holds the matching
                ' column names at the same index, so both arrays must stay aligned and the same
                ' length.
                Dim strQuery() As String
                ReDim schema(13)
                ReDim strQuery(13)

                schema(0) = ResourceStrings.GetString(21903)
                strQuery(0) = "Start"
                schema(1) = ResourceStrings.GetString(21904)
                strQuery(1) = "End"
                schema(2) = ResourceStrings.GetString(21921)
                strQuery(2) = "Subject"
                schema(3) = ResourceStrings.GetString(21259)
                strQuery(3) = "Location"
                schema(4) = ResourceStrings.GetString(21342)
                strQuery(4) = "Body"

                schema(5) = ResourceStrings.GetString(21203)
                strQuery(5) = "ReminderTimeBeforeStart"
                schema(6) = ResourceStrings.GetString(21950)
                strQuery(6) = "Categories"

                schema(7) = ResourceStrings.GetString(21001)
                strQuery(7) = "RecurrenceType"
                schema(8) = ResourceStrings.GetString(21350)
                strQuery(8) = "Interval"
                schema(9) = ResourceStrings.GetString(21351)
                strQuery(9) = "DayOfWeekMask"
                schema(10) = ResourceStrings.GetString(21352)
                strQuery(10) = "PatternEndDate"

                schema(11) = "ID"
                strQuery(11) = "UID"

                schema(12) = ResourceStrings.GetString(30110)
                strQuery(12) = "Contacts"

                schema(13) = ResourceStrings.GetString(30035)
                strQuery(13) = "IsBirthday"

                sLine = Join(schema, ",")
                method_20(sMsg, sLine)

                Dim AppointmentROWID As String

                ' With optAll unchecked only the selected rows are exported; otherwise every row
                ' of the list view is used.
                If optAll.Checked = False Then
                    AppointmentROWID = WinPIM.Class5.GetSelectedIds(m)
                Else
                    AppointmentROWID = WinPIM.Class5.smethod_51(m)
                End If

                If AppointmentROWID <> "" Then

                    ' The comma-separated ROWID list is turned into a quoted SQL list after
                    ' doubling any single quotes, so "5,7" becomes ('5','7').
                    sData = WinPIM.Class5.dbappointment_0.Query("select " & Join(strQuery, ",") & " from main where ROWID in ('" & Replace(Replace(AppointmentROWID, "'", "''"), ",", "','") & "')")
                    ' Query results arrive as records separated by Chr(0), each with fields
                    ' separated by Chr(1).
                    tp = Split(sData, Chr(0))

                    For nRecord = 0 To UBound(tp)

                        sLine = ""
                        vl = Split(tp(nRecord), Chr(1))
                        ' The upper bound 13 matches the 14 selected columns, and the comma is
                        ' written only before fields after the first.
                        For nField = 0 To 13
                            If nField > 0 Then
                                sLine = sLine & ","
                            End If

                            sLine = sLine & ValueToString(CStr(vl(nField)))

                        Next nField
                        method_20(sMsg, sLine)

                    Next nRecord


                End If
            End If

            If bTask = True Then


                'Make header
                Dim schema() As String
                Dim strQuery() As String
                ' The task export uses 18 parallel header and column entries, indexed 0 to 17.
                ReDim schema(17)
                ReDim strQuery(17)

                schema(0) = ResourceStrings.GetString(21921)
                strQuery(0) = "Subject"
                schema(1) = ResourceStrings.GetString(21905)
                strQuery(1) = "Start"
                schema(2) = ResourceStrings.GetString(21906)
                strQuery(2) = "End"
                schema(3) = ResourceStrings.GetString(21917)
                strQuery(3) = "Importance"
                schema(4) = ResourceStrings.GetString(22002)
                strQuery(4) = "Status"
                schema(5) = "%"
                strQuery(5) = "Complete"
                schema(6) = ResourceStrings.GetString(21342)
                strQuery(6) = "Body"

                schema(7) = ResourceStrings.GetString(21203)
                strQuery(7) = "ReminderDaysBeforeStart"
                schema(8) = ResourceStrings.GetString(21950)
                strQuery(8) = "Categories"


                schema(9) = ResourceStrings.GetString(21001)
                strQuery(9) = "RecurrenceType"
                schema(10) = ResourceStrings.GetString(21350)
                strQuery(10) = "Interval"
                schema(11) = ResourceStrings.GetString(21351)
                strQuery(11) = "DayOfWeekMask"
                schema(12) = ResourceStrings.GetString(21352)
                strQuery(12) = "PatternEndDate"
                schema(13) = ResourceStrings.GetString(21353)
                strQuery(13) = "Regenerate"

                schema(14) = ResourceStrings.GetString(30207)
                strQuery(14) = "DateCompleted"

                schema(15) = "ID"
                strQuery(15) = "UID"
                schema(16) = ResourceStrings.GetString(30110)
                strQuery(16) = "Contacts"
                schema(17) = "ParentID"
                strQuery(17) = "Parent"

                sLine = Join(schema, ",")
                method_20(sMsg, sLine)


                sLine = ""

                Dim TaskUID As String

                If optAll.Checked = False Then
                    TaskUID = WinPIM.Class5.GetSelectedIds(m)
                Else
                    TaskUID = WinPIM.Class5.smethod_51(m)
                End If

                If TaskUID <> "" Then

                    ' This collection maps each task's ROWID (the key) to its UID (the item), so
                    ' the Parent column, which holds a ROWID, can be written out as the parent's
                    ' UID.
                    Dim collUIDROWID As New Collection

                    Dim strUIDROWID As String

                    ' Every task in the table is loaded here, not only the exported ones, because
                    ' a parent may lie outside the selection.
                    strUIDROWID = WinPIM.Class5.dbtask_0.Query("select ROWID,UID from main")
                    tp = Split(strUIDROWID, Chr(0))

                    For nRecord = 0 To UBound(tp)
                        vl = Split(tp(nRecord), Chr(1))
                        ' Collection.Add takes the item first and the key second, so vl(1), the
                        ' UID, is stored under vl(0), the ROWID.
                        collUIDROWID.Add(vl(1), vl(0))
                    Next nRecord

                    sData = WinPIM.Class5.dbtask_0.Query("select " & Join(strQuery, ",") & " from main where ROWID in ('" & Replace(Replace(TaskUID, "'", "''"), ",", "','") & "')")
                    tp = Split(sData, Chr(0))

                    For nRecord = 0 To UBound(tp)

                        sLine = ""
                        vl = Split(tp(nRecord), Chr(1))
                        For nField = 0 To 17
                            Select Case nField

                                Case 0
                                    ' Field 0 starts the line without a leading comma; every later
                                    ' case prepends one.
                                    sLine = ValueToString(CStr(vl(nField)))

                                Case 7
                                    ' The reminder value is compared numerically; any negative
                                    ' value is written as -1 without going through ValueToString.
                                    If vl(nField) >= 0 Then
                                        sLine = sLine & "," & ValueToString(CStr(vl(nField)))
                                    Else
                                        sLine = sLine & ",-1"
                                    End If

                                Case 13
                                    ' Regenerate is written as 1 when the stored value converts to
                                    ' True, and as 0 otherwise.
                                    sLine = sLine & "," & IIf(vl(nField), 1, 0)

                                Case 17
                                    ' A parent ROWID that has no entry in the map leaves the
                                    ' ParentID column empty.
                                    If collUIDROWID.Contains(vl(nField)) Then
                                        sLine = sLine & "," & collUIDROWID(vl(nField))
                                    Else
                                        sLine = sLine & ","
                                    End If

                                Case Else
                                    sLine = sLine & "," & ValueToString(CStr(vl(nField)))

                            End Select


                        Next nField
                        method_20(sMsg, sLine)

                    Next nRecord


                End If
            End If

        Else
            ' Orgstr returns the comma-separated contact keys to export; an empty result skips the
            ' contact output entirely, header included.
            sFields_Key = Orgstr()

            If sFields_Key <> "" Then

                For nRecord = 0 To lsField.Items.Count - 1

                    ' Each lsField item's Tag is a field identifier; the identifiers collect in
                    ' sFields_Value, and their display names build the header in sLine.
                    WinPIM.Class5.AppendDelimited(sFields_Value, lsField.Items(nRecord).Tag, ",", False)

                    WinPIM.Class5.AppendDelimited(sLine, WinPIM.Class5.dbcontact_0.FieldDefineName(lsField.Items(nRecord).Tag), ",", False)

                Next nRecord


                Dim xfields() As String
                xfields = Split(sFields_Value, ",")

                method_20(sMsg, sLine)

                tp = Split(sFields_Key, ",")

                If UBound(tp) >= 0 Then
                    ' For contacts the bar counts exported records, so the maximum is the number
                    ' of keys.
                    pbProgressBar.Maximum = (UBound(tp) + 1)
                End If


                For nRecord = 0 To UBound(tp)

                    ' The progress bar is refreshed only on every tenth record: for 20, 20/10 and
                    ' 20\10 are both 2, while for 23, 2.3 differs from 2.
                    If nRecord / 10 = nRecord \ 10 Then
                        pbProgressBar.Value = nRecord

                    End If

                    ' SetPointer moves the contact database to this record, and the FieldString
                    ' calls below read from that position.
                    WinPIM.Class5.dbcontact_0.SetPointer(tp(nRecord))
                    sLine = ""
                    nStr = 0
                    For nField = 0 To xfields.Length - 1
                        ' nStr counts the fields already written, so a comma is placed only
                        ' between values.
                        If nStr <> 0 Then
                            sLine = sLine & ","
                        End If

                        sLine = sLine & ValueToString(WinPIM.Class5.dbcontact_0.FieldString(xfields(nField), ""))
                        nStr = nStr + 1

                    Next nField

                    method_20(sMsg, sLine)

                Next nRecord

            End If

        End If

        ' The bar is shown as full once the export loops are done, whichever branch ran.
        pbProgressBar.Maximum = 1
        pbProgressBar.Value = 1


        If chkUTF8.Checked Then
            ' WriteAllText without an encoding writes UTF-8 and replaces any existing file; the
            ' other branch writes in the system's default ANSI code page.
            File.WriteAllText(string_0, sMsg.ToString)
        Else
            File.WriteAllText(string_0, sMsg.ToString, System.Text.Encoding.Default)
        End If

        m = Nothing

    End Sub
End Class
End Namespace

' Imports a comma-separated file into the contact, appointment, task or note store, or hands the
' raw file to a server-side import when Class5.bool_0 is set. int_0 picks the record kind: 11
' means notes, values below 7 mean contacts, and any other value means appointments or tasks
' depending on cboImport. loadFields must run first: it fills string_1 with the header row, and
' doImport skips every data row whose field count differs from it. mapFields then matches each
' header entry in lsSourceField to a cboYS entry by name. doImport reads those matches, as checked
' items and their Tag indexes, to build its column-to-field map, and parses each row into the
' store named by int_0 inside a single "import" transaction.
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Class frmWizard

    Inherits System.Windows.Forms.Form

    Private bolCloud As Boolean

    ''' <summary>
    ''' Builds strFields from the checked mappings, then takes one of two paths. The local path
    ''' parses every row, fills a new record field by field and saves it if it passes a per-kind
    ''' completeness check. The server path sends the whole file as UTF-8 bytes along with
    ''' strFields.
    ''' </summary>
    Private Sub doImport()
        ' With file selection, parse the file
        ' and import the records.
        Dim strData As String
        Dim intCount As Integer
        Dim bolGroup As Boolean
        ' bytGroupColumn is only read when bolGroup is True. If more than one column maps to
        ' Group, the last one wins.
        Dim bytGroupColumn As Short
        ' strFields holds flat pairs of "sourceColumn,fieldID". For example, column 0 mapped to
        ' field 5 and column 3 mapped to field 9 give "0,5,3,9", which is why strHeader is later
        ' walked in steps of two.
        Dim strFields As String
        Dim bolPrivate As Boolean

        ' Only checked items with a real mapping (Tag not -1) contribute. The Tag is an index into
        ' cboYS, and that entry's ItemData holds the field ID.
        For intCount = 0 To lsSourceField.Items.Count - 1
            If lsSourceField.Items.Item(intCount).Checked And lsSourceField.Items.Item(intCount).Tag <> -1 Then
                Class5.AppendDelimited(strFields, CStr(intCount) & "," & CStr(VB6.GetItemData(cboYS, CInt(lsSourceField.Items.Item(intCount).Tag))), ",", False)
                ' A Group column is handled per row, by lookup at the row's start, rather than as
                ' an ordinary field.
                If VB6.GetItemData(cboYS, CInt(lsSourceField.Items.Item(intCount).Tag)) = WinPIM15.DBContact.ContactFields.Group Then
                    bytGroupColumn = CShort(intCount)
                    bolGroup = True
                End If
            End If
        Next

        ' False takes the local parse path; True takes the server upload path further below.
        If Class5.bool_0 = False Then
            Dim strHeader() As String
            Dim strValues() As String
            Dim bytColumn As Short
            Dim strData1 As String
            Dim strNoteContent As String
            Dim strTask As String
            Dim strParentUID As String
            Dim strAppoint As String
            Dim strNote As String
            Dim strNoteFolder As String
            Dim strTaskUID As String
            Dim strAppointUID As String
            Dim intTaskID As Integer
            Dim intReminder As Integer

            ' Even indexes of strHeader are source column numbers as strings, and odd indexes are
            ' field IDs as strings.
            strHeader = Split(strFields, ",")

            ' Add a group for imported contacts
            If int_0 < 7 AndAlso bolGroup = False Then
                ' With no Group column, every imported contact goes to the group taken from the
                ' main tree's selected node.
                Class5.dbcontact_0.Group = getSelectedIDHeuristic()
            End If

            ' adjust for privacy setting
            bolPrivate = CDbl(Class5.smethod_86("Setting", "Private", CStr(0))) <> 0

            ' Each transaction begun here is matched by a Commit in the Select after the loop, so
            ' the two Select blocks must stay in step. The contact branch also opens and commits
            ' an appointment transaction.
            Select Case int_0
                Case 11
                    Class5.dbnote_0.BeginTransaction("import")
                Case Is < 7
                    Class5.dbcontact_0.BeginTransaction("import")
                    Class5.dbcontact_0.RefreshID()
                    Class5.dbappointment_0.BeginTransaction("import")
                    Class5.dbappointment_0.RefreshID()
                Case Else
                    If cboImport.SelectedIndex = 0 Then
                        Class5.dbappointment_0.BeginTransaction("import")
                        Class5.dbappointment_0.RefreshID()
                    Else
                        Class5.dbtask_0.BeginTransaction("import")
                        Class5.dbtask_0.RefreshID()
                    End If
            End Select

            ' The encoding is detected from the file itself, and quoted fields are honoured so
            ' commas inside quotes do not split a field.
            Dim parser As New TextFieldParser(string_0, Class5.common_0.detectTextEncoding(string_0, "", 10000, False))
            parser.TextFieldType = FieldType.Delimited
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            ' The Finally closes the parser on every exit from this block, including exceptions
            ' thrown by the stores.
            Try
            ' Skip the first line (headers)
            If Not parser.EndOfData Then
                ' The header row was already captured by loadFields, so it is read and discarded
                ' here.
                parser.ReadFields()
            End If

            ' strTask collects "taskRowID,parentUID" pairs and strAppoint collects distinct parent
            ' UIDs as quoted SQL literals. For example, two tasks with rows 12 and 13 under parent
            ' abc give "12,abc,13,abc" and "'abc'". Both feed the parent-linking update after the
            ' loop.
            strTask = ""
            strParentUID = ""
            strAppoint = ""

            ' Methodology is:
            ' 1. Connect to the data stores
            ' 2. Process import file one line at a time
            ' 3. Close file

            Do While Not parser.EndOfData

                Try
                    ' Rows whose field count differs from string_1 are skipped, which keeps every
                    ' column index from strHeader in range. Lines the parser cannot read raise
                    ' MalformedLineException, which the Catch below swallows, so those rows are
                    ' skipped as well.
                    strValues = parser.ReadFields()

                    ' Check for malformed line.
                    If strValues.Length <> string_1.Length Then
                        ' do nothing
                    Else
                        ' The name parts are collected while walking the columns, because FileAs
                        ' can only be built once both are known.
                        Dim strFirstName As String
                        Dim strLastName As String

                        strFirstName = ""
                        strLastName = ""

                        ' Set group
                        If bolGroup = True Then
                            ' The group name in this row's Group column is turned into a group
                            ' pointer, with quotes stripped.
                            Class5.dbcontact_0.Group = Class5.dbcontact_0.Group2Pointer(Class5.common_0.StripQuote(strValues(bytGroupColumn)), "")
                        End If

                        ' load work variables
                        Select Case int_0
                            Case 11
                                Class5.dbnote_0.NewNote()
                                ' Every imported note gets Type 3.
                                Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.Type, 3)
                            Case Is < 7
                                Class5.dbcontact_0.NewContact()
                                If bolPrivate = True Then
                                    ' The private setting stamps ownership and access on every new
                                    ' contact; the task and appointment branches do the same.
                                    Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Ownership, Class5.string_4)
                                    Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Access, Class5.string_4)
                                End If
                            Case Else
                                If cboImport.SelectedIndex <> 0 Then
                                    Class5.dbtask_0.NewTask()
                                    If bolPrivate = True Then
                                        Class5.dbtask_0.SetField(WinPIM15.DBTask.TaskFields.Ownership, Class5.string_4)
                                        Class5.dbtask_0.SetField(WinPIM15.DBTask.TaskFields.Access, Class5.string_4)
                                    End If
                                    ' Cleared for each task so a parent UID from the previous row
                                    ' is not carried over to a row with no parent column.
                                    strParentUID = ""
                                Else
                                    Class5.dbappointment_0.NewAppointment()
                                    If bolPrivate = True Then
                                        Class5.dbappointment_0.SetField(WinPIM15.DBAppointment.AppointmentFields.Ownership, Class5.string_4)
                                        Class5.dbappointment_0.SetField(WinPIM15.DBAppointment.AppointmentFields.Access, Class5.string_4)
                                    End If
                                End If
                        End Select

                        ' bytColumn moves over the pairs. With strHeader {"0","5","3","9"} it
                        ' takes the values 0 and 2, reading strValues(0) into field 5 and
                        ' strValues(3) into field 9.
                        For bytColumn = 0 To CShort(strHeader.Length - 1) Step 2
                            If int_0 <> 11 Then
                                If int_0 < 7 Then
                                    ' contact fields
                                    Select Case strHeader(bytColumn + 1)
                                        ' The true/false text or "1"/"0" maps to category 2 or 1.
                                        ' Any other value leaves the category as NewContact set
                                        ' it.
                                        Case CStr(WinPIM15.DBContact.ContactFields.Category)
                                            strData = strValues(CInt(strHeader(bytColumn)))
                                            Select Case strData
                                                Case CStr(WinPIM15.Common.string_pim_false), CStr(0)
                                                    Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Category, 1)
                                                Case WinPIM15.Common.string_pim_true, CStr(1)
                                                    Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Category, 2)
                                                Case Else
                                                    ' ignore scheme if not parsed
                                            End Select
                                        Case CStr(WinPIM15.DBContact.ContactFields.Birthday)
                                            ' An empty birthday is stored as Nothing instead of
                                            ' being parsed.
                                            If Len(strValues(CInt(strHeader(bytColumn)))) > 0 Then
                                                Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Birthday, Class5.ParseDate(strValues(CInt(strHeader(bytColumn)))))
                                            Else
                                                Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Birthday, Nothing)
                                            End If
                                        Case CStr(WinPIM15.DBContact.ContactFields.Organization)
                                            ' Organization and Title are stored without
                                            ' StripQuote, unlike most other contact fields.
                                            Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Organization, strValues(CInt(strHeader(bytColumn))))
                                        Case CStr(WinPIM15.DBContact.ContactFields.Title)
                                            Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Title, strValues(CInt(strHeader(bytColumn))))
                                        Case CStr(WinPIM15.DBContact.ContactFields.FirstName)
                                            strFirstName = Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn))))
                                        Case CStr(WinPIM15.DBContact.ContactFields.LastName)
                                            strLastName = Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn))))
                                        Case CStr(WinPIM15.DBContact.ContactFields.Group)
                                            ' The Group column was already applied at the start of
                                            ' the row.
                                            Continue For
                                        Case CStr(WinPIM15.DBContact.ContactFields.Email1)
                                            ' An empty email is skipped, so no empty value is
                                            ' written to Email1.
                                            If Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn)))) = "" Then
                                                Continue For
                                            Else
                                                Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Email1, Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn)))))
                                            End If
                                        Case Else
                                            ' Any other mapped contact field stores the stripped
                                            ' text under the field ID parsed from strHeader.
                                            Class5.dbcontact_0.SetField(CType(CInt(strHeader(bytColumn + 1)), WinPIM15.DBContact.ContactFields), Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn)))))
                                    End Select
                                ElseIf cboImport.SelectedIndex <> 0 Then
                                    ' task fields
                                    Select Case strHeader(bytColumn + 1)
                                        Case CStr(WinPIM15.DBTask.TaskFields.StartDate), CStr(WinPIM15.DBTask.TaskFields.DueDate), CStr(WinPIM15.DBTask.TaskFields.ReminderDate), CStr(WinPIM15.DBTask.TaskFields.CompletedDate)
                                            ' Date fields are only set when the text parses as a
                                            ' date; otherwise the field keeps its default.
                                            If IsDate(strValues(CInt(strHeader(bytColumn)))) Then
                                                Class5.dbtask_0.SetField(CType(CInt(strHeader(bytColumn + 1)), WinPIM15.DBTask.TaskFields), Class5.ParseDate(strValues(CInt(strHeader(bytColumn)))))
                                            End If
                                        Case CStr(WinPIM15.DBTask.TaskFields.Priority)
                                            ' Negative priorities are clamped to -1, and other
                                            ' values pass through Val. For example, "-5" becomes
                                            ' -1, "3" stays 3, and non-numeric text becomes 0.
                                            If Val(Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn))))) < 0 Then
                                                Class5.dbtask_0.SetField(WinPIM15.DBTask.TaskFields.Priority, -1)
                                            Else
                                                Class5.dbtask_0.SetField(WinPIM15.DBTask.TaskFields.Priority, Val(Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn))))))
                                            End If
                                        Case CStr(WinPIM15.DBTask.TaskFields.ParentUID)
                                            ' The parent UID is not stored on the task. It is kept
                                            ' for the linking step after all rows are read.
                                            strParentUID = strValues(CInt(strHeader(bytColumn)))
                                        Case Else
                                            Class5.dbtask_0.SetField(CType(CInt(strHeader(bytColumn + 1)), WinPIM15.DBTask.TaskFields), Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn)))))
                                    End Select
                                Else
                                    ' appointment fields
                                    Select Case strHeader(bytColumn + 1)
                                        Case CStr(WinPIM15.DBAppointment.AppointmentFields.StartDate), CStr(WinPIM15.DBAppointment.AppointmentFields.EndDate), CStr(WinPIM15.DBAppointment.AppointmentFields.ReminderDate)
                                            If IsDate(strValues(CInt(strHeader(bytColumn)))) Then
                                                Class5.dbappointment_0.SetField(CType(CInt(strHeader(bytColumn + 1)), WinPIM15.DBAppointment.AppointmentFields), Class5.ParseDate(strValues(CInt(strHeader(bytColumn)))))
                                            End If
                                        Case CStr(WinPIM15.DBAppointment.AppointmentFields.Reminder)
                                            ' Negative reminder values are ignored; "15" is stored
                                            ' as 15.
                                            If Val(Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn))))) >= 0 Then
                                                intReminder = CInt(Val(Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn))))))
                                                Class5.dbappointment_0.SetField(WinPIM15.DBAppointment.AppointmentFields.Reminder, intReminder)
                                            End If
                                        Case Else
                                            Class5.dbappointment_0.SetField(CType(CInt(strHeader(bytColumn + 1)), WinPIM15.DBAppointment.AppointmentFields), Class5.common_0.StripQuote(strValues(CInt(strHeader(bytColumn)))))
                                    End Select
                                End If
                            Else
                                ' note fields
                                Select Case strHeader(bytColumn + 1)
                                    Case CStr(WinPIM15.DBNote.NoteFields.NoteText)
                                        ' This is the base64 encoded MIME message
                                        Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.NoteText, strValues(CInt(strHeader(bytColumn))))
                                        ' The raw text goes into NoteText, and its decoded form
                                        ' from decodeMimeAttachment goes into Note.
                                        Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.Note, decodeMimeAttachment(strValues(CInt(strHeader(bytColumn)))))
                                    Case CStr(WinPIM15.DBNote.NoteFields.Folder)
                                        ' A non-empty folder is wrapped in commas, so "Work" is
                                        ' stored as ",Work,"; an empty folder stays empty.
                                        strData1 = strValues(CInt(strHeader(bytColumn)))
                                        If strData1 <> "" Then
                                            strData1 = "," & strData1 & ","
                                        End If
                                        Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.Folder, strData1)
                                End Select
                            End If
                        Next

                        ' save the record
                        If int_0 <> 11 Then
                            If int_0 >= 7 Then
                                If cboImport.SelectedIndex <> 0 Then
                                    ' A task is saved only when it has a description or a subject.
                                    If Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.Description) <> "" Or Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.Subject) <> "" Then
                                        ' A UID from the file is passed through CheckID and
                                        ' written back before the task is added.
                                        strTaskUID = CStr(Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.UID))
                                        If strTaskUID <> "" Then
                                            Class5.dbtask_0.CheckID(strTaskUID)
                                            Class5.dbtask_0.SetField(WinPIM15.DBTask.TaskFields.UID, strTaskUID)
                                        End If
                                        ' The returned ID is the key later matched against ROWID
                                        ' in the parent update.
                                        intTaskID = Class5.dbtask_0.AddTask(False)
                                        If strParentUID <> "" Then
                                            Class5.AppendDelimited(strTask, CStr(intTaskID) & "," & strParentUID, ",", False)
                                            ' The list is wrapped in commas so the search matches
                                            ' whole entries only. For example, with strAppoint
                                            ' "'a','b'" and parent b, ",'b'," is found in
                                            ' ",'a','b'," and nothing is added. Embedded single
                                            ' quotes are doubled for SQL.
                                            If InStr("," & strAppoint & ",", ",'" & Replace(strParentUID, "'", "''") & "',") = 0 Then
                                                Class5.AppendDelimited(strAppoint, "'" & Replace(strParentUID, "'", "''") & "'", ",", False)
                                            End If
                                        End If
                                    End If
                                ElseIf Class5.dbappointment_0.GetField(WinPIM15.DBAppointment.AppointmentFields.StartDate) <> #12:00:00 AM# And (Class5.dbappointment_0.GetField(WinPIM15.DBAppointment.AppointmentFields.Subject) <> "" Or Class5.dbappointment_0.GetField(WinPIM15.DBAppointment.AppointmentFields.Location) <> "") Then
                                    ' An appointment is saved only if its start date differs from
                                    ' the default date value, which means the file supplied a
                                    ' date, and it has a subject or a location.
                                    strAppointUID = CStr(Class5.dbappointment_0.GetField(WinPIM15.DBAppointment.AppointmentFields.UID))
                                    If strAppointUID <> "" Then
                                        Class5.dbappointment_0.CheckID(strAppointUID)
                                        Class5.dbappointment_0.SetField(WinPIM15.DBAppointment.AppointmentFields.UID, strAppointUID)
                                    End If
                                    Class5.dbappointment_0.AddAppointment(False)
                                End If
                            Else
                                ' FileAs is built only when the file left it empty and at least
                                ' one name part is present.
                                If Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.FileAs) = "" And (strLastName <> "" Or strFirstName <> "") Then
                                    If strLastName = "" Then
                                        Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.FileAs, Trim(strFirstName))
                                    Else
                                        ' Asc returns a negative code for double-byte characters
                                        ' in some code pages. Such names are joined
                                        ' last-then-first with no space, so "Ann" and "Lee" give
                                        ' "Ann Lee", while a negative-coded surname comes first.
                                        If Asc(strLastName) >= 0 Then
                                            Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.FileAs, Trim(strFirstName & " " & strLastName))
                                        Else
                                            Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.FileAs, Trim(strLastName & strFirstName))
                                        End If
                                    End If
                                End If

                                ' A contact is saved only when it has a non-blank FileAs or
                                ' Account. Its UID, if present, goes through CheckID like tasks
                                ' and appointments.
                                If Trim(CStr(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.FileAs))) <> "" Or Trim(CStr(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.Account))) <> "" Then
                                    strData1 = CStr(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.UID))
                                    If strData1 <> "" Then
                                        Class5.dbcontact_0.CheckID(strData1)
                                        Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.UID, strData1)
                                    End If
                                    Class5.dbcontact_0.AddContact(False)
                                End If
                            End If
                        Else
                            ' append mime type and save
                            strNoteContent = CStr("MIME-Version: 1.0" & ControlChars.CrLf & ControlChars.CrLf & Class5.dbnote_0.GetField(WinPIM15.DBNote.NoteFields.NoteText))
                            ' The stored content is a MIME-Version header, a blank line, then the
                            ' NoteText from the file.
                            Class5.dbnote_0.AddNote(strNoteContent, False)
                        End If
                    End If
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException

                End Try

            Loop

            ' close files and we are all done
            Select Case int_0
                Case 11
                    ' Each Commit pairs with the BeginTransaction chosen for the same int_0 branch
                    ' before the loop.
                    Class5.dbnote_0.Commit("import")
                Case Is < 7
                    Class5.dbcontact_0.Commit("import")
                    Class5.dbappointment_0.Commit("import")
                Case Else
                    If cboImport.SelectedIndex = 0 Then
                        Class5.dbappointment_0.Commit("import")
                    Else
                        ' link imported tasks to their parents
                        If strAppoint <> "" Then
                            Dim strKeys() As String
                            Dim colUID As New Collection

                            ' The result rows are split on Chr(0) and the columns on Chr(1),
                            ' giving ROWID then UID.
                            strData = Class5.dbtask_0.Query("select ROWID,UID from main where UID in (" & strAppoint & ")")
                            If strData <> "" Then
                                strKeys = Split(strData, Chr(0))
                                For intCount = 0 To strKeys.Length - 1
                                    Dim strSplit1() As String

                                    strSplit1 = Split(strKeys(intCount), Chr(1))
                                    ' Only the first ROWID seen for each UID is kept, so duplicate
                                    ' parent UIDs link to one row.
                                    If colUID.Contains(strSplit1(1)) = False Then
                                        colUID.Add(strSplit1(0), strSplit1(1))
                                    End If
                                Next

                                ' A single CASE update sets Parent for every linked task. For
                                ' example, with strTask "12,abc" and abc at row 4, the statement
                                ' reads "update main set Parent=case ROWID when '12' then '4' end
                                ' where rowid in (12)".
                                strNote = "update main set Parent=case ROWID "
                                strKeys = Split(strTask, ",")
                                For intCount = 0 To strKeys.Length - 1 Step 2
                                    ' Tasks whose parent UID matched no stored row are left
                                    ' unlinked.
                                    If colUID.Contains(strKeys(intCount + 1)) = True Then
                                        strNote = strNote & " when '" & strKeys(intCount) & "' then '" & colUID.Item(strKeys(intCount + 1)) & "'"
                                        Class5.AppendDelimited(strNoteFolder, strKeys(intCount), ",", False)
                                    End If
                                Next
                                strNote = strNote & " end where rowid in (" & strNoteFolder & ")"

                                Class5.dbtask_0.Execute(strNote, False)
                            End If

                        End If

                        ' The commit follows the linking update, so the new tasks and their parent
                        ' links land in the same transaction.
                        Class5.dbtask_0.Commit("import")
                    End If

            End Select

            ' The tree is refreshed only for contact imports that carried a Group column, since
            ' Group2Pointer may have added groups.
            If int_0 < 7 Then
                If bolGroup = True Then
                    ' just update imported groups into the tree
                    frmMain.cmdRefresh1_Click()
                End If
            End If

            Finally
            parser.Close()
            End Try
        Else

            ' get file contents
            Dim strInput As String
            Dim byteArray() As Byte

            ' The server path skips parsing and the row checks. It sends the whole file re-encoded
            ' as UTF-8 together with strFields, and contacts also get the target group from the
            ' tree.
            strInput = Class5.common_0.GetFileContent(string_0, False)
            byteArray = System.Text.Encoding.UTF8.GetBytes(strInput)

            Select Case int_0
                Case 11
                    Class5.dbnote_0.ImportToServer(3, byteArray, strFields)
                Case Is < 7
                    Class5.dbcontact_0.ImportToServer(3, getSelectedIDHeuristic(), byteArray, strFields)
                Case Else
                    If cboImport.SelectedIndex = 0 Then
                        Class5.dbappointment_0.ImportToServer(3, byteArray, strFields)
                    Else
                        Class5.dbtask_0.ImportToServer(3, byteArray, strFields)
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Returns the selected tree node's Tag when it is numeric and non-zero, otherwise 1. For
    ''' example, "7" gives 7, while "0" and "abc" both give 1. A node must be selected, because
    ''' SelectedNode is read directly.
    ''' </summary>
    Private Function getSelectedIDHeuristic() As Integer

        If IsNumeric(frmMain.tvTreeView.SelectedNode.Tag) Then
            If Val(frmMain.tvTreeView.SelectedNode.Tag) = 0 Then
                getSelectedIDHeuristic = 1
            Else
                getSelectedIDHeuristic = CInt(frmMain.tvTreeView.SelectedNode.Tag)
            End If

        Else
            getSelectedIDHeuristic = 1
        End If

    End Function

    ''' <summary>
    ''' Maps each lsSourceField item to the cboYS entry whose text matches exactly, storing that
    ''' entry's index in Tag, checking the item and showing the name in sub-item 1. Items with no
    ''' match get Tag -1, are unchecked and show an empty sub-item. Each item therefore needs at
    ''' least two sub-items.
    ''' </summary>
    Private Sub mapFields()

        Dim lsv As ListView
        Dim intCount As Short

        lsv = lsSourceField
        For intCount = 0 To CShort(lsv.Items.Count - 1)
            Dim intCount1 As Short
            Dim bolFound As Boolean
            Dim strItem As String

            strItem = lsv.Items.Item(intCount).Text
            ' Every item is reset first, so running the mapping again discards earlier choices.
            lsv.Items.Item(intCount).Tag = -1
            lsv.Items.Item(intCount).SubItems.Item(1).Text = ""
            bolFound = False
            ' This is a linear search where the first match wins and intCount1 keeps its index
            ' after Exit For.
            For intCount1 = 0 To CShort(cboYS.Items.Count - 1)
                If strItem = VB6.GetItemString(cboYS, intCount1) Then
                    bolFound = True
                    Exit For
                End If
            Next

            If bolFound Then
                ' doImport later reads this Tag back through GetItemData to get the field ID.
                lsv.Items.Item(intCount).Tag = intCount1
                lsv.Items.Item(intCount).Checked = True
                lsv.Items.Item(intCount).SubItems.Item(1).Text = strItem
            End If
            If lsv.Items.Item(intCount).Tag = -1 Then
                lsv.Items.Item(intCount).Checked = False
            End If
        Next

        lsv = Nothing

    End Sub

    ''' <summary>
    ''' Reads only the header line into string_1. Returns False when the file is empty or the read
    ''' throws, and in that case string_1 is left unchanged.
    ''' </summary>
    Private Function loadFields() As Boolean
        Dim strInput As String
        Dim parser As TextFieldParser
        Dim bolReadFileOK As Boolean

        strInput = string_0
        parser = New TextFieldParser(strInput, Class5.common_0.detectTextEncoding(string_0, "", 10000, False))
        parser.TextFieldType = FieldType.Delimited
        parser.SetDelimiters(",")

        Try

            ' An empty file leaves bolReadFileOK False and string_1 untouched.
            If parser.EndOfData = False Then
                string_1 = parser.ReadFields()
                bolReadFileOK = True
            End If
        Catch
        End Try

        ' The parser is closed after both a successful read and a caught exception.
        parser.Close()

        loadFields = bolReadFileOK

    End Function

End Class
End Namespace

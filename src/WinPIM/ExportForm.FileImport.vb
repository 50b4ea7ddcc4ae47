' Imports a comma-separated file into the note, contact, appointment or task store, either row by
' row on this machine or by sending the whole file to the server. RefreshMappingList links each
' MappingList row to a FieldCombo entry through the row's Tag. RunImport turns the checked, linked
' rows into tab-separated pairs of source expression and field code. For each CSV record,
' ResolveFieldValue evaluates those expressions before the values are set on a new item. RunImport
' expects _columnNames to be filled first by ReadCsvHeaders, because it keeps only records whose
' field count equals that header's length.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports LumenWorks.Framework.IO.Csv

Namespace WinPIM
Partial Friend Class ExportForm
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The selected index picks the target when ImportSource is 7 or more and not 11: index 0
    ''' imports appointments, any other index imports tasks.
    ''' </summary>
    Public WithEvents cboImport As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Item strings are matched against mapping row text in RefreshMappingList, and each item's
    ''' data holds the numeric field code that RunImport writes into the mapping.
    ''' </summary>
    Public WithEvents FieldCombo As System.Windows.Forms.ComboBox

	''' <summary>
	''' The same ImportSource switch is used three times, to open transactions, to build items and
	''' to commit, so a new target must be added to all three and to the server branch.
	''' </summary>
	Private Sub RunImport()
		Dim GroupByColumn As Boolean
		Dim ParentPointers As String
		Dim Contact As WinPIM16.DBContact.Item
        Dim Appointment As WinPIM16.DBAppointment.Item
		Dim Task As WinPIM16.DBTask.Item
		Dim Note As WinPIM16.DBNote.Item
		Dim ParentFolder As Integer
        Dim GroupColumn As Short
        Dim Mapping As String
		Dim i As Integer
        Dim rs As TextReader
		Dim oParentIDs As Microsoft.VisualBasic.Collection
        Dim Rows() As String
        Dim i3 As Integer
        Dim i4 As Integer
        Dim UpdateSql As String

        ' Only rows that are checked and whose Tag is not -1 reach the mapping, so Mapping holds
        ' alternating expression and field-code entries.
        For i = 0 To MappingList.Items.Count - 1
            If MappingList.Items(i).Checked And MappingList.Items(i).Tag <> -1 Then
                ' For example, a row whose expression is "[0] [2]" and whose combo data is 88
                ' appends "[0] [2]", a tab and "88".
                AppState.AppendDelimited(Mapping, ResolveBracketRefs(i) & vbTab & CStr(VB6.GetItemData(FieldCombo, MappingList.Items(i).Tag)), vbTab, False)
                ' Code 76 is the one the contact switch marks as parent. When several rows map to
                ' it, the last one wins, and its row index is also used as the CSV column read by
                ' Group2Pointer.
                If VB6.GetItemData(FieldCombo, MappingList.Items(i).Tag) = 76 Then
                    GroupColumn = i
                    GroupByColumn = True
                End If
            End If
        Next

        Dim Fields() As String
        Dim QueryResult As String
        Dim TaskUIDs As String
        Dim TaskParents As String
        Dim m_CsvReader As CsvReader
		Dim FirstName, LastName As String
        Dim ContactCategories As String
        Dim ParentUID As String
        Dim TaskID As Integer
        Dim ProjectName As String
        Dim AppointmentParents As String
        Dim col As Short
        Dim buf As String
        Dim MapFields() As String
        Dim Value As String
        Dim Categories As String
        Dim ReminderMinutes As Integer
        Dim PrivateMode As Boolean
        Dim detectedName As String
        Dim FileEncoding As System.Text.Encoding

        ' In server mode nothing is parsed here: the raw file and the mapping string are passed
        ' on, and column grouping is not used.
        If Not AppState.ServerMode Then
            MapFields = Split(Mapping, vbTab)
            ' The contact parent folder is only read from the tree when grouping by column is off;
            ' otherwise every contact gets its parent from its own group cell.
            If ImportSource < 7 AndAlso Not GroupByColumn Then
                ParentFolder = GetSelectedFolderId()
            End If
            PrivateMode = CDbl(AppState.ReadSetting("Setting", "Private", CStr(0))) <> 0
            ' The transactions opened here are committed by the matching Select after the record
            ' loop. Contact imports open both the contact and the appointment transactions.
            Select Case ImportSource
                Case 11
                    AppState.NoteDB.BeginTransaction("import")
                Case Is < 7
                    AppState.ContactDB.BeginTransaction("import")
                    AppState.ContactDB.RefreshID()
                    AppState.AppointmentDB.BeginTransaction("import")
                    AppState.AppointmentDB.RefreshID()
                Case Else
                    If cboImport.SelectedIndex <> 0 Then
                        AppState.TaskDB.BeginTransaction("import")
                        AppState.TaskDB.RefreshID()
                    Else
                        AppState.AppointmentDB.BeginTransaction("import")
                        AppState.AppointmentDB.RefreshID()
                    End If
            End Select
            ParentUID = ""
            TaskParents = ""
            TaskUIDs = ""

            detectedName = ""
            ' The file's encoding is detected with the same arguments that ReadCsvHeaders uses, so
            ' the reader decodes the file the same way the headers were read.
            FileEncoding = AppState.MhtBuilder.detectTextEncoding(_currentFileName, detectedName, 10000, False)

            rs = New System.IO.StreamReader(_currentFileName, FileEncoding)
            Try
            ' Passing True marks the first record as headers, and the parse-error setting makes a
            ' broken line be skipped instead of ending the loop.
            m_CsvReader = New CsvReader(rs, True)
            m_CsvReader.DefaultParseErrorAction = ParseErrorAction.AdvanceToNextLine

            ' The header row is consumed here, so ReadNextRecord only returns data rows.
            m_CsvReader.GetFieldHeaders()

            While m_CsvReader.ReadNextRecord()
                Try
                    ' Records whose field count differs from the header length read by
                    ' ReadCsvHeaders are skipped silently, as are rows that raise
                    ' MalformedCsvException.
                    If m_CsvReader.FieldCount = _columnNames.Length Then
                        FirstName = ""
                        LastName = ""
                        Select Case ImportSource
                            Case 11
                                Note = New WinPIM16.DBNote.Item
                                Note.SetField(WinPIM16.DBNote.NoteFields.Type, 3)
                            Case Is < 7
                                Contact = New WinPIM16.DBContact.Item
                                If PrivateMode Then
                                    Contact.SetField(WinPIM16.DBContact.ContactFields.CreateDate, AppState.AppTitle)
                                    Contact.SetField(WinPIM16.DBContact.ContactFields.ChangeDate, AppState.AppTitle)
                                End If
                                If Not GroupByColumn Then
                                    Contact.Parent = ParentFolder
                                Else
                                    ' The group cell's text is turned into a parent pointer by
                                    ' Group2Pointer, so each contact can land in a different
                                    ' folder.
                                    Contact.Parent = AppState.ContactDB.Group2Pointer(m_CsvReader(GroupColumn), "")
                                End If

                            Case Else
                                If cboImport.SelectedIndex = 0 Then
                                    Appointment = New WinPIM16.DBAppointment.Item
                                    If PrivateMode Then
                                        Appointment.SetField(WinPIM16.DBAppointment.AppointmentFields.CreateDate, AppState.AppTitle)
                                        Appointment.SetField(WinPIM16.DBAppointment.AppointmentFields.ChangeDate, AppState.AppTitle)
                                    End If
                                Else
                                    Task = New WinPIM16.DBTask.Item
                                    If PrivateMode Then
                                        Task.SetField(WinPIM16.DBTask.TaskFields.CreateDate, AppState.AppTitle)
                                        Task.SetField(WinPIM16.DBTask.TaskFields.ChangeDate, AppState.AppTitle)
                                    End If
                                    ' ParentUID is cleared for each task so that a parent
                                    ' reference from an earlier row is not carried into this one.
                                    ParentUID = ""
                                End If
                        End Select
                        With Me
                            ' MapFields alternates expression and field code, so col steps by 2
                            ' and col + 1 is always the code for the expression at col.
                            For col = 0 To MapFields.Length - 1 Step 2
                                Value = ResolveFieldValue(m_CsvReader, MapFields(col))
                                ' An empty value skips that mapping entirely, so empty cells never
                                ' overwrite an item's default field.
                                If Value = "" Then

                                ElseIf ImportSource = 11 Then
                                    Select Case MapFields(col + 1)
                                        Case "2"
                                            Note.SetField(WinPIM16.DBNote.NoteFields.Body, Value)
                                            Note.SetField(WinPIM16.DBNote.NoteFields.Title, AppState.TitleFromText(Value))
                                        Case "20"
                                            If IsDate(Value) Then
                                                Note.SetField(MapFields(col + 1), AppState.ToDateValue(Value))
                                            End If
                                        ' Categories are wrapped in commas, so "Work" is stored as
                                        ' ",Work,". Value is never empty at this point, so the
                                        ' empty branch is not reached from here.
                                        Case "21"
                                            Categories = Value
                                            If Categories = "" Then
                                            Else
                                                Categories = "," & Categories & ","
                                            End If
                                            Note.SetField(WinPIM16.DBNote.NoteFields.Categories, Categories)
                                        Case Else
                                    End Select
                                ElseIf ImportSource < 7 Then
                                    Select Case MapFields(col + 1)
                                        ' A cell equal to resource string 30318 or "0" sets Type
                                        ' 1, one equal to 30319 or "1" sets Type 2, and any other
                                        ' value leaves Type unchanged.
                                        Case "40"
                                            Select Case Value
                                                Case ResourceStrings.GetString(30318), "0"
                                                    Contact.SetField(WinPIM16.DBContact.ContactFields.Type, 1)
                                                Case ResourceStrings.GetString(30319), "1"
                                                    Contact.SetField(WinPIM16.DBContact.ContactFields.Type, 2)
                                                Case Else
                                            End Select
                                        Case "51"
                                            If IsDate(Value) Then
                                                Contact.SetField(WinPIM16.DBContact.ContactFields.Birthday, AppState.ToDateValue(Value))
                                            End If
                                        ' First and last names are held back rather than set, so
                                        ' they can build the Sorting field after all columns have
                                        ' been read.
                                        Case "88" 'FirstName
                                            FirstName = Value
                                        Case "87"  'LastName
                                            LastName = Value
                                        Case "76" 'parent
                                        Case Else
                                            Contact.SetField(MapFields(col + 1), Value)
                                    End Select
                                Else
                                    If cboImport.SelectedIndex <> 0 Then
                                        Select Case MapFields(col + 1)
                                            ' Date fields are stored only when IsDate accepts the
                                            ' text; unparsable dates are dropped without error.
                                            Case "1", "2", "18", "12"
                                                If IsDate(Value) Then
                                                    Task.SetField(MapFields(col + 1), AppState.ToDateValue(Value))
                                                End If
                                            ' Val reads leading digits, so "3abc" gives priority 3
                                            ' and "abc" gives 0. Any negative value is clamped to
                                            ' -1.
                                            Case "7"
                                                'Priority
                                                If Val(Value) < 0 Then
                                                    Task.SetField(WinPIM16.DBTask.TaskFields.Priority, -1)
                                                Else
                                                    Task.SetField(WinPIM16.DBTask.TaskFields.Priority, Val(Value))

                                                End If
                                            ' The parent's UID is kept aside, because the parent
                                            ' task may not exist yet. It is resolved to a row id
                                            ' after all rows are saved.
                                            Case "21"
                                                'Parent
                                                ParentUID = Value
                                            Case Else
                                                Task.SetField(MapFields(col + 1), Value)
                                        End Select
                                    Else
                                        Select Case MapFields(col + 1)
                                            Case "1", "2", "16"
                                                If IsDate(Value) Then
                                                    Appointment.SetField(MapFields(col + 1), AppState.ToDateValue(Value))
                                                End If
                                            ' Negative or non-numeric reminders other than zero
                                            ' are ignored. CInt rounds the value, so "15.6" stores
                                            ' 16 minutes.
                                            Case "8"
                                                If Val(Value) >= 0 Then
                                                    ReminderMinutes = CInt(Val(Value))
                                                    Appointment.SetField(WinPIM16.DBAppointment.AppointmentFields.Reminder, ReminderMinutes)
                                                End If
                                            Case Else
                                                Appointment.SetField(MapFields(col + 1), Value)
                                        End Select

                                    End If
                                End If
                            Next
                            If ImportSource = 11 Then
                                ' Each note is saved with a MIME-Version header and a blank line
                                ' in front of its body text.
                                buf = "MIME-Version: 1.0" & vbCrLf & vbCrLf & Note.GetField(WinPIM16.DBNote.NoteFields.Body)
                                Note.Save(buf, False)
                            ElseIf ImportSource >= 7 Then
                                If cboImport.SelectedIndex = 0 Then
                                    ' An appointment is saved only when its start time is not the
                                    ' default date and it has a subject or a location.
                                    If Appointment.GetField(WinPIM16.DBAppointment.AppointmentFields.StartTime) <> CDate(Nothing) And (Appointment.GetField(WinPIM16.DBAppointment.AppointmentFields.Subject) <> "" Or Appointment.GetField(WinPIM16.DBAppointment.AppointmentFields.Location) <> "") Then
                                        ' Parent IDs are passed through CheckID, and the resulting
                                        ' string is written back before the appointment is saved.
                                        AppointmentParents = CStr(Appointment.GetField(WinPIM16.DBAppointment.AppointmentFields.ParentIDs))
                                        If AppointmentParents = "" Then
                                        Else
                                            AppState.AppointmentDB.CheckID(AppointmentParents)
                                            Appointment.SetField(WinPIM16.DBAppointment.AppointmentFields.ParentIDs, AppointmentParents)
                                        End If
                                        Appointment.Save(False)
                                    End If
                                Else
                                    ' A task is saved only when it has a description or a subject,
                                    ' so a row whose parent link belongs to an unsaved task is
                                    ' dropped together with that task.
                                    If Task.GetField(WinPIM16.DBTask.TaskFields.Description) <> "" Or Task.GetField(WinPIM16.DBTask.TaskFields.Subject) <> "" Then
                                        ProjectName = CStr(Task.GetField(WinPIM16.DBTask.TaskFields.ParentIDs))
                                        If ProjectName <> "" Then
                                            AppState.TaskDB.CheckID(ProjectName)
                                            Task.SetField(WinPIM16.DBTask.TaskFields.ParentIDs, ProjectName)
                                        End If
                                        ' Save returns the new task's id, which is paired with the
                                        ' parent UID for the update after the loop.
                                        TaskID = Task.Save(False)
                                        If ParentUID <> "" Then
                                            ' TaskParents is a flat comma list of id and UID
                                            ' pairs. For example, task 42 with parent "A'1" adds
                                            ' "42,A'1".
                                            AppState.AppendDelimited(TaskParents, CStr(TaskID) & "," & ParentUID, ",", False)
                                            ' TaskUIDs holds each parent UID once, quoted for SQL
                                            ' with inner single quotes doubled. The example above
                                            ' adds 'A''1' unless that entry is already in the
                                            ' list.
                                            If InStr("," & TaskUIDs & ",", ",'" & ParentUID.Replace("'", "''") & "',") <> 0 Then

                                            Else
                                                AppState.AppendDelimited(TaskUIDs, "'" & ParentUID.Replace("'", "''") & "'", ",", False)

                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' The Sorting field is built only when the file gave none. When
                                ' Asc of the last name is not negative, the result is "First
                                ' Last", so "Ann" and "Lee" give "Ann Lee"; otherwise the last
                                ' name comes first with no space.
                                If Contact.GetField(WinPIM16.DBContact.ContactFields.Sorting) = "" And (LastName <> "" Or FirstName <> "") Then
                                    If LastName <> "" Then
                                        If Asc(LastName) >= 0 Then
                                            Contact.SetField(WinPIM16.DBContact.ContactFields.Sorting, Trim(FirstName & " " & LastName))
                                        Else
                                            Contact.SetField(WinPIM16.DBContact.ContactFields.Sorting, Trim(LastName & FirstName))
                                        End If
                                    Else
                                        Contact.SetField(WinPIM16.DBContact.ContactFields.Sorting, Trim(FirstName))
                                    End If
                                End If
                                ' A contact without a sorting name and without a first e-mail
                                ' address is not saved.
                                If Trim(CStr(Contact.GetField(WinPIM16.DBContact.ContactFields.Sorting))) <> "" Or Trim(CStr(Contact.GetField(WinPIM16.DBContact.ContactFields.EMAIL1Address))) <> "" Then
                                    ContactCategories = CStr(Contact.GetField(WinPIM16.DBContact.ContactFields.Categories))
                                    If ContactCategories = "" Then
                                    Else
                                        AppState.ContactDB.CheckID(ContactCategories)
                                        Contact.SetField(WinPIM16.DBContact.ContactFields.Categories, ContactCategories)
                                    End If
                                    Contact.Save(False)
                                End If

                            End If

                        End With
                    End If
                Catch ex As MalformedCsvException
                End Try

            End While
            Select Case ImportSource
                Case 11
                    AppState.NoteDB.Commit("import")
                Case Is < 7
                    AppState.ContactDB.Commit("import")
                    AppState.AppointmentDB.Commit("import")
                Case Else
                    If cboImport.SelectedIndex <> 0 Then
                        If TaskUIDs = "" Then
                        Else
                            oParentIDs = New Microsoft.VisualBasic.Collection
                            ' A single query looks up the row ids of all collected parent UIDs.
                            QueryResult = AppState.TaskDB.Query("select ROWID,UID from main where UID in (" & TaskUIDs & ")")

                            ' If no parent UID matched, the update is skipped but the transaction
                            ' is still committed.
                            If QueryResult = "" Then
                                GoTo CommitTasks
                            End If

                            ' Rows in the result are separated by Chr(0) and the fields within a
                            ' row by Chr(1), with ROWID first and UID second.
                            Rows = Split(QueryResult, Chr(0))
                            For i3 = 0 To Rows.Length - 1
                                With Me
                                    Fields = Split(Rows(i3), Chr(1))
                                    ' The collection maps each UID to its row id, and the first
                                    ' row found for a UID is the one kept.
                                    If oParentIDs.Contains(Fields(1)) Then

                                    Else
                                        oParentIDs.Add(Fields(0), Fields(1))
                                    End If
                                End With
                            Next
                            ' One CASE update sets the parent of every linked task in a single
                            ' statement, and ParentPointers limits it to those row ids.
                            UpdateSql = "update main set Parent=case ROWID "
                            Rows = Split(TaskParents, ",")
                            For i4 = 0 To Rows.Length - 1 Step 2
                                With Me
                                    ' A pair is used only when its parent UID was found and its
                                    ' task id is numeric. For example, "42,U7" with U7 at row 5
                                    ' adds "when '42' then '5'", giving "update main set
                                    ' Parent=case ROWID  when '42' then '5' end where rowid in
                                    ' (42)".
                                    If oParentIDs.Contains(Rows(i4 + 1)) And IsNumeric(Rows(i4)) Then
                                        UpdateSql = UpdateSql & " when '" & Rows(i4) & "' then '" & oParentIDs.Item(Rows(i4 + 1)) & "'"
                                        AppState.AppendDelimited(ParentPointers, Rows(i4), ",", False)
                                    End If
                                End With
                            Next
                            UpdateSql = UpdateSql & " end where rowid in (" & ParentPointers & ")"
                            AppState.TaskDB.Execute(UpdateSql, False)
                        End If
CommitTasks:
                        AppState.TaskDB.Commit("import")
                    Else
                        AppState.AppointmentDB.Commit("import")
                    End If

            End Select

            ' Grouping by column may have created folders, so the main tree is rebuilt after
            ' contact imports that used it.
            If ImportSource < 7 Then
                If GroupByColumn Then
                    My.Forms.MainForm.RefreshGroupTree()
                End If
            End If

            Finally
            ' The reader is closed even when the import throws.
            rs.Close()
            End Try
        Else
            ' The whole file is re-encoded as UTF-8 bytes before upload, whatever its original
            ' encoding.
            Dim FileText As String = AppState.MhtBuilder.GetFileContent(_currentFileName, False)
            Dim FileBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(FileText)
            Select Case ImportSource
                Case 11
                    AppState.NoteDB.ImportToServer(3, FileBytes, Mapping)
                Case Is < 7
                    AppState.ContactDB.ImportToServer(3, GetSelectedFolderId(), FileBytes, Mapping)
                Case Else
                    If cboImport.SelectedIndex <> 0 Then
                        AppState.TaskDB.ImportToServer(3, FileBytes, Mapping)
                    Else
                        AppState.AppointmentDB.ImportToServer(3, FileBytes, Mapping)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A numeric expression returns that column directly. Otherwise each "[n]" whose n is a valid
    ''' column index is replaced by that cell, and "\n" becomes a line break.
    ''' </summary>
    Private Function ResolveFieldValue(ByVal csv As CsvReader, ByVal expression As String) As String
        Dim FieldFound As Boolean
        If IsNumeric(expression) Then
            Return csv.Item(CInt(expression))
        Else
            Dim Value As String
            Dim closePos As Integer
            Dim openPos As Integer
            Dim AllEmpty As Boolean = True
            Dim FieldIndex As String
            ' For example, with cells a, b and c, the expression "[0] [2]" becomes "a [2]" and
            ' then "a c".
            Value = expression.Replace("\n", vbCrLf)
            openPos = 1
            openPos = InStr(openPos, Value, "[")
            Do While openPos > 0
                closePos = InStr(openPos, Value, "]")
                ' Scanning stops at the first "[" that has no "]" after it, and the remaining text
                ' is returned as it is.
                If Not (closePos > openPos And openPos > 0) Then
                    Exit Do
                End If
                ' InStr positions are 1-based while Substring is 0-based, so openPos here points
                ' just past the "[" and the length excludes the "]".
                FieldIndex = Value.Substring(openPos, closePos - openPos - 1)
                If IsNumeric(FieldIndex) Then
                    If Val(FieldIndex) < csv.FieldCount Then
                        FieldFound = True
                        ' AllEmpty stays True only while every substituted cell so far is empty.
                        If AllEmpty Then
                            AllEmpty = (csv.Item(CInt(FieldIndex)) = "")
                        End If
                        ' openPos is not advanced after a substitution, so brackets inside the
                        ' inserted cell text are scanned again.
                        Value = Value.Substring(0, openPos - 1) & csv.Item(CInt(FieldIndex)) & Value.Substring(closePos)
                    Else
                        ' Out-of-range and non-numeric brackets are left in the text as they are,
                        ' and the search moves one character on.
                        openPos = openPos + 1
                    End If
                Else
                    openPos = openPos + 1
                End If
                openPos = InStr(openPos, Value, "[")
            Loop

            ' When at least one reference was substituted and all substituted cells were empty, ""
            ' is returned even if literal text was present, so the whole mapping is skipped. Text
            ' with no valid reference is always returned as it is.
            If FieldFound And AllEmpty Then
                Return ""
            Else
                Return Value
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the selected tree node's Tag when it is numeric and non-zero. For example, Tag "12"
    ''' gives 12, while "0" or a non-numeric Tag gives folder 1.
    ''' </summary>
    Private Function GetSelectedFolderId() As Integer
        If IsNumeric(My.Forms.MainForm.tvTreeView.SelectedNode.Tag) Then
            If Val(My.Forms.MainForm.tvTreeView.SelectedNode.Tag) <> 0 Then
                GetSelectedFolderId = My.Forms.MainForm.tvTreeView.SelectedNode.Tag
            Else
                GetSelectedFolderId = 1
            End If
        Else
            GetSelectedFolderId = 1
        End If
    End Function

    ''' <summary>
    ''' Each row is first reset to Tag -1 with an empty second column, then linked to the first
    ''' FieldCombo item whose text equals the row text exactly.
    ''' </summary>
    Private Sub RefreshMappingList()
        Dim i As Short
        With MappingList
            Dim textItem As String
            Dim comboIndex As Short
            For i = 0 To .Items.Count - 1
                textItem = .Items(i).Text
                .Items(i).Tag = -1
                .Items(i).SubItems(1).Text = ""
                If textItem <> "" Then
                    For comboIndex = 0 To FieldCombo.Items.Count - 1
                        If textItem = VB6.GetItemString(FieldCombo, comboIndex) Then
                            .Items(i).Tag = comboIndex
                            .Items(i).Checked = True
                            .Items(i).SubItems(1).Text = textItem
                            Exit For

                        End If
                    Next
                End If

                ' Rows that found no match are unchecked, so RunImport leaves them out even if the
                ' user had checked them.
                If .Items(i).Tag = -1 Then
                    .Items(i).Checked = False
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when a first line was read into _columnNames. On an empty file or a parse
    ''' error it returns False and leaves _columnNames unchanged.
    ''' </summary>
    Private Function ReadCsvHeaders() As Boolean
        Dim detectedName As String
        detectedName = ""
        Dim FileEncoding As System.Text.Encoding = AppState.MhtBuilder.detectTextEncoding(_currentFileName, detectedName, 10000, False)

        ' The headers are split on commas only, the same delimiter CsvReader uses by default in
        ' RunImport, so the header length matches the record field counts compared there.
        Dim f As New TextFieldParser(_currentFileName, FileEncoding)
        f.TextFieldType = FieldType.Delimited
        f.Delimiters = New String() {","}
        Try
            If Not f.EndOfData Then
                _columnNames = f.ReadFields()
                ReadCsvHeaders = True
            End If
        Catch
        End Try
        f.Close()

    End Function

End Class
End Namespace

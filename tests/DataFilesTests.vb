Imports System.IO
Imports WinPIM15
Imports Xunit

''' <summary>The data files of a data folder: creation, users, items, Query's format, folders.</summary>
Public Class DataFilesTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own empty folder under the temp path, since xUnit makes a new instance
    ''' per test. The trailing slash lets file names be appended directly.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "wpx" & Guid.NewGuid().ToString("N")) & "/"

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>
    ''' Errors are swallowed, so a file still held open at the end does not turn a passing test into
    ''' a failure.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(folder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Makes a data class of the given type and opens one file of this test's folder with it. The
    ''' New constraint is what allows As New T.
    ''' </summary>
    Private Function Open(Of T As {DBDirect, New})(ByVal file As String) As T
        Dim db As New T
        db.OpenDB(folder & file)
        Return db
    End Function

    <Fact>
    Public Sub NewFolderGetsItsDataFilesAndLoginChecksTheUsers()
        ' Setting DataFolder on a new folder creates all eight data files checked below. No user
        ' exists until CreateUser is called.
        Dim users As New DBDirect
        users.DataFolder = folder
        Assert.Equal(folder, users.DataFolder)
        For Each f As String In {"contacts.wpx", "calendar.wpx", "tasks.wpx", "note2_index.wpx", "note2_body.wpx", "mail_index.wpx", "mail_body.wpx", "sms.wpx"}
            Assert.True(File.Exists(folder & f), f)
        Next
        Assert.Equal("", users.GetUsersList())
        users.CreateUser("Ann", 1287, "secret", False, "ann@example.org")
        users.CreateUser("Staff", 0, "", True, "")
        ' GetUsersList gives name, number and flag for each user, all joined by tabs, in the order
        ' the users were made.
        Assert.Equal("Ann" & vbTab & "1287" & vbTab & "False" & vbTab & "Staff" & vbTab & "0" & vbTab & "True", users.GetUsersList())
        ' Login gives -1 for a wrong password, an unknown name, and the user made with True as its
        ' fourth argument, even with its empty password. The name match ignores case, as "ann"
        ' logs in.
        Assert.Equal(-1, users.Login("Ann", "wrong", ""))
        Assert.Equal(-1, users.Login("Staff", "", ""))
        Assert.Equal(-1, users.Login("Bob", "", ""))
        Dim id As Integer = users.Login("ann", "secret", "")
        Assert.True(id > 0)
        Assert.Equal(CStr(id), users.UserID("Ann"))

        ' The other files of the folder see the users of contacts.wpx.
        Dim tasks As DBTask = Open(Of DBTask)("tasks.wpx")
        ' The users table is readable through tasks.wpx too. A task added after the login takes
        ' the logged-in id as its Creator.
        Assert.Equal(CStr(id), tasks.Query("select ROWID from users where name='Ann'"))
        tasks.NewTask()
        Dim taskID As Integer = tasks.AddTask(False)
        Assert.Equal(CStr(id), tasks.Query("select Creator from main where ROWID=" & taskID))

        Dim blocked As New DBDirect
        ' A path below an existing file cannot be made a folder, so DataFolder is left empty.
        blocked.DataFolder = folder & "contacts.wpx/sub"
        Assert.Equal("", blocked.DataFolder)
    End Sub

    <Fact>
    Public Sub ItemIsAddedEditedDeletedToTheRecycleBinAndRestored()
        Dim contacts As DBContact = Open(Of DBContact)("contacts.wpx")
        Dim changes As New List(Of String)
        ' DBChange reports an action code and ids. The asserts expect 1 for add (id, a tab, then
        ' the parent), 3 for update and 2 for delete.
        AddHandler contacts.DBChange, Sub(action, ids, flag) changes.Add(action & ":" & ids)

        ' Group sets the folder a new contact goes into, read back as Parent. AddContact also
        ' fills UID.
        contacts.Group = 1
        contacts.NewContact()
        contacts.SetField(DBContact.ContactFields.FullName, "Ann Lee")
        contacts.SetField(DBContact.ContactFields.Birthday, New Date(1990, 5, 17))
        Dim id As Integer = contacts.AddContact(False)
        Assert.Equal("1:" & id & vbTab & "1", changes(0))
        Assert.Equal(1, contacts.Parent)
        Assert.NotEqual("", contacts.GetField(DBContact.ContactFields.UID))

        contacts.SetPointer(id)
        Assert.Equal("Ann Lee", contacts.GetField(DBContact.ContactFields.FullName))
        Assert.Equal(New Date(1990, 5, 17), contacts.GetField(DBContact.ContactFields.Birthday))
        ' A date field never set reads back as the default Date, not as Nothing.
        Assert.Equal(New Date, contacts.GetField(DBContact.ContactFields.TaskDate))
        contacts.SetField(DBContact.ContactFields.Email1, "ann@example.org")
        contacts.Update(False, id)
        Assert.Equal("3:" & id, changes(1))
        ' Query returns dates as "yyyy-MM-dd HH:mm:ss" text.
        Assert.Equal("Ann Lee" & ChrW(1) & "ann@example.org" & ChrW(1) & "1990-05-17 00:00:00", contacts.Query("select FullName,EmailAddress,Birthday from main where ROWID=" & id))

        ' Delete with False keeps the row and only fills DeletedTime, which is the recycle bin.
        ' Clearing DeletedTime with Execute brings the item back.
        contacts.Delete(id, False)
        Assert.Equal("2:" & id, changes(2))
        Assert.Equal("0", contacts.Query("select count(*) from main where length(DeletedTime)=0 and ROWID=" & id))
        contacts.Execute("update main set DeletedTime='' where ROWID in ('" & id & "')", True)
        Assert.Equal("1", contacts.Query("select count(*) from main where DeletedTime='' and ROWID=" & id))

        ' Inside a transaction no event is raised.
        contacts.BeginTransaction("import")
        ' Between BeginTransaction and Commit no DBChange is raised, so the count stays at the
        ' three earlier events.
        contacts.NewContact()
        contacts.AddContact(False)
        contacts.Commit("import")
        Assert.Equal(3, changes.Count)

        ' An Item is a record apart from the current one, in the last opened file of its class.
        Dim item As New DBContact.Item()
        ' Item works on its own record. Saving it returns a new id and leaves the current pointer
        ' of contacts where it was.
        item.SetField(DBContact.ContactFields.FullName, "Bo")
        Dim itemID As Integer = item.Save(False)
        Assert.Equal("Bo", New DBContact.Item(CStr(itemID)).GetField(DBContact.ContactFields.FullName))
        Assert.NotEqual(itemID, contacts.GetPointer())
    End Sub

    <Fact>
    Public Sub QueryJoinsRowsByChr0AndColumnsByChr1()
        Dim sms As DBSMS = Open(Of DBSMS)("sms.wpx")
        sms.Execute("insert into main (Number,Message,Parent) values ('123','hi',7)")
        sms.Execute("insert into main (Number,Message,Parent) values ('456',NULL,7)")
        ' Query joins rows with Chr(0) and columns with Chr(1), and a NULL column gives empty
        ' text. For ("123","hi") and ("456",NULL) the result is 123, Chr(1), hi, Chr(0), 456,
        ' Chr(1).
        Assert.Equal("123" & ChrW(1) & "hi" & ChrW(0) & "456" & ChrW(1), sms.Query("select Number,Message from main where Parent=7 order by ROWID"))
        Assert.Equal("", sms.Query("select Number from main where Parent=8"))
        ' No rows and a failing statement both give "". Execute returns False when its statement
        ' fails.
        Assert.Equal("", sms.Query("select nothing from nowhere"))
        Assert.False(sms.Execute("update nowhere set x=1"))
        ' Rows inserted without DeletedTime or Type are live items.
        Assert.Equal("1", sms.Query("select count(*) from main where DeletedTime='' and Type<>9 and Number='123'"))
    End Sub

    <Fact>
    Public Sub FieldEnumsArePositionsOfTheColumnsOfMain()
        Dim contacts As DBContact = Open(Of DBContact)("contacts.wpx")
        ' FieldName turns a field enum value into its column name in main, and a value past the
        ' columns gives "". The enums of the other classes follow the same rule.
        Assert.Equal("EmailAddress", contacts.FieldName(DBContact.ContactFields.e_EMail1Address))
        Assert.Equal("TaskDate", contacts.FieldName(DBContact.ContactFields.gl_datetimeSetRemindTime))
        Assert.Equal("UID", contacts.FieldName(DBContact.ContactFields.UID))
        Assert.Equal("", contacts.FieldName(87))
        Assert.Equal("Start", Open(Of DBAppointment)("calendar.wpx").FieldName(DBAppointment.AppointmentFields.StartTime))
        Assert.Equal("Subject", Open(Of DBTask)("tasks.wpx").FieldName(DBTask.TaskFields.cfTaskSubject))
        Assert.Equal("Contacts", Open(Of DBNote)("note2_index.wpx").FieldName(DBNote.NoteFields.Contacts))
        Assert.Equal("UID", Open(Of DBMail)("mail_index.wpx").FieldName(DBMail.EMailFields.mail_UniqueID))
    End Sub

    <Fact>
    Public Sub FoldersAreRowsWithType9()
        Dim notes As DBNote = Open(Of DBNote)("note2_index.wpx")
        ' Group2Pointer makes each missing folder along the path, so asking for the deeper path
        ' first also creates its parent. Asking again returns the same row.
        Dim sub1 As Integer = notes.Group2Pointer("\Work\Clients\")
        Dim work As Integer = notes.Group2Pointer("\Work\")
        Assert.Equal(sub1, notes.Group2Pointer("\Work\Clients\"))
        Assert.Equal("9" & ChrW(1) & work, notes.Query("select Type,Parent from main where ROWID=" & sub1))
        ' A top-level folder has Parent 1.
        Assert.Equal("9" & ChrW(1) & "1", notes.Query("select Type,Parent from main where ROWID=" & work))
        ' GetAllGroups lists the folder paths comma-separated.
        Assert.Equal("\Work\\,\Work\Clients\", notes.GetAllGroups())

        notes.Group = sub1
        notes.NewNote()
        notes.SetField(DBNote.NoteFields.Subject, "Call")
        Dim note As Integer = notes.AddNote("MIME-Version: 1.0" & vbCrLf & vbCrLf & "text", False)
        Assert.Equal("MIME-Version: 1.0" & vbCrLf & vbCrLf & "text", notes.GetBody(note))
        ' Deleting a folder also marks its subfolder and the note inside it as deleted.
        notes.Delete(work, False)
        Assert.Equal("", notes.Query("select ROWID from main where length(DeletedTime)=0 and ROWID in (" & work & "," & sub1 & "," & note & ")"))

        Dim mail As DBMail = Open(Of DBMail)("mail_index.wpx")
        Dim inbox As Integer = mail.GetMailFolderPointer(DBMail.MailFolder.Inbox)
        Dim junk As Integer = mail.GetMailFolderPointer(DBMail.MailFolder.Junk)
        Assert.NotEqual(inbox, junk)
        ' Spam and Junk lead to the same folder. The asserts expect six top-level mail folders
        ' (Type 9, Parent 0) after these calls.
        Assert.Equal(junk, mail.GetMailFolderPointer(DBMail.MailFolder.Spam))
        Assert.Equal("6", mail.Query("select count(*) from main where Type=9 and Parent=0"))
        mail.Group = inbox
        mail.NewMail()
        Dim m As Integer = mail.AddMail("u1", Nothing)
        mail.Move(CStr(m), junk)
        Assert.Equal(CStr(junk), mail.Query("select Parent from main where ROWID=" & m))
    End Sub

    <Fact>
    Public Sub RepeatingAppointmentsAreListedOnTheirDays()
        Dim cal As DBAppointment = Open(Of DBAppointment)("calendar.wpx")
        cal.NewAppointment()
        ' The asserts place the weekly item on the 7th, 9th, 14th, 16th and 21st but not on the
        ' 15th. A single appointment is added on the 8th.
        cal.SetField(DBAppointment.AppointmentFields.StartDate, New Date(2026, 12, 7, 9, 0, 0))
        cal.SetField(DBAppointment.AppointmentFields.EndDate, New Date(2026, 12, 7, 10, 0, 0))
        cal.SetField(DBAppointment.AppointmentFields.RecurrenceType, 2)
        cal.SetField(DBAppointment.AppointmentFields.RepeatRange, 1 Or 4)
        Dim weekly As Integer = cal.AddAppointment(False)
        cal.NewAppointment()
        cal.SetField(DBAppointment.AppointmentFields.StartDate, New Date(2026, 12, 8, 9, 0, 0))
        cal.SetField(DBAppointment.AppointmentFields.EndDate, New Date(2026, 12, 8, 9, 30, 0))
        Dim once As Integer = cal.AddAppointment(False)

        ' GetAllList returns the ids of the items falling in the date range, each wrapped in
        ' commas.
        Assert.Equal("," & weekly & ",", cal.GetAllList(New Date(2026, 12, 16), New Date(2026, 12, 16)))
        Assert.Equal("", cal.GetAllList(New Date(2026, 12, 15), New Date(2026, 12, 15)))
        Assert.Equal("," & weekly & "," & once & ",", cal.GetAllList(New Date(2026, 12, 7), New Date(2026, 12, 8)))
        ' Delete with a date removes only that day's occurrence. The series still shows on its
        ' other days.
        cal.Delete(weekly, New Date(2026, 12, 16), False)
        Assert.Equal("", cal.GetAllList(New Date(2026, 12, 16), New Date(2026, 12, 16)))
        ' This call over the 1st to the 22nd sets what BoldDates then reports. The 16th is gone
        ' after the deletion above.
        cal.GetAllList(New Date(2026, 12, 1), New Date(2026, 12, 22))
        Assert.Equal({7, 8, 9, 14, 21}, cal.BoldDates().Select(Function(d) d.Day).ToArray())
    End Sub

    <Fact>
    Public Sub ReceivedMailIsReadIntoItsFields()
        Dim mail As DBMail = Open(Of DBMail)("mail_index.wpx")
        ' The headers hold encoded words, a Subject folded onto a second line, and a
        ' quoted-printable body.
        Dim raw As Byte() = Text.Encoding.UTF8.GetBytes("From: =?utf-8?B?w4RnZQ==?= <age@example.org>" & vbCrLf & "To: me@example.org" & vbCrLf &
            "Subject: =?iso-8859-1?Q?Gr=FC=DFe?= from" & vbCrLf & " home" & vbCrLf & "Date: Tue, 15 Dec 2026 10:00:00 +0000" & vbCrLf &
            "Message-ID: <abc@example.org>" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: quoted-printable" & vbCrLf & vbCrLf & "Hello =C3=A4" & vbCrLf)
        mail.NewMail()
        Dim uidl As String = ""
        ' ImportMailBody fills the fields of the new mail. It passes back the Message-ID without
        ' its angle brackets as the unique id.
        mail.ImportMailBody(raw, False, uidl)
        Assert.Equal("abc@example.org", uidl)
        ' The folded Subject is joined and its encoded word decoded. The Date header is converted
        ' to local time.
        Assert.Equal("Grüße from home", mail.GetField(DBMail.EMailFields.Subject))
        Assert.Equal("age@example.org", mail.GetSenderInfo(mail.GetField(DBMail.EMailFields.From), 1, ";"))
        Assert.Equal(New DateTimeOffset(2026, 12, 15, 10, 0, 0, TimeSpan.Zero).LocalDateTime, mail.GetField(DBMail.EMailFields.efReceivedDate))
        mail.Group = mail.GetMailFolderPointer(DBMail.MailFolder.Inbox)
        ' AddMail stores the raw bytes as the body.
        Dim id As Integer = mail.AddMail(uidl, raw)
        Assert.Equal(raw, mail.GetBody(id))
        ' QueryBody searches the decoded body text, where the quoted-printable bytes have become
        ' ä.
        Assert.Equal(CStr(id), mail.QueryBody("select ROWID from main where BodyText like '%Hello ä%'"))
    End Sub
End Class

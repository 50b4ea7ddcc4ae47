Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports WinPIM15
Imports Xunit

''' <summary>The item windows of the data classes: each saves its item to its data file; mail composing, replies and the reading pane.</summary>
Public Class ItemWindowsTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temporary folder, so concurrent instances never share data files.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "wpw" & Guid.NewGuid().ToString("N")) & "/"
    ''' <summary>
    ''' Opened after the login in the constructor and shared by the tests that need a logged-in
    ''' session.
    ''' </summary>
    Private ReadOnly contacts As DBContact
    ' The windows open before the test (the program session's, with its reading pane) stay open.
    Private ReadOnly openBefore As New List(Of Form)(Application.OpenForms.Cast(Of Form)())

    ' A data folder logged in as the program does, with one mail account.
    Public Sub New()
        ' The user is created through a DBDirect pointed at the folder, and that instance is
        ' closed before the contacts database opens the folder.
        Dim users As New DBDirect
        users.DataFolder = folder
        users.CreateUser("Ann", 1287, "pw", False, "")
        users.CloseDB()
        contacts = Open(Of DBContact)("contacts.wpx")
        contacts.Login("Ann", "pw", "")
        ' The settings file name is built from the user name, so this mail account belongs to the
        ' logged-in user. The outbox row asserted later shows its From name and address being used
        ' for a sent reply.
        Common.SaveSettingEx(folder & "setting10_Ann.INI", "MailAccount1", "Mail", "ann@example.org")
        Common.SaveSettingEx(folder & "setting10_Ann.INI", "MailAccount1", "From", "Ann")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot first, because closing a form changes Application.OpenForms
        ' while the loop would still be walking it.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Except(openBefore).ToList()
            f.Close()
        Next
        Try
            Directory.Delete(folder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens any DBDirect subtype with a parameterless constructor on a file inside this test's
    ''' folder.
    ''' </summary>
    Private Function Open(Of T As {DBDirect, New})(ByVal file As String) As T
        Dim db As New T
        db.OpenDB(folder & file)
        Return db
    End Function

    <Fact>
    Public Sub ContactWindowAddsEditsAndCopiesTheCompanyAndReadsVCards()
        Dim changes As New List(Of String)
        ' The handler keeps the action code and the first tab-separated id. The test expects
        ' action 1 after the first save and action 3 after an edit.
        AddHandler contacts.DBChange, Sub(action, ids, flag) changes.Add(action & ":" & Split(ids, vbTab)(0))
        Dim w As ItemWindow = contacts.NewWindow(False, "", "", False)
        w.Box(DBContact.ContactFields.FullName).Text = "Ann Lee"
        w.Box(DBContact.ContactFields.Company).Text = "Acme"
        w.Box(DBContact.ContactFields.e_BizPhone).Text = "555-1"
        ' Save returns the row id. Query joins the selected columns with ChrW(1).
        Dim id As Integer = w.Save()
        Assert.Equal("Ann Lee" & ChrW(1) & "Acme", contacts.Query("select FullName,CompanyName from main where ROWID=" & id))
        Assert.Contains("1:" & id, changes)

        Dim header As String = ""
        ' Tips returns text that includes the business phone, and it fills header with the full
        ' name through the ByRef argument.
        Assert.Contains("555-1", contacts.Tips(id, False, True, False, False, header))
        Assert.Equal("Ann Lee", header)
        ' With the pointer on the saved contact, passing True as the last argument makes the new
        ' window start with that contact's company.
        contacts.SetPointer(id)
        Assert.Equal("Acme", contacts.NewWindow(False, "", "", True).Box(DBContact.ContactFields.Company).Text)

        ' Show reopens the existing row, so saving it updates the same row instead of adding
        ' another.
        Dim again As ItemWindow = contacts.Show(id, False, "")
        again.Box(DBContact.ContactFields.FullName).Text = "Ann Stone"
        again.Save()
        Assert.Equal("Ann Stone", contacts.Query("select FullName from main where ROWID=" & id))
        Assert.Contains("3:" & id, changes)

        ' The contact page of the reading pane saves its edits.
        contacts.ShowInBindWindow(id, Nothing, "")
        contacts.BindPanel.Box(DBContact.ContactFields.Email1).Text = "ann@example.org"
        ' SaveBingChanges writes the reading pane's edits back to the row and returns True when it
        ' did.
        Assert.True(contacts.SaveBingChanges())
        Assert.Equal("ann@example.org", contacts.Query("select EmailAddress from main where ROWID=" & id))

        File.WriteAllText(folder & "bob.vcf", "BEGIN:VCARD" & vbCrLf & "FN:Bob Roe" & vbCrLf & "TEL;TYPE=CELL:0170" & vbCrLf & "ADR;TYPE=HOME:;;Main St 1;Springfield;IL;12345;US" & vbCrLf & "END:VCARD")
        ' Per the assertions, a CELL telephone goes to the mobile field, and a HOME address fills
        ' the home street and city fields.
        Dim card As ItemWindow = contacts.NewWindow(folder & "bob.vcf")
        Assert.Equal("Bob Roe", card.Box(DBContact.ContactFields.FullName).Text)
        Assert.Equal("0170", card.Box(DBContact.ContactFields.cfMobileTel).Text)
        Assert.Equal("Main St 1", card.Box(DBContact.ContactFields.Home_Street).Text)
        Assert.Equal("Springfield", card.Box(DBContact.ContactFields.Home_City).Text)
    End Sub

    <Fact>
    Public Sub AppointmentWindowTakesTheDayAndTimesAndReadsICalendarFiles()
        Dim calendar As DBAppointment = Open(Of DBAppointment)("calendar.wpx")
        ' The day and the two times are passed separately; the stored Start and End each combine
        ' that day with one time. The first text argument ends up in Body and the later one in
        ' Subject.
        Dim w As ItemWindow = calendar.NewWindow(#12/20/2026#, "", #10:30:00 AM#, #11:15:00 AM#, "Agenda", "", "Review", False)
        Dim id As Integer = w.Save()
        Assert.Equal("2026-12-20 10:30:00" & ChrW(1) & "2026-12-20 11:15:00" & ChrW(1) & "Review" & ChrW(1) & "Agenda", calendar.Query("select Start,End,Subject,Body from main where ROWID=" & id))

        File.WriteAllText(folder & "a.ics", "BEGIN:VCALENDAR" & vbCrLf & "BEGIN:VEVENT" & vbCrLf & "DTSTART:20261221T090000" & vbCrLf & "SUMMARY:Dentist" & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR")
        ' A DTSTART without a zone suffix is expected back as the same local clock time.
        Dim imported As ItemWindow = calendar.NewWindow(folder & "a.ics")
        Assert.Equal("Dentist", imported.Box(DBAppointment.AppointmentFields.Subject).Text)
        Assert.Equal(#12/21/2026 9:00:00 AM#, imported.Value(DBAppointment.AppointmentFields.StartTime))
    End Sub

    <Fact>
    Public Sub TaskWindowSavesASubtaskWithItsDueDay()
        Dim tasks As DBTask = Open(Of DBTask)("tasks.wpx")
        ' The number 7 is stored as Parent, which makes the task a subtask, and the due day is
        ' stored at midnight in End.
        Dim id As Integer = tasks.NewWindow("", "Milk", "", 7, "Shop", #12/24/2026#, False).Save()
        Assert.Equal("Shop" & ChrW(1) & "Milk" & ChrW(1) & "7" & ChrW(1) & "2026-12-24 00:00:00", tasks.Query("select Subject,Body,Parent,End from main where ROWID=" & id))
    End Sub

    <Fact>
    Public Sub NoteWindowKeepsTheTextAndThePaneEditsIt()
        Dim notes As DBNote = Open(Of DBNote)("note2_index.wpx")
        Dim mails As DBMail = Open(Of DBMail)("mail_index.wpx")
        ' The date argument becomes the note's Date column, stored at midnight.
        Dim w As ItemWindow = notes.NewWindow(1, #12/15/2026#, "", "", False)
        w.Box(DBNote.NoteFields.Subject).Text = "Ideas"
        w.Box(DBNote.NoteFields.Note).Text = "First idea"
        Dim id As Integer = w.Save()
        Assert.Equal("Ideas" & ChrW(1) & "First idea" & ChrW(1) & "2026-12-15 00:00:00", notes.Query("select Subject,BodyText,Date from main where ROWID=" & id))
        ' EndsWith is used because the stored body may carry content before the note text.
        Assert.EndsWith("First idea", notes.GetBody(id))
        Assert.Contains("First idea", notes.Tips(id))
        Assert.Equal("First idea", notes.Show(id, False).Box(DBNote.NoteFields.Note).Text)

        ' With False as the second argument, the mail database's reading pane shows a note. It
        ' returns "0" and tags the pane with "Note_" and the id, and saving the pane writes the
        ' body back to the notes data file.
        Assert.Equal("0", mails.ShowInBindWindow(id, False, "", ""))
        Assert.Equal("Note_" & id, mails.BindPanel.Tag)
        mails.BindPanel.Body.Text = "Second idea"
        Assert.True(mails.SaveBingChanges())
        Assert.Equal("Second idea", notes.Query("select BodyText from main where ROWID=" & id))
    End Sub

    <Fact>
    Public Sub ComposedMailGoesToTheOutboxAndAReplyQuotesTheOriginal()
        Dim mails As DBMail = Open(Of DBMail)("mail_index.wpx")
        ' The group is set to the inbox before AddMail so that the original lands there.
        mails.Group = mails.GetMailFolderPointer(DBMail.MailFolder.Inbox)
        mails.NewMail()
        ' The original is marked unread so that the read window opened at the end can be checked
        ' for clearing it.
        mails.SetField(DBMail.EMailFields.efUnRead, 1)
        Dim original As Integer = mails.AddMail("", Encoding.UTF8.GetBytes("From: Carol <carol@example.org>" & vbCrLf & "To: ann@example.org, dave@example.org" & vbCrLf & "Subject: Plan" & vbCrLf & vbCrLf & "Line one"))
        ' With True as the second argument, the pane shows a mail, returns "1" and writes the
        ' message to BindFile.
        Assert.Equal("1", mails.ShowInBindWindow(original, True, "", ""))
        Assert.Contains("Line one", mails.BindPanel.Body.Text)
        Assert.True(File.Exists(mails.BindFile))

        File.WriteAllText(folder & "list.txt", "1 2 3")
        ' The reply addresses the original sender, keeps the other recipient as CC without the
        ' account's own address, prefixes the subject with "Re: " and quotes the body lines with
        ' "> ".
        Dim reply As MailWindow = mails.Reply(original, True, "")
        Assert.Equal("Carol <carol@example.org>", reply.Value(DBMail.EMailFields.mail_To))
        Assert.Equal("dave@example.org", reply.Value(DBMail.EMailFields.mail_CC))
        Assert.Equal("Re: Plan", reply.Value(DBMail.EMailFields.Subject))
        Assert.Contains("> Line one", reply.Body.Text)
        reply.AddAttachments({folder & "list.txt"})
        ' Send returns the stored row. That row sits in the Outbox, its From is built as name plus
        ' angle-bracketed address from the account settings, and it keeps only the attachment's
        ' file name. The original's Status becomes 1.
        Dim sent As Integer = reply.Send()

        Assert.Equal(CStr(mails.GetMailFolderPointer(DBMail.MailFolder.Outbox)) & ChrW(1) & "Ann <ann@example.org>" & ChrW(1) & "ann@example.org" & ChrW(1) & "list.txt",
                     mails.Query("select Parent,MailFrom,Account,Attachments from main where ROWID=" & sent))
        Assert.Equal("1", mails.Query("select Status from main where ROWID=" & original))
        ' The stored message is what the send and receive hands to SMTP.
        mails.NewMail()
        ' Importing the stored raw message again shows that its subject, recipient and attachment
        ' name survive in the body itself.
        mails.ImportMailBody(mails.GetBody(sent), False, "")
        Assert.Equal("Re: Plan", mails.GetField(DBMail.EMailFields.Subject))
        Assert.Contains("carol@example.org", CStr(mails.GetField(DBMail.EMailFields.mail_To)))
        Assert.Equal("list.txt", mails.GetField(DBMail.EMailFields.Attachments))

        ' A forward carries the attachment; the read window marks a mail read.
        Assert.Equal("list.txt", mails.Forward(sent, "", True).Attachments.Items(0))
        ' Opening the read window clears the unread flag that was set when the original was added.
        mails.Show(original, False, "")
        Assert.Equal("0", mails.Query("select UnRead from main where ROWID=" & original))
    End Sub

    <Fact>
    Public Sub MeetingRequestInvitesTheRecipientsAndAddsTheAppointment()
        Dim mails As DBMail = Open(Of DBMail)("mail_index.wpx")
        Dim calendar As DBAppointment = Open(Of DBAppointment)("calendar.wpx")
        Dim start As Date = #12/22/2026 2:00:00 PM#
        ' NewWindow takes key=value pairs joined by "&". The times are written with the "g"
        ' pattern, which drops seconds.
        Dim w As MailWindow = mails.NewWindow("start=" & start.ToString("g") & "&end=" & start.AddHours(1).ToString("g") & "&to=bob@example.org&subject=Sync", 0, False)
        Dim id As Integer = w.Send()
        Dim message As String = Encoding.ASCII.GetString(mails.GetBody(id))
        Assert.Contains("text/calendar; method=REQUEST", message)
        ' The meeting request adds a calendar row whose End is the start plus the hour passed as
        ' end. The Type filter leaves out rows of type 9.
        Assert.Equal("Sync" & ChrW(1) & "2026-12-22 15:00:00", calendar.Query("select Subject,End from main where Type<>9"))
    End Sub

    <Fact>
    Public Sub MessageWindowSavesDraftsAndSendsThroughTheOutbox()
        Dim sms As DBSMS = Open(Of DBSMS)("sms.wpx")
        ' The message text box is reached by index 2.
        Dim w As ItemWindow = sms.NewSMS("0170", False)
        w.Box(2).Text = "Hello"
        ' A saved message stays in the Inner folder with its number and text.
        Dim id As Integer = w.Save()
        Assert.Equal(CStr(sms.GetMailFolderPointer(DBSMS.MailFolder.Inner)) & ChrW(1) & "0170" & ChrW(1) & "Hello", sms.Query("select Parent,Number,Message from main where ROWID=" & id))
        ' Clicking button 30421 in the message's window moves the row to the Outbox with Status 0.
        ClickButton(sms.Show(id), 30421)
        Assert.Equal(CStr(sms.GetMailFolderPointer(DBSMS.MailFolder.Outbox)) & ChrW(1) & "0", sms.Query("select Parent,Status from main where ROWID=" & id))
    End Sub
End Class

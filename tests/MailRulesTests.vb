Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports WinPIM15
Imports Xunit

''' <summary>Mail accounts and the spam filter, the calendar's day lists, web SMS, the network data folder.</summary>
Public Class MailRulesTests
    Implements IDisposable

    ''' <summary>
    ''' A unique temp data folder per test instance; the trailing slash lets file names be appended
    ''' directly.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "wpm" & Guid.NewGuid().ToString("N")) & "/"

    ''' <summary>
    ''' Each test closes its own databases; Dispose only removes the folder and ignores any failure.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(folder, True)
        Catch
        End Try
    End Sub

    ' A data folder logged in as the program does, with the user's settings.
    Private Function LogIn(ByVal settings(,) As String) As DBContact
        ' The user must exist in the data folder before the contacts database can log in with the
        ' same name and password.
        Dim users As New DBDirect
        users.DataFolder = folder
        users.CreateUser("Ann", 1287, "pw", False, "")
        users.CloseDB()
        Dim contacts As New DBContact
        contacts.OpenDB(folder & "contacts.wpx")
        contacts.Login("Ann", "pw", "")
        ' Each settings row is section, key, value written to the user's INI file; the empty array
        ' some tests pass skips the loop.
        For i As Integer = 0 To settings.GetLength(0) - 1
            Common.SaveSettingEx(folder & "setting10_Ann.INI", settings(i, 0), settings(i, 1), settings(i, 2))
        Next
        ' Returned still open and logged in; the caller closes it.
        Return contacts
    End Function

    Private Shared Sub AddMail(ByVal mails As DBMail, ByVal box As DBMail.MailFolder, ByVal from As String, ByVal subject As String, ByVal body As String)
        ' From and Subject are set directly on the record instead of parsed, and the raw message
        ' is stored with an empty uidl.
        mails.Group = mails.GetMailFolderPointer(box)
        mails.NewMail()
        mails.SetField(DBMail.EMailFields.From, from)
        mails.SetField(DBMail.EMailFields.Subject, subject)
        mails.AddMail("", Encoding.UTF8.GetBytes("From: " & from & vbCrLf & "Subject: " & subject & vbCrLf & vbCrLf & body))
    End Sub

    <Fact>
    Public Sub JunkMailTrustedSendersWinThenBlockedThenWordStatistics()
        Dim contacts As DBContact = LogIn({{"Mail", "Spam", "2"}})
        Dim mails As New DBMail
        mails.OpenDB(folder & "mail_index.wpx")
        ' Stores two comma-delimited domain lists in the shared info record the test selects; the
        ' asserts below use field 1 as the trusted list and field 2 as the blocked list, with the
        ' first domain put in both.
        With Common.objCommon.InfoDB
            .SetPointer(4)
            .SetField(1, ",friend.org,")
            .SetField(2, ",friend.org,spam.biz,")
            .EditRecord(False, 0, "", Nothing)
        End With
        ' Three junk and three inbox mails feed the word statistics: the junk ones share the pills
        ' words, the inbox ones the meeting words.
        For i As Integer = 1 To 3
            AddMail(mails, DBMail.MailFolder.Junk, "x" & i & "@pills.example", "cheap pills offer " & i, "buy cheap pills now, best offer")
            AddMail(mails, DBMail.MailFolder.Inbox, "colleague" & i & "@work.example", "project meeting " & i, "the agenda of the project meeting")
        Next

        ' A sender in both lists is not junk, so trusted wins over blocked.
        Assert.False(mails.IsJunkMail("Bob <bob@friend.org>", "cheap pills offer"))
        ' A blocked domain also catches its subdomains.
        Assert.True(mails.IsJunkMail("x@mail.spam.biz", "hello"))
        ' Neither list applies, so the word statistics decide; that check writes Bayes.dat into
        ' the data folder.
        Assert.True(mails.IsJunkMail("Eve <eve@else.example>", "eve@else.example cheap pills offer"))
        Assert.True(File.Exists(folder & "Bayes.dat"))
        Assert.False(mails.IsJunkMail("Eve <eve@else.example>", "eve@else.example agenda of the project meeting"))

        ' Senders in the contacts, and those mail was sent to, are trusted.
        contacts.NewContact()
        ' Stored with different case from the incoming sender, yet it still counts as trusted in
        ' the next assert.
        contacts.SetField(DBContact.ContactFields.Email1, "Eve@Else.example")
        contacts.AddContact()
        Assert.False(mails.IsJunkMail("Eve <eve@else.example>", "cheap pills offer"))
        AddMail(mails, DBMail.MailFolder.Sent, "ann@here.example", "hi", "")
        ' AddMail sets no recipient, so MailTo is written by SQL; a recipient of a sent mail then
        ' counts as trusted.
        mails.Execute("update main set MailTo='Tom <tom@pills.example>' where Subject='hi'")
        Assert.False(mails.IsJunkMail("tom@pills.example", "cheap pills offer"))

        ' Level 1 uses the blocked senders only, 4 takes every sender not trusted, 0 is off.
        Common.SaveSettingEx(folder & "setting10_Ann.INI", "Mail", "Spam", "1")
        ' At level 1 the word statistics are not used, so junk words from an unlisted sender pass.
        Assert.False(mails.IsJunkMail("zed@else.example", "cheap pills offer"))
        Assert.True(mails.IsJunkMail("x@spam.biz", "hello"))
        Common.SaveSettingEx(folder & "setting10_Ann.INI", "Mail", "Spam", "4")
        ' At level 4 even a harmless text from an untrusted sender is junk.
        Assert.True(mails.IsJunkMail("zed@else.example", "hello"))
        Common.SaveSettingEx(folder & "setting10_Ann.INI", "Mail", "Spam", "0")
        Assert.False(mails.IsJunkMail("x@spam.biz", "cheap pills offer"))
        mails.CloseDB()
        contacts.CloseDB()
    End Sub

    <Fact>
    Public Sub MailAccountsAreTheSectionsOfTheUserSettingsUpToTheFirstWithoutAddress()
        ' Account 2 is marked deleted, account 3 is of type 1 aimed at a local port 1, and account
        ' 4 is absent so account 5 lies beyond the gap.
        Dim contacts As DBContact = LogIn({{"MailAccount1", "Mail", "Ann@Example.org"}, {"MailAccount2", "Mail", "old@x.org"}, {"MailAccount2", "Deleted", "1"},
            {"MailAccount3", "Mail", "box@imap.example"}, {"MailAccount3", "Type", "1"}, {"MailAccount3", "POP3", "127.0.0.1"}, {"MailAccount3", "POPPort", "1"},
            {"MailAccount5", "Mail", "far@x.org"}})
        Dim mails As New DBMail
        mails.OpenDB(folder & "mail_index.wpx")
        ' The id is the lower-cased address; for account 3 the folder name follows after a comma.
        Assert.Equal("ann@example.org", mails.MailAccountID(1, ""))
        Assert.Equal("box@imap.example,INBOX", mails.MailAccountID(3, "INBOX"))
        ' A missing account slot gives an empty id.
        Assert.Equal("", mails.MailAccountID(4, ""))
        ' Addresses come lower-cased between leading and trailing commas; the deleted account and
        ' the one past the gap are left out, and the third argument True adds account 3 in the
        ' next assert.
        Assert.Equal(",ann@example.org,", mails.GetAllAccountsAddress(Nothing, True, False, ""))
        Assert.Equal(",ann@example.org,box@imap.example,", mails.GetAllAccountsAddress(Nothing, True, True, ""))
        ' Given a filter tree whose only account node has image key CHECK_0, the result is empty.
        Using filter As New TreeView
            filter.Nodes.Add("MailAllAccounts", "").Nodes.Add("MailServerann@example.org", "", "CHECK_0")
            Assert.Equal("", mails.GetAllAccountsAddress(filter, True, False, "inbox"))
        End Using
        ' A server that refuses the connection is told in a message.
        Dim told As Boolean
        ' Answer runs the first action and hands any message box shown to the second, which closes
        ' it; told proves the failed login on account 3 showed a message.
        ProgramSession.Answer(Sub() Assert.False(DBMail.IMAPLogin(New Rebex.Net.Imap, 3)),
                              Sub(box)
                                  told = True
                                  box.Close()
                              End Sub)
        Assert.True(told)
        ' Account 1 has no type or server settings, and its login also fails.
        Assert.False(DBMail.IMAPLogin(New Rebex.Net.Imap, 1))
        mails.CloseDB()
        contacts.CloseDB()
    End Sub

    ''' <summary>
    ''' Returns the new appointment's row id; a nonzero weekDays makes it recur with type 2 and
    ''' passes the mask to field 15.
    ''' </summary>
    Private Shared Function AddAppointment(ByVal calendar As DBAppointment, ByVal subject As String, ByVal start As Date, ByVal finish As Date, Optional ByVal weekDays As Integer = 0) As Integer
        calendar.NewAppointment()
        calendar.SetField(DBAppointment.AppointmentFields.Subject, subject)
        calendar.SetField(DBAppointment.AppointmentFields.StartTime, start)
        calendar.SetField(DBAppointment.AppointmentFields.EndTime, finish)
        If weekDays <> 0 Then
            calendar.SetField(DBAppointment.AppointmentFields.RecurrenceType, 2)
            calendar.SetField(15, weekDays)
        End If
        Return calendar.AddAppointment()
    End Function

    <Fact>
    Public Sub DayListsHoldRepeatsInStartOrderAndMarkItemsGoingOnFromEarlierDays()
        Dim contacts As DBContact = LogIn({})
        Dim calendar As New DBAppointment
        calendar.OpenDB(folder & "calendar.wpx")
        Dim monday As New Date(2026, 3, 2)
        ' B began a week earlier and recurs with mask 1 Or 4, C runs past midnight, E ends exactly
        ' at midnight and F fills the whole day.
        Dim a As Integer = AddAppointment(calendar, "A", monday.AddHours(9), monday.AddHours(10))
        Dim b As Integer = AddAppointment(calendar, "B", monday.AddDays(-7).AddHours(8), monday.AddDays(-7).AddHours(8.5), 1 Or 4)
        Dim c As Integer = AddAppointment(calendar, "C", monday.AddHours(22), monday.AddHours(26))
        Dim e As Integer = AddAppointment(calendar, "E", monday.AddHours(21), monday.AddDays(1))
        Dim f As Integer = AddAppointment(calendar, "F", monday, monday.AddDays(1))

        ' The first day lists every item in start-time order: F at midnight, B, A, E, then C.
        Assert.Equal(String.Join(",", f, b, a, e, c), calendar.GetOneDayList(monday, New Date, ""))
        ' On the next day F and C carry two trailing spaces, marking items that began the day
        ' before; E, ending at midnight, is left out.
        Assert.Equal(f & "  ," & c & "  ", calendar.GetOneDayList(monday.AddDays(1), New Date, ""))
        ' B shows on the first and third days but not the second, matching its weekday mask.
        Assert.Equal(CStr(b), calendar.GetOneDayList(monday.AddDays(2), New Date, ""))
        ' Delete given a date removes B from that day's list.
        calendar.Delete(b, monday.AddDays(2))
        Assert.Equal("", calendar.GetOneDayList(monday.AddDays(2), New Date, ""))
        ' The third argument is extra SQL appended to the day query.
        Assert.Equal(CStr(a), calendar.GetOneDayList(monday, New Date, " and Subject='A'"))

        ' For a date ten days on, excluding B, CalStart becomes the start of the week holding the
        ' first of that month by the system's first weekday, and only the first two days hold
        ' items, since C and F reach into the second.
        Dim days As String = calendar.RefreshDaysInfo(monday.AddDays(10), " and Subject<>'B'")
        Assert.Equal(New Date(2026, 3, 1).AddDays(1 - Weekday(New Date(2026, 3, 1), FirstDayOfWeek.System)), calendar.CalStart)
        Assert.Equal("2026-03-02,2026-03-03", days)
        Assert.Contains(monday.AddDays(1), calendar.BoldDates())
        calendar.CloseDB()
        contacts.CloseDB()
    End Sub

    <Fact>
    Public Sub WebSmsIsSentAndAnsweredThroughTheServiceStandInOnlyWhenPaid()
        ' The helper server is found relative to the test output folder and must be built
        ' beforehand.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/WebSms/bin/Debug/net48/WebSms.exe")
        Assert.True(File.Exists(exe), "build stubs/WebSms first")
        ' Binding port 0 lets the OS choose a free port, which is released and handed to the
        ' server.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim address As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        ' The stored password is "~" followed by the base64 of its text.
        Dim contacts As DBContact = LogIn({{"Setting", "Sms_Net_Server", address}, {"Setting", "Sync_Net_User", "ann"}, {"Setting", "Sync_Net_PWD", "~" & Convert.ToBase64String(Encoding.UTF8.GetBytes("pw"))}})
        ' Under Mono the exe is launched through mono with its path as the first argument.
        Dim onMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim args As String = """" & address & """ """ & folder & "sms.xml"""
        Using server As Process = Process.Start(New ProcessStartInfo(If(onMono, "mono", exe), If(onMono, """" & exe & """ ", "") & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                ' The first output line shows the server is listening, so no request goes out
                ' before it is ready.
                Assert.StartsWith("WebSms listening", server.StandardOutput.ReadLine())
                Dim sms As New DBSMS
                sms.OpenDB(folder & "sms.wpx")
                Dim sep As String = ChrW(1), part As String = ChrW(0)
                ' Key and value are split by ChrW(1), pairs by ChrW(0).
                Dim message As String = "uid" & sep & "m1" & part & "numbers" & sep & "123,456" & part & "text" & sep & "Hello"
                ' Before any credit is bought, send and query both return empty strings.
                Assert.Equal("", sms.DoMethod("send", message))
                Assert.Equal("", sms.DoMethod("query", "data=balance" & part & "newmsg"))

                ' Only the test buys messages; then each number sent uses one.
                Using client As New Net.WebClient
                    ' credit adds three messages to the account, and deliver queues one incoming
                    ' message from number 789.
                    client.UploadString(address & "credit?user=ann&password=pw", "3")
                    client.UploadString(address & "deliver?user=ann&password=pw", "789" & sep & "Hi back")
                End Using
                ' Each send answers with send_status and the message id plus a status code.
                Assert.Equal("send_status" & sep & "m1,1", sms.DoMethod("send", message))
                Assert.Equal("send_status" & sep & "m2,2", sms.DoMethod("send", message.Replace("m1", "m2")))
                ' Several query items are joined by ChrW(0) and their replies come back in the
                ' same order; a new message's fields are joined by #@#.
                Dim reply() As String = Split(sms.DoMethod("query", "data=balance" & part & "newmsg" & part & "send_status" & sep & "m1,m2,m3"), part)
                Assert.Equal("balance" & sep & "1", reply(0))
                Assert.StartsWith("newmsg" & sep & "789#@#Hi back#@#", reply(1))
                Assert.Equal("send_status" & sep & "m1,1" & sep & "m2,2", reply(2))
                ' A delivered message is not returned again: the reply's second part is the bare
                ' key.
                Assert.Equal("newmsg", Split(sms.DoMethod("query", "newmsg"), part)(1))

                ' The password is read afresh on each call, so a wrong one makes the server's
                ' reply empty.
                Common.SaveSettingEx(folder & "setting10_Ann.INI", "Setting", "Sync_Net_PWD", "wrong")
                Assert.Equal("", sms.DoMethod("query", "data=balance"))
                sms.CloseDB()
            Finally
                ' Killing the server in Finally stops it from outliving a failed assertion.
                server.Kill()
            End Try
        End Using
        contacts.CloseDB()
    End Sub

    <Fact>
    Public Sub NetworkDataFolderIsTheServerStandInFolderAndTakesImports()
        ' A host:port data folder is mapped to a local folder under LocalApplicationData, with the
        ' colon turned into an underscore.
        Dim port As Integer = New Random().Next(20000, 60000)
        Dim users As New DBDirect
        users.DataFolder = "127.0.0.1:" & port
        Dim expected As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WinPIM", "Server", "127.0.0.1_" & port)
        Try
            Assert.StartsWith(expected, users.DataFolder)
            users.CreateUser("Ann", 1287, "pw", False, "")
            Dim contacts As New DBContact
            contacts.OpenDB(users.DataFolder & "contacts.wpx")
            ' The second row's name is quoted because it holds a comma, and its group is empty;
            ' the last argument maps the CSV columns.
            contacts.ImportToServer(3, 1, Encoding.UTF8.GetBytes("Name,Mail,Group" & vbCrLf & "Ann Lee,ann@x.org,Friends" & vbCrLf & """Lee, Bo"",bo@x.org," & vbCrLf), "0,39,1,7,2,76")
            Dim friends As String = contacts.Query("select ROWID from main where Type=9 and FullName='Friends'")
            ' The first contact's Parent is the type 9 row created from its Group column, while
            ' the one without a group gets Parent 1.
            Assert.Equal("ann@x.org" & ChrW(1) & friends & ChrW(0) & "bo@x.org" & ChrW(1) & "1", contacts.Query("select EmailAddress,Parent from main where Type<>9 and FullName in ('Ann Lee','Lee, Bo') order by ROWID"))
            contacts.CloseDB()

            Dim calendar As New DBAppointment
            calendar.OpenDB(users.DataFolder & "calendar.wpx")
            Dim text As String = Nothing
            ' The UTF-8 byte order mark is read and dropped, leaving text that starts at BEGIN:
            ' with its non-ASCII subject intact.
            Common.detectTextEncoding(Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes("BEGIN:VCALENDAR" & vbCrLf & "BEGIN:VEVENT" & vbCrLf & "DTSTART:20260302T090000" & vbCrLf & "SUMMARY:Zürich" & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR")).ToArray(), text, 10000, True)
            Assert.StartsWith("BEGIN:", text)
            calendar.ImportToServer(2, Encoding.UTF8.GetBytes(text))
            Assert.Equal("Zürich", calendar.Query("select Subject from main where Type<>9"))
            calendar.CloseDB()
        Finally
            users.CloseDB()
            ' Deleted in Finally because this folder lives outside the test's temp folder.
            Directory.Delete(expected, True)
        End Try
    End Sub

    <Fact>
    Public Sub BirthdaysShowTheSignOfTheZodiacTheyFallIn()
        Dim contacts As New DBContact
        ' The sign comes after the given prefix; these dates test both sides of sign boundaries,
        ' Capricorn spans the year end, and an empty date yields an empty string without the
        ' prefix.
        Assert.Equal(", Taurus", contacts.GetXZ(New Date(1990, 5, 17), ", ", False))
        Assert.Equal(", Gemini", contacts.GetXZ(New Date(1990, 5, 21), ", ", False))
        Assert.Equal(", Capricorn", contacts.GetXZ(New Date(1990, 1, 19), ", ", False))
        Assert.Equal(", Capricorn", contacts.GetXZ(New Date(1990, 12, 22), ", ", False))
        Assert.Equal("", contacts.GetXZ(New Date, ", ", False))
    End Sub
End Class

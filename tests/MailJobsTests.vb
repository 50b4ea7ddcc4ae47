Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Windows.Forms
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>
''' The mail jobs through the main window's own handlers: writing and answering mail, the mail
''' list, send and receive with this machine's mail servers (.ci/mail-servers: POP3 10110, IMAP
''' 10143, SMTP 10025, user test), mail on the server, IMAP folders, the spam filter, the accounts
''' of the Options dialog, templates and mail to contacts.
''' </summary>
Public Class MailJobsTests

    ' The main window on the mail module (a ribbon tab: method_15 selects it, its change comes back to method_15).
    Private Shared Function Mail() As frmMain
        Dim main As frmMain = ProgramSession.Main()
        ' The language the start (method_46) sets; the tab change does nothing without one.
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(13))
        Return main
    End Function

    ' An account as the Options dialog's account editor writes it, on this machine's mail servers.
    Private Shared Sub Account(ByVal n As Integer, ByVal address As String, ByVal imap As Boolean)
        Dim values(,) As String = {{"From", "Test " & n}, {"Mail", address}, {"Type", If(imap, "1", "0")}, {"POP3", "127.0.0.1"}, {"POPPort", If(imap, "10143", "10110")},
            {"POPSSL", "0"}, {"Leave", "0"}, {"User", "test"}, {"PWD", Class5.StringEncode("secret")}, {"SMTP", "127.0.0.1"}, {"SMTPPort", "10025"}, {"SMTPSSL", "0"}, {"Deleted", ""}}
        For i As Integer = 0 To values.GetUpperBound(0)
            Class5.smethod_87("MailAccount" & n, values(i, 0), values(i, 1))
        Next
    End Sub

    ' A handler of the main window's or the server mail window's send and receive (the per-account
    ' menu item or the button as sender), waiting until the run ended.
    Private Shared Sub SendReceive(ByVal window As Form, ByVal handler As String, Optional ByVal sender As Object = Nothing)
        ProgramSession.Invoke(window, handler, sender, EventArgs.Empty)
        Dim until As Date = Now.AddSeconds(60)
        Do While My.Forms.FrmSendReceive.bBusy And Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ' A folder of the mail tree picked as its click does (the window is not shown, so no AfterSelect comes).
    Private Shared Sub ShowFolder(ByVal main As frmMain, ByVal key As String)
        main.tvMail.SelectedNode = main.tvMail.Nodes.Find(key, True)(0)
        ProgramSession.Invoke(main, "method_159", main.tvMail, New TreeViewEventArgs(main.tvMail.SelectedNode))
    End Sub

    ' The list item of a mail, selected and focused as a click leaves it.
    Private Shared Function Pick(ByVal main As frmMain, ByVal id As Integer) As ListViewItem
        ' The list's selection is read from its window (Mono has none before it is made).
        main.lvMail.Handle.ToInt32()
        Dim item As ListViewItem = main.lvMail.Items.Cast(Of ListViewItem)().First(Function(i) CInt(i.Tag) = id)
        For Each other As ListViewItem In main.lvMail.Items
            other.Selected = other Is item
        Next
        main.lvMail.FocusedItem = item
        Return item
    End Function

    ' A mail as received into a folder of account 1 (its address in the account column).
    Private Shared Function Received(ByVal folder As DBMail.MailFolder, ByVal from As String, ByVal subject As String, ByVal text As String) As Integer
        Dim body() As Byte = Encoding.UTF8.GetBytes("From: " & from & vbCrLf & "To: Test 1 <test@localhost>" & vbCrLf & "Subject: " & subject & vbCrLf &
            "Date: Tue, 15 Dec 2026 09:00:00 +0000" & vbCrLf & vbCrLf & text)
        Class5.dbmail_0.NewMail()
        Class5.dbmail_0.Group = Class5.dbmail_0.GetMailFolderPointer(folder)
        Class5.dbmail_0.ImportMailBody(body, False, "")
        Class5.dbmail_0.SetField(DBMail.EMailFields.mail_Account, "test@localhost")
        Class5.dbmail_0.SetField(DBMail.EMailFields.efUnRead, 1)
        Return Class5.dbmail_0.AddMail("", body)
    End Function

    ' The mail window the main window opened last.
    Private Shared Function LastMailWindow() As MailWindow
        Return Application.OpenForms.OfType(Of MailWindow)().Last()
    End Function

    <Fact>
    Public Sub Job09_NewMailGoesToTheOutboxAndReplyForwardMeetingAndOpenStartFromTheList()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        ProgramSession.Invoke(main, "Button_40_Activate", Nothing, EventArgs.Empty)
        Dim compose As MailWindow = LastMailWindow()
        compose.Value(DBMail.EMailFields.mail_To) = "bob@example.org"
        compose.Value(DBMail.EMailFields.Subject) = "Agenda"
        compose.Body.Text = "Points"
        Dim sent As Integer = compose.Send()
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Outbox)) & ChrW(1) & "test@localhost",
                     Class5.dbmail_0.Query("select Parent,Account from main where ROWID=" & sent))

        Dim original As Integer = Received(DBMail.MailFolder.Inbox, "Carol <carol@example.org>", "Plan", "Line one")
        ShowFolder(main, "inbox")
        Pick(main, original)
        ProgramSession.Invoke(main, "Button_7_Activate", Nothing, EventArgs.Empty)
        Assert.Equal("Re: Plan", LastMailWindow().Value(DBMail.EMailFields.Subject))
        Assert.Equal("Carol <carol@example.org>", LastMailWindow().Value(DBMail.EMailFields.mail_To))
        ProgramSession.Invoke(main, "Button_9_Activate", Nothing, EventArgs.Empty)
        Assert.Equal("Fw: Plan", LastMailWindow().Value(DBMail.EMailFields.Subject))
        ProgramSession.Invoke(main, "MenuItem_0_Activate", Nothing, EventArgs.Empty)
        Assert.Equal("Plan.eml", LastMailWindow().Attachments.Items(0))
        ProgramSession.Invoke(main, "mnuMailNewMeeting_Activate", Nothing, EventArgs.Empty)
        Assert.NotNull(LastMailWindow().MeetingStart)
        ProgramSession.Invoke(main, "mMailOpen_Click", Nothing, EventArgs.Empty)
        Assert.Contains("Line one", LastMailWindow().Body.Text)
        Assert.Equal("0", Class5.dbmail_0.Query("select UnRead from main where ROWID=" & original))
    End Sub

    <Fact>
    Public Sub Job11_SendAndReceiveSendsTheOutboxBySmtpAndBringsTheMailByPop3IntoTheInbox()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Dim subject As String = "Hello " & Guid.NewGuid().ToString("N")
        ProgramSession.Invoke(main, "Button_40_Activate", Nothing, EventArgs.Empty)
        Dim compose As MailWindow = LastMailWindow()
        compose.Value(DBMail.EMailFields.mail_To) = "test@localhost"
        compose.Value(DBMail.EMailFields.Subject) = subject
        compose.Body.Text = "First line"
        Dim sent As Integer = compose.Send()
        SendReceive(main, "Button_10_Activate")
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Sent)) & ChrW(1) & "0", Class5.dbmail_0.Query("select Parent,UnRead from main where ROWID=" & sent))

        SendReceive(main, "MenuItem_30_Activate")
        Dim id As String = Class5.dbmail_0.Query("select ROWID from main where Subject='" & subject & "' and Parent=" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Inbox))
        Assert.Equal("test@localhost" & ChrW(1) & "1", Class5.dbmail_0.Query("select Account,UnRead from main where ROWID=" & id))
        ShowFolder(main, "inbox")
        Assert.Contains(main.lvMail.Items.Cast(Of ListViewItem)(), Function(i) CStr(i.Tag) = id)
    End Sub

    <Fact>
    Public Sub Job11_Pop3sAccountAsksOnceAboutTheServerCertificateOnTheWindowThreadAndReceivesAfterOk()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Dim subject As String = "Secure " & Guid.NewGuid().ToString("N")
        SendToServer(main, subject)
        Class5.smethod_87("MailAccount1", "POPSSL", "1")
        Class5.smethod_87("MailAccount1", "POPPort", "10995")
        ' The server's self-signed certificate not trusted yet, as on a first run (OK puts it among the trusted roots).
        Dim roots As New X509Store(StoreName.Root, StoreLocation.CurrentUser)
        roots.Open(OpenFlags.ReadWrite)
        roots.RemoveRange(roots.Certificates.Find(X509FindType.FindBySubjectDistinguishedName, "CN=localhost", False))
        roots.Close()
        ' The question answered OK where it must be shown, on the window thread.
        Dim asked As Integer
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    Dim dialog As Form = Application.OpenForms.OfType(Of CertificateDialog)().FirstOrDefault(Function(f) f.Visible And Not f.InvokeRequired)
                                    If dialog Is Nothing Then Exit Sub
                                    asked += 1
                                    CType(dialog.AcceptButton, Button).PerformClick()
                                End Sub
        answer.Start()
        SendReceive(main, "MenuItem_30_Activate")
        SendReceive(main, "MenuItem_30_Activate")
        answer.Stop()
        Assert.Equal(1, asked)
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Inbox)), Class5.dbmail_0.Query("select Parent from main where Subject='" & subject & "' and Account='test@localhost' and Parent<>" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Sent)))
    End Sub

    <Fact>
    Public Sub Job10_MailIsMarkedReadAndUnreadFilteredByItsStateGivenACategoryAndDeletedFromTheList()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Dim unread As Integer = Received(DBMail.MailFolder.Inbox, "Ann <ann@example.org>", "Unread one", "text")
        Dim read As Integer = Received(DBMail.MailFolder.Inbox, "Ann <ann@example.org>", "Read one", "text")
        Class5.dbmail_0.Execute("update main set UnRead=0 where ROWID=" & read)
        ShowFolder(main, "inbox")
        Assert.Equal(DockStyle.Fill, main.lvMail.Dock)
        Assert.True(Pick(main, unread).Font.Bold)
        ProgramSession.Invoke(main, "mMailRead_Click", Nothing, EventArgs.Empty)
        Assert.Equal("0", Class5.dbmail_0.Query("select UnRead from main where ROWID=" & unread))
        Assert.False(Pick(main, unread).Font.Bold)
        ProgramSession.Invoke(main, "mMailUnRead_Click", Nothing, EventArgs.Empty)
        Assert.Equal("1", Class5.dbmail_0.Query("select UnRead from main where ROWID=" & unread))
        ' Shown in the reading pane (a click on the list), it is marked read when the mark-read time is up.
        main.UpdateMailButtons(unread, False)
        Assert.True(main.TimerMail.Enabled)
        ProgramSession.Invoke(main, "TimerMail_Tick", main.TimerMail, EventArgs.Empty)
        Assert.Equal("0", Class5.dbmail_0.Query("select UnRead from main where ROWID=" & unread))
        Class5.dbmail_0.Execute("update main set UnRead=1 where ROWID=" & unread)

        ' The filter of unread mail (its option in the filter tree, as its click sets it).
        Dim notRead As TreeNode = main.tvFilter.Nodes.Find("MailNotRead", True)(0)
        ProgramSession.Invoke(main, "method_174", notRead, True, False)
        ProgramSession.Invoke(main, "method_200", notRead)
        Dim shown As List(Of String) = main.lvMail.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)).ToList()
        Assert.Contains(CStr(unread), shown)
        Assert.DoesNotContain(CStr(read), shown)
        Dim all As TreeNode = main.tvFilter.Nodes.Find("MailAllMails", True)(0)
        ProgramSession.Invoke(main, "method_174", all, True, False)
        ProgramSession.Invoke(main, "method_200", all)
        Assert.Contains(main.lvMail.Items.Cast(Of ListViewItem)(), Function(i) CInt(i.Tag) = read)

        ' A category of the category menu.
        Class5.dbmail_0.AddCategories("Work")
        Pick(main, read)
        ProgramSession.Invoke(main, "CategoryMenu_Opening", main.CategoryMenu, New System.ComponentModel.CancelEventArgs)
        main.CategoryMenu.Items.Cast(Of ToolStripItem)().Last(Function(i) i.Text = "Work").PerformClick()
        Assert.Equal("," & Class5.dbmail_0.Query("select ROWID from Categories where Name='Work'") & ",", Class5.dbmail_0.Query("select Categories from main where ROWID=" & read))
        ' The menu's Choose: a new category typed in its dialog (beside Work, ticked) is stored by its id too.
        Dim home As String = "Home" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ProgramSession.Answer(Sub() ProgramSession.Invoke(main, "mCatN99_Click", Nothing, EventArgs.Empty),
                              Sub(dialog)
                                  dialog.Controls.OfType(Of TextBox)().First().Text = home
                                  dialog.DialogResult = DialogResult.OK
                              End Sub)
        Assert.Equal("," & Class5.dbmail_0.Query("select ROWID from Categories where Name='Work'") & "," & Class5.dbmail_0.Query("select ROWID from Categories where Name='" & home & "'") & ",",
                     Class5.dbmail_0.Query("select Categories from main where ROWID=" & read))

        ' Its properties (the list menu) show the source of the mail in the reading pane.
        main.UpdateMailButtons(read, False)
        Dim source As String = ""
        ProgramSession.Answer(Sub() ProgramSession.Invoke(main, "mMailProp_Click", Nothing, EventArgs.Empty),
                              Sub(dialog)
                                  source = CType(dialog, frmMailProp).txtInfo.Text
                                  dialog.Close()
                              End Sub)
        Assert.Contains("Subject: Read one", source)

        ' A new folder of the folder menu, named, stays in the tree when the tree is placed again.
        main.tvMail.SelectedNode = main.tvMail.Nodes("folder")
        ProgramSession.Invoke(main, "FolderCreate_Mail", Nothing, EventArgs.Empty)
        ProgramSession.Invoke(main, "tvMail_AfterLabelEdit", main.tvMail, New NodeLabelEditEventArgs(main.tvMail.SelectedNode, "Projects"))
        Dim folder As String = CStr(main.tvMail.SelectedNode.Tag)
        ProgramSession.Invoke(main, "method_204")
        Assert.Single(main.tvMail.Nodes.Find("C_" & folder, True))

        ' Deleting moves the mail to the deleted folder; there the folder's Empty takes it away.
        Class5.smethod_87("Setting", "RecycleConfirm", "0")
        Pick(main, read)
        ProgramSession.Invoke(main, "method_280")
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Deleted)), Class5.dbmail_0.Query("select Parent from main where ROWID=" & read))
        ShowFolder(main, "deleted")
        ProgramSession.Invoke(main, "mFolderEmpty_Click", Nothing, EventArgs.Empty)
        Assert.Equal("", Class5.dbmail_0.Query("select ROWID from main where length(DeletedTime)=0 and ROWID=" & read))
    End Sub
    ' The server folders of the IMAP test account and the seen state of its INBOX messages, as this machine's IMAP server has them.
    Private Shared Function ServerState(ByVal account As Integer, ByRef seen As Dictionary(Of String, Boolean)) As List(Of String)
        Dim client As New Rebex.Net.Imap
        Assert.True(DBMail.IMAPLogin(client, account))
        Dim folders As List(Of String) = client.GetFolderList().Cast(Of Rebex.Net.ImapFolder)().Select(Function(f) f.Name).ToList()
        client.SelectFolder("INBOX")
        seen = New Dictionary(Of String, Boolean)
        For Each message As Rebex.Net.ImapMessageInfo In client.GetMessageList(CType(10, Rebex.Net.ImapListFields))
            seen(message.UniqueId) = message.IsSeen
        Next
        client.Disconnect()
        Return folders
    End Function

    <Fact>
    Public Sub Job13_ImapAccountShowsItsServerFoldersReceivesIntoThemOnceSetsTheSeenFlagAndMakesFolders()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Account(2, "imap@localhost", True)
        ' The folders the account's IMAP folder list keeps (ShowFolders), then the tree as the Options dialog refreshes it.
        Class5.smethod_87("MailAccount2", "ShowFolders", "INBOX")
        main.ShowaMail(2, "")
        Assert.Equal("INBOX", main.tvMail.Nodes("folder_2").Nodes("folder_2\INBOX").Text)

        Dim subject As String = "Imap " & Guid.NewGuid().ToString("N")
        ProgramSession.Invoke(main, "Button_40_Activate", Nothing, EventArgs.Empty)
        LastMailWindow().Value(DBMail.EMailFields.mail_To) = "test@localhost"
        LastMailWindow().Value(DBMail.EMailFields.Subject) = subject
        LastMailWindow().Send()
        SendReceive(main, "MenuItem_1_Activate")
        Dim imapOnly As New Divelements.SandRibbon.MenuItem With {.Tag = "imap@localhost"}
        SendReceive(main, "Ribbon_OnMButtonClick", imapOnly)
        SendReceive(main, "Ribbon_OnMButtonClick", imapOnly)
        Dim folder As String = CStr(main.tvMail.Nodes.Find("folder_2\INBOX", True)(0).Tag)
        Dim rows() As String = Split(Class5.dbmail_0.Query("select ROWID,UID,Type,UnRead,Account from main where Parent=" & folder & " and Subject='" & subject & "'"), ChrW(0))
        Assert.Single(rows)
        Dim fields() As String = Split(rows(0), ChrW(1))
        Assert.Equal({"12", "1", "imap@localhost"}, fields.Skip(2).ToArray())

        ' Read in the reading pane until the mark-read time is up: the server's message gets its seen flag.
        ShowFolder(main, "folder_2\INBOX")
        Pick(main, CInt(fields(0)))
        main.UpdateMailButtons(CInt(fields(0)), False)
        ProgramSession.Invoke(main, "TimerMail_Tick", main.TimerMail, EventArgs.Empty)
        Dim seen As Dictionary(Of String, Boolean) = Nothing
        Dim until As Date = Now.AddSeconds(10)
        Do
            Threading.Thread.Sleep(100)
            ServerState(2, seen)
        Loop Until seen(fields(1)) Or Now > until
        Assert.True(seen(fields(1)))

        ' A new folder under the account, named in the tree, is made on the server.
        Dim name As String = "Projects" & Guid.NewGuid().ToString("N").Substring(0, 6)
        main.tvMail.SelectedNode = main.tvMail.Nodes("folder_2")
        ProgramSession.Invoke(main, "FolderCreate_Mail", Nothing, EventArgs.Empty)
        Dim made As TreeNode = main.tvMail.SelectedNode
        ProgramSession.Invoke(main, "tvMail_AfterLabelEdit", main.tvMail, New NodeLabelEditEventArgs(made, name))
        Assert.Equal("folder_2\" & name, made.Name)
        Assert.Contains(name, ServerState(2, seen))
        Class5.smethod_87("MailAccount2", "Deleted", "1")
    End Sub

    <Fact>
    Public Sub Job13_ImapSyncRefusedByTheServerListsNoMailToFetchNotThoseOfTheSyncBefore()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Account(2, "imap@localhost", True)
        Account(3, "imapwrong@localhost", True)
        Class5.smethod_87("MailAccount3", "PWD", Class5.StringEncode("bad"))
        SendToServer(main, "Listed " & Guid.NewGuid().ToString("N"))
        ' As the receive runs one account's folder after another: the first lists the new mail, the refused one lists none.
        Dim sync As New ImapMailSync
        Assert.True(sync.SyncMessages("INBOX", 2, Class5.dbmail_0.GetFolderId("INBOX", "", 2), True))
        Assert.NotEqual("", sync.GetEntries())
        Dim told As Boolean
        ProgramSession.Answer(Sub() Assert.False(sync.SyncMessages("", 3, 0, True)),
                              Sub(box)
                                  told = True
                                  box.Close()
                              End Sub)
        Assert.True(told, "the refused login is told")
        Assert.Equal("", sync.GetEntries())
        Class5.smethod_87("MailAccount2", "Deleted", "1")
        Class5.smethod_87("MailAccount3", "Deleted", "1")
    End Sub
    ' Sends mails with these subjects from account 1 to its own mailbox (new mail, then the send menu item).
    Private Shared Sub SendToServer(ByVal main As frmMain, ByVal ParamArray subjects() As String)
        For Each subject As String In subjects
            ProgramSession.Invoke(main, "Button_40_Activate", Nothing, EventArgs.Empty)
            LastMailWindow().Value(DBMail.EMailFields.mail_To) = "test@localhost"
            LastMailWindow().Value(DBMail.EMailFields.Subject) = subject
            LastMailWindow().Send()
        Next
        SendReceive(main, "MenuItem_1_Activate")
    End Sub

    ' The row of the server mail window's list with this subject (Nothing when not listed).
    Private Shared Function RemoteRow(ByVal remote As frmRemote, ByVal subject As String) As ListViewItem
        Return remote.lvItems.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.SubItems(2).Text = subject)
    End Function

    <Fact>
    Public Sub Job12_ServerMailIsListedThenReceivedOrDeletedOnTheServerAsMarked()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Class5.smethod_87("MailAccount1", "Leave", "1")
        Dim keep As String = "Keep " & Guid.NewGuid().ToString("N")
        Dim drop As String = "Drop " & Guid.NewGuid().ToString("N")
        SendToServer(main, keep, drop)

        ProgramSession.Invoke(main, "Button_12_Activate", Nothing, EventArgs.Empty)
        Dim remote As frmRemote = My.Forms.frmRemote
        Assert.Equal("Test 1 (test@localhost)", remote.iAccount.Text)
        SendReceive(remote, "iAll_Click", remote.iAll)
        Assert.Equal("33105", RemoteRow(remote, keep).Text)
        ' Marks: the one to receive (a copy stays on the server), the other to delete on the server.
        For Each item As ListViewItem In remote.lvItems.Items
            item.Selected = item Is RemoteRow(remote, keep)
        Next
        ProgramSession.Invoke(remote, "iReceive_Click", remote.iReceive, EventArgs.Empty)
        For Each item As ListViewItem In remote.lvItems.Items
            item.Selected = item Is RemoteRow(remote, drop)
        Next
        ProgramSession.Invoke(remote, "iDel_Click", remote.iDel, EventArgs.Empty)
        SendReceive(remote, "iRun_Click", remote.iRun)
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Inbox)), Class5.dbmail_0.Query("select Parent from main where Subject='" & keep & "' and Account='test@localhost' and Parent<>" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Sent)))

        ' Listed again: the received one is kept on the server as received, the other is gone.
        SendReceive(remote, "iAll_Click", remote.iAll)
        Assert.Equal("33107", RemoteRow(remote, keep).Text)
        Assert.Null(RemoteRow(remote, drop))
        remote.Close()
    End Sub
    <Fact>
    Public Sub Job15_SpamOptionsBlockASenderWhoseMailThenGoesToJunkAndMarkingAndTrustingSendersFromTheList()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Account(2, "boss@spam.biz", False)
        ' The spam options: filter on at level 2, a blocked domain.
        Using options As New frmSpam
            ProgramSession.Invoke(options, "frmSpam_Load", options, EventArgs.Empty)
            options.chkUseFilter.Checked = True
            options.optFilter(1).Checked = True
            options.lstBlack.Items.Add("spam.biz")
            ProgramSession.Invoke(options, "OK_Click", options.OK, EventArgs.Empty)
        End Using
        Assert.Equal("2", Class5.smethod_86("Mail", "Spam", ""))

        ' A mail from the blocked domain, received by account 1, goes to the junk folder.
        Dim subject As String = "Offer " & Guid.NewGuid().ToString("N")
        ProgramSession.Invoke(main, "Button_40_Activate", Nothing, EventArgs.Empty)
        LastMailWindow().From.Text = "Test 2 <boss@spam.biz>"
        LastMailWindow().Value(DBMail.EMailFields.mail_To) = "test@localhost"
        LastMailWindow().Value(DBMail.EMailFields.Subject) = subject
        LastMailWindow().Send()
        SendReceive(main, "MenuItem_1_Activate")
        Class5.smethod_87("MailAccount2", "Deleted", "1")
        SendReceive(main, "Ribbon_OnMButtonClick", New Divelements.SandRibbon.MenuItem With {.Tag = "test@localhost"})
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Junk)), Class5.dbmail_0.Query("select Parent from main where Subject='" & subject & "' and Account='test@localhost'"))

        ' From the list: a mail marked as spam moves to the junk folder; its sender made a trusted one.
        Dim listed As Integer = Received(DBMail.MailFolder.Inbox, "Dan <dan@example.net>", "Hi", "text")
        ShowFolder(main, "inbox")
        Pick(main, listed)
        ProgramSession.Invoke(main, "MenuItem_73_Activate", Nothing, EventArgs.Empty)
        Assert.Contains(",dan@example.net,", Class5.common_0.InfoDB.Query("select WhiteList from main where ROWID=4"))
        ProgramSession.Invoke(main, "Button_43_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Junk)), Class5.dbmail_0.Query("select Parent from main where ROWID=" & listed))
    End Sub
    <Fact>
    Public Sub Job16_OptionsListTheAccountsMakeOneTheDefaultSenderAndRegisterTheMailClientAndFileTypes()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Account(2, "imap@localhost", True)
        Dim options As New frmOption
        ProgramSession.Invoke(options, "frmOption_Load", options, EventArgs.Empty)
        Assert.Equal({"test@localhost", "imap@localhost"}, options.lvAccount.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())
        ' The IMAP account got its node in the mail tree.
        Assert.True(main.tvMail.Nodes.ContainsKey("folder_2"))

        ' The second account made the default: marked in the list, the sender a new mail starts with.
        options.lvAccount.Handle.ToInt32()
        options.lvAccount.Items(1).Focused = True
        ProgramSession.Invoke(options, "cmdDefault_Click", options.cmdDefault, EventArgs.Empty)
        Assert.Equal("Test 2 30201", options.lvAccount.Items(1).Text)
        ProgramSession.Invoke(main, "Button_40_Activate", Nothing, EventArgs.Empty)
        Assert.Equal("Test 2 <imap@localhost>", LastMailWindow().From.Text)
        LastMailWindow().Close()

        ' The program as the default mail client, with the file types ticked.
        options.chkDefaultMail.Checked = True
        For Each item As ListViewItem In options.lstAssocations.Items
            item.Checked = True
        Next
        ProgramSession.Invoke(options, "OK_Click", options.OK, EventArgs.Empty)
        Dim value As String = ""
        Assert.True(Class5.RegQueryString(&H80000002, "SOFTWARE\Clients\Mail", "", value))
        Assert.Equal("WinPIM", value)
        Assert.True(Class5.RegQueryString(&H80000000, "mailto\shell\open\command", "", value))
        Assert.Equal(Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " %1", value)
        Assert.True(Class5.RegQueryString(&H80000000, ".EML", "", value))
        Assert.Equal("WinPIM.File.eml", value)
        Class5.smethod_87("MailAccount2", "Deleted", "1")
        Class5.smethod_87("MailAccount2", "Default", "")
    End Sub
    ' A contact with an address, made with the contact module's new button and its window's Save; its row.
    Private Shared Function AddContact(ByVal main As frmMain, ByVal name As String, ByVal address As String) As ListViewItem
        ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
        Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
        w.Box(DBContact.ContactFields.FullName).Text = name
        w.Box(DBContact.ContactFields.e_EMail1Address).Text = address
        Dim item As ListViewItem = main.lvListView.Items("C_" & w.Save())
        w.Close()
        Return item
    End Function

    ' The entry of a ribbon menu (a popup or a menu item holding one menu) with this text.
    Private Shared Function RibbonItem(ByVal owner As Object, ByVal text As String) As Divelements.SandRibbon.MenuItem
        Return CType(owner.Items(0), Divelements.SandRibbon.Menu).Items.Cast(Of Divelements.SandRibbon.MenuItem)().First(Function(i) i.Text = text)
    End Function

    <Fact>
    Public Sub Job17_TemplateIsMadeInTheTemplateListAndMailsGoToOneOrTheSelectedContacts()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        ' A template made in the template list (its New), saved among the templates.
        ProgramSession.Invoke(main, "mMailModuleNew_Click", Nothing, EventArgs.Empty)
        Dim list As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Text = Language.GetString(10463))
        list.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text = Language.GetString(32011)).PerformClick()
        Dim template As MailWindow = LastMailWindow()
        Dim subject As String = "Invitation " & Guid.NewGuid().ToString("N")
        template.Value(DBMail.EMailFields.Subject) = subject
        template.Body.Text = "Dear guest"
        Dim templateId As Integer = template.Save()
        template.Close()
        list.Close()
        Assert.Equal(CStr(Class5.dbmail_0.GetModuleGroup()), Class5.dbmail_0.Query("select Parent from main where ROWID=" & templateId))

        ' In the contacts: a mail from the template to a contact, a mail to the contact, a mail to the selected contacts.
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(1))
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        main.lvListView.Handle.ToInt32()
        ProgramSession.Invoke(main, "RefreshContactList")
        Dim ann As ListViewItem = AddContact(main, "Ann Lee", "ann@example.org")
        Dim bob As ListViewItem = AddContact(main, "Bob Ray", "bob@example.org")
        Class5.dbcontact_0.SetPointer(CInt(Mid(ann.Name, 3)))
        ProgramSession.Invoke(main, "ContactItemMenu_Opening", main.ContactItemMenu, New System.ComponentModel.CancelEventArgs)
        main.mMailModule.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = subject).PerformClick()
        Assert.Equal("Ann Lee <ann@example.org>", LastMailWindow().Value(DBMail.EMailFields.mail_To))
        Assert.Equal("Dear guest", LastMailWindow().Body.Text)
        ' The same from the ribbon's contact menu; from the new mail button's menu of the mail module the mail goes to no one.
        ProgramSession.Invoke(main, "Popup_5_BeforePopup", main.Popup_5, Nothing)
        ProgramSession.Invoke(RibbonItem(main.MenuItem_23, subject), "PerformActivate")
        Assert.Equal("Ann Lee <ann@example.org>", LastMailWindow().Value(DBMail.EMailFields.mail_To))
        ProgramSession.Invoke(main, "method_15", CShort(13))
        ProgramSession.Invoke(main, "Popup_12_BeforePopup", main.Popup_12, Nothing)
        ProgramSession.Invoke(RibbonItem(main.Popup_12, subject), "PerformActivate")
        Assert.Equal(subject & "|", LastMailWindow().Value(DBMail.EMailFields.Subject) & "|" & LastMailWindow().Value(DBMail.EMailFields.mail_To))
        ProgramSession.Invoke(main, "method_15", CShort(1))
        ProgramSession.Invoke(main, "mMailEmpty_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Ann Lee <ann@example.org>", LastMailWindow().Value(DBMail.EMailFields.mail_To))
        ann.Selected = True
        bob.Selected = True
        ProgramSession.Invoke(main, "mMailSelect_Click", Nothing, EventArgs.Empty)
        Assert.Equal("Ann Lee <ann@example.org>; Bob Ray <bob@example.org>", LastMailWindow().Value(DBMail.EMailFields.mail_To))
    End Sub

    <Fact>
    Public Sub Job14_RuleIsMadeInTheRulesDialogAndAppliedToTheFolderFromTheRuleMenu()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        ' A folder of the user, made in the mail tree and named.
        main.tvMail.SelectedNode = main.tvMail.Nodes("folder")
        ProgramSession.Invoke(main, "FolderCreate_Mail", Nothing, EventArgs.Empty)
        Dim name As String = "Bills" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ProgramSession.Invoke(main, "tvMail_AfterLabelEdit", main.tvMail, New NodeLabelEditEventArgs(main.tvMail.SelectedNode, name))
        Dim folder As String = CStr(main.tvMail.SelectedNode.Tag)
        Dim marker As String = Guid.NewGuid().ToString("N")
        Dim bill As Integer = Received(DBMail.MailFolder.Inbox, "Shop <shop@example.org>", "Invoice " & marker, "text")
        Dim other As Integer = Received(DBMail.MailFolder.Inbox, "Ann <ann@example.org>", "Lunch", "text")

        ' The rules dialog: a new rule, the subject condition as its input box sets it, the move action to the folder picked in its folder menu.
        Dim dialog As New frmRule
        dialog.lvRule.Handle.ToInt32()
        ProgramSession.Invoke(dialog, "frmRule_Load", dialog, EventArgs.Empty)
        ProgramSession.Invoke(dialog, "cmdNew_Click", dialog.cmdNew, EventArgs.Empty)
        dialog.txtName.Text = "Rule " & marker
        dialog.lvCondition.Items("C_5").Tag = marker
        dialog.lvCondition.Items("C_5").Checked = True
        GetType(frmRule).GetField("popupItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(dialog, dialog.lvAction.Items("move"))
        ProgramSession.Invoke(dialog, "mMailFolder_Opening", dialog.mMailFolder, New System.ComponentModel.CancelEventArgs)
        dialog.mMailFolder.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = name).PerformClick()
        ProgramSession.Invoke(dialog, "cmdSave_Click", dialog.cmdSave, EventArgs.Empty)
        ProgramSession.Invoke(dialog, "frmRule_FormClosing", dialog, New FormClosingEventArgs(CloseReason.UserClosing, False))
        dialog.Dispose()

        ' Opened again, the dialog shows the stored rule with its condition and folder.
        dialog = New frmRule
        dialog.lvRule.Handle.ToInt32()
        ProgramSession.Invoke(dialog, "frmRule_Load", dialog, EventArgs.Empty)
        Dim row As ListViewItem = dialog.lvRule.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Rule " & marker)
        ProgramSession.Invoke(dialog, "ShowRule", row)
        Assert.Equal("Rule " & marker, dialog.txtName.Text)
        Assert.True(dialog.lvCondition.Items("C_5").Checked)
        Assert.True(dialog.lvAction.Items("move").Checked)
        dialog.Dispose()

        ' The rule menu of the inbox lists the rule; its item applies it (what the menu's confirmation runs).
        ShowFolder(main, "inbox")
        ProgramSession.Invoke(main, "Popup_17_BeforePopup", main.Popup_17, Nothing)
        Dim item As Divelements.SandRibbon.MenuItem = RibbonItem(main.Popup_17, "Rule " & marker)
        Assert.Contains(main.lvMail.Items.Cast(Of ListViewItem)(), Function(i) CInt(i.Tag) = bill)
        Class5.oMailRules.doRuleProcess(main.tvMail.SelectedNode.Tag, item.Tag)
        Assert.Equal(folder, Class5.dbmail_0.Query("select Parent from main where ROWID=" & bill))
        Assert.DoesNotContain(main.lvMail.Items.Cast(Of ListViewItem)(), Function(i) CInt(i.Tag) = bill)
        Assert.Equal(CStr(Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Inbox)), Class5.dbmail_0.Query("select Parent from main where ROWID=" & other))
    End Sub

    <Fact>
    Public Sub Job14_RuleConditionHoldingACommaIsShownWholeWhenTheRuleIsOpenedAgain()
        Mail()
        Dim name As String = "Rule " & Guid.NewGuid().ToString("N")
        Dim dialog As New frmRule
        dialog.lvRule.Handle.ToInt32()
        ProgramSession.Invoke(dialog, "frmRule_Load", dialog, EventArgs.Empty)
        ProgramSession.Invoke(dialog, "cmdNew_Click", dialog.cmdNew, EventArgs.Empty)
        dialog.txtName.Text = name
        dialog.lvCondition.Items("C_5").Tag = "Invoice, May"
        dialog.lvCondition.Items("C_5").Checked = True
        dialog.lvAction.Items("forward").Tag = "ann@example.org"
        dialog.lvAction.Items("forward").Checked = True
        ProgramSession.Invoke(dialog, "cmdSave_Click", dialog.cmdSave, EventArgs.Empty)
        ProgramSession.Invoke(dialog, "frmRule_FormClosing", dialog, New FormClosingEventArgs(CloseReason.UserClosing, False))
        dialog.Dispose()

        dialog = New frmRule
        dialog.lvRule.Handle.ToInt32()
        ProgramSession.Invoke(dialog, "frmRule_Load", dialog, EventArgs.Empty)
        ProgramSession.Invoke(dialog, "ShowRule", dialog.lvRule.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name))
        Assert.Equal("Invoice, May", CStr(dialog.lvCondition.Items("C_5").Tag))
        dialog.Dispose()
    End Sub

    <Fact>
    Public Sub Job14_RemovedRuleIsLeftOutOfTheDialogAndTheRuleMenuWhoseAllEntryListsTheRulesAfterIt()
        Dim main As frmMain = Mail()
        Dim n As Integer = 1
        Do While Class5.smethod_86("Mail", "Rule" & n, "") <> ""
            n += 1
        Loop
        ' A removed rule keeps its slot as "//" (the dialog's Remove), the rules after it stay.
        Class5.smethod_87("Mail", "Rule" & n, "//")
        Class5.smethod_87("Mail", "Rule" & (n + 1), "After" & vbTab & "5,x" & vbTab & "move,folder:5")
        Dim dialog As New frmRule
        ProgramSession.Invoke(dialog, "frmRule_Load", dialog, EventArgs.Empty)
        Dim listed As List(Of String) = dialog.lvRule.Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToList()
        dialog.Dispose()
        Assert.DoesNotContain("C_" & n, listed)
        Assert.Contains("C_" & (n + 1), listed)

        ProgramSession.Invoke(main, "Popup_17_BeforePopup", main.Popup_17, Nothing)
        Dim items As List(Of Divelements.SandRibbon.MenuItem) = CType(main.Popup_17.Items(0), Divelements.SandRibbon.Menu).Items.Cast(Of Divelements.SandRibbon.MenuItem)().ToList()
        Assert.Equal(CStr(n + 1), CStr(items.Last().Tag))
        Assert.Equal(items.Skip(1).Select(Function(i) CStr(i.Tag)), Split(CStr(items(0).Tag), ","))
    End Sub

    <Fact>
    Public Sub Job18_MergeTemplateIsMadeInWordListedInTheMergeMenusToMakeADocumentFromAndOpenedToEdit()
        Dim main As frmMain = ProgramSession.Main()
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(1))
        ' The documents the Word stand-in was asked to make or open.
        Dim documents As IList = CType(Type.GetType("Word.Documents, Com").GetField("List", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), IList)
        Dim count As Integer = documents.Count
        ProgramSession.Invoke(main, "MenuItem_10_Activate", Nothing, EventArgs.Empty)
        Assert.Equal(count + 1, documents.Count)
        Assert.Null(documents(count).Template)

        ' A template saved from Word in the data folder: listed in the ribbon's merge menu and the contact menu, each making a document from it.
        Dim name As String = "Letter" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim file As String = Class5.DataFolder & name & ".dot"
        IO.File.WriteAllText(file, "Dear")
        ProgramSession.Invoke(main, "Popup_4_BeforePopup", main.Popup_4, Nothing)
        ProgramSession.Invoke(RibbonItem(main.MenuItem_12, name), "PerformActivate")
        Assert.Equal(file, documents(documents.Count - 1).Template)
        ' The contact menu's Mail merge item shows with Word found by the start's check (its stand-in), the functions of missing components hidden.
        Dim check As System.ComponentModel.BackgroundWorker = ProgramSession.Invoke(main, "get_BackgroundWorker_0")
        Do While check.IsBusy
            Application.DoEvents()
        Loop
        Dim showAll As Boolean = Class5.bool_12
        Class5.bool_12 = False
        ProgramSession.Invoke(main, "ContactItemMenu_Opening", main.ContactItemMenu, New System.ComponentModel.CancelEventArgs)
        Class5.bool_12 = showAll
        Assert.True(main.mMailMerge.Available)
        count = documents.Count
        main.mTemplateMerge.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = name).PerformClick()
        Assert.Equal(count + 1, documents.Count)
        Assert.Equal(file, documents(count).Template)

        ' Edit: the template the file dialog picks is opened in Word.
        Class5.TemplateOpen(file)
        Assert.Equal(file, documents(documents.Count - 1).FullName)
        ' Without a template the merge menus are empty and off.
        IO.File.Delete(file)
        ProgramSession.Invoke(main, "Popup_4_BeforePopup", main.Popup_4, Nothing)
        Assert.False(main.MenuItem_12.Enabled)
        Assert.False(main.mTemplateMerge.Enabled)
    End Sub

    <Fact>
    Public Sub Job10_SearchBoxListsTheMailFoundAndSearchesAgainFromItsSearchNode()
        Dim main As frmMain = Mail()
        Account(1, "test@localhost", False)
        Dim found As Integer = Received(DBMail.MailFolder.Inbox, "Ann <ann@example.org>", "Zephyr plans", "text")
        ShowFolder(main, "inbox")
        ' Enter lists the mail found under the search node; Enter again, with that node selected, searches again.
        For Each round As Integer In {1, 2}
            Class5.textBox_0.Text = "zephyr"
            ProgramSession.Invoke(main, "comboBox_0_TextBoxKeyUp", Class5.textBox_0, New KeyEventArgs(Keys.Enter))
            Assert.Equal("search", main.tvMail.SelectedNode.Name)
            Assert.Contains(main.lvMail.Items.Cast(Of ListViewItem)(), Function(i) CInt(i.Tag) = found)
        Next
        Class5.textBox_0.Text = ""
        ProgramSession.Invoke(main, "SearchText_CheckEmpty", Class5.textBox_0, EventArgs.Empty)
    End Sub
End Class

Imports System.IO
Imports System.Windows.Forms
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>The jobs of the contact actions (dial, fax, SMS, web, map, share), the options, users,
''' sessions, the network server and the syncs, through the main window of the one program session.</summary>
Public Class SyncJobsTests

    ' The program's window, its user and data files taken up again (ProgramSession.Main).
    Private Shared Function Session() As frmMain
        Return ProgramSession.Main()
    End Function

    ' The check of the programs and devices the functions need, which the main window starts.
    Private Shared Sub WaitForTheComponentCheck(ByVal main As frmMain)
        Dim worker As System.ComponentModel.BackgroundWorker = ProgramSession.Invoke(main, "get_BackgroundWorker_0")
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
    End Sub

    <Fact>
    Public Sub DialingAContactPhoneDialsTheModemWithTheOutsideLineAndKeepsTheCallAsANote()
        Dim main As frmMain = Session()
        Dim id As Integer = AddContact(DBContact.ContactFields.FullName, "Dial Lee", DBContact.ContactFields.e_BizPhone, "555-0100")
        UserSetting("Program", "DialerOutLine", "0,")
        ProgramSession.Invoke(main, "mDialSP_Click", main.mDialSP, EventArgs.Empty)
        Assert.Equal("0,555-0100", Devices.Modem.Dialed.Last())
        Dim uid As String = Class5.dbcontact_0.Query("select UID from main where ROWID=" & id)
        Assert.Equal("555-0100", Class5.dbnote_0.Query("select Subject from main where Contacts='" & uid & "'"))
    End Sub

    <Fact>
    Public Sub FaxGoesToTheFaxServiceOrToWinFaxAsTheOptionsChoose()
        Dim main As frmMain = Session()
        AddContact(DBContact.ContactFields.FullName, "Fax Wu", DBContact.ContactFields.Company, "Acme", 30, "555-0199")
        For Each program As String In {"", "Symantec WinFax"}
            UserSetting("Program", "FaxProgram", program)
            Dim fax As New frmFax
            fax.txtNumber.Text = Class5.dbcontact_0.GetField(main.mFaxS.Tag)
            ProgramSession.Invoke(fax, "frmFax_Load", fax, EventArgs.Empty)
            fax.txtSubject.Text = "Offer"
            fax.txtFile.Text = "/tmp/offer.pdf"
            ProgramSession.Invoke(fax, "SendFax")
            fax.Dispose()
        Next
        Dim sent As FaxComEx.FaxDocument = FaxComEx.FaxDocument.Sent.Last()
        Assert.Equal("555-0199", sent.Recipients(1).FaxNumber)
        Assert.Equal("/tmp/offer.pdf", sent.Body)
        Assert.Equal("Offer", sent.Subject)
        Dim other As Global.WinFax.SDKSend = Global.WinFax.SDKSend.Sent.Last()
        Assert.Equal("555-0199", other.Number)
        Assert.Contains("Fax Wu", other.To)
        Assert.Equal("/tmp/offer.pdf", other.Attachments.Single())
    End Sub

    <Fact>
    Public Sub SmsToAContactAndToTheSelectedContactsGoesToThePaidWebSmsService()
        Dim main As frmMain = Session()
        Const Service As String = "http://127.0.0.1:8788/"
        Dim account As String = "sms" & Guid.NewGuid().ToString("N")
        UserSetting("Setting", "Sms_Net_Server", Service)
        UserSetting("Setting", "Sync_Net_User", account)
        UserSetting("Setting", "Sync_Net_PWD", Class5.StringEncode("pw"))
        Dim first As Integer = AddContact(DBContact.ContactFields.FullName, "Sam One", DBContact.ContactFields.e_MobilePhone, "13900000001", 43, "13900000011")
        Dim second As Integer = AddContact(DBContact.ContactFields.Company, "Two Ltd", DBContact.ContactFields.e_MobilePhone, "13900000002", 43, "13900000002")

        ' The selected contacts of the list: each mobile number once, a contact without name by its company.
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(1))
        ProgramSession.Invoke(main, "MenuItem_31_Activate", main, EventArgs.Empty)
        Assert.NotEqual(IntPtr.Zero, main.lvListView.Handle)
        For Each item As ListViewItem In main.lvListView.Items
            Dim id As Integer
            Class5.ParseItemId(item.Name, id)
            item.Selected = id = first Or id = second
        Next
        ProgramSession.Invoke(main, "mSMSSelect_Click", main.mSMSSelect, EventArgs.Empty)
        Assert.Equal("Sam One<13900000001>,Sam One<13900000011>,Two Ltd<13900000002>", CType(LastWindow().Value(1), String))
        LastWindow().Close()

        ' The current contact: its business and mobile numbers; sent while the account is unpaid, it waits in the outbox.
        Class5.dbcontact_0.SetPointer(first)
        Class5.dbcontact_0.SetField(DBContact.ContactFields.e_BizPhone, "010-1")
        ProgramSession.Invoke(main, "mGSMMsg_Click", main.mGSMMsg, EventArgs.Empty)
        Dim message As ItemWindow = LastWindow()
        Assert.Equal("Sam One<010-1>,Sam One<13900000001>", CType(message.Value(1), String))
        message.Value(2) = "Hello"
        ClickButton(message, 30421)
        Dim outbox As String = Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Outbox)
        Assert.Equal(outbox & ChrW(1) & "0", Class5.dbsms.Query("select Parent,Status from main where Message='Hello'"))

        ' Paid (the test's own call), the service sends it and it goes to Sent.
        Using client As New Net.WebClient
            client.UploadString(Service & "credit?user=" & account & "&password=pw", "5")
        End Using
        ProgramSession.Invoke(main, "mGSMMsg_Click", main.mGSMMsg, EventArgs.Empty)
        message = LastWindow()
        message.Value(2) = "Paid"
        ClickButton(message, 30421)
        Dim sent As String = Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Sent)
        Assert.Equal(sent & ChrW(1) & "1", Class5.dbsms.Query("select Parent,Status from main where Message='Paid'"))
        Assert.Contains("balance" & ChrW(1) & "3", Class5.dbsms.DoMethod("query", "data=balance"))
    End Sub

    <Fact>
    Public Sub OptionsKeepWhatTheDialogSavesForTheNextOpening()
        Dim main As frmMain = Session()
        WaitForTheComponentCheck(main)
        Dim options As New frmOption
        ProgramSession.Invoke(options, "frmOption_Load", options, EventArgs.Empty)
        options.chkTray.Checked = True
        options.chkClose.Checked = True
        options.txtOutLine.Text = "9,"
        options.cboFax.SelectedItem = "Symantec WinFax"
        options.cboFile(2).Text = "/usr/bin/browser"
        options.cboFirstDay.SelectedIndex = 2
        ProgramSession.Invoke(options, "OK_Click", options.OK, EventArgs.Empty)
        Assert.True(options.bool_0)
        options.Dispose()

        Dim again As New frmOption
        ProgramSession.Invoke(again, "frmOption_Load", again, EventArgs.Empty)
        Assert.True(again.chkTray.Checked)
        Assert.True(again.chkClose.Checked)
        Assert.Equal("9,", again.txtOutLine.Text)
        Assert.Equal("Symantec WinFax", again.cboFax.Text)
        Assert.Equal("/usr/bin/browser", again.cboFile(2).Text)
        Assert.Equal(2, again.cboFirstDay.SelectedIndex)
        Assert.Equal(3, CInt(Class5.WeekStartDay))
        ' With the font size box emptied, the font button opens the font dialog all the same.
        again.txtFontSize(1).Text = ""
        ProgramSession.Answer(Sub() ProgramSession.Invoke(again, "cmdFont_Click", again.cmdFont(1), EventArgs.Empty),
                              Sub(box) box.DialogResult = DialogResult.Cancel)
        Assert.True(Val(again.txtFontSize(1).Text) > 0)
        again.Dispose()
    End Sub

    ' The addresses the browser of the options gets when a job runs (a script that keeps them).
    Private Shared Function Browsed(ByVal job As Action) As String
        Dim log As String = Path.GetTempFileName()
        Dim browser As String = log & ".sh"
        File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & log & "'" & vbLf)
        Process.Start("chmod", "+x " & browser).WaitForExit()
        UserSetting("Program", "Browser", browser)
        job()
        For i As Integer = 1 To 100
            If File.ReadAllText(log) <> "" Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return File.ReadAllText(log).Trim()
    End Function

    <Fact>
    Public Sub WebPageOfAContactOpensInTheBrowserOfTheOptions()
        Dim main As frmMain = Session()
        AddContact(DBContact.ContactFields.FullName, "Web Ho", DBContact.ContactFields.e_CompWebPage, "www.acme.example")
        Assert.Equal("http://www.acme.example", Browsed(Sub() ProgramSession.Invoke(main, "mWWWS_Click", main.mWWWS, EventArgs.Empty)))
    End Sub

    <Fact>
    Public Sub MapOfAContactAddressSearchesTheAddressInItsOrder()
        Dim main As frmMain = Session()
        AddContact(DBContact.ContactFields.FullName, "Map Li", DBContact.ContactFields.Home_Street, "1 Main St", DBContact.ContactFields.Home_City, "Springfield",
                   DBContact.ContactFields.Home_State, "IL", DBContact.ContactFields.Home_PostalCode, "62701", DBContact.ContactFields.Home_Country, "USA")
        Dim url As String = Browsed(Sub() ProgramSession.Invoke(main, "MenuItem_53_Activate", main, EventArgs.Empty))
        Assert.Equal("1 Main St, Springfield, IL, 62701, USA", Uri.UnescapeDataString(Split(url, "query=")(1)))
    End Sub

    ' A field of the map of the selected contacts (MapForm), whose background lookup writes their
    ' points into the page's data script.
    Private Shared Function MapField(ByVal map As MapForm, ByVal name As String) As Object
        Return GetType(MapForm).GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(map)
    End Function

    <Fact>
    Public Sub MapOfTheSelectedContactsWritesTheirPointsAsNumbersAndLeavesAClosedWindowAlone()
        Session()
        Dim city As String = "Springfield " & Guid.NewGuid().ToString("N")
        Dim id As Integer = AddContact(DBContact.ContactFields.FullName, "Map Lo", DBContact.ContactFields.Home_City, city)
        Dim map As New MapForm
        GetType(MapForm).GetField("HashQuery", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(map, CStr(id))
        Dim cache As DBDirect = MapField(map, "DirectQuery")
        cache.OpenDB(Path.Combine(Path.GetTempPath(), "map" & Guid.NewGuid().ToString("N") & ".wpx"))
        cache.Execute("CREATE TABLE IF NOT EXISTS Map (Value TEXT, x TEXT, y TEXT)")
        ' The geocoder once answered a longitude and no number for the latitude.
        cache.Execute("insert into Map (Value,x,y) values ('" & ProgramSession.Invoke(map, "GetCRC32", city, True) & "','116.404','none')")
        ProgramSession.Invoke(map, "bgGetData_DoWork", map, New System.ComponentModel.DoWorkEventArgs(Nothing))
        Dim script As String = File.ReadAllText(MapField(map, "FileData"))
        Dim point As Newtonsoft.Json.Linq.JToken = Newtonsoft.Json.Linq.JObject.Parse(script.Substring(script.IndexOf("{")))("data")(0)
        Assert.Equal(116.404, CDbl(point(0)))
        Assert.Equal(Newtonsoft.Json.Linq.JTokenType.Float, point(1).Type)

        ' Closed while the lookup runs: the close cancels it, and its end leaves the closed window alone.
        Dim worker As System.ComponentModel.BackgroundWorker = ProgramSession.Invoke(map, "get_bgGetData")
        worker.WorkerSupportsCancellation = True
        worker.CancelAsync()
        cache.CloseDB()
        map.Dispose()
        ProgramSession.Invoke(map, "bgGetData_RunWorkerCompleted", worker, New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, Nothing, False))
    End Sub

    <Fact>
    Public Sub WebSiteOpensInTheBrowserAndTheNewsComeFromTheNewsService()
        Dim main As frmMain = Session()
        Assert.Equal("http://www.vendor.example", Browsed(Sub() ProgramSession.Invoke(main, "MenuItem_33_Activate", main, EventArgs.Empty)))
        Class5.smethod_2("WinPIM", "Setting", "NewsUrl", "http://127.0.0.1:8787/news.xml")
        ProgramSession.Invoke(main, "method_377")
        Assert.Contains("<Document lang=""eng"">", Class5.smethod_86("Setting", "News", ""))
    End Sub

    <Fact>
    Public Sub NoteIsSharedAndForwardedByAMailThatCarriesIt()
        Dim main As frmMain = Session()
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(11))
        Class5.dbnote_0.NewNote()
        Class5.dbnote_0.SetField(DBNote.NoteFields.Subject, "Shared note")
        Dim id As Integer = Class5.dbnote_0.AddNote("The note's text")
        Class5.dbnote_0.NewNote()
        Dim other As Integer = Class5.dbnote_0.AddNote("Another text")
        ' The note's folder (the standard one) picked in the tree lists it.
        main.tvInfo.SelectedNode = main.tvInfo.Nodes.Find("C_1", True).Single()
        ProgramSession.Invoke(main, "MenuItem_31_Activate", main, EventArgs.Empty)
        Assert.NotEqual(IntPtr.Zero, main.lvInfo.Handle)
        main.lvInfo.FocusedItem = main.lvInfo.Items("C_" & id)
        ' From the list (the reading pane off): the focused note goes as its file.
        main.Button_47.Checked = False
        For Each button As String In {"Button_33_Activate", "Button_37_Activate"}
            ProgramSession.Invoke(main, button, main, EventArgs.Empty)
            Dim mail As MailWindow = LastWindow(Of MailWindow)()
            Assert.Equal("note" & id & ".mht", mail.Attachments.Items(0))
            Assert.Equal("The note's text", File.ReadAllText(Path.Combine(Path.GetTempPath(), "note" & id & ".mht")))
            mail.Close()
        Next
        main.Button_47.Checked = True
        ' With the reading pane on (another note shown by the keys), a click on the row shows the note there and Forward sends it.
        main.lvInfo.FocusedItem = main.lvInfo.Items("C_" & other)
        ProgramSession.Invoke(main, "method_131", main.lvInfo, New KeyEventArgs(Keys.Down))
        main.lvInfo.FocusedItem = main.lvInfo.Items("C_" & id)
        Dim p As Drawing.Point = main.lvInfo.FocusedItem.Bounds.Location + New Drawing.Size(3, 3)
        ProgramSession.Invoke(main, "lvInfo_MouseUp", main.lvInfo, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        ProgramSession.Invoke(main, "Button_37_Activate", main, EventArgs.Empty)
        Assert.Equal(Path.GetFileName(Class5.dbmail_0.BindFile), LastWindow(Of MailWindow)().Attachments.Items(0))
        Assert.Contains("The note's text", File.ReadAllText(Class5.dbmail_0.BindFile))
        LastWindow(Of MailWindow)().Close()
        ' The share chunk stands on the mail tab too, without the notes' Forward.
        ProgramSession.Invoke(main, "method_15", CShort(13))
        Assert.Contains(main.RibbonChunk_12, main.TabMail.Chunks.Cast(Of Object)())
        Assert.False(main.Button_37.Visible)
    End Sub
    ' A new data folder of another user with a contact of its own (the other computer's data).
    Private Shared Function OtherDataFolder(ByVal user As String, ByVal password As String, ByVal contact As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "pimother" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(folder)
        Dim users As New DBDirect
        users.DataFolder = folder
        users.CreateUser(user, 5 * 256 + 255, password, False, "")
        users.CloseDB()
        Dim contacts As New DBContact
        contacts.OpenDB(folder & "contacts.wpx")
        contacts.Login(user, password, "")
        contacts.NewContact()
        contacts.SetField(DBContact.ContactFields.FullName, contact)
        contacts.AddContact()
        contacts.CloseDB()
        Return folder
    End Function

    ' A sync the main window's worker runs, as the menu starts it after its dialog.
    Private Shared Sub RunSync(ByVal main As frmMain, ByVal kind As String, Optional ByVal command As String = "")
        Dim worker As System.ComponentModel.BackgroundWorker = ProgramSession.Invoke(main, "get_BackgroundWorker_1")
        Dim failure As Exception = Nothing
        Dim completed As System.ComponentModel.RunWorkerCompletedEventHandler = Sub(sender, e) failure = e.Error
        AddHandler worker.RunWorkerCompleted, completed
        ' The worker reports to this thread's window messages, as to the program's (not to the test runner's threads).
        Dim runner As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        If command = "" Then worker.RunWorkerAsync(kind) Else ProgramSession.Invoke(main, command, main, EventArgs.Empty)
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
        Application.DoEvents()
        RemoveHandler worker.RunWorkerCompleted, completed
        Threading.SynchronizationContext.SetSynchronizationContext(runner)
        If failure IsNot Nothing Then Throw New Exception(kind & " sync", failure)
    End Sub

    <Fact>
    Public Sub FolderSyncBringsTheOtherDataFolderItemsHereAndOursThere()
        Dim name As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim other As String = OtherDataFolder("bob", "pw2", "There " & name)
        Dim main As frmMain = Session()
        AddContact(DBContact.ContactFields.FullName, "Here " & name)
        Dim dialog As New frmFolderSync
        ProgramSession.Invoke(dialog, "frmFolderSync_Load", dialog, EventArgs.Empty)
        dialog.cboPath.Items.Add(other)
        dialog.cboPath.Text = other
        Assert.Equal("bob", dialog.cboUser.Text)
        dialog.txtPass.Text = "pw2"
        ProgramSession.Invoke(dialog, "cmdStart_Click", dialog.cmdStart, EventArgs.Empty)
        Assert.True(dialog.bolOK)
        dialog.Dispose()
        RunSync(main, "folder")
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='There " & name & "'"))
        Dim there As New DBContact
        there.OpenDB(other & "contacts.wpx")
        Assert.Equal("1", there.Query("select count(*) from main where FullName='Here " & name & "'"))
        there.CloseDB()
    End Sub

    ' A contact's company changed through the library, as its window saves it.
    Private Shared Sub ChangeCompany(ByVal contacts As DBContact, ByVal name As String, ByVal company As String)
        contacts.SetPointer(CInt(contacts.Query("select ROWID from main where FullName='" & name & "'")))
        contacts.SetField(DBContact.ContactFields.Company, company)
        contacts.Update()
    End Sub

    <Fact>
    Public Sub FolderSyncKeepsTheLaterChangeOfAnItemChangedInBothFolders()
        Dim name As String = "Both " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim other As String = OtherDataFolder("cy", "pw3", name)
        Dim main As frmMain = Session()
        UserSetting("SyncFolder", "Sync_Folder", other)
        UserSetting("SyncFolder", "Sync_Items", "1")
        RunSync(main, "folder")
        ' Changed there, then here a second later: here's change wins in both folders.
        Dim there As New DBContact
        there.OpenDB(other & "contacts.wpx")
        there.Login("cy", "pw3", "")
        ChangeCompany(there, name, "There Ltd")
        Threading.Thread.Sleep(1100)
        Dim here As New DBContact
        here.OpenDB(ProgramSession.Folder & "contacts.wpx")
        here.Login(ProgramSession.User, ProgramSession.Password, "")
        ChangeCompany(here, name, "Here Ltd")
        here.CloseDB()
        Session()
        RunSync(main, "folder")
        Assert.Equal("Here Ltd", Class5.dbcontact_0.Query("select CompanyName from main where FullName='" & name & "'"))
        Assert.Equal("Here Ltd", there.Query("select CompanyName from main where FullName='" & name & "'"))
        there.CloseDB()
    End Sub

    ' Outlook's contacts. Its stand-in keeps its store in the user's folder from run to run: the
    ' session starts with an empty one, as with a new Outlook profile.
    Private Shared outlookStarted As Boolean
    Private Shared Function OutlookContacts() As Outlook.Items
        If Not outlookStarted Then File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "OutlookStandIn.xml"))
        outlookStarted = True
        Return New Outlook.Application().GetNamespace("MAPI").Folders(1).Folders(2).Items
    End Function

    <Fact>
    Public Sub OutlookSyncBringsOutlookContactsHereAndOursToOutlook()
        Dim main As frmMain = Session()
        Dim name As String = "Ol" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim contacts As Outlook.Items = OutlookContacts()
        Dim theirs As Outlook.ContactItem = contacts.Add()
        theirs.FirstName = "Ann"
        theirs.LastName = name
        theirs.Save()
        AddContact(DBContact.ContactFields.FullName, "Bea " & name)
        Dim dialog As New frmOutlookSync
        ProgramSession.Invoke(dialog, "frmOutlookSync_Load", dialog, EventArgs.Empty)
        Assert.Equal("Personal Folders", dialog.cboOutlook.Text)
        For i As Integer = 0 To 3
            dialog.lstItem.Items(i).Checked = i = 0
        Next
        dialog.optSync.Checked = True
        dialog.optAll.Checked = True
        ProgramSession.Invoke(dialog, "cmdStart_Click", dialog.cmdStart, EventArgs.Empty)
        Assert.True(dialog.bOK)
        dialog.Dispose()
        ' A sync of all items takes Outlook's new items; the next, of the changes since, sends ours.
        RunSync(main, "outlook")
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='Ann " & name & "'"))
        RunSync(main, "outlook")
        Dim ours As Integer
        For i As Integer = 1 To contacts.Count
            If CType(contacts(i), Outlook.ContactItem).LastName = name AndAlso contacts(i).FirstName = "Bea" Then ours += 1
        Next
        Assert.Equal(1, ours)
    End Sub
    <Fact>
    Public Sub OutlookSyncOneWayTakesNothingBackAndAnItemDeletedInOutlookGoesFromHere()
        Dim main As frmMain = Session()
        Dim name As String = "Ow" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim contacts As Outlook.Items = OutlookContacts()
        Dim theirs As Outlook.ContactItem = contacts.Add()
        theirs.FirstName = "Out"
        theirs.LastName = name
        theirs.Save()
        AddContact(DBContact.ContactFields.FullName, "Mine " & name)
        UserSetting("SyncOutlook", "SyncItem", "1")
        UserSetting("SyncOutlook", "LastSync", "")
        ' From the program to Outlook: ours goes there, Outlook's stays there.
        UserSetting("SyncOutlook", "SyncAction", "2")
        RunSync(main, "outlook")
        RunSync(main, "outlook")
        Assert.Equal("0", Class5.dbcontact_0.Query("select count(*) from main where FullName='Out " & name & "'"))
        Dim mine As Outlook.ContactItem = Nothing
        For i As Integer = 1 To contacts.Count
            If CType(contacts(i), Outlook.ContactItem).LastName = name AndAlso contacts(i).FirstName = "Mine" Then mine = contacts(i)
        Next
        Assert.NotNull(mine)
        ' From Outlook: the item deleted there goes from here, and Outlook's comes in.
        mine.Delete()
        UserSetting("SyncOutlook", "SyncAction", "1")
        RunSync(main, "outlook")
        Assert.Equal("0", Class5.dbcontact_0.Query("select count(*) from main where FullName='Mine " & name & "' and DeletedTime=''"))
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='Out " & name & "'"))
    End Sub

    <Fact>
    Public Sub OutlookSyncAskedWithTheFolderSyncStartsTheFolderSyncOnceAtItsEnd()
        Dim name As String = "Of" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim other As String = OtherDataFolder("dee", "pw4", name)
        Dim main As frmMain = Session()
        OutlookContacts()
        UserSetting("SyncFolder", "Sync_Folder", other)
        UserSetting("SyncFolder", "Sync_Items", "1")
        UserSetting("SyncFolder", "Sync_Auto", "0")
        UserSetting("SyncOutlook", "Sync_Auto", "1")
        UserSetting("SyncOutlook", "SyncItem", "3")
        Dim folderSync As cFolderSync = ProgramSession.Invoke(main, "get_CFolderSync_0")
        Dim runs As Integer
        Dim counted As cFolderSync.ProgressEventHandler = Sub(percent, message) If percent = 31 Then runs += 1
        AddHandler folderSync.Progress, counted
        Try
            ' Contacts and calendar with Outlook, then the folder sync once, handed on at the Outlook sync's end.
            RunSync(main, "outlookfolder")
            Assert.Equal(1, runs)
            RunSync(main, "outlook")
            Assert.Equal(1, runs)
        Finally
            RemoveHandler folderSync.Progress, counted
        End Try
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='" & name & "'"))
    End Sub

    ' What the web sync service answers another device of the account that posts these items.
    Private Shared Function WebSyncService(ByVal account As String, ByVal ParamArray contacts() As String) As String
        Dim request As String = "<sync user=""" & account & """ password=""pw"" kind=""contacts.wpx"" since=""0"">"
        For Each contact As String In contacts
            request &= "<item uid=""" & Guid.NewGuid().ToString("N") & """ changed=""2026-12-15 08:00:00"" folder=""""><f n=""FullName"">" & contact & "</f></item>"
        Next
        Using client As New Net.WebClient
            Return client.UploadString("http://127.0.0.1:8786/sync", request & "</sync>")
        End Using
    End Function

    ' The web sync options of a new account (nothing taken from the service yet).
    Private Shared Sub WebAccount(ByVal account As String, ByVal password As String)
        UserSetting("Setting", "Sync_Net_Server", "http://127.0.0.1:8786/")
        UserSetting("Setting", "Sync_Net_User", account)
        UserSetting("Setting", "Sync_Net_PWD", Class5.StringEncode(password))
        UserSetting("Setting", "Sync_Net_Rev0", "0")
        UserSetting("Setting", "Sync_Net_Time0", "")
    End Sub

    <Fact>
    Public Sub WebSyncBringsTheAccountItemsFromTheServiceAndSendsOurs()
        Dim main As frmMain = Session()
        Dim account As String = "web" & Guid.NewGuid().ToString("N")
        WebAccount(account, "pw")
        WebSyncService(account, "There " & account)
        AddContact(DBContact.ContactFields.FullName, "Here " & account)
        RunSync(main, "web", "Button_49_Activate")
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='There " & account & "'"))
        Assert.Contains("Here " & account, WebSyncService(account))
        ' The web account page of the account.
        Assert.Equal("http://www.organizer.example?name=" & account, Browsed(Sub() ProgramSession.Invoke(main, "Button_48_Activate", main, EventArgs.Empty)))
    End Sub
    <Fact>
    Public Sub WebSyncWithAWrongPasswordTakesNothingAndTheRightOneCatchesUp()
        Dim main As frmMain = Session()
        Dim account As String = "web" & Guid.NewGuid().ToString("N")
        WebSyncService(account, "Early " & account)
        WebAccount(account, "wrong")
        RunSync(main, "web", "Button_49_Activate")
        Assert.Equal("0", Class5.dbcontact_0.Query("select count(*) from main where FullName='Early " & account & "'"))
        UserSetting("Setting", "Sync_Net_PWD", Class5.StringEncode("pw"))
        RunSync(main, "web", "Button_49_Activate")
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='Early " & account & "'"))
    End Sub

    ' The CalDAV/CardDAV server .ci/dav-server starts (radicale), with its user's calendar and address book.
    Private Const Dav As String = "http://127.0.0.1:10232/dav/"

    ' A request to the DAV server as another device of the user makes it.
    Private Shared Function DavRequest(ByVal method As String, ByVal url As String, Optional ByVal body As String = "", Optional ByVal type As String = "") As String
        Using client As New Net.WebClient
            client.Credentials = New Net.NetworkCredential("dav", "secret")
            client.Encoding = Text.Encoding.UTF8
            If type <> "" Then client.Headers(Net.HttpRequestHeader.ContentType) = type
            Return If(method = "GET", client.DownloadString(url), client.UploadString(url, method, body))
        End Using
    End Function

    ' An account added through the cloud accounts' dialog.
    Private Shared Sub AddCloudAccount(ByVal type As Integer, ByVal url As String, ByVal calendar As Boolean, ByVal contacts As Boolean)
        ' Shown (not modal), as its boxes count only while visible.
        Dim account As New CloudAccountForm
        account.Show()
        account.CboType.SelectedIndex = type
        account.TxtUser.Text = "dav"
        account.txtPwd.Text = "secret"
        account.TxtUrl.Text = url
        account.ChkCalendar.Checked = calendar
        account.ChkContacts.Checked = contacts
        ProgramSession.Invoke(account, "CmdOk_Click", account.CmdOk, EventArgs.Empty)
        account.Dispose()
    End Sub

    ' An event and a card another device puts on the DAV server (again: changed).
    Private Shared Sub PutOnDav(ByVal uid As String, ByVal summary As String, ByVal fullName As String)
        DavRequest("PUT", Dav & "calendar/" & uid & ".ics", "BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "PRODID:-//test//EN" & vbCrLf & "BEGIN:VEVENT" & vbCrLf & "UID:" & uid & vbCrLf &
            "DTSTAMP:20261215T080000Z" & vbCrLf & "DTSTART:20261220T090000Z" & vbCrLf & "DTEND:20261220T100000Z" & vbCrLf & "SUMMARY:" & summary & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR" & vbCrLf, "text/calendar")
        DavRequest("PUT", Dav & "contacts/" & uid & ".vcf", "BEGIN:VCARD" & vbCrLf & "VERSION:3.0" & vbCrLf & "UID:" & uid & vbCrLf & "FN:" & fullName & vbCrLf & "N:" & fullName & ";;;;" & vbCrLf & "END:VCARD" & vbCrLf, "text/vcard")
    End Sub

    ' A CalDAV account for the calendar and a CardDAV one for the contacts, at the addresses typed
    ' in the account dialog (once for the session: another pair would link the same items again).
    Private Shared Sub DavAccounts()
        If Class5.smethod_86("SyncCloud", "MailAccount1User", "") <> "" Then Return
        ' The server keeps what earlier runs sent there: each session starts with it empty.
        For Each collection As String In {"calendar/", "contacts/"}
            Using client As New Net.WebClient
                client.Credentials = New Net.NetworkCredential("dav", "secret")
                client.Headers("Depth") = "1"
                For Each href As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(client.UploadString(Dav & collection, "PROPFIND", ""), "<href>([^<]+\.(?:ics|vcf))</href>")
                    DavRequest("DELETE", "http://127.0.0.1:10232" & href.Groups(1).Value)
                Next
            End Using
        Next
        AddCloudAccount(5, Dav & "calendar/", True, False)
        AddCloudAccount(4, Dav & "contacts/", False, True)
    End Sub

    Private Shared Function Count(ByVal db As DBDirect, ByVal field As String, ByVal value As String) As String
        Return db.Query("select count(*) from main where " & field & "='" & value & "' and ifnull(DeletedTime,'')=''")
    End Function

    <Fact>
    Public Sub CloudSyncBringsTheServerCalendarAndContactsHereAndSendsOurs()
        Dim main As frmMain = Session()
        Dim name As String = "Dav" & Guid.NewGuid().ToString("N").Substring(0, 8)
        DavAccounts()
        PutOnDav(name, "Event there " & name, "Card There " & name)
        ' A card with a company alone, as a contact with no name goes up from here.
        DavRequest("PUT", Dav & "contacts/" & name & "c.vcf", "BEGIN:VCARD" & vbCrLf & "VERSION:3.0" & vbCrLf & "UID:" & name & "c" & vbCrLf & "FN:" & vbCrLf & "N:;;;;" & vbCrLf & "ORG:Firm " & name & vbCrLf & "END:VCARD" & vbCrLf, "text/vcard")
        AddContact(DBContact.ContactFields.FullName, "Card Here " & name)
        AddAppointment("Event here " & name, #12/21/2026 9:00:00 AM#)
        Dim dialog As New frmCloudSync
        ProgramSession.Invoke(dialog, "frmCloudSync_Load", dialog, EventArgs.Empty)
        ProgramSession.Invoke(dialog, "cmdStart_Click", dialog.cmdStart, EventArgs.Empty)
        Assert.True(dialog.bStart)
        dialog.Dispose()
        RunSync(main, "cloud")

        Assert.Equal("1", Count(Class5.dbappointment_0, "Subject", "Event there " & name))
        Assert.Equal("1", Count(Class5.dbcontact_0, "FullName", "Card There " & name))
        Assert.Contains("Event here " & name, DavRequest("GET", Dav & "calendar/"))
        Assert.Contains("Card Here " & name, DavRequest("GET", Dav & "contacts/"))
        ' A recurring event with a place and a note, and a card with a grouped mail and a home address, come with each field in its place.
        DavRequest("PUT", Dav & "calendar/" & name & "r.ics", "BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "PRODID:-//test//EN" & vbCrLf & "BEGIN:VEVENT" & vbCrLf & "UID:" & name & "r" & vbCrLf & "DTSTAMP:20261215T080000Z" & vbCrLf &
            "DTSTART:20261221T090000Z" & vbCrLf & "DTEND:20261221T100000Z" & vbCrLf & "RRULE:FREQ=WEEKLY;INTERVAL=2;BYDAY=MO" & vbCrLf & "SUMMARY:Weekly " & name & vbCrLf & "LOCATION:Room 4" & vbCrLf & "DESCRIPTION:Agenda" & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR" & vbCrLf, "text/calendar")
        DavRequest("PUT", Dav & "contacts/" & name & "p.vcf", "BEGIN:VCARD" & vbCrLf & "VERSION:3.0" & vbCrLf & "UID:" & name & "p" & vbCrLf & "FN:Grouped " & name & vbCrLf & "N:" & name & ";Grouped;;;" & vbCrLf &
            "item1.EMAIL;TYPE=INTERNET:grouped@dav.example" & vbCrLf & "ADR;TYPE=home:;;1 Main St;Town;;12345;Land" & vbCrLf & "END:VCARD" & vbCrLf, "text/vcard")
        RunSync(main, "cloud")
        Assert.Equal("Room 4|Agenda|2|1", Class5.dbappointment_0.Query("select Location||'|'||Body||'|'||Interval||'|'||DayOfWeekMask from main where Subject='Weekly " & name & "'"))
        Assert.Equal("grouped@dav.example|1 Main St", Class5.dbcontact_0.Query("select EmailAddress||'|'||HomeAddress from main where FullName='Grouped " & name & "'"))
    End Sub

    ' An appointment added here, with its fields by number of the calendar file's layout.
    Private Shared Sub AddAppointment(ByVal subject As String, ByVal start As Date, ByVal ParamArray fields() As Object)
        Class5.dbappointment_0.NewAppointment()
        Class5.dbappointment_0.SetField(DBAppointment.AppointmentFields.Subject, subject)
        Class5.dbappointment_0.SetField(DBAppointment.AppointmentFields.StartDate, start)
        Class5.dbappointment_0.SetField(DBAppointment.AppointmentFields.EndDate, start.AddHours(1))
        For i As Integer = 0 To fields.Length - 1 Step 2
            Class5.dbappointment_0.SetField(fields(i), fields(i + 1))
        Next
        Class5.dbappointment_0.AddAppointment()
    End Sub

    ' The event of the server's calendar with this summary, as the server keeps it.
    Private Shared Function OnDav(ByVal summary As String) As String
        Return Split(DavRequest("GET", Dav & "calendar/"), "BEGIN:VEVENT").Single(Function(e) e.Contains("SUMMARY:" & summary & vbCrLf))
    End Function

    <Fact>
    Public Sub CloudSyncSendsOurRepeatingEventOnItsWeekdayAndKeepsAnEventTheServerRefused()
        Dim main As frmMain = Session()
        Dim name As String = "Dav" & Guid.NewGuid().ToString("N").Substring(0, 8)
        DavAccounts()
        ' Monthly on the third Monday (recurrence type 3, interval 1, day mask 1: the nth weekday).
        AddAppointment("Monthly " & name, #12/21/2026 9:00:00 AM#, DBAppointment.AppointmentFields.RecurrenceType, 3, 14, 1, 15, 1)
        ' A note whose lines end in a line feed alone, which the server refuses as the event's text.
        AddAppointment("Refused " & name, #12/22/2026 9:00:00 AM#, DBAppointment.AppointmentFields.Notes, "First line" & vbLf & "second line")
        RunSync(main, "cloud")
        Assert.Contains("BYDAY=MO;BYSETPOS=3", OnDav("Monthly " & name))
        ' The refused event stays here, unlinked, for the next sync to send again.
        RunSync(main, "cloud")
        Assert.Equal("1", Count(Class5.dbappointment_0, "Subject", "Refused " & name))
    End Sub

    ' A weekly event of the server with occurrences moved on another device (RECURRENCE-ID).
    Private Shared Function Series(ByVal uid As String, ByVal ParamArray moved() As String) As String
        Dim ics As String = "BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "PRODID:-//test//EN" & vbCrLf & "BEGIN:VEVENT" & vbCrLf & "UID:" & uid & vbCrLf & "DTSTAMP:20261215T080000Z" & vbCrLf &
            "DTSTART:20261221T090000Z" & vbCrLf & "DTEND:20261221T100000Z" & vbCrLf & "RRULE:FREQ=WEEKLY;BYDAY=MO" & vbCrLf & "SUMMARY:Series " & uid & vbCrLf & "END:VEVENT" & vbCrLf
        For Each recurrence As String In moved
            ics &= "BEGIN:VEVENT" & vbCrLf & "UID:" & uid & vbCrLf & "DTSTAMP:20261215T080000Z" & vbCrLf & "RECURRENCE-ID" & recurrence & vbCrLf & "DTSTART:20270201T090000Z" & vbCrLf &
                "DTEND:20270201T100000Z" & vbCrLf & "SUMMARY:Moved " & uid & vbCrLf & "END:VEVENT" & vbCrLf
        Next
        Return ics & "END:VCALENDAR" & vbCrLf
    End Function

    <Fact>
    Public Sub CloudSyncTakesEachMovedOccurrenceOfAServerSeries()
        Dim main As frmMain = Session()
        Dim name As String = "Dav" & Guid.NewGuid().ToString("N").Substring(0, 8)
        DavAccounts()
        ' Two occurrences moved: both dates leave the series here.
        DavRequest("PUT", Dav & "calendar/" & name & ".ics", Series(name, ":20261228T090000Z", ":20270104T090000Z"), "text/calendar")
        RunSync(main, "cloud")
        Assert.Equal("2026-12-28,2027-01-04", Class5.dbappointment_0.Query("select ExceptList from main where Subject='Series " & name & "' and ifnull(DeletedTime,'')=''"))
        ' A series synced before gets an occurrence moved whose date carries its time zone: the series stays.
        DavRequest("PUT", Dav & "calendar/" & name & "z.ics", Series(name & "z"), "text/calendar")
        RunSync(main, "cloud")
        DavRequest("PUT", Dav & "calendar/" & name & "z.ics", Series(name & "z", ";TZID=Europe/Berlin:20261228T100000"), "text/calendar")
        RunSync(main, "cloud")
        Assert.Equal("2", Class5.dbappointment_0.Query("select RecurrenceType from main where Subject='Series " & name & "z' and ifnull(DeletedTime,'')=''"))
    End Sub

    <Fact>
    Public Sub CloudSyncTakesTheServerChangeAndDeletionOfItemsSyncedBefore()
        Dim main As frmMain = Session()
        Dim name As String = "Dav" & Guid.NewGuid().ToString("N").Substring(0, 8)
        DavAccounts()
        PutOnDav(name, "Event " & name, "Card " & name)
        RunSync(main, "cloud")
        Assert.Equal("1", Count(Class5.dbcontact_0, "FullName", "Card " & name))
        ' Another device renames the card and deletes the event.
        PutOnDav(name, "Event " & name, "Renamed " & name)
        DavRequest("DELETE", Dav & "calendar/" & name & ".ics")
        RunSync(main, "cloud")
        Assert.Equal("1", Count(Class5.dbcontact_0, "FullName", "Renamed " & name))
        Assert.Equal("0", Count(Class5.dbcontact_0, "FullName", "Card " & name))
        Assert.Equal("0", Count(Class5.dbappointment_0, "Subject", "Event " & name))
    End Sub
End Class

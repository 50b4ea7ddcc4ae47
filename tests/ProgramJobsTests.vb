Imports System.IO
Imports System.Windows.Forms
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>The jobs of the program itself (users, log off, the network server, the tray, the portable
''' copy, registration and licence, the missing components, refresh) through the main window of the
''' one program session.</summary>
Public Class ProgramJobsTests

    ' The program's window, its user and data files taken up again (ProgramSession.Main).
    Private Shared Function Session() As frmMain
        Return ProgramSession.Main()
    End Function

    ' The user dialog as it loads when shown (its tree made, whose AfterSelect lists the users).
    Private Shared Function UserDialog() As frmUser
        Dim dialog As New frmUser
        Assert.NotEqual(IntPtr.Zero, dialog.tvGroup.Handle)
        Assert.NotEqual(IntPtr.Zero, dialog.lvUser.Handle)
        ProgramSession.Invoke(dialog, "frmUser_Load", dialog, EventArgs.Empty)
        Return dialog
    End Function

    ' The user dialog's Next: page 0 picks what to do, page 1 makes the change.
    Private Shared Sub UserDialogNext(ByVal dialog As frmUser)
        ProgramSession.Invoke(dialog, "cmdNext_Click", dialog.cmdNext, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub UserIsMadeAndChangedInTheUserDialogAndTheFreeEditionLimitsTheUsers()
        Session()
        Dim name As String = "u" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim dialog As frmUser = UserDialog()
        dialog.optNew.Checked = True
        UserDialogNext(dialog)
        dialog.txtName.Text = name
        dialog.txtPassword.Text = "secret"
        dialog.txtVerify.Text = "secret"
        dialog.txtEMail.Text = name & "@example.org"
        UserDialogNext(dialog)
        Assert.NotEqual(-1, New DBDirect With {.DataFolder = ProgramSession.Folder}.Login(name, "secret"))
        dialog.Dispose()

        ' Changed: a new password and address; the level stays the one the edition allows (5).
        dialog = UserDialog()
        dialog.lvUser.FocusedItem = dialog.lvUser.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = name)
        dialog.optChange.Checked = True
        UserDialogNext(dialog)
        Assert.Equal(name & "@example.org", dialog.txtEMail.Text)
        dialog.txtPassword.Text = "other"
        dialog.txtVerify.Text = "other"
        dialog.txtEMail.Text = "new@example.org"
        UserDialogNext(dialog)
        dialog.Dispose()
        Assert.Equal("new@example.org" & ChrW(1) & CStr(5 * 256 + 31), Class5.user_0.Query("select email,Rights from users where name='" & name & "'"))
        Assert.NotEqual(-1, New DBDirect With {.DataFolder = ProgramSession.Folder}.Login(name, "other"))

        ' The free edition keeps to the users it has: the dialog stays on its first page.
        Dim edition As String = Class5.smethod_1("WinPIM", "Setting", "UseEdition", "1")
        Class5.smethod_2("WinPIM", "Setting", "UseEdition", "0")
        Try
            dialog = UserDialog()
            dialog.optNew.Checked = True
            UserDialogNext(dialog)
            Assert.False(dialog.cmdBack.Enabled)
            dialog.Dispose()
        Finally
            Class5.smethod_2("WinPIM", "Setting", "UseEdition", edition)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyGroupOfTheUserDialogHasNoAccountToChangeOrRemove()
        Session()
        Dim group As String = "g" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Class5.user_0.CreateUser(group, 5 * 256 + 31, "", True, "")
        Try
            Dim dialog As frmUser = UserDialog()
            dialog.tvGroup.SelectedNode = dialog.tvGroup.Nodes("U_" & group)
            Assert.Equal(0, dialog.lvUser.Items.Count)
            dialog.optChange.Checked = True
            UserDialogNext(dialog)
            Assert.False(dialog.cmdBack.Enabled)
            ProgramSession.Invoke(dialog, "cmdRemove_Click", dialog.cmdRemove, EventArgs.Empty)
            dialog.Dispose()
        Finally
            Class5.user_0.DeleteUser(group)
        End Try
    End Sub

    <Fact>
    Public Sub UpgradeGivesTheConverterTheDataFolderWhenBothPathsHoldSpaces()
        Session()
        Dim app As String = Class5.string_29
        Dim spaced As String = Path.Combine(Path.GetTempPath(), "pim app " & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(spaced)
        ' A converter that keeps the arguments it gets, one a line.
        File.WriteAllText(spaced & "convert7.exe", "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > '" & spaced & "args'" & vbLf)
        Process.Start("chmod", "+x """ & spaced & "convert7.exe""").WaitForExit()
        Try
            Class5.string_29 = spaced
            Class5.user_0.DataFolder = spaced & "old data/"
            Dim dialog As New frmUser
            ProgramSession.Invoke(dialog, "hlblUpgrade_Click", dialog.hlblUpgrade, EventArgs.Empty)
            dialog.Dispose()
            Assert.Equal({spaced & "old data/"}, File.ReadAllLines(spaced & "args"))
        Finally
            Class5.string_29 = app
            Class5.user_0.DataFolder = ProgramSession.Folder
        End Try
    End Sub

    ' What log off does around its login dialog (method_354): the modules saved, a login through
    ' the dialog's own OK, the main window set up again.
    Private Shared Sub LogOffAndOn(ByVal main As frmMain, ByVal folder As String, ByVal user As String, ByVal password As String)
        ProgramSession.Invoke(main, "SaveAndCloseModules")
        ' A folder without users, or a wrong login, would stop at the dialog's messages.
        Assert.NotEqual(-1, New DBDirect With {.DataFolder = folder}.Login(user, password))
        Dim login As New frmLogin
        login.Retrieve_DataFolder(folder)
        login.cboUser.Text = user
        login.txtPassword.Text = password
        ProgramSession.Invoke(login, "cmdOK_Click", login.cmdOK, EventArgs.Empty)
        Assert.True(login.isLogin)
        ProgramSession.Invoke(main, "method_9", True)
    End Sub

    <Fact>
    Public Sub LogOffSavesTheModulesAndTheLoginSwitchesTheMainWindowToAnotherUser()
        Dim main As frmMain = Session()
        Dim other As String = "o" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Class5.user_0.CreateUser(other, 5 * 256 + 31, "pw2", False, "")
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(1))
        Dim node As String = main.tvTreeView.SelectedNode.Name
        ' The reading pane on the card of a contact of this folder.
        Dim pane As ItemWindow = Class5.dbcontact_0.BindPanel
        Class5.dbcontact_0.BindWindowsChangeView(3)
        Class5.dbcontact_0.ShowInBindWindow(AddContact(DBContact.ContactFields.FullName, "Pane Pia"), Nothing)
        Dim card As Control = pane.Controls.OfType(Of TabControl)().Single().TabPages(3).Controls(0)
        Assert.StartsWith("Pane Pia", card.Text)
        Try
            LogOffAndOn(main, ProgramSession.Folder, other, "pw2")
            Assert.Equal(other, Class5.string_4)
            Assert.Equal("", Class5.smethod_86("Contact", "SelectedNodeKey", ""))
            ' Another data folder, new (its first user): the pane shows nothing of the folder before.
            Dim folder As String = Path.Combine(Path.GetTempPath(), "pim" & Guid.NewGuid().ToString("N")) & "/"
            Directory.CreateDirectory(folder)
            Dim users As New DBDirect With {.DataFolder = folder}
            users.CreateUser("eve", 5 * 256 + 255, "e1", False, "")
            users.CloseDB()
            LogOffAndOn(main, folder, "eve", "e1")
            Assert.Equal(0, pane.ID)
            Assert.Equal("", card.Text.Trim())
        Finally
            LogOffAndOn(main, ProgramSession.Folder, ProgramSession.User, ProgramSession.Password)
        End Try
        Assert.Equal(ProgramSession.User, Class5.string_4)
        Assert.Equal(node, Class5.smethod_86("Contact", "SelectedNodeKey", ""))
    End Sub

    <Fact>
    Public Sub NetworkServerOfTheLoginIsItsStandInFolderAndTheFirewallLetsTheProgramThrough()
        Dim main As frmMain = Session()
        Dim port As String = CStr(New Random().Next(20000, 60000))
        Dim server As New DBDirect With {.DataFolder = "127.0.0.1:" & port}
        server.CreateUser("net", 5 * 256 + 31, "pw3", False, "")
        server.CloseDB()
        Dim dialog As New ServerConnectForm
        dialog.IpOption.Checked = True
        dialog.IpTextBox.Text = "127.0.0.1"
        dialog.PortTextBox.Text = port
        ProgramSession.Invoke(dialog, "cmdOK_Click", dialog.cmdOK, EventArgs.Empty)
        Assert.Equal("127.0.0.1:" & port, dialog.ServerAddress)
        Assert.Contains(New HNetCfg.FwMgr().LocalPolicy.CurrentProfile.AuthorizedApplications.List, Function(a) a.ProcessImageFileName.EndsWith("winpim.exe"))
        Try
            LogOffAndOn(main, dialog.ServerAddress, "net", "pw3")
            Assert.True(Class5.bool_0)
            Assert.Equal("net", Class5.string_4)
            Assert.StartsWith(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WinPIM", "Server", "127.0.0.1_" & port), Class5.user_0.DataFolder)
        Finally
            LogOffAndOn(main, ProgramSession.Folder, ProgramSession.User, ProgramSession.Password)
        End Try
        Assert.False(Class5.bool_0)
    End Sub

    <Fact>
    Public Sub MinimisedToTheTrayAndCloseMinimisesAsTheOptionsSay()
        Dim main As frmMain = Session()
        Dim inTray As Reflection.FieldInfo = GetType(frmMain).GetField("g_bInTray", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Xvfb runs no window manager: Mono asks X the state of a window that has shown (another
        ' test may have shown it), else it keeps the state given.
        Dim shown As Reflection.FieldInfo = GetType(Form).GetField("shown_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim wasShown As Object = shown.GetValue(main)
        Dim wasVisible As Boolean = main.Visible
        shown.SetValue(main, False)
        UserSetting("Setting", "ToTray", "1")
        UserSetting("Setting", "Close2Min", "1")
        Try
            ' Minimised by the window manager, the window gets its Resize.
            main.WindowState = FormWindowState.Minimized
            ProgramSession.Invoke(main, "frmMain_Resize", main, EventArgs.Empty)
            Assert.True(main.NotifyIcon_0.Visible)
            Assert.False(main.ShowInTaskbar)
            Assert.True(inTray.GetValue(main))
            ' The Resize that follows (Mono makes the window anew for ShowInTaskbar) leaves it there.
            ProgramSession.Invoke(main, "frmMain_Resize", main, EventArgs.Empty)
            Assert.True(inTray.GetValue(main))
            ' Load raised again (by Mono, as the window made anew shows from the tray) starts nothing:
            ' a login window that opens is counted and closed.
            Dim logins As Integer
            Dim closer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each login As frmLogin In Application.OpenForms.OfType(Of frmLogin)().ToArray()
                                            logins += 1
                                            login.Close()
                                        Next
                                    End Sub
            ProgramSession.Invoke(main, "frmMain_Load", main, EventArgs.Empty)
            closer.Dispose()
            Assert.Equal(0, logins)

            ' Closed, the window minimises and keeps its reading pane (unless a test closed it).
            Dim pane As ItemWindow = Class5.dbcontact_0.BindPanel
            Dim paneOpen As Boolean = Not pane.IsDisposed
            If paneOpen Then Assert.NotEqual(IntPtr.Zero, pane.Handle)
            main.WindowState = FormWindowState.Normal
            Dim closing As New FormClosingEventArgs(CloseReason.UserClosing, False)
            ProgramSession.Invoke(main, "frmMain_FormClosing", main, closing)
            Assert.True(closing.Cancel)
            Assert.Equal(FormWindowState.Minimized, main.WindowState)
            Assert.Equal(paneOpen, Not pane.IsDisposed)
        Finally
            UserSetting("Setting", "ToTray", "0")
            UserSetting("Setting", "Close2Min", "0")
            ' Back from the tray as its Open does, without showing the session's window (a window
            ' that has shown waits for X on the thread that made it when a later test hides a part).
            inTray.SetValue(main, False)
            main.NotifyIcon_0.Visible = False
            main.ShowInTaskbar = True
            main.WindowState = FormWindowState.Normal
            shown.SetValue(main, wasShown)
            main.Visible = wasVisible
        End Try
    End Sub

    <Fact>
    Public Sub MailAddressOfAContactGoesToTheMailProgramOfTheOptions()
        Dim main As frmMain = Session()
        AddContact(DBContact.ContactFields.FullName, "Mail Ma", DBContact.ContactFields.e_EMail1Address, "ma@example.org")
        ' A mail program that keeps the address it gets.
        Dim log As String = Path.GetTempFileName()
        File.WriteAllText(log & ".sh", "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & log & "'" & vbLf)
        Process.Start("chmod", "+x " & log & ".sh").WaitForExit()
        UserSetting("Program", "EMail", log & ".sh")
        Try
            ProgramSession.Invoke(main, "mMailEmpty_Click", main, EventArgs.Empty)
            For i As Integer = 1 To 100
                If File.ReadAllText(log) <> "" Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Assert.Matches("^mailto:.*<ma@example.org>$", File.ReadAllText(log).Trim())
        Finally
            UserSetting("Program", "EMail", ResourceStrings.GetString(2000))
        End Try
    End Sub

    ' The check of the programs and devices the functions need, which the main window starts.
    Private Shared Sub WaitForTheComponentCheck(ByVal main As frmMain)
        Dim worker As System.ComponentModel.BackgroundWorker = ProgramSession.Invoke(main, "get_BackgroundWorker_0")
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
    End Sub

    Private Shared Function Listed(ByVal dialog As frmNotEnable) As String()
        Return dialog.lvFunctions.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub MissingComponentsAreCountedListedAndFoundAgainAndTheFreeEditionListsItsLimits()
        Dim main As frmMain = Session()
        WaitForTheComponentCheck(main)
        ' No modem, fax service, serial port or messenger here: the status bar counts them.
        Assert.True(main.Button_26.Visible)
        Assert.Equal(ResourceStrings.FormatString(33701, CStr(Class5.iMissingComponents), "", ""), main.Button_26.Text)
        Dim dialog As New frmNotEnable
        ProgramSession.Invoke(dialog, "frmNotEnable_Load", dialog, EventArgs.Empty)
        Assert.Contains(ResourceStrings.FormatString(33712, "QQ", "", ""), Listed(dialog))
        ' Outlook, once missing, is found again (its stand-in) and leaves the list.
        Class5.bOutlookInstalled = False
        ProgramSession.Invoke(dialog, "cmdRefresh_Click", dialog.cmdRefresh, EventArgs.Empty)
        Assert.True(Class5.bOutlookInstalled)
        Assert.Equal("YES", Class5.smethod_1("WinPIM", "Setting", "OutlookInstalled", ""))
        Assert.DoesNotContain(ResourceStrings.GetString(10473), Listed(dialog))
        ' The functions of missing components shown again.
        dialog.chkHide.Checked = False
        ProgramSession.Invoke(dialog, "cmdClose_Click", dialog.cmdClose, EventArgs.Empty)
        Assert.True(Class5.bool_12)
        Assert.False(CBool(Class5.smethod_86("Setting", "HideFunctions", 1)))

        ' The free edition lists what it lacks and never hides the functions.
        Dim edition As String = Class5.smethod_1("WinPIM", "Setting", "UseEdition", "1")
        Class5.smethod_87("Setting", "HideFunctions", True)
        Class5.smethod_2("WinPIM", "Setting", "UseEdition", "0")
        Try
            dialog = New frmNotEnable
            ProgramSession.Invoke(dialog, "frmNotEnable_Load", dialog, EventArgs.Empty)
            Assert.False(dialog.chkHide.Checked)
            Assert.Contains(ResourceStrings.GetString(33714), Listed(dialog))
        Finally
            Class5.smethod_2("WinPIM", "Setting", "UseEdition", edition)
            Class5.bool_12 = False
        End Try
    End Sub

    <Fact>
    Public Sub RefreshShowsAContactAnotherCopyOfTheProgramAddedToTheDataFolder()
        Dim main As frmMain = Session()
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        ProgramSession.Invoke(main, "method_15", CShort(1))
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        main.lvListView.Handle.ToInt32()
        ProgramSession.Invoke(main, "RefreshContactList")
        ' Another copy on the same data folder adds a contact: this copy's list knows nothing of it.
        Dim other As New DBContact
        other.OpenDB(ProgramSession.Folder & "contacts.wpx")
        other.NewContact()
        other.SetField(DBContact.ContactFields.FullName, "Fresh Fu")
        Dim id As Integer = other.AddContact()
        other.CloseDB()
        Assert.False(main.lvListView.Items.ContainsKey("C_" & id))
        ProgramSession.Invoke(main, "MenuItem_31_Activate", main, EventArgs.Empty)
        Assert.True(main.lvListView.Items.ContainsKey("C_" & id))
    End Sub

    ' The evaluation dialog as it loads when shown.
    Private Shared Function EvaluationDialog() As frmEvaluation
        Dim dialog As New frmEvaluation
        ProgramSession.Invoke(dialog, "frmEvaluation_Load", dialog, EventArgs.Empty)
        Return dialog
    End Function

    <Fact>
    Public Sub EvaluationChoosesTheEditionAndTheTrialEndsInTheFreeEditionWhatTheRegistrationDialogSaves()
        Dim main As frmMain = Session()
        Dim edition As String = Class5.smethod_1("WinPIM", "Setting", "UseEdition", "1")
        Dim info As InfoTable = Common.objCommon.InfoDB
        Dim used As String = info.Query("select CompanyName from main where ROWID=1")
        Try
            ' In the trial: the days used, the edition in use; another edition chosen.
            Dim dialog As frmEvaluation = EvaluationDialog()
            Assert.Equal(ResourceStrings.FormatString(22407, Common.GetRemainingDays(), "", ""), dialog.lblUses.Text)
            Assert.True(dialog.optPersonal.Checked)
            dialog.optBusiness.Checked = True
            ProgramSession.Invoke(dialog, "cmdEvaluate_Click", dialog.cmdEvaluate, EventArgs.Empty)
            Assert.True(dialog.blnUserOperated)
            Assert.Equal("2", Class5.smethod_1("WinPIM", "Setting", "UseEdition", ""))
            ProgramSession.Invoke(main, "Popup_6_BeforePopup", main.Popup_6, Nothing)
            Assert.True(main.MenuItem_47.Visible)
            Assert.Equal(ResourceStrings.GetString(22416), main.MenuItem_47.Text)

            ' A name and key as the registration dialog saves them register nothing by themselves.
            Class5.smethod_2("WinPIM", "Register6", "Name71", "Reg Ro")
            Class5.smethod_2("WinPIM", "Register6", "SN11", "0123456789")
            ProgramSession.Invoke(main, "LoadRegisteredName")
            Assert.Equal("Reg Ro", Class5.NameU)
            Assert.Equal("", Class5.string_0)
            Dim about As New frmAbout
            ProgramSession.Invoke(about, "frmAbout_Load", about, EventArgs.Empty)
            Assert.StartsWith(ResourceStrings.GetString(20105), about.lblRegister.Text)
            Assert.Equal("WinPIM (" & ProgramSession.Invoke(about, "f_GetVersion") & ")", about.lblTitle.Text)
            about.Dispose()

            ' Thirty days used: the trial has ended, only the free edition is left.
            info.Execute("update main set CompanyName=30 where ROWID=1")
            dialog = EvaluationDialog()
            Assert.True(dialog.optFree.Checked)
            Assert.False(dialog.optPersonal.Enabled)
            Assert.False(dialog.optBusiness.Enabled)
            ProgramSession.Invoke(dialog, "cmdEvaluate_Click", dialog.cmdEvaluate, EventArgs.Empty)
            Assert.Equal("0", Class5.smethod_1("WinPIM", "Setting", "UseEdition", ""))
            ProgramSession.Invoke(main, "Popup_6_BeforePopup", main.Popup_6, Nothing)
            Assert.True(main.MenuItem_47.Visible)
            Assert.Equal(ResourceStrings.GetString(22415), main.MenuItem_47.Text)
        Finally
            info.Execute("update main set CompanyName='" & used & "' where ROWID=1")
            Class5.smethod_2("WinPIM", "Register6", "Name71", "")
            Class5.smethod_2("WinPIM", "Register6", "SN11", "")
            Class5.NameU = ""
            Class5.smethod_2("WinPIM", "Setting", "UseEdition", edition)
        End Try
    End Sub

    <Fact>
    Public Sub LicenceCheckOfTheTimerKeepsATrialCopyRunningAndCountsNoLicenceForATypedKey()
        Dim main As frmMain = Session()
        Dim info As InfoTable = Common.objCommon.InfoDB
        ' In the trial (thirty days used at most: after them the check nags with its dialog).
        Assert.True(Val(info.Query("select CompanyName from main where ROWID=1")) <= 30)
        Dim machines As String = info.Query("select BusinessAddressCountry from main where ROWID=1")
        UserSetting("Setting", "Reminder", "0")
        UserSetting("Mail", "CheckMail", "0")
        Class5.smethod_2("WinPIM", "Register6", "Name71", "Reg Ro")
        Class5.smethod_2("WinPIM", "Register6", "SN11", "0123456789")
        Try
            ' Some ten ticks: four in ten run the evaluation and expiry check.
            For i As Integer = 1 To 10
                ProgramSession.Invoke(main, "TimerCheck_Tick", main, EventArgs.Empty)
            Next
            ' The window is not closed, and a key nothing has checked counts as no licence in use.
            Assert.False(GetType(frmMain).GetField("bool_20", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main))
            Assert.Equal(machines, info.Query("select BusinessAddressCountry from main where ROWID=1"))
            Assert.Equal("0123456789", Class5.smethod_1("WinPIM", "Register6", "SN11", ""))
        Finally
            Class5.smethod_2("WinPIM", "Register6", "Name71", "")
            Class5.smethod_2("WinPIM", "Register6", "SN11", "")
        End Try
    End Sub
End Class

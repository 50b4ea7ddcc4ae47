Imports System.IO
Imports System.Windows.Forms
Imports WinPIM15
Imports Xunit

' The library keeps the open data folder and its user in shared state (as the program has one),
' so test classes must not open data folders at the same time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The helpers of the library: lunar dates, pinyin, CRC, dates, sorting, texts, and the sync clients.</summary>
Public Class LibraryHelpersTests
    Implements IDisposable

    ''' <summary>
    ''' Root folder for this class. Each logged-in user gets a subfolder of it. The web sync test
    ''' creates the root itself before the server writes its store file there.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "wph" & Guid.NewGuid().ToString("N")) & "/"

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(root, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub LunarDatesFollowTheNewMoonsAndTheSolarTerms()
        Dim lunar As New Lunar
        ' Each row holds an ISO date, the expected long Chinese date, the year's stem-branch name
        ' and its animal. The rows include two leap months, marked with 闰, and a day just before a
        ' new year.
        Dim cases(,) As String = {{"2026-02-17", "正月初一", "丙午年", "马"}, {"2024-09-17", "八月十五", "甲辰年", "龙"},
            {"2023-03-22", "闰二月初一", "癸卯年", "兔"}, {"2023-04-20", "三月初一", "癸卯年", "兔"},
            {"2033-12-22", "闰十一月初一", "癸丑年", "牛"}, {"2026-12-15", "十一月初七", "丙午年", "马"}, {"2025-01-28", "十二月廿九", "甲辰年", "龙"}}
        For i As Integer = 0 To cases.GetLength(0) - 1
            lunar.DateNow = CDate(cases(i, 0))
            ' The date type is set after DateNow on every pass, before any result is read.
            lunar.ChineseDateType = Lunar.TypesOfChineseDate.LongDate
            Assert.Equal(cases(i, 1), lunar.ChineseDate)
            Assert.Equal(cases(i, 2), lunar.ChineseGanZhi)
            Assert.Equal(cases(i, 3), lunar.ChineseAnimal)
        Next
        lunar.DateNow = #2/17/2026#
        ' In the short form, the first day of a month gives the month name and the other days give
        ' the day name, as the two asserts show.
        lunar.ChineseDateType = Lunar.TypesOfChineseDate.ShortDate
        Assert.Equal("正月", lunar.ChineseDate)
        lunar.DateNow = #2/20/2026#
        Assert.Equal("初四", lunar.ChineseDate)
        ' A day without a solar term gives an empty string.
        Assert.Equal("", lunar.ChineseSolarTerm)
        lunar.DateNow = #12/21/2025#
        Assert.Equal("冬至", lunar.ChineseSolarTerm)
        lunar.DateNow = #4/4/2025#
        Assert.Equal("清明", lunar.ChineseSolarTerm)
        lunar.DateNow = #2/4/2024#
        Assert.Equal("立春", lunar.ChineseSolarTerm)
    End Sub

    <Fact>
    Public Sub PinYinInitialsFindListItems()
        Dim py As New cPinYin
        ' Each Chinese character becomes its uppercase initial, Latin letters are uppercased,
        ' digits are kept, and spaces and punctuation are dropped. Input with no letters gives an
        ' empty string.
        Assert.Equal("ZSAB9", py.GetPY("张三 ab-9", False))
        Assert.Equal("W", py.GetPY("王", True))
        Assert.Equal("", py.GetPY("!", True))
        Using list As New ListView
            list.Items.Add("k1", "Smith", 0)
            list.Items.Add("k2", "王五", 0)
            list.Items.Add("k3", "张三", 0)
            list.Items.Add("k4", "张五", 0)
            ' The search returns the key of the first item in list order whose initials start with
            ' the letter. With both 张 items matching "z", k3 wins; a letter that no item starts
            ' with gives an empty string.
            Assert.Equal("k3", py.SeekListviewByPY("z", True, list))
            Assert.Equal("", py.SeekListviewByPY("L", True, list))
            ' With a character and a following letter code, the expected match is the item whose
            ' second character has that initial.
            Assert.Equal("k4", py.SeekPYOver("张", AscW("W"c), True, list))
        End Using
    End Sub

    <Fact>
    Public Sub Crc32IsOfEachBufferAlone()
        Dim crc As New CRC
        ' CBF43926 is the standard CRC-32 check value for "123456789". Getting it again on the
        ' second call shows that no state carries over between buffers, and an empty buffer gives
        ' 0.
        crc.CalculateBytes(Text.Encoding.ASCII.GetBytes("123456789"))
        Assert.Equal("CBF43926", Hex(crc.Value))
        crc.CalculateBytes(Text.Encoding.ASCII.GetBytes("123456789"))
        Assert.Equal("CBF43926", Hex(crc.Value))
        crc.CalculateBytes(New Byte() {})
        Assert.Equal(0, crc.Value)
    End Sub

    <Fact>
    Public Sub DateHelpersOfTheCalendarAndItsRepeatRules()
        ' Positive day numbers count from the month's start, negative ones from its end, and
        ' numbers past the end are clamped. For example, 31 in a 28-day February gives the 28th.
        Assert.Equal(#2/1/2024#, Common.DateInSameMonth(#2/17/2024#, 1))
        Assert.Equal(#2/29/2024#, Common.DateInSameMonth(#2/17/2024#, -1))
        Assert.Equal(#2/28/2025#, Common.DateInSameMonth(#2/3/2025#, 31))
        ' A leap-year February gives 29 when the other two arguments are 0.
        Assert.Equal(29S, Common.DaysInMonth(#2/17/2024#, 0, 0))
        ' TimeValueEx keeps only the time of day, so a plain date gives midnight.
        Assert.Equal(#12:00:00 AM#, Common.TimeValueEx(#3/5/2025#))
        Assert.Equal(#10:30:00 AM#, Common.TimeValueEx(#3/5/2025 10:30:00 AM#))
        Assert.Equal(#3/31/2024#, Common.EasterDate(2024))
        Assert.Equal(#4/20/2025#, Common.EasterDate(2025))
        ' The 15th is the third occurrence of its weekday in the month: (15 - 1) \ 7 + 1 = 3.
        Assert.Equal(3S, Common.WeekDayNumberInMonth(#12/15/2026#))
        Dim now As Date = Today.AddHours(10.5)
        ' Per these asserts, a time today shows only the short time, another day shows the short
        ' date, and the default Date gives an empty string.
        Assert.Equal(now.ToShortTimeString(), Common.FriendlyDate(now))
        Assert.Equal(#1/2/2020#.ToShortDateString(), Common.FriendlyDate(#1/2/2020#))
        Assert.Equal("", Common.FriendlyDate(New Date))
    End Sub

    <Fact>
    Public Sub ListColumnsSortAsNumbersDatesOrText()
        Using list As New ListView
            list.CreateControl()
            For Each row As String() In {New String() {"b", "10", "2/1/2025"}, New String() {"A", "9", "1/15/2025"}, New String() {"c", "100", "3/1/2024"}}
                list.Items.Add(New ListViewItem(row))
            Next
            ' Column 1 sorts as numbers: 9, 10, 100 rather than the text order 10, 100, 9. Column
            ' 0 descending ignores case, which gives c, b, A.
            list.ListViewItemSorter = New ListViewItemComparer(1, SortOrder.Ascending, list)
            Assert.Equal("9 10 100", String.Join(" ", list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text)))
            list.ListViewItemSorter = New ListViewItemComparer(0, SortOrder.Descending, list)
            Assert.Equal("c b A", String.Join(" ", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
        End Using
        Dim tree As New TreeView
        ' With this sorter the expected top-level order keeps the zeta node first, while its
        ' children come out with A before b.
        tree.TreeViewNodeSorter = New TreeViewSorter
        tree.Nodes.Add("Z_", "zeta").Nodes.Add("b")
        tree.Nodes.Add("A_", "alpha")
        tree.Nodes("Z_").Nodes.Add("A")
        tree.Sort()
        Assert.Equal("Z_", tree.Nodes(0).Name)
        Assert.Equal("A", tree.Nodes("Z_").Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub LanguageFileTextsReplaceNumericCaptions()
        ' A language folder named "tst" under the startup path, whose Language.ini holds one
        ' id=text pair per line.
        Dim folder As String = Path.Combine(Application.StartupPath, "Language", "tst")
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "Language.ini"), {"20104=Hello %1", "30110=Contacts"})
        Try
            Language.LanguageCode = "tst"
            ' %1 is replaced by the first argument. An id that is not in the file comes back as
            ' its own number in text.
            Assert.Equal("Hello Ann", Language.FormatString(20104, "Ann", "", ""))
            Assert.Equal("123", Language.GetString(123))
            Using form As New Form
                form.Text = "30110"
                form.Controls.Add(New Label With {.Text = "99999"})
                ' Captions that are ids found in the file are replaced. The id 99999 is not in the
                ' file, so that caption stays as it is.
                Common.ResourceLoadFormStrings(form)
                Assert.Equal("Contacts", form.Text)
                Assert.Equal("99999", form.Controls(0).Text)
            End Using
        Finally
            ' The language code is reset so that later tests see the default texts.
            Language.LanguageCode = ""
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' A data folder with a user, logged in as the program does, with the user's settings.
    Private Function LogIn(ByVal name As String, ByVal settings(,) As String) As DBContact
        ' Each user gets a subfolder of root named by the argument, and the data folder is set to
        ' it before the user is created.
        Dim folder As String = root & name & "/"
        Dim users As New DBDirect
        users.DataFolder = folder
        users.CreateUser("Ann", 1287, "pw", False, "")
        users.CloseDB()
        Dim contacts As New DBContact
        contacts.OpenDB(folder & "contacts.wpx")
        contacts.Login("Ann", "pw", "")
        ' Each settings row is section, key and value, written to that user's settings file.
        For i As Integer = 0 To settings.GetLength(0) - 1
            Common.SaveSettingEx(folder & "setting10_Ann.INI", settings(i, 0), settings(i, 1), settings(i, 2))
        Next
        Return contacts
    End Function

    ''' <summary>
    ''' Group is set before NewContact so that the new row lands in that folder. The UID is returned
    ''' because the sync tests match rows across data folders by UID, not by row id.
    ''' </summary>
    Private Shared Function AddContact(ByVal db As DBContact, ByVal name As String, Optional ByVal folder As Integer = 1) As String
        db.Group = folder
        db.NewContact()
        db.SetField(DBContact.ContactFields.FullName, name)
        Dim id As Integer = db.AddContact()
        Return db.Query("select UID from main where ROWID=" & id)
    End Function

    <Fact>
    Public Sub FolderSyncGivesBothFoldersTheLaterChangeOfEachItem()
        Dim other As DBContact = LogIn("B", {})
        Dim y As String = AddContact(other, "Yves")
        other.CloseDB()
        ' These settings point this folder's sync at the other user's folder.
        Dim here As DBContact = LogIn("A", {{"SyncFolder", "Sync_Folder", root & "B/"}, {"SyncFolder", "Sync_Items", "1"}})
        ' Group2Pointer turns a folder path into its row id.
        Dim x As String = AddContact(here, "Xia", here.Group2Pointer("\Work"))
        Dim sync As New cFolderSync
        Dim reported As New List(Of Integer)
        AddHandler sync.Progress, Sub(p, m) reported.Add(p)
        ' Called with "auto", no progress is reported; the empty argument that follows runs the
        ' sync and reports one value.
        sync.StartSync("auto")
        Assert.Empty(reported)
        sync.StartSync("")
        Assert.Equal(New Integer() {31}, reported.ToArray())
        Assert.Equal("Yves", here.Query("select FullName from main where UID='" & y & "'"))
        Dim otherDb As New DBDirect
        otherDb.OpenDB(root & "B/contacts.wpx")
        ' The joined parent row shows that the item's folder was carried across as well.
        Assert.Equal("Work", otherDb.Query("select f.FullName from main c join main f on f.ROWID=c.Parent where c.UID='" & x & "'"))

        ' Changed later on the other side, deleted here: each change reaches the other folder.
        Assert.True(otherDb.Execute("update main set FullName='Xia Li',ModifyTime='2090-01-01 00:00:00' where UID='" & x & "'"))
        Assert.Equal("Xia Li", otherDb.Query("select FullName from main where UID='" & x & "'"))
        ' The delete here is later than the other side's edit, while this side's edit of the same
        ' item is older. The sync is expected to keep the later change of each item in both
        ' folders.
        here.Execute("update main set DeletedTime='2090-01-02 00:00:00' where UID='" & y & "'")
        here.Execute("update main set FullName='Old',ModifyTime='2000-01-01 00:00:00' where UID='" & x & "'")
        sync.StartSync("")
        Assert.Equal("Xia Li", here.Query("select FullName from main where UID='" & x & "'"))
        Assert.Equal("2090-01-02 00:00:00", otherDb.Query("select DeletedTime from main where UID='" & y & "'"))
        ' A count of 1 shows that the item was matched by UID rather than added a second time.
        Assert.Equal("1", otherDb.Query("select count(*) from main where UID='" & x & "'"))
        otherDb.CloseDB()
        here.CloseDB()
    End Sub

    <Fact>
    Public Sub WebSyncExchangesChangesThroughTheSyncServer()
        ' The stub server's path is built relative to the test output folder.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/SyncServer/bin/Debug/net48/SyncServer.exe")
        Assert.True(File.Exists(exe), "build stubs/SyncServer first")
        ' Binding port 0 lets the system pick a free port. The listener is stopped again so that
        ' the server can bind that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim address As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        Dim args As String = """" & address & """ """ & root & "store.xml"""
        ' Under Mono the executable is run through mono, with its path as the first argument.
        Dim onMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Directory.CreateDirectory(root)
        Using server As Process = Process.Start(New ProcessStartInfo(If(onMono, "mono", exe), If(onMono, """" & exe & """ ", "") & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                ' Reading the first output line waits until the server reports that it is
                ' listening before any sync starts.
                Assert.StartsWith("SyncServer listening", server.StandardOutput.ReadLine())
                ' The stored password is "~" followed by the Base64 of its UTF-8 bytes.
                Dim account(,) As String = {{"Setting", "Sync_Net_Server", address}, {"Setting", "Sync_Net_User", "ann"}, {"Setting", "Sync_Net_PWD", "~" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("pw"))}}
                Dim sync As New cSyncNet
                Dim errors As New List(Of String)
                ' Negative progress values carry error messages, which are collected here.
                AddHandler sync.Progress, Sub(p, m) If p < 0 Then errors.Add(m)

                Dim a As DBContact = LogIn("A", account)
                Dim x As String = AddContact(a, "Xia")
                ' The client syncs the folder that was logged in last. This run uploads the first
                ' folder's item, and logging in the second user makes the next run sync that
                ' folder.
                sync.Start("")
                Dim b As DBContact = LogIn("B", account)
                sync.Start("")
                Assert.Equal("Xia", b.Query("select FullName from main where UID='" & x & "'"))
                b.Execute("update main set FullName='Xia Li',ModifyTime='2090-01-01 00:00:00' where UID='" & x & "'")
                sync.Start("")
                ' Reopening the first folder's contacts file makes the last run sync that folder,
                ' which then picks up the later edit.
                a.OpenDB(root & "A/contacts.wpx")
                sync.Start("")
                Assert.Equal("Xia Li", a.Query("select FullName from main where UID='" & x & "'"))
                Assert.Empty(errors)

                ' A password without the "~" form makes the next run report exactly one error.
                Common.SaveSettingEx(root & "A/setting10_Ann.INI", "Setting", "Sync_Net_PWD", "wrong")
                sync.Start("")
                Assert.Single(errors)
                a.CloseDB()
                b.CloseDB()
            Finally
                ' The server is killed in Finally so that a failing assert does not leave it
                ' running.
                server.Kill()
            End Try
        End Using
    End Sub
End Class

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>The data jobs through the main window: search and the find window, print, the import and
''' export wizard, backup and restore, settings templates.</summary>
Public Class DataJobsTests

    ' The session's user logged on again as log off does it (method_354: the modules saved, the
    ' login dialog's OK, the main window set up), so the data folder is the session's whatever
    ' other tests logged on to.
    Private Shared Sub LogOn(ByVal main As frmMain)
        ' A refused login would stop at the dialog's message.
        Assert.NotEqual(-1, New DBDirect With {.DataFolder = ProgramSession.Folder}.Login(ProgramSession.User, ProgramSession.Password))
        ProgramSession.Invoke(main, "SaveAndCloseModules")
        Dim login As New frmLogin
        login.Retrieve_DataFolder(ProgramSession.Folder)
        login.cboUser.Text = ProgramSession.User
        login.txtPassword.Text = ProgramSession.Password
        ProgramSession.Invoke(login, "cmdOK_Click", login.cmdOK, EventArgs.Empty)
        Assert.True(login.isLogin)
        ProgramSession.Invoke(main, "method_9", True)
    End Sub

    ' The main window on the contacts module, the list filled from the root folder.
    Private Shared Function Contacts() As frmMain
        Dim main As frmMain = ProgramSession.Main()
        If Class5.LanguageCode = "" Then Class5.LanguageCode = "enu"
        LogOn(main)
        ProgramSession.Invoke(main, "method_15", CShort(1))
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        main.lvListView.Handle.ToInt32()
        ProgramSession.Invoke(main, "RefreshContactList")
        Return main
    End Function

    ' A contact made with the ribbon's new contact button and its window's Save; its ROWID.
    Private Shared Function AddContact(ByVal main As frmMain, ByVal name As String, ByVal company As String) As Integer
        ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
        Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
        w.Box(DBContact.ContactFields.FullName).Text = name
        w.Box(DBContact.ContactFields.Company).Text = company
        Dim id As Integer = w.Save()
        w.Close()
        Return id
    End Function

    ' The texts of a list's rows.
    Private Shared Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(row) row.Text).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub QuickSearchAndTheFindWindowWithItsSubsetAndSum()
        Dim main As frmMain = Contacts()
        AddContact(main, "Quinn Vale", "Vale 12 EUR")
        AddContact(main, "Quinn Roe", "Roe 30 EUR")
        AddContact(main, "Rex Moss", "Moss")

        ' The search box: Enter lists the contacts with the text in any field, and keeps it in the history.
        Class5.textBox_0.Text = "quinn"
        ProgramSession.Invoke(main, "comboBox_0_TextBoxKeyUp", Class5.textBox_0, New KeyEventArgs(Keys.Enter))
        Assert.Equal({"Quinn Roe", "Quinn Vale"}, Rows(main.lvListView))
        Assert.Contains("quinn", CStr(Class5.smethod_86("Contact", "Search", "")))
        ' The box emptied ends the search.
        Class5.textBox_0.Text = ""
        ProgramSession.Invoke(main, "SearchText_CheckEmpty", Class5.textBox_0, EventArgs.Empty)
        Assert.Equal("", Class5.SearchKey)

        ' In the calendar, the appointments found are listed with their times (lvTime).
        ProgramSession.Invoke(main, "method_15", CShort(7))
        ProgramSession.Invoke(main, "Button_41_Activate", main.Button_41, EventArgs.Empty)
        Dim appointment As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
        appointment.Value(DBAppointment.AppointmentFields.Subject) = "Quinn visit"
        appointment.Value(DBAppointment.AppointmentFields.StartTime) = Today.AddHours(9)
        appointment.Value(DBAppointment.AppointmentFields.EndTime) = Today.AddHours(10)
        Dim visit As Integer = appointment.Save()
        appointment.Close()
        Class5.textBox_0.Text = "quinn"
        ProgramSession.Invoke(main, "comboBox_0_TextBoxKeyUp", Class5.textBox_0, New KeyEventArgs(Keys.Enter))
        Assert.Equal({"Time_" & visit}, main.lvTime.Items.Cast(Of ListViewItem)().Select(Function(row) row.Name).ToArray())
        Class5.textBox_0.Text = ""
        ProgramSession.Invoke(main, "SearchText_CheckEmpty", Class5.textBox_0, EventArgs.Empty)
        ProgramSession.Invoke(main, "method_15", CShort(1))

        ' The find window: all fields, then the subset of those found, then the sum of a column.
        ProgramSession.Invoke(main, "ShowFinder")
        Dim finder As frmFinder = My.Forms.frmFinder
        finder.cboFields.SelectedIndex = finder.cboFields.Items.Cast(Of Object)().ToList().FindIndex(Function(i) VB6.GetItemData(finder.cboFields, finder.cboFields.Items.IndexOf(i)) = -99)
        finder.txtFind.Text = "quinn"
        ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
        Assert.Equal({"Quinn Roe", "Quinn Vale"}, Rows(finder.lvReport))
        finder.txtFind.Text = "vale"
        ProgramSession.Invoke(finder, "cmdFindSubset_Click", finder.cmdFindSubset, EventArgs.Empty)
        Assert.Equal({"Quinn Vale"}, Rows(finder.lvReport))

        finder.txtFind.Text = "quinn"
        ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
        ProgramSession.Invoke(finder, "cmdStatistic_Click", finder.cmdStatistic, EventArgs.Empty)
        Assert.True(finder.fraStatistic.Visible)
        finder.cboStatField.SelectedIndex = finder.cboStatField.Items.Cast(Of Object)().ToList().FindIndex(Function(i) finder.lvReport.Columns(VB6.GetItemData(finder.cboStatField, finder.cboStatField.Items.IndexOf(i))).Text = Class5.dbcontact_0.FieldDefineName(DBContact.ContactFields.Company))
        finder.txtStatTag.Text = "* EUR"
        ' The result's text (rows, values, the pattern with the sum) from a language file of the test's own.
        Dim folder As String = IO.Path.Combine(Application.StartupPath, "Language", "tst")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllLines(IO.Path.Combine(folder, "Language.ini"), {"21927=%1;%2;%3"})
        Try
            Language.LanguageCode = "tst"
            ProgramSession.Invoke(finder, "cmdSum_Click", finder.cmdSum, EventArgs.Empty)
        Finally
            Language.LanguageCode = ""
            IO.Directory.Delete(folder, True)
        End Try
        Assert.Equal("2;2;42 EUR", finder.txtResult.Text)
        finder.Close()
    End Sub

    <Fact>
    Public Sub FindWindowSearchesBirthdaysByZodiacSignAcrossTheYearEnd()
        Dim main As frmMain = Contacts()
        Class5.smethod_87("Setting", "Zodiac", 1)
        For Each contact As Object() In {New Object() {"Zed Cap", New Date(1990, 12, 30)}, New Object() {"Zed Jan", New Date(1991, 1, 10)}, New Object() {"Zed Can", New Date(1990, 6, 25)}}
            ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
            Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
            w.Box(DBContact.ContactFields.FullName).Text = contact(0)
            w.Value(DBContact.ContactFields.Birthday) = contact(1)
            w.Save()
            w.Close()
        Next
        ' The sign (field 201, offered with the Zodiac setting on): Capricorn (index 9) runs from
        ' 22 December to 20 January; "not" (the second logic) takes the rest of the year.
        ProgramSession.Invoke(main, "ShowFinder")
        Dim finder As frmFinder = My.Forms.frmFinder
        finder.cboFields.SelectedIndex = Enumerable.Range(0, finder.cboFields.Items.Count).First(Function(i) VB6.GetItemData(finder.cboFields, i) = 201)
        Dim found As New List(Of String())
        For Each logic As Integer In {0, 1}
            finder.cboLogic.SelectedIndex = logic
            finder.cboValue.SelectedIndex = 9
            ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
            found.Add(Rows(finder.lvReport).Where(Function(name) name.StartsWith("Zed")).ToArray())
        Next
        finder.Close()
        Class5.smethod_87("Setting", "Zodiac", 0)
        Assert.Equal({"Zed Cap", "Zed Jan"}, found(0))
        Assert.Equal({"Zed Can"}, found(1))
    End Sub

    <Fact>
    Public Sub FindWindowKeepsTheZodiacSignToTheSubsetAndItsNegationOffItsBoundaryDays()
        Dim main As frmMain = Contacts()
        Class5.smethod_87("Setting", "Zodiac", 1)
        For Each contact As Object() In {New Object() {"Yule Edge", New Date(1990, 12, 22)}, New Object() {"Yule Mid", New Date(1990, 6, 25)}, New Object() {"Noel Out", New Date(1990, 12, 25)}}
            ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
            Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
            w.Box(DBContact.ContactFields.FullName).Text = contact(0)
            w.Value(DBContact.ContactFields.Birthday) = contact(1)
            w.Save()
            w.Close()
        Next
        ' "Yule" in all fields, then Capricorn (index 9) within those rows only; then "not
        ' Capricorn", which leaves out its first day, 22 December.
        ProgramSession.Invoke(main, "ShowFinder")
        Dim finder As frmFinder = My.Forms.frmFinder
        finder.cboFields.SelectedIndex = Enumerable.Range(0, finder.cboFields.Items.Count).First(Function(i) VB6.GetItemData(finder.cboFields, i) = -99)
        finder.txtFind.Text = "Yule"
        ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
        finder.cboFields.SelectedIndex = Enumerable.Range(0, finder.cboFields.Items.Count).First(Function(i) VB6.GetItemData(finder.cboFields, i) = 201)
        finder.cboValue.SelectedIndex = 9
        ProgramSession.Invoke(finder, "cmdFindSubset_Click", finder.cmdFindSubset, EventArgs.Empty)
        Dim subset() As String = Rows(finder.lvReport)
        finder.cboLogic.SelectedIndex = 1
        finder.cboValue.SelectedIndex = 9
        ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
        Dim others() As String = Rows(finder.lvReport).Where(Function(name) name.StartsWith("Yule")).ToArray()
        finder.Close()
        Class5.smethod_87("Setting", "Zodiac", 0)
        Assert.Equal({"Yule Edge"}, subset)
        Assert.Equal({"Yule Mid"}, others)
    End Sub

    <Fact>
    Public Sub FindWindowSearchesAMonthRangeOfBirthdays()
        Dim main As frmMain = Contacts()
        For Each contact As Object() In {New Object() {"Mona Apr", New Date(1985, 4, 10)}, New Object() {"Mona Nov", New Date(1985, 11, 10)}}
            ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
            Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
            w.Box(DBContact.ContactFields.FullName).Text = contact(0)
            w.Value(DBContact.ContactFields.Birthday) = contact(1)
            w.Save()
            w.Close()
        Next
        ' The birthday's month (type 1) between 3 and 5, typed as "3//5".
        ProgramSession.Invoke(main, "ShowFinder")
        Dim finder As frmFinder = My.Forms.frmFinder
        finder.cboFields.SelectedIndex = Enumerable.Range(0, finder.cboFields.Items.Count).First(Function(i) VB6.GetItemData(finder.cboFields, i) = DBContact.ContactFields.Birthday)
        finder.cboLogic.SelectedIndex = 6
        finder.cboType.SelectedIndex = 1
        finder.txtFind.Text = "3//5"
        ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
        Dim found() As String = Rows(finder.lvReport).Where(Function(name) name.StartsWith("Mona")).ToArray()
        finder.Close()
        Assert.Equal({"Mona Apr"}, found)
    End Sub

    <Fact>
    Public Sub FindWindowSumsBetweenAStartTokenAndAnEndTokenItHolds()
        Dim main As frmMain = Contacts()
        AddContact(main, "Ravi Rao", "Rs. 12.")
        ProgramSession.Invoke(main, "ShowFinder")
        Dim finder As frmFinder = My.Forms.frmFinder
        finder.cboFields.SelectedIndex = Enumerable.Range(0, finder.cboFields.Items.Count).First(Function(i) VB6.GetItemData(finder.cboFields, i) = -99)
        finder.txtFind.Text = "Ravi Rao"
        ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
        ProgramSession.Invoke(finder, "cmdStatistic_Click", finder.cmdStatistic, EventArgs.Empty)
        finder.cboStatField.SelectedIndex = finder.cboStatField.Items.Cast(Of Object)().ToList().FindIndex(Function(i) finder.lvReport.Columns(VB6.GetItemData(finder.cboStatField, finder.cboStatField.Items.IndexOf(i))).Text = Class5.dbcontact_0.FieldDefineName(DBContact.ContactFields.Company))
        ' The end token "." also stands in the start token "Rs. ".
        finder.txtStatTag.Text = "Rs. *."
        Dim folder As String = IO.Path.Combine(Application.StartupPath, "Language", "tst")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllLines(IO.Path.Combine(folder, "Language.ini"), {"21927=%1;%2;%3"})
        Try
            Language.LanguageCode = "tst"
            ProgramSession.Invoke(finder, "cmdSum_Click", finder.cmdSum, EventArgs.Empty)
        Finally
            Language.LanguageCode = ""
            IO.Directory.Delete(folder, True)
        End Try
        Dim result As String = finder.txtResult.Text
        finder.Close()
        Assert.Equal("1;1;Rs. 12.", result)
    End Sub

    <Fact>
    Public Sub FindWindowFindsATaskAndANoteOnTheirPages()
        Dim main As frmMain = Contacts()
        ' From the tasks module (9) and the notes module (11), the find window opens on their page
        ' (3 and 4), its search panel on that page; the item made there is found in all fields.
        For Each kind As Object() In {New Object() {9S, "Button_38_Activate", DBTask.TaskFields.Subject}, New Object() {11S, "Button_39_Activate", DBNote.NoteFields.Subject}}
            ProgramSession.Invoke(main, "method_15", kind(0))
            ProgramSession.Invoke(main, kind(1), Nothing, EventArgs.Empty)
            Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
            w.Value(kind(2)) = "Findable " & kind(0)
            w.Save()
            w.Close()
            ProgramSession.Invoke(main, "ShowFinder")
            Dim finder As frmFinder = My.Forms.frmFinder
            Assert.Equal(If(kind(0) = 9S, 2, 3), finder.TabStrip.SelectedIndex)
            Assert.Same(finder.TabStrip.SelectedTab, finder.PanelSearch.Parent)
            finder.cboFields.SelectedIndex = Enumerable.Range(0, finder.cboFields.Items.Count).First(Function(i) VB6.GetItemData(finder.cboFields, i) = -99)
            finder.txtFind.Text = "Findable " & kind(0)
            ProgramSession.Invoke(finder, "cmdFind_Click", finder.cmdFind, EventArgs.Empty)
            Assert.Equal({"Findable " & kind(0)}, Rows(finder.lvReport))
            finder.Close()
        Next
        ProgramSession.Invoke(main, "method_15", CShort(1))
    End Sub

    <Fact>
    Public Sub QuickSearchOfAFolderFindsItsContactsAndNotesEachTime()
        Dim main As frmMain = Contacts()
        AddContact(main, "Olive Stone", "")
        ' A folder picked, a word typed, and the search box's "this folder" item (menuItem_94,
        ' DoSearch(False, False)), twice: the second time, the tree's search node is there from the first.
        For Each time As Integer In {1, 2}
            main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0").Nodes("C_1")
            Class5.textBox_0.Text = "olive"
            ProgramSession.Invoke(main, "DoSearch", False, False)
            Assert.Equal({"Olive Stone"}, Rows(main.lvListView))
        Next
        ProgramSession.Invoke(main, "method_15", CShort(11))
        Dim folder As TreeNode = main.tvInfo.Nodes("C_0").Nodes("C_1")
        main.tvInfo.SelectedNode = folder
        ProgramSession.Invoke(main, "Button_39_Activate", Nothing, EventArgs.Empty)
        Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
        w.Value(DBNote.NoteFields.Subject) = "Olive oil"
        w.Save()
        w.Close()
        For Each time As Integer In {1, 2}
            main.tvInfo.SelectedNode = folder
            Class5.textBox_0.Text = "olive"
            ProgramSession.Invoke(main, "DoSearch", False, False)
            Assert.Equal({"Olive oil"}, Rows(main.lvInfo))
        Next
        Class5.textBox_0.Text = ""
        ProgramSession.Invoke(main, "SearchText_CheckEmpty", Class5.textBox_0, EventArgs.Empty)
        ProgramSession.Invoke(main, "method_15", CShort(1))
    End Sub

    ' The print dialog as the File menu's print opens it for the module shown (method_352 without
    ' its ShowDialog), printing through a controller that draws the pages into bitmaps; the pages.
    Private Shared Function Print(ByVal main As frmMain, ByVal style As Integer, Optional ByVal copies As Integer = 1, Optional ByRef dialog As frmPrint = Nothing) As Drawing.Printing.PreviewPageInfo()
        ProgramSession.Invoke(main, "MapViewState")
        dialog = My.Forms.frmPrint
        dialog.Show()
        ' With no printer the dialog would stop at a message: the CUPS queue of .ci/print-server.
        Assert.NotEqual("", dialog.cboPrinter.Text)
        Assert.True(dialog.PrintDocument_0.PrinterSettings.IsValid)
        dialog.lstStyle.SelectedIndex = style
        dialog.txtCopies.Value = copies
        Dim pages As New Drawing.Printing.PreviewPrintController
        dialog.PrintDocument_0.PrintController = pages
        ProgramSession.Invoke(dialog, "cmdOK_Click", dialog.cmdOK, EventArgs.Empty)
        dialog.Close()
        dialog.Dispose()
        Return pages.GetPreviewPageInfo()
    End Function

    ' A private field of the print dialog.
    Private Shared Function Field(ByVal dialog As frmPrint, ByVal name As String) As Object
        Return GetType(frmPrint).GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(dialog)
    End Function

    ' The share of a page's pixels that are not white.
    Private Shared Function Inked(ByVal page As Drawing.Printing.PreviewPageInfo) As Double
        Dim picture As New Drawing.Bitmap(page.Image)
        Dim dark As Integer
        For x As Integer = 0 To picture.Width - 1 Step 4
            For y As Integer = 0 To picture.Height - 1 Step 4
                If picture.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
            Next
        Next
        Return dark / ((picture.Width \ 4) * (picture.Height \ 4))
    End Function

    <Fact>
    Public Sub PrintOfContactsTheCalendarMonthAndTasks()
        Dim main As frmMain = Contacts()
        AddContact(main, "Pia Stone", "Stone Ltd")
        AddContact(main, "Paul Brook", "Brook Ltd")
        ProgramSession.Invoke(main, "RefreshContactList")
        For Each row As ListViewItem In main.lvListView.Items
            row.Selected = row.Text = "Pia Stone" Or row.Text = "Paul Brook"
        Next
        ' The contact list (style 0) and the cards (style 1) of the rows selected; the list heads
        ' the two with their index letter once.
        Dim dialog As frmPrint = Nothing
        For Each style As Integer In {0, 1}
            Dim pages As Drawing.Printing.PreviewPageInfo() = Print(main, style, 1, dialog)
            Assert.NotEmpty(pages)
            Assert.True(Inked(pages(0)) > 0, "contacts " & style)
            If style = 0 Then Assert.Equal(1, dialog.rtxtTmp.Lines.Count(Function(text) Trim(text) = "P"))
        Next
        ' A Monday's short weekday is the Monday's under a culture whose week starts on Monday.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using days As New frmPrint
                Assert.Equal("M", ProgramSession.Invoke(days, "method_9", New Date(2027, 3, 8)))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        ' The calendar module prints its month, in two copies.
        ProgramSession.Invoke(main, "method_15", CShort(7))
        Dim month As Drawing.Printing.PreviewPageInfo() = Print(main, 0, 2)
        Assert.Equal(2, month.Length)
        Assert.True(Inked(month(1)) > 0, "month")

        ' The task list (style 1) prints a task's start date in its first column.
        ProgramSession.Invoke(main, "method_15", CShort(9))
        ProgramSession.Invoke(main, "Button_38_Activate", main.Button_38, EventArgs.Empty)
        Dim task As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
        task.Value(DBTask.TaskFields.Subject) = "Print task"
        task.Value(DBTask.TaskFields.StartDate) = New Date(2027, 3, 10)
        Dim id As Integer = task.Save()
        task.Close()
        Dim page As New Drawing.Bitmap(Print(main, 1, 1, dialog).Single().Image)
        ' The rows are the task list's (their ids in w, their heights in ad, from 1): the task's row.
        Dim ids() As Integer = Field(dialog, "w"), heights() As Integer = Field(dialog, "ad")
        Dim line As Integer = Array.IndexOf(ids, id)
        Assert.True(line > 0, "task row")
        Dim edges() As Integer = Field(dialog, "int_15")
        Dim top As Integer = CInt(Field(dialog, "short_3")) + dialog.int_3 + CInt(Field(dialog, "int_9")) + heights.Skip(1).Take(line - 1).Sum()
        Dim dark As Integer
        For x As Integer = edges(1) + 2 To edges(2) - 2
            For y As Integer = top + 2 To top + heights(line) - 6
                If page.GetPixel(x, y).GetBrightness() < 0.7 Then dark += 1
            Next
        Next
        Assert.True(dark > 0, "start date")

        ' A task list longer than a page prints its rows on the later pages too.
        Dim longTasks As New List(Of Integer)
        For Each subject As String In {"Long task 1", "Long task 2"}
            ProgramSession.Invoke(main, "Button_38_Activate", main.Button_38, EventArgs.Empty)
            task = Application.OpenForms.OfType(Of ItemWindow)().Last()
            task.Value(DBTask.TaskFields.Subject) = subject
            task.Value(DBTask.TaskFields.Body) = String.Join(vbCrLf, Enumerable.Repeat("Note line", 60))
            longTasks.Add(task.Save())
            task.Close()
        Next
        Dim sheets As Drawing.Printing.PreviewPageInfo() = Print(main, 1, 1, dialog)
        Assert.True(sheets.Length > 1, "pages")
        edges = Field(dialog, "int_15")
        Dim rowsTop As Integer = CInt(Field(dialog, "short_3")) + dialog.int_3 + CInt(Field(dialog, "int_9"))
        dark = 0
        For Each sheet As Drawing.Printing.PreviewPageInfo In sheets.Skip(1)
            page = New Drawing.Bitmap(sheet.Image)
            For x As Integer = edges(3) + 2 To edges(4) - 2 Step 2
                For y As Integer = rowsTop + 2 To page.Height - 1 Step 4
                    If page.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                Next
            Next
        Next
        For Each longTask As Integer In longTasks
            Class5.dbtask_0.Delete(longTask, True)
        Next
        Assert.True(dark > 0, "rows of the later pages")
    End Sub

    ' The import and export wizard as the File menu opens it (MenuItem_59 without its ShowDialog):
    ' the action of the given item data chosen, the file named, then Next until the last page
    ' (choose, when given, sets the wizard's boxes before each Next).
    Private Shared Function Wizard(ByVal action As Integer, ByVal file As String, Optional ByVal one As Boolean = False, Optional ByVal choose As Action(Of frmWizard) = Nothing) As frmWizard
        Dim w As frmWizard = My.Forms.frmWizard
        w.short_1 = 0
        w.short_2 = 0
        w.Show()
        w.lstAction.SelectedIndex = Enumerable.Range(0, w.lstAction.Items.Count).First(Function(i) VB6.GetItemData(w.lstAction, i) = action)
        For [step] As Integer = 1 To 6
            If choose IsNot Nothing Then choose(w)
            ProgramSession.Invoke(w, "cmdNext_Click", w.cmdNext, EventArgs.Empty)
            ' The file its file dialog picks (an import's list of files too).
            If w.txtFileName.Text = "" Then
                w.txtFileName.Text = file
                GetType(frmWizard).GetField("string_2", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(w, New String() {file})
            End If
            w.chkOne.Checked = one
            If w.cmdCancel.Text = ResourceStrings.GetString(20002) Then Exit For
        Next
        Assert.Equal(ResourceStrings.GetString(20002), w.cmdCancel.Text)
        Return w
    End Function

    <Fact>
    Public Sub ContactsAreExportedToCsvAndImportedFromIt()
        Dim main As frmMain = Contacts()
        AddContact(main, "Ora Penn", "Penn Works")
        ProgramSession.Invoke(main, "RefreshContactList")
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "contacts.csv")
        Wizard(2, file).Close()
        Assert.Contains("Penn Works", IO.File.ReadAllText(file))

        ' The import of that file (its columns mapped to the fields of the same names) adds the contact again.
        Wizard(-2, file).Close()
        Assert.Equal("2", Class5.dbcontact_0.Query("select count(*) from main where FullName='Ora Penn' and CompanyName='Penn Works' and DeletedTime=''"))
    End Sub

    <Fact>
    Public Sub ContactsGoThroughAVCardFileAndTheCalendarBecomesAWebSite()
        ' Contacts to one vCard file (the wizard's one-file choice), and the file imported again.
        Dim main As frmMain = Contacts()
        AddContact(main, "Vic Card", "Card Co")
        ProgramSession.Invoke(main, "RefreshContactList")
        For Each row As ListViewItem In main.lvListView.Items
            row.Selected = row.Text = "Vic Card"
        Next
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "cards.vcf")
        Wizard(1, file, True).Close()
        Assert.Contains("FN:Vic Card", IO.File.ReadAllText(file))
        Wizard(-1, file).Close()
        Assert.Equal("2", Class5.dbcontact_0.Query("select count(*) from main where FullName='Vic Card' and CompanyName='Card Co' and DeletedTime=''"))

        ' The calendar as a web site: the page named, its frames beside it.
        ProgramSession.Invoke(main, "method_15", CShort(7))
        file = IO.Path.Combine(ProgramSession.Folder, "site.htm")
        Wizard(3, file).Close()
        Assert.Contains("header.htm", IO.File.ReadAllText(file))
        For Each frame As String In {"header.htm", "footer.htm", "contacts.htm", "m" & main.dateTime_0.ToString("yyyyMM") & ".htm"}
            Assert.True(IO.File.Exists(Class5.AddNetSlash(IO.Path.GetDirectoryName(file)) & frame), frame)
        Next
    End Sub

    <Fact>
    Public Sub ContactListPageLinksASecureWebAddressAsItIs()
        ' The contact list with a web page column, written as a web page by the wizard.
        Dim main As frmMain = Contacts()
        ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
        Dim w As ItemWindow = Application.OpenForms.OfType(Of ItemWindow)().Last()
        w.Box(DBContact.ContactFields.FullName).Text = "Sia Link"
        w.Box(DBContact.ContactFields.WebPage).Text = "https://sia.example"
        w.Save()
        w.Close()
        Dim columns() As Object = Class5.ColumnOrder
        Class5.ColumnOrder = New Object() {"10"}
        Try
            ProgramSession.Invoke(main, "RefreshContactList")
            Dim file As String = IO.Path.Combine(ProgramSession.Folder, "list.htm")
            Wizard(3, file).Close()
            Assert.Contains("<a href=""https://sia.example"">", IO.File.ReadAllText(file))
        Finally
            Class5.ColumnOrder = columns
            ProgramSession.Invoke(main, "RefreshContactList")
        End Try
    End Sub

    <Fact>
    Public Sub CalendarSiteOfAnEndDateBeforeTheStartIsWritten()
        ' The dates chosen on the wizard's date page, the end two days before the start.
        Dim main As frmMain = Contacts()
        ProgramSession.Invoke(main, "method_15", CShort(7))
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "backwards.htm")
        Wizard(3, file, choose:=Sub(w) w.cboEnd.DateValue = w.cboStart.DateValue.AddDays(-2)).Close()
        ProgramSession.Invoke(main, "method_15", CShort(1))
        Assert.Contains("header.htm", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub TasksImportedFromCsvAreLinkedToTheirParents()
        ' Two parents whose UIDs are one the start of the other, the child of the longer one first;
        ' the tasks module opened after the calendar, whose date the wizard's date page takes.
        Dim main As frmMain = Contacts()
        ProgramSession.Invoke(main, "method_15", CShort(7))
        ProgramSession.Invoke(main, "method_15", CShort(9))
        Dim uid As String = "T" & Guid.NewGuid().ToString("N")
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "tasks.csv")
        IO.File.WriteAllLines(file, {"ID,ParentID," & ResourceStrings.GetString(21342),
                                     uid & "-10,,Parent ten", uid & "-1,,Parent one",
                                     uid & "-c10," & uid & "-10,Child of ten", uid & "-c1," & uid & "-1,Child of one"})
        Wizard(-2, file).Close()
        ProgramSession.Invoke(main, "method_15", CShort(1))
        For Each n As String In {"10", "1"}
            Dim parent As String = Class5.dbtask_0.Query("select ROWID from main where UID='" & uid & "-" & n & "'")
            Assert.NotEqual("", parent)
            Assert.Equal(parent, Class5.dbtask_0.Query("select Parent from main where UID='" & uid & "-c" & n & "'"))
        Next
    End Sub

    <Fact>
    Public Sub WizardBrowseOpensTheFileDialogOfTheVCardAndICalendarImports()
        ' The file box of these imports is read-only: the Browse button's dialog, whose filter is a
        ' text id, is the only way to name the file. The language file the build puts beside the
        ' program, taken into the test host's folder under a code of the test's own.
        Dim main As frmMain = Contacts()
        Dim previous As String = Class5.LanguageCode
        Dim code As String = "t" & Guid.NewGuid().ToString("N")
        Dim folder As String = IO.Path.Combine(Application.StartupPath, "Language", code)
        IO.Directory.CreateDirectory(folder)
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language", "enu", "Language.ini"), IO.Path.Combine(folder, "Language.ini"))
        Class5.LanguageCode = code
        Try
            For Each import As Short() In {New Short() {1, -1}, New Short() {7, -5}}
                ProgramSession.Invoke(main, "method_15", import(0))
                Dim w As frmWizard = My.Forms.frmWizard
                w.short_1 = 0
                w.short_2 = 0
                w.Show()
                w.lstAction.SelectedIndex = Enumerable.Range(0, w.lstAction.Items.Count).First(Function(i) VB6.GetItemData(w.lstAction, i) = import(1))
                ProgramSession.Invoke(w, "cmdNext_Click", w.cmdNext, EventArgs.Empty)
                Assert.True(w.txtFileName.ReadOnly)
                ' The dialog, once open, is closed (it is modal).
                Dim opened As Boolean
                ProgramSession.Answer(Sub() ProgramSession.Invoke(w, "cmdBrowse_Click", w.cmdBrowse, EventArgs.Empty),
                                      Sub(dialog)
                                          opened = True
                                          dialog.Close()
                                      End Sub)
                w.Close()
                Assert.True(opened, "file dialog of " & import(1))
            Next
        Finally
            Class5.LanguageCode = previous
            IO.Directory.Delete(folder, True)
            ProgramSession.Invoke(main, "method_15", CShort(1))
        End Try
    End Sub

    ' The wizard on its backup (7) or restore (8) page, as the File menu's backup and restore open it.
    Private Shared Function BackupWizard(ByVal backup As Boolean, ByVal folder As String) As frmWizard
        Dim w As frmWizard = My.Forms.frmWizard
        w.short_2 = If(backup, 7S, 0S)
        w.short_1 = If(backup, 0S, 8S)
        w.Show()
        If folder <> "" Then w.txtFolder.Text = folder
        Return w
    End Function

    <Fact>
    Public Sub DataIsBackedUpAndRestored()
        Dim main As frmMain = Contacts()
        AddContact(main, "Bea Backup", "")
        ' The folder with its separator, so the program's "\" joins are not needed (the tests run without MONO_IOMAP).
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "bak" & Guid.NewGuid().ToString("N")) & "/"
        IO.Directory.CreateDirectory(folder)

        ' Backup (MenuItem_40): the data files copied to the folder, which the wizard offers next time.
        Assert.True(Class5.smethod_56(False, 3))
        Dim w As frmWizard = BackupWizard(True, folder)
        ProgramSession.Invoke(w, "cmdNext_Click", w.cmdNext, EventArgs.Empty)
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "contacts.wpx")))
        Assert.Equal(folder, BackupWizard(True, "").txtFolder.Text)
        My.Forms.frmWizard.Close()

        ' A contact made after it is gone once the backup is restored (MenuItem_41): the OK of the
        ' wizard's question logs every user out and copies the backup back, then the main window
        ' logs on again (method_354: the modules saved, the login dialog, the main window set up).
        Dim later As Integer = AddContact(main, "Cy After", "")
        w = BackupWizard(False, folder)
        Class5.user_0.Logout()
        ProgramSession.Invoke(w, "PasswordSelect", False, Class5.user_0.GetUsersList())
        LogOn(main)
        Assert.Equal("1", Class5.dbcontact_0.Query("select count(*) from main where FullName='Bea Backup'"))
        Assert.Equal("", Class5.dbcontact_0.Query("select ROWID from main where ROWID=" & later))
    End Sub

    <Fact>
    Public Sub SettingsTemplateIsExportedAndImported()
        Contacts()
        Class5.smethod_87("Calendar", "NT_3", "Tpl meeting")
        Class5.smethod_87("Task", "NT_4", "Tpl urgent")
        Dim clients As Integer = Class5.dbcontact_0.Group2Pointer("\Tpl\Clients\")
        ' The first custom field named, a list of two values (its type and values as the options store them).
        Class5.smethod_87("Fields", "CUSTOMFIELD_1", "Colour")
        Class5.smethod_87("Fields", "Type_1", 2)
        Class5.smethod_87("Fields", "Items_1", "Red" & vbTab & "Blue")
        Class5.dbcontact_0.GetFieldCaption()

        ' Export (MenuItem_80): the first Next lists the eight parts, all checked. The last Next
        ' writes them to the file its save dialog names (Export) and ends at a message: the parts'
        ' own writers write them here.
        Dim dialog As New frmTemplate
        dialog.Show()
        dialog.optExport.Checked = True
        ProgramSession.Invoke(dialog, "cmdNext_Click", dialog.cmdNext, EventArgs.Empty)
        Assert.Equal(8, dialog.lvItems.CheckedItems.Count)
        Dim file As String = IO.Path.Combine(ProgramSession.Folder, "template.xml")
        Using writer As New Xml.XmlTextWriter(file, Nothing)
            writer.WriteStartElement("WinPIM_Template")
            writer.WriteElementString("Contacts_Group", Class5.dbcontact_0.GetAllGroups())
            For Each part As String() In {New String() {"Contacts_Fields", "WriteContacts_Fields"}, New String() {"Calendar_Style", "WriteCalendar_leg"}, New String() {"Task_Style", "WriteTask_leg"}}
                writer.WriteStartElement(part(0))
                ProgramSession.Invoke(dialog, part(1), writer)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End Using
        dialog.Close()

        ' Import into data changed since: Next after the open dialog lists the file's parts
        ' (TreeInitAllPackages); Import, which ends at a message, reads each with its own member.
        Class5.smethod_87("Calendar", "NT_3", "changed")
        Class5.smethod_87("Task", "NT_4", "changed")
        Class5.dbcontact_0.Delete(clients, True)
        Class5.smethod_87("Fields", "CUSTOMFIELD_1", "")
        Class5.smethod_87("Fields", "Type_1", 0)
        Class5.smethod_87("Fields", "Items_1", "")
        Assert.DoesNotContain("\Tpl\Clients\", Class5.dbcontact_0.GetAllGroups())
        dialog = New frmTemplate
        dialog.Show()
        dialog.optImport.Checked = True
        GetType(frmTemplate).GetField("strfile", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(dialog, file)
        Assert.True(CBool(ProgramSession.Invoke(dialog, "TreeInitAllPackages")))
        Assert.Equal({"Contacts_Group", "Contacts_Fields", "Calendar_Style", "Task_Style"}, dialog.lvItems.Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToArray())
        Dim doc As New Xml.XmlDocument
        doc.Load(file)
        ProgramSession.Invoke(dialog, "Contacts_Group_Import", doc.SelectSingleNode("//Contacts_Group").InnerText)
        ProgramSession.Invoke(dialog, "Contacts_fields_Import", doc.SelectSingleNode("//Contacts_Fields"))
        ProgramSession.Invoke(dialog, "Calendar_style_Import", doc.SelectSingleNode("//Calendar_Style"))
        ProgramSession.Invoke(dialog, "Task_Style_Import", doc.SelectSingleNode("//Task_Style"))
        ' An XML file that is no template lists nothing, and Next shows its message.
        IO.File.WriteAllText(file, "<Other/>")
        Assert.False(CBool(ProgramSession.Invoke(dialog, "TreeInitAllPackages")))
        dialog.Close()
        Assert.Equal("Tpl meeting", CStr(Class5.smethod_86("Calendar", "NT_3", "")))
        Assert.Equal("Tpl urgent", CStr(Class5.smethod_86("Task", "NT_4", "")))
        Assert.Contains("\Tpl\Clients\", Class5.dbcontact_0.GetAllGroups())
        Assert.Equal("Colour", Class5.dbcontact_0.FieldDefineName(46))
        Assert.Equal("2", CStr(Class5.smethod_86("Fields", "Type_1", "")))
        Assert.Equal("Red" & vbTab & "Blue", CStr(Class5.smethod_86("Fields", "Items_1", "")))
        Class5.smethod_87("Fields", "CUSTOMFIELD_1", "")
        Class5.smethod_87("Fields", "Type_1", 0)
        Class5.dbcontact_0.GetFieldCaption()
    End Sub
End Class

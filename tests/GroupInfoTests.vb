Imports System.IO
Imports System.Windows.Forms
Imports WinPIM15
Imports Xunit

''' <summary>A folder's counts, the vCard of a contact row, the options' country list and the finder's calendar search.</summary>
Public Class GroupInfoTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder under a fresh GUID, so the data files of
    ''' parallel instances never share a path. The trailing slash lets file names be appended
    ''' directly.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "grp" & Guid.NewGuid().ToString("N")) & "/"

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>
    ''' Errors during deletion are swallowed, so a file that is still locked cannot turn a passed
    ''' test into a failure.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(folder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row under the given parent row id and returns the new row id. Item type 9 is set
    ''' only when isFolder is true, and the counts below treat those rows differently from plain
    ''' items.
    ''' </summary>
    Private Function AddContact(ByVal db As DBContact, ByVal name As String, ByVal parent As Integer, Optional ByVal isFolder As Boolean = False) As Integer
        db.NewContact()
        db.SetField(DBContact.ContactFields.FullName, name)
        db.SetField(DBContact.ContactFields.Group, parent)
        If isFolder Then db.SetField(DBContact.ContactFields.ItemType, 9)
        Return db.AddContact()
    End Function

    <Fact>
    Public Sub FolderCountsLiveItemsWithItsSubfoldersAndTheRecentOnesAsNew()
        Dim db As New DBContact
        db.OpenDB(folder & "contacts.wpx")
        ' The tree built here has Work under row 1 and Team inside Work. Work holds two items
        ' directly. Team holds one live item and one deleted item. One more item sits directly
        ' under row 1.
        Dim work As Integer = AddContact(db, "Work", 1, True)
        Dim team As Integer = AddContact(db, "Team", work, True)
        AddContact(db, "Ann", work)
        Dim old As Integer = AddContact(db, "Bob", work)
        AddContact(db, "Cy", team)
        db.Delete(AddContact(db, "Dee", team))
        AddContact(db, "Eve", 1)
        ' Backdating one of Work's own items leaves the other one recent, so the non-recursive
        ' counts are 2 total and 1 new. With subfolders, Team's live item raises them to 3 and 2.
        ' Neither the deleted item nor the folder rows are counted.
        db.Execute("update main set ModifyTime='2000-01-01 00:00:00' where ROWID=" & old)

        Dim total, unread As Integer
        db.GetGroupInfo(work, total, unread, False)
        Assert.Equal(2, total)
        Assert.Equal(1, unread)
        db.GetGroupInfo(work, total, unread, True)
        Assert.Equal(3, total)
        Assert.Equal(2, unread)
        ' Only the direct item counts here; Work, a folder row under row 1, is not included.
        db.GetGroupInfo(1, total, unread, False)
        Assert.Equal(1, total)
        db.CloseDB()
    End Sub

    <Fact>
    Public Sub ContactRowGivesItsVCard()
        Dim db As New DBContact
        db.OpenDB(folder & "contacts.wpx")
        db.NewContact()
        db.SetField(DBContact.ContactFields.FullName, "Ann Lee")
        db.SetField(DBContact.ContactFields.Email1, "ann@example.org")
        db.SetField(DBContact.ContactFields.Company_City, "Oslo")
        Dim id As Integer = db.AddContact()
        ' The expected card puts the company city in the locality slot of a work ADR line, after
        ' three empty slots.
        Dim card As String = db.ExportvCard(id, "", "")
        Assert.StartsWith("BEGIN:VCARD", card)
        Assert.Contains("FN:Ann Lee", card)
        Assert.Contains("EMAIL;TYPE=INTERNET:ann@example.org", card)
        Assert.Contains("ADR;TYPE=WORK:;;;Oslo;;;", card)
        ' A row id past the one just added gives an empty string rather than an error.
        Assert.Equal("", db.ExportvCard(id + 1, "", ""))
        db.CloseDB()
    End Sub

    <Fact>
    Public Sub CountryListIsTheInfoListNamedByTheCode()
        Dim notes As New DBNote
        notes.OpenDB(folder & "note2_index.wpx")
        ' The first file names the list code. The second holds that list as a flat Items value
        ' whose groups follow Fields. The test expects only the first column of each group to
        ' reach the combo.
        File.WriteAllText(folder & "WinPIMInfo.xml", "<Info><WinPIMInfo><Code>Countries</Code></WinPIMInfo></Info>")
        File.WriteAllText(folder & "info_world.xml", "<Info><Countries><Fields>Name,Dial</Fields><Items>Norway,47,Japan,81</Items></Countries></Info>")
        Dim combo As New ComboBox
        notes.LoadInfo(notes.GetInfo("WinPIMInfo", "Code", ""), combo)
        Assert.Equal({"Norway", "Japan"}, combo.Items.Cast(Of String)().ToArray())
        notes.CloseDB()
    End Sub

    <Fact>
    Public Sub FinderCalendarPageSearchesTheCalendarColumns()
        Dim calendar As New DBAppointment
        calendar.OpenDB(folder & "calendar.wpx")
        ' The test opens the calendar database before building the condition, and it expects the
        ' condition to contain a like-clause on the Location column.
        Assert.Contains("[Location] like '%x%'", WinPIM15.Common.InAllFields(30114, "x", ""))
        calendar.CloseDB()
    End Sub
End Class

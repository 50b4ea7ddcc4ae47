Imports WinPIM
Imports Xunit

''' <summary>The start: a login to a new data folder opens its data files for the main window.</summary>
Public Class StartTests
    <Fact>
    Public Sub LoginToANewFolderOpensItsDataFilesForTheMainWindow()
        Dim main As frmMain = ProgramSession.Main()
        Assert.Equal(ProgramSession.Folder, Class5.DataFolder)
        Assert.Equal(ProgramSession.User, Class5.string_4)
        Assert.True(Class5.gIsAdmin)
        Assert.True(Class5.bool_15)
        Assert.True(IO.File.Exists(ProgramSession.Folder & "contacts.wpx"))
        Assert.Equal(CStr(Class5.dbcontact_0.Login(ProgramSession.User, ProgramSession.Password, "")), Class5.dbcontact_0.UserID(ProgramSession.User))
        Assert.NotEqual(-1, CInt(Class5.CurrentView))
    End Sub
End Class

Imports System.Globalization

Namespace WinPIM15
    ''' <summary>The counts a folder's status shows.</summary>
    Partial Public Class DBDirect
        ''' <summary>
        ''' The live items (not deleted, folders aside) of a folder, and of every folder under it
        ''' when withSubfolders, in total; unread the new ones among them: contacts and notes keep
        ''' no read state, so an item counts as new while it was changed (ModifyTime) within the
        ''' user's recent period, the one the contact tree's Recent node shows (Contact\Recent_Date:
        ''' 1 today, 2 the last week (the default), 3 the last month).
        ''' </summary>
        Public Sub GetGroupInfo(ByVal groupId As Integer, ByRef total As Integer, ByRef unread As Integer, ByVal withSubfolders As Boolean)
            Dim folders As String = CStr(groupId), found As String = folders
            Do While withSubfolders AndAlso found <> ""
                found = Query("select ROWID from main where Type=9 and length(DeletedTime)=0 and Parent in (" & found & ") and ROWID not in (" & folders & ")").Replace(ChrW(0), ",")
                If found <> "" Then folders &= "," & found
            Loop
            Dim since As Date
            Select Case CInt(Val(Common.ReadIni(UserSettingsFile(), "Contact", "Recent_Date", "2")))
                Case 1
                    since = Today
                Case 3
                    since = Today.AddMonths(-1)
                Case Else
                    since = Today.AddDays(-7)
            End Select
            Dim counts() As String = Split(Rows(conn, "select count(*),total(ModifyTime>=@p0) from main where Type<>9 and length(DeletedTime)=0 and Parent in (" & folders & ")",
                                                New Object() {since.ToString(DateFormat, CultureInfo.InvariantCulture)}), ChrW(1))
            total = CInt(Val(counts(0)))
            unread = If(counts.Length > 1, CInt(Val(counts(1))), 0)
        End Sub
    End Class
End Namespace

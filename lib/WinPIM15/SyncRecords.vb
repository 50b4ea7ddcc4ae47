Imports System.Data.SQLite

Namespace WinPIM15
    ''' <summary>
    ''' The items of one data file as the sync clients exchange them (cFolderSync with another
    ''' data folder, cSyncNet with the web service). Items are matched by UID; of two copies the
    ''' one changed last (ModifyTime, or DeletedTime for an item deleted to the recycle bin) wins
    ''' and keeps its times; an item's folder goes by its path of folder names ("\Work\Clients",
    ''' made where it is missing); a note's or mail's body goes with it.
    ''' </summary>
    Friend NotInheritable Class SyncRecords
        Implements IDisposable

        ''' <summary>One item: its columns (without ROWID and Parent), folder path and body.</summary>
        Friend Class Record
            ''' <summary>
            ''' UID is the key that Apply uses to find the local copy of an item.
            ''' </summary>
            Public UID As String
            ''' <summary>
            ''' This holds the later of ModifyTime and DeletedTime, compared as text. Apply compares
            ''' it with the local copy to choose the winner.
            ''' </summary>
            Public Changed As String
            ''' <summary>
            ''' The folder names from the top down, such as "Work\Clients". A Parent that is not a
            ''' folder is written "#n".
            ''' </summary>
            Public Folder As String
            ''' <summary>
            ''' Every column of the row except ROWID and Parent, including UID and the times. Column
            ''' names match without regard to case.
            ''' </summary>
            Public Fields As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            ''' <summary>
            ''' This stays Nothing when there is no body file or no body row. Apply then leaves the
            ''' local body as it is.
            ''' </summary>
            Public Body As Object
            Public BodyText As String
        End Class

        Private ReadOnly conn As SQLiteConnection
        Private ReadOnly bodyConn As SQLiteConnection
        Private ReadOnly nameField As String
        ''' <summary>
        ''' These are the columns of this file's table. Apply writes only incoming fields named
        ''' here, so columns this file lacks are dropped.
        ''' </summary>
        Private ReadOnly columns As New List(Of String)
        ''' <summary>
        ''' The cache of folder paths. It is set back to Nothing after a folder is inserted, so the
        ''' new folder is found.
        ''' </summary>
        Private folders As Dictionary(Of Long, String)

        ''' <summary>Opens a data file (and its body file, "" for none) of a data folder.</summary>
        Friend Sub New(ByVal fileName As String, ByVal bodyFileName As String)
            conn = Connect(fileName)
            If bodyFileName <> "" Then bodyConn = Connect(bodyFileName)
            ' In the contacts file folders are named in FullName; in every other file they are
            ' named in Subject.
            nameField = If(LCase(IO.Path.GetFileName(Common.LocalPath(fileName))) = "contacts.wpx", "FullName", "Subject")
            Using cmd As New SQLiteCommand("PRAGMA table_info(main)", conn), r As SQLiteDataReader = cmd.ExecuteReader()
                While r.Read()
                    columns.Add(CStr(r("name")))
                End While
            End Using
        End Sub

        Private Shared Function Connect(ByVal fileName As String) As SQLiteConnection
            Dim c As New SQLiteConnection("Data Source=" & Common.LocalPath(fileName) & ";Version=3;")
            c.Open()
            Return c
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            conn.Dispose()
            If bodyConn IsNot Nothing Then bodyConn.Dispose()
        End Sub

        Private Function Command(ByVal c As SQLiteConnection, ByVal sql As String, ByVal ParamArray args() As Object) As SQLiteCommand
            Dim cmd As New SQLiteCommand(sql, c)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            Return cmd
        End Function

        Private Sub Run(ByVal c As SQLiteConnection, ByVal sql As String, ByVal ParamArray args() As Object)
            Using cmd As SQLiteCommand = Command(c, sql, args)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Nothing counts as "". The ordinal comparison gives the later time only when both strings
        ''' use the same fixed-width form. On a tie, a is returned.
        ''' </summary>
        Private Shared Function Later(ByVal a As String, ByVal b As String) As String
            Return If(String.CompareOrdinal(a & "", b & "") >= 0, a & "", b & "")
        End Function

        ' The path of every folder (rows of Type 9) by ROWID.
        Private Function FolderPaths() As Dictionary(Of Long, String)
            If folders IsNot Nothing Then Return folders
            Dim rows As New Dictionary(Of Long, KeyValuePair(Of Long, String))
            ' The result is built once and reused until FolderID clears it.
            Using cmd As SQLiteCommand = Command(conn, "select ROWID,Parent,[" & nameField & "] from main where Type=9"), r As SQLiteDataReader = cmd.ExecuteReader()
                While r.Read()
                    ' A null Parent counts as 0, which is no folder, so that folder is at the top.
                    rows(r.GetInt64(0)) = New KeyValuePair(Of Long, String)(If(IsDBNull(r(1)), 0, Convert.ToInt64(r(1))), Convert.ToString(r(2)))
                End While
            End Using
            folders = New Dictionary(Of Long, String)
            For Each id As Long In rows.Keys
                Dim path As String = rows(id).Value, parent As Long = rows(id).Key, depth As Integer
                ' The walk stops at a Parent that is no folder, at a folder that is its own
                ' parent, or after 100 steps, so a loop of folders cannot hang. For example,
                ' "Clients" under "Work" under 0 gives "Work\Clients".
                Do While rows.ContainsKey(parent) And parent <> id And depth < 100
                    path = rows(parent).Value & "\" & path
                    parent = rows(parent).Key
                    depth += 1
                Loop
                folders(id) = path
            Next
            Return folders
        End Function

        ' The ROWID of the folder with this path, made (with the folders above it) when missing;
        ' "#n" stands for a Parent that is no folder.
        Private Function FolderID(ByVal path As String) As Long
            ' "#0" gives 0, the top level. Any other "#n" puts the item back under row n
            ' unchanged.
            If path.StartsWith("#") Then Return CLng(Val(path.Substring(1)))
            ' This is a linear search. If two folders share a path, the one the dictionary yields
            ' first is used.
            For Each entry As KeyValuePair(Of Long, String) In FolderPaths()
                If entry.Value = path Then Return entry.Key
            Next
            Dim cut As Integer = path.LastIndexOf("\"c)
            ' A missing "Work\Clients" first resolves or creates "Work" by recursion. A path with
            ' no backslash goes under 0.
            Dim parent As Long = If(cut < 0, 0, FolderID(path.Substring(0, cut)))
            Run(conn, "insert into main (Type,Parent,[" & nameField & "],UID) values (9,@p0,@p1,@p2)", parent, path.Substring(cut + 1), Guid.NewGuid().ToString("N"))
            ' Clearing the cache lets the next call see the inserted row, so it returns the new
            ' ROWID.
            folders = Nothing
            Return FolderID(path)
        End Function

        ''' <summary>The items changed after the time given ("" for all), folders left out.</summary>
        Friend Function Records(ByVal since As String) As List(Of Record)
            Dim result As New List(Of Record)
            ' Folders and items without a UID are left out. An item with both times empty is left
            ' out even when since is "".
            Dim sql As String = "select * from main where ifnull(Type,0)<>9 and ifnull(UID,'')<>'' and (ifnull(ModifyTime,'')>@p0 or ifnull(DeletedTime,'')>@p0)"
            Using cmd As SQLiteCommand = Command(conn, sql, since & ""), r As SQLiteDataReader = cmd.ExecuteReader()
                While r.Read()
                    Dim item As New Record
                    Dim rowID As Long = 0
                    For i As Integer = 0 To r.FieldCount - 1
                        Dim name As String = r.GetName(i)
                        If String.Equals(name, "ROWID", StringComparison.OrdinalIgnoreCase) Then
                            rowID = r.GetInt64(i)
                        ElseIf String.Equals(name, "Parent", StringComparison.OrdinalIgnoreCase) Then
                            Dim parent As Long = If(IsDBNull(r(i)), 0, Convert.ToInt64(r(i)))
                            ' A Parent that is not among the folders is written as "#" and its
                            ' number, so FolderID on the other side gives the same number back.
                            item.Folder = If(FolderPaths().ContainsKey(parent), FolderPaths()(parent), "#" & parent)
                        Else
                            item.Fields(name) = r(i)
                        End If
                    Next
                    item.UID = Convert.ToString(item.Fields("UID"))
                    item.Changed = Later(Convert.ToString(item.Fields("ModifyTime")), Convert.ToString(item.Fields("DeletedTime")))
                    If bodyConn IsNot Nothing Then
                        ' The body row shares the item's ROWID in the body file.
                        Using bodyCmd As SQLiteCommand = Command(bodyConn, "select Body,BodyText from main where ROWID=@p0", rowID), b As SQLiteDataReader = bodyCmd.ExecuteReader()
                            If b.Read() Then
                                item.Body = b(0)
                                item.BodyText = Convert.ToString(b(1))
                            End If
                        End Using
                    End If
                    result.Add(item)
                End While
            End Using
            Return result
        End Function

        ''' <summary>Takes the items that are newer than (or missing from) this file; returns how many.</summary>
        Friend Function Apply(ByVal items As IEnumerable(Of Record)) As Integer
            Dim count As Integer
            For Each item As Record In items
                Dim rowID As Long = 0, local As String = Nothing
                ' local stays Nothing when no row has this UID, which makes the item an insert.
                Using cmd As SQLiteCommand = Command(conn, "select ROWID,ifnull(ModifyTime,''),ifnull(DeletedTime,'') from main where UID=@p0", item.UID), r As SQLiteDataReader = cmd.ExecuteReader()
                    If r.Read() Then
                        rowID = r.GetInt64(0)
                        local = Later(r.GetString(1), r.GetString(2))
                    End If
                End Using
                ' The local copy wins when it is the same age or newer. A tie never overwrites.
                If local IsNot Nothing AndAlso String.CompareOrdinal(local, item.Changed) >= 0 Then Continue For
                Dim names As New List(Of String), args As New List(Of Object)
                For Each field As KeyValuePair(Of String, Object) In item.Fields
                    If columns.Contains(field.Key, StringComparer.OrdinalIgnoreCase) Then
                        names.Add("[" & field.Key & "]")
                        args.Add(field.Value)
                    End If
                Next
                ' Parent is resolved from the path here, which creates any missing folders before
                ' the item row is written.
                names.Add("[Parent]")
                args.Add(FolderID(item.Folder))
                If rowID = 0 Then
                    Dim marks As New List(Of String)
                    For i As Integer = 0 To args.Count - 1
                        marks.Add("@p" & i)
                    Next
                    Run(conn, "insert into main (" & String.Join(",", names) & ") values (" & String.Join(",", marks) & ")", args.ToArray())
                    ' The new ROWID keys the body row written below.
                    rowID = conn.LastInsertRowId
                Else
                    Dim sets As New List(Of String)
                    For i As Integer = 0 To names.Count - 1
                        sets.Add(names(i) & "=@p" & i)
                    Next
                    ' The ROWID is the last parameter. With three names the sets use @p0 to @p2,
                    ' and the ROWID is @p3.
                    args.Add(rowID)
                    Run(conn, "update main set " & String.Join(",", sets) & " where ROWID=@p" & (args.Count - 1), args.ToArray())
                End If
                If bodyConn IsNot Nothing AndAlso item.Body IsNot Nothing Then
                    ' The body row is inserted or replaced by ROWID, so an update overwrites the
                    ' old body.
                    Run(bodyConn, "insert or replace into main (ROWID,BodyText,Body) values (@p0,@p1,@p2)", rowID, item.BodyText & "", item.Body)
                End If
                ' Inserts and updates both count; skipped items do not.
                count += 1
            Next
            Return count
        End Function
    End Class
End Namespace

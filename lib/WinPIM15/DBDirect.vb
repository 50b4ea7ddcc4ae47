Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace WinPIM15
    ''' <summary>
    ''' One data file of a data folder: an SQLite database holding the table main (ROWID, then
    ''' the columns of the class in the order of its *Fields enum), the table Categories, and in
    ''' contacts.wpx the table users (the other files of the folder reach it through an attached
    ''' contacts.wpx). It keeps a current record (SetPointer, GetField, SetField, Update, NewX,
    ''' AddX) and raises DBChange(action, ids, 0) when items are added (1, ids "id&lt;Tab&gt;parent"
    ''' with "&lt;Tab&gt;9" for a folder), deleted to the recycle bin (2), modified (3) or moved
    ''' (4); no event is raised inside a BeginTransaction/Commit pair.
    ''' Used alone for the users of a data folder (DataFolder, GetUsersList, Login, CreateUser ...)
    ''' and for other files (OpenDB, CreateDB). Query returns the rows joined by Chr(0) and the
    ''' columns of a row by Chr(1). Deleted items keep their row with DeletedTime set; folders are
    ''' rows of main with Type=9 and Parent the ROWID of their folder.
    ''' </summary>
    Partial Public Class DBDirect
        Inherits System.ComponentModel.Component

        Public Event DBChange(ByVal Action As Short, ByVal IDs As String, ByVal Flag As Short)
        Public Event BindRecordeChange()
        Public Event StatusTextChanged(ByVal Text As String)

        Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

        ' The session user, set by a login on the users of the data folder (DataFolder) or on the
        ' contacts file: Creator, Modifier and the settings file of every data file use it.
        Private Shared sessionID As Integer
        Private Shared sessionName As String = ""
        ' The last opened object of each class, which New Item() records read and write.
        Private Shared lastOpened As New Dictionary(Of Type, DBDirect)
        Private Shared locks As New Dictionary(Of String, FileStream)(StringComparer.OrdinalIgnoreCase)
        Private Shared lastUID As Long

        Private conn As SQLiteConnection
        Private bodyConn As SQLiteConnection
        Private folderPath As String = ""
        Private filePath As String = ""
        Private columnNames As New List(Of String)
        Private layoutTypes As New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase)
        Private layoutDefaults As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private transactionTag As String = ""
        Private loginID As Integer
        Private loginName As String = ""
        Private values() As String
        Private pointerID As Integer
        Private groupID As Integer
        Private buffer() As String
        Private knownUIDs As HashSet(Of String)
        Private usersOfFolder As Boolean
        Protected captions As New Dictionary(Of Integer, String)

#Region "Layout of a class (overridden by the data classes)"
        ''' <summary>The columns of main after ROWID, in field order: "Name" (text), "Name:I" (integer), "Name:D" (date), "Name:I:-1" (with a default).</summary>
        Protected Overridable ReadOnly Property Layout As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>The file name of the class in a data folder.</summary>
        Protected Friend Overridable ReadOnly Property DataFile As String
            Get
                Return "contacts.wpx"
            End Get
        End Property

        ''' <summary>The second file holding the bodies (ROWID = ROWID of main), "" for none.</summary>
        Protected Overridable ReadOnly Property BodyFile As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>Rows a new file starts with (root and standard folders).</summary>
        Protected Overridable Sub CreateDefaults()
        End Sub
#End Region

#Region "Files and folders"
        Private Shared Function LocalPath(ByVal path As String) As String
            If IO.Path.DirectorySeparatorChar <> "\"c Then path = path.Replace("\"c, "/"c)
            Return path
        End Function

        Private Shared Function Connect(ByVal path As String) As SQLiteConnection
            Dim c As New SQLiteConnection("Data Source=" & LocalPath(path) & ";Version=3;")
            c.Open()
            c.BindFunction(New SQLiteFunctionAttribute("Format$", 2, FunctionType.Scalar), New FormatFunction())
            Return c
        End Function

        ''' <summary>Format$(value, pattern) in the program's SQL: a stored date as Visual Basic formats
        ''' it (the finder's 'yyyy', 'mm', 'mmdd', 'yyyymmdd'); "" for a value that is no date.</summary>
        Private Class FormatFunction
            Inherits SQLiteFunction

            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Dim d As Date
                If Not Date.TryParse(Convert.ToString(args(0), CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return ""
                Return d.ToString(Convert.ToString(args(1)).Replace("m"c, "M"c), CultureInfo.InvariantCulture)
            End Function
        End Class

        ''' <summary>Opens the data file, creating it and its tables when they are missing.</summary>
        Public Sub OpenDB(ByVal path As String)
            CloseDB()
            conn = Connect(path)
            filePath = path
            folderPath = path.Substring(0, Math.Max(path.LastIndexOf("\"c), path.LastIndexOf("/"c)) + 1)
            layoutTypes.Clear()
            layoutDefaults.Clear()
            Dim defs As New List(Of String)
            For Each col As String In Layout.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts() As String = col.Split(":"c)
                Dim kind As Char = If(parts.Length > 1, parts(1)(0), "T"c)
                layoutTypes(parts(0)) = kind
                layoutDefaults(parts(0)) = If(parts.Length > 2, parts(2), If(kind = "I"c, "0", ""))
                defs.Add("[" & parts(0) & "] " & If(kind = "I"c, "INTEGER", "TEXT") & " DEFAULT '" & layoutDefaults(parts(0)) & "'")
            Next
            Dim isNew As Boolean = defs.Count > 0 AndAlso QueryValue("select count(*) from sqlite_master where name='main'") = "0"
            If isNew Then Run(conn, "CREATE TABLE main (ROWID INTEGER PRIMARY KEY, " & String.Join(", ", defs) & ")")
            Run(conn, "CREATE TABLE IF NOT EXISTS Categories (ROWID INTEGER PRIMARY KEY, Name TEXT)")
            If LCase(IO.Path.GetFileName(LocalPath(path))) = "contacts.wpx" OrElse defs.Count = 0 Then
                CreateUsersTable()
            ElseIf File.Exists(LocalPath(folderPath & "contacts.wpx")) Then
                Run(conn, "ATTACH DATABASE @p0 AS folderusers", LocalPath(folderPath & "contacts.wpx"))
            End If
            If BodyFile <> "" Then
                bodyConn = Connect(folderPath & BodyFile)
                Run(bodyConn, "CREATE TABLE IF NOT EXISTS main (ROWID INTEGER PRIMARY KEY, BodyText TEXT DEFAULT '', Body BLOB)")
            End If
            LoadColumns()
            lastOpened(Me.GetType()) = Me
            If isNew Then CreateDefaults()
            NewRecord()
            GetFieldCaption()
        End Sub

        Private Sub CreateUsersTable()
            Run(conn, "CREATE TABLE IF NOT EXISTS users (ROWID INTEGER PRIMARY KEY, name TEXT, email TEXT DEFAULT '', Password TEXT DEFAULT '', Rights INTEGER DEFAULT 0, IsGroup INTEGER DEFAULT 0, Groups TEXT DEFAULT ',')")
        End Sub

        ''' <summary>Creates a new file with the given SQL (and the users and Categories tables), then opens it.</summary>
        Public Sub CreateDB(ByVal path As String, ByVal createSql As String)
            CloseDB()
            conn = Connect(path)
            Run(conn, createSql)
            CloseDB()
            OpenDB(path)
        End Sub

        Public Sub CloseDB()
            If transactionTag <> "" Then Commit(transactionTag)
            If conn IsNot Nothing Then conn.Dispose()
            If bodyConn IsNot Nothing Then bodyConn.Dispose()
            conn = Nothing
            bodyConn = Nothing
            Dim last As DBDirect = Nothing
            If lastOpened.TryGetValue(Me.GetType(), last) AndAlso last Is Me Then lastOpened.Remove(Me.GetType())
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then CloseDB()
            MyBase.Dispose(disposing)
        End Sub

        Friend Shared Function Opened(ByVal kind As Type) As DBDirect
            Dim db As DBDirect = Nothing
            lastOpened.TryGetValue(kind, db)
            Return db
        End Function

        ''' <summary>
        ''' The data folder (ending in a backslash). Setting it creates the folder and the data files
        ''' it lacks, with their tables and standard folders, and opens its contacts.wpx (the users);
        ''' it reads "" when the folder cannot be used.
        ''' </summary>
        Public Property DataFolder As String
            Get
                Return folderPath
            End Get
            Set(ByVal value As String)
                CloseDB()
                folderPath = ""
                usersOfFolder = False
                If value Is Nothing OrElse value.Trim() = "" Then Exit Property
                value = ServerFolder(value)
                If Not (value.EndsWith("\") Or value.EndsWith("/")) Then value &= "\"
                Try
                    Directory.CreateDirectory(LocalPath(value))
                    For Each db As DBDirect In New DBDirect() {New DBContact, New DBAppointment, New DBTask, New DBNote, New DBMail, New DBSMS}
                        Dim before As DBDirect = Opened(db.GetType())
                        db.OpenDB(value & db.DataFile)
                        db.CloseDB()
                        If before IsNot Nothing Then lastOpened(db.GetType()) = before
                    Next
                    OpenDB(value & "contacts.wpx")
                    folderPath = value
                    usersOfFolder = True
                Catch
                    CloseDB()
                    folderPath = ""
                End Try
            End Set
        End Property

        ''' <summary>Keeps the folder for this program: False when another program holds it.</summary>
        Public Function LockFolder(ByVal folder As String) As Boolean
            Dim path As String = LocalPath(folder)
            If locks.ContainsKey(path) Then Return True
            If Not Directory.Exists(path) Then Return True
            Try
                locks(path) = New FileStream(IO.Path.Combine(path, "winpim.lck"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                Return True
            Catch
                Return False
            End Try
        End Function
#End Region

#Region "Users"
        ''' <summary>The ROWID of the user in the users table, or -1 when the name or password is wrong.</summary>
        Public Function Login(ByVal user As String, ByVal password As String, Optional ByVal extra As String = "") As Integer
            Dim id As String = QueryValue("select ROWID from users where name=@p0 COLLATE NOCASE and IsGroup=0 and Password=@p1", user, If(password, ""))
            If id = "" Then Return -1
            loginID = CInt(id)
            loginName = QueryValue("select name from users where ROWID=" & loginID)
            If usersOfFolder OrElse TypeOf Me Is DBContact Then
                sessionID = loginID
                sessionName = loginName
            End If
            GetFieldCaption()
            Return loginID
        End Function

        Public Sub Logout()
            If sessionID = loginID Then
                sessionID = 0
                sessionName = ""
            End If
            loginID = 0
            loginName = ""
        End Sub

        ''' <summary>Name, rights and group flag (True/False) of every user and group, all joined by tabs.</summary>
        Public Function GetUsersList() As String
            Dim rows As String = Query("select name,Rights,case when IsGroup<>0 then 'True' else 'False' end from users order by ROWID")
            Return rows.Replace(ChrW(1), vbTab).Replace(ChrW(0), vbTab)
        End Function

        Public Sub CreateUser(ByVal name As String, ByVal rights As Integer, ByVal password As String, ByVal isGroup As Boolean, ByVal email As String)
            If UserID(name) <> "" Then Exit Sub
            Run(conn, "insert into users (name,Rights,Password,IsGroup,email) values (@p0,@p1,@p2,@p3,@p4)", name, rights, If(password, ""), If(isGroup, 1, 0), If(email, ""))
        End Sub

        ''' <summary>Renames a user or group and sets its rights and e-mail; a password of Nothing keeps the old one.</summary>
        Public Sub ChangeUser(ByVal oldName As String, ByVal newName As String, ByVal rights As Integer, ByVal email As String, ByVal password As String)
            Run(conn, "update users set name=@p1,Rights=@p2,email=@p3 where name=@p0 COLLATE NOCASE", oldName, newName, rights, If(email, ""))
            If password IsNot Nothing Then Run(conn, "update users set Password=@p1 where name=@p0 COLLATE NOCASE", newName, password)
            Run(conn, "update users set Groups=replace(Groups,','||@p0||',',','||@p1||',')", oldName, newName)
        End Sub

        Public Sub DeleteUser(ByVal name As String)
            Run(conn, "delete from users where name=@p0 COLLATE NOCASE", name)
            Run(conn, "update users set Groups=replace(Groups,','||@p0||',',',')", name)
        End Sub

        Public Sub AddUserToGroup(ByVal user As String, ByVal group As String)
            Run(conn, "update users set Groups=Groups||@p1||',' where name=@p0 COLLATE NOCASE and instr(Groups,','||@p1||',')=0", user, group)
        End Sub

        Public Sub RemoveUserFromGroup(ByVal user As String, ByVal group As String)
            Run(conn, "update users set Groups=replace(Groups,','||@p1||',',',') where name=@p0 COLLATE NOCASE", user, group)
        End Sub

        ''' <summary>The ROWID of a user as text, "" for an unknown name.</summary>
        Public Function UserID(ByVal name As String) As String
            Return QueryValue("select ROWID from users where name=@p0 COLLATE NOCASE", name)
        End Function

        ''' <summary>The logged-in user of this file, else the session user.</summary>
        Protected Friend ReadOnly Property CurrentUser As String
            Get
                Return If(loginID <> 0, loginName, sessionName)
            End Get
        End Property

        Private ReadOnly Property CurrentUserID As String
            Get
                Dim id As Integer = If(loginID <> 0, loginID, sessionID)
                Return If(id = 0, "", CStr(id))
            End Get
        End Property
#End Region

#Region "SQL"
        Private Shared Function Run(ByVal c As SQLiteConnection, ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Using cmd As New SQLiteCommand(sql, c)
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, args(i))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function Rows(ByVal c As SQLiteConnection, ByVal sql As String, ByVal args() As Object) As String
            Dim sb As New StringBuilder
            Using cmd As New SQLiteCommand(sql, c)
                For i As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, args(i))
                Next
                Using r As SQLiteDataReader = cmd.ExecuteReader()
                    Dim first As Boolean = True
                    While r.Read()
                        If Not first Then sb.Append(ChrW(0))
                        first = False
                        For i As Integer = 0 To r.FieldCount - 1
                            If i > 0 Then sb.Append(ChrW(1))
                            Dim v As Object = r.GetValue(i)
                            If TypeOf v Is Byte() Then
                                sb.Append(Encoding.UTF8.GetString(CType(v, Byte())))
                            ElseIf Not IsDBNull(v) Then
                                sb.Append(Convert.ToString(v, CultureInfo.InvariantCulture))
                            End If
                        Next
                    End While
                End Using
            End Using
            Return sb.ToString()
        End Function

        ''' <summary>Runs a select: rows joined by Chr(0), columns by Chr(1), NULL as ""; "" on an error.</summary>
        Public Function Query(ByVal sql As String) As String
            Try
                Return Rows(conn, sql, New Object() {})
            Catch
                Return ""
            End Try
        End Function

        Protected Function QueryValue(ByVal sql As String, ByVal ParamArray args() As Object) As String
            Return Split(Rows(conn, sql, args), ChrW(1))(0)
        End Function

        ''' <summary>Runs a statement; False when it fails. The flag is accepted as the callers pass it.</summary>
        Public Function Execute(ByVal sql As String, Optional ByVal notify As Boolean = False) As Boolean
            Try
                Run(conn, sql)
                If sql.TrimStart().StartsWith("alter", StringComparison.OrdinalIgnoreCase) Then LoadColumns()
                Return True
            Catch
                Return False
            End Try
        End Function

        Protected Function ExecuteParams(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Return Run(conn, sql, args)
        End Function

        ''' <summary>Query on the body file (note2_body.wpx, mail_body.wpx).</summary>
        Public Function QueryBody(ByVal sql As String) As String
            Try
                Return Rows(bodyConn, sql, New Object() {})
            Catch
                Return ""
            End Try
        End Function

        Public Function ExecuteBody(ByVal sql As String) As Boolean
            Try
                Run(bodyConn, sql)
                Return True
            Catch
                Return False
            End Try
        End Function

        Protected Friend Function BodyValue(ByVal id As Integer) As Object
            Using cmd As New SQLiteCommand("select Body from main where ROWID=" & id, bodyConn)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Protected Friend Sub SaveBody(ByVal id As Integer, ByVal body As Object, ByVal text As String)
            Run(bodyConn, "insert or replace into main (ROWID,BodyText,Body) values (@p0,@p1,@p2)", id, If(text, ""), body)
        End Sub

        ''' <summary>Starts a transaction unless one is open; only Commit with the same tag ends it.</summary>
        Public Sub BeginTransaction(ByVal tag As String)
            If transactionTag <> "" Then Exit Sub
            Run(conn, "BEGIN")
            If bodyConn IsNot Nothing Then Run(bodyConn, "BEGIN")
            transactionTag = tag
        End Sub

        Public Sub Commit(ByVal tag As String)
            If transactionTag = "" Or tag <> transactionTag Then Exit Sub
            transactionTag = ""
            Run(conn, "COMMIT")
            If bodyConn IsNot Nothing Then Run(bodyConn, "COMMIT")
        End Sub
#End Region

#Region "Events"
        Protected Friend Sub OnDBChange(ByVal action As Short, ByVal ids As String)
            If transactionTag = "" Then RaiseEvent DBChange(action, ids, 0)
        End Sub

        ''' <summary>For the bound item panel: the shown record was edited.</summary>
        Protected Friend Sub OnBindRecordeChange()
            RaiseEvent BindRecordeChange()
        End Sub

        Protected Friend Sub OnStatusTextChanged(ByVal text As String)
            RaiseEvent StatusTextChanged(text)
        End Sub
#End Region

#Region "Fields"
        Private Sub LoadColumns()
            columnNames.Clear()
            Using cmd As New SQLiteCommand("PRAGMA main.table_info(main)", conn)
                Using r As SQLiteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim name As String = CStr(r("name"))
                        columnNames.Add(name)
                        If Not layoutTypes.ContainsKey(name) Then
                            layoutTypes(name) = If(CStr(r("type")).ToUpper() = "INTEGER", "I"c, "T"c)
                            layoutDefaults(name) = If(IsDBNull(r("dflt_value")), "", CStr(r("dflt_value")).Trim("'"c))
                        End If
                    End While
                End Using
            End Using
        End Sub

        ''' <summary>The column name of field index, "" past the last column.</summary>
        Public Function FieldName(ByVal index As Integer) As String
            If index < 0 Or index >= columnNames.Count Then Return ""
            Return columnNames(index)
        End Function

        Protected Friend Function FieldIndex(ByVal name As String) As Integer
            For i As Integer = 0 To columnNames.Count - 1
                If String.Equals(columnNames(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Protected ReadOnly Property FieldCount As Integer
            Get
                Return columnNames.Count
            End Get
        End Property

        ''' <summary>The caption of a field: the user's caption when one is set, else the column name.</summary>
        Public Function FieldDefineName(ByVal index As Integer) As String
            If captions.ContainsKey(index) Then Return captions(index)
            If index < 1 Then Return ""
            Return FieldName(index)
        End Function

        ''' <summary>Reloads the user's field captions.</summary>
        Public Overridable Sub GetFieldCaption()
            captions.Clear()
        End Sub

        ''' <summary>The settings file of the user of this data folder.</summary>
        Protected Function UserSettingsFile() As String
            Return LocalPath(folderPath & "setting10_" & CurrentUser & ".INI")
        End Function

        ''' <summary>The indexes of the fields a user picks from, sorted by caption, joined by commas.</summary>
        Public Overridable Function GetSortedFields(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean) As String
            Dim ids As New List(Of Integer)
            For i As Integer = 1 To columnNames.Count - 1
                ids.Add(i)
            Next
            Return SortByCaption(ids)
        End Function

        Protected Function SortByCaption(ByVal ids As List(Of Integer)) As String
            ids.Sort(Function(a, b) String.Compare(FieldDefineName(a), FieldDefineName(b), StringComparison.CurrentCultureIgnoreCase))
            Return String.Join(",", ids)
        End Function

        Private Function KindOf(ByVal index As Integer) As Char
            Dim kind As Char = "T"c
            layoutTypes.TryGetValue(FieldName(index), kind)
            Return kind
        End Function

        ''' <summary>The stored text of a field as the callers read it: Date for dates (#12:00:00 AM# when empty), a number for integers, else text.</summary>
        Protected Friend Function ToValue(ByVal index As Integer, ByVal text As String) As Object
            If text Is Nothing Then text = ""
            Select Case KindOf(index)
                Case "I"c
                    Dim v As Double = Val(text)
                    If Math.Abs(v) <= Integer.MaxValue AndAlso v = Math.Floor(v) Then Return CInt(v)
                    Return v
                Case "D"c
                    Dim d As Date
                    If Date.TryParseExact(text, New String() {DateFormat, "yyyy-MM-dd", "yyyy-MM-dd HH:mm"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                    If text <> "" AndAlso IsDate(text) Then Return CDate(text)
                    Return New Date
                Case Else
                    Return text
            End Select
        End Function

        ''' <summary>The text a value is stored as: dates as yyyy-MM-dd HH:mm:ss ("" for an empty date), Booleans as 1/0.</summary>
        Protected Friend Function ToText(ByVal index As Integer, ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return If(KindOf(index) = "I"c, "0", "")
            If TypeOf value Is Boolean Then Return If(CBool(value), "1", "0")
            If TypeOf value Is Date AndAlso KindOf(index) = "I"c Then Return CStr(CInt(CDate(value).ToOADate()))
            If TypeOf value Is Date Then Return If(CDate(value) = New Date, "", CDate(value).ToString(DateFormat, CultureInfo.InvariantCulture))
            Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            If KindOf(index) = "D"c Then
                If text.Trim() = "" Then Return ""
                Dim d As Object = ToValue(index, text)
                If CDate(d) <> New Date Then Return CDate(d).ToString(DateFormat, CultureInfo.InvariantCulture)
            End If
            Return text
        End Function
#End Region

#Region "Records"
        Protected Friend Function NewValues() As String()
            Dim v(columnNames.Count - 1) As String
            For i As Integer = 1 To v.Length - 1
                If Not layoutDefaults.TryGetValue(columnNames(i), v(i)) Then v(i) = ""
            Next
            Dim p As Integer = FieldIndex("Parent")
            If p > 0 AndAlso groupID > 0 Then v(p) = CStr(groupID)
            Return v
        End Function

        Protected Friend Function LoadRow(ByVal id As Integer) As String()
            Dim row As String = Rows(conn, "select * from main where ROWID=" & id, New Object() {})
            If row = "" Then Return Nothing
            Return Split(row, ChrW(1))
        End Function

        Protected Friend Shared Function ValueAt(ByVal row() As String, ByVal index As Integer) As String
            If row Is Nothing OrElse index < 0 OrElse index >= row.Length Then Return ""
            Return row(index)
        End Function

        Protected Friend Sub SetValue(ByRef row() As String, ByVal index As Integer, ByVal value As Object)
            If index < 0 Then Exit Sub
            If row Is Nothing Then row = NewValues()
            If index >= row.Length Then ReDim Preserve row(Math.Max(index, columnNames.Count - 1))
            row(index) = ToText(index, value)
        End Sub

        Private Sub Stamp(ByVal row() As String, ByVal isNew As Boolean)
            Dim now As String = Date.Now.ToString(DateFormat, CultureInfo.InvariantCulture)
            Dim stamps As String(,) = {{"ModifyTime", now}, {"Modifier", CurrentUserID}, {"CREATETIME", now}, {"Creator", CurrentUserID}, {"UID", ""}}
            For k As Integer = 0 To If(isNew, 4, 1)
                Dim i As Integer = FieldIndex(stamps(k, 0))
                If i < 1 OrElse i >= row.Length Then Continue For
                If isNew And row(i) <> "" Then Continue For
                row(i) = If(k = 4, NewUID(), stamps(k, 1))
            Next
        End Sub

        ''' <summary>Inserts a record of field values (index 0 unused) and returns its ROWID.</summary>
        Protected Friend Function InsertRow(ByVal row() As String) As Integer
            Dim names As New List(Of String), marks As New List(Of String), args As New List(Of Object)
            Stamp(row, True)
            For i As Integer = 1 To Math.Min(row.Length, columnNames.Count) - 1
                names.Add("[" & columnNames(i) & "]")
                marks.Add("@p" & args.Count)
                args.Add(If(row(i), ""))
            Next
            Run(conn, "insert into main (" & String.Join(",", names) & ") values (" & String.Join(",", marks) & ")", args.ToArray())
            Dim id As Integer = CInt(QueryValue("select last_insert_rowid()"))
            If knownUIDs IsNot Nothing And FieldIndex("UID") > 0 Then knownUIDs.Add(ValueAt(row, FieldIndex("UID")))
            Dim type As String = ValueAt(row, FieldIndex("Type"))
            OnDBChange(1, id & vbTab & ValueAt(row, FieldIndex("Parent")) & If(type = "9", vbTab & "9", ""))
            Return id
        End Function

        Protected Friend Sub UpdateRow(ByVal id As Integer, ByVal row() As String)
            Dim sets As New List(Of String), args As New List(Of Object)
            Stamp(row, False)
            For i As Integer = 1 To Math.Min(row.Length, columnNames.Count) - 1
                sets.Add("[" & columnNames(i) & "]=@p" & args.Count)
                args.Add(If(row(i), ""))
            Next
            args.Add(id)
            Run(conn, "update main set " & String.Join(",", sets) & " where ROWID=@p" & (args.Count - 1), args.ToArray())
            OnDBChange(3, CStr(id))
        End Sub

        ''' <summary>The ROWID of the current record (0 for a new one).</summary>
        Public Function GetPointer() As Integer
            Return pointerID
        End Function

        ''' <summary>Makes the record with this ROWID the current one.</summary>
        Public Sub SetPointer(ByVal id As Object)
            pointerID = CInt(Val(id))
            values = LoadRow(pointerID)
            If values Is Nothing Then values = NewValues()
        End Sub

        ''' <summary>Starts a new current record in the folder Group.</summary>
        Protected Sub NewRecord()
            pointerID = 0
            values = NewValues()
        End Sub

        ''' <summary>Adds the current record and makes it the current one; returns its ROWID.</summary>
        Protected Function AddRecord() As Integer
            pointerID = InsertRow(values)
            values = LoadRow(pointerID)
            Return pointerID
        End Function

        Public Function GetField(ByVal field As Integer) As Object
            Return ToValue(field, ValueAt(values, field))
        End Function

        Public Sub SetField(ByVal field As Integer, ByVal value As Object)
            SetValue(values, field, value)
        End Sub

        ''' <summary>Saves the current record (or the record id given) with its field values.</summary>
        Public Sub Update(Optional ByVal notify As Boolean = False, Optional ByVal id As Integer = 0)
            If id = 0 Then id = pointerID
            If id = 0 Then Exit Sub
            UpdateRow(id, values)
        End Sub

        ''' <summary>The folder of the current record.</summary>
        Public Property Parent As Integer
            Get
                Return CInt(Val(ValueAt(values, FieldIndex("Parent"))))
            End Get
            Set(ByVal value As Integer)
                SetValue(values, FieldIndex("Parent"), value)
            End Set
        End Property

        ''' <summary>The folder new records go to; setting it also moves the current record there.</summary>
        Public Property Group As Integer
            Get
                Return groupID
            End Get
            Set(ByVal value As Integer)
                groupID = value
                SetValue(values, FieldIndex("Parent"), value)
            End Set
        End Property

        ''' <summary>Reads a record into the buffer, beside the current record.</summary>
        Public Sub GetBuffer(ByVal id As Object)
            buffer = LoadRow(CInt(Val(id)))
        End Sub

        Public Overridable Function GetBufferField(ByVal field As Integer) As Object
            Return ToValue(field, ValueAt(buffer, field))
        End Function

        ''' <summary>Moves items (a comma list of ROWIDs) into a folder.</summary>
        Public Sub Move(ByVal ids As Object, ByVal folder As Object, Optional ByVal extra As String = "")
            Dim list As String = IdList(ids)
            If list = "" Then Exit Sub
            Run(conn, "update main set Parent=@p0 where ROWID in (" & list & ")", CInt(Val(folder)))
            OnDBChange(4, list)
        End Sub

        ''' <summary>Deletes an item to the recycle bin (DeletedTime set), a folder with its content.</summary>
        Public Overridable Sub Delete(ByVal id As Integer, Optional ByVal permanent As Boolean = False)
            Dim list As String = CStr(id), found As String = list
            Do While found <> ""
                found = Query("select ROWID from main where Type=9 and ROWID in (" & found & ")")
                If found = "" Then Exit Do
                found = Query("select ROWID from main where Parent in (" & found.Replace(ChrW(0), ",") & ") and ROWID not in (" & list & ")").Replace(ChrW(0), ",")
                If found <> "" Then list &= "," & found
            Loop
            If permanent Then
                Run(conn, "delete from main where ROWID in (" & list & ")")
                If bodyConn IsNot Nothing Then Run(bodyConn, "delete from main where ROWID in (" & list & ")")
            Else
                Run(conn, "update main set DeletedTime=@p0 where ROWID in (" & list & ")", Date.Now.ToString(DateFormat, CultureInfo.InvariantCulture))
            End If
            OnDBChange(2, list)
        End Sub

        ''' <summary>The numbers of a comma list (or one number), checked, joined by commas.</summary>
        Protected Shared Function IdList(ByVal ids As Object) As String
            Dim list As New List(Of String)
            For Each s As String In CStr(ids).Split(","c)
                If s.Trim() <> "" Then list.Add(CStr(CLng(Val(s))))
            Next
            Return String.Join(",", list)
        End Function
#End Region

#Region "UIDs, categories, folders"
        Protected Shared Function NewUID() As String
            SyncLock locks
                lastUID = Math.Max(lastUID + 1, Date.Now.Ticks)
                Return lastUID.ToString("x")
            End SyncLock
        End Function

        ''' <summary>Replaces a UID that another item already has with a new one.</summary>
        Public Sub CheckID(ByRef uid As String)
            If uid = "" Then Exit Sub
            Dim used As Boolean = If(knownUIDs IsNot Nothing, knownUIDs.Contains(uid), QueryValue("select count(*) from main where UID=@p0", uid) <> "0")
            If used Then uid = NewUID()
            If knownUIDs IsNot Nothing Then knownUIDs.Add(uid)
        End Sub

        ''' <summary>Reads the UIDs of all items, so that CheckID in an import needs no query.</summary>
        Public Sub RefreshID()
            knownUIDs = New HashSet(Of String)(Split(Query("select UID from main"), ChrW(0)))
        End Sub

        ''' <summary>The category names, joined by commas.</summary>
        Public ReadOnly Property Categories As String
            Get
                Return Query("select Name from Categories order by ROWID").Replace(ChrW(0), ",")
            End Get
        End Property

        ''' <summary>Adds the names of a comma list that are not categories yet.</summary>
        Public Sub AddCategories(ByVal names As String)
            For Each name As String In names.Split(","c)
                If name.Trim() <> "" AndAlso QueryValue("select count(*) from Categories where Name=@p0", name.Trim()) = "0" Then
                    Run(conn, "insert into Categories (Name) values (@p0)", name.Trim())
                End If
            Next
        End Sub

        ''' <summary>The root folder of the file (the Parent of top-level folders).</summary>
        Protected Overridable ReadOnly Property RootFolder As Integer
            Get
                Return 1
            End Get
        End Property

        Protected Overridable ReadOnly Property NameField As String
            Get
                Return "Subject"
            End Get
        End Property

        ''' <summary>
        ''' The ROWID of the folder at a path such as "\Work\Clients\" (or a plain name), creating
        ''' the folders that are missing; data, when given, goes to the layout (Photo) of the last.
        ''' </summary>
        Public Function Group2Pointer(ByVal path As String, Optional ByVal data As String = "") As Integer
            Dim id As Integer = RootFolder
            For Each name As String In path.Split(New Char() {"\"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim found As String = QueryValue("select ROWID from main where Type=9 and length(DeletedTime)=0 and Parent=@p0 and [" & NameField & "]=@p1", id, name)
                If found = "" Then
                    Dim row() As String = NewValues()
                    row(FieldIndex(NameField)) = name
                    row(FieldIndex("Type")) = "9"
                    row(FieldIndex("Parent")) = CStr(id)
                    id = InsertRow(row)
                Else
                    id = CInt(found)
                End If
            Next
            If data <> "" AndAlso FieldIndex("Photo") > 0 Then Run(conn, "update main set Photo=@p0 where ROWID=@p1", data, id)
            Return id
        End Function

        ''' <summary>The ROWID of a standard folder (Type 9, UID "folder:" and its number, at the top), made when missing.</summary>
        Protected Function StandardFolder(ByVal number As Integer, ByVal name As String, ByVal captionField As String) As Integer
            Dim id As String = QueryValue("select ROWID from main where Type=9 and UID=@p0", "folder:" & number)
            If id <> "" Then Return CInt(id)
            Dim row() As String = NewValues()
            row(FieldIndex("Type")) = "9"
            row(FieldIndex("Parent")) = "0"
            row(FieldIndex("UID")) = "folder:" & number
            row(FieldIndex(captionField)) = name
            Return InsertRow(row)
        End Function

        ''' <summary>Every folder as its path ("\Work\Clients\"), with ";;" and its layout when it has one, joined by "\,".</summary>
        Public Function GetAllGroups() As String
            Dim hasLayout As Boolean = FieldIndex("Photo") > 0
            Dim rows() As String = Split(Query("select ROWID,Parent,[" & NameField & "]" & If(hasLayout, ",Photo", "") & " from main where Type=9 and length(DeletedTime)=0 and ROWID<>" & RootFolder & " order by ROWID"), ChrW(0))
            Dim byID As New Dictionary(Of String, String())
            For Each r As String In rows
                If r <> "" Then byID(Split(r, ChrW(1))(0)) = Split(r, ChrW(1))
            Next
            Dim result As New List(Of String)
            For Each f As String() In byID.Values
                Dim path As String = "\" & f(2) & "\", p As String = f(1), guard As Integer = 0
                While byID.ContainsKey(p) And guard < 100
                    path = "\" & byID(p)(2) & path
                    p = byID(p)(1)
                    guard += 1
                End While
                result.Add(path & If(hasLayout AndAlso f(3) <> "", ";;" & f(3).Replace(vbTab, "; ;"), ""))
            Next
            Return String.Join("\,", result)
        End Function
#End Region
    End Class

    ''' <summary>
    ''' A record of a data file held apart from the file's current record: New Item() is a new
    ''' record, New Item(id) the record with that ROWID, in the last opened file of its class.
    ''' </summary>
    Public MustInherit Class DBItem
        Protected ReadOnly DB As DBDirect
        Protected Values() As String
        Private id As Integer

        Protected Sub New(ByVal kind As Type, ByVal rowID As String)
            DB = DBDirect.Opened(kind)
            If rowID <> "" Then SetPointer(rowID) Else Values = DB.NewValues()
        End Sub

        Public Function GetField(ByVal field As Integer) As Object
            Return DB.ToValue(field, DBDirect.ValueAt(Values, field))
        End Function

        Public Sub SetField(ByVal field As Integer, ByVal value As Object)
            DB.SetValue(Values, field, value)
        End Sub

        Public Function GetPointer() As Integer
            Return id
        End Function

        Public Sub SetPointer(ByVal rowID As Object)
            id = CInt(Val(rowID))
            Values = DB.LoadRow(id)
            If Values Is Nothing Then
                Values = DB.NewValues()
                id = 0
            End If
        End Sub

        Public Property Parent As Integer
            Get
                Return CInt(Val(GetField(FieldOf("Parent"))))
            End Get
            Set(ByVal value As Integer)
                SetField(FieldOf("Parent"), value)
            End Set
        End Property

        Protected Function FieldOf(ByVal name As String) As Integer
            Return DB.FieldIndex(name)
        End Function

        ''' <summary>Adds the record (a new one) or saves it; returns its ROWID.</summary>
        Public Function Save(Optional ByVal notify As Boolean = False) As Integer
            If id = 0 Then
                id = DB.InsertRow(Values)
            Else
                DB.UpdateRow(id, Values)
            End If
            Return id
        End Function
    End Class
End Namespace

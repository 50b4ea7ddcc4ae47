Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace WinPIM15
    ''' <summary>
    ''' mail_index.wpx (the mails, and their folders as rows with Type=9: the standard folders of
    ''' MailFolder at the top, Parent 0) and mail_body.wpx (under the same ROWID the message as
    ''' received, Body, and its plain text for searching, BodyText).
    ''' </summary>
    Partial Public Class DBMail
        Inherits DBDirect

        ''' <summary>Column positions of main in mail_index.wpx (the numbers of the mail list's fields and the rule codes), under every name the callers use.</summary>
        Public Enum EMailFields
            From = 1
            Sender = 1
            efFolder = 1
            mail_From = 1
            mail_To = 2
            mail_CC = 3
            Subject = 5
            mail_Subject = 5
            efFlags = 6
            Forward_Replied = 6
            mail_Status = 6
            FromAddress = 7
            efPOP3Status = 7
            mail_Account = 7
            Attachments = 8
            Priority = 9
            efReceivedDate = 10
            mail_ReceivedTimeString = 10
            efSize = 11
            mail_Length = 11
            Folder = 12
            Mailbox = 12
            efAccount = 12
            CodePage = 13
            ItemType = 13
            mail_AccountType = 13
            efUnRead = 14
            NotRead = 14
            mail_UnRead = 14
            mail_Folder = 15
            FlagDate = 16
            TaskDate = 16
            Flag = 17
            FlagStatus = 17
            Status = 17
            efFolder2 = 18
            Style = 18
            efDelivery_Report = 19
            Categories = 20
            ModifyTime = 22
            CreateTime = 23
            mail_PicsList = 24
            mail_Struct = 25
            Modifier = 25
            ReadAccess = 26
            mail_UniqueID = 28
            LibraryName = 28
        End Enum

        ''' <summary>The standard folders.</summary>
        Public Enum MailFolder
            Inbox = 0
            Outbox = 1
            Sent = 2
            SentItems = 2
            Drafts = 3
            Deleted = 4
            Trash = 4
            Junk = 5
            Spam = 5
            mfSpam = 5
        End Enum

        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "MailFrom MailTo CC BCC Subject Status:I Account Attachments Priority:I Received:D Size:I Parent:I Type:I UnRead:I Folder " &
                    "TaskDate:D TaskTag:I Style:I URL Categories Note MODIFYTIME:D CREATETIME:D Creator Modifier ReadAccess ModifyAccess UID DeletedTime:D"
            End Get
        End Property

        Protected Friend Overrides ReadOnly Property DataFile As String
            Get
                Return "mail_index.wpx"
            End Get
        End Property

        Protected Overrides ReadOnly Property BodyFile As String
            Get
                Return "mail_body.wpx"
            End Get
        End Property

        Protected Overrides Sub CreateDefaults()
            For i As Integer = 0 To 5
                GetMailFolderPointer(CType(i, MailFolder))
            Next
        End Sub

        ''' <summary>True while mail is received (from BeginReceive until the receiver sets it False).</summary>
        Public Shared Property IsBusy As Boolean

        Public Sub BeginReceive()
            IsBusy = True
        End Sub

        ''' <summary>The UIDLs (tab-separated) an account has already seen: those saved by SaveUIDL and those of its mails.</summary>
        Public Shared Function GetUIDL(ByVal account As Integer) As String
            Dim db As DBMail = CType(Opened(GetType(DBMail)), DBMail)
            db.Execute("CREATE TABLE IF NOT EXISTS uidl (Account INTEGER PRIMARY KEY, List TEXT)")
            Dim mails As String = db.Query("select UID from main where URL='" & account & "' and UID<>''").Replace(ChrW(0), vbTab)
            Return db.Query("select List from uidl where Account=" & account) & vbTab & mails
        End Function

        ''' <summary>Keeps the UIDLs (tab-separated) of messages left on the server as seen.</summary>
        Public Sub SaveUIDL(ByVal account As Integer, ByVal list As String)
            Execute("CREATE TABLE IF NOT EXISTS uidl (Account INTEGER PRIMARY KEY, List TEXT)")
            ExecuteParams("insert or replace into uidl (Account,List) values (@p0,@p1)", account, list)
        End Sub

        ''' <summary>The ROWID of the folder of an IMAP folder of an account, made when missing.</summary>
        Public Function GetFolderId(ByVal folder As String, ByVal accountKey As String, ByVal account As Short) As Integer
            Dim id As String = QueryValue("select ROWID from main where Type=9 and Folder=@p0 and Account=@p1", folder, CStr(account))
            If id <> "" Then Return CInt(id)
            Dim row() As String = NewValues()
            row(EMailFields.Subject) = folder
            row(EMailFields.mail_Folder) = folder
            row(EMailFields.mail_Account) = CStr(account)
            row(EMailFields.ItemType) = "9"
            row(EMailFields.Folder) = "0"
            Return InsertRow(row)
        End Function

        ''' <summary>The ROWID of a standard folder, made when missing; its Note names its kind (the rules dialog reads it).</summary>
        Public Function GetMailFolderPointer(ByVal folder As MailFolder) As Integer
            Dim id As Integer = StandardFolder(folder, Choose(folder + 1, "Inbox", "Outbox", "Sent", "Drafts", "Deleted", "Junk").ToString(), "Subject")
            Dim kind As String = Choose(folder + 1, "inbox", "outbox", "sent", "drafts", "deleted", "spam").ToString()
            ExecuteParams("update main set Note=@p1 where ROWID=@p0 and Note<>@p1", id, kind)
            Return id
        End Function

        Public Sub NewMail()
            NewRecord()
        End Sub

        ''' <summary>Adds the current record as a new mail (or folder) with its UIDL and message; returns the ROWID.</summary>
        Public Function AddMail(ByVal uid As String, ByVal body() As Byte) As Integer
            If uid <> "" Then SetField(EMailFields.mail_UniqueID, uid)
            Dim id As Integer = AddRecord()
            If body IsNot Nothing Then SaveBody(id, body, PlainText(body))
            Return id
        End Function

        ''' <summary>Saves the current record under id, with its UIDL and message when given.</summary>
        Public Overloads Sub Update(ByVal id As Integer, ByVal uid As String, ByVal body() As Byte)
            If uid <> "" Then SetField(EMailFields.mail_UniqueID, uid)
            MyBase.Update(False, id)
            If body IsNot Nothing Then SaveBody(id, body, PlainText(body))
        End Sub

        ''' <summary>The message as received (empty when there is none).</summary>
        Public Function GetBody(ByVal id As Integer) As Byte()
            Dim body As Object = BodyValue(id)
            If TypeOf body Is Byte() Then Return CType(body, Byte())
            If TypeOf body Is String Then Return Encoding.UTF8.GetBytes(CStr(body))
            Return New Byte() {}
        End Function

        ''' <summary>True when the current mail came through IMAP (Type 12).</summary>
        Public Function IsIMAP() As Boolean
            Return CInt(GetField(EMailFields.ItemType)) = 12
        End Function

        ''' <summary>Of the first address of a list ("Name &lt;address&gt;" entries split by separator): part 0 the name, 1 the address.</summary>
        Public Function GetSenderInfo(ByVal list As String, ByVal part As Integer, ByVal separator As String) As String
            Dim entry As String = Split(If(list, ""), separator)(0).Trim()
            Dim m As Match = Regex.Match(entry, "^(.*?)<([^>]*)>")
            If Not m.Success Then Return entry
            Return If(part = 1, m.Groups(2).Value.Trim(), m.Groups(1).Value.Trim().Trim(""""c))
        End Function

        ''' <summary>
        ''' Fills the current record from a message as received: subject, sender, recipients,
        ''' date, size, attachment names, priority, Type 12 for IMAP; uidl (when empty) becomes
        ''' the Message-ID.
        ''' </summary>
        Public Sub ImportMailBody(ByVal body() As Byte, ByVal isIMAP As Boolean, ByRef uidl As String)
            Dim head As Dictionary(Of String, String) = Headers(Encoding.UTF8.GetString(body), Nothing)
            Dim h = Function(name As String) If(head.ContainsKey(name), Decode(head(name)), "")
            SetField(EMailFields.Subject, h("subject"))
            SetField(EMailFields.From, h("from"))
            SetField(EMailFields.mail_To, h("to"))
            SetField(EMailFields.mail_CC, h("cc"))
            SetField(EMailFields.efReceivedDate, MailDate(h("date")))
            SetField(EMailFields.efSize, body.Length)
            SetField(EMailFields.Priority, Val(h("x-priority")))
            SetField(EMailFields.ItemType, If(isIMAP, 12, 0))
            Dim names As New List(Of String)
            For Each m As Match In Regex.Matches(Encoding.UTF8.GetString(body), "(?:file)?name\*?=""?([^"";\r\n]+)", RegexOptions.IgnoreCase)
                If Not names.Contains(Decode(m.Groups(1).Value)) Then names.Add(Decode(m.Groups(1).Value))
            Next
            SetField(EMailFields.Attachments, String.Join("?", names))
            If uidl = "" Then uidl = h("message-id").Trim("<"c, ">"c, " "c)
        End Sub

        ''' <summary>The headers of a message or part (lower-case names); rest gets the text after them.</summary>
        Private Shared Function Headers(ByVal text As String, ByRef rest As String) As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)
            Dim m As Match = Regex.Match(text, "\r?\n\r?\n")
            Dim head As String = If(m.Success, text.Substring(0, m.Index), text)
            rest = If(m.Success, text.Substring(m.Index + m.Length), "")
            For Each line As String In Regex.Replace(head, "\r?\n[ \t]+", " ").Split(ChrW(10))
                Dim cut As Integer = line.IndexOf(":"c)
                If cut > 0 AndAlso Not result.ContainsKey(line.Substring(0, cut).Trim().ToLower()) Then result(line.Substring(0, cut).Trim().ToLower()) = line.Substring(cut + 1).Trim()
            Next
            Return result
        End Function

        Private Shared Function CharsetOf(ByVal name As String) As Encoding
            Try
                Return Encoding.GetEncoding(name.Trim(""""c))
            Catch
                Return Encoding.UTF8
            End Try
        End Function

        ''' <summary>Decodes the encoded words (=?charset?B|Q?text?=) of a header.</summary>
        Private Shared Function Decode(ByVal text As String) As String
            text = Regex.Replace(text, "(\?=)\s+(=\?)", "$1$2")
            Return Regex.Replace(text, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=", Function(m) CharsetOf(m.Groups(1).Value).GetString(
                If(m.Groups(2).Value.ToUpper() = "B", Convert.FromBase64String(m.Groups(3).Value), QuotedPrintable(m.Groups(3).Value.Replace("_", " ")))))
        End Function

        Private Shared Function QuotedPrintable(ByVal text As String) As Byte()
            Dim bytes As New List(Of Byte)
            text = Regex.Replace(text, "=\r?\n", "")
            Dim i As Integer = 0
            While i < text.Length
                If text(i) = "="c AndAlso i + 2 < text.Length AndAlso Uri.IsHexDigit(text(i + 1)) AndAlso Uri.IsHexDigit(text(i + 2)) Then
                    bytes.Add(Convert.ToByte(text.Substring(i + 1, 2), 16))
                    i += 3
                Else
                    bytes.AddRange(Encoding.UTF8.GetBytes(text(i)))
                    i += 1
                End If
            End While
            Return bytes.ToArray()
        End Function

        ''' <summary>The date of a Date header, as local time (now when it cannot be read).</summary>
        Private Shared Function MailDate(ByVal text As String) As Date
            text = Regex.Replace(Regex.Replace(text, "\(.*\)|^\s*\w+,", ""), "\s(GMT|UT|UTC|Z)\s*$", " +0000").Trim()
            text = Regex.Replace(text, "([+-]\d\d)(\d\d)$", "$1:$2")
            Dim d As DateTimeOffset
            If DateTimeOffset.TryParseExact(text, New String() {"d MMM yyyy HH:mm:ss zzz", "d MMM yyyy HH:mm zzz"}, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d.LocalDateTime
            Return Date.Now
        End Function

        ''' <summary>The first plain text part of a message, decoded, for searching.</summary>
        Private Shared Function PlainText(ByVal body() As Byte) As String
            Return PartText(Encoding.GetEncoding(28591).GetString(body))
        End Function

        Private Shared Function PartText(ByVal part As String) As String
            Dim content As String = ""
            Dim head As Dictionary(Of String, String) = Headers(part, content)
            Dim type As String = If(head.ContainsKey("content-type"), head("content-type"), "text/plain")
            Dim param = Function(name As String) Regex.Match(type, name & "=""?([^"";]+)", RegexOptions.IgnoreCase).Groups(1).Value
            If type.StartsWith("multipart/", StringComparison.OrdinalIgnoreCase) Then
                For Each piece As String In content.Split(New String() {"--" & param("boundary")}, StringSplitOptions.None)
                    Dim text As String = PartText(piece.TrimStart(ChrW(13), ChrW(10)))
                    If text <> "" Then Return text
                Next
                Return ""
            End If
            If Not type.StartsWith("text/plain", StringComparison.OrdinalIgnoreCase) Then Return ""
            Dim transfer As String = If(head.ContainsKey("content-transfer-encoding"), head("content-transfer-encoding").ToLower(), "")
            Dim bytes() As Byte = Encoding.GetEncoding(28591).GetBytes(content)
            Try
                If transfer = "base64" Then bytes = Convert.FromBase64String(Regex.Replace(content, "\s", ""))
            Catch
            End Try
            If transfer = "quoted-printable" Then bytes = QuotedPrintable(content)
            Return CharsetOf(If(param("charset") = "", "utf-8", param("charset"))).GetString(bytes)
        End Function

        ''' <summary>A mail of the last opened mail file.</summary>
        Public Class Item
            Inherits DBItem

            Public Sub New(Optional ByVal id As String = "")
                MyBase.New(GetType(DBMail), id)
            End Sub

            ''' <summary>Adds or saves the mail with its UIDL and message (when given); returns its ROWID.</summary>
            Public Overloads Function Save(ByVal uid As String, ByVal body() As Byte, Optional ByVal notify As Boolean = False) As Integer
                If uid <> "" Then SetField(EMailFields.mail_UniqueID, uid)
                Dim id As Integer = MyBase.Save(notify)
                If body IsNot Nothing Then DB.SaveBody(id, body, PlainText(body))
                Return id
            End Function
        End Class
    End Class
End Namespace

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace WinPIM15
    ''' <summary>
    ''' The mail windows (compose, read, reply, forward, share, templates), the mail and note page
    ''' of the reading pane, and the messages they read and write (MIME).
    ''' </summary>
    Partial Public Class DBMail
        Private pane As ReadingPane
        Private paneNote As Integer

#Region "Messages"
        ''' <summary>A leaf part of a message: its file name ("" for the text), type, charset and decoded bytes.</summary>
        Friend Class MailPart
            Public Name, Type, Charset As String
            Public Data() As Byte
        End Class

        ''' <summary>The leaf parts of a message, in order.</summary>
        Friend Shared Function Parts(ByVal message As String) As List(Of MailPart)
            Dim result As New List(Of MailPart)
            CollectParts(message, result)
            Return result
        End Function

        Private Shared Sub CollectParts(ByVal text As String, ByVal result As List(Of MailPart))
            Dim content As String = ""
            Dim head As Dictionary(Of String, String) = Headers(text, content)
            Dim type As String = If(head.ContainsKey("content-type"), head("content-type"), "text/plain")
            Dim all As String = type & ";" & If(head.ContainsKey("content-disposition"), head("content-disposition"), "")
            Dim param = Function(name As String) Regex.Match(all, "\b" & name & "\*?=""?([^"";]+)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            If type.StartsWith("multipart/", StringComparison.OrdinalIgnoreCase) Then
                Dim pieces() As String = content.Split(New String() {"--" & param("boundary")}, StringSplitOptions.None)
                For i As Integer = 1 To pieces.Length - 1
                    If pieces(i).StartsWith("--") Then Exit For
                    CollectParts(pieces(i).TrimStart(ChrW(13), ChrW(10)), result)
                Next
                Return
            End If
            Dim part As New MailPart With {.Name = Decode(If(param("filename") <> "", param("filename"), param("name"))), .Type = type.Split(";"c)(0).Trim().ToLower(), .Charset = param("charset")}
            Dim transfer As String = If(head.ContainsKey("content-transfer-encoding"), head("content-transfer-encoding").Trim().ToLower(), "")
            If transfer = "base64" Then
                Try
                    part.Data = Convert.FromBase64String(Regex.Replace(content, "\s", ""))
                Catch
                    part.Data = New Byte() {}
                End Try
            ElseIf transfer = "quoted-printable" Then
                part.Data = QuotedPrintable(content)
            ElseIf content.Any(Function(c) AscW(c) > 255) Then
                ' A text kept as text (a note), not as the bytes of a message.
                part.Data = Encoding.UTF8.GetBytes(content)
                part.Charset = "utf-8"
            Else
                part.Data = Encoding.GetEncoding(28591).GetBytes(content)
            End If
            result.Add(part)
        End Sub

        ''' <summary>The text of a message or note: its plain text, else its HTML without the markup.</summary>
        Friend Shared Function MessageText(ByVal message As String) As String
            Dim all As List(Of MailPart) = Parts(message & "")
            For Each kind As String In New String() {"text/plain", "text/html"}
                For Each part As MailPart In all
                    If part.Name = "" AndAlso part.Type = kind Then
                        Dim text As String = CharsetOf(If(part.Charset = "", "utf-8", part.Charset)).GetString(part.Data)
                        Return If(kind = "text/html", StripHtml(text), text)
                    End If
                Next
            Next
            Return ""
        End Function

        Friend Shared Function StripHtml(ByVal html As String) As String
            html = Regex.Replace(html, "<(script|style|head)[^>]*>.*?</\1>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            html = Regex.Replace(html, "<br[^>]*>|</p>|</div>|</tr>|</li>|</h\d>", vbCrLf, RegexOptions.IgnoreCase)
            Return Net.WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]+>", "")).Trim()
        End Function

        ''' <summary>The message of a mail, its bytes read one to a character.</summary>
        Friend Function MessageOf(ByVal id As Integer) As String
            Return Encoding.GetEncoding(28591).GetString(GetBody(id))
        End Function

        ''' <summary>A header of a message, decoded ("" when it has none).</summary>
        Private Shared Function HeaderOf(ByVal message As String, ByVal name As String) As String
            Dim head As Dictionary(Of String, String) = Headers(message, Nothing)
            Return If(head.ContainsKey(name), Decode(head(name)), "")
        End Function

        ''' <summary>The sender, recipients, date and subject of a message, one "caption: value" a line.</summary>
        Friend Function HeadText(ByVal message As String) As String
            Dim lines As New List(Of String)
            Dim names() As String = {"from", "to", "cc", "date", "subject"}
            Dim fields() As Integer = {1, 2, 3, 10, 5}
            For i As Integer = 0 To 4
                Dim value As String = HeaderOf(message, names(i))
                If value <> "" Then lines.Add(FieldDefineName(fields(i)) & ": " & value)
            Next
            Return String.Join(vbCrLf, lines)
        End Function

        ''' <summary>Writes the attachments of a message to temporary files; returns their paths.</summary>
        Friend Function SaveParts(ByVal message As String) As List(Of String)
            Dim paths As New List(Of String)
            Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
            For Each part As MailPart In Parts(message)
                If part.Name = "" Then Continue For
                Directory.CreateDirectory(folder)
                Dim target As String = Common.GetTempFileName(Common.GetValidFileName(part.Name), False, folder)
                File.WriteAllBytes(target, part.Data)
                paths.Add(target)
            Next
            Return paths
        End Function

        ''' <summary>A header text in an encoded word when it is not plain ASCII.</summary>
        Private Shared Function EncodeWord(ByVal text As String) As String
            If text.All(Function(c) AscW(c) < 128) Then Return text
            Return "=?utf-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(text)) & "?="
        End Function

        ''' <summary>An address list ("Name &lt;address&gt;" or addresses, split by ; or ,) as a header value.</summary>
        Private Shared Function AddressHeader(ByVal list As String) As String
            Dim entries As New List(Of String)
            For Each entry As String In Split(list & "", ";").SelectMany(Function(s) s.Split(","c))
                Dim m As Match = Regex.Match(entry.Trim(), "^(.*?)<([^>]+)>$")
                If m.Success Then
                    Dim name As String = m.Groups(1).Value.Trim().Trim(""""c)
                    entries.Add(If(name = "", "", If(name.All(Function(c) AscW(c) < 128), """" & name & """", EncodeWord(name)) & " ") & "<" & m.Groups(2).Value.Trim() & ">")
                ElseIf entry.Trim() <> "" Then
                    entries.Add(entry.Trim())
                End If
            Next
            Return String.Join(", ", entries)
        End Function

        ''' <summary>A message (MIME, UTF-8 text) with its attachments (files) and, for a meeting request, its invitation.</summary>
        Friend Shared Function BuildMessage(ByVal from As String, ByVal [to] As String, ByVal cc As String, ByVal bcc As String, ByVal subject As String, ByVal text As String, ByVal files As List(Of String), ByVal invitation As String) As Byte()
            Dim sb As New StringBuilder
            Dim base64 = Function(data() As Byte) Convert.ToBase64String(data, Base64FormattingOptions.InsertLineBreaks) & vbCrLf
            Dim headers() As String = {"From", from, "To", [to], "Cc", cc, "Bcc", bcc}
            For i As Integer = 0 To headers.Length - 1 Step 2
                If AddressHeader(headers(i + 1)) <> "" Then sb.Append(headers(i) & ": " & AddressHeader(headers(i + 1)) & vbCrLf)
            Next
            Dim domain As String = Regex.Match(from & "", "@([\w.-]+)").Groups(1).Value
            sb.Append("Subject: " & EncodeWord(subject & "") & vbCrLf)
            sb.Append("Date: " & Now.ToString("ddd, dd MMM yyyy HH:mm:ss ", CultureInfo.InvariantCulture) & Now.ToString("zzz").Replace(":", "") & vbCrLf)
            sb.Append("Message-ID: <" & Guid.NewGuid().ToString("N") & "@" & If(domain = "", "localhost", domain) & ">" & vbCrLf)
            sb.Append("MIME-Version: 1.0" & vbCrLf)
            Dim textPart As String = "Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & base64(Encoding.UTF8.GetBytes(text & ""))
            If files.Count = 0 And invitation = "" Then
                sb.Append(textPart)
            Else
                Dim boundary As String = "=_" & Guid.NewGuid().ToString("N")
                sb.Append("Content-Type: multipart/mixed; boundary=""" & boundary & """" & vbCrLf & vbCrLf)
                sb.Append("--" & boundary & vbCrLf & textPart)
                If invitation <> "" Then sb.Append("--" & boundary & vbCrLf & "Content-Type: text/calendar; method=REQUEST; charset=utf-8; name=""invite.ics""" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & base64(Encoding.UTF8.GetBytes(invitation)))
                For Each f As String In files
                    Dim name As String = EncodeWord(Path.GetFileName(Common.LocalPath(f)))
                    sb.Append("--" & boundary & vbCrLf & "Content-Type: application/octet-stream; name=""" & name & """" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf &
                              "Content-Disposition: attachment; filename=""" & name & """" & vbCrLf & vbCrLf & base64(File.ReadAllBytes(Common.LocalPath(f))))
                Next
                sb.Append("--" & boundary & "--" & vbCrLf)
            End If
            Return Encoding.ASCII.GetBytes(sb.ToString())
        End Function

        ''' <summary>The iCalendar request of a meeting: the sender organizes it, the recipients are invited.</summary>
        Friend Shared Function Invitation(ByVal from As String, ByVal recipients As String, ByVal subject As String, ByVal text As String, ByVal start As Date, ByVal finish As Date) As String
            Dim utc = Function(d As Date) d.ToUniversalTime().ToString("yyyyMMdd\THHmmss\Z", CultureInfo.InvariantCulture)
            Dim escape = Function(s As String) (s & "").Replace("\", "\\").Replace(";", "\;").Replace(",", "\,").Replace(vbCrLf, "\n").Replace(vbLf, "\n")
            Dim sb As New StringBuilder("BEGIN:VCALENDAR" & vbCrLf & "VERSION:2.0" & vbCrLf & "PRODID:-//PIM//EN" & vbCrLf & "METHOD:REQUEST" & vbCrLf & "BEGIN:VEVENT" & vbCrLf)
            sb.Append("UID:" & Guid.NewGuid().ToString("N") & vbCrLf & "DTSTAMP:" & utc(Now) & vbCrLf & "DTSTART:" & utc(start) & vbCrLf & "DTEND:" & utc(finish) & vbCrLf)
            sb.Append("SUMMARY:" & escape(subject) & vbCrLf & "DESCRIPTION:" & escape(text) & vbCrLf)
            Dim address As String = "[\w.+-]+@[\w.-]+"
            If Regex.IsMatch(from & "", address) Then sb.Append("ORGANIZER:mailto:" & Regex.Match(from, address).Value & vbCrLf)
            For Each m As Match In Regex.Matches(recipients & "", address)
                sb.Append("ATTENDEE;RSVP=TRUE:mailto:" & m.Value & vbCrLf)
            Next
            sb.Append("END:VEVENT" & vbCrLf & "END:VCALENDAR" & vbCrLf)
            Return sb.ToString()
        End Function

        ''' <summary>The sender addresses of the mail accounts ("Name &lt;address&gt;", the default account first).</summary>
        Friend Function AccountAddresses() As List(Of String)
            Dim result As New List(Of String)
            For i As Integer = 1 To 99
                Dim address As String = AccountValue(i, "Mail")
                If address = "" Then Exit For
                If AccountValue(i, "Deleted") <> "" Then Continue For
                result.Insert(If(AccountValue(i, "Default") <> "", 0, result.Count), Trim(AccountValue(i, "From") & " <" & address & ">"))
            Next
            Return result
        End Function

        ''' <summary>Sets a Status bit of a mail (1 replied, 2 forwarded).</summary>
        Friend Sub MarkAnswered(ByVal id As Integer, ByVal flag As Integer)
            ExecuteParams("update main set Status=(Status|@p0) where ROWID=@p1", flag, id)
            OnDBChange(3, CStr(id))
        End Sub
#End Region

#Region "Windows"
        ''' <summary>
        ''' Opens the window of a new mail. args: "mailto:" address (with ?subject=&amp;body=), or
        ''' key=value pairs joined by &amp;: to, cc, bcc, subject, body, attach (paths split by
        ''' Chr(0)), start and end (a meeting request). A template (its ROWID) gives the subject,
        ''' text and attachments. The last arguments are accepted as the callers pass them.
        ''' </summary>
        Public Function NewWindow(ByVal args As String, Optional ByVal template As Integer = 0, Optional ByVal b As Boolean = False, Optional ByVal item As Object = Nothing) As MailWindow
            Dim w As New MailWindow(Me, 0, True)
            If template > 0 Then w.LoadFrom(template, False)
            args = args & ""
            Dim mailto As Boolean = args.StartsWith("mailto:", StringComparison.OrdinalIgnoreCase)
            If mailto Then
                w.Value(2) = Uri.UnescapeDataString(Split(args.Substring(7), "?")(0))
                args = If(args.Contains("?"), args.Substring(args.IndexOf("?") + 1), "")
            End If
            Dim start, finish As Date
            For Each pair As String In args.Split("&"c)
                Dim cut As Integer = pair.IndexOf("="c)
                If cut < 0 Then Continue For
                Dim value As String = pair.Substring(cut + 1)
                If mailto Then value = Uri.UnescapeDataString(value)
                Select Case pair.Substring(0, cut).ToLower()
                    Case "to" : w.Value(2) = value
                    Case "cc" : w.Value(3) = value
                    Case "bcc" : w.Value(4) = value
                    Case "subject" : w.Value(5) = value
                    Case "body" : w.Body.Text = value
                    Case "attach" : w.AddAttachments(Split(value, ChrW(0)))
                    Case "start" : start = CDate(value)
                    Case "end" : finish = CDate(value)
                End Select
            Next
            If start <> New Date Then w.Meeting(start, If(finish > start, finish, start.AddMinutes(30)))
            w.Show()
            Return w
        End Function

        ''' <summary>
        ''' Opens a mail: a draft, an outbox mail or a template in the compose window, with asNew a
        ''' copy of it to send again, any other in the read window (marked read). The searched text
        ''' is accepted as the callers pass it.
        ''' </summary>
        Public Function Show(ByVal id As Integer, Optional ByVal asNew As Boolean = False, Optional ByVal search As String = "") As MailWindow
            Dim w As MailWindow = TryCast(OpenWindow(id), MailWindow)
            If w IsNot Nothing And Not asNew Then Return w
            Dim folder As Integer = CInt(Val(QueryValue("select Parent from main where ROWID=@p0", id)))
            If asNew Or folder = GetMailFolderPointer(MailFolder.Drafts) Or folder = GetMailFolderPointer(MailFolder.Outbox) Or folder = GetModuleGroup() Then
                w = New MailWindow(Me, If(asNew, 0, id), True)
                If asNew Then w.LoadFrom(id, True)
                If folder = GetModuleGroup() Then
                    w.SaveFolder = folder
                    w.SendButton.Visible = False
                End If
            Else
                w = New MailWindow(Me, id, False)
                If CInt(Val(QueryValue("select UnRead from main where ROWID=@p0", id))) <> 0 Then
                    ExecuteParams("update main set UnRead=0 where ROWID=@p0", id)
                    OnDBChange(3, CStr(id))
                End If
            End If
            w.Show()
            Return w
        End Function

        ''' <summary>Opens a message file (.eml) in the read window.</summary>
        Public Function ShowFile(ByVal file As String) As MailWindow
            Dim w As New MailWindow(Me, 0, False, Encoding.GetEncoding(28591).GetString(IO.File.ReadAllBytes(Common.LocalPath(file))))
            w.Show()
            Return w
        End Function

        ''' <summary>
        ''' Opens the reply (all: also to the other recipients) or the forward of a message, its text
        ''' quoted; a forward carries its attachments. Sending it marks the mail id (when stored).
        ''' </summary>
        Friend Function Answer(ByVal message As String, ByVal id As Integer, ByVal all As Boolean, ByVal forward As Boolean) As MailWindow
            Dim h = Function(name As String) HeaderOf(message, name)
            Dim w As New MailWindow(Me, 0, True) With {.Original = id, .OriginalFlag = If(forward, 2, 1)}
            Dim prefix As String = If(forward, "Fw: ", "Re: ")
            w.Value(5) = If(h("subject").StartsWith(prefix.Trim(), StringComparison.OrdinalIgnoreCase), h("subject"), prefix & h("subject"))
            If forward Then
                w.AddAttachments(SaveParts(message))
            Else
                w.Value(2) = If(h("reply-to") <> "", h("reply-to"), h("from"))
                If all Then
                    Dim own As String = LCase(String.Join(";", AccountAddresses()))
                    Dim others As New List(Of String)
                    For Each entry As String In (h("to") & "," & h("cc")).Split(","c, ";"c)
                        Dim address As String = Regex.Match(entry, "[\w.+-]+@[\w.-]+").Value
                        If address <> "" AndAlso Not own.Contains(LCase(address)) AndAlso Not LCase(CStr(w.Value(2))).Contains(LCase(address)) Then others.Add(entry.Trim())
                    Next
                    w.Value(3) = String.Join("; ", others)
                End If
            End If
            Dim quoted As New StringBuilder(vbCrLf & vbCrLf & h("date") & ", " & h("from") & ":" & vbCrLf)
            For Each line As String In MessageText(message).Replace(vbCr, "").Split(ChrW(10))
                quoted.Append("> " & line & vbCrLf)
            Next
            w.Body.Text = quoted.ToString()
            w.Show()
            Return w
        End Function

        ''' <summary>Replies to a mail (all: also to its other recipients); the file of the reading pane is accepted as the callers pass it.</summary>
        Public Function Reply(ByVal id As Integer, ByVal all As Boolean, Optional ByVal file As String = "") As MailWindow
            Return Answer(MessageOf(id), id, all, False)
        End Function

        ''' <summary>Forwards a mail, or with id 0 a file (a note) as the attachment of a new mail.</summary>
        Public Function Forward(ByVal id As Integer, Optional ByVal file As String = "", Optional ByVal b As Boolean = False) As MailWindow
            If id > 0 Then Return Answer(MessageOf(id), id, False, True)
            Return NewWindow("subject=" & Path.GetFileNameWithoutExtension(Common.LocalPath(file)) & "&attach=" & file)
        End Function

        ''' <summary>Shares a mail (its ROWID, or the file of the reading pane) by a new mail that carries it.</summary>
        Public Function Share(ByVal item As String) As MailWindow
            If IsNumeric(item) Then
                Dim target As String = Common.GetTempFileName(Common.GetValidFileName(QueryValue("select Subject from main where ROWID=@p0", CInt(item)) & ".eml"), True)
                File.WriteAllBytes(target, GetBody(CInt(item)))
                item = target
            End If
            Return NewWindow("attach=" & item)
        End Function

        ''' <summary>The ROWID of the folder holding the mail templates (Note 'module'), made when missing.</summary>
        Public Function GetModuleGroup() As Integer
            Dim id As Integer = StandardFolder(6, "module", "Subject")
            ExecuteParams("update main set Note='module' where ROWID=@p0 and Note<>'module'", id)
            Return id
        End Function

        ''' <summary>The templates of new mails: a list to make, open and delete them.</summary>
        Public Function ModuleManagement() As Form
            Dim list As New ListBox With {.Dock = DockStyle.Fill}
            Dim fill = Sub()
                           list.Items.Clear()
                           For Each row As String In Split(Query("select ROWID,Subject from main where Parent=" & GetModuleGroup() & " and length(DeletedTime)=0 order by Subject"), ChrW(0))
                               If row <> "" Then list.Items.Add(New ListViewItem(Split(row, ChrW(1))(1)) With {.Tag = CInt(Split(row, ChrW(1))(0))})
                           Next
                       End Sub
            list.DisplayMember = "Text"
            Dim selected = Function() If(list.SelectedItem Is Nothing, 0, CInt(CType(list.SelectedItem, ListViewItem).Tag))
            Dim window As New Form With {.Text = Language.GetString(10463), .ClientSize = New Size(360, 280), .StartPosition = FormStartPosition.CenterScreen}
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34}
            Dim actions As New Dictionary(Of Integer, Action) From {
                {32011, Sub()
                            Dim w As New MailWindow(Me, 0, True) With {.SaveFolder = GetModuleGroup()}
                            w.SendButton.Visible = False
                            w.Show()
                        End Sub},
                {10419, Sub() If selected() > 0 Then Show(selected())},
                {10208, Sub() If selected() > 0 Then Delete(selected())}}
            For Each pair As KeyValuePair(Of Integer, Action) In actions
                Dim run As Action = pair.Value
                Dim button As New Button With {.Text = Language.GetString(pair.Key), .AutoSize = True}
                AddHandler button.Click, Sub() run()
                bar.Controls.Add(button)
            Next
            AddHandler window.Activated, Sub() fill()
            window.Controls.Add(list)
            window.Controls.Add(bar)
            fill()
            window.Show()
            Return window
        End Function
#End Region

#Region "Reading pane"
        ''' <summary>The mail and note page of the reading pane (made on first use).</summary>
        Public ReadOnly Property BindPanel As ReadingPane
            Get
                If pane Is Nothing Then
                    pane = New ReadingPane
                    AddHandler pane.Edited, Sub() OnBindRecordeChange()
                End If
                Return pane
            End Get
        End Property

        Public Function BindMail() As ReadingPane
            Return BindPanel
        End Function

        ''' <summary>The pane as a document: its Url is the file of the shown item.</summary>
        Public ReadOnly Property BindDocument As ReadingPane
            Get
                Return BindPanel
            End Get
        End Property

        ''' <summary>The file of the item the pane shows ("" for none).</summary>
        Public ReadOnly Property BindFile As String
            Get
                Return BindPanel.File
            End Get
        End Property

        ''' <summary>
        ''' Shows a mail (isMail) or a note in the pane; returns "1" for an unread mail, "0" else,
        ''' "" when there is nothing to show. A mail's head lists the contacts of its sender unless
        ''' the linked items are hidden (Mail\ShowLinkedItems 0); a note may be edited there
        ''' (Memo\CanEdit). The searched text and folder are accepted as the callers pass them.
        ''' </summary>
        Public Function ShowInBindWindow(ByVal id As Integer, ByVal isMail As Boolean, Optional ByVal search As String = "", Optional ByVal folder As String = "") As String
            paneNote = 0
            If isMail Then
                Dim unread As String = QueryValue("select UnRead from main where ROWID=@p0", id)
                If unread = "" Then Return ""
                ' The mail shown is the current record (the mark-read timer asks whether it is IMAP).
                SetPointer(id)
                Dim message As String = MessageOf(id)
                Dim target As String = Common.GetTempFileName("mail" & id & ".eml", True)
                File.WriteAllBytes(target, GetBody(id))
                Dim head As String = HeadText(message)
                Dim contacts As DBDirect = Opened(GetType(DBContact))
                Dim sender As String = Regex.Match(HeaderOf(message, "from"), "[\w.+-]+@[\w.-]+").Value.ToLower().Replace("'", "''")
                If Common.UserSetting("Mail", "ShowLinkedItems", "1") <> "0" AndAlso contacts IsNot Nothing AndAlso sender <> "" Then
                    Dim names As String = contacts.Query("select FullName from main where length(DeletedTime)=0 and (lower(EmailAddress)='" & sender & "' or lower(Email2Address)='" & sender & "')").Replace(ChrW(0), "; ")
                    If names <> "" Then head &= vbCrLf & Language.GetString(50060) & ": " & names
                End If
                BindPanel.ShowText(head, MessageText(message), target, False)
                BindPanel.Tag = "Mail_" & id
                Return If(Val(unread) <> 0, "1", "0")
            End If
            Dim notes As DBNote = TryCast(Opened(GetType(DBNote)), DBNote)
            If notes Is Nothing Then Return ""
            Dim row() As String = notes.LoadRow(id)
            If row Is Nothing Then Return ""
            Dim text As String = ValueAt(row, DBNote.NoteFields.Note)
            If text = "" Then text = MessageText(notes.GetBody(id))
            BindPanel.ShowText(ValueAt(row, DBNote.NoteFields.Subject), text, notes.NoteFile(False, id), Common.UserSetting("Memo", "CanEdit", "1") <> "0")
            BindPanel.Tag = "Note_" & id
            paneNote = id
            Return "0"
        End Function

        ''' <summary>Shows a page (HTML) in the pane when no item is selected.</summary>
        Public Sub ShowNoItem(ByVal html As String)
            paneNote = 0
            Dim target As String = Common.GetTempFileName("page.htm", True)
            File.WriteAllText(target, html & "")
            BindPanel.ShowText("", StripHtml(html & ""), target, False)
        End Sub

        ''' <summary>Shows the mail of the pane again, with or without its linked items.</summary>
        Public Sub BindPanelShowRelatedItems()
            If CStr(BindPanel.Tag) Like "Mail_*" Then ShowInBindWindow(CInt(Val(Mid(CStr(BindPanel.Tag), 6))), True)
        End Sub

        ''' <summary>Saves the text of the note edited in the pane; True when there is nothing left to save.</summary>
        Public Function SaveBingChanges() As Boolean
            Dim notes As DBNote = TryCast(Opened(GetType(DBNote)), DBNote)
            If paneNote = 0 Or notes Is Nothing Or Not BindPanel.Modified Then Return True
            Dim row() As String = notes.LoadRow(paneNote)
            If row Is Nothing Then Return False
            notes.SetValue(row, DBNote.NoteFields.Note, BindPanel.Body.Text)
            notes.UpdateRow(paneNote, row)
            notes.SaveBody(paneNote, "MIME-Version: 1.0" & vbCrLf & vbCrLf & BindPanel.Body.Text, "")
            BindPanel.Modified = False
            Return True
        End Function

        ''' <summary>Asks whether to save the edits of the note in the pane (Yes saves them).</summary>
        Public Sub CheckChange_MailNote()
            If paneNote > 0 AndAlso BindPanel.Modified AndAlso MsgBox(Language.GetString(30404), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then SaveBingChanges()
            BindPanel.Modified = False
        End Sub
#End Region
    End Class
End Namespace

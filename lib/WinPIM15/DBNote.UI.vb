Namespace WinPIM15
    ''' <summary>The note window, note tool tips and sharing a note by mail.</summary>
    Partial Public Class DBNote
        ''' <summary>A note window; its text is kept in BodyText and, as a MIME text, in the body file.</summary>
        Private Function NoteWindow(ByVal id As Integer) As ItemWindow
            Dim w As New ItemWindow(Me, id, 30117)
            Dim page As TableLayoutPanel = w.Page(30100)
            w.AddField(page, NoteFields.Subject)
            w.AddField(page, NoteFields.DateStart, "D"c)
            w.AddField(page, NoteFields.Contacts, "C"c)
            w.AddField(page, 21)
            w.AddField(page, NoteFields.Note, "M"c).Height = 300
            If id > 0 AndAlso CStr(w.Value(NoteFields.Note)) = "" Then w.Value(NoteFields.Note) = DBMail.MessageText(GetBody(id))
            ' Tags are stored between commas (",home,errands,"), as the tag tree reads them.
            AddHandler w.Saving, Sub() If CStr(w.Value(21)).Trim(","c) <> "" Then SetValue(w.Row, 21, "," & CStr(w.Value(21)).Trim(","c) & ",")
            AddHandler w.Saved, Sub() SaveBody(w.ID, "MIME-Version: 1.0" & vbCrLf & vbCrLf & CStr(w.Value(NoteFields.Note)), "")
            w.AddButton(10010, Sub() If w.ID > 0 Then RaisePrint(w.ID))
            Return w
        End Function

        ''' <summary>
        ''' Opens the window of a new note in folder (its ROWID) dated day; text names either the
        ''' folder (as the notes list passes it) or the contacts (UIDs) the note is linked to.
        ''' The other arguments are accepted as the callers pass them.
        ''' </summary>
        Public Function NewWindow(ByVal folder As Integer, ByVal day As Date, ByVal text As String, ByVal body As String, ByVal b As Boolean, Optional ByVal s1 As String = "", Optional ByVal s2 As String = "", Optional ByVal type As Integer = 0) As ItemWindow
            Dim w As ItemWindow = NoteWindow(0)
            If folder > 0 Then w.Value(NoteFields.Group) = folder
            If day <> New Date Then w.Value(NoteFields.DateStart) = day
            Dim contacts As DBContact = TryCast(Opened(GetType(DBContact)), DBContact)
            If text <> "" AndAlso contacts IsNot Nothing AndAlso contacts.GetContactsFromID(text, ",") <> "" Then w.Value(NoteFields.Contacts) = text
            w.Value(NoteFields.Note) = body & ""
            w.Show()
            Return w
        End Function

        ''' <summary>Opens the window of a note (the other arguments are accepted as the callers pass them).</summary>
        Public Function Show(ByVal id As Integer, ByVal asNew As Boolean, Optional ByVal folder As String = "", Optional ByVal search As String = "") As ItemWindow
            Dim w As ItemWindow = OpenWindow(id)
            If w IsNot Nothing Then Return w
            w = NoteWindow(id)
            w.Show()
            Return w
        End Function

        ''' <summary>The tool tip of a note (which becomes the current record): its folder when asked, date, contacts and the start of its text.</summary>
        Public Function Tips(ByVal id As Integer, Optional ByVal withFolder As Boolean = False) As String
            SetPointer(id)
            Dim lines As New List(Of String)
            If withFolder Then lines.Add(QueryValue("select Subject from main where ROWID=@p0", Parent))
            If CDate(GetField(NoteFields.DateStart)) <> New Date Then lines.Add(CDate(GetField(NoteFields.DateStart)).ToShortDateString())
            Dim contacts As DBContact = TryCast(Opened(GetType(DBContact)), DBContact)
            If contacts IsNot Nothing AndAlso CStr(GetField(NoteFields.Contacts)) <> "" Then lines.Add(contacts.GetContactsFromID(CStr(GetField(NoteFields.Contacts)), "; "))
            Dim text As String = CStr(GetField(NoteFields.Note))
            If text = "" Then text = DBMail.MessageText(GetBody(id))
            lines.Add(If(text.Length > 300, text.Substring(0, 300) & "...", text))
            lines.RemoveAll(Function(line) Trim(line) = "")
            Return String.Join(vbCrLf, lines)
        End Function

        ''' <summary>Shares a note (its ROWID, or the file of the reading pane) by a new mail that carries it.</summary>
        Public Sub Share(ByVal item As String)
            Dim mail As DBMail = TryCast(Opened(GetType(DBMail)), DBMail)
            If mail Is Nothing OrElse item & "" = "" Then Return
            mail.NewWindow("attach=" & If(IsNumeric(item), NoteFile(False, CInt(item)), item))
        End Sub
    End Class
End Namespace

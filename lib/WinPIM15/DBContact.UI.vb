Imports System.IO
Imports System.Text.RegularExpressions

Namespace WinPIM15
    ''' <summary>The contact window, the contact page of the reading pane, tool tips, maps and linked items.</summary>
    Partial Public Class DBContact
        Private pane As ItemWindow
        Private paneCard As TextBox
        Private Shared ReadOnly GeneralFields() As Integer = {39, 22, 31, 34, 28, 29, 16, 5, 43, 30, 7, 8, 10, 35, 45, 6, 44, 51, 78, 37}
        Private Shared ReadOnly DetailFields() As Integer = {3, 40, 19, 1, 2, 4, 17, 18, 32, 11, 12, 13, 14, 15, 23, 24, 25, 26, 27, 55, 56, 57, 58, 59, 46, 33, 9, 20}
        ' The business fields a new contact of the same company takes over.
        Private Shared ReadOnly CompanyFields() As Integer = {22, 23, 24, 25, 26, 27, 28, 29, 30, 35}

        ''' <summary>A contact window: general, details and photo pages.</summary>
        Private Function ContactWindow(ByVal id As Integer) As ItemWindow
            Dim w As New ItemWindow(Me, id, 30110)
            Dim page As TableLayoutPanel = w.Page(30100)
            For Each f As Integer In GeneralFields
                w.AddField(page, f, If(f = 51, "D"c, If(f = 37, "M"c, "T"c)))
            Next
            page = w.Page(30101)
            For Each f As Integer In DetailFields
                w.AddField(page, f, If(f = 40, "N"c, "T"c))
            Next
            page = w.Page(30221)
            Dim photo As Control = w.AddField(page, ContactFields.Photo)
            Dim picture As New PictureBox With {.Height = 240, .SizeMode = PictureBoxSizeMode.Zoom}
            Dim choose As New Button With {.Text = Language.GetString(20004), .AutoSize = True}
            w.AddLine(page, choose, picture)
            AddHandler photo.TextChanged, Sub() picture.Image = PhotoImage(photo.Text)
            picture.Image = PhotoImage(photo.Text)
            AddHandler choose.Click, Sub()
                                         Using dialog As New OpenFileDialog With {.Filter = "*.jpg;*.png;*.bmp;*.gif|*.jpg;*.png;*.bmp;*.gif"}
                                             If dialog.ShowDialog() = DialogResult.OK Then photo.Text = Common.SaveDocument(File.ReadAllBytes(dialog.FileName), Path.GetFileName(dialog.FileName)) & "?" & CStr(w.Value(ContactFields.FullName))
                                         End Using
                                     End Sub
            Return w
        End Function

        ''' <summary>The picture of a Photo value ("path?name"); Nothing when there is none.</summary>
        Private Shared Function PhotoImage(ByVal value As String) As Image
            Dim file As String = Common.LocalPath(Split(value & "", "?")(0))
            If file = "" OrElse Not IO.File.Exists(file) Then Return Nothing
            Try
                Return Image.FromStream(New MemoryStream(IO.File.ReadAllBytes(file)))
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Opens the window of a new contact in group (the folder new contacts go to when 0); with
        ''' sameCompany it takes the company and business fields of the current contact.
        ''' </summary>
        Public Function NewWindow(ByVal b1 As Boolean, ByVal s1 As String, ByVal s2 As String, ByVal sameCompany As Boolean, Optional ByVal group As Integer = 0, Optional ByVal s3 As String = "", Optional ByVal s4 As String = "", Optional ByVal b2 As Boolean = False) As ItemWindow
            Dim w As ItemWindow = ContactWindow(0)
            If group > 0 Then w.Value(ContactFields.Group) = group
            If sameCompany Then
                For Each f As Integer In CompanyFields
                    w.Value(f) = GetField(f)
                Next
            End If
            w.Show()
            Return w
        End Function

        ''' <summary>Opens the window of a new contact filled from a vCard file.</summary>
        Public Function NewWindow(ByVal file As String) As ItemWindow
            Dim w As ItemWindow = ContactWindow(0)
            Dim card As String = Common.GetFileContent(file)
            card = Regex.Replace(card, "\r?\n[ \t]", "")
            Dim offsets() As Integer = {0, 0, 4, 2, 1, 3, 0}
            For Each line As String In card.Split(ChrW(10))
                Dim m As Match = Regex.Match(line.TrimEnd(ChrW(13)), "^(?:item\d+\.)?([A-Za-z-]+)([^:]*):(.*)$")
                If Not m.Success Then Continue For
                Dim name As String = m.Groups(1).Value.ToUpper(), types As String = m.Groups(2).Value.ToUpper()
                Dim value As String = m.Groups(3).Value.Replace("\n", vbCrLf).Replace("\,", ",").Replace("\;", ";")
                Dim field As Integer = 0
                Select Case name
                    Case "FN" : field = 39
                    Case "NICKNAME" : field = 3
                    Case "ORG" : w.Value(22) = Split(value, ";")(0) : If value.Contains(";") Then w.Value(31) = Split(value, ";")(1)
                    Case "TITLE" : field = 34
                    Case "NOTE" : field = 37
                    Case "BDAY" : If IsDate(value) Then w.Value(51) = CDate(value)
                    Case "EMAIL" : field = If(CStr(w.Value(7)) = "", 7, 8)
                    Case "URL" : field = If(types.Contains("WORK"), 35, 10)
                    Case "X-QQ" : field = 45
                    Case "X-ICQ" : field = 6
                    Case "TEL"
                        field = If(types.Contains("CELL"), 5, If(types.Contains("PAGER"), 4, If(types.Contains("FAX"), If(types.Contains("HOME"), 18, 30), If(types.Contains("HOME"), 16, 28))))
                        If CStr(w.Value(field)) <> "" And (field = 5 Or field = 16 Or field = 28) Then field = If(field = 5, 43, field + 1)
                    Case "ADR"
                        Dim parts() As String = Split(value, ";")
                        Dim first As Integer = If(types.Contains("HOME"), 11, If(types.Contains("WORK"), 23, 55))
                        For i As Integer = 2 To Math.Min(6, parts.Length - 1)
                            w.Value(first + offsets(i)) = parts(i)
                        Next
                End Select
                If field > 0 Then w.Value(field) = value
            Next
            w.Show()
            Return w
        End Function

        ''' <summary>Opens the window of a contact (asNew, the folder and the searched text are accepted as the callers pass them).</summary>
        Public Function Show(ByVal id As Integer, ByVal asNew As Boolean, ByVal folder As String, Optional ByVal search As String = "") As ItemWindow
            Dim w As ItemWindow = OpenWindow(id)
            If w IsNot Nothing Then Return w
            w = ContactWindow(id)
            w.Show()
            Return w
        End Function

#Region "Reading pane"
        ''' <summary>The contact page of the reading pane (made on first use).</summary>
        Public ReadOnly Property BindPanel As ItemWindow
            Get
                If pane Is Nothing Then
                    pane = ContactWindow(0)
                    paneCard = New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical}
                    Dim tab As New TabPage(Language.GetString(10319))
                    tab.Controls.Add(paneCard)
                    pane.Pages.TabPages.Add(tab)
                    AddHandler pane.Pages.SelectedIndexChanged, Sub() ShowCard()
                    pane.Embed()
                End If
                Return pane
            End Get
        End Property

        Public Function BindContacts() As ItemWindow
            Return BindPanel
        End Function

        ''' <summary>Shows a contact in the reading pane, on its card when the ribbon's card button passed
        ''' is checked (the searched text is accepted as the callers pass it).</summary>
        Public Sub ShowInBindWindow(ByVal id As Integer, ByVal button As Object, Optional ByVal search As String = "")
            BindPanel.Open(id)
            If button IsNot Nothing AndAlso CBool(button.Checked) Then BindWindowsChangeView(3)
            ShowCard()
        End Sub

        ''' <summary>The card page: the contact's name, then its tool tip.</summary>
        Private Sub ShowCard()
            If pane.Pages.SelectedIndex <> 3 Then Return
            Dim name As String = ""
            Dim text As String = If(pane.ID > 0, Tips(pane.ID, True, True, True, False, name), "")
            paneCard.Text = Trim(name & vbCrLf & text)
        End Sub

        ''' <summary>Shows a page of the contact in the pane: 0 general, 1 details, 2 photo, 3 the card; -1 empties it.</summary>
        Public Sub BindWindowsChangeView(ByVal view As Integer)
            If view < 0 Then
                BindPanel.Open(0)
                ShowCard()
            ElseIf view < BindPanel.Pages.TabCount Then
                BindPanel.Pages.SelectedIndex = view
            End If
        End Sub

        ''' <summary>Asks whether to save the edits made in the pane.</summary>
        Public Sub BindWindowCheckChange()
            If pane IsNot Nothing AndAlso pane.ID > 0 Then pane.CheckChange()
        End Sub

        ''' <summary>Saves the edits made in the pane.</summary>
        Public Function SaveBingChanges() As Boolean
            If pane Is Nothing OrElse pane.ID = 0 Then Return False
            pane.Save()
            Return True
        End Function
#End Region

        ''' <summary>
        ''' The tool tip of a contact (the current one for id 0), one "caption: value" line a
        ''' filled field: with withGroup its group, with withNote its note; header gets its name.
        ''' The third and fifth flags are accepted as the callers pass them.
        ''' </summary>
        Public Function Tips(ByVal id As Integer, ByVal withGroup As Boolean, ByVal b2 As Boolean, Optional ByVal withNote As Boolean = False, Optional ByVal b4 As Boolean = False, Optional ByRef header As String = "") As String
            If id > 0 Then SetPointer(id)
            header = CStr(GetField(ContactFields.FullName))
            Dim lines As New List(Of String)
            Dim fields As New List(Of Integer)(GeneralFields)
            fields.Remove(39)
            fields.Remove(37)
            fields.AddRange(New Integer() {15, 13, 27, 25})
            If withGroup Then fields.Insert(0, Item.FieldIndex.GROUP)
            If withNote Then fields.Add(37)
            For Each f As Integer In fields
                Dim text As String = If(f = Item.FieldIndex.GROUP, FieldText(f, CStr(Parent)), FieldString(f))
                If Trim(text) <> "" Then lines.Add(If(f = Item.FieldIndex.GROUP, "", FieldDefineName(f) & ": ") & text)
            Next
            Return String.Join(vbCrLf, lines)
        End Function

        ''' <summary>Opens a map of an address in the browser.</summary>
        Public Sub OpenMap(ByVal street As Object, ByVal city As Object, ByVal state As Object, ByVal country As Object, ByVal postalCode As Object)
            Dim parts As New List(Of String)
            For Each part As Object In New Object() {street, city, state, postalCode, country}
                If Trim(part & "") <> "" Then parts.Add(Trim(part & ""))
            Next
            If parts.Count = 0 Then Return
            Common.OpenPage("https://www.openstreetmap.org/search?query=" & Uri.EscapeDataString(String.Join(", ", parts)))
        End Sub

        ''' <summary>
        ''' Lists the items linked to a contact (by its UID): appointments, tasks and notes that name
        ''' it among their contacts, mails from or to its addresses. A double click opens the item.
        ''' </summary>
        Public Function ShowRelation(ByVal uid As String) As Form
            uid = Split(uid & "", ChrW(0))(0)
            If uid = "" Then Return Nothing
            Dim emails() As String = Split(QueryValue("select EmailAddress||char(1)||Email2Address from main where UID=@p0", uid), ChrW(1))
            Dim list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
            list.Columns.Add(Language.GetString(21921), 300)
            list.Columns.Add(Language.GetString(21929), 140)
            Dim sources As New List(Of DBDirect)
            For Each kind As Type In New Type() {GetType(DBAppointment), GetType(DBTask), GetType(DBNote), GetType(DBMail)}
                Dim db As DBDirect = Opened(kind)
                If db Is Nothing Then Continue For
                Dim dateField As String = If(kind Is GetType(DBMail), "Received", If(kind Is GetType(DBNote), "Date", "Start"))
                Dim where As String = "instr(Contacts,'" & uid.Replace("'", "''") & "')"
                If kind Is GetType(DBMail) Then
                    where = "0"
                    For Each mail As String In emails
                        If Trim(mail) <> "" Then where &= " or instr(lower(MailFrom||MailTo||CC),'" & LCase(Trim(mail)).Replace("'", "''") & "')"
                    Next
                End If
                For Each row As String In Split(db.Query("select ROWID,Subject," & dateField & " from main where Type<>9 and length(DeletedTime)=0 and (" & where & ")"), ChrW(0))
                    If row = "" Then Continue For
                    Dim cells() As String = Split(row, ChrW(1))
                    list.Items.Add(New ListViewItem(New String() {cells(1), cells(2)}) With {.Tag = New Object() {db, CInt(cells(0))}})
                Next
            Next
            AddHandler list.DoubleClick, Sub()
                                             If list.FocusedItem Is Nothing Then Return
                                             Dim target() As Object = CType(list.FocusedItem.Tag, Object())
                                             Dim db As Object = target(0)
                                             If TypeOf db Is DBAppointment Then db.Show(target(1), New Date, False) Else If TypeOf db Is DBTask Then db.Show(target(1), False) Else If TypeOf db Is DBNote Then db.Show(target(1), False, "", "") Else db.Show(target(1), False, "")
                                         End Sub
            Dim window As New Form With {.Text = Language.GetString(50060) & " - " & QueryValue("select FullName from main where UID=@p0", uid), .ClientSize = New Size(460, 320), .StartPosition = FormStartPosition.CenterScreen}
            window.Controls.Add(list)
            window.Show()
            Return window
        End Function
    End Class
End Namespace

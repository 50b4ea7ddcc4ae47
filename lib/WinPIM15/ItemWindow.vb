Namespace WinPIM15
    ''' <summary>
    ''' The window of one item of a data file (a contact, appointment, task, note or message): pages
    ''' of captioned boxes, one a field, filled from the record and written back by Save, which adds
    ''' the record or updates it (the data file raises DBChange). Kinds of box: T text, M text of
    ''' several lines, N number, D date (may be empty), W date and time, C contacts (their UIDs,
    ''' picked with the link of the caption). With Embedded it is a page of the main window's
    ''' reading pane, without its buttons; an edit there raises BindRecordeChange.
    ''' </summary>
    Public Class ItemWindow
        Inherits Form

        Public ReadOnly DB As DBDirect
        Public ID As Integer
        Public Modified As Boolean
        Friend Row() As String
        Friend ReadOnly Pages As New TabControl With {.Dock = DockStyle.Fill}
        Friend ReadOnly Bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        Private ReadOnly boxes As New Dictionary(Of Integer, Control)
        Private ReadOnly kinds As New Dictionary(Of Integer, Char)
        Private loading As Boolean

        ''' <summary>Before the record is written (the boxes are in Row) and after (ID is set).</summary>
        Public Event Saving(ByVal window As ItemWindow)
        Public Event Saved(ByVal window As ItemWindow)

        Public Sub New(ByVal db As DBDirect, ByVal id As Integer, ByVal captionId As Integer)
            Me.DB = db
            Text = Language.GetString(captionId)
            ClientSize = New Size(480, 540)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(Pages)
            Controls.Add(Bar)
            AddButton(20001, Sub() Close())
            AddButton(10220, Sub()
                                 Save()
                                 Close()
                             End Sub)
            Open(id)
        End Sub

        ''' <summary>Shows the record with this ROWID (a new one for 0 or a missing one).</summary>
        Public Sub Open(ByVal rowID As Integer)
            ID = rowID
            Row = If(rowID > 0, DB.LoadRow(rowID), Nothing)
            If Row Is Nothing Then
                Row = DB.NewValues()
                ID = 0
            End If
            For Each field As Integer In boxes.Keys
                Value(field) = DB.ToValue(field, DBDirect.ValueAt(Row, field))
            Next
            Modified = False
        End Sub

        ''' <summary>Makes the window a page of the reading pane (no border, no buttons).</summary>
        Public Sub Embed()
            TopLevel = False
            FormBorderStyle = FormBorderStyle.None
            Dock = DockStyle.Fill
            Bar.Visible = False
            Visible = True
        End Sub

        Friend Function AddButton(ByVal textId As Integer, ByVal click As Action) As Button
            Dim b As New Button With {.Text = Language.GetString(textId), .AutoSize = True}
            AddHandler b.Click, Sub() click()
            Bar.Controls.Add(b)
            Return b
        End Function

        ''' <summary>A new page of boxes.</summary>
        Friend Function Page(ByVal textId As Integer) As TableLayoutPanel
            Dim table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
            table.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 150))
            table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Dim tab As New TabPage(Language.GetString(textId))
            tab.Controls.Add(table)
            Pages.TabPages.Add(tab)
            Return table
        End Function

        ''' <summary>Puts a control in the next line of a page, beside its caption.</summary>
        Friend Sub AddLine(ByVal table As TableLayoutPanel, ByVal caption As Control, ByVal box As Control)
            box.Anchor = AnchorStyles.Left Or AnchorStyles.Right
            caption.Anchor = AnchorStyles.Left
            table.Controls.Add(caption, 0, table.RowCount)
            table.Controls.Add(box, 1, table.RowCount)
            table.RowCount += 1
        End Sub

        ''' <summary>Adds the box of a field to a page, captioned with the field's caption.</summary>
        Friend Function AddField(ByVal table As TableLayoutPanel, ByVal field As Integer, Optional ByVal kind As Char = "T"c) As Control
            Dim box As Control
            Dim caption As Label = New Label With {.Text = DB.FieldDefineName(field), .AutoSize = True}
            Select Case kind
                Case "D"c, "W"c
                    Dim picker As New DatePicker With {.CanBeEmpty = kind = "D"c}
                    If kind = "W"c Then
                        picker.Format = DateTimePickerFormat.Custom
                        picker.CustomFormat = "yyyy-MM-dd HH:mm"
                    End If
                    AddHandler picker.ValueChanged, AddressOf OnEdit
                    box = picker
                Case "C"c
                    box = New TextBox With {.ReadOnly = True}
                    Dim link As New LinkLabel With {.Text = caption.Text, .AutoSize = True}
                    AddHandler link.LinkClicked, Sub()
                                                     Dim uids As String = CStr(box.Tag)
                                                     Common.SelectContacts(uids)
                                                     Value(field) = uids
                                                     OnEdit(box, EventArgs.Empty)
                                                 End Sub
                    caption = link
                Case Else
                    box = New TextBox With {.Multiline = kind = "M"c, .Height = If(kind = "M"c, 150, 20), .ScrollBars = If(kind = "M"c, ScrollBars.Vertical, ScrollBars.None)}
                    AddHandler box.TextChanged, AddressOf OnEdit
            End Select
            AddLine(table, caption, box)
            boxes(field) = box
            kinds(field) = kind
            Value(field) = DB.ToValue(field, DBDirect.ValueAt(Row, field))
            Return box
        End Function

        Private Sub OnEdit(ByVal sender As Object, ByVal e As EventArgs)
            If loading Then Return
            Modified = True
            If TopLevel = False Then DB.OnBindRecordeChange()
        End Sub

        ''' <summary>The value of a field's box (the record's value for a field without a box).</summary>
        Public Property Value(ByVal field As Integer) As Object
            Get
                If Not boxes.ContainsKey(field) Then Return DB.ToValue(field, DBDirect.ValueAt(Row, field))
                Dim box As Control = boxes(field)
                Select Case kinds(field)
                    Case "D"c
                        Return CType(box, DatePicker).DateValue
                    Case "W"c
                        Return CType(box, DatePicker).Value
                    Case "N"c
                        Return CInt(Val(box.Text))
                    Case "C"c
                        Return CStr(box.Tag)
                    Case Else
                        Return box.Text
                End Select
            End Get
            Set(ByVal v As Object)
                If Not boxes.ContainsKey(field) Then
                    DB.SetValue(Row, field, v)
                    Return
                End If
                loading = True
                Dim box As Control = boxes(field)
                Select Case kinds(field)
                    Case "D"c, "W"c
                        Dim d As Date = If(TypeOf v Is Date, CDate(v), New Date)
                        If d < DateTimePicker.MinimumDateTime Then
                            CType(box, DatePicker).DateValue = New Date(0)
                        Else
                            CType(box, DatePicker).Value = d
                            CType(box, DatePicker).Checked = True
                        End If
                    Case "C"c
                        box.Tag = CStr(v)
                        Dim contacts As DBContact = TryCast(DBDirect.Opened(GetType(DBContact)), DBContact)
                        box.Text = If(contacts Is Nothing Or CStr(v) = "", CStr(v), contacts.GetContactsFromID(CStr(v), "; "))
                    Case Else
                        box.Text = CStr(v)
                End Select
                loading = False
            End Set
        End Property

        ''' <summary>The box of a field (Nothing when the window shows none).</summary>
        Public Function Box(ByVal field As Integer) As Control
            Return If(boxes.ContainsKey(field), boxes(field), Nothing)
        End Function

        ''' <summary>Writes the boxes to the record: adds it when new, else updates it; returns its ROWID.</summary>
        Public Function Save() As Integer
            For Each field As Integer In boxes.Keys
                DB.SetValue(Row, field, Value(field))
            Next
            RaiseEvent Saving(Me)
            If ID = 0 Then
                ID = DB.InsertRow(Row)
            Else
                DB.UpdateRow(ID, Row)
            End If
            RaiseEvent Saved(Me)
            Modified = False
            Return ID
        End Function

        ''' <summary>Asks about unsaved edits of the pane page (Yes saves them).</summary>
        Friend Sub CheckChange()
            If Modified AndAlso MsgBox(Language.GetString(30404), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Save()
            Modified = False
        End Sub

        ''' <summary>Shows controls in a small dialog with OK and Cancel; True on OK.</summary>
        Friend Shared Function Ask(ByVal title As String, ByVal ParamArray controls() As Control) As Boolean
            Using dialog As New Form
                dialog.Text = title
                dialog.FormBorderStyle = FormBorderStyle.FixedToolWindow
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.ClientSize = New Size(300, 100)
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
                Dim cancel As New Button With {.Text = Language.GetString(20001), .DialogResult = DialogResult.Cancel}
                Dim ok As New Button With {.Text = Language.GetString(20000), .DialogResult = DialogResult.OK}
                buttons.Controls.AddRange(New Control() {cancel, ok})
                dialog.AcceptButton = ok
                dialog.CancelButton = cancel
                For Each c As Control In controls
                    c.Dock = DockStyle.Top
                Next
                dialog.Controls.AddRange(controls)
                dialog.Controls.Add(buttons)
                Return dialog.ShowDialog() = DialogResult.OK
            End Using
        End Function
    End Class
End Namespace

Imports System.IO
Imports System.Text.RegularExpressions

Namespace WinPIM15
    ''' <summary>
    ''' The mail window. Composing, it shows the sender (the mail accounts), recipients, subject,
    ''' attachments and text (with the time of a meeting request); Send builds the message and
    ''' puts it in the outbox, where the program's send and receive sends it; Save keeps it in the
    ''' drafts (or among the templates). Reading, it shows a message (a mail or a file) with reply,
    ''' reply all, forward and print.
    ''' </summary>
    Public Class MailWindow
        Inherits ItemWindow

        ''' <summary>
        ''' Compose and read modes both use this box. Read mode makes it read-only. When composing,
        ''' OnSaving passes its text to BuildMessage and OnSaved stores it as the body text.
        ''' </summary>
        Public ReadOnly Body As New TextBox With {.Multiline = True, .Height = 260, .ScrollBars = ScrollBars.Vertical}
        ''' <summary>
        ''' When composing, its items line up index for index with files, so removing an attachment
        ''' must remove the same index from both. When reading, it holds part names that
        ''' OpenAttachment matches against the message's parts.
        ''' </summary>
        Public ReadOnly Attachments As New ListBox With {.Height = 60}
        Public ReadOnly From As New ComboBox
        ''' <summary>
        ''' These stay Nothing until Meeting is called. OnSaving and OnSaved test MeetingStart for
        ''' Nothing to decide whether to build an invitation and add an appointment.
        ''' </summary>
        Public MeetingStart, MeetingEnd As DatePicker
        Public SendButton As Button
        ''' <summary>The folder Save keeps the mail in (the drafts, or the templates).</summary>
        Public SaveFolder As Integer
        ''' <summary>The mail this one answers, and the Status bit sending sets on it (1 replied, 2 forwarded).</summary>
        Public Original, OriginalFlag As Integer
        ''' <summary>The message shown when reading (as its bytes read one to a character).</summary>
        Public Message As String = ""
        Private ReadOnly Mail As DBMail
        ''' <summary>
        ''' The attachment paths as given, in the same order as the items of Attachments. OnSaving
        ''' hands them to BuildMessage.
        ''' </summary>
        Private ReadOnly files As New List(Of String)
        ''' <summary>
        ''' This is true only while Send runs Save. It picks the outbox instead of SaveFolder in
        ''' OnSaving, and it lets OnSaved mark the original and add the meeting.
        ''' </summary>
        Private sending As Boolean
        ''' <summary>
        ''' OnSaving fills this with the message bytes, and OnSaved stores them. OnSaved therefore
        ''' depends on OnSaving having run for the same save.
        ''' </summary>
        Private built() As Byte

        ''' <summary>
        ''' With compose set, the window is an editor; otherwise it is a viewer. The message
        ''' argument is used only when reading with an id of 0 or less.
        ''' </summary>
        Public Sub New(ByVal db As DBMail, ByVal id As Integer, ByVal compose As Boolean, Optional ByVal message As String = "")
            MyBase.New(db, id, 10414)
            Mail = db
            Dim table As TableLayoutPanel = Page(30100)
            If compose Then
                AddLine(table, New Label With {.Text = db.FieldDefineName(1), .AutoSize = True}, From)
                From.Items.AddRange(db.AccountAddresses().ToArray())
                ' A stored mail (id above 0) keeps its sender. A new one takes the first account.
                ' With no accounts, the sender is empty.
                From.Text = If(id > 0, CStr(Value(1)), If(From.Items.Count > 0, CStr(From.Items(0)), ""))
                For Each f As Integer In New Integer() {2, 3, 4, 5}
                    AddField(table, f)
                Next
                Dim attach As New LinkLabel With {.Text = db.FieldDefineName(8), .AutoSize = True}
                AddHandler attach.LinkClicked, Sub()
                                                   Using dialog As New OpenFileDialog With {.Multiselect = True}
                                                       If dialog.ShowDialog() = DialogResult.OK Then AddAttachments(dialog.FileNames)
                                                   End Using
                                               End Sub
                AddHandler Attachments.DoubleClick, Sub()
                                                        If Attachments.SelectedIndex < 0 Then Return
                                                        ' The entry is removed from files first, while
                                                        ' SelectedIndex still points at it. Removing the
                                                        ' list item changes the selection.
                                                        files.RemoveAt(Attachments.SelectedIndex)
                                                        Attachments.Items.RemoveAt(Attachments.SelectedIndex)
                                                    End Sub
                AddLine(table, attach, Attachments)
                AddLine(table, New Label, Body)
                ' Drafts is the default. A caller may set SaveFolder to the templates before
                ' saving.
                SaveFolder = db.GetMailFolderPointer(DBMail.MailFolder.Drafts)
                ' These handlers are added only in compose mode, so a reading window never builds
                ' or stores a message.
                AddHandler Saving, AddressOf OnSaving
                AddHandler Saved, AddressOf OnSaved
                SendButton = AddButton(30421, Sub() Send())
                If id > 0 Then LoadFrom(id, True)
            Else
                Bar.Controls.Clear()
                AddButton(20001, Sub() Close())
                ' Printing needs a stored mail. A message passed in as text has ID 0, so this
                ' button does nothing for it.
                AddButton(10010, Sub() If Me.ID > 0 Then db.RaisePrint(Me.ID))
                ' The Answer flags are (all, forward): 50015 forwards, 50014 replies to all, and
                ' 50013 replies to the sender.
                AddButton(50015, Sub() Answer(False, True))
                AddButton(50014, Sub() Answer(True, False))
                AddButton(50013, Sub() Answer(False, False))
                Me.Message = If(id > 0, db.MessageOf(id), message)
                Dim head As New TextBox With {.Multiline = True, .ReadOnly = True, .Height = 90, .Text = db.HeadText(Me.Message)}
                AddLine(table, New Label, head)
                AddLine(table, New Label With {.Text = db.FieldDefineName(8), .AutoSize = True}, Attachments)
                Body.ReadOnly = True
                Body.Text = DBMail.MessageText(Me.Message)
                AddLine(table, New Label, Body)
                ' Only parts with a name are listed. OpenAttachment later finds the part again by
                ' this name.
                For Each part As DBMail.MailPart In DBMail.Parts(Me.Message)
                    If part.Name <> "" Then Attachments.Items.Add(part.Name)
                Next
                AddHandler Attachments.DoubleClick, Sub() OpenAttachment()
            End If
        End Sub

        ''' <summary>
        ''' Empty paths are skipped. The list shows only the file name of the local path, while
        ''' files keeps the path as given.
        ''' </summary>
        Public Sub AddAttachments(ByVal paths As IEnumerable(Of String))
            For Each f As String In paths
                If f = "" Then Continue For
                files.Add(f)
                Attachments.Items.Add(Path.GetFileName(Common.LocalPath(f)))
            Next
        End Sub

        ''' <summary>Takes the subject, text, attachments and (with recipients) the addresses of a stored mail.</summary>
        Public Sub LoadFrom(ByVal id As Integer, ByVal recipients As Boolean)
            ' If the row does not exist, the window is left as it was.
            Dim row() As String = DB.LoadRow(id)
            If row Is Nothing Then Return
            ' Without recipients, only the subject (field 5) is copied. With recipients, To, Cc
            ' and Bcc (2, 3, 4) are copied too.
            For Each f As Integer In If(recipients, New Integer() {5, 2, 3, 4}, New Integer() {5})
                Value(f) = DBDirect.ValueAt(row, f)
            Next
            If recipients Then From.Text = DBDirect.ValueAt(row, 1)
            Dim text As String = Mail.MessageOf(id)
            Body.Text = DBMail.MessageText(text)
            ' SaveParts writes the stored message's parts out. The paths it returns become this
            ' mail's attachments.
            AddAttachments(Mail.SaveParts(text))
        End Sub

        ''' <summary>Adds the day and time of a meeting request: sending it invites the recipients and adds the appointment to the calendar.</summary>
        Public Sub Meeting(ByVal start As Date, ByVal finish As Date)
            ' This expects the first control of the first tab to be the table the constructor
            ' built. The labels stay empty when the calendar file is not open.
            Dim table As TableLayoutPanel = CType(Pages.TabPages(0).Controls(0), TableLayoutPanel)
            Dim calendar As DBDirect = DBDirect.Opened(GetType(DBAppointment))
            MeetingStart = New DatePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm", .Value = start}
            MeetingEnd = New DatePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm", .Value = finish}
            AddLine(table, New Label With {.Text = If(calendar Is Nothing, "", calendar.FieldDefineName(1)), .AutoSize = True}, MeetingStart)
            AddLine(table, New Label With {.Text = If(calendar Is Nothing, "", calendar.FieldDefineName(2)), .AutoSize = True}, MeetingEnd)
        End Sub

        ''' <summary>Puts the mail in the outbox for the next send and receive.</summary>
        Public Function Send() As Integer
            sending = True
            ' Save raises Saving and Saved while sending is true. That routes the mail to the
            ' outbox, and the window then closes with the saved id.
            Dim id As Integer = Save()
            sending = False
            Close()
            Return id
        End Function

        Private Sub OnSaving(ByVal w As ItemWindow)
            ' Only To and Cc are invited. Bcc goes to BuildMessage but not to the invitation.
            Dim recipients As String = CStr(Value(2)) & ";" & CStr(Value(3))
            Dim invitation As String = ""
            If MeetingStart IsNot Nothing Then invitation = DBMail.Invitation(From.Text, recipients, CStr(Value(5)), Body.Text, MeetingStart.Value, MeetingEnd.Value)
            built = DBMail.BuildMessage(From.Text, CStr(Value(2)), CStr(Value(3)), CStr(Value(4)), CStr(Value(5)), Body.Text, files, invitation)
            Value(1) = From.Text
            Value(7) = LCase(Regex.Match(From.Text, "[\w.+-]+@[\w.-]+").Value)
            ' The send and receive sends no mail that a later version of the program wrote.
            With If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly()).GetName().Version
                Value(24) = .Major & "." & .Minor & "." & .Build
            End With
            Value(10) = Now
            ' The size is the length of the built message in bytes.
            Value(11) = built.Length
            Value(14) = 0
            ' The names are joined with "?", so two attachments a.pdf and b.jpg are stored as
            ' "a.pdf?b.jpg".
            Value(8) = String.Join("?", Attachments.Items.Cast(Of String)())
            Value(12) = If(sending, Mail.GetMailFolderPointer(DBMail.MailFolder.Outbox), SaveFolder)
        End Sub

        Private Sub OnSaved(ByVal w As ItemWindow)
            ' ID is the row the save just wrote, so the body file is keyed to it.
            DB.SaveBody(ID, built, Body.Text)
            If Not sending Then Return
            If Original > 0 Then Mail.MarkAnswered(Original, OriginalFlag)
            ' The appointment is added only when the mail is sent as a meeting request and the
            ' calendar file is open.
            If MeetingStart IsNot Nothing AndAlso DBDirect.Opened(GetType(DBAppointment)) IsNot Nothing Then
                Dim appointment As New DBAppointment.Item()
                appointment.SetField(DBAppointment.AppointmentFields.StartTime, MeetingStart.Value)
                appointment.SetField(DBAppointment.AppointmentFields.EndTime, MeetingEnd.Value)
                appointment.SetField(DBAppointment.AppointmentFields.Subject, Value(5))
                appointment.SetField(DBAppointment.AppointmentFields.Notes, Body.Text)
                appointment.Save()
            End If
        End Sub

        Private Sub Answer(ByVal all As Boolean, ByVal forward As Boolean)
            Mail.Answer(Message, ID, all, forward)
        End Sub

        Private Sub OpenAttachment()
            If Attachments.SelectedIndex < 0 Then Return
            ' The first part whose name equals the selection is opened. Later parts with the same
            ' name cannot be reached.
            For Each part As DBMail.MailPart In DBMail.Parts(Message)
                If part.Name = CStr(Attachments.SelectedItem) Then
                    Dim target As String = Common.GetTempFileName(Common.GetValidFileName(part.Name), True)
                    IO.File.WriteAllBytes(target, part.Data)
                    Try
                        ' The file opens with the program Windows associates with it. On failure
                        ' the error is shown, and the temporary file stays behind.
                        Process.Start(target)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    End Try
                    Return
                End If
            Next
        End Sub
    End Class
End Namespace

Option Strict Off
Option Explicit On

Imports WinPIM15
Imports WinPIM15.DBMail

Namespace WinPIM
    ''' <summary>
    ''' The list controller of the mail module (Class5.mailModule): fills lvMail from the mail file,
    ''' keeps the unread counts of the mail folders, the follow-up flags (TaskTag: 1 open, 2 done,
    ''' plus four times the days the flag lasts) and the flagged mails of the calendar.
    ''' </summary>
    Friend Class MailListController
        Private _record As DBMail.Item
        Private _categoryFilter As String
        Private _baseFilter As String
        Private _outboxShown As Boolean
        Private _calendarEntries As New List(Of KeyValuePair(Of Date, Integer))

        Private Shared ReadOnly DefaultColumns As String = "9,8,1,5,10,11,16"

        ''' <summary>The categories the mail list is limited to (",id,id,"), saved as Mail\CatFilter.</summary>
        Public Property CategoryFilter As String
            Get
                Return _categoryFilter
            End Get
            Set(ByVal value As String)
                _categoryFilter = value
            End Set
        End Property

#Region "Current record"
        ''' <summary>Makes a mail the one GetFieldByCol reads, beside the current record of the mail file.</summary>
        Public Sub LoadChildren(ByVal id As Integer)
            _record = New DBMail.Item(CStr(id))
        End Sub

        Public Function GetFieldByCol(ByVal field As EMailFields) As Object
            If _record Is Nothing Then Return ""
            Return _record.GetField(field)
        End Function

        ''' <summary>The text of a mail's tooltip: its sender, recipients, date, size and attachments.</summary>
        Public Function GetMailTooltip(ByVal id As Integer) As String
            LoadChildren(id)
            Dim tip As String = ""
            For Each field As EMailFields In New EMailFields() {EMailFields.From, EMailFields.mail_To, EMailFields.mail_CC, EMailFields.efReceivedDate, EMailFields.efSize}
                Dim value As String = CStr(GetFieldByCol(field))
                If value <> "" Then Class5.AppendDelimited(tip, Class5.dbmail_0.FieldDefineName(field) & ": " & value, vbCrLf, False)
            Next
            If CStr(GetFieldByCol(EMailFields.Attachments)) <> "" Then
                Class5.AppendDelimited(tip, Class5.common_0.GetAttachInfo(CStr(GetFieldByCol(EMailFields.Attachments))), vbCrLf & vbCrLf, False)
            End If
            If tip = "" Then tip = " "
            Return tip
        End Function
#End Region

#Region "Follow-up flags"
        ''' <summary>The TaskTag of a flag that lasts some days, open or done.</summary>
        Public Function EncodeTag(ByVal days As Short, ByVal done As Boolean) As Integer
            Return IIf(done, 2, 1) + days * 4
        End Function

        ''' <summary>The days a flag (TaskTag) lasts from its TaskDate.</summary>
        Public Function GetFlagDays(ByVal tag As Integer) As Integer
            Return tag \ 4
        End Function

        ''' <summary>The flag image of a list cell (TAG_DONE, TAG_RED when due, TAG_YELLOW) and its tooltip, the dates.</summary>
        Public Sub GetFlagTags(ByVal tag As Object, ByVal taskDate As Date, ByRef text As String, ByRef tip As String)
            Dim value As Integer = CInt(Val(tag))
            text = ""
            tip = ""
            If value = 0 Then Exit Sub
            Dim dueDate As Date
            If taskDate <> Nothing Then
                dueDate = taskDate.AddDays(GetFlagDays(value))
                tip = taskDate.ToShortDateString()
                If dueDate <> taskDate Then tip = tip & " - " & dueDate.ToShortDateString()
            End If
            If (value And 2) <> 0 Then
                text = Chr(1) & "TAG_DONE"
            ElseIf taskDate <> Nothing And dueDate <= Today Then
                text = Chr(1) & "TAG_RED"
            Else
                text = Chr(1) & "TAG_YELLOW"
            End If
        End Sub

        ''' <summary>
        ''' Keeps the flagged mails of the calendar days from startDate on: open ones on their date
        ''' (or due date, showInDue), today when past; done ones on their date when
        ''' Calendar\ShowDoneTasksInCalendar.
        ''' </summary>
        Public Sub LoadCalendarTasks(ByVal startDate As Date, ByVal days As Short, Optional ByVal showInDue As Boolean = False)
            _calendarEntries.Clear()
            If Not ((Class5.CurrentView = 7 Or Class5.CurrentView = 9) And Not Class5.IsFiltered) Then Exit Sub
            If Not (CBool(Class5.smethod_86("Calendar", "ShowTasksInCalendar", 1)) Or Class5.CurrentView = 9) Then Exit Sub
            Dim lastDate As Date = startDate.AddDays(days)
            Dim showDone As Boolean = CBool(Class5.smethod_86("Calendar", "ShowDoneTasksInCalendar", 1))
            Dim rows As String = Class5.dbmail_0.Query("select ROWID,TaskDate,TaskTag from main where length(DeletedTime)=0 and Type<>9 and TaskTag>0")
            If rows = "" Then Exit Sub
            For Each row As String In Split(rows, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                Dim taskDate As Date = Class5.ParseDate(fields(1))
                Dim tag As Integer = CInt(Val(fields(2)))
                If taskDate = Nothing Then Continue For
                If (tag And 2) = 0 Then
                    If showInDue Then taskDate = taskDate.AddDays(GetFlagDays(tag))
                    If taskDate < Today Then taskDate = Today
                    If lastDate < taskDate And startDate <> Nothing Then Continue For
                ElseIf Not showDone Or ((taskDate < startDate Or taskDate > lastDate) And startDate <> Nothing) Then
                    Continue For
                End If
                _calendarEntries.Add(New KeyValuePair(Of Date, Integer)(taskDate.Date, CInt(fields(0))))
            Next
        End Sub

        ''' <summary>The keys (M_id, comma separated) of the flagged mails LoadCalendarTasks put on a day.</summary>
        Public Function GetTaskIdsForDate(ByVal onDate As Date) As String
            Dim ids As String = ""
            For Each entry As KeyValuePair(Of Date, Integer) In _calendarEntries
                If entry.Key = onDate.Date Then Class5.AppendDelimited(ids, "M_" & CStr(entry.Value), ",", False)
            Next
            Return ids
        End Function
#End Region

#Region "Folders"
        ''' <summary>The account of a mail tree node ("folder_account\path"); Nothing takes the selected node.</summary>
        Public Function GetAccountNumber(ByVal node As TreeNode) As Short
            If node Is Nothing Then node = My.Forms.frmMain.tvMail.SelectedNode
            If node Is Nothing OrElse Not node.Name Like "folder_*" Then Return 0
            Return CShort(Val(Mid(node.Name, 8)))
        End Function

        ''' <summary>The server folder of the selected mail tree node (its name after "folder_account\").</summary>
        Public Function GetFolderName() As String
            Dim node As TreeNode = My.Forms.frmMain.tvMail.SelectedNode
            Return Mid(node.Name, ("folder_" & CStr(GetAccountNumber(node)) & "\").Length + 1)
        End Function

        ''' <summary>The path of the selected mail folder, without its counts.</summary>
        Public Function GetSelectedFolderPath() As String
            Return Class5.smethod_100(My.Forms.frmMain.tvMail.SelectedNode.FullPath)
        End Function

        ''' <summary>Moves mails or folders (a comma list of ids) to the recycle bin, after asking.</summary>
        Public Function Delete(ByVal ids As String, ByVal parentId As Integer, ByVal caption As String) As Boolean
            Return Class5.CanOpenFolder(ids, parentId, Class5.dbmail_0, caption)
        End Function

        ''' <summary>Deletes the mails kept of a server folder of an account (after the folder went from the server).</summary>
        Public Sub DeleteFolderItems(ByVal account As Short, ByVal folderName As String, ByVal accountKey As String)
            If accountKey = "" Then accountKey = CStr(account)
            Dim folderId As String = Class5.dbmail_0.Query("select ROWID from main where Type=9 and Folder='" & Replace(folderName, "'", "''") & "' and Account='" & Replace(accountKey, "'", "''") & "'")
            If folderId = "" Then Exit Sub
            Class5.dbmail_0.Execute("delete from main where Parent=" & CInt(Val(Split(folderId, vbNullChar)(0))), True)
        End Sub

        ''' <summary>The condition of the mail list without its folder (accounts and filters); the counts use it.</summary>
        Public Sub SetBaseFilter(ByVal where As String)
            _baseFilter = where
        End Sub

        ''' <summary>Shows the Outbox: the list gives the recipients in the sender's column.</summary>
        Public Sub SetOutboxMode(ByVal outbox As Boolean)
            _outboxShown = outbox
        End Sub

        Private Function UnreadCount(ByVal folderId As Integer) As Integer
            Return CInt(Val(Class5.dbmail_0.Query("select count(*) from main where UnRead=1 and Type<>9 and length(DeletedTime)=0 and Parent=" & folderId & _baseFilter)))
        End Function

        ''' <summary>The unread mails of the Inbox.</summary>
        Public Function GetUnreadCount() As Integer
            Return UnreadCount(Class5.dbmail_0.GetMailFolderPointer(MailFolder.Inbox))
        End Function

        ''' <summary>Counts the unread mails of a folder node again and shows the count after its caption.</summary>
        Public Sub RefreshFolderNode(ByVal node As TreeNode)
            If node Is Nothing OrElse Not IsNumeric(node.Tag) Then Exit Sub
            ShowCount(node, UnreadCount(CInt(node.Tag)))
        End Sub

        ''' <summary>Changes the count shown after a folder node's caption by delta.</summary>
        Public Sub UpdateNodeCount(ByVal node As TreeNode, ByVal delta As Integer)
            If node Is Nothing Then Exit Sub
            Dim count As Integer
            Dim open As Integer = InStrRev(node.Text, " (")
            If open > 0 And node.Text.EndsWith(")") Then count = CInt(Val(Mid(node.Text, open + 2)))
            ShowCount(node, count + delta)
        End Sub

        Private Sub ShowCount(ByVal node As TreeNode, ByVal count As Integer)
            Dim caption As String = Class5.smethod_100(node.Text)
            If count > 0 Then caption = caption & " (" & CStr(count) & ")"
            If node.Text <> caption Then node.Text = caption
        End Sub
#End Region

#Region "List"
        ''' <summary>Fills lvMail with the mails that match a condition, newest first; columns from the folder's CC when it has none.</summary>
        Public Sub ShowData(ByVal where As String)
            Dim list As ListView = My.Forms.frmMain.lvMail
            If list.Columns.Count = 0 Then BuildColumns(list)
            If _categoryFilter <> "" Then
                Dim categories As String = Class5.GetCategorySql(_categoryFilter, Class5.dbmail_0)
                If categories <> "" Then where = where & " and (" & categories & ")"
            End If
            Dim rows As String = Class5.dbmail_0.Query("select * from main where length(DeletedTime)=0 and Type<>9 and (1=1 " & where & ") order by Received desc")
            list.BeginUpdate()
            list.Items.Clear()
            If rows <> "" Then
                For Each row As String In Split(rows, vbNullChar)
                    AddRow(list, Split(row, Chr(1)), -1)
                Next
            End If
            list.EndUpdate()
        End Sub

        ''' <summary>Puts a new mail at the top of lvMail when it belongs to the folder shown.</summary>
        Public Sub AddItem(ByVal id As Integer)
            Dim list As ListView = My.Forms.frmMain.lvMail
            Dim node As TreeNode = My.Forms.frmMain.tvMail.SelectedNode
            Dim row As String = Class5.dbmail_0.Query("select * from main where ROWID=" & id)
            If row = "" Or node Is Nothing Or list.Columns.Count = 0 Then Exit Sub
            Dim fields() As String = Split(row, Chr(1))
            If CStr(node.Tag) <> fields(EMailFields.Folder) Or list.Items.ContainsKey("Mail_" & CStr(id)) Then Exit Sub
            AddRow(list, fields, 0)
        End Sub

        Private Sub BuildColumns(ByVal list As ListView)
            Dim ids As String = DefaultColumns
            Dim widths As String = ""
            Dim node As TreeNode = My.Forms.frmMain.tvMail.SelectedNode
            If node IsNot Nothing AndAlso IsNumeric(node.Tag) Then
                Dim saved() As String = Split(Class5.dbmail_0.Query("select CC from main where ROWID=" & CInt(node.Tag)), vbTab)
                If saved(0) <> "" Then ids = saved(0)
                If UBound(saved) >= 1 Then widths = saved(1)
            End If
            Dim twips() As String = Split(widths, ",")
            Dim fields() As String = Split(ids, ",")
            For i As Integer = 0 To UBound(fields)
                Dim field As Integer = CInt(Val(fields(i)))
                Dim caption As String = Class5.dbmail_0.FieldDefineName(field)
                If field = EMailFields.Priority Or field = EMailFields.Attachments Then caption = ""
                Dim column As ColumnHeader = list.Columns.Add("C_" & CStr(field), caption, IIf(caption = "", 24, 120))
                If i <= UBound(twips) AndAlso Val(twips(i)) > 0 Then column.Width = CInt(Val(twips(i)) / 15)
                If field = EMailFields.Priority Then column.ImageKey = "IMPORTANCE"
                If field = EMailFields.Attachments Then column.ImageKey = "ATTACHMENT"
                If field = EMailFields.TaskDate Then column.ImageKey = "FLAG"
            Next
        End Sub

        ''' <summary>A row of lvMail for the fields of a mail ("select *"), at index (-1 appends).</summary>
        Private Sub AddRow(ByVal list As ListView, ByVal fields() As String, ByVal index As Integer)
            Dim unread As Boolean = Val(fields(EMailFields.efUnRead)) <> 0
            Dim status As Integer = CInt(Val(fields(EMailFields.efFlags)))
            Dim imageKey As String = IIf((status And 2) <> 0, "FORWARD", IIf((status And 1) <> 0, "REPLY", "MAIL"))
            If Not unread And imageKey <> "FORWARD" Then imageKey = "_" & imageKey
            Dim item As New ListViewItem("", imageKey)
            item.Name = "Mail_" & fields(0)
            item.Tag = fields(0)
            If unread Then item.Font = New Font(list.Font, FontStyle.Bold)
            For i As Integer = 0 To list.Columns.Count - 1
                Dim field As Integer
                Class5.ParseItemId(list.Columns(i).Name, field)
                Dim text As String = DBDirectValue(fields, field)
                Dim tip As String = ""
                Select Case field
                    Case EMailFields.From
                        If _outboxShown Then text = fields(EMailFields.mail_To)
                    Case EMailFields.efReceivedDate, EMailFields.CreateTime, EMailFields.ModifyTime
                        text = Class5.common_0.FriendlyDate(Class5.ParseDate(text))
                    Case EMailFields.TaskDate
                        GetFlagTags(fields(EMailFields.Flag), Class5.ParseDate(text), text, tip)
                    Case EMailFields.Priority
                        text = IIf(Val(text) = 0 Or Val(text) = 3, "", Chr(1) & IIf(Val(text) < 3, "HIGH", "LOW"))
                    Case EMailFields.Attachments
                        tip = Class5.common_0.GetAttachInfo(text)
                        text = IIf(text = "", "", Chr(1) & "ATTACH")
                End Select
                If i = 0 Then
                    item.Text = text
                Else
                    item.SubItems.Add(text).Name = tip
                End If
            Next
            If index < 0 Then list.Items.Add(item) Else list.Items.Insert(index, item)
        End Sub

        Private Shared Function DBDirectValue(ByVal fields() As String, ByVal field As Integer) As String
            If field < 0 Or field > UBound(fields) Then Return ""
            Return fields(field)
        End Function
#End Region

#Region "Files"
        ''' <summary>Saves a mail as received into a folder as "subject.eml"; returns the file.</summary>
        Public Function SaveMessage(ByVal id As Integer, ByVal folder As String, ByVal fileName As String) As String
            Dim path As String = MessageFile(id, folder, fileName, ".eml")
            IO.File.WriteAllBytes(path, Class5.dbmail_0.GetBody(id))
            Return path
        End Function

        ''' <summary>Saves a mail as a web page (its header lines and text) into a folder as "subject.htm"; returns the file.</summary>
        Public Function SaveMessageAsHtml(ByVal id As Integer, ByVal folder As String, ByVal fileName As String) As String
            Dim path As String = MessageFile(id, folder, fileName, ".htm")
            Dim page As New System.Text.StringBuilder
            page.AppendLine("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><title>" & Net.WebUtility.HtmlEncode(CStr(GetFieldByCol(EMailFields.Subject))) & "</title></head><body>")
            For Each field As EMailFields In New EMailFields() {EMailFields.From, EMailFields.mail_To, EMailFields.mail_CC, EMailFields.efReceivedDate, EMailFields.Subject}
                If CStr(GetFieldByCol(field)) <> "" Then page.AppendLine("<b>" & Net.WebUtility.HtmlEncode(Class5.dbmail_0.FieldDefineName(field)) & ":</b> " & Net.WebUtility.HtmlEncode(CStr(GetFieldByCol(field))) & "<br>")
            Next
            Dim body As String = Class5.dbmail_0.QueryBody("select BodyText from main where ROWID=" & id)
            page.AppendLine("<hr><pre>" & Net.WebUtility.HtmlEncode(body) & "</pre></body></html>")
            IO.File.WriteAllText(path, page.ToString(), System.Text.Encoding.UTF8)
            Return path
        End Function

        Private Function MessageFile(ByVal id As Integer, ByVal folder As String, ByVal fileName As String, ByVal extension As String) As String
            LoadChildren(id)
            If fileName = "" Then fileName = Class5.smethod_74(CStr(GetFieldByCol(EMailFields.Subject)), " ")
            If fileName = "" Then fileName = CStr(id)
            Return Class5.smethod_92(folder, fileName & extension)
        End Function
#End Region
    End Class
End Namespace

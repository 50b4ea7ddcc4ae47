' Shows the SMS store behind Class5.dbsms as a folder tree (inbox, outbox, sent, draft, template)
' with a message list, and keeps it in step with the web SMS service through a background worker.
' On load it builds the tree, caches contact mobile numbers in c_contact so list rows can show
' names, and then starts the account check. The worker sends a Chr(0)/Chr(1)-delimited request
' through DoMethod, writes the reply into the local tables, and reports back through
' ProgressChanged codes 1 to 3, which update AccountLabel and the unread counts on the UI thread.
' check_account, RefreshTimer and DBChange events all start the same worker, and each does so only
' when it is idle.
Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM15

Namespace WinPIM
Public Class SmsBroadcastForm
    ''' <summary>
    ''' DoWork runs off the UI thread and touches no control; every UI update goes through
    ''' ReportProgress and bgAccount_ProgressChanged.
    ''' </summary>
    Dim WithEvents bgAccount As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Set in Load to Class5.dbsms; WithEvents lets LVOrder_DBChange receive its DBChange events.
    ''' </summary>
    Dim WithEvents ESMS As DBSMS
    ''' <summary>
    ''' Keyed by an 11-digit number with the contact display name as value; filled once at load. For
    ''' a number shared by several contacts, the first one read wins.
    ''' </summary>
    Dim c_contact As New Collection

    ''' <summary>
    ''' The select lists FullName and CompanyName first and then nine phone columns, so after
    ''' splitting a row, fields 0 and 1 are the name parts and fields 2 to 10 are numbers.
    ''' </summary>
    Private Sub get_contact_phone()
        Dim index As Integer
        Dim i As Integer
        Dim t() As String
        Dim c As String
        Dim folder As String = Nothing
        Dim fullname As String
        Dim tmp As String

        '读取所有联系人的号码
        Dim query As String = "select FullName,CompanyName"
        Dim wh As String = " from main where Type='0' and length(DeletedTime)=0"
        '包括文件夹以及所有所有子文件夹的联系人
        Call Class5.GetCategoryIds(Class5.dbcontact_0, 0, folder)
        wh = wh & " and Parent in (" & folder & ")"
        '只显示手机，串、已停用、网络号码等拨不了的号码
        query = query & ",MobileTelephoneNumber,MobileTelephone2Number,BusinessTelephoneNumber,BusinessTelephone2Number,BusinessFaxNumber,HomeTelephoneNumber,HomeTelephone2Number,HomeFaxNumber,PagerNumber"
        ' Skips contacts whose nine number fields are all empty.
        wh = wh & " and (MobileTelephoneNumber<>'' or MobileTelephone2Number<>'' or BusinessTelephoneNumber<>'' or BusinessTelephone2Number<>'' or BusinessFaxNumber<>'' or HomeTelephoneNumber<>'' or HomeTelephone2Number<>'' or HomeFaxNumber<>'' or PagerNumber<>'')"
        c = Class5.dbcontact_0.Query(query & wh)
        ' With no rows, c_contact stays empty and every list shows raw numbers.
        If c = "" Then Exit Sub
        ' Rows are separated by Chr(0) and fields by Chr(1), the same format every Query result in
        ' this form is parsed with.
        t = Split(c, Chr(0))
        For i = 0 To UBound(t)
            Dim n() As String
            n = Split(t(i), Chr(1))
            For index = 2 To 10
                ' These four steps normalise a number, e.g. "+86 139-1234-5678" loses the dashes,
                ' commas and spaces to give "+8613912345678", then the "+86" to give
                ' "13912345678".
                n(index) = n(index).Trim.Replace("-", "")
                n(index) = n(index).Trim.Replace(",", "")
                n(index) = n(index).Trim.Replace(" ", "")
                n(index) = n(index).Replace("+86", "")

                ' Only 11-character numeric results count. Landlines with area codes and shorter
                ' numbers drop out here.
                If IsNumeric(n(index)) And (n(index).Length = 11) Then
                    fullname = Class5.contactModule.ComposeDisplayName(n(0), n(1))
                    tmp = n(index).Substring(0, 1)
                    ' The leading "1" keeps only mobile-style numbers. The Contains check is
                    ' needed because Collection.Add throws on a duplicate key.
                    If tmp = "1" AndAlso Not c_contact.Contains(n(index)) Then
                        c_contact.Add(fullname, n(index))
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Closing stores the window layout through form_close.
    ''' </summary>
    Private Sub SmsBroadcastForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call form_close()
    End Sub

    Private Sub Login_Msg(ByVal s As String)
        AccountLabel.IsLink = True
        AccountLabel.Text = s
    End Sub

    ''' <summary>
    ''' In the Normal state it writes bounds and state. In the Maximized state it writes only the
    ''' state, so the last normal bounds stay stored. In the Minimized state only the splitter is
    ''' written.
    ''' </summary>
    Private Sub form_close()
        Select Case Me.WindowState
            Case FormWindowState.Normal
                Class5.smethod_87("SMS", "Width", Me.Width)
                Class5.smethod_87("SMS", "Left", Me.Left)
                Class5.smethod_87("SMS", "Height", Me.Height)
                Class5.smethod_87("SMS", "Top", Me.Top)
                Class5.smethod_87("SMS", "WindowState", Me.WindowState)
            Case FormWindowState.Maximized
                Class5.smethod_87("SMS", "WindowState", Me.WindowState)
        End Select
        Class5.smethod_87("SMS", "Splitter", MainSplitContainer.SplitterDistance)
    End Sub

    ''' <summary>
    ''' Passes the same "SMS" section and keys that form_close gives smethod_87. The defaults are
    ''' 700x500, centred on the primary screen: on a 1920-pixel-wide screen the default Left is
    ''' (1920-700)/2 = 610.
    ''' </summary>
    Private Sub Move_to_defaut_location()
        Dim width As Integer
        Dim height As Integer

        width = Class5.smethod_86("SMS", "Width", 700)
        height = Class5.smethod_86("SMS", "Height", 500)
        ' The centred defaults are passed as strings, and each result is converted through CSng
        ' and then CInt before SetBounds.
        Me.SetBounds(CInt(CSng(Class5.smethod_86("SMS", "Left", CStr((Screen.PrimaryScreen.Bounds.Width - width) / 2)))), CInt(CSng(Class5.smethod_86("SMS", "Top", CStr((Screen.PrimaryScreen.Bounds.Height - height) / 2)))), width, height)
        ' With one monitor, a stored Left beyond the screen width would put the window off-screen,
        ' so it is reset to 0.
        If ((Screen.AllScreens.Length = 1) And (Me.Left > Screen.PrimaryScreen.Bounds.Width)) Then
            Me.Left = 0
        End If
        ' The default of 0 is FormWindowState.Normal.
        Me.WindowState = CShort(Class5.smethod_86("SMS", "WindowState", 0))
        MainSplitContainer.SplitterDistance = Class5.smethod_86("SMS", "Splitter", 200)
    End Sub

    ''' <summary>
    ''' ESMS is assigned before the tree so GetMailFolderPointer can fill the node tags. The contact
    ''' cache is filled before check_account starts the worker.
    ''' </summary>
    Private Sub SmsBroadcastForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim AccountN, tmp As TreeNode

        Me.Icon = Nothing
        Class5.common_0.ResourceLoadFormStrings(Me)
        ESMS = Class5.dbsms

        Call Move_to_defaut_location()

        AccountN = tvSMS.Nodes.Add("msg", "短信")
        ' Selecting "msg" fires tvSMS_AfterSelect, which has no case for that name, so only the
        ' record count label is set.
        tvSMS.SelectedNode = AccountN
        tmp = AccountN.Nodes.Add("inbox", "收件箱")
        ' Each folder node's Tag holds its folder pointer. AfterSelect filters on it with Parent=,
        ' and lvs_MouseUp compares against it.
        tmp.Tag = ESMS.GetMailFolderPointer(DBSMS.MailFolder.Inbox)
        tmp = AccountN.Nodes.Add("outbox", "已提交")
        tmp.Tag = ESMS.GetMailFolderPointer(DBSMS.MailFolder.Outbox)
        tmp = AccountN.Nodes.Add("sent", "已发件")
        tmp.Tag = ESMS.GetMailFolderPointer(DBSMS.MailFolder.Sent)
        tmp = AccountN.Nodes.Add("draft", "草稿")
        ' The "draft" node maps to MailFolder.Inner.
        tmp.Tag = ESMS.GetMailFolderPointer(DBSMS.MailFolder.Inner)
        AccountN.Expand()

        ' Templates sit at the top level, beside the "msg" node rather than under it.
        tmp = tvSMS.Nodes.Add("template", "模板")
        tmp.Tag = ESMS.GetMailFolderPointer(DBSMS.MailFolder.Templet)
        Call get_contact_phone()
        Call check_account()
    End Sub

    ''' <summary>
    ''' If either stored web account value is empty, the label becomes a login link and no worker
    ''' starts. Or evaluates both calls.
    ''' </summary>
    Private Sub check_account()
        If Class5.smethod_86("Setting", "Sync_Net_User", "") = "" Or Class5.smethod_86("Setting", "Sync_Net_PWD", "") = "" Then
            Call Login_Msg("请登陆网页版账号才能群发短信")
        Else
            ' RunWorkerAsync throws if the worker is already running, so every start in this form
            ' checks IsBusy first.
            If Not bgAccount.IsBusy Then
                bgAccount.WorkerReportsProgress = True
                bgAccount.RunWorkerAsync()
            End If
        End If
    End Sub

    Private Sub bgAccount_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgAccount.DoWork
        ' The request always asks for "balance" and "newmsg". The two status sections are appended
        ' only when local rows exist.
        Dim newmsg As String = "data=balance" & Chr(0) & "newmsg"
        Dim rows As String

        '通知网页版发送没有发送成功的短信
        rows = Class5.dbsms.Query("select UID from main where Status='0' and DeletedTime='' and Parent='" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Outbox) & "'")
        If rows <> "" Then
            ' The UID rows come back Chr(0)-separated and are joined with commas, e.g. two UIDs a
            ' and b give "send_status" & Chr(1) & "a,b".
            newmsg += Chr(0) & "send_status" & Chr(1) & Replace(rows, Chr(0), ",")
        End If
        '通知网页版同步模板到本地
        rows = Class5.dbsms.Query("select UID from main where Status='0' and DeletedTime='' and Parent='" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Templet) & "'")
        If rows <> "" Then
            newmsg += Chr(0) & "templet_status" & Chr(1) & Replace(rows, Chr(0), ",")
        End If

        Dim replaydate As String
        Dim tmpreplay() As String
        Dim i As Integer
        Dim tmp As String
        Dim j As Integer
        Dim p() As String
        Dim u() As String
        Dim tmparray() As String
        Dim replay As String

        ' An empty reply is treated as having no SMS service: code 1 shows the purchase message,
        ' and nothing is written or counted.
        replaydate = Class5.dbsms.DoMethod("query", newmsg)
        If replaydate = "" Then
            bgAccount.ReportProgress(1, "请在网页版中购买短信群发服务才能群发短信")
            Return
        End If

        ' Each reply entry is Chr(0)-separated. Its first Chr(1) field names the section, and the
        ' remaining fields are items.
        tmpreplay = Split(replaydate, Chr(0))
        For i = 0 To tmpreplay.Length - 1
            p = Split(tmpreplay(i), Chr(1))
            tmp = p(0)
            If tmp = "balance" Then
                ' A negative balance shows the account-abnormal text. Both outcomes go out as code
                ' 3, which shows plain text.
                If CType(p(1), Double) < 0 Then
                    replay = "账户异常"
                Else
                    replay = "账户剩余短信条数: " & p(1)
                End If
                bgAccount.ReportProgress(3, replay)
            ElseIf tmp = "templet_status" Then
                For j = 1 To p.Length - 1
                    u = Split(p(j), ",")
                    ' Each item is "uid,status". Val turns a non-numeric status into 0, and quotes
                    ' in the UID are doubled.
                    Class5.dbsms.Execute("update main set Status=" & Val(u(1)) & " where UID='" & u(0).Trim.Replace("'", "''") & "'", True)
                Next
            ElseIf tmp = "send_status" Then
                For j = 1 To p.Length - 1
                    If p(j) <> "" Then
                        u = Split(p(j), ",")
                        ' Status "1" moves the message to the Sent folder and clears UnRead.
                        If u(1) = "1" Then
                            Class5.dbsms.Execute("update main set UnRead=0,Parent='" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Sent) & "',Status=" & Val(u(1)) & " where UID='" & u(0).Trim.Replace("'", "''") & "'", True)
                        Else
                            ' Another status is applied only if the same entry does not also
                            ' contain "uid,1". Success wins regardless of order: for items "7,2"
                            ' and "7,1", the "7,2" update is skipped and "7,1" moves the message.
                            If InStr(tmpreplay(i), u(0) & ",1") = 0 Then
                                Class5.dbsms.Execute("update main set UnRead=0,Parent='" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Sent) & "',Status=" & Val(u(1)) & " where UID='" & u(0).Trim.Replace("'", "''") & "'", True)
                            End If
                        End If
                    End If
                Next
            ElseIf tmp = "newmsg" Then
                For j = 1 To p.Length - 1
                    ' Each item is "number#@#message#@#time". It is inserted into Inbox as unread,
                    ' with the time reparsed into yyyy-MM-dd HH:mm:ss.
                    tmparray = Split(p(j), "#@#")
                    Class5.dbsms.Execute("insert into main (Parent,Number,Message,MessageTime,UnRead,MODIFYTIME,CREATETIME) values ('" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Inbox) & "','" & tmparray(0).Replace("'", "''") & "','" & tmparray(1).Replace("'", "''") & "','" & Class5.ParseDate(tmparray(2)).ToString("yyyy-MM-dd HH:mm:ss") & "','1','" & Now().ToString("yyyy-MM-dd HH:mm:ss") & "','" & Now().ToString("yyyy-MM-dd HH:mm:ss") & "')", True)
                Next
            End If
        Next

        ' Counts unread rows per Parent for Inbox and Outbox. Each row is "count" Chr(1) "parent",
        ' which ProgressChanged code 2 parses.
        tmp = Class5.dbsms.Query("select count(rowid),parent from main where UnRead='1' and DeletedTime='' and Parent in ('" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Inbox) & "','" & Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Outbox) & "') group by Parent")
        If tmp <> "" Then
            ' When no row is unread, nothing is reported, so the tree counts are left as they
            ' were.
            bgAccount.ReportProgress(2, tmp)
        End If
    End Sub

    Private Sub cmdNewMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewMsgButton.Click
        ' The False flag here and True in cmdNewTemplate_Click are the only difference between a
        ' new message and a new template.
        Class5.dbsms.NewSMS("", False)
    End Sub

    ''' <summary>
    ''' Rebuilds columns and rows for the chosen folder. Each row gets Tag = ROWID and Name = "C_"
    ''' &amp; ROWID, which are used for double-click, delete and DBChange removal. Other node names
    ''' leave the list untouched.
    ''' </summary>
    Private Sub tvSMS_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSMS.AfterSelect
        Dim i As Integer
        Dim tmp As String
        Dim t() As String
        Dim n() As String
        Dim tmparray() As String

        Select Case e.Node.Name
            Case "inbox"
                MessageList.Columns.Clear()
                MessageList.Columns.Add("发件人", 120)
                MessageList.Columns.Add("发送时间", 170)
                ' Marks the time column as a date, and each row's sub-item Tag below stores the
                ' parsed date next to the text.
                MessageList.Columns(1).Tag = "Date"
                MessageList.Columns.Add("内容")
                MessageList.Items.Clear()

                tmp = Class5.dbsms.Query("select Number,MessageTime,Message,ROWID,UnRead from main where DeletedTime='' and Parent='" & e.Node.Tag & "'")
                If tmp <> "" Then
                    t = Split(tmp, Chr(0))
                    ' Rows are built into an array and added in one AddRange call.
                    Dim obj(t.Length - 1) As ListViewItem
                    For i = 0 To t.Length - 1
                        Dim temp As ListViewItem
                        n = Split(t(i), Chr(1))
                        temp = New ListViewItem
                        If c_contact.Contains(n(0)) Then
                            temp.Text = c_contact(n(0))
                        Else
                            temp.Text = n(0)
                        End If
                        temp.SubItems.Add(n(1))
                        temp.SubItems(1).Tag = Class5.ParseDate(n(1))
                        temp.SubItems.Add(n(2))
                        temp.Tag = n(3)
                        temp.Name = "C_" + n(3)
                        ' UnRead = 1 is shown in bold, and lvs_MouseUp clears it.
                        If Val(n(4)) = 1 Then
                            temp.Font = VB6.FontChangeBold(temp.Font, True)
                        End If
                        obj(i) = temp
                    Next
                    MessageList.Items.AddRange(obj)
                End If
                Class5.FitColumns(MessageList)
            Case "outbox", "sent", "draft"
                MessageList.Columns.Clear()
                MessageList.Columns.Add("收信号码", 120)
                MessageList.Columns.Add("发送时间", 170)
                MessageList.Columns.Add("定时时间", 170)
                MessageList.Columns.Add("内容")
                MessageList.Items.Clear()

                tmp = Class5.dbsms.Query("select Number,CREATETIME,MessageTime,Message,ROWID,UnRead from main where DeletedTime='' and Parent='" & e.Node.Tag & "'")
                If tmp <> "" Then
                    t = Split(tmp, Chr(0))
                    Dim obj(t.Length - 1) As ListViewItem
                    For i = 0 To t.Length - 1
                        Dim temp As ListViewItem
                        n = Split(t(i), Chr(1))
                        temp = New ListViewItem
                        ' Number can hold several comma-separated recipients, e.g. "a,b,c" shows
                        ' as "3 个号码".
                        tmparray = Split(n(0), ",")
                        If e.Node.Name <> "draft" Then
                            If tmparray.Length <> 1 Then
                                temp.Text = tmparray.Length & " 个号码"
                            Else
                                If Not c_contact.Contains(tmparray(0)) Then
                                    temp.Text = tmparray(0)
                                Else
                                    temp.Text = c_contact(tmparray(0))
                                End If
                            End If
                        Else
                            ' A draft with an empty Number gets no text at all.
                            If n(0) <> "" Then
                                temp.Text = tmparray.Length & " 个联系人"
                            End If
                        End If
                        temp.SubItems.Add(n(1))
                        temp.SubItems.Add(n(2))
                        temp.SubItems.Add(n(3))
                        temp.Tag = n(4)
                        temp.Name = "C_" + n(4)
                        ' The outbox is the only one of these folders where unread rows are
                        ' bolded.
                        If Val(n(5)) = 1 And e.Node.Name = "outbox" Then
                            temp.Font = VB6.FontChangeBold(temp.Font, True)
                        End If
                        obj(i) = temp
                    Next
                    MessageList.Items.AddRange(obj)
                End If
                Class5.FitColumns(MessageList)
            Case "template"
                MessageList.Columns.Clear()
                MessageList.Columns.Add("状态", 100)
                MessageList.Columns.Add("内容", 450)
                MessageList.Items.Clear()
                tmp = Class5.dbsms.Query("select Number,Status,ROWID from main where DeletedTime='' and Parent='" & e.Node.Tag & "'")
                If tmp <> "" Then
                    t = Split(tmp, Chr(0))
                    Dim obj(t.Length - 1) As ListViewItem
                    For i = 0 To t.Length - 1
                        Dim temp As ListViewItem
                        n = Split(t(i), Chr(1))
                        temp = New ListViewItem
                        ' A status other than 0, 1 or 2 leaves the status text empty. The Number
                        ' value fills the content column.
                        Select Case n(1)
                            Case "0"
                                temp.Text = "已经提交"
                            Case "1"
                                temp.Text = "可以使用"
                            Case "2"
                                temp.Text = "无效模板"
                        End Select
                        temp.SubItems.Add(n(0))
                        temp.Tag = n(2)
                        temp.Name = "C_" + n(2)
                        obj(i) = temp
                    Next
                    MessageList.Items.AddRange(obj)
                End If
                Class5.FitColumns(MessageList)
        End Select
        ' Runs after every branch, so it also reports the rows left from the previous view when
        ' the node has no case.
        InfoLabel.Text = MessageList.Items.Count & " 条记录。"
    End Sub

    Private Sub lvs_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles MessageList.ColumnClick
        Call SortByColumn(MessageList, e, MessageList.SortColumn)
    End Sub

    ''' <summary>
    ''' sortingColumn is bound to MessageList.SortColumn ByRef, so VB writes the new value back to
    ''' the property after the call. A new column keeps the current direction (None becomes
    ''' Ascending), and the same column toggles the direction.
    ''' </summary>
    Private Sub SortByColumn(ByVal lv As SortableListView, ByVal e As System.Windows.Forms.ColumnClickEventArgs, ByRef sortingColumn As Integer)
        Dim focusedName As String = Nothing

        If lv.FocusedItem IsNot Nothing Then
            focusedName = lv.FocusedItem.Name
        End If
        If e.Column <> sortingColumn Then
            sortingColumn = e.Column
            If lv.SortDirection = SortOrder.None Then
                lv.SortDirection = SortOrder.Ascending
            End If
        ElseIf lv.SortDirection = SortOrder.Ascending Then
            lv.SortDirection = SortOrder.Descending
        Else
            lv.SortDirection = SortOrder.Ascending
        End If
        If sortingColumn < 0 Then
            sortingColumn = 0
        End If
        ' Assigning ListViewItemSorter re-sorts the list. The focused row is then found again by
        ' Name and scrolled into view.
        lv.ListViewItemSorter = New ListViewItemComparer(e.Column, lv.SortDirection, lv)
        ' Search rows have no Name, so for them focusedName is empty and the lookup is skipped.
        If focusedName <> "" Then
            lv.Items(focusedName).EnsureVisible()
        End If
    End Sub

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MessageList.MouseDoubleClick
        Dim item As ListViewItem

        ' Only a left double-click in the draft or template views opens the row, using its ROWID
        ' Tag.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return
        item = MessageList.HitTest(e.X, e.Y).Item
        Select Case tvSMS.SelectedNode.Name
            Case "draft", "template"
                Class5.dbsms.Show(CInt(item.Tag))
        End Select
    End Sub

    Private Sub cmdNewTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTemplateButton.Click
        Class5.dbsms.NewSMS("", True)
    End Sub

    Private Sub LinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' The web account (Sync_Net_User/PWD) that the SMS service also uses.
        Dim netAccount As New WinPIM15.cSyncNet
        netAccount.ShowOptions()
        check_account()
    End Sub

    Private Sub cmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccountButton.Click
        ' The web account (Sync_Net_User/PWD) that the SMS service also uses.
        Dim netAccount As New WinPIM15.cSyncNet
        netAccount.ShowOptions()
        check_account()
    End Sub

    ''' <summary>
    ''' ProgressChanged runs on the UI thread. Code 1 shows a link message, code 2 updates unread
    ''' counts, and code 3 shows the balance as plain text.
    ''' </summary>
    Private Sub bgAccount_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgAccount.ProgressChanged
        Dim i As Integer
        Dim tmparray() As String
        Dim fields() As String
        Dim path As String

        Select Case e.ProgressPercentage
            Case 1
                Call Login_Msg(CStr(e.UserState))
            Case 2
                tmparray = Split(CStr(e.UserState), Chr(0))
                For i = 0 To tmparray.Length - 1
                    fields = Split(tmparray(i), Chr(1))
                    ' fields(1) is the Parent value and fields(0) the unread count, matching the
                    ' group-by query in DoWork.
                    path = fields(1)
                    If path = CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Inbox)) Then
                        Class5.UpdateUnreadCount(tvSMS.Nodes("msg").Nodes("inbox"), CInt(fields(0)))
                    ElseIf path = CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Outbox)) Then
                        Class5.UpdateUnreadCount(tvSMS.Nodes("msg").Nodes("outbox"), CInt(fields(0)))
                    End If
                Next
            Case 3
                AccountLabel.IsLink = False
                AccountLabel.Text = CStr(e.UserState)
        End Select
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Dim i As Integer
        Dim tmp As String
        Dim t() As String
        Dim n() As String
        Dim r As String
        Dim p() As String

        ' The "search" node is added once and reused. It has no AfterSelect case, so the columns
        ' are rebuilt here.
        If Not (tvSMS.Nodes.ContainsKey("search")) Then
            tvSMS.Nodes.Add("search", "搜索")
        End If
        tvSMS.SelectedNode = tvSMS.Nodes("search")

        MessageList.Columns.Clear()
        MessageList.Columns.Add("手机号码", 120)
        MessageList.Columns.Add("时间", 170)
        MessageList.Columns(1).Tag = "Date"
        MessageList.Columns.Add("文件夹")
        MessageList.Columns.Add("内容")
        MessageList.Items.Clear()

        ' Quotes are doubled for the SQL literal. Rows with Type 9 are excluded, and the text is
        ' matched inside either Number or Message.
        r = SearchTextBox.Text.Replace("'", "''")
        tmp = Class5.dbsms.Query("select Number,MessageTime,Message,Parent from main where Type<>9 and DeletedTime='' and (instr(Number,'" & r & "')>0 or instr(Message,'" & r & "')>0)")
        If tmp = "" Then Return
        t = Split(tmp, Chr(0))
        Dim obj(t.Length - 1) As ListViewItem
        For i = 0 To t.Length - 1
            Dim temp As ListViewItem
            n = Split(t(i), Chr(1))
            temp = New ListViewItem
            p = Split(n(0), ",")
            ' Several recipients show as a count. Unlike the folder views, numbers are not
            ' replaced with contact names here.
            If p.Length <> 1 Then
                temp.Text = p.Length & " 个号码"
            Else
                temp.Text = p(0)
            End If
            temp.SubItems.Add(n(1))
            temp.SubItems(1).Tag = Class5.ParseDate(n(1))
            tmp = n(3)
            ' The folder column is chosen by matching Parent against each folder pointer. Any
            ' other value leaves that sub-item out, which shifts the message into the folder
            ' column.
            Select Case tmp
                Case CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Inbox))
                    temp.SubItems.Add("收件箱")
                Case CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Inner))
                    temp.SubItems.Add("草稿")
                Case CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Templet))
                    temp.SubItems.Add("模板")
                Case CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Outbox))
                    temp.SubItems.Add("已发送")
                Case CStr(Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Sent))
                    temp.SubItems.Add("已提交")
            End Select
            temp.SubItems.Add(n(2))
            obj(i) = temp
        Next
        MessageList.Items.AddRange(obj)
        Class5.FitColumns(MessageList)
    End Sub

    Private Sub txtSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchTextBox.KeyUp
        If e.KeyCode = Keys.Return Then
            ' The search handler ignores its arguments, so Nothing is passed.
            cmdSearch_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub lvs_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MessageList.MouseUp
        Dim listitem As ListViewItem = MessageList.HitTest(e.Location).Item
        If listitem IsNot Nothing Then
            ' Only in Inbox or Outbox does clicking a bold row mark it read: in the database, in
            ' the font, and by lowering the node count by one.
            If (tvSMS.SelectedNode.Tag = Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Inbox) Or tvSMS.SelectedNode.Tag = Class5.dbsms.GetMailFolderPointer(DBSMS.MailFolder.Outbox)) Then
                If listitem.Font.Bold Then
                    Class5.dbsms.Execute("update main set Unread='0' where rowid=" & listitem.Tag, False)
                    listitem.Font = VB6.FontChangeBold(listitem.Font, False)
                    Class5.UpdateUnreadCount(tvSMS.SelectedNode, -1)
                End If
            End If
            ' The context menu opens after any read-marking, so a right-click also marks the row
            ' read.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                MessageMenu.Show(MessageList, e.Location)
            End If
        End If
    End Sub


    Private Sub mDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click
        Dim tmp As String

        ' A comma list of ids becomes a quoted IN list, e.g. "3,7" becomes "3','7" and then
        ' ('3','7'). Setting DeletedTime hides the rows from every query, and LVOrder_DBChange
        ' removes them from the list.
        tmp = Class5.GetSelectedIds(MessageList, "")
        tmp = Replace(tmp, ",", "','")
        Class5.dbsms.Execute("update main set DeletedTime='" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "' where ROWID in ('" & tmp & "')", False)
    End Sub

    Private Sub LVOrder_DBChange(ByVal Kind As Short, ByVal query As String, ByVal tick As Short) Handles ESMS.DBChange
        Dim tmparray() As String
        Dim i As Integer

        ' For Kind 2, query is a comma list of ROWIDs, and any row keyed "C_" & id is dropped. Any
        ' other kind triggers a sync if the worker is idle.
        If Kind = 2 Then
            tmparray = Split(query, ",")
            For i = 0 To tmparray.Length - 1
                If MessageList.Items.ContainsKey("C_" + tmparray(i)) Then
                    MessageList.Items.RemoveByKey("C_" + tmparray(i))
                End If
            Next
        Else
            If Not bgAccount.IsBusy Then
                bgAccount.WorkerReportsProgress = True
                bgAccount.RunWorkerAsync()
            End If
        End If
    End Sub

    Private Sub LblAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccountLabel.Click
        ' Clicking the account label opens the same options dialog as the account button.
        cmdAccount_Click(Nothing, Nothing)
    End Sub

    Private Sub lnkClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles CloseLink.LinkClicked
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        ' The refresh timer polls the service through the same idle check used by every other
        ' trigger.
        If Not bgAccount.IsBusy Then
            bgAccount.WorkerReportsProgress = True
            bgAccount.RunWorkerAsync()
        End If
    End Sub
End Class
End Namespace

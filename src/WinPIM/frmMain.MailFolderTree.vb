Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Mail tree"

    ''' <summary>
    ''' The first opening of the mail module: the "folder" root with the six standard folders and
    ''' the local folders, one node for each IMAP account with its server folders, and the folder
    ''' saved at the last close selected.
    ''' </summary>
    Private Sub method_22()
        tvMail.StartBatchUpdate()
        tvMail.Nodes.Clear()
        Dim root As TreeNode = tvMail.Nodes.Add("folder", ResourceStrings.GetString(10414), "MAIL", "MAIL")
        AddMailFolders(root)

        ' Accounts are numbered from 1; an account of Type 1 keeps its folders on the server.
        Dim account As Integer = 1
        Do Until Class5.smethod_86("MailAccount" & account, "Mail", "") = ""
            If Class5.smethod_86("MailAccount" & account, "Deleted", "") = "" And Val(Class5.smethod_86("MailAccount" & account, "Type", 0)) = 1 Then
                Dim accountNode As TreeNode = tvMail.Nodes.Add("folder_" & account, Class5.smethod_86("MailAccount" & account, "From", ""), "MAIL", "MAIL")
                accountNode.Tag = ""
                method_26(CShort(account), "")
            End If
            account += 1
        Loop

        method_204()
        bool_4 = True
        tvMail.EndBatchUpdate()

        Dim selectedKey As String = Class5.smethod_86("Mail", "SelectedNodeKey", "")
        If selectedKey <> "" AndAlso tvMail.Nodes.Find(selectedKey, True).Length > 0 Then
            tvMail.SelectedNode = tvMail.Nodes.Find(selectedKey, True)(0)
        Else
            tvMail.SelectedNode = tvMail.Nodes.Find("inbox", True)(0)
        End If
    End Sub

    ''' <summary>
    ''' The local mail folders (rows of Type 9 that are neither standard folders nor server folders)
    ''' are placed again, and every folder shows its count of unread mail.
    ''' </summary>
    Private Sub method_204()
        tvMail.StartBatchUpdate()
        ' A failing statement is skipped, so one bad row does not stop the rest of the tree.
        On Error Resume Next
        Dim root As TreeNode = tvMail.Nodes("folder")
        Dim rows As String = Class5.dbmail_0.Query("select ROWID,Subject,Parent from main where length(DeletedTime)=0 and Type=9 and length(Account)=0 and UID not like 'folder:%' order by Subject")
        Dim byKey As New Hashtable
        If rows <> "" Then
            For Each row As String In Split(rows, vbNullChar)
                byKey("C_" & Split(row, Chr(1))(0)) = row
            Next
        End If
        ' Nodes of folders that are gone are removed.
        Dim existing As New Microsoft.VisualBasic.Collection
        AddNodesByName(root.Nodes, existing)
        For v As Integer = existing.Count To 1 Step -1
            Dim node As TreeNode = existing(v)
            If node.Name Like "C_*" And Not byKey.ContainsKey(node.Name) Then node.Remove()
        Next
        For Each key As String In byKey.Keys
            FindMailFolderNode(key, byKey)
        Next

        ' The standard folders show their counts through ShowFolderCounts; the other folders
        ' through the mail list controller.
        Dim counts As String = ""
        Dim pending As New Microsoft.VisualBasic.Collection
        Dim unread As New Hashtable
        Dim unreadRows As String = Class5.dbmail_0.Query("select Parent,count(*) from main where length(DeletedTime)=0 and Type<>9 and UnRead=1 group by Parent")
        If unreadRows <> "" Then
            For Each row As String In Split(unreadRows, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                unread(fields(0)) = CInt(fields(1))
            Next
        End If
        For Each folder As TreeNode In root.Nodes
            If folder.Name Like "C_*" Then Continue For
            If Not pending.Contains(folder.Name) Then pending.Add(folder.Name, folder.Name)
            If unread.ContainsKey(CStr(folder.Tag)) Then AddFolderCount(CInt(unread(CStr(folder.Tag))), folder.Name, pending, counts)
        Next
        ' Folders without unread mail lose their count.
        For Each name As String In pending
            root.Nodes(name).Text = Class5.smethod_100(root.Nodes(name).Text)
        Next
        ShowFolderCounts(counts)
        Dim others As New Microsoft.VisualBasic.Collection
        AddNodesByName(tvMail.Nodes, others)
        For Each node As TreeNode In others
            If node.Name Like "C_*" Or node.Name Like "folder_*\*" Then Class5.mailModule.RefreshFolderNode(node)
        Next
        Label_0.Text = ResourceStrings.FormatString(32066, CStr(Class5.mailModule.GetUnreadCount()), "", "")
        tvMail.EndBatchUpdate()
    End Sub

    ''' <summary>The node of a local mail folder, made with its ancestors when it is not in the tree yet.</summary>
    Private Function FindMailFolderNode(ByVal key As String, ByVal rows As Hashtable) As TreeNode
        If Not rows.ContainsKey(key) Then Return tvMail.Nodes("folder")
        Dim fields() As String = Split(CStr(rows(key)), Chr(1))
        ' Parent 0 means a top-level folder, which goes under the "folder" root node.
        Dim parentNode As TreeNode
        If fields(2) = "0" Or fields(2) = "" Then
            parentNode = tvMail.Nodes("folder")
        Else
            parentNode = FindMailFolderNode("C_" & fields(2), rows)
        End If
        Dim found() As TreeNode = tvMail.Nodes.Find(key, True)
        If found.Length > 0 Then
            If found(0).Parent IsNot parentNode Then
                found(0).Remove()
                parentNode.Nodes.Add(found(0))
            End If
            found(0).Text = Class5.smethod_100(fields(1))
            Return found(0)
        End If
        Dim node As TreeNode = parentNode.Nodes.Add(key, fields(1), "FOLDER", "FOLDER")
        node.Tag = fields(0)
        Return node
    End Function

    ''' <summary>
    ''' The server folders of an IMAP account (rows of Type 9 with the account and the folder
    ''' path) under its node, keyed "folder_account\path"; selectKey names one to select.
    ''' </summary>
    Private Sub method_26(ByVal account As Short, ByVal selectKey As String)
        Dim accountNode As TreeNode = tvMail.Nodes("folder_" & account)
        If accountNode Is Nothing Then Exit Sub
        accountNode.Nodes.Clear()
        ' The folders picked to be shown (ShowFolders) have their rows, made when missing.
        For Each folder As String In Split(Class5.smethod_86("MailAccount" & account, "ShowFolders", ""), vbTab)
            If folder <> "" Then Class5.dbmail_0.GetFolderId(folder, "", account)
        Next
        Dim rows As String = Class5.dbmail_0.Query("select ROWID,Folder from main where length(DeletedTime)=0 and Type=9 and Account='" & CStr(account) & "' order by Folder")
        If rows <> "" Then
            For Each row As String In Split(rows, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                Dim node As TreeNode = accountNode.Nodes.Add("folder_" & account & "\" & fields(1), fields(1), "FOLDER", "FOLDER")
                node.Tag = fields(0)
                ' The standard names keep their standard images.
                SetMailFolderIcon(node)
            Next
        End If
        accountNode.Expand()
        If selectKey <> "" AndAlso tvMail.Nodes.Find(selectKey, True).Length > 0 Then tvMail.SelectedNode = tvMail.Nodes.Find(selectKey, True)(0)
    End Sub

    ''' <summary>
    ''' The mail list takes the columns of the folder picked (MailListController.ShowData builds them from the
    ''' folder's CC when there are none) and its saved sort (BCC: column, order).
    ''' </summary>
    Private Sub method_168()
        lvMail.Items.Clear()
        lvMail.Columns.Clear()
        If tvMail.SelectedNode Is Nothing OrElse Not IsNumeric(tvMail.SelectedNode.Tag) Then Exit Sub
        Dim sort() As String = Split(Class5.dbmail_0.Query("select BCC from main where rowid=" & CInt(tvMail.SelectedNode.Tag)), vbTab)
        If UBound(sort) >= 1 AndAlso IsNumeric(sort(0)) AndAlso IsNumeric(sort(1)) Then
            lvMail.SortColumn = CInt(sort(0))
            lvMail.SortDirection = CInt(sort(1))
        End If
    End Sub

    ''' <summary>
    ''' A renamed local folder keeps its name in its Subject. A folder made under an IMAP account
    ''' (FolderCreate_Mail) is made on the server when it gets its name; without a name it is not
    ''' made.
    ''' </summary>
    Private Sub tvMail_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvMail.AfterLabelEdit
        Button_1.Enabled = True
        tvMail.LabelEdit = False
        Dim newLabel As String = Trim(e.Label)
        If e.Node.Name = "" Then
            Dim account As Short = Class5.mailModule.GetAccountNumber(e.Node.Parent)
            If newLabel = "" Then newLabel = e.Node.Text
            Dim parentPath As String = Mid(e.Node.Parent.Name, ("folder_" & CStr(account) & "\").Length + 1)
            Dim path As String = IIf(parentPath = "", newLabel, parentPath & "/" & newLabel)
            If class10_1.CreateFolder(path, account) Then
                e.Node.Name = "folder_" & account & "\" & path
                e.Node.Text = newLabel
            Else
                e.CancelEdit = True
                e.Node.Remove()
                MsgBox(Err.Description, MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If
        ' A blank label means the edit was cancelled or left unchanged, so nothing is written.
        If Len(newLabel) = 0 Then Exit Sub
        If Not IsNumeric(e.Node.Tag) Then Exit Sub
        Class5.dbmail_0.Execute("update main set Subject='" & Replace(newLabel, "'", "''") & "' where ROWID=" & CInt(e.Node.Tag), True)
        UpdateTitle()
    End Sub

    ''' <summary>
    ''' A change of the mail file while the mail module is open: new mail of the folder shown joins
    ''' the list, deleted or moved mail leaves it; the folder counts follow.
    ''' </summary>
    Private Sub method_270(ByVal action As Short, ByVal ids As String, ByVal flag As Short)
        If Class5.CurrentView <> 13 Or Not bool_4 Then Exit Sub
        For Each entry As String In Split(ids, ",")
            Dim id As Integer = CInt(Val(Split(entry, vbTab)(0)))
            If id = 0 Then Continue For
            Select Case action
                Case 1
                    Class5.mailModule.AddItem(id)
                Case 2, 4
                    lvMail.Items.RemoveByKey("Mail_" & id)
            End Select
        Next
        method_204()
        If action <> 3 Then ShowFocusedMail()
    End Sub

#End Region

End Class
End Namespace

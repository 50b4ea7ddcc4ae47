Imports System.Globalization

Namespace WinPIM15
    ''' <summary>
    ''' The mail accounts: sections MailAccount1, MailAccount2 ... of the user's settings file
    ''' (setting10_&lt;user&gt;.INI of the data folder), read in order until one has no Mail; an
    ''' account marked Deleted keeps its number. Keys: From (name), Mail (address), Type (0 POP3,
    ''' 1 IMAP), POP3 (incoming server, also the IMAP server), POPPort, POPSSL, Leave (keep mail on
    ''' the server), User (login, the address when empty), PWD ("~" and Base64, as the program's
    ''' StringEncode writes it), SMTP, SMTPPort, SMTPSSL (outgoing server), ShowFolders (the IMAP
    ''' folders shown, tab-separated), Default, Deleted.
    ''' </summary>
    Partial Public Class DBMail

        Private Shared Function AccountValue(ByVal account As Integer, ByVal key As String, Optional ByVal defaultValue As String = "") As String
            Return Common.UserSetting("MailAccount" & account, key, defaultValue)
        End Function

        Private Shared Sub SetAccountValue(ByVal account As Integer, ByVal key As String, ByVal value As String)
            Common.SaveSettingEx(Common.UserSettingsFile(), "MailAccount" & account, key, value)
        End Sub

        ''' <summary>
        ''' The key of an account that its mails carry in the Account column: its address in lower
        ''' case, with ",folder" for an IMAP folder when one is given ("" for no such account).
        ''' </summary>
        Public Function MailAccountID(ByVal account As Integer, Optional ByVal folder As String = "") As String
            Dim address As String = LCase(AccountValue(account, "Mail"))
            If address = "" Or folder = "" Then Return address
            Return address & "," & folder
        End Function

        ''' <summary>
        ''' ",address,address," of the accounts that are not deleted, in lower case: POP3 accounts
        ''' with pop, IMAP accounts with imap. With a filter tree, only the accounts whose node
        ''' ("MailServer" and the address) is not unchecked. The node name is accepted as the
        ''' callers pass it.
        ''' </summary>
        Public Function GetAllAccountsAddress(ByVal filter As TreeView, Optional ByVal pop As Boolean = True, Optional ByVal imap As Boolean = False, Optional ByVal nodeName As String = "") As String
            Dim list As String = ","
            Dim account As Integer = 1
            Do While AccountValue(account, "Mail") <> ""
                Dim address As String = LCase(AccountValue(account, "Mail"))
                Dim isImap As Boolean = Val(AccountValue(account, "Type", "0")) = 1
                If AccountValue(account, "Deleted") = "" AndAlso If(isImap, imap, pop) Then
                    Dim node() As TreeNode = If(filter Is Nothing, New TreeNode() {}, filter.Nodes.Find("MailServer" & address, True))
                    If node.Length = 0 OrElse node(0).ImageKey <> "CHECK_0" Then list &= address & ","
                End If
                account += 1
            Loop
            Return If(list = ",", "", list)
        End Function

        ''' <summary>Edits the settings of an account; 0 makes a new one (the first free number).</summary>
        Public Sub MailAccount(ByVal account As Integer)
            If Common.UserSettingsFile() = "" Then Return
            If account <= 0 Then
                account = 1
                Do While AccountValue(account, "Mail") <> ""
                    account += 1
                Loop
            End If
            Dim keys() As String = {"From", "Mail", "POP3", "POPPort", "User", "PWD", "SMTP", "SMTPPort"}
            Dim boxes As New List(Of TextBox)
            Dim kind As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
            kind.Items.AddRange(New Object() {"POP3", "IMAP"})
            kind.SelectedIndex = If(Val(AccountValue(account, "Type", "0")) = 1, 1, 0)
            Dim flags() As String = {"POPSSL", "Leave", "SMTPSSL"}
            Dim checks As New List(Of CheckBox)
            Using dialog As New Form
                dialog.Text = "MailAccount" & account
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.AutoSize = True
                Dim table As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill}
                table.Controls.Add(New Label With {.Text = "Type", .AutoSize = True})
                table.Controls.Add(kind)
                For Each key As String In keys
                    Dim value As String = AccountValue(account, key)
                    If key = "PWD" Then value = cSyncNet.DecodePassword(value)
                    Dim box As New TextBox With {.Width = 200, .Text = value, .UseSystemPasswordChar = key = "PWD"}
                    boxes.Add(box)
                    table.Controls.Add(New Label With {.Text = key, .AutoSize = True})
                    table.Controls.Add(box)
                Next
                For Each key As String In flags
                    Dim check As New CheckBox With {.Text = key, .AutoSize = True, .Checked = Val(AccountValue(account, key, "0")) <> 0}
                    checks.Add(check)
                    table.Controls.Add(check)
                    table.SetColumnSpan(check, 2)
                Next
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                table.Controls.Add(ok)
                table.Controls.Add(cancel)
                dialog.AcceptButton = ok
                dialog.CancelButton = cancel
                dialog.Controls.Add(table)
                Do
                    If dialog.ShowDialog() <> DialogResult.OK Then Return
                Loop While Trim(boxes(1).Text) = ""
            End Using
            For i As Integer = 0 To keys.Length - 1
                Dim value As String = Trim(boxes(i).Text)
                If keys(i) = "PWD" And value <> "" Then value = "~" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(value))
                SetAccountValue(account, keys(i), value)
            Next
            For i As Integer = 0 To flags.Length - 1
                SetAccountValue(account, flags(i), If(checks(i).Checked, "1", "0"))
            Next
            SetAccountValue(account, "Type", CStr(kind.SelectedIndex))
            If Val(boxes(3).Text) = 0 Then SetAccountValue(account, "POPPort", If(kind.SelectedIndex = 1, If(checks(0).Checked, "993", "143"), If(checks(0).Checked, "995", "110")))
            If Val(boxes(7).Text) = 0 Then SetAccountValue(account, "SMTPPort", If(checks(2).Checked, "465", "25"))
        End Sub

        ''' <summary>
        ''' Connects the IMAP client to the server of an account and logs in with its login and
        ''' password; False, with the server's message, when that fails.
        ''' </summary>
        Public Shared Function IMAPLogin(ByVal client As Rebex.Net.Imap, ByVal account As Integer) As Boolean
            Dim host As String = AccountValue(account, "POP3")
            If host = "" Then Return False
            Dim secure As Boolean = Val(AccountValue(account, "POPSSL", "0")) <> 0
            Dim port As Integer = CInt(Val(AccountValue(account, "POPPort")))
            If port = 0 Then port = If(secure, 993, 143)
            Dim user As String = AccountValue(account, "User")
            If user = "" Then user = AccountValue(account, "Mail")
            Try
                If client.State <> Rebex.Net.ImapState.Disconnected Then client.Disconnect()
                If secure Then
                    client.Connect(host, port, New Rebex.Net.TlsParameters, Rebex.Net.ImapSecurity.Secure)
                Else
                    client.Connect(host, port)
                End If
                client.Login(user, cSyncNet.DecodePassword(AccountValue(account, "PWD")))
                Return client.State = Rebex.Net.ImapState.Authenticated
            Catch ex As Exception
                ' The server's answer is shown, as the send and receive window's own logins show it.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return False
            End Try
        End Function

        ''' <summary>The date of a message on an IMAP server (when the server got it), in the stored form; "" when it was not fetched.</summary>
        Public Function GetMsgDate(ByVal message As Rebex.Net.ImapMessageInfo) As String
            If message.ReceivedDate = New Date Then Return ""
            Return message.ReceivedDate.ToString(DateFormat, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Lets the user pick which folders of an IMAP account's server are shown (ShowFolders,
        ''' tab-separated): the folders come from the server.
        ''' </summary>
        Public Sub IMAPFolders(ByVal account As Integer)
            Dim folders As New List(Of String)
            Dim client As New Rebex.Net.Imap
            If Not IMAPLogin(client, account) Then Return
            For Each folder As Rebex.Net.ImapFolder In client.GetFolderList()
                folders.Add(folder.Name)
            Next
            client.Disconnect()
            Dim shown As New List(Of String)(Split(AccountValue(account, "ShowFolders"), vbTab))
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            For Each folder As String In folders
                list.Items.Add(folder, shown.Contains(folder) Or shown.Count = 1 And shown(0) = "")
            Next
            Using dialog As New Form
                dialog.Text = AccountValue(account, "From") & " (" & AccountValue(account, "Mail") & ")"
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.ClientSize = New Size(320, 300)
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                dialog.AcceptButton = ok
                dialog.Controls.Add(list)
                dialog.Controls.Add(ok)
                If dialog.ShowDialog() <> DialogResult.OK Then Return
            End Using
            Dim chosen As New List(Of String)
            For Each folder As Object In list.CheckedItems
                chosen.Add(CStr(folder))
            Next
            SetAccountValue(account, "ShowFolders", String.Join(vbTab, chosen))
        End Sub
    End Class
End Namespace

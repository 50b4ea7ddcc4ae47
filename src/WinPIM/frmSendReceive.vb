' Sends outbox mail and receives new mail for the configured accounts, on a worker thread, and
' shows one dialog row per task. SendReceiveMail reads the MailAccountN settings and builds the
' rows, mirroring them in aAccounts. It then calls PrepareTransfer and starts ReceiveAll, which
' walks the rows in order and hands each to SendAccount, ReceiveIMAP or ReceivePOP3. The worker
' reports through dUpdate (UpdateProgress) with Me.Invoke, and received mail is stored on the
' window's thread while the worker waits on bWaitInstall. Fields such as iAccountId, lTotalSize,
' ms and bError carry the current row's state between the worker methods and the event handlers.
' FormClosed aborts the worker and commits the "receive" transaction that PrepareTransfer opened.
#Region "Imports"
Imports System.IO
Imports Rebex.Net
Imports System.Threading
Imports System.Text
Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM15

#End Region

Namespace WinPIM
Partial Friend Class frmSendReceive
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The worker's only way to reach the window: e(0) names the action that UpdateProgress carries
    ''' out, and iProgress counts only for the progress-bar case.
    ''' </summary>
    Delegate Sub UpdateDelegate(ByVal iProgress As Integer, ByVal e As String())

#Region "Structures"

	''' <summary>
	''' One entry per message in the POP3 list; index k is server message number k+1. bSelected
	''' marks what this run takes or lists, and SaveUIDLs records the UIDLs of the entries left
	''' unselected as known.
	''' </summary>
	Private Structure MessageInfo
		Dim iIndex As Short
		Dim iSize As Integer
		Dim sUIDL As String
		Dim bSelected As Boolean
	End Structure

	''' <summary>
	''' One entry per row of lvAccounts, at the same index. iType is 0 for a receiving row; for a
	''' sending row it is the outbox size, sName the ROWID list, and iAccount the number read from
	''' the "C_" key.
	''' </summary>
	Private Structure AccountInfo
		Dim iAccount As Integer
        Dim sKey As String
		Dim iType As Integer
		Dim sName As String
	End Structure

	''' <summary>
	''' A copy of one row of frmRemote's list: its key ("U" and the UIDL) and the mark text the user
	''' chose, which ReceivePOP3 mode 3 acts on.
	''' </summary>
	Private Structure RemoteItem
		Dim sKey As String
		Dim sAction As String
	End Structure


#End Region

#Region "Constants"

	Const CH_GET_HEADER_SIZE As Integer = 1
	Const CH_GET_HEADER As Integer = 2
	Const CH_GET_MAIL As Integer = 3
	''' <summary>
	''' ShowStatus sends this value as e(0), so it must keep matching the status-text case ("4") of
	''' UpdateProgress.
	''' </summary>
	Const CH_INSTALL_MAIL As Integer = 4
	Const CH_SEND_MAIL As Integer = 5
	Const CH_ERROR As Integer = 6

    ''' <summary>
    ''' These codes travel as e(0) and UpdateProgress matches them through CStr, so they must stay
    ''' apart from its cases 1 to 6.
    ''' </summary>
    Const PB_INIT As Integer = 9
    Const PB_INIT_COUNT As Integer = 10
    Const PB_INIT_VALUE As Integer = 11

#End Region

#Region "Members"

	''' <summary>
	''' ROWID of the outbox mail being sent; SendAccount sets it before each SendMailItem call.
	''' </summary>
	Dim iTransferId As Integer
	Dim iTotalSize As Integer
	Dim sURL As String
    ''' <summary>
    ''' Cleared by FormClosed at the end of each run.
    ''' </summary>
    Public DialUpNewMail As Boolean
	''' <summary>
	''' When set, the next close is cancelled once and starts a send-only run instead (see
	''' FormClosing).
	''' </summary>
	Public bShutDownProcedure As Boolean
	''' <summary>
	''' True for SyncMode 1 and 2, where the server list is only read: SaveUIDLs then writes nothing
	''' and POP3 byte progress is off.
	''' </summary>
	Dim bReplace As Boolean

	''' <summary>
	''' Filled by ReceivePOP3 on the worker, and read on the window's thread by UpdateProgress case
	''' 3 and by FillRemoteList.
	''' </summary>
	Dim aMessages() As MessageInfo
	Dim bSentError As Boolean

	Dim bError As Boolean
	''' <summary>
	''' Bytes expected for the current row, used as the progress denominator. ReceiveAll resets it
	''' to 0 for each row.
	''' </summary>
	Dim lTotalSize As Long
	Dim lSentSize As Long
	''' <summary>
	''' iMessageSize holds the current message's listed size; iSize counts the bytes
	''' POPS_TransferProgress has seen since it was last reset to 0.
	''' </summary>
	Dim iMessageSize As Integer
	Dim iSize As Integer
	''' <summary>
	''' Answer of frmReceivePOP3Options: 1 takes all, 2 takes none, and any other value is the
	''' number of messages taken from the top.
	''' </summary>
	Dim iInitValue As Integer
	Dim bMailInstalled As Boolean
	''' <summary>
	''' Index of the row in work, into both aAccounts and lvAccounts. The worker writes it;
	''' cmdStop_Click and SaveReceivedMail read it on the window's thread.
	''' </summary>
	Dim iAccountId As Short
	''' <summary>
	''' CRC of the row key; the store of known UIDLs for a POP3 account is filed under this value.
	''' </summary>
	Dim iAccountCRC As Integer
	''' <summary>
	''' Set only once the POP3 list has been read, so SaveUIDLs writes nothing for a run that failed
	''' before that point.
	''' </summary>
	Dim bListLoaded As Boolean
	Dim sLastResponse As String
	Dim aAccounts() As AccountInfo
	Dim aRemoteItems() As RemoteItem
	Dim sAccountUIDL As String
	''' <summary>
	''' Folder that SaveReceivedMail files IMAP mail in, set by ReceiveIMAP for the folder being
	''' synced.
	''' </summary>
	Dim iFolderId As Integer
	Dim sAccountRealname As String
	Dim sAccountEMail As String
	'—FORMS OBJECT VARIABLE DECLARATION—
	Dim WithEvents cIMAPHeader As ImapMailSync
	Private WithEvents POPS As New Rebex.Net.Pop3
	Private WithEvents IMAPS As New Rebex.Net.Imap
	Private WithEvents SMTPS As New Rebex.Net.Smtp
	Dim tReceive As Thread

    ''' <summary>
    ''' Set in PrepareTransfer; every Me.Invoke from the worker goes through it.
    ''' </summary>
    Dim dUpdate As UpdateDelegate

	Dim iMessageIndex As Integer
	Dim iMessageCount As Integer
	Dim bLeaveOnServer As Boolean
	''' <summary>
	''' Keys are the UIDLs already stored for the account, and values are empty; Contains on this
	''' collection decides which mail is new.
	''' </summary>
	Dim cUIDL As New Collection

	Dim bSilentMode As Boolean
	''' <summary>
	''' Handshake flag: the worker sets it and spins until UpdateProgress case 1 has stored the mail
	''' and cleared it.
	''' </summary>
	Dim bWaitInstall As Boolean
	''' <summary>
	''' The bytes of the message being stored. SaveReceivedMail reads it on the window's thread, so
	''' the worker replaces it only after the handshake ends.
	''' </summary>
	Dim ms As MemoryStream

	''' <summary>
	''' Set by a run for frmRemote, so FormClosed hides that form's server-info label again.
	''' </summary>
	Dim bDialUp As Boolean
	' A run is going on (from SendReceiveMail until the dialog closes).
	Public bBusy As Boolean

#End Region

	''' <summary>
	''' Sends and receives the mail of the accounts whose address matches Mail (a Like pattern,
	''' "*" for all): with bUpdate the outbox mail of each, with bReceive its new mail (one row for
	''' each shown folder of an IMAP account). SyncMode 1 to 3 works for the list of server mail
	''' (frmRemote): 1 lists the headers of all mail, 2 those of new mail, 3 carries out the marks
	''' set there. The work runs on its own thread; the dialog shows each account's row.
	''' </summary>
	Public Sub SendReceiveMail(ByVal Mail As String, Optional ByVal bUpdate As Boolean = False, Optional ByVal bReceive As Boolean = False, Optional ByVal SyncMode As Short = 0)
		Dim j As Integer
		Dim nAccount As Integer
		On Error Resume Next

		' The worker thread reports through Me.Invoke, which needs a window handle. Reading it
		' creates it, so a run also works while the dialog is not shown.
		If Me.Handle = IntPtr.Zero Then Me.CreateHandle()

		' SyncMode 1 and 2 only list headers; 3 acts on the marks, so it is left out here.
		bReplace = SyncMode > 0 And SyncMode < 3
		bBusy = True
		cmdStop.Enabled = True

		' Cleared so that a Stop from an earlier run does not end this one at once.
		bCancelSendReceive = False
		If bReceive Then
			If bUpdate = True Then
				Me.Text = ResourceStrings.GetString(32008)
			Else
				Me.Text = ResourceStrings.GetString(32056)
			End If
		End If

		' Each account address is also lowercased before the Like test, so "*" matches every
		' account and a pattern such as "*@example.org" ignores case.
		Mail = LCase(Mail)

		lvAccounts.Items.Clear()

		' Accounts are read as MailAccount1, MailAccount2 and so on; the first section with an
		' empty Mail value ends the scan.
		Do
			j = j + 1
			If GetSetting("MailAccount" & j, "Mail", "") = "" Then Exit Do

			If GetSetting("MailAccount" & j, "Deleted", "") <> "" Then
				' A deleted account keeps its number.
			ElseIf LCase(GetSetting("MailAccount" & j, "Mail", "")) Like Mail Then

				' IMAP accounts (Type 1) get one row for each tab-separated ShowFolders entry whose
				' Sync setting is above 0; a missing Sync setting counts as 1.
				If bReceive Then
					If GetSetting("MailAccount" & j, "Type", 0) = 1 Then
						Dim aFolders() As String = Split(GetSetting("MailAccount" & j, "ShowFolders", ""), vbTab)
						For i As Integer = 0 To UBound(aFolders)
							If GetSetting("MailAccount" & j, "Sync" & aFolders(i), 1) > 0 Then
								AddAccountRow(LCase(GetSetting("MailAccount" & j, "Mail", "")) & "," & aFolders(i), ResourceStrings.GetString(32058) & " " & GetSetting("MailAccount" & j, "From", "") & "/" & aFolders(i), CStr(j), 0)
							End If
						Next
					Else
						AddAccountRow(LCase(GetSetting("MailAccount" & j, "Mail", "")), ResourceStrings.GetString(32058) & " " & GetSetting("MailAccount" & j, "From", ""), CStr(j), 0)
					End If
				End If

				' A sending row holds the outbox ROWIDs in its Tag and their size in SubItems(1).Tag.
				If bUpdate Then
					Dim iMailSize As Integer = 0
					' Returns the matching outbox ROWIDs as "12,15" and adds their sizes into
					' iMailSize, which starts at 0 for each account.
					Dim sIds As String = FindOutboxMails(LCase(GetSetting("MailAccount" & j, "Mail", "")), iMailSize)
					If sIds <> "" Then
						AddAccountRow("C_" & j, ResourceStrings.GetString(32050) & " " & GetSetting("MailAccount" & j, "From", ""), sIds, iMailSize)
					End If
				End If
			End If
		Loop

		Class5.FitColumns(lvAccounts)

		' A run for the list of server mail reads that list's marks: key and mark of each row.
		If SyncMode <> 0 Then
			With My.Forms.frmRemote
				' With an empty list this gives a zero-length array, and the loops over
				' aRemoteItems in ReceivePOP3 then do nothing.
				ReDim aRemoteItems(.lvItems.Items.Count - 1)
				For j = 0 To .lvItems.Items.Count - 1
					aRemoteItems(j).sKey = .lvItems.Items(j).Name
					aRemoteItems(j).sAction = .lvItems.Items(j).Text
				Next j
				.sServerInfo.Visible = True
			End With
			bDialUp = True
		End If

		' aAccounts(i) and lvAccounts.Items(i) describe the same row: ReceiveAll and the row
		' updates go by that index, so nothing may reorder the rows after this point.
		ReDim aAccounts(lvAccounts.Items.Count - 1)
		For j = 0 To lvAccounts.Items.Count - 1
			aAccounts(j).sKey = lvAccounts.Items(j).Name
			' AddAccountRow stored 0 here for receiving rows and the outbox size for sending rows;
			' ReceiveAll treats any value above 0 as a sending row.
			aAccounts(j).iType = CInt(lvAccounts.Items(j).SubItems(1).Tag)
			If aAccounts(j).iType = 0 Then
				aAccounts(j).iAccount = CInt(lvAccounts.Items(j).Tag)
			Else
				aAccounts(j).sName = CStr(lvAccounts.Items(j).Tag)
				' The sending row's key is "C_" and the account number, and the number comes back
				' through ParseItemId.
				Class5.ParseItemId(lvAccounts.Items(j).Name, nAccount)
				aAccounts(j).iAccount = nAccount
			End If
		Next j

		' With no rows there is nothing to do, so the dialog closes at once.
		If lvAccounts.Items.Count = 0 Then
			bBusy = False
			Me.Close()
		Else
			' This opens the "receive" transaction, which FormClosed commits. It also sets
			' dUpdate, so it must run before the thread starts.
			PrepareTransfer()
			tReceive = New Thread(AddressOf ReceiveAll)
			tReceive.Priority = ThreadPriority.BelowNormal
			' The mode goes in as an Object and ReceiveAll passes it on to ReceivePOP3.
			tReceive.Start(SyncMode)
		End If
	End Sub

	''' <summary>A row of the account list: Tag the account number (receiving) or the outbox ROWIDs
	''' (sending), SubItems(1).Tag 0 or the size to send.</summary>
	Private Sub AddAccountRow(ByVal sKey As String, ByVal sText As String, ByVal sTag As String, ByVal iSendSize As Integer)
		With lvAccounts.Items.Add(sKey, sText, "")
			.Tag = sTag
			.SubItems.Add("")
			' Kept as a string, and SendReceiveMail reads it back with CInt.
			.SubItems(1).Tag = CStr(iSendSize)
		End With
	End Sub

	''' <summary>
	''' Carries out on the window's thread what the worker reports (see UpdateDelegate): "" alone
	''' sets the progress bar to iProgress; 1 stores a received mail (ROWID to update or 0, UIDL,
	''' IMAP flags) and lets the worker go on; 2 sets an account row's icon and text; 3 puts a
	''' message's headers into the list of server mail; 4 shows a status text; 5 removes rows
	''' (comma-separated keys) from that list and 6 sets a row's mark, colour and icon; 9 shows the
	''' folder being read; 10 starts a listing of headers; 11 asks how many of many messages to
	''' take.
	''' </summary>
	Private Sub UpdateProgress(ByVal iProgress As Integer, ByVal e As String())
		Dim oItem As ListViewItem
		On Error Resume Next
		Select Case e(0)
			Case ""
				' Clamped to the bar's range, so 130 shows as 100 and -5 as 0.
				pbMail.Value = Math.Max(0, Math.Min(pbMail.Maximum, iProgress))
			Case "1"
				' Val turns an empty or non-numeric ROWID into 0, which makes SaveReceivedMail add
				' a new mail; the body comes from the shared ms.
				SaveReceivedMail(CInt(Val(e(1))), e(2), e(3))
				' Cleared only after storing, because this releases the worker's wait loop, and
				' the worker may then replace ms.
				bWaitInstall = False
			Case "2"
				oItem = lvAccounts.Items(CInt(e(1)))
				oItem.ImageKey = e(2)
				oItem.SubItems(1).Text = e(3)
				oItem.EnsureVisible()
			Case "3"
				' e(2) is the index into aMessages; the row is found by the "U" and UIDL key that
				' FillRemoteList gave it, and Items returns Nothing when there is no such row.
				oItem = My.Forms.frmRemote.lvItems.Items("U" & aMessages(CInt(e(2))).sUIDL)
				If Not oItem Is Nothing Then
					Dim sUIDL As String = ""
					Class5.dbmail_0.NewMail()
					' The headers are imported into a fresh record only so that From, Subject and
					' date can be read from it.
					Class5.dbmail_0.ImportMailBody(System.Text.Encoding.Default.GetBytes(e(1)), False, sUIDL)
					oItem.SubItems(1).Text = Class5.dbmail_0.GetField(DBMail.EMailFields.From)
					oItem.SubItems(2).Text = Class5.dbmail_0.GetField(DBMail.EMailFields.Subject)
					oItem.SubItems(3).Tag = CDate(Class5.dbmail_0.GetField(DBMail.EMailFields.efReceivedDate))
					oItem.SubItems(3).Text = Class5.FormatDbDate(oItem.SubItems(3).Tag, False)
				End If
			Case "4"
				lblStatus.Text = e(1)
			Case "5"
				For Each sKey As String In Split(e(1), ",")
					If sKey <> "" Then My.Forms.frmRemote.lvItems.Items.RemoveByKey(sKey)
				Next
			Case "6"
				oItem = My.Forms.frmRemote.lvItems.Items(e(1))
				If Not oItem Is Nothing Then
					oItem.Text = e(2)
					oItem.ForeColor = ColorTranslator.FromOle(CInt(e(3)))
					oItem.ImageKey = e(4)
				End If
			Case CStr(PB_INIT)
				pbMail.Value = 0
				lblStatus.Text = e(1)
			Case CStr(PB_INIT_COUNT)
				pbMail.Value = 0
				FillRemoteList(CInt(e(1)), CInt(e(2)))
			Case CStr(PB_INIT_VALUE)
				' The worker is blocked inside Me.Invoke while this modal dialog is open, so
				' iInitValue is set before ReceivePOP3 reads it.
				Using frm As New frmReceivePOP3Options
					frm.m_sPop3ServerName = e(1)
					frm.m_iPOP3ServerPort = CInt(e(2))
					frm.ShowDialog(Me)
					iInitValue = frm.m_iPOP3RecevieHistory
				End Using
		End Select
	End Sub

	''' <summary>Stops the run: the worker ends after its current step, and the row in work is
	''' marked as stopped.</summary>
	Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' The worker checks this flag between steps, so a transfer already running is not cut off.
		bCancelSendReceive = True
		cmdStop.Enabled = False
		' The bound check keeps an index left from an earlier run from throwing.
		If iAccountId < lvAccounts.Items.Count Then lvAccounts.Items(iAccountId).ImageKey = "STOP"
	End Sub

	''' <summary>The end of a run, on the window's thread: Stop is off, and the dialog closes
	''' unless an account failed and errors are to be shown.</summary>
	Private Sub TransferDone()
		Dim bFailed As Boolean
		cmdStop.Enabled = False
		For Each oItem As ListViewItem In lvAccounts.Items
			' "ERROR" is the image key that UpdateProgress case 2 sets on a failed row.
			If oItem.ImageKey = "ERROR" Then bFailed = True
		Next
		' chkShow mirrors the NotShowError setting: when it is checked, the dialog closes even
		' after a failure.
		If Not bFailed Or chkShow.Checked Then Me.Close()
	End Sub

	''' <summary>Logs a client in to an account's server with its login (the address when it has
	''' none) and its stored password; a failure marks the account's run as failed.</summary>
	Private Function LoginAccount(ByVal iAccount As Integer, ByVal oClient As Object) As Boolean
		Dim sUser As String = GetSetting("MailAccount" & iAccount, "User", "")
		Dim sPassword As String = GetSetting("MailAccount" & iAccount, "PWD", "")
		If sUser = "" Then sUser = GetSetting("MailAccount" & iAccount, "Mail", "")
		LoginAccount = LoginWithFallback(oClient, sUser, Class5.StringDecode(sPassword))
		' ReceiveAll and ReceivePOP3 read bError to mark the row as failed.
		If Not LoginAccount Then bError = True
	End Function

	''' <summary>
	''' Sends the outbox mail of the current sending row (its ROWIDs) through the account's
	''' outgoing server, which is logged in to when the account has a password; the row then
	''' shows done or the error.
	''' </summary>
	Private Sub SendAccount(ByVal iAccount As Integer)
		Dim sServer As String = GetSetting("MailAccount" & iAccount, "SMTP", "")
		' The sending row's Tag, such as "12,15", gives two mails to send in that order.
		Dim aIds() As String = Split(aAccounts(iAccountId).sName, ",")
		bSentError = False
		iTotalSize = 0
		lSentSize = 0
		' iType holds the outbox size of this row, and it becomes the denominator of
		' SMTPS_TransferProgress.
		lTotalSize = aAccounts(iAccountId).iType
		ShowStatus(ResourceStrings.FormatString(32030, sServer, "", ""))
		Try
			' Dropping any connection left from an earlier row before connecting again.
			SMTPS.Disconnect()
			' SMTPSSL "0" connects in plain text (default port 25); any other value uses implicit
			' TLS (default 465), with certificates checked by a CertificateVerifier owned by this
			' form.
			If GetSetting("MailAccount" & iAccount, "SMTPSSL", "0") = 0 Then
				SMTPS.Connect(sServer, CInt(GetSetting("MailAccount" & iAccount, "SMTPPort", "25")))
			Else
				Dim oTls As New TlsParameters
				oTls.CertificateVerifier = New CertificateVerifier With {.Owner = Me}
				SMTPS.Connect(sServer, CInt(GetSetting("MailAccount" & iAccount, "SMTPPort", "465")), oTls, SmtpSecurity.Secure)
			End If
			' Login happens only when a password is stored; a failed login sets bSentError, and
			' the loop then ends before the first send.
			If GetSetting("MailAccount" & iAccount, "PWD", "") <> "" AndAlso Not LoginAccount(iAccount, SMTPS) Then bSentError = True
			For i As Integer = 0 To UBound(aIds)
				' Checked before each mail, so Stop or an error leaves the remaining mails in the
				' outbox.
				If bCancelSendReceive Or bSentError Then Exit For
				ShowStatus(ResourceStrings.FormatString(32054, CStr(i + 1), CStr(UBound(aIds) + 1), ""))
				iTransferId = CInt(aIds(i))
				SendMailItem(iAccount)
			Next
			SMTPS.Disconnect()
		Catch ex As Exception
			bSentError = True
			sLastResponse = ex.Message
		End Try
		If bSentError Then
			' sLastResponse is the exception message, or the last server reply that
			' SMTPS_ResponseRead captured.
			Me.Invoke(dUpdate, 0, New String() {CStr(2), CStr(iAccountId), "ERROR", sLastResponse})
		ElseIf Not bCancelSendReceive Then
			Me.Invoke(dUpdate, 100, New String() {CStr(2), CStr(iAccountId), "DONE", ResourceStrings.GetString(32049)})
		End If
	End Sub

	Private Sub SMTPS_TransferProgress(ByVal sender As Object, ByVal e As Rebex.Net.SmtpTransferProgressEventArgs)
		' Skipped when the total is 0, which would divide by zero.
		If bCancelSendReceive Or lTotalSize <= 0 Then Return
		lSentSize = lSentSize + e.BytesSinceLastEvent
		' Percent of the row's bytes sent, capped at 100; for example 30000 of 120000 gives 25.
		Me.Invoke(dUpdate, CInt(Math.Min(100, lSentSize / lTotalSize * 100)), New String() {""})
	End Sub

	''' <summary>The main window's sign that mail is being received.</summary>
	Private Sub ShowStatusWindow(ByVal bShow As Boolean)
		If Class5.IsMainRunning(0) <> 0 Then My.Forms.frmMain.Label_3.Visible = bShow
	End Sub

	''' <summary>After a run the main window shows what came in: the unread counts of its mail
	''' folders, and the open mail folder read again.</summary>
	Private Sub OnSendReceiveClosed()
		If Class5.IsMainRunning(0) = 0 Then Exit Sub
		With My.Forms.frmMain.tvMail
			Dim cNodes As New Collection
			Class5.common_0.GetAllNodes(.Nodes, cNodes)
			For Each oNode As TreeNode In cNodes
				Class5.mailModule.RefreshFolderNode(oNode)
			Next
			If Class5.CurrentView = 13 AndAlso Not .SelectedNode Is Nothing Then
				Dim oSelected As TreeNode = .SelectedNode
				' Clearing the selection and setting it again makes the tree raise its selection
				' change again, so the open folder is read anew.
				.SelectedNode = Nothing
				.SelectedNode = oSelected
			End If
		End With
	End Sub

	''' <summary>
	''' Tries a plain login first, then each authentication method the server reports, in turn; the
	''' first login that works returns True, and if none works the result stays False. oClient is
	''' late bound, so one routine serves the POP3, IMAP and SMTP clients.
	''' </summary>
	Private Function LoginWithFallback(ByVal oClient As Object, ByVal sUser As String, ByVal sPassword As String) As Boolean
		Try
			oClient.Login(sUser, sPassword)
			LoginWithFallback = True
		Catch ex As Exception
			Dim aMethods() As Rebex.Net.ImapAuthentication = oClient.GetSupportedAuthenticationMethods()
			For i As Integer = 0 To UBound(aMethods)
				Try
					oClient.Login(sUser, sPassword, aMethods(i))
					LoginWithFallback = True
					Exit Function
				Catch ex2 As Exception
				End Try
			Next
			' FormClosed aborts the worker with Thread.Abort; a login cut short that way shows no
			' message box.
			If ex.ToString().IndexOf("ThreadAbortException") < 0 Then
				MsgBox(ex.Message, MsgBoxStyle.Exclamation)
			End If
		End Try
	End Function

	''' <summary>
	''' Mode 0 downloads new mail, 1 lists the headers of all mail, 2 lists the headers of new mail,
	''' and 3 carries out the marks made in frmRemote. With On Error Resume Next a failure does not
	''' throw, so Err is checked after connecting and ReceiveAll checks it again.
	''' </summary>
	Private Sub ReceivePOP3(ByVal iAccount As Integer, ByVal iMode As Short)
		Dim sItemKey As String
		Dim sRemoved As String
		Dim sRemoveKey As String
		On Error Resume Next
		Err.Clear()
		bError = False
		bListLoaded = False
		bLeaveOnServer = CBool(GetSetting("MailAccount" & iAccount, "Leave", "0"))

		Dim sAction As String
		Dim iFound As Integer
		Dim sGetCopy As String
		Dim sGetDelete As String

		Dim crc As New CRC
		' The hash is taken over the row key, which is the lowercased address for a POP3 row;
		' SaveReceivedMail stores the same value with each mail.
		crc.CalculateBytes(System.Text.Encoding.Unicode.GetBytes(aAccounts(iAccountId).sKey))
		iAccountCRC = crc.Value

		With POPS
			ShowStatus(ResourceStrings.FormatString(32030, GetSetting("MailAccount" & iAccount, "POP3", ""), "", ""))
			Me.Invoke(dUpdate, 0, New String() {""})
			' Dropping any connection left from an earlier row before connecting again.
			.Disconnect()

			If GetSetting("MailAccount" & iAccount, "POPSSL", "0") = 0 Then
				.Connect(GetSetting("MailAccount" & iAccount, "POP3", ""), CInt(GetSetting("MailAccount" & iAccount, "POPPort", "110")))
			Else
				' Implicit TLS that accepts any version and suite; the default port is 110 in this
				' branch too.
				Dim oSecurity As Pop3Security = Pop3Security.Secure
				Dim oTls As New TlsParameters
				oTls.Version = TlsVersion.Any
				oTls.AllowedSuites = TlsCipherSuite.All
				oTls.CertificateVerifier = New CertificateVerifier With {.Owner = Me}
				.Connect(GetSetting("MailAccount" & iAccount, "POP3", ""), CInt(GetSetting("MailAccount" & iAccount, "POPPort", "110")), oTls, oSecurity)
			End If

			' LoginAccount has already set bError, so ReceiveAll marks the row as failed.
			If Not LoginAccount(iAccount, POPS) Then Return
			If bCancelSendReceive Then Return

			' Connect errors are skipped by Resume Next and only show up here in Err.
			If Err.Number <> 0 Then
				bError = True
				Me.Invoke(dUpdate, 0, New String() {CStr(2), CStr(iAccountId), "ERROR", Err.Description})
				Return
			End If

			If .State = Pop3State.Authenticated And Not bError Then
				' Only the unique IDs and lengths are requested, which is enough for selection and
				' progress.
				Dim oList As Pop3MessageCollection = POPS.GetMessageList(Pop3ListFields.UniqueId Or Pop3ListFields.Length)
				' An empty mailbox ends the row here, and no UIDLs are saved.
				If oList.Count = 0 Then
					.Disconnect()
					Return
				End If

				ReDim aMessages(oList.Count - 1)
				For i As Integer = 0 To oList.Count - 1
					With aMessages(i)
						If oList(i).UniqueId <> "" Then
							.sUIDL = oList(i).UniqueId
						End If
						If oList(i).Length <> 0 Then
							.iSize = oList(i).Length
						End If
					End With
				Next
				bListLoaded = True

				If bCancelSendReceive Then Return

				' The resource texts use "&&" for a menu ampersand; undoubling it gives the mark
				' texts that frmRemote's rows carry.
				sGetCopy = Replace(ResourceStrings.GetString(33105), "&&", "&")
				sGetDelete = Replace(ResourceStrings.GetString(33106), "&&", "&")
				iMessageCount = 0
				iMessageIndex = 0

				' GetUIDL returns the known UIDLs separated by tabs; the Contains check keeps a
				' repeated UIDL from making Collection.Add throw.
				Dim sUIDLs As String = DBMail.GetUIDL(iAccountCRC)
				cUIDL.Clear()
				Dim aUIDL() As String = Split(sUIDLs, vbTab)
				For i As Integer = 0 To aUIDL.Length - 1
					If Not cUIDL.Contains(aUIDL(i)) Then
						cUIDL.Add("", aUIDL(i))
					End If
				Next

				' Mode 1 takes every message, modes 0 and 2 take those whose UIDL is unknown, and
				' mode 3 takes those marked sGetCopy or sGetDelete. Each taken message adds its
				' size to lTotalSize.
				For k As Integer = 0 To UBound(aMessages)
					Select Case iMode
						Case 1
							iMessageCount = iMessageCount + 1
							lTotalSize = lTotalSize + aMessages(k).iSize
							aMessages(k).bSelected = True
						Case 0, 2
							If Not cUIDL.Contains(aMessages(k).sUIDL) Then
								iMessageCount = iMessageCount + 1
								lTotalSize = lTotalSize + aMessages(k).iSize
								aMessages(k).bSelected = True
							End If
						Case 3
							sAction = ""
							For j As Integer = 0 To UBound(aRemoteItems)
								If aRemoteItems(j).sKey = "U" & aMessages(k).sUIDL Then
									sAction = aRemoteItems(j).sAction
									Exit For
								End If
							Next
							Select Case sAction
								Case sGetCopy, sGetDelete
									iMessageCount = iMessageCount + 1
									lTotalSize = lTotalSize + aMessages(k).iSize
									aMessages(k).bSelected = True
							End Select
					End Select
				Next

				If iMode = 1 Then
					iMessageCount = oList.Count
				End If

				' Above 500 messages the user is asked how many to take; iInitValue is reset
				' first, so the answer the dialog leaves decides.
				If iMessageCount > 500 Then
					iInitValue = 0
					Me.Invoke(dUpdate, 0, New String() {CStr(PB_INIT_VALUE), GetSetting("MailAccount" & iAccount, "POP3", ""), CStr(iMessageCount)})
					Select Case iInitValue
						Case 1
						Case 2
							For k As Integer = 0 To UBound(aMessages)
								aMessages(k).bSelected = False
							Next
							iMessageCount = 0
							lTotalSize = 0
						Case Else
							' Takes the iInitValue entries with the highest indices. With 800
							' messages and an answer of 100, indices 799 to 700 are selected and 0
							' to 699 cleared; an answer of 0 clears all 800.
							iMessageCount = iInitValue
							lTotalSize = 0
							For k As Integer = UBound(aMessages) To UBound(aMessages) - iInitValue + 1 Step -1
								aMessages(k).bSelected = True
								lTotalSize = lTotalSize + aMessages(k).iSize
							Next
							For k As Integer = 0 To UBound(aMessages) - iInitValue
								aMessages(k).bSelected = False
							Next
					End Select
				End If

				If iMode = 1 Or iMode = 2 Then
					' FillRemoteList has to build the rows before the header fetches below,
					' because UpdateProgress case 3 fills only rows that already exist.
					Me.Invoke(dUpdate, 0, New String() {CStr(PB_INIT_COUNT), CStr(iMode), CStr(iMessageCount)})
				End If

				' First pass for mode 3: rows marked with text 33107 are unselected and removed
				' from the list in one batch; the marks are compared with "&" doubled.
				If iMode = 3 And Not bSilentMode Then
					For k As Integer = UBound(aMessages) To 0 Step -1
						iFound = -1
						For j As Integer = 0 To UBound(aRemoteItems)
							If aRemoteItems(j).sKey = "U" & aMessages(k).sUIDL Then
								iFound = j
								sRemoveKey = aRemoteItems(j).sKey
								Exit For
							End If
						Next
						If iFound >= 0 Then
							sAction = Replace(aRemoteItems(iFound).sAction, "&", "&&")
							If sAction = ResourceStrings.GetString(33107) Then
								aMessages(k).bSelected = False
								Class5.AppendDelimited(sRemoved, sRemoveKey, ",", False)
							End If
						End If
					Next
					Me.Invoke(dUpdate, 0, New String() {CStr(5), sRemoved})
				End If

				' Works from the highest message number down.
				For k As Integer = UBound(aMessages) To 0 Step -1
					If bCancelSendReceive Then Return
					' A new stream for each message, because the previous one may still be needed
					' by SaveReceivedMail until its handshake ends.
					ms = New MemoryStream
					Select Case iMode
						Case 0
							If aMessages(k).bSelected Then
								iMessageIndex = iMessageIndex + 1
								ShowStatus(ResourceStrings.FormatString(32054, CStr(iMessageIndex), iMessageCount & ", " & FormatSize(aMessages(k).iSize) & "/" & FormatSize(lTotalSize), ""))
								bMailInstalled = False
								' POP3 message numbers start at 1, so index k is message k+1.
								.GetMessage(k + 1, ms)
								iMessageSize = aMessages(k).iSize
								iSize = 0
								If ms.Length <> 0 Then
									' InstallMail blocks until the mail is stored, or fails at
									' once on an empty stream.
									InstallMail(ms, aMessages(k).sUIDL)
									If bCancelSendReceive Or bError Then Exit For
									' A message left on the server is unselected, so SaveUIDLs
									' records it as known; otherwise it is deleted on the server.
									If bLeaveOnServer Then
										aMessages(k).bSelected = False
									Else
										.Delete(k + 1)
									End If
								End If
							End If
						Case 1
							iMessageIndex = iMessageIndex + 1
							' iMessageCount may have been capped by the answer for more than 500
							' messages, and that cap stops the listing.
							If iMessageIndex <= iMessageCount Then
								ShowStatus(ResourceStrings.FormatString(32054, CStr(iMessageIndex), CStr(iMessageCount), ""))
								.GetMessageHeaders(k + 1, ms)
								ShowHeaders(ms, k)
							End If
						Case 2
							If aMessages(k).bSelected Then
								iMessageIndex = iMessageIndex + 1
								ShowStatus(ResourceStrings.FormatString(32054, CStr(iMessageIndex), CStr(iMessageCount), ""))
								.GetMessageHeaders(k + 1, ms)
								ShowHeaders(ms, k)
							End If
						Case 3
							iFound = -1
							For j As Integer = 0 To UBound(aRemoteItems)
								If aRemoteItems(j).sKey = "U" & aMessages(k).sUIDL Then
									iFound = j
									sItemKey = aRemoteItems(j).sKey
									Exit For
								End If
							Next
							If iFound >= 0 Then
								sAction = Replace(aRemoteItems(iFound).sAction, "&", "&&")
								Select Case sAction
									' The marks and the resource texts are both compared with "&"
									' doubled, so a mark such as "Copy && Keep" matches either way
									' of writing it.
									Case Replace(sGetCopy, "&", "&&"), Replace(sGetDelete, "&", "&&")
										iMessageIndex = iMessageIndex + 1
										ShowStatus(ResourceStrings.FormatString(32054, CStr(iMessageIndex), iMessageCount & ", " & FormatSize(aMessages(k).iSize) & "/" & FormatSize(lTotalSize), ""))
										bMailInstalled = False
										.GetMessage(k + 1, ms)
										iMessageSize = aMessages(k).iSize
										iSize = 0
										InstallMail(ms, aMessages(k).sUIDL)
										If bCancelSendReceive Or bError Then Exit For
										' After a copy the message is unselected so that it is
										' recorded as known; its row is either greyed out (silent
										' mode) or removed.
										If sAction = Replace(sGetCopy, "&", "&&") Then
											aMessages(k).bSelected = False
											If bSilentMode Then
												Me.Invoke(dUpdate, 0, New String() {CStr(6), sItemKey, Replace(sGetCopy, "&&", "&"), CStr(8421504), "MAIL"})
											Else
												Me.Invoke(dUpdate, 0, New String() {CStr(5), sItemKey})
											End If
										Else
											ShowStatus(ResourceStrings.GetString(10238), sItemKey)
											.Delete(k + 1)
											Me.Invoke(dUpdate, 0, New String() {CStr(5), sItemKey})
										End If
									' This mark deletes on the server without downloading.
									Case ResourceStrings.GetString(10238)
										ShowStatus(ResourceStrings.GetString(10238), sItemKey)
										.Delete(k + 1)
										Me.Invoke(dUpdate, 0, New String() {CStr(5), sItemKey})
									' Unknown mail with this mark stays selected, which keeps it
									' out of the saved UIDL list.
									Case ResourceStrings.GetString(33104)
										If Not cUIDL.Contains(aMessages(k).sUIDL) Then
											aMessages(k).bSelected = True
										End If
									Case ResourceStrings.GetString(33107)
										If Not bSilentMode Then
											aMessages(k).bSelected = False
											Me.Invoke(dUpdate, 0, New String() {CStr(5), sItemKey})
										End If
								End Select
							ElseIf Not cUIDL.Contains(aMessages(k).sUIDL) Then
								aMessages(k).bSelected = True
							End If
					End Select
				Next

				If bCancelSendReceive Then Return
				' Skipped on cancel, so a stopped run records no UIDLs.
				SaveUIDLs()
			End If

			If bCancelSendReceive Then Return
			ShowStatus(ResourceStrings.GetString(32039))
			.Disconnect()
		End With
	End Sub

	''' <summary>
	''' Two passes apply the same rule: the first counts the rows so the array can be sized, and the
	''' second builds them. Mode 1 takes up to iMaxCount messages from the highest index down; other
	''' modes take the selected ones. Messages that already have a row are skipped, so listing again
	''' adds no duplicates.
	''' </summary>
	Private Sub FillRemoteList(ByVal iMode As Integer, ByVal iMaxCount As Integer)
		Dim sUIDLList As String
		Dim iCount As Integer
		My.Forms.frmRemote.lvItems.BeginBatchUpdate()
		Dim cIndex As New Collection
		Dim oItems As System.Windows.Forms.ListView.ListViewItemCollection = My.Forms.frmRemote.lvItems.Items
		Dim aItems() As System.Windows.Forms.ListViewItem
		Dim aRows() As String
		Dim aCols() As String
		Dim iIndex As Integer
		Dim oItem As System.Windows.Forms.ListViewItem
		Dim sResult As String
		Dim bAdd As Boolean

		For i As Integer = UBound(aMessages) To 0 Step -1
			If iMode <> 1 Then
				bAdd = aMessages(i).bSelected
			ElseIf iCount >= iMaxCount Then
				bAdd = False
			Else
				bAdd = True
			End If
			If bAdd Then
				bAdd = Not oItems.ContainsKey("U" & aMessages(i).sUIDL)
			End If
			If bAdd Then
				iCount = iCount + 1
			End If
		Next

		ReDim aItems(iCount - 1)
		iCount = 0

		For i As Integer = UBound(aMessages) To 0 Step -1
			If iMode = 1 Then
				If iCount >= iMaxCount Then
					bAdd = False
				Else
					bAdd = True
				End If
			Else
				bAdd = aMessages(i).bSelected
			End If
			If bAdd Then
				bAdd = Not oItems.ContainsKey("U" & aMessages(i).sUIDL)
			End If
			If bAdd Then
				oItem = New System.Windows.Forms.ListViewItem
				oItem.Name = "U" & aMessages(i).sUIDL
				' Unknown mail gets the download mark (copy when mail is left on the server,
				' delete otherwise); known mail is greyed, marked 33107, and queued for a lookup
				' in the database.
				If Not cUIDL.Contains(aMessages(i).sUIDL) Then
					oItem.Text = ResourceStrings.GetString(IIf(bLeaveOnServer, 33105, 33106))
					oItem.ImageKey = "_MAIL"
				Else
					oItem.Text = ResourceStrings.GetString(33107)
					oItem.ForeColor = ColorTranslator.FromOle(8421504)
					oItem.ImageKey = "MAIL"
					Class5.AppendDelimited(sUIDLList, aMessages(i).sUIDL, ",", False)
				End If
				oItem.SubItems.Add("")
				oItem.SubItems.Add("")
				oItem.SubItems.Add("")
				oItem.SubItems.Add(CStr(aMessages(i).iSize))
				oItem.SubItems(4).Tag = aMessages(i).iSize
				aItems(iCount) = oItem
				cIndex.Add(iCount, "U" & aMessages(i).sUIDL)
				iCount = iCount + 1
			End If
		Next

		If sUIDLList <> "" Then
			' Quotes are doubled and the commas widened, so "a,b" becomes "a','b" and the query
			' reads IN ('a','b').
			sUIDLList = Replace(Replace(sUIDLList, "'", "''"), ",", "','")
			sResult = Class5.dbmail_0.Query("select UID,MailFrom,Subject,Received from main where UID in ('" & sUIDLList & "')")
			If sResult <> "" Then
				' Query returns rows separated by NUL and columns by Chr(1).
				aRows = Split(sResult, vbNullChar)
				For r As Integer = 0 To aRows.Length - 1
					aCols = Split(aRows(r), Chr(1))
					' cIndex maps a row key to its place in aItems.
					iIndex = cIndex("U" & aCols(0))
					oItem = aItems(iIndex)
					oItem.SubItems(1).Text = aCols(1)
					oItem.SubItems(2).Text = aCols(2)
					oItem.SubItems(3).Text = aCols(3)
					oItem.SubItems(3).Tag = Class5.ParseDate(aCols(3))
				Next
			End If
		End If

		' All rows are added in one AddRange inside the batch update.
		My.Forms.frmRemote.lvItems.Items.AddRange(aItems)
		My.Forms.frmRemote.UpdateStatus()
		My.Forms.frmRemote.lvItems.EndBatchUpdate()
	End Sub

	Private Sub InstallMail(ByVal msData As MemoryStream, ByVal sUIDL As String)
		If bCancelSendReceive Then Return

		' An empty message fails the whole row.
		If msData.Length = 0 Then
			bError = True
			Me.Invoke(dUpdate, 0, New String() {CStr(2), CStr(iAccountId), "ERROR", ResourceStrings.GetString(32024)})
			Return
		End If

		bWaitInstall = True
		' ROWID 0 makes SaveReceivedMail add a new mail; POP3 mail carries no flags.
		Me.Invoke(dUpdate, 0, New String() {CStr(1), CStr(0), sUIDL, ""})
		' Busy-waits until UpdateProgress case 1 has stored the mail and cleared the flag.
		Do While bWaitInstall
			Application.DoEvents()
		Loop
		bMailInstalled = True
	End Sub

	''' <summary>
	''' Sets the list text and bar directly, so it has to run on the window's thread.
	''' </summary>
	Private Sub CheckMailInstalled()
		If Not bMailInstalled Then
			With lvAccounts.Items(iAccountId).SubItems(1)
				.Text = ResourceStrings.GetString(32024)
			End With
			pbMail.Value = 100
			bError = True
			Me.Invoke(dUpdate, 0, New String() {CStr(2), CStr(iAccountId), "ERROR", ResourceStrings.GetString(32024)})
		End If
	End Sub

	''' <summary>
	''' The row key is "address,folder", so au(1) is the IMAP folder. Sync 2 only syncs the folder's
	''' headers; any other value (default 1) also downloads the entries that the sync queues.
	''' </summary>
	Private Sub ReceiveIMAP(ByVal iAccount As Integer)
		bError = False
		bListLoaded = False
		ShowStatus(ResourceStrings.FormatString(32030, GetSetting("MailAccount" & iAccount, "POP3", ""), "", ""))

		If Not bCancelSendReceive Then
			Dim iPos As Long
			Dim au() As String = Split(aAccounts(iAccountId).sKey, ",")

			If GetSetting("MailAccount" & iAccount, "Sync" & au(1), CStr(1)) <> 2 Then
				iFolderId = Class5.dbmail_0.GetFolderId(au(1), sAccountUIDL, CShort(iAccount))
				Dim sFolder As String = au(1)
				If Not cIMAPHeader.SyncMessages(sFolder, CShort(aAccounts(iAccountId).iAccount), iFolderId, True) Then
					bError = True
				End If

				' Entries come in fours, separated by tabs: size, UID, ROWID and flags. With 8
				' fields there are two messages, and the loop below visits offsets 4 and then 0.
				Dim sList As String = cIMAPHeader.GetEntries()
				If sList <> "" Then
					au = Split(sList, vbTab)
					For iPos = 0 To UBound(au) Step 4
						lTotalSize = lTotalSize + Val(au(iPos))
					Next

					Me.Invoke(dUpdate, 0, New String() {""})

					For iPos = au.Length - 4 To 0 Step -4
						If bCancelSendReceive Then Return
						' The entry at offset 4 is shown as number 2 of 2.
						ShowStatus(ResourceStrings.FormatString(32054, CStr(iPos / 4 + 1), CStr((UBound(au) + 1) / 4) & ", " & FormatSize(CLng(au(iPos))) & "/" & FormatSize(lTotalSize), ""))
						cIMAPHeader.DownloadMessage(au(iPos + 1), lTotalSize, sFolder, CShort(iAccount), Nothing, 0)
						If cIMAPHeader.GetDataStream() IsNot Nothing Then
							' Set before the handshake, because SaveReceivedMail reads the body
							' from ms.
							ms = cIMAPHeader.GetDataStream()
							bWaitInstall = True
							Me.Invoke(dUpdate, 0, New String() {CStr(1), au(iPos + 2), au(iPos + 1), au(iPos + 3)})
							Do While bWaitInstall
								Application.DoEvents()
							Loop
						End If
					Next
				End If
			Else
				ShowStatus(ResourceStrings.GetString(32311))
				If Not cIMAPHeader.SyncMessages(au(1), CShort(aAccounts(iAccountId).iAccount), Class5.dbmail_0.GetFolderId(au(1), sAccountUIDL, CShort(iAccount)), False) Then
					bError = True
				End If
			End If

			If Not bCancelSendReceive Then
				ShowStatus(ResourceStrings.GetString(32039))
			End If
		End If
	End Sub

	Private Function FormatSize(ByVal lSize As Long) As String
		Dim sSize As String
		' 2500000 gives "2.50 M"; 1500 gives "1 K"; 400 floors to "0 K" and is shown as "1 K";
		' exactly 1000000 gives "1000 K".
		If lSize > 1000000 Then
			sSize = VB6.Format(lSize / 1000000, "0.00") & " M"
		Else
			sSize = Int(lSize / 1000) & " K"
			If sSize = "0 K" Then
				sSize = "1 K"
			End If
		End If
		Return sSize
	End Function

	Private Sub ShowHeaders(ByVal msData As MemoryStream, ByVal iIndex As Integer)
		' Progress is index over count; the 3rd of 12 gives 25.
		Me.Invoke(dUpdate, CInt(iMessageIndex / iMessageCount * 100), New String() {""})
		Dim aBuffer(msData.Length - 1) As Byte
		aBuffer = msData.ToArray()
		Dim sHeader As String = System.Text.Encoding.Default.GetString(aBuffer)
		' e(2) tells UpdateProgress which aMessages entry the headers belong to.
		Me.Invoke(dUpdate, 0, New String() {CStr(3), sHeader, CStr(iIndex)})
	End Sub

	Private Sub SaveUIDLs()
		' Listing runs (bReplace) must not mark mail as known.
		If bReplace Then Return

		If bListLoaded Then
			Dim sb As New StringBuilder
			' The unselected UIDLs are those already known plus those taken and left on the
			' server; they are joined with tabs, for example "a1" and "b2" as "a1", a tab, and
			' "b2". Nothing is written when the list is empty.
			For i As Integer = 0 To UBound(aMessages)
				If Not aMessages(i).bSelected Then
					If sb.Length <> 0 Then
						sb.Append(vbTab)
					End If
					sb.Append(aMessages(i).sUIDL)
				End If
			Next
			If sb.Length <> 0 Then
				Class5.dbmail_0.SaveUIDL(iAccountCRC, sb.ToString())
			End If
		End If
	End Sub

	Private Function FindOutboxMails(ByVal sPattern As String, ByRef iMailSize As Integer) As String
		sPattern = LCase(sPattern)
		' Reads every outbox mail and keeps those whose sender address matches the pattern.
		Dim sResult As String = Class5.dbmail_0.Query("select ROWID,MailFrom,Size from [main] where Parent='" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Outbox) & "'")
		Dim sIds As String

		If sResult <> "" Then
			Dim aCols As Object
			Dim aRows As Object = Split(sResult, vbNullChar)
			For i As Short = 0 To UBound(aRows)
				aCols = Split(aRows(i), Chr(1))
				If LCase(Class5.dbmail_0.GetSenderInfo(aCols(1), 1, ";")) Like sPattern Then
					If sIds <> "" Then
						sIds &= ","
					End If
					sIds = sIds & aCols(0)
					' aCols(2) is the stored size; the total becomes the sending row's progress
					' denominator.
					iMailSize = iMailSize + aCols(2)
				End If
			Next
		End If

		Return sIds
	End Function

	Private Function SendMailItem(ByVal iAccount As Integer) As Boolean
		Dim sResult As String = Class5.dbmail_0.Query("select Creator,Size from main where rowid=" & iTransferId)
		Dim aCols() As String = Split(sResult, Chr(1))
		Dim sCreator As String = aCols(0)
		Dim iMailSize As Integer = CInt(aCols(1))

		' A mail is sent only when it was created by this version or an older one; otherwise it
		' stays in the outbox, and bSentError is not set.
		If sAppVersion = sCreator OrElse GetVersionValue(sAppVersion) > GetVersionValue(sCreator) Then
			Dim oStream As Stream = New MemoryStream(Class5.dbmail_0.GetBody(iTransferId))
			With SMTPS
				Try
					.Send(oStream)
				Catch ex As Exception
					' bSentError ends SendAccount's loop after this mail.
					MsgBox(ex.Message, MsgBoxStyle.OkOnly)
					bSentError = True
					SendMailItem = False
					Exit Function
				End Try
			End With
			oStream.Dispose()

			If Not bCancelSendReceive Then
				iTotalSize = iTotalSize + iMailSize
				' A sent mail moves to Sent Items and is marked read; after a Stop it stays in the
				' outbox.
				Class5.dbmail_0.Execute("update [Main] set Parent=" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.SentItems) & ",UnRead=0,MODIFYTIME='" & VB6.Format(Now, "YYYY-MM-DD HH:NN:SS") & "' where ROWID=" & iTransferId, False)
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Joins the addresses separated by ";" with commas. A name before "&lt;" has its brackets
	''' turned into spaces, so "Ann (work) &lt;a@x&gt;;b@y" gives "Ann  work  &lt;a@x&gt;,b@y". An
	''' entry with "&lt;" but no "&gt;" after it is dropped.
	''' </summary>
	Private Function FormatAddressList(ByVal sAddresses As String) As String
		Dim aAddr As Object = Split(sAddresses, ";")
		Dim sList As String

		For i As Short = 0 To UBound(aAddr)
			Dim iStart As Short = InStr(aAddr(i), "<")
			If iStart = 0 Then
				Class5.AppendDelimited(sList, aAddr(i), ",", False)
			Else
				Dim iEnd As Short = InStr(aAddr(i), ">")
				If iEnd > iStart Then
					Dim sName As String = Trim(Strings.Left(aAddr(i), iStart - 1))
					Dim sAddress As String = Trim(Mid(aAddr(i), iStart, iEnd - iStart + 1))
					sName = Replace(sName, "(", " ")
					sName = Replace(sName, ")", " ")
					Class5.AppendDelimited(sList, sName & " " & sAddress, ",", False)
				End If
			End If
		Next

		Return sList
	End Function

	Private Sub cIMAPHeader_Progress(ByVal iProgress As Short, ByVal iValue As Short, ByVal aText() As String) Handles cIMAPHeader.Progress
		' ImapMailSync reports with the same codes as UpdateDelegate, so its text array is passed
		' on unchanged.
		Me.Invoke(dUpdate, iProgress, aText)
	End Sub

	Private Sub cmdHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHide.Click
        ' Outside an automatic check, Hide closes the dialog and clears the main window's sign.
        If Not bAutoCheck Then

            Me.Close()
            ShowStatusWindow(False)
            Return
        End If

        ' While Stop is enabled a run is going on, so the dialog is only hidden and the worker
        ' goes on.
        If Not cmdStop.Enabled Then
            Me.Close()
        Else
            Me.Hide()
        End If

	End Sub

	''' <summary>
	''' Lets other forms stop a run with no event arguments.
	''' </summary>
	Public Sub cmdStop_Click()
		cmdStop_Click(Nothing, Nothing)
	End Sub

	Private Sub frmSendReceive_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Class5.common_0.ResourceLoadFormStrings(Me)

	End Sub

	Private Sub PrepareTransfer()

        ' The transaction is committed in FormClosed, which ends every run.
        Class5.dbmail_0.BeginTransaction("receive")

		Class5.dbmail_0.BeginReceive()

		pbMail.Value = 0
		pbMail.Maximum = 100
        bCancelSendReceive = False

        ' Must be set before the worker starts, because every report goes through it.
        dUpdate = AddressOf UpdateProgress

        If CBool(GetSetting("Mail", "UseProxy", CStr(0))) Then
			Dim p As New Rebex.Net.Proxy

            ' The stored proxy type is one less than the value the proxy object takes.
            p.ProxyType = GetSetting("Mail", "ProxyType", CStr(0)) + 1
            p.Host = GetSetting("Mail", "ProxyServer", "")
            p.Port = GetSetting("Mail", "ProxyPort", "1080")
            p.UserName = GetSetting("Mail", "ProxyUser", "")
            p.Password = GetSetting("Mail", "ProxyPassword", "")

            POPS.Proxy = p
            SMTPS.Proxy = p
            IMAPS.Proxy = p

        End If

		chkShow.CheckState = GetSetting("Mail", "NotShowError", CStr(0))

		' A new instance for each run; WithEvents hooks its Progress event up again.
		cIMAPHeader = New ImapMailSync
	End Sub

	Private Sub frmSendReceive_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

		Dim bCancel As Boolean = e.Cancel
		Dim eReason As System.Windows.Forms.CloseReason = e.CloseReason

        ' A close while Stop is enabled and with reason None is cancelled and handled as Hide.
        ' Otherwise, when bShutDownProcedure is set, the close is cancelled once and a send-only
        ' run starts; the flag is cleared, so a later close goes through.
        If Not (cmdStop.Enabled And eReason = CloseReason.None) Then
            If bShutDownProcedure Then
                bShutDownProcedure = False
                pbMail.Value = 0
                SendReceiveMail("*", True, False, 0)
                bCancel = True
            End If
        Else
            bCancel = True
            cmdHide_Click(cmdHide, New System.EventArgs)
        End If

		e.Cancel = bCancel

	End Sub

	Private Sub frmSendReceive_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        DialUpNewMail = False
		' Ends any IMAP work before the worker thread is aborted.
		IMAPS.Abort()
		IMAPS.Disconnect()

        If Not (tReceive Is Nothing) Then
            If (tReceive.IsAlive) Then
                ' The abort raises ThreadAbortException in the worker, which LoginWithFallback
                ' keeps from showing a message box.
                tReceive.Abort()
            End If
        End If

        If bAutoCheck Then
            ' The time goes to frmMain only when the run had a receiving row (iType 0).
            For i As Integer = 0 To UBound(aAccounts)
                If (aAccounts(i).iType = 0) Then
                    My.Forms.frmMain.dateTime_5 = Now
                    Exit For
                End If
            Next
            ShowStatusWindow(False)
        End If

        If bDialUp Then
            My.Forms.frmRemote.sServerInfo.Visible = False
        End If

        If (bReplace) Then
            If (My.Forms.frmRemote.lvItems.Items.Count <> 0) Then
                My.Forms.frmRemote.RefreshList(True)
            End If
        End If

        SaveSetting("Mail", "NotShowError", chkShow.CheckState)
        ' Commits the "receive" transaction that PrepareTransfer opened.
        Class5.dbmail_0.Commit("receive")

        DBMail.IsBusy = False
        bBusy = False
		OnSendReceiveClosed()
	End Sub

    ''' <summary>
    ''' Runs on the window's thread through UpdateProgress case 1 and stores ms. A ROWID other than
    ''' 0 updates an existing record (IMAP); 0 adds a new one. A key with a comma marks an IMAP row.
    ''' </summary>
    Private Function SaveReceivedMail(Optional ByVal iTransferId As Integer = 0, Optional ByVal EMail As String = "", Optional ByVal sFlags As String = "") As Boolean


		If (iTransferId <> 0) Then
			Class5.dbmail_0.SetPointer(iTransferId)
		Else
			Class5.dbmail_0.NewMail()
		End If

        Dim au() As String = Split(aAccounts(iAccountId).sKey, ",")

		Dim body() As Byte = ms.ToArray()

		' The mail keeps the server's UIDL (POP3) or UID (IMAP) that EMail brings, which the next
		' run and the IMAP folder sync compare with the server's.
		Dim sUIDL As String = EMail
        Class5.dbmail_0.ImportMailBody(body, (UBound(au) = 1), sUIDL)
		' Errors after the import jump to the end, and the function then returns False.
		On Error GoTo lbl_ERROR

        Dim crc As New CRC
        ' POP3 mail goes to Junk or Inbox as IsJunkMail decides; IMAP mail goes to the folder
        ' being synced.
        If ((UBound(au) <> 1)) Then
            If (Class5.dbmail_0.IsJunkMail(Class5.dbmail_0.GetField(DBMail.EMailFields.efFolder), Class5.dbmail_0.GetField(DBMail.EMailFields.efFolder) & Class5.dbmail_0.GetField(DBMail.EMailFields.efSize) & sUIDL & vbTab & Class5.dbmail_0.GetField(DBMail.EMailFields.efReceivedDate))) Then
                Class5.dbmail_0.Group = Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Junk)
            Else
                Class5.dbmail_0.Group = Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Inbox)
            End If
        Else
            Class5.dbmail_0.Group = iFolderId
        End If

        Class5.dbmail_0.SetField(DBMail.EMailFields.efAccount, Class5.dbmail_0.Group)

        ' For a POP3 row this is the same CRC that ReceivePOP3 uses for iAccountCRC, because its
        ' key is the address alone.
        crc.CalculateBytes(System.Text.Encoding.Unicode.GetBytes(au(0)))
        Class5.dbmail_0.SetField(DBMail.EMailFields.efDelivery_Report, crc.Value)

		Dim iInt As Integer

        ' POP3 mail is stored unread; IMAP mail is unread unless its flags contain "Seen", and
        ' "Answered" sets bit 0 of its flags.
        If (UBound(au) <> 1) Then
            Class5.dbmail_0.SetField(DBMail.EMailFields.efUnRead, 1)
        Else
            If (InStr(sFlags, "Seen") = 0) Then
                Class5.dbmail_0.SetField(DBMail.EMailFields.efUnRead, 1)
            Else
                Class5.dbmail_0.SetField(DBMail.EMailFields.efUnRead, 0)
            End If

            If (InStr(sFlags, "Answered")) Then
                iInt = Class5.dbmail_0.GetField(DBMail.EMailFields.efFlags)
                Class5.SetBit(iInt, 0)
                Class5.dbmail_0.SetField(DBMail.EMailFields.efFlags, iInt)
            End If

            iInt = Val(Class5.dbmail_0.GetField(DBMail.EMailFields.efFolder2))

            ' IMAP mail gets bit 3 set and bit 2 cleared in efFolder2.
            Class5.SetBit(iInt, 3)
            Class5.ClearBit(iInt, 2)
            Class5.dbmail_0.SetField(DBMail.EMailFields.efFolder2, iInt)
        End If


        ' The account column holds the account's address, the key the mail list filters by.
        Class5.dbmail_0.SetField(DBMail.EMailFields.efPOP3Status, au(0))

        If (iTransferId = 0) Then
            Class5.dbmail_0.AddMail(sUIDL, body)
        Else
            Class5.dbmail_0.Update(iTransferId, sUIDL, body)
        End If

		Return True

lbl_ERROR:
	End Function

	''' <summary>
	''' Sends code 4 with the text; UpdateProgress shows e(1) in the status label, and the second
	''' string travels along in e(2).
	''' </summary>
	Private Sub ShowStatus(ByRef eMail As String, Optional ByVal EMailAccount As String = "")

        Dim Str(2) As String
		Str(0) = CH_INSTALL_MAIL
		Str(1) = eMail
		Str(2) = EMailAccount

        Me.Invoke(dUpdate, 0, Str)


    End Sub

    Private Sub POPS_ResponseRead(ByVal sender As Object, ByVal e As Rebex.Net.Pop3ResponseReadEventArgs) Handles POPS.ResponseRead
        sLastResponse = e.Response
	End Sub

    Private Sub POPS_TransferProgress(ByVal sender As Object, ByVal e As Rebex.Net.Pop3TransferProgressEventArgs) Handles POPS.TransferProgress
        If bCancelSendReceive Then Return


        On Error Resume Next

        ' Remembers the last percent sent, so Invoke runs only when the whole percent changes; for
        ' example 50000 of 200000 bytes gives 25.
        Static iAccountProgress As Integer

		' Off for listing runs, which fetch only headers.
		If Not (bReplace) Then

			If (e.State = Rebex.Net.Pop3TransferState.Response Or e.State = Rebex.Net.Pop3TransferState.Request) And lTotalSize > 0 Then

				If e.BytesSinceLastEvent <> 0 Then
					iSize = iSize + e.BytesSinceLastEvent

                    If iAccountProgress <> Math.Min(100, Fix(((lSentSize + iSize) / lTotalSize * 100))) Then
                        iAccountProgress = Math.Min(100, Fix(((lSentSize + iSize) / lTotalSize * 100)))
                        Dim Str(0) As String
                        Str(0) = ""
                        Me.Invoke(dUpdate, iAccountProgress, Str)
                    End If
                End If
			End If
		End If
	End Sub

    ''' <summary>
    ''' On Error Resume Next keeps one failing row from ending the loop; Err is cleared before each
    ''' receive and read afterwards. Each row first gets the "TARGET" icon, then "DONE" or "ERROR".
    ''' TransferDone runs last, on the window's thread.
    ''' </summary>
    Private Sub ReceiveAll(ByVal iMode As Object)

        On Error Resume Next
        For i As Short = 0 To UBound(aAccounts)
            If (bCancelSendReceive) Then
                Exit For
            End If
            iAccountId = i
            lSentSize = 0
            lTotalSize = 0

            Dim Str(3) As String
            Str(0) = CStr(2)
            Str(1) = CStr(iAccountId)
            Str(2) = "TARGET"
            Str(3) = ""
            Me.Invoke(dUpdate, 0, Str)

            If aAccounts(i).iType > 0 Then
                SendAccount(aAccounts(i).iAccount)
            Else
                Err.Clear()
                ' Only IMAP row keys carry ",folder".
                If (InStr(aAccounts(i).sKey, ",") <> 0) Then
                    ReceiveIMAP(aAccounts(i).iAccount)
                Else
                    ReceivePOP3(aAccounts(i).iAccount, iMode)
                End If
                If Err.Number <> 0 Then bError = True

                If Not (bError) Then
                    If bCancelSendReceive Then

                    Else
                        Str(2) = "DONE"
                        Str(3) = ResourceStrings.GetString(32049)
                    End If
                Else
                    Str(2) = "ERROR"
                End If
                Me.Invoke(dUpdate, 0, Str)
            End If
        Next

        ' MethodInvoker runs TransferDone on the window's thread after the last row.
        Me.Invoke(New MethodInvoker(AddressOf TransferDone))
    End Sub

    Private Sub SMTPS_ResponseRead(ByVal sender As Object, ByVal e As Rebex.Net.SmtpResponseReadEventArgs) Handles SMTPS.ResponseRead
        sLastResponse = e.Response
    End Sub

    Private Sub frmSendReceive_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

		' The columns are fitted again once the dialog is on screen.
		Class5.FitColumns(lvAccounts)


	End Sub


End Class
End Namespace

' Runs one send/receive pass over the configured mail accounts. ReceiveMail reads the numbered
' MailAccount profile sections and fills lvAccounts with one row per POP3 account or per
' synchronized IMAP folder, plus one outbox row for each account with pending outgoing mail. It
' then copies those rows into maAccounts and starts a worker thread. Start_Thread walks maAccounts
' in order, sets mnCurrntFolder, and dispatches each row to SendAccountMail, ReceivePop3 or UIDL.
' Worker code reports progress through Me.Invoke on UpdateStatus_f, passing string arrays that
' begin with a numeric code, and some steps wait on the mbNextItem flag until the UI side clears
' it. A database transaction named "receive" is opened by pBeginTansUpdateMail and committed in
' FormClosed.
Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
Friend Class SendReceiveForm
    ''' <summary>
    ''' One entry per lvAccounts row. For receive rows, Status is 0 and AccountId is the profile
    ''' section index. For outbox rows, Status holds the summed size of pending mail and Detail
    ''' holds the comma-separated ROWIDs.
    ''' </summary>
    Private Structure AccountEntry
        Dim AccountId As Integer
        Dim MailList As String
        Dim Status As Integer
        Dim Detail As String
    End Structure

    ''' <summary>
    ''' Per-message data read by GetHeaderByPage_f and GetNonDeleteMIMEHeader_f, where Selected
    ''' decides which UIDs are listed or reported.
    ''' </summary>
    Private Structure MailItemInfo
        Dim Flags As Short
        Dim Size As Integer
        Dim Uid As String
        Dim Selected As Boolean
    End Structure

    ''' <summary>
    ''' Signature of UpdateStatus_f. iProgress is a percentage or 0, and e is the status array whose
    ''' first element is the code.
    ''' </summary>
    Public Delegate Sub UpdateProgressHandler(ByVal iProgress As Integer, ByVal e() As String)

    Private mnSendItemId As Integer
    Private mnSendSize As Integer
    Private m_sTag As String
    Public _isReceiving As Boolean
    Public _closeAfterStop As Boolean
    Private mbSyncByFrm As Boolean
    ''' <summary>
    ''' Message table walked from the last index down to 0 when header rows are built.
    ''' </summary>
    Private mtaItem() As MailItemInfo
    Private mbSendError As Boolean
    Private bHasErrorExit As Boolean

    ''' <summary>
    ''' Running byte totals for the current row; Start_Thread resets both to 0 before each row.
    ''' </summary>
    Private mlAllSize As Long
    Private mlDoneSize As Long

    Private mnRecvSize As Integer
    Private mnParentFolderPointer As Integer
    Private mnAccountsIndex As Integer

    Private mbCancel As Boolean
    Private mnCurrntFolder As Short
    Private mnFolderPointer As Integer
    Private bLogin As Boolean
    Dim mCurrent_Mail_POP3 As String
    Private maAccounts() As AccountEntry
    ''' <summary>
    ''' Maps each frmShowFolders item Name to a state code from 1 to 5, rebuilt whenever SyncMode is
    ''' nonzero.
    ''' </summary>
    Private mAccountChk As New Collection

    Private Const modStatusEMail As Integer = 1
    Private Const modStatusTarget As Integer = 2
    Private Const modStatusHeader As Integer = 3
    Private Const modStatusMessage As Integer = 4
    Private Const modStatusClose As Integer = 5

    Private msFolderPath As String
    Private mnTargetFolder As Integer
    Private msErrUID As String
    Private msCaption As String

    ''' <summary>
    ''' Recreated by pBeginTansUpdateMail on each run; its Progress event is forwarded to the UI by
    ''' OnReturnProgress_f.
    ''' </summary>
    Private WithEvents cIMAPHeader As ImapMailSync
    Private WithEvents POPS As New Rebex.Net.Pop3
    Private WithEvents IMAPS As New Rebex.Net.Imap
    Private WithEvents SMTPS As New Rebex.Net.Smtp

    ''' <summary>
    ''' Worker running Start_Thread; FormClosed aborts it if it is still alive.
    ''' </summary>
    Private oThread As Threading.Thread
    Private UpdateStatus_f As UpdateProgressHandler
    Private nProcessedSize As Integer
    Private nTotalSize As Integer
    Private mbHasFlag As Boolean
    Private cNonReadUID As New Collection
    Private bWaitAllMail As Boolean
    ''' <summary>
    ''' Handshake flag: the worker sets it, posts a status, and spins with DoEvents until it turns
    ''' False again.
    ''' </summary>
    Private mbNextItem As Boolean
    ''' <summary>
    ''' Message bytes for the item being processed; UIDL fills it, and SaveMail imports it.
    ''' </summary>
    Private mdBytes As System.IO.MemoryStream

    Private Const modFieldUID As Integer = 1
    Private Const modFieldFrom As Integer = 2
    Private Const modFieldSubject As Integer = 3
    Private Const modFieldDate As Integer = 4
    Private Const modFieldSize As Integer = 5
    Private Const modFieldFlag As Integer = 6
    Private Const modFieldBody As Integer = 9
    Private Const modFieldAttach As Integer = 10
    Private Const modFieldAll As Integer = 11

    Public _ribbonHidden As Boolean

    ''' <summary>
    ''' Mail is matched with Like, so "*" selects every account. bReceive adds receive rows, bUpdate
    ''' adds outbox rows, and a SyncMode of 1 or 2 marks a sync started from frmShowFolders.
    ''' </summary>
    Public Sub ReceiveMail(ByVal Mail As String, Optional ByVal bUpdate As Boolean = False, Optional ByVal bReceive As Boolean = False, Optional ByVal SyncMode As Short = 0)
        Dim j, nAccount, ipg As Integer
        ' Any failing statement in this method is skipped and execution continues with the next
        ' one.
        On Error Resume Next

        ' Me.Invoke from the worker thread needs a window handle, even when the form has never
        ' been shown.
        If Me.Handle = IntPtr.Zero Then
            Me.CreateHandle()
        End If

        ' Stops the background mail check and keeps IsBusy True for this whole run; FormClosed
        ' sets it back to False.
        If WinPIM16.DBMail.IsBusy Then
            WinPIM16.DBMail.StopCheckMail()
            WinPIM16.DBMail.IsBusy = True
        End If

        pBeginTansUpdateMail()

        ' The mode 1 or 2 check uses a non-short-circuit And on two Booleans; for example,
        ' SyncMode 3 gives False.
        mbSyncByFrm = SyncMode > 0 And SyncMode < 3
        _isReceiving = True

        AppState.bExitLoop = False
        If bReceive Then
            If bUpdate = True Then
                Me.Text = ResourceStrings.GetText(32008)
            Else
                Me.Text = ResourceStrings.GetText(32056)
            End If
        End If

        ' The pattern and every account address are lowercased, so the Like match ignores case.
        Mail = LCase(Mail)

        lvAccounts.Items.Clear()

        ' Sections are numbered MailAccount1, MailAccount2 and so on. Enumeration stops at the
        ' first index whose Mail is empty, so a gap in the numbering ends the scan.
        Do
            j = j + 1
            If AppState.GetProfileString("MailAccount" & j, "Mail", "") = "" Then Exit Do

            ' A deleted section still takes up its number but adds no rows.
            If AppState.GetProfileString("MailAccount" & j, "Deleted", "") <> "" Then
                'This mail account is deleted
            ElseIf LCase(AppState.GetProfileString("MailAccount" & j, "Mail", "")) Like Mail Then

                ' For type 1 accounts, one row is added per tab-separated ShowFolders entry whose
                ' Sync value is above 0 (default 1). The "address,folder" key has a comma, and
                ' Start_Thread uses that comma to send the row to UIDL.
                If AppState.GetProfileString("MailAccount" & j, "Type", 0) = 1 Then
                    If bReceive Then
                        Dim arName As Object = Split(AppState.GetProfileString("MailAccount" & j, "ShowFolders", ""), vbTab)
                        For i As Integer = 0 To UBound(arName)
                            If AppState.GetProfileString("MailAccount" & j, "Sync" & arName(i), 1) > 0 Then
                                With lvAccounts.Items.Add(LCase(AppState.GetProfileString("MailAccount" & j, "Mail", "")) & "," & arName(i), ResourceStrings.GetText(32058) & " " & AppState.GetProfileString("MailAccount" & j, "From", "") & "/" & AppState.DBMail.GetIMAPFolderName(arName(i)), "")
                                    .Tag = CStr(j)

                                    ' Makes sure sub-item 1 exists and is blank. Its Tag "0" later
                                    ' becomes Status 0, which marks a receive row.
                                    If .SubItems.Count > 1 Then
                                        .SubItems(1).Text = ""
                                    Else
                                        .SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ""))
                                    End If

                                    .SubItems(1).Tag = CStr(0)
                                End With
                            End If
                        Next
                    End If
                Else
                    If bReceive Then
                        ' Other account types get a single row keyed by the lowercase address
                        ' alone, which routes them to ReceivePop3.
                        With lvAccounts.Items.Add(LCase(AppState.GetProfileString("MailAccount" & j, "Mail", "")), ResourceStrings.GetText(32058) & " " & AppState.GetProfileString("MailAccount" & j, "From", ""), "")
                            .Tag = CStr(j)

                            If .SubItems.Count > 1 Then
                                .SubItems(1).Text = ""
                            Else
                                .SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ""))
                            End If

                            .SubItems(1).Tag = CStr(0)
                        End With
                    End If
                End If

                ' GetFile returns the comma-separated outbox ROWIDs whose sender matches this
                ' account and adds their sizes to nSize. A "C_" row is added only when at least
                ' one message matched.
                If bUpdate Then
                    Dim nSize As Integer
                    Dim SFile As String = ""

                    nSize = 0

                    SFile = GetFile(LCase(AppState.GetProfileString("MailAccount" & j, "Mail", "")), nSize)

                    If SFile = "" Then
                    Else
                        With lvAccounts.Items.Add("C_" & j, ResourceStrings.GetText(32050) & " " & AppState.GetProfileString("MailAccount" & j, "From", ""), "")
                            .Tag = SFile

                            If .SubItems.Count > 1 Then
                                .SubItems(1).Text = ""
                            Else
                                .SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ""))
                            End If

                            .SubItems(1).Tag = CStr(nSize)
                        End With
                    End If
                End If
            End If
        Loop

        AppState.InitLVSort(lvAccounts)

        ' Each frmShowFolders item text is mapped to a code; for example, text equal to resource
        ' 33105 gives 2. Text that matches no case keeps the previous item's code, or 0 for the
        ' first item.
        If SyncMode <> 0 Then
            bWaitAllMail = My.MyApplication.FormInstances.frmShowFolders.bWaitAllMail

            mAccountChk.Clear()
            Dim sp, sb_WD, se_FD, rl_AL, tl_SC As String
            sp = ResourceStrings.GetText(33104)
            sb_WD = ResourceStrings.GetText(33105)
            rl_AL = ResourceStrings.GetText(33106)
            se_FD = ResourceStrings.GetText(33107)
            tl_SC = ResourceStrings.GetText(10238)
            For j = 0 To My.MyApplication.FormInstances.frmShowFolders.lvItems.Items.Count - 1
                Dim sLV As String
                sLV = My.MyApplication.FormInstances.frmShowFolders.lvItems.Items(j).Text
                Select Case sLV
                    Case sb_WD
                        ipg = 2
                    Case rl_AL
                        ipg = 4
                    Case sp
                        ipg = 1
                    Case se_FD
                        ipg = 3
                    Case tl_SC
                        ipg = 5
                End Select

                ' A duplicate Name makes Add raise an error. On Error Resume Next skips it, so the
                ' first entry for that Name is kept.
                mAccountChk.Add(ipg, My.MyApplication.FormInstances.frmShowFolders.lvItems.Items(j).Name, Nothing, Nothing)
            Next j
            _ribbonHidden = True
        End If

        ' Row order here sets processing order in Start_Thread. For outbox rows, AccountId is
        ' taken from nAccount after GetAccountPointer is called with the "C_" row name.
        ReDim maAccounts(lvAccounts.Items.Count - 1)
        For j = 0 To lvAccounts.Items.Count - 1
            maAccounts(j).MailList = lvAccounts.Items(j).Name
            maAccounts(j).Status = CInt(lvAccounts.Items(j).SubItems(1).Tag)
            If maAccounts(j).Status = 0 Then
                maAccounts(j).AccountId = CInt(lvAccounts.Items(j).Tag)
            Else
                maAccounts(j).Detail = CStr(lvAccounts.Items(j).Tag)

                AppState.GetAccountPointer(lvAccounts.Items(j).Name, nAccount)
                maAccounts(j).AccountId = nAccount
            End If
        Next j

        ' With no rows there is nothing to do. Otherwise SyncMode is passed as the thread start
        ' argument, and the thread runs at BelowNormal priority so the UI stays responsive.
        If lvAccounts.Items.Count = 0 Then
            Me.Close()
        Else
            oThread = New Threading.Thread(AddressOf Start_Thread)

            oThread.Priority = Threading.ThreadPriority.BelowNormal
            oThread.Start(SyncMode)
        End If
    End Sub

    ''' <summary>
    ''' Tries a plain login first. On failure, it tries each authentication method the server
    ''' reports and returns True at the first success. If all fail, it shows the original error,
    ''' unless that error came from a thread abort, and returns False.
    ''' </summary>
    Private Function Login(ByVal obj As Object, ByVal name As String, ByVal password As String) As Boolean
        Try
            obj.Login(name, password)
            Return True
        Catch ex As Exception
            Dim loginMethods As Rebex.Net.ImapAuthentication() = obj.GetSupportedAuthenticationMethods()
            For i As Integer = 0 To UBound(loginMethods)
                Try
                    obj.Login(name, password, loginMethods(i))
                    Return True
                Catch

                End Try
            Next i

            If ex.ToString.IndexOf("ThreadAbortException") < 0 Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Builds header rows in two passes over mtaItem from the last index down: one counts to size
    ''' saList, one fills it. SyncMode 1 takes up to nReceived items, other modes take Selected
    ''' items, and both skip UIDs already keyed in lvItems.
    ''' </summary>
    Private Sub GetHeaderByPage_f(ByVal SyncMode As Integer, ByVal nReceived As Integer)
        My.MyApplication.FormInstances.frmShowFolders.lvItems.ClearItems()

        Dim cTemp As New Collection
        Dim l_UID As New System.Text.StringBuilder
        Dim saList() As ListViewItem

        With My.MyApplication.FormInstances.frmShowFolders.lvItems.Items
            Dim n As Integer

            For i As Integer = UBound(mtaItem) To 0 Step -1
                Dim ok As Boolean
                If SyncMode = 1 Then
                    If n >= nReceived Then ok = False Else ok = True
                Else
                    ok = mtaItem(i).Selected
                End If
                If ok Then
                    ok = Not .ContainsKey("U" & mtaItem(i).Uid)
                End If
                If ok Then
                    n += 1
                End If
            Next i

            ' When nothing qualifies, n is 0 and saList becomes an empty array, so AddRange below
            ' adds nothing.
            ReDim saList(n - 1)

            n = 0
            For i As Integer = UBound(mtaItem) To 0 Step -1
                Dim ok As Boolean
                If SyncMode = 1 Then
                    If n >= nReceived Then ok = False Else ok = True
                Else
                    ok = mtaItem(i).Selected
                End If
                If ok Then
                    ok = Not .ContainsKey("U" & mtaItem(i).Uid)
                End If
                If ok Then
                    Dim a As New ListViewItem
                    a.Name = "U" & mtaItem(i).Uid

                    ' UIDs in cNonReadUID are shown grey and collected for the database lookup.
                    ' Single quotes are doubled so each UID is valid inside an SQL string literal.
                    If cNonReadUID.Contains(mtaItem(i).Uid) Then
                        a.Text = ResourceStrings.GetText(33107)
                        a.ForeColor = ColorTranslator.FromOle(&H808080)
                        a.ImageKey = "MAIL"

                        If l_UID.Length = 0 Then
                            l_UID.Append(Replace(mtaItem(i).Uid, "'", "''"))
                        Else
                            l_UID.Append("," & Replace(mtaItem(i).Uid, "'", "''"))
                        End If
                    Else
                        a.Text = ResourceStrings.GetText(IIf(mbHasFlag, 33105, 33106))
                        a.ImageKey = "_MAIL"
                    End If

                    a.SubItems.Add("")
                    a.SubItems.Add("")
                    a.SubItems.Add("")
                    a.SubItems.Add(mtaItem(i).Size)
                    ' The Tag keeps the numeric size alongside the displayed text.
                    a.SubItems(4).Tag = mtaItem(i).Size
                    saList(n) = a

                    ' Maps the row key to its saList index, so query results can be matched back
                    ' to their rows.
                    cTemp.Add(n, "U" & mtaItem(i).Uid)

                    n += 1
                End If
            Next i
        End With

        Dim sUID As String = l_UID.ToString

        If sUID = "" Then GoTo H_Quit
        ' Turns the list into quoted IN members; for example, "a,b" becomes "a','b", which inside
        ' the quotes below gives ('a','b').
        sUID = Replace(sUID, ",", "','")

        Dim re As String = AppState.DBMail.Query("select UID,MailFrom,Subject,Received from main where UID in ('" & sUID & "')")

        If re = "" Then GoTo H_Quit

        ' Rows are separated by vbNullChar and fields by Chr(1), in the order UID, MailFrom,
        ' Subject, Received, matching the select list.
        Dim three() As String = Split(re, vbNullChar)
        Dim sa() As String
        Dim k As Integer
        Dim nIndex As Integer
        For k = 0 To three.Length - 1
            sa = Split(three(k), Chr(1))
            nIndex = cTemp("U" & sa(0))
            With saList(nIndex)
                .SubItems(1).Text = sa(1)
                .SubItems(2).Text = sa(2)
                .SubItems(3).Text = sa(3)
                .SubItems(3).Tag = AppState.xSynDatetime(sa(3))
            End With
        Next
' Reached on every path, so the built rows are always added, followed by the after-page
' notification and a sort.
H_Quit:

        My.MyApplication.FormInstances.frmShowFolders.lvItems.Items.AddRange(saList)
        My.MyApplication.FormInstances.frmShowFolders.OnAfterGetHeaderByPage()
        My.MyApplication.FormInstances.frmShowFolders.lvItems.SortItem()
    End Sub

    ''' <summary>
    ''' An empty stream marks the current row as failed. Otherwise the header is posted with code 1,
    ''' the method waits until the UI clears mbNextItem, and then sets mbCancel, which makes later
    ''' SetErrorStatus calls return immediately.
    ''' </summary>
    Private Sub WriteMIMEHeader(ByVal Data As System.IO.MemoryStream, ByVal sInfo As String)
        If AppState.bExitLoop Then Exit Sub

        Dim sa() As String
        If Data.Length = 0 Then
            bHasErrorExit = True
            sa = New String() {2, mnCurrntFolder, "ERROR", ResourceStrings.GetText(32024)}
            Me.Invoke(UpdateStatus_f, New Object() {0, sa})
        Else
            mbNextItem = True

            sa = New String() {1, 0, sInfo, ""}
            Me.Invoke(UpdateStatus_f, New Object() {0, sa})

            While mbNextItem
                Application.DoEvents()
            End While
            mbCancel = True
        End If
    End Sub

    ''' <summary>
    ''' Changes lvAccounts and pbMail directly, then also posts a code 2 "ERROR" status for the
    ''' current row through Invoke.
    ''' </summary>
    Private Sub SetErrorStatus()
        If mbCancel Then Exit Sub
        Dim sa() As String
        With lvAccounts.Items(mnCurrntFolder).SubItems(1)
            .Text = ResourceStrings.GetText(32024)
        End With
        pbMail.Value = 100

        bHasErrorExit = True
        sa = New String() {2, mnCurrntFolder, "ERROR", ResourceStrings.GetText(32024)}

        Me.Invoke(UpdateStatus_f, New Object() {0, sa})
    End Sub

    ''' <summary>
    ''' Receives one IMAP folder row. MailList splits into the address and the folder name. A Sync
    ''' value other than 2 downloads each listed message; a value of 2 only synchronizes without
    ''' downloading.
    ''' </summary>
    Private Sub UIDL(ByVal nAccount As Integer)
        bHasErrorExit = False
        bLogin = False

        Call OnReturnProgress(ResourceStrings.GetFormatText(32030, AppState.GetProfileString("MailAccount" & nAccount, "POP3", ""), "", ""), "")
        If AppState.bExitLoop Then Exit Sub

        Dim l As Long
        Dim s() As String = Split(maAccounts(mnCurrntFolder).MailList, ",")

        If AppState.GetProfileString("MailAccount" & nAccount, "Sync" & s(1), 1) <> 2 Then
            mnTargetFolder = AppState.DBServer.GetIMAPFolderPointer(s(1), msFolderPath, nAccount)

            ' The folder name is copied now because s is overwritten below by the entry list.
            Dim sFolder As String = s(1)
            If Not cIMAPHeader.SyncMessages(sFolder, maAccounts(mnCurrntFolder).AccountId, mnTargetFolder, True) Then
                bHasErrorExit = True
            End If

            ' Entries come in tab-separated groups of four. Field 0 is a size summed into
            ' mlAllSize, field 1 is passed to Insert, and fields 2 and 3 go into the code 1
            ' status.
            Dim re As String = cIMAPHeader.GetEntries()
            If re <> "" Then
                s = Split(re, vbTab)
                For l = 0 To UBound(s) Step 4
                    mlAllSize = mlAllSize + Val(s(l))
                Next l

                Me.Invoke(UpdateStatus_f, New Object() {0, New String() {""}})

                ' Walks the groups from last to first. With three groups, s has 12 fields, l runs
                ' 8, 4, 0, and the progress counter reads 3, 2, 1 of 3.
                For l = s.Length - 4 To 0 Step -4
                    If AppState.bExitLoop Then Exit Sub

                    Call OnReturnProgress(ResourceStrings.GetFormatText(32054, l / 4 + 1, (UBound(s) + 1) / 4 & ", " & FormatSize(s(l)) & "/" & FormatSize(mlAllSize), ""), "")

                    cIMAPHeader.Insert(s(l + 1), mlAllSize, sFolder, nAccount, Nothing, 0)
                    ' Only a message that returned a data stream is handed to the UI, and the
                    ' worker then waits on the mbNextItem handshake.
                    If Not cIMAPHeader.GetDataStream() Is Nothing Then
                        mdBytes = cIMAPHeader.GetDataStream()
                        mbNextItem = True
                        Me.Invoke(UpdateStatus_f, New Object() {0, New String() {1, s(l + 2), s(l + 1), s(l + 3)}})

                        While mbNextItem
                            Application.DoEvents()
                        End While
                    End If
                Next l
            End If
        Else
            Call OnReturnProgress(ResourceStrings.GetText(32311), "")
            If Not cIMAPHeader.SyncMessages(s(1), maAccounts(mnCurrntFolder).AccountId, AppState.DBServer.GetIMAPFolderPointer(s(1), msFolderPath, nAccount), False) Then
                bHasErrorExit = True
            End If
        End If

        If AppState.bExitLoop Then Exit Sub
        Call OnReturnProgress(ResourceStrings.GetText(32039), "")
    End Sub

    ''' <summary>
    ''' Sizes above 1,000,000 are shown in millions with two decimals, and smaller sizes in
    ''' truncated thousands. For example, 1,500,000 gives "1.50 M", exactly 1,000,000 gives "1000
    ''' K", and 999 gives "0 K", which is raised to "1 K".
    ''' </summary>
    Private Function FormatSize(ByVal l As Long) As String
        If l > 1000000 Then
            FormatSize = VB6.Format(l / 1000000, "0.00") & " M"
        Else
            FormatSize = Int(l / 1000) & " K"
            If FormatSize = "0 K" Then FormatSize = "1 K"
        End If
    End Function

    ''' <summary>
    ''' First posts progress as nProcessedSize / nTotalSize * 100, so 250 of 1000 gives 25. It then
    ''' decodes the bytes with the system default encoding and posts them with code 3 and nTmp.
    ''' </summary>
    Private Sub ParseMIMEHeader_f(ByVal Data As System.IO.MemoryStream, ByVal nTmp As Integer)
        Dim saChildren(0) As String

        saChildren(0) = ""
        Me.Invoke(UpdateStatus_f, New Object() {CInt(nProcessedSize / nTotalSize * 100), saChildren})

        Dim s As String
        Dim by(Data.Length - 1) As Byte
        by = Data.ToArray
        s = System.Text.Encoding.Default.GetString(by)

        Dim sa(2) As String
        sa(0) = 3
        sa(1) = s
        sa(2) = nTmp

        Me.Invoke(UpdateStatus_f, New Object() {0, sa})
    End Sub

    ''' <summary>
    ''' Does nothing for form-driven syncs or before a login. Otherwise it sends the tab-joined UIDs
    ''' of unselected items for mnFolderPointer to NONDELETEMAIL.
    ''' </summary>
    Private Sub GetNonDeleteMIMEHeader_f()
        If mbSyncByFrm Then Exit Sub

        If bLogin Then
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To UBound(mtaItem)
                If Not mtaItem(i).Selected Then
                    If sb.Length <> 0 Then sb.Append(vbTab)
                    sb.Append(mtaItem(i).Uid)
                End If
            Next

            If sb.Length <> 0 Then
                AppState.DBServer.NONDELETEMAIL(mnFolderPointer, sb.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects outbox mail whose parsed sender matches Mail under Like. It returns comma-joined
    ''' ROWIDs and adds their sizes to the caller's nSize. When nothing matches it returns Nothing,
    ''' which compares equal to "" in VB.
    ''' </summary>
    Private Function GetFile(ByVal Mail As String, ByRef nSize As Integer) As String
        Mail = LCase(Mail)

        Dim re As String = AppState.DBMail.Query("select ROWID,MailFrom,Size from [main] where Parent='" & AppState.DBMail.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Outbox) & "'")
        Dim sFile As String
        If re <> "" Then
            Dim sb As Object
            Dim sa As Object = Split(re, vbNullChar)
            Dim i As Short
            For i = 0 To UBound(sa)
                sb = Split(sa(i), Chr(1))
                If LCase(AppState.DBMail.GetSenderInfo(sb(1), 1, ";")) Like Mail Then
                    If sFile = "" Then
                    Else
                        sFile = sFile & ","
                    End If
                    sFile = sFile & sb(0)
                    nSize = nSize + sb(2)
                End If
            Next i
        End If
        Return sFile
    End Function

    Private Function SendItem(ByVal AccountId As Integer) As Boolean
        ' The query returns Creator and Size joined by Chr(1).
        Dim re As String = AppState.DBMail.Query("select Creator,Size from main where rowid=" & mnSendItemId)
        Dim sa() As String = Split(re, Chr(1))
        Dim sCreator As String = sa(0)
        Dim nSize As Integer = CInt(sa(1))

        ' Sends only mail created by this application title, or by one with a lower version value
        ' than the current title.
        If AppState.AppTitle = sCreator OrElse AppState.GetVersionValue(AppState.AppTitle) > AppState.GetVersionValue(sCreator) Then
            Dim oStream As System.IO.Stream = New System.IO.MemoryStream(AppState.DBMail.GetBody(mnSendItemId))
            With SMTPS
                Try
                    .Send(oStream)
                Catch ex As Exception
                    ' On a send error the message is shown, mbSendError is set, and False is
                    ' returned without moving the item.
                    MsgBox(ex.Message)
                    mbSendError = True
                    SendItem = False
                    Exit Function
                End Try
            End With
            oStream.Dispose()

            ' After a send, unless an exit was requested, the size is added to mnSendSize and the
            ' row is moved to Sent Items as read with a fresh MODIFYTIME. Skipped or interrupted
            ' items return the default False.
            If Not AppState.bExitLoop Then
                mnSendSize = mnSendSize + nSize
                AppState.DBMail.Execute("update [Main] set Parent=" & AppState.DBMail.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.SentItems) & ",UnRead=0,MODIFYTIME='" & VB6.Format(Now, "YYYY-MM-DD HH:NN:SS") & "' where ROWID=" & mnSendItemId, False)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds a ";"-separated address list as a comma-separated one. A part whose "&lt;" comes
    ''' before "&gt;" becomes name plus bracketed part, with parentheses replaced by spaces, so
    ''' "Team (Ops) &lt;box&gt;" gives "Team  Ops  &lt;box&gt;". A part with no "&lt;" is kept as
    ''' is, and one with "&lt;" but no later "&gt;" is dropped.
    ''' </summary>
    Private Function ParseAddress(ByVal sAddress As String) As String
        Dim sa As Object, i As Short

        sa = Split(sAddress, ";")
        For i = 0 To UBound(sa)
            Dim nStart As Short = InStr(sa(i), "<")
            If nStart <> 0 Then
                Dim nEnd As Short = InStr(sa(i), ">")
                If nEnd > nStart Then
                    Dim a As String = Trim(Strings.Left(sa(i), nStart - 1))
                    Dim b As String = Trim(Mid(sa(i), nStart, nEnd - nStart + 1))
                    a = Replace(a, "(", " ")
                    a = Replace(a, ")", " ")

                    AppState.xMerge(ParseAddress, a & " " & b, ",", False)
                End If
            Else
                AppState.xMerge(ParseAddress, sa(i), ",", False)
            End If
        Next i
    End Function

    ''' <summary>
    ''' Forwards cIMAPHeader progress to the UI thread with the same status code and message array.
    ''' </summary>
    Private Sub OnReturnProgress_f(ByVal nStatus As Short, ByVal bFunctionCode As Short, ByVal sMessage() As String) Handles cIMAPHeader.Progress
        Me.Invoke(UpdateStatus_f, New Object() {nStatus, sMessage})
    End Sub

    Private Sub cmdHide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHide.Click
        ' When bVeryUseful is False the form closes and clears the atomic flag. Otherwise it only
        ' hides while cmdStop is enabled, and closes once stopping is no longer possible.
        If AppState.bVeryUseful = False Then
            Me.Close()
            AppState.SetAtomicFlag(False)
        Else
            If cmdStop.Enabled Then
                Me.Hide()
            Else
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets other code stop a run through the same path as the Stop button, with no sender or event
    ''' data.
    ''' </summary>
    Public Sub RequestStop()
        cmdStop_Click(Nothing, Nothing)
    End Sub

    Private Sub SendReceiveForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)
    End Sub

    ''' <summary>
    ''' Opens the "receive" transaction that FormClosed commits. It also resets the progress bar to
    ''' the 0 to 100 range and binds UpdateStatus_f, which every later Invoke call depends on.
    ''' </summary>
    Private Sub pBeginTansUpdateMail()
        AppState.DBMail.BeginTransaction("receive")
        AppState.DBServer.ResetCache()
        pbMail.Value = 0
        pbMail.Maximum = 100
        AppState.bExitLoop = False

        UpdateStatus_f = AddressOf UpdateStatus

        If CBool(AppState.GetProfileString("Mail", "UseProxy", 0)) Then
            Dim prox As New Rebex.Net.Proxy
            ' The stored proxy type is offset by 1 before it is assigned. The same proxy object is
            ' shared by the POP3, SMTP and IMAP clients.
            prox.ProxyType = AppState.GetProfileString("Mail", "ProxyType", 0) + 1
            prox.Host = AppState.GetProfileString("Mail", "ProxyServer", "")
            prox.Port = AppState.GetProfileString("Mail", "ProxyPort", "1080")
            prox.UserName = AppState.GetProfileString("Mail", "ProxyUser", "")
            prox.Password = AppState.GetProfileString("Mail", "ProxyPassword", "")
            POPS.Proxy = prox

            SMTPS.Proxy = prox

            IMAPS.Proxy = prox
        End If

        chkShow.CheckState = CShort(AppState.GetProfileString("Mail", "NotShowError", 0))

        ' A new sync object is created for each run; because the field is WithEvents, its Progress
        ' handler is rewired automatically.
        cIMAPHeader = New ImapMailSync
    End Sub

    Private Sub SendReceiveForm_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' While a run can still be stopped, a close with CloseReason.None is cancelled and turned
        ' into the Hide button's logic.
        If cmdStop.Enabled And UnloadMode = System.Windows.Forms.CloseReason.None Then
            Cancel = True
            cmdHide_Click(cmdHide, New System.EventArgs())
        ElseIf _closeAfterStop Then
            _closeAfterStop = False
            pbMail.Value = 0
            ReceiveMail("*", True)
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Cleans up after a run: aborts the IMAP client and the worker thread, and refreshes main form
    ''' and folder form state. It then saves the error-display setting, commits the "receive"
    ''' transaction, and releases the IsBusy and atomic flags.
    ''' </summary>
    Private Sub SendReceiveForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _isReceiving = False
        IMAPS.Abort()
        IMAPS.Disconnect()
        If Not oThread Is Nothing Then If oThread.IsAlive Then oThread.Abort()

        If AppState.bVeryUseful Then
            Dim bHas As Boolean
            For i As Integer = 0 To UBound(maAccounts)
                ' LastUpdate is refreshed only if the run contained at least one receive row, that
                ' is, one with Status 0.
                If maAccounts(i).Status = 0 Then
                    bHas = True
                    Exit For
                End If
            Next

            If bHas Then
                My.MyApplication.FormInstances.MainForm.LastUpdate = Now
            End If
            My.MyApplication.FormInstances.MainForm.cMnFolder.Visible = False
        End If

        If _ribbonHidden Then
            My.MyApplication.FormInstances.frmShowFolders.tlMailOption.Visible = False
        End If

        If mbSyncByFrm AndAlso My.MyApplication.FormInstances.frmShowFolders.lvItems.Items.Count <> 0 Then
            My.MyApplication.FormInstances.frmShowFolders.DoShowLogItem(True)
        End If

        AppState.PutProfileString("Mail", "NotShowError", chkShow.CheckState)

        AppState.DBMail.Commit("receive")
        WinPIM16.DBMail.IsBusy = False

        AppState.ResetAtomicFlag()
    End Sub

    ''' <summary>
    ''' Imports mdBytes into a mail item. A two-part MailList means an IMAP folder row: the item
    ''' goes to mnTargetFolder and takes its state from sFlags. Otherwise it goes to Inbox or Junk.
    ''' A nonzero nPointer updates an existing item; 0 adds a new one.
    ''' </summary>
    Private Function SaveMail(Optional ByVal nPointer As Integer = 0, Optional ByVal sUID As String = "", Optional ByVal sFlags As String = "") As Boolean
        Dim sBody As String
        Dim oItem As New WinPIM16.DBMail.Item
        If nPointer <> 0 Then
            oItem.SetPointer(nPointer)
        End If

        Dim saPath As Object = Split(maAccounts(mnCurrntFolder).MailList, ",")
        Dim byData() As Byte = mdBytes.ToArray()
        AppState.DBMail.ImportMailBody(oItem, byData, UBound(saPath) = 1, sBody)

        ' Errors from here on jump to L0 and return False; errors before this point reach the
        ' caller.
        On Error GoTo L0

        Dim nFlag As Integer
        Dim oCRC As New WinPIM16.CRC
        If UBound(saPath) <> 1 Then
            If Not AppState.DBServer.IsJunkMail(CStr(oItem.GetField(WinPIM16.DBMail.EMailFields.MailFrom)), oItem.GetField(WinPIM16.DBMail.EMailFields.MailFrom) & oItem.GetField(WinPIM16.DBMail.EMailFields.Subject) & sBody & vbTab & oItem.GetField(WinPIM16.DBMail.EMailFields.MailTo)) Then
                oItem.Parent = AppState.DBMail.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Inbox)
            Else
                oItem.Parent = AppState.DBMail.GetMailFolderPointer(WinPIM16.DBMail.MailFolder.Junk)
            End If
        Else
            oItem.Parent = mnTargetFolder
        End If

        ' The CRC is computed over the account address (the first MailList part) encoded as UTF-16
        ' bytes.
        Dim byKey() As Byte = System.Text.Encoding.Unicode.GetBytes(saPath(0))
        oCRC.CalculateBytes(byKey)
        oItem.SetField(WinPIM16.DBMail.EMailFields.CRC, oCRC.Value)

        If UBound(saPath) = 1 Then
            ' Without "Seen" the item stays unread. "Answered" sets bit 0 of Status, and Flags
            ' gets bit 3 set and bit 2 cleared.
            If InStr(sFlags, "Seen") = 0 Then
                oItem.SetField(WinPIM16.DBMail.EMailFields.UnRead, 1)
            Else
                oItem.SetField(WinPIM16.DBMail.EMailFields.UnRead, 0)
            End If

            If InStr(sFlags, "Answered") <> 0 Then
                nFlag = CInt(oItem.GetField(WinPIM16.DBMail.EMailFields.Status))
                AppState.SetBit(nFlag, 0)
                oItem.SetField(WinPIM16.DBMail.EMailFields.Status, nFlag)
            End If

            nFlag = Val(oItem.GetField(WinPIM16.DBMail.EMailFields.Flags))
            AppState.SetBit(nFlag, 3)
            AppState.ClearBit(nFlag, 2)
            oItem.SetField(WinPIM16.DBMail.EMailFields.Flags, nFlag)
        Else
            oItem.SetField(WinPIM16.DBMail.EMailFields.UnRead, 1)
        End If

        oItem.SetField(WinPIM16.DBMail.EMailFields.UID, sUID)

        If nPointer <> 0 Then
            oItem.Save(sBody, byData, False)
        Else
            AppState.DBServer.AddNewMail(oItem, sBody, byData)
        End If
        Return True
L0:
    End Function

    ''' <summary>
    ''' Posts code 4 with a message and detail for the current row.
    ''' </summary>
    Private Sub OnReturnProgress(ByRef sMessage As String, Optional ByVal sDetail As String = "")
        Dim sMail() As String = {4, sMessage, sDetail}

        Me.Invoke(UpdateStatus_f, New Object() {0, sMail})
    End Sub

    ''' <summary>
    ''' Both the POP3 and SMTP handlers keep the latest server response line in the same field.
    ''' </summary>
    Private Sub POPS_ResponseRead(ByVal sender As Object, ByVal e As Rebex.Net.Pop3ResponseReadEventArgs) Handles POPS.ResponseRead
        mCurrent_Mail_POP3 = e.Response
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. On Error Resume Next lets a failing account call continue, and
    ''' the failure is then detected through Err.Number.
    ''' </summary>
    Private Sub Start_Thread(ByVal SyncMode As Integer)
        On Error Resume Next

        Dim i As Short
        Dim sa() As String
        For i = 0 To UBound(maAccounts)
            If AppState.bExitLoop Then Exit Sub
            mnCurrntFolder = i
            mlDoneSize = 0
            mlAllSize = 0

            ' Code 2 with the row index marks this row as the current target before work starts.
            sa = New String() {2, mnCurrntFolder, "TARGET", ""}
            Me.Invoke(UpdateStatus_f, New Object() {0, sa})

            If maAccounts(i).Status > 0 Then
                SendAccountMail(maAccounts(i).AccountId)
            Else
                Err.Clear()
                If InStr(maAccounts(i).MailList, ",") = 0 Then
                    ReceivePop3(maAccounts(i).AccountId, SyncMode)
                Else
                    UIDL(maAccounts(i).AccountId)
                End If
                ' A row is reported as ERROR on a raised error or bHasErrorExit. Otherwise it is
                ' DONE, unless an exit was requested, in which case the TARGET array is posted
                ' again unchanged.
                If Err.Number <> 0 Then bHasErrorExit = True

                If bHasErrorExit Then
                    sa(2) = "ERROR"
                ElseIf Not AppState.bExitLoop Then
                    sa(2) = "DONE"
                    sa(3) = ResourceStrings.GetText(32049)
                End If

                Me.Invoke(UpdateStatus_f, New Object() {0, sa})
            End If
        Next i
    End Sub

    Private Sub SMTPS_ResponseRead(ByVal sender As Object, ByVal e As Rebex.Net.SmtpResponseReadEventArgs) Handles SMTPS.ResponseRead
        mCurrent_Mail_POP3 = e.Response
    End Sub

    ''' <summary>
    ''' Applies the list sort setup again once the form is visible.
    ''' </summary>
    Private Sub SendReceiveForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        AppState.InitLVSort(lvAccounts)
    End Sub
End Class
End Namespace

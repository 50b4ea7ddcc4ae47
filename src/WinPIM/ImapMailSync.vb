Imports System.Text
Imports System.IO
Imports Rebex.Net
Imports Rebex.Mime
Imports WinPIM15

Namespace WinPIM
Class ImapMailSync

    ''' <summary>
    ''' The single Rebex client that every method shares, so its login and selected folder carry
    ''' over from one call to the next; each public method re-checks them through EnsureConnected,
    ''' and WithEvents lets IMAPS_TransferProgress receive its transfer events.
    ''' </summary>
    Private WithEvents IMAPS As New Imap
    ''' <summary>
    ''' Raw result of the local query in SyncMessages: records are separated by NUL and fields by
    ''' Chr(1), in the order ROWID, UID, Status, UnRead, TaskTag, Folder.
    ''' </summary>
    Private sIDs_Local As String
    ''' <summary>
    ''' Local UIDs wrapped in tabs ("\t5\t7\t") so that a whole UID can be matched as tab+UID+tab;
    ''' after a sync it holds only the UIDs the server no longer lists.
    ''' </summary>
    Private sUniqueIDs_Local As String
    Private sUniqueIDs_Server As String
    ''' <summary>
    ''' Tab-joined UIDs of every server message seen in the current sync, built by ImapItem_to_PIM.
    ''' </summary>
    Private sbServerUIDs As StringBuilder
    Private lSaveFolderID As Integer
    Private iIMAP_FilterCount As Short
    Private bDock_HdrCached As Boolean
    ''' <summary>
    ''' Text returned by GetEntries: tab-separated groups of four values (length, UID, local ROWID
    ''' or "0" for a message not stored locally, flags).
    ''' </summary>
    Private sbHdrCached As StringBuilder
    Private lDock_HdrCurrent As Integer
    ''' <summary>
    ''' Byte total for the whole download run; together with lDock_MsgStart (bytes already done) it
    ''' is the denominator of the transfer percent.
    ''' </summary>
    Private lDock_MsgSize As Long
    Private lDock_MsgStart As Long
    Private bDock_MsgData() As Byte
    Private msDock_MsgData As MemoryStream
    Private sDock_MsgData As String
    Private iStartLength As Integer
    Private lAccountID As Integer
    Private bLimitedList As Boolean
    Private bCancel As Boolean
    Private bExiting As Boolean
    Private sSR_SenderName As String
    Private lDock_HdrCountTotal As Integer
    Public Event Progress As SyncProgressHandler
    Private sParentFolder As String
    Private iLastReport As Short
    Private bExited As Boolean
    ''' <summary>
    ''' Account index set by each public method before it calls EnsureConnected, which resolves it
    ''' to the account ID.
    ''' </summary>
    Private lIMAP_iAccount_Last As Integer
    ''' <summary>
    ''' Account ID the session is logged into; EnsureConnected compares it with the resolved ID, and
    ''' SaveMessage writes it into each stored message.
    ''' </summary>
    Private sIMAP_Account As String
    Private bgw As System.ComponentModel.BackgroundWorker
    Private imiCurrent As ImapMessageInfo
    ''' <summary>
    ''' Handshake flag: ImapHDR_Load sets it and pumps window messages until SaveMessage clears it,
    ''' so only one message is in hand at a time.
    ''' </summary>
    Private bImapMsgIn_Proccess As Boolean
    Private Const STATUS_DELETED As Integer = 7
    Private Const STATUS_READING As Integer = 9

    ''' <summary>
    ''' The next EnsureConnected compares this value with the resolved account ID, so a value that
    ''' differs forces a disconnect and a fresh login.
    ''' </summary>
    Public Sub SetAccount(ByVal sAccount As String)
        sIMAP_Account = sAccount
    End Sub


    ''' <summary>
    ''' EnsureConnected is called with no folder, so any selected folder is unselected before the
    ''' delete; the result reflects only errors raised while On Error Resume Next is active.
    ''' </summary>
    Public Function DeleteFolder(ByVal sFolderKey As String, ByVal iParentKey As Short) As Boolean
        lIMAP_iAccount_Last = iParentKey

        On Error Resume Next
        EnsureConnected()

        IMAPS.DeleteFolder(sFolderKey)

        Return (Err.Number = 0)

    End Function


    ''' <summary>
    ''' sUniqList is a comma-separated UID list; an error from building the set or from setting the
    ''' flags is shown in a message box rather than returned.
    ''' </summary>
    Public Sub SetMessageFlags(ByVal sSockFolder As String, ByVal sUniqList As String, ByVal iAction As ImapFlagAction, ByVal lFlags As ImapMessageFlags _
     , ByVal iParentKey As Short)
        lIMAP_iAccount_Last = iParentKey
        On Error Resume Next
        If Not EnsureConnected(sSockFolder) Then Exit Sub

        ' Cleared so that the check below sees only errors from these two steps and not from the
        ' connection step.
        Err.Clear()
        Dim s1 As ImapMessageSet = IMAP_Messages(sUniqList)
        IMAPS.SetMessageFlags(s1, iAction, lFlags)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
        End If
    End Sub


    Public Sub MoveMessages(ByVal sUniqList As String, ByVal sSockFolder As String, ByVal iParentKey As Short)
        ' Takes the messages off the server folder: flagged deleted, then purged. The caller keeps
        ' them in the local Deleted folder.
        lIMAP_iAccount_Last = iParentKey
        On Error Resume Next
        If Not EnsureConnected(sSockFolder) Then Exit Sub

        IMAPS.SetMessageFlags(IMAP_Messages(sUniqList), ImapFlagAction.Add, ImapMessageFlags.Deleted)
        IMAPS.Purge()
    End Sub


    Public Sub CopyMessages(ByVal sUniqList As String, ByVal sSockFolder As String, ByVal sTargetFolder As String, ByVal iParentKey As Short)
        ' Copies the messages to the target server folder, then takes them off the source folder
        ' (the callers delete their local rows). A failed copy leaves the source as it was.
        lIMAP_iAccount_Last = iParentKey
        On Error Resume Next
        If Not EnsureConnected(sSockFolder) Then Exit Sub

        Err.Clear()
        IMAPS.CopyMessage(IMAP_Messages(sUniqList), sTargetFolder)
        If Err.Number <> 0 Then Exit Sub
        IMAPS.SetMessageFlags(IMAP_Messages(sUniqList), ImapFlagAction.Add, ImapMessageFlags.Deleted)
        IMAPS.Purge()
    End Sub


    Public Sub DownloadMessage(ByVal sUID As String, ByVal lTotalSize As Long, ByVal sFolder As String, ByVal iParentKey As Short, ByVal worker As System.ComponentModel.BackgroundWorker, ByVal lStart As Long)
        ' Fetches one message into the stream that GetDataStream returns (Nothing when it fails).
        ' Progress counts the bytes of the whole run against lTotalSize.
        lIMAP_iAccount_Last = iParentKey
        msDock_MsgData = Nothing
        On Error Resume Next
        If Not EnsureConnected(sFolder) Then Exit Sub

        ' Both values and the worker are read by IMAPS_TransferProgress while GetMessage runs, so
        ' they must be set before the call.
        lDock_MsgSize = lTotalSize
        lDock_MsgStart = lStart
        bgw = worker
        Err.Clear()
        Dim ms As New MemoryStream
        IMAPS.GetMessage(sUID, ms)
        If Err.Number <> 0 Then Exit Sub
        ' Rewound so that the reader of GetDataStream starts at the first byte.
        ms.Position = 0
        msDock_MsgData = ms
    End Sub


    Public Function CreateFolder(ByVal sFolderKey As String, ByVal iParentKey As Short) As Boolean
        lIMAP_iAccount_Last = iParentKey

        On Error Resume Next
        EnsureConnected()

        IMAPS.CreateFolder(sFolderKey)

        CreateFolder = (Err.Number = 0)

    End Function

    ''' <summary>
    ''' Splits on commas only; "10,11" gives a set of two UIDs, and the UIDs are passed on as text.
    ''' </summary>
    Private Function IMAP_Messages(ByVal sUID_List As String) As ImapMessageSet
        IMAP_Messages = New ImapMessageSet

        Dim sList() As String = Split(sUID_List, ",")
        Dim i As Integer

        For i = 0 To UBound(sList)
            IMAP_Messages.Add(sList(i))
        Next
    End Function

    ''' <summary>
    ''' Returns True only when the end of the Try is reached; a failed login, a state other than
    ''' Authenticated after login, or any exception returns the default False.
    ''' </summary>
    Public Function EnsureConnected(Optional ByVal sFolderKey As String = "") As Boolean
        Dim sAccountKey As String

        Try
            ' Resolved each time, so a change of account index alone is enough to switch sessions.
            sAccountKey = Class5.dbmail_0.MailAccountID(lIMAP_iAccount_Last, "")
            With IMAPS
                If (sIMAP_Account <> sAccountKey) Or (IMAPS.State <> ImapState.Authenticated) Then
                    ' Same account but in a half-open state: the session is aborted and logged in
                    ' again. Otherwise a different account is disconnected first, and a
                    ' disconnected session of the same account just logs in.
                    If (IMAPS.State <> ImapState.Disconnected) And (sIMAP_Account = sAccountKey) Then
                        IMAPS.Abort()
                        If Not DBMail.IMAPLogin(IMAPS, lIMAP_iAccount_Last) Then
                            Exit Function
                        End If
                    Else
                        If sIMAP_Account <> sAccountKey Then
                            IMAPS.Disconnect()
                        End If
                        If Not DBMail.IMAPLogin(IMAPS, lIMAP_iAccount_Last) Then
                            Exit Function
                        End If
                    End If
                    ' A True result from IMAPLogin is not relied on alone; the state must read
                    ' Authenticated before the account ID is recorded.
                    If .State = ImapState.Authenticated Then
                        sIMAP_Account = sAccountKey
                    Else
                        Exit Function
                    End If
                End If

                ' An empty key leaves no folder selected; a named one is selected only when none
                ' is selected or a different one is, which avoids reselecting the same folder.
                If sFolderKey = "" Then
                    If Not (.CurrentFolder Is Nothing) Then
                        .UnselectFolder()
                    End If
                ElseIf (.CurrentFolder Is Nothing) Then
                    .SelectFolder(sFolderKey)
                ElseIf .CurrentFolder.Name <> sFolderKey Then
                    .UnselectFolder()
                    .SelectFolder(sFolderKey)

                End If
            End With

            EnsureConnected = True

        Catch
        End Try
    End Function

    ''' <summary>
    ''' Compares the selected server folder with the local rows of this account and parent folder.
    ''' Known messages get their read, answered and folder values updated; new ones are either
    ''' listed in the entries (header-only mode) or fetched and saved one by one. Local rows whose
    ''' UIDs the server no longer lists are deleted and reported. Returns True on completion and
    ''' False when connecting or listing fails.
    ''' </summary>
    Public Function SyncMessages(ByVal sFolder As String, ByVal iParentKey As Short, ByVal lSaveFolderKey As Integer, Optional ByVal bHdrCachedOnly As Boolean = False) As Boolean
        Dim bTemp_LastRcvd As Boolean
        Dim lUnReadTemp As String

        lIMAP_iAccount_Last = iParentKey
        ' A sync that cannot log in lists no entries (not those of the sync before it).
        sbHdrCached = New StringBuilder
        If Not EnsureConnected(sFolder) Then Exit Function

        On Error Resume Next

        sIDs_Local = Class5.dbmail_0.Query("select ROWID,UID,Status,UnRead,TaskTag,Folder from main where length(DeletedTime)=0 and Account='" & Class5.dbmail_0.MailAccountID(lIMAP_iAccount_Last, "") & "' and Parent='" & lSaveFolderKey & "'")

        sUniqueIDs_Local = ""

        Dim lCnt As Integer
        Dim vList As Object

        If sIDs_Local <> "" Then
            vList = Split(sIDs_Local, vbNullChar)

            ' Each UID is added with a trailing tab after a leading one, so UIDs 5 and 7 give
            ' "\t5\t7\t".
            sUniqueIDs_Local = vbTab

            For lCnt = 0 To UBound(vList)
                Dim vEntry As Object
                vEntry = Split(vList(lCnt), Chr(1))
                sUniqueIDs_Local = sUniqueIDs_Local & vEntry(1) & vbTab
            Next
        End If

        sUniqueIDs_Server = ""
        sbServerUIDs = New StringBuilder
        bDock_HdrCached = bHdrCachedOnly

        sSR_SenderName = ""
        iLastReport = 0
        lDock_MsgStart = 0

        Dim ic As New ImapMessageCollection
        Dim isTempNeeded As New ImapMessageSet

        Err.Clear()
        If bDock_HdrCached Then
            ' The two modes request different sets of list fields.
            ic = IMAPS.GetMessageList(CType(14, ImapListFields))
        Else
            ic = IMAPS.GetMessageList(CType(10, ImapListFields))
        End If
        If Err.Number <> 0 Then Exit Function

        Dim i As Integer
        For i = 0 To ic.Count - 1

            ' A False result marks a message the local store lacks (a non-empty UID not found
            ' locally, or no local rows at all).
            If Not ImapItem_to_PIM(ic(i), lUnReadTemp) Then

                bTemp_LastRcvd = True
                isTempNeeded.Add(ic(i).UniqueId)

                ' Counts the new messages; ImapHDR_Load uses this count as the denominator of its
                ' percent.
                lDock_HdrCountTotal += 1
                If bDock_HdrCached Then
                    If sbHdrCached.Length <> 0 Then sbHdrCached.Append(vbTab)
                    sbHdrCached.Append(ic(i).Length & vbTab & ic(i).UniqueId & vbTab & "0" & vbTab & ic(i).Flags.ToString)
                End If
            End If
        Next

        ' Quoted ROWIDs of rows whose stored folder name differs from the current server folder,
        ' updated together in one statement.
        If lUnReadTemp <> "" Then
            Class5.dbmail_0.Execute("update main set Folder='" & Replace(IMAPS.CurrentFolder.Name, "'", "''") & "' where rowid in (" & lUnReadTemp & ")", True)
        End If

        lSaveFolderID = lSaveFolderKey

        ' In full mode only the new UIDs are listed again, and each one is handed to ImapHDR_Load,
        ' which waits until it is saved.
        If bTemp_LastRcvd And Not bDock_HdrCached Then
            ic = IMAPS.GetMessageList(isTempNeeded)
            For i = 0 To ic.Count - 1
                ImapHDR_Load(ic(i))
            Next
        End If


        Dim sCFields() As String = New String() {""}

        ' 100 percent signals that listing and saving are done, before the deletion pass.
        RaiseEvent Progress(100, 0, sCFields)

        If IMAPS.State <> ImapState.Authenticated Then Exit Function

        ' Strips every server UID from the local list: local "\t5\t7\t9\t" with server "5\t9"
        ' leaves "\t7\t", which the trims below turn into "7".
        If sbServerUIDs.Length Then
            sUniqueIDs_Server = sbServerUIDs.ToString
            vList = Split(sUniqueIDs_Server, vbTab)
            For lCnt = 0 To UBound(vList)
                sUniqueIDs_Local = Replace(sUniqueIDs_Local, vbTab & vList(lCnt) & vbTab, vbTab)
            Next
        End If

        If Left(sUniqueIDs_Local, 1) = vbTab Then sUniqueIDs_Local = Mid(sUniqueIDs_Local, 2)
        If Right(sUniqueIDs_Local, 1) = vbTab Then sUniqueIDs_Local = Left(sUniqueIDs_Local, Len(sUniqueIDs_Local) - 1)

        If sUniqueIDs_Local = "" Then GoTo SyncMessagesExit

        Dim sIN As String
        ' Tabs become "','" and quotes are doubled, so "7\t8" gives UID in ('7','8').
        sIN = Class5.dbmail_0.Query("select ROWID from main where Account='" & Class5.dbmail_0.MailAccountID(lIMAP_iAccount_Last, "") & "' and UID in ('" & Replace(Replace(sUniqueIDs_Local, "'", "''"), vbTab, "','") & "')  and Parent='" & lSaveFolderID & "'")

        Class5.dbmail_0.Execute("delete from main where ROWID in ('" & Replace(sIN, vbNullChar, "','") & "')", False)

        ' Listeners receive STATUS_DELETED and the NUL-separated ROWIDs that were removed.
        sCFields = New String() {STATUS_DELETED, sIN}

        RaiseEvent Progress(0, 0, sCFields)

SyncMessagesExit:

        SyncMessages = True

    End Function


    ''' <summary>
    ''' Records the UID on the server list, and for a message already stored locally updates its row
    ''' or, in header-only mode, adds it to the entries. Returns True for known messages and for an
    ''' empty UID, and False for new ones.
    ''' </summary>
    Private Function ImapItem_to_PIM(ByRef imi As ImapMessageInfo, ByRef sUnReadList As String) As Boolean

        Dim sSetList As String
        Dim bModified As Boolean

        If imi.UniqueId = "" Then Return True
        If sbServerUIDs.Length Then sbServerUIDs.Append(vbTab)
        sbServerUIDs.Append(imi.UniqueId)

        If sIDs_Local = "" Then Exit Function

        If InStr(1, sUniqueIDs_Local, vbTab & imi.UniqueId & vbTab) > 0 Then
            Dim ifp As Integer
            Dim vEntry() As String
            Dim vExist As String

            ' The UID field sits between two Chr(1), after ROWID and before Status; walking back
            ' to the preceding NUL and adding one gives the start of the record, or 1 for the
            ' first record, where InStrRev returns 0.
            ifp = InStr(1, sIDs_Local, Chr(1) & imi.UniqueId & Chr(1))
            If (ifp <> 0) Then ifp = InStrRev(sIDs_Local, vbNullChar, ifp)
            ifp += 1

            Dim lFinisher As Integer = InStr(ifp, sIDs_Local, Chr(0))
            If lFinisher = 0 Then
                vExist = Mid(sIDs_Local, ifp)
            Else
                vExist = Mid(sIDs_Local, ifp, lFinisher - ifp)
            End If

            vEntry = Split(vExist, Chr(1))
            Dim i_Status As Integer = CInt(vEntry(4))
            ' In header-only mode, a row whose field 4 passes smethod_40 with 2 is listed with its
            ' ROWID instead of having its flags compared.
            If Class5.smethod_40(i_Status, 2) And bDock_HdrCached Then GoTo ModifyExists

            ' Marked modified when the server's seen state disagrees with UnRead. Answered sets
            ' the flag only when Status is not already 1, and an unanswered message never resets
            ' Status.
            If imi.IsSeen Then
                If vEntry(3) = 0 Then
                Else
                    bModified = True
                End If
            ElseIf vEntry(3) = 0 Then
                bModified = True
            End If

            If imi.IsAnswered Then
                If vEntry(2) <> 1 Then bModified = True
            End If

            ' Compared for every known message, whether or not its flags changed.
            If vEntry(5) <> IMAPS.CurrentFolder.Name Then
                Class5.AppendDelimited(sUnReadList, "'" & vEntry(0) & "'", ",", False)
            End If

            ' When modified, unread is always rewritten to match the server, and status=1 is added
            ' only for answered messages.
            If bModified Then
                If imi.IsSeen = False Then
                    sSetList = "unread=1"
                Else
                    sSetList = "unread=0"
                End If
                If imi.IsAnswered Then
                    If sSetList = "" Then
                    Else
                        sSetList = sSetList & ","
                    End If
                    sSetList = sSetList & "status=1"
                End If

                Class5.dbmail_0.Execute("update main set " & sSetList & " where rowid=" & vEntry(0), False)
            End If
            Return True
' Only reached from the header-only check above; the entry carries the local ROWID, so a listener
' can tell it apart from new entries, which carry "0".
ModifyExists:
            If sbHdrCached.Length Then sbHdrCached.Append(vbTab)
            sbHdrCached.Append(imi.Length & vbTab & imi.UniqueId & vbTab & vEntry(0) & vbTab & imi.Flags.ToString)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Skips messages with no From address. In full mode it reports the percent when it changes (3
    ''' of 40 gives 7.5, stored in a Short as 8), then raises STATUS_READING with the folder name
    ''' and spins on DoEvents until SaveMessage clears the flag.
    ''' </summary>
    Private Sub ImapHDR_Load(ByRef imi As ImapMessageInfo)

        If imi.From.Count = 0 Then Exit Sub

        imiCurrent = imi
        iIMAP_FilterCount += 1

        Dim oCRC As New CRC

        If Not bDock_HdrCached Then

            If Not bDock_HdrCached Then
                Dim sCFields() As String
                If iLastReport <> iIMAP_FilterCount / lDock_HdrCountTotal * 100 Then
                    iLastReport = iIMAP_FilterCount / lDock_HdrCountTotal * 100
                    sCFields = New String() {""}
                    RaiseEvent Progress(iLastReport, 0, sCFields)
                End If

                bImapMsgIn_Proccess = True
                sCFields = New String() {STATUS_READING, IMAPS.CurrentFolder.Name}
                RaiseEvent Progress(0, 0, sCFields)
                Do While bImapMsgIn_Proccess
                    Application.DoEvents()
                Loop
            End If
        Else
            If sbHdrCached.Length <> 0 Then sbHdrCached.Append(vbTab)
            sbHdrCached.Append(imi.Length & vbTab & imi.UniqueId & vbTab & "0" & vbTab & imi.Flags.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Builds a row from the message ImapHDR_Load left in imiCurrent, under the folder saved by the
    ''' last SyncMessages; clearing the flag at the end releases the wait in ImapHDR_Load.
    ''' </summary>
    Public Sub SaveMessage(ByVal sFolder As String)
        Dim item As New DBMail.Item

        With item
            .Parent = lSaveFolderID

            .SetField(DBMail.EMailFields.mail_From, IMAP_AddressList_To_String(imiCurrent.From))
            .SetField(DBMail.EMailFields.mail_To, IMAP_AddressList_To_String(imiCurrent.To))
            .SetField(DBMail.EMailFields.mail_CC, IMAP_AddressList_To_String(imiCurrent.CC))
            .SetField(DBMail.EMailFields.mail_Subject, imiCurrent.Subject)
            .SetField(DBMail.EMailFields.mail_ReceivedTimeString, Class5.dbmail_0.GetMsgDate(imiCurrent))
            .SetField(DBMail.EMailFields.mail_UniqueID, imiCurrent.UniqueId)
            .SetField(DBMail.EMailFields.mail_Length, imiCurrent.Length)

            If imiCurrent.IsSeen Then
                .SetField(DBMail.EMailFields.mail_UnRead, 0)
            Else
                .SetField(DBMail.EMailFields.mail_UnRead, 1)
            End If

            If imiCurrent.IsAnswered Then
                .SetField(DBMail.EMailFields.mail_Status, 1)
            End If

            .SetField(DBMail.EMailFields.mail_AccountType, 12)
            .SetField(DBMail.EMailFields.mail_Account, sIMAP_Account)
            .SetField(DBMail.EMailFields.mail_Folder, sFolder)

            If Class5.smethod_86("Setting", "Private", 0) Then
                .SetField(DBMail.EMailFields.mail_PicsList, Class5.string_4)
                .SetField(DBMail.EMailFields.mail_Struct, Class5.string_4)
            End If

            .Save("", Nothing, False)

            bImapMsgIn_Proccess = False
        End With
    End Sub

    ''' <summary>
    ''' Joins the addresses with commas; an empty collection returns Nothing.
    ''' </summary>
    Private Function IMAP_AddressList_To_String(ByVal MyImap As Rebex.Mime.Headers.MailAddressCollection) As String
        Dim lPos As Integer

        For lPos = 0 To MyImap.Count - 1
            Class5.AppendDelimited(IMAP_AddressList_To_String, MyImap.Item(lPos).ToString, ",", False)
        Next
    End Function

    ''' <summary>
    ''' Returns the text in sKey between the first sVal and the next sIN, falling back to ")" when
    ''' sIN is absent: "UID 42 FLAGS" with "UID " and " " gives "42". Returns Nothing when either
    ''' part is missing.
    ''' </summary>
    Private Function IMAP_EntryID_Get(ByRef sKey As String, ByRef sVal As String, ByVal sIN As String) As String
        Dim iKeyLen As Short = Len(sVal)
        Dim iPosKey As Short = InStr(1, sKey, sVal)
        Dim iPosIn As Short
        If iPosKey Then
            iPosIn = InStr(iPosKey + iKeyLen, sKey, sIN)
            If iPosIn = 0 And sIN <> ")" Then iPosIn = InStr(iPosKey + iKeyLen, sKey, ")")
        End If
        If iPosKey > 0 And iPosIn > 0 Then
            IMAP_EntryID_Get = Mid(sKey, iPosKey + iKeyLen, iPosIn - iPosKey - iKeyLen)
        End If
    End Function

    ''' <summary>
    ''' Filled during SyncMessages; the builder is recreated at the start of each sync.
    ''' </summary>
    Public Function GetEntries() As String
        Return sbHdrCached.ToString()
    End Function

    Public Function GetDataStream() As MemoryStream
        Return msDock_MsgData
    End Function

    Public Function GetLastText() As String
        Return sDock_MsgData
    End Function

    ''' <summary>
    ''' Counts received bytes only for the checked transfer state and when a total is set. The
    ''' percent is (start + received) / total, floored and capped at 100: with 500 of 2000 bytes it
    ''' gives 25. The Static value persists across calls and downloads, so an unchanged percent is
    ''' skipped.
    ''' </summary>
    Private Sub IMAPS_TransferProgress(sender As Object, e As ImapTransferProgressEventArgs) Handles IMAPS.TransferProgress
        Static iSavePercent As Integer
        If e.State = CType(1, ImapTransferState) And lDock_MsgSize > 0 Then
            If e.BytesSinceLastEvent Then
                lDock_HdrCurrent += e.BytesSinceLastEvent
                If iSavePercent = Math.Min(100, Int(CDbl(lDock_MsgStart + lDock_HdrCurrent) / lDock_MsgSize * 100)) Then Exit Sub
                iSavePercent = CInt(Math.Min(100, Int(CDbl(lDock_MsgStart + lDock_HdrCurrent) / lDock_MsgSize * 100)))
                Dim sCFields() As String = New String() {""}
                If Not (bgw Is Nothing) Then
                    bgw.ReportProgress(iSavePercent)
                End If

                RaiseEvent Progress(iSavePercent, 0, sCFields)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first element of e is empty for plain progress, or a status code followed by its data (a
    ''' folder name or NUL-separated ROWIDs).
    ''' </summary>
    Public Delegate Sub SyncProgressHandler(ByVal iPercent As Short, ByVal iCurrent As Short, ByVal e() As String)
End Class
End Namespace

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace CyveRo

Public Class CardDavSync

    ''' <summary>
    ''' addressBookUrl is the collection that cards are read from and new cards are created under.
    ''' serverUrl is the discovery base; HostPart trims it to scheme and host when principal and
    ''' home-set paths are joined to it.
    ''' </summary>
    Private addressBookUrl As String, serverUrl As String
    ''' <summary>
    ''' authToken is the Base64 of "user:password" sent as Basic authorization on every request.
    ''' remoteIdList holds the card URLs from the last REPORT, separated by vbNullChar;
    ''' DeleteRemoteCards removes entries from it before BuildRemoteRows walks it.
    ''' </summary>
    Private authToken As String, remoteIdList As String
    ''' <summary>
    ''' Maps each absolute card URL to the 87-slot String array built by ParseVCard. Slot 86 of
    ''' every stored array holds that same URL.
    ''' </summary>
    Private remoteCards As New Hashtable
    ''' <summary>
    ''' A comma-separated list that SaveRemoteRow extends with the unquoted slot-86 value of each
    ''' row it writes.
    ''' </summary>
    Private newRowIds As String
    ''' <summary>
    ''' Maps a remote card URL to the ROWID of a locally deleted row whose card is due for removal
    ''' on the server. CollectDeletions fills it and PruneRows empties it.
    ''' </summary>
    Private deletedLocal As New Hashtable
    ''' <summary>
    ''' Maps a remote card URL to "C_" &amp; ROWID for local rows already linked to a card. When two
    ''' rows claim the same URL, only the first one loaded is kept here.
    ''' </summary>
    Private localById As New Hashtable
    ''' <summary>
    ''' Maps a content key (slots 1 to 59 joined with vbNullChar) to "C_" &amp; ROWID. Rows with
    ''' identical content share one entry, which points to the first row loaded.
    ''' </summary>
    Private localByContent As New Hashtable
    ''' <summary>
    ''' Maps "C_" &amp; ROWID to the whole row, with Chr(1) separators, after LoadLocalRows has
    ''' blanked the columns the vCard exchange does not carry.
    ''' </summary>
    Private localRows As New Hashtable
    ''' <summary>
    ''' These hold the names of the per-account columns for the linked card URL and for the content
    ''' hash taken at the last sync.
    ''' </summary>
    Private syncField As String, syncTagField As String
    ''' <summary>
    ''' This is the position of syncField in a split row. Every reader takes the hash column as
    ''' syncFieldIndex + 1, so the two columns must stay adjacent.
    ''' </summary>
    Private syncFieldIndex As Integer
    ''' <summary>
    ''' Per-account result counters. SyncAccount resets them all at its start, so they describe one
    ''' account at a time.
    ''' </summary>
    Private addedRemote As Integer, updatedRemote As Integer, deletedRemote As Integer
    Private addedLocal As Integer, updatedLocal As Integer, deletedLocalCount As Integer
    Public StatusBox As TextBox
    Public ProviderKind As Integer
    ''' <summary>
    ''' CompleteSync merges only when the number of cards parsed equals the number counted in the
    ''' first pass of FetchRemoteCards.
    ''' </summary>
    Private processedCount As Integer, expectedCount As Integer
    Public Event Completed As CompletedHandler
    Public Event Progress As ProgressHandler
    ''' <summary>
    ''' Holds one CardRecord per fetched card, keyed by absolute card URL. Collection.Add throws on
    ''' a duplicate key; de-duplicating hrefs during a fetch keeps the same URL from being added
    ''' twice.
    ''' </summary>
    Private cardRecords As New Collection
    Private providerName As String
    ''' <summary>
    ''' Set True while StartSync walks the accounts. StartSync clears it only after raising
    ''' Completed.
    ''' </summary>
    Public IsBusy As Boolean
    ''' <summary>
    ''' These select the local rows that take part. With includeSubGroups False, only rows whose
    ''' Parent is groupId or whose MapList contains ",groupId," are used. Otherwise every Parent in
    ''' the list GetCategoryIds builds is used.
    ''' </summary>
    Private groupId As Integer, includeSubGroups As Boolean
    ''' <summary>
    ''' Passed unchanged to every Completed event.
    ''' </summary>
    Private syncParameter As String

    ''' <summary>
    ''' Reports True when the most recent account sync added, updated or deleted local rows. Changes
    ''' made to the server are not counted here.
    ''' </summary>
    Public Function HasPendingChanges() As Boolean
        Return (addedLocal > 0) Or (updatedLocal > 0) Or (deletedLocalCount > 0)
    End Function

    ''' <summary>
    ''' Ends a run from outside StartSync. It clears serverUrl and IsBusy before raising Completed,
    ''' so a handler already sees the object as idle.
    ''' </summary>
    Public Sub NotifyCompleted()
        serverUrl = ""
        IsBusy = False
        RaiseEvent Completed(syncParameter)
    End Sub
    ''' <summary>
    ''' Syncs every configured account in turn on the calling thread, then raises Completed once.
    ''' Each account runs EnsureSyncColumns before SyncAccount, because SyncAccount and everything
    ''' after it read syncField, syncTagField and syncFieldIndex for that account's columns.
    ''' </summary>
    Public Sub StartSync(ByVal parameter As String)
        ' ProviderKind = 1:YAHOO, 2:iCloud, 3:google, 4:CyveRo, 5:carddav server
        Dim accountIndex As Integer
        syncParameter = parameter
        ' A run goes ahead when the parameter is empty, or when smethod_86 returns a nonzero
        ' Sync_Auto value. A non-empty parameter with Sync_Auto 0 skips straight to the Else
        ' branch.
        If Not (syncParameter <> "" And WinPIM.Class5.smethod_86("SyncCloud", "Sync_Auto", 0) = 0) Then
            IsBusy = True
            ' Accounts are numbered from 1. The loop stops at the first number whose User entry is
            ' empty, so a gap ends the list.
            Do
                accountIndex += 1
                If WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "User") = "" Then Exit Do
                ' Accounts flagged Deleted = "1" are skipped, but their numbers still count toward
                ' the sequence.
                If WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "Deleted") = "1" Then
                    Continue Do
                End If
                Dim userName As String = WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "User")
                Dim password As String = WinPIM.Class5.StringDecode(WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "PWD"))
                Dim actionFlags As Integer = CInt(WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "Action"))
                ' Only accounts for which smethod_40(actionFlags, 1) is True are synced. Others
                ' are passed over without touching any state.
                If (WinPIM.Class5.smethod_40(actionFlags, 1)) Then
                    groupId = CInt(WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "GROUP", "0"))
                    includeSubGroups = CBool(WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "SUBGROUP", "1"))
                    ' Group 0 becomes group 1 with sub-groups. An explicit group 1 always disables
                    ' sub-groups, whatever the stored SUBGROUP flag says. Any other group keeps
                    ' its stored flag.
                    Select Case groupId
                        Case 0
                            groupId = 1
                            includeSubGroups = True
                        Case 1
                            includeSubGroups = False
                    End Select
                    ' Account type maps to ProviderKind as 0→3, 1→2, 2→1, 3→4 and 4→5. Only types
                    ' 3 and 4 pass a stored server URL to SyncAccount; the others rely on the
                    ' fixed endpoints chosen there.
                    Dim accountType As String = WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "Type", 0)
                    Select Case accountType
                        Case 0
                            EnsureSyncColumns(accountIndex, syncField, syncTagField)
                            ProviderKind = 3
                            SyncAccount(userName, password)
                        Case 1
                            EnsureSyncColumns(accountIndex, syncField, syncTagField)
                            ProviderKind = 2
                            SyncAccount(userName, password)
                        Case 2
                            EnsureSyncColumns(accountIndex, syncField, syncTagField)
                            ProviderKind = 1
                            SyncAccount(userName, password)
                        Case 3
                            EnsureSyncColumns(accountIndex, syncField, syncTagField)
                            ProviderKind = 4
                            SyncAccount(userName, password, WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "URL"))
                        Case 4
                            EnsureSyncColumns(accountIndex, syncField, syncTagField)
                            ProviderKind = 5
                            SyncAccount(userName, password, WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "URL"))
                    End Select
                End If
            Loop
            ' Completed is raised while IsBusy is still True, so handlers running inside the event
            ' see the run as unfinished.
            RaiseEvent Completed(syncParameter)
            IsBusy = False
        Else
            ' In this branch nothing is synced and IsBusy is left as it was; only Completed is
            ' raised.
            RaiseEvent Completed(syncParameter)
        End If

    End Sub
    ''' <summary>
    ''' Picks the column names for the account, then finds syncFieldIndex. It scans FieldName(1),
    ''' FieldName(2) and so on until the name matches or an empty name marks the end. If the column
    ''' is missing, both columns are added with ALTER TABLE.
    ''' </summary>
    Private Sub EnsureSyncColumns(ByVal accountIndex As Integer, ByRef fieldName As String, ByRef tagFieldName As String)
        Dim fieldIndex As Short, currentName As String
        Dim accountType As String = WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & accountIndex & "Type", 0)
        ' Types 0 to 3 share one column pair per type across all accounts of that type.
        Select Case accountType
            Case 0
                fieldName = "GoogleSync"
                tagFieldName = "GoogleSyncTag"
            Case 1
                fieldName = "iCloudSync"
                tagFieldName = "iCloudSyncTag"
            Case 2
                fieldName = "YahooSync"
                tagFieldName = "YahooSyncTag"
            Case 3
                fieldName = "ownCloudSync"
                tagFieldName = "ownCloudSyncTag"
            Case 4
                ' Type 4 columns carry the account number, so "CardSync3" and "CardSyncTag3"
                ' belong only to account 3, and several generic accounts never overwrite each
                ' other's links.
                fieldName = "CardSync" & accountIndex
                tagFieldName = "CardSyncTag" & accountIndex
        End Select
        Do
            fieldIndex += 1
            currentName = WinPIM.Class5.dbcontact_0.FieldName(fieldIndex)
            If currentName = fieldName Then
                syncFieldIndex = fieldIndex
                Exit Sub
            End If
        Loop Until currentName = ""
        ' After the loop, fieldIndex is the first position with an empty name, which is where the
        ' new sync column lands. The tag column is added right after it, keeping the
        ' syncFieldIndex + 1 rule.
        WinPIM.Class5.dbcontact_0.Execute("ALTER TABLE main ADD " & fieldName & " TEXT", True)
        syncFieldIndex = fieldIndex
        WinPIM.Class5.dbcontact_0.Execute("ALTER TABLE main ADD " & tagFieldName & " TEXT", True)

    End Sub
    ''' <summary>
    ''' Sets up credentials and the endpoint for the current ProviderKind, discovers the address
    ''' book, then calls FetchRemoteCards. FetchRemoteCards drives the merge and the uploads through
    ''' CompleteSync. Any exception is reported through Progress and ends this account only.
    ''' </summary>
    Private Sub SyncAccount(ByVal userName As String, ByVal password As String, Optional ByVal url As String = "")
        Dim principal As String
        Try
            ' Counters restart for each account, so HasPendingChanges and the summary values
            ' describe only the last account.
            addedRemote = 0
            updatedRemote = 0
            deletedRemote = 0
            addedLocal = 0
            updatedLocal = 0
            deletedLocalCount = 0
            Dim credentials(1) As String
            credentials(0) = userName
            credentials(1) = password
            authToken = credentials(0) & ":" & credentials(1)
            ' ASCII encoding turns characters outside the ASCII range into "?". Example: user "a",
            ' password "b" gives "a:b", which encodes to "YTpi".
            authToken = Convert.ToBase64String(Encoding.GetEncoding("ASCII").GetBytes(authToken))
            Select Case ProviderKind
                Case 1
                    providerName = " Yahoo "
                    serverUrl = "https://carddav.address.yahoo.com/"
                Case 2
                    providerName = " iCloud "
                    Dim serverNumber As Short = WinPIM.Class5.smethod_86("SyncCloud", "iCloudServer", 3)
                    serverUrl = "https://p" & serverNumber.ToString("00") & "-contacts.icloud.com"
                    principal = GetPrincipal()
                    If principal = "" Then
                        ' When the stored server gives no principal, servers p01 to p25 are tried
                        ' in order. The first one that answers is saved, so the next run starts
                        ' there.
                        For serverNumber = 1 To 25
                            serverUrl = "https://p" & serverNumber.ToString("00") & "-contacts.icloud.com"
                            principal = GetPrincipal()
                            If principal <> "" Then
                                WinPIM.Class5.smethod_87("SyncCloud", "iCloudServer", serverNumber)
                                Exit For
                            End If
                        Next
                    End If
                Case 3
                    providerName = " Google "
                    serverUrl = "https://www.googleapis.com/carddav/v1/principals/" & userName
                Case 4
                    serverUrl = url
                    If Right(serverUrl, 1) = "/" Then
                        serverUrl = serverUrl.Substring(0, serverUrl.Length - 1)
                    End If
                    If InStr(serverUrl, "/remote.php/carddav", CompareMethod.Text) = 0 Then
                        serverUrl &= "/remote.php/carddav"
                    End If
                Case 5
                    providerName = " CardDav "
                    serverUrl = url
            End Select
            ReportProgress(WinPIM.ResourceStrings.FormatString(45003, providerName & WinPIM.ResourceStrings.GetString(30110), "", ""), 1)
            ' All per-account state is cleared before discovery, so nothing from the previous
            ' account leaks into this account's merge.
            addressBookUrl = ""
            remoteIdList = ""
            remoteCards.Clear()
            deletedLocal.Clear()
            localById.Clear()
            cardRecords.Clear()
            localByContent.Clear()
            localRows.Clear()
            ' Kinds 1 to 4 discover the address book through the principal. For iCloud the
            ' principal was already found above. A ProviderKind below 1 uses the user name itself
            ' as the principal path.
            If ProviderKind < 5 Then
                If ProviderKind < 1 Then
                    principal = credentials(0)
                Else
                    If ProviderKind <> 2 Then principal = GetPrincipal()
                    ReportProgress(WinPIM.ResourceStrings.FormatString(45003, providerName & WinPIM.ResourceStrings.GetString(30110), "", ""), 2)
                End If
                ResolveAddressBook(principal)
            Else
                ' Kind 5 treats the configured URL as the address-book collection itself and skips
                ' discovery.
                addressBookUrl = url
            End If
            ' Without an address book nothing is fetched or merged for this account, and local
            ' data stays untouched.
            If addressBookUrl = "" Then Exit Sub
            ReportProgress(WinPIM.ResourceStrings.FormatString(45003, providerName & WinPIM.ResourceStrings.GetString(30110), "", ""), 3)
            FetchRemoteCards()
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
        End Try
    End Sub
    ''' <summary>
    ''' KeyAt and ValueAt rely on a Hashtable listing Keys and Values in the same order. An index is
    ''' therefore only meaningful while the table is unchanged between calls. Each call copies the
    ''' whole table, which costs O(n).
    ''' </summary>
    Private Function KeyAt(ByVal table As Hashtable, ByVal index As Integer) As String
        Dim keys As New ArrayList(table.Keys)
        Return keys.Item(index)
    End Function
    Private Function ValueAt(ByVal table As Hashtable, ByVal index As Integer) As Object
        Dim values As New ArrayList(table.Values)
        Return values.Item(index)
    End Function
    ''' <summary>
    ''' Reads every card with one REPORT, then makes two passes over the multistatus. The first pass
    ''' counts unique hrefs that have a prop into expectedCount. The second parses each card into
    ''' remoteCards and remoteIdList, and increments processedCount through IncrementProcessed. It
    ''' then calls CompleteSync.
    ''' </summary>
    Public Sub FetchRemoteCards()
        Dim responseIndex As Integer, propElement As XmlElement
        Try
            expectedCount = 0
            processedCount = 0
            Dim responses As New Hashtable, seenHrefs As New Hashtable
            Dim reportResult As XmlElement
            ' Kind 3 adds an FN prop-filter to the query. The other kinds request every card with
            ' its etag and address data.
            If ProviderKind <> 3 Then
                ' "@" in the collection URL is sent as "%40". For example, a path segment "a@b"
                ' goes out as "a%40b".
                reportResult = SendXmlRequest(Replace(addressBookUrl, "@", "%40"), "REPORT", "<C:addressbook-query xmlns:D='DAV:' xmlns:C='urn:ietf:params:xml:ns:carddav'><D:prop><D:getetag/><C:address-data/></D:prop></C:addressbook-query>", "text/xml", "text/xml; charset=utf-8")
            Else
                reportResult = SendXmlRequest(Replace(addressBookUrl, "@", "%40"), "REPORT", "<C:addressbook-query xmlns:D='DAV:' xmlns:C='urn:ietf:params:xml:ns:carddav'><D:prop><D:getetag /><C:address-data /></D:prop><C:filter><C:prop-filter name='FN'></C:prop-filter></C:filter></C:addressbook-query>", "text/xml", "text/xml; charset=utf-8")
            End If
            If reportResult.HasChildNodes Then
                responses.Add(addressBookUrl, reportResult)
                For Each responseElement As XmlElement In reportResult.ChildNodes
                    Dim propstatElement As XmlElement, hrefElement As XmlElement
                    hrefElement = FindChild(responseElement, "href")
                    If Not (hrefElement Is Nothing) Then
                        ' The same href can appear more than once in a multistatus; only its first
                        ' response is counted.
                        If Not (seenHrefs.Contains(hrefElement.InnerText)) Then
                            seenHrefs.Add(hrefElement.InnerText, hrefElement.InnerText)
                            propstatElement = FindChild(responseElement, "propstat")
                            If Not (propstatElement Is Nothing) Then
                                propElement = FindChild(propstatElement, "prop")
                                If Not (propElement Is Nothing) Then
                                    expectedCount += 1
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' seenHrefs is cleared so that the second pass again takes each href exactly once, in
            ' step with the count.
            seenHrefs.Clear()
            If expectedCount > 0 Then
                ' responses only ever holds the single REPORT result stored above, so this loop
                ' runs once.
                For responseIndex = 0 To responses.Count - 1
                    Dim multistatus As XmlElement
                    multistatus = ValueAt(responses, responseIndex)
                    For Each responseElement As XmlElement In multistatus.ChildNodes
                        Dim hrefElement As XmlElement, propstatElement As XmlElement
                        Dim dataElement As XmlElement, etagElement As XmlElement
                        Dim cardText As String, cardFields() As String
                        Dim cardId As String
                        hrefElement = FindChild(responseElement, "href")
                        If Not (hrefElement Is Nothing) AndAlso Not (seenHrefs.Contains(hrefElement.InnerText)) Then
                            seenHrefs.Add(hrefElement.InnerText, hrefElement.InnerText)
                            propstatElement = FindChild(responseElement, "propstat")
                            If Not (propstatElement Is Nothing) Then
                                propElement = FindChild(propstatElement, "prop")
                                If Not (propElement Is Nothing) Then
                                    etagElement = FindChild(propElement, "getetag")
                                    dataElement = FindChild(propElement, "address-data")
                                    If Not (dataElement Is Nothing) Then
                                        cardText = dataElement.InnerText
                                        cardFields = ParseVCard(cardText, hrefElement.InnerText, etagElement.InnerText)
                                        ' After ParseVCard, slot 86 is the absolute card URL (host
                                        ' plus href), not the card's UID, so cards are keyed by
                                        ' where they live on the server.
                                        cardId = cardFields(86)
                                        If Not (remoteCards.Contains(cardId)) Then
                                            remoteCards.Add(cardId, cardFields)
                                            WinPIM.Class5.AppendDelimited(remoteIdList, cardId, vbNullChar, False)
                                        End If
                                        ' A response with a prop but no address-data is counted in
                                        ' the first pass and not here. That leaves the two counts
                                        ' unequal, and CompleteSync then returns without merging.
                                        IncrementProcessed()
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If
            ReportProgress(WinPIM.ResourceStrings.FormatString(45003, providerName & WinPIM.ResourceStrings.GetString(30110), "", ""), 4)
            CompleteSync()
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
        End Try
    End Sub
    Private Function HostPart(ByVal url As String) As String
        Dim schemeEnd As Integer, pathStart As Integer
        schemeEnd = url.IndexOf("://")
        pathStart = url.IndexOf("/", schemeEnd + 3)
        If pathStart > 0 Then
            Return url.Substring(0, pathStart)
        Else
            Return url
        End If
    End Function
    ''' <summary>
    ''' Returns the value of the first line that starts with "uid:", matched ignoring case, up to
    ''' the next CRLF. Example: "BEGIN:VCARD" &amp; vbCrLf &amp; "UID:abc" &amp; vbCrLf gives
    ''' uidStart 12 and uidEnd 21, so the result is Substring(17, 3) = "abc". With no such line the
    ''' result is Nothing.
    ''' </summary>
    Private Function ExtractUid(ByVal cardText As String) As String
        Dim uidStart As Integer, uidEnd As Integer
        uidStart = InStr(cardText, "" & vbCrLf & "uid:", CompareMethod.Text)
        If uidStart = 0 Then Exit Function
        uidEnd = InStr(uidStart + 2, cardText, "" & vbCrLf & "", CompareMethod.Binary)
        Return cardText.Substring(uidStart + 5, uidEnd - uidStart - 6)
    End Function
    ''' <summary>
    ''' Called once for each card parsed with address data; CompleteSync compares the total against
    ''' expectedCount.
    ''' </summary>
    Private Sub IncrementProcessed()
        processedCount += 1
    End Sub
    ''' <summary>
    ''' Raises Progress with the message and 10 + ProviderKind as the progress value.
    ''' </summary>
    Private Sub ReportProgress(ByVal message As String, ByVal stepNumber As Integer)
        RaiseEvent Progress(message, 10 + ProviderKind)
    End Sub
    Private Sub UpdateSummary()
        Dim summary As String

        Select Case ProviderKind
            Case 1
                summary = Replace(summary, "|0", "Yahoo")
            Case 2
                summary = Replace(summary, "|0", "iCloud")
            Case 3
                summary = Replace(summary, "|0", "Google")
            Case 4
                summary = Replace(summary, "|0", "cardsync.example")
        End Select
        summary = Replace(summary, "|1", addedRemote)
        summary = Replace(summary, "|2", updatedRemote)
        summary = Replace(summary, "|3", deletedRemote)
        summary = Replace(summary, "|4", addedLocal)
        summary = Replace(summary, "|5", updatedLocal)
        summary = Replace(summary, "|6", deletedLocalCount)

    End Sub
    ''' <summary>
    ''' Sends one WebDAV request with an XML body and returns the root element of the response. It
    ''' uses Basic authorization and sends Depth 1 on every call. Any failure, including an
    ''' unexpected status, is reported through Progress and yields Nothing, so callers must check
    ''' for Nothing before using the result.
    ''' </summary>
    Private Function SendXmlRequest(ByVal url As String, ByVal method As String, ByVal body As String, Optional ByVal accept As String = "", Optional ByVal contentType As String = "") As XmlElement
        Try
            Dim request As HttpWebRequest, response As HttpWebResponse
            Dim encoder As UTF8Encoding, bodyBytes() As Byte, requestStream As Stream
            request = CType(WebRequest.Create(url), HttpWebRequest)
            request.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10.7; rv:13.0) Gecko/20100101 Firefox/13.0.1"
            request.Headers.Add("Authorization", "Basic " & authToken)
            request.Headers.Add("Depth", "1")
            request.Method = method
            If accept <> "" Then request.Accept = accept
            If contentType <> "" Then request.ContentType = contentType
            encoder = New UTF8Encoding
            ' ContentLength has to be set before GetRequestStream is called. It is set to the
            ' UTF-8 byte count, which differs from the character count when the body has non-ASCII
            ' text.
            bodyBytes = encoder.GetBytes(body)
            request.ContentLength = bodyBytes.Length
            requestStream = request.GetRequestStream()
            requestStream.Write(bodyBytes, 0, bodyBytes.Length)
            requestStream.Close()
            ' GetResponse throws a WebException for 4xx and 5xx statuses. Those failures end up in
            ' the Catch below rather than in the status check.
            response = CType(request.GetResponse(), HttpWebResponse)
            ' The response is closed on every path: an open one keeps its connection.
            Using response
            ' Besides 200, status 207 (Multi-Status) is accepted, since PROPFIND and REPORT answer
            ' with it.
            If Not (response.StatusCode = HttpStatusCode.OK Or response.StatusCode = 207) Then
                ReportProgress(response.StatusDescription, -1)
                Return Nothing
            End If
            Dim serializer As XmlSerializer, result As XmlElement
            ' An XmlSerializer for XmlElement reads the whole response document and returns its
            ' root element, the multistatus in DAV replies.
            serializer = New XmlSerializer(GetType(System.Xml.XmlElement))
            serializer = New XmlSerializer(GetType(System.Xml.XmlElement))
            result = CType(serializer.Deserialize(response.GetResponseStream()), XmlElement)
            Return result
            End Using
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Sends a request without reading the response body. It returns True only for 200, 201 or 204.
    ''' On an exception it raises Progress with -1 directly and returns False.
    ''' </summary>
    Private Function SendRequest(ByVal url As String, ByVal method As String, Optional ByVal body As String = "", Optional ByVal accept As String = "", Optional ByVal contentType As String = "", Optional ByVal etag As String = "") As Boolean
        Try
            Dim request As HttpWebRequest
            request = CType(WebRequest.Create(url), HttpWebRequest)
            request.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10.7; rv:13.0) Gecko/20100101 Firefox/13.0.1"
            request.Headers.Add("Authorization", "Basic " & authToken)
            request.Headers.Add("Depth", "1")
            request.Method = method
            If accept <> "" Then request.Accept = accept
            If contentType <> "" Then request.ContentType = contentType
            ' With an etag, the server applies the request only if the stored card still has that
            ' etag. A card changed elsewhere since the fetch is therefore rejected, and this
            ' function reports False.
            If etag <> "" Then request.Headers.Add("If-Match", etag)
            Dim response As HttpWebResponse
            ' Only POST and PUT carry a body, matched ignoring case; DELETE and other methods go
            ' out without one.
            If method.ToLower = "post" Or method.ToLower = "put" Then
                Dim encoder As New UTF8Encoding, bodyBytes() As Byte, requestStream As Stream
                bodyBytes = encoder.GetBytes(body)
                request.ContentLength = bodyBytes.Length
                requestStream = request.GetRequestStream()
                requestStream.Write(bodyBytes, 0, bodyBytes.Length)
                requestStream.Close()
            End If
            response = CType(request.GetResponse(), HttpWebResponse)
            Using response
            If Not (response.StatusCode = HttpStatusCode.OK Or response.StatusCode = HttpStatusCode.Created Or response.StatusCode = HttpStatusCode.NoContent) Then
                Return False
            End If
            End Using
        Catch ex As Exception
            RaiseEvent Progress(ex.Message, -1)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Sends PROPFIND for current-user-principal to serverUrl and returns the text of the first
    ''' prop that is not empty, which is the principal path.
    ''' </summary>
    Private Function GetPrincipal() As String
        Dim response As XmlElement
        Dim principal As String
        response = SendXmlRequest(serverUrl, "PROPFIND", "<propfind xmlns=""DAV:""><prop><current-user-principal /></prop></propfind>", "", "text/xml; charset=utf-8")
        If Not (response Is Nothing) Then
            If response.HasChildNodes Then
                For Each responseElement As XmlElement In response.ChildNodes
                    Dim propstatElement As XmlElement, propElement As XmlElement
                    propstatElement = FindChild(responseElement, "propstat")
                    If Not (propstatElement Is Nothing) Then
                        propElement = FindChild(propstatElement, "prop")
                        If Not (propElement Is Nothing) Then
                            If propElement.InnerText <> "" Then
                                Dim pathParts() As String = Split(propElement.InnerText, "/")
                                principal = propElement.InnerText
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' When nothing is found, the principal variable is still Nothing. VB compares Nothing as
        ' equal to "", so callers' = "" checks treat it as not found.
        Return principal
    End Function
    ''' <summary>
    ''' Returns the first direct child whose LocalName matches, ignoring case and namespace prefix.
    ''' For example, "D:href" and "href" both match "HREF". Deeper descendants are never searched.
    ''' </summary>
    Private Function FindChild(ByVal parent As XmlElement, ByVal localName As String) As XmlElement
        If parent.HasChildNodes Then
            For Each child As XmlElement In parent.ChildNodes
                If child.LocalName.ToLower = localName.ToLower Then
                    Return child
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Sends PROPFIND for addressbook-home-set at host plus principal path, then builds
    ''' addressBookUrl from the returned href using a per-provider suffix. Each accepted response
    ''' overwrites the URL, so the last one wins. If no response qualifies, addressBookUrl stays ""
    ''' and SyncAccount stops.
    ''' </summary>
    Private Sub ResolveAddressBook(ByVal principal As String)
        Dim principalPath As String = ""
        Select Case ProviderKind
            Case 1
                principalPath = principal
            Case 2
                principalPath = principal
            Case 3
                principalPath = principal
            Case 4
                principalPath = principal
            Case 5
                principalPath = principal
        End Select
        Dim response As XmlElement
        response = SendXmlRequest(HostPart(serverUrl) & principalPath, "PROPFIND", "<A:propfind xmlns:A='DAV:'><A:prop><A:addressbook-home-set xmlns:A='urn:ietf:params:xml:ns:carddav'/></A:prop></A:propfind>", "", "text/xml; charset=utf-8")
        If response IsNot Nothing AndAlso response.HasChildNodes Then
            For Each responseElement As XmlElement In response.ChildNodes
                Dim propstatElement As XmlElement, statusElement As XmlElement, _
                    propElement As XmlElement, homeSetElement As XmlElement, _
                    hrefElement As XmlElement
                propstatElement = FindChild(responseElement, "propstat")
                If Not (propstatElement Is Nothing) Then
                    statusElement = FindChild(propstatElement, "status")
                    ' Only propstats whose status text contains "200" after the first character
                    ' are used. For example, "HTTP/1.1 200 OK" has it at index 9.
                    If (Not (statusElement Is Nothing)) AndAlso statusElement.InnerText.IndexOf("200") > 0 Then
                        propElement = FindChild(propstatElement, "prop")
                        homeSetElement = FindChild(propElement, "addressbook-home-set")
                        hrefElement = FindChild(homeSetElement, "href")
                        If Not (hrefElement Is Nothing) Then
                            ' Kind 2 uses the href as a complete URL, so it must be absolute.
                            ' Kinds 3 and 4 join it to the host. Kind 1 joins it to the full
                            ' serverUrl.
                            Select Case ProviderKind
                                Case 1
                                    addressBookUrl = serverUrl & hrefElement.InnerText & "Contacts/"
                                Case 2
                                    addressBookUrl = hrefElement.InnerText & "card/"
                                Case 3
                                    addressBookUrl = HostPart(serverUrl) & hrefElement.InnerText & "default/"
                                Case 4
                                    ' Kind 4 ignores home-set hrefs that contain
                                    ' "/calendar-proxy-".
                                    If InStr(hrefElement.InnerText, "/calendar-proxy-") = 0 Then
                                        addressBookUrl = HostPart(serverUrl) & hrefElement.InnerText & "contacts/"
                                    End If
                            End Select
                        End If

                    End If
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Parses one vCard into 87 slots; each property goes to a fixed slot. It unfolds lines,
    ''' decodes quoted-printable and base64 values, and unescapes text. Lines it does not map are
    ''' kept in extraLines so an upload can return them to the server. The result only comes back
    ''' after END:VCARD, with slot 86 replaced by the absolute card URL. The card's details are
    ''' recorded in cardRecords.
    ''' </summary>
    Private Function ParseVCard(ByVal cardText As String, ByVal cardUrl As String, ByVal etag As String) As String()
        Dim fields(86) As String
        Dim lineIndex As Integer
        Dim propertyName As String, lineText As String
        Dim extraLines As String, value As String
        Dim parts() As String, addressPref As Short, charset As String
        Dim lines() As String
        Dim photoUrl As String, valueType As String, photoData() As Byte
        Dim photoEncoding As String, photoType As String
        Dim key As String
        Dim position As Short
        Dim keyParts() As String, nameParts() As String
        Dim charsetStart As Integer, charsetEnd As Integer

        ' The text is split on CRLF if it contains any CRLF, otherwise on bare LF.
        If InStr(cardText, "" & vbCrLf & "") = 0 Then
            lines = Split(cardText, "" & vbLf & "")
        Else
            lines = Split(cardText, "" & vbCrLf & "")
        End If
        For lineIndex = 0 To lines.Length - 1
            lineText = lines(lineIndex)
            ' Lines that begin with a space continue the previous line; the space is dropped and
            ' the rest appended. For example, "NOTE:ab" followed by " cd" becomes "NOTE:abcd".
            ' Tab-led lines are not joined here.
            Do Until lineIndex = lines.Length - 1
                If lines(lineIndex + 1) = "" Then Exit Do
                Dim nextLine As String, firstChar As Integer
                firstChar = Asc(lines(lineIndex + 1).Substring(0, 1))
                If firstChar = 32 Then
                    nextLine = lines(lineIndex + 1) : lineIndex += 1
                    lineText &= nextLine.Substring(1, nextLine.Length - 1)
                Else
                    Exit Do
                End If
            Loop
            ' Only an exact, case-sensitive "END:VCARD" line finishes the card. Anything after it
            ' is never read.
            If lineText = "END:VCARD" Then
                GoTo CardComplete
            End If
            ' The line splits at its first colon. For example, "TEL;TYPE=CELL:+1 555" gives key
            ' "TEL;TYPE=CELL" and value "+1 555". Lines without a colon are skipped.
            position = InStr(lineText, ":")
            If position = 0 Then Continue For
            key = Left(lineText, position - 1)
            value = Mid(lineText, position + 1)
            ' Both ";ENCODING=QUOTED-PRINTABLE" and the bare ";QUOTED-PRINTABLE" parameter switch
            ' on quoted-printable decoding. Otherwise decoding jumps to the base64 check.
            position = InStr(UCase(key), ";ENCODING=QUOTED-PRINTABLE")
            If position <> 0 Then
            Else
                position = InStr(UCase(key), ";QUOTED-PRINTABLE")
            End If
            If position = 0 Then GoTo CheckBase64
            ' A trailing "=" is a soft line break. The "=" is dropped, the next raw line is
            ' appended, and lineIndex moves past it.
            Do While Right(value, 1) = "="
                lineText = lines(lineIndex + 1)
                lineIndex += 1
                value = Left(value, Len(value) - 1) & lineText
            Loop
            ' Example: key "NOTE;CHARSET=UTF-8;ENCODING=QUOTED-PRINTABLE" has CHARSET= at 6 and
            ' the next ";" at 19, so Mid(key, 14, 5) gives "UTF-8".
            charsetStart = InStr(key, "CHARSET=", CompareMethod.Text)
            If charsetStart <> 0 Then
                charsetEnd = InStr(charsetStart, key, ";")
                If charsetEnd = 0 Then
                    charset = Mid(key, charsetStart + 8)
                Else
                    charset = Mid(key, charsetStart + 8, charsetEnd - charsetStart - 8)
                End If
            End If
            value = WinPIM.Class5.common_0.Decoding_Q_P(value, "", charset)
CheckBase64:
            ' This test also matches ";ENCODING=BASE64". The following raw lines that start with a
            ' space, tab or CR are appended with CRLF, and the first line containing "=" ends the
            ' data.
            position = InStr(UCase(key), ";ENCODING=B")
            If position <> 0 Then
                Do
                    Dim leadChar As String
                    leadChar = lines(lineIndex + 1).Substring(0, 1)
                    Select Case leadChar
                        Case " ", vbTab, vbCr
                        Case Else
                            Exit Do
                    End Select
                    lineText = lines(lineIndex + 1)
                    lineIndex += 1
                    value &= vbCrLf & lineText
                    If InStr(lineText, "=") <> 0 Then Exit Do
                Loop
            End If
            ' Escapes are undone after decoding: \n becomes CRLF, "\," becomes a comma and "\;" a
            ' semicolon.
            value = Replace(value, "\n", vbCrLf)
            value = Replace(value, "\,", ",")
            value = Replace(value, "\;", ";")
            keyParts = Split(key, ";")
            nameParts = Split(keyParts(0), ".")
            ' Any group prefix is dropped. For example, "item1.EMAIL;type=INTERNET" gives property
            ' name "EMAIL".
            propertyName = UCase(nameParts(UBound(nameParts)))
            Select Case propertyName
                Case "FN"
                    ' FN fills slot 39 only when it is still empty, or when the new value is a
                    ' single word.
                    If fields(39) = "" Or InStr(value, " ") = 0 Then
                        fields(39) = value
                    End If
                Case "N"
                    ' N is family;given;…. Example: "Doe;John;;;" gives family "Doe" and, after
                    ' JoinNonEmpty, "John", so slot 39 becomes "John Doe". N overwrites an FN name
                    ' whenever it has given parts.
                    position = InStr(value, ";")
                    If position > 1 Then
                        key = Left(value, position - 1)
                        value = Mid(value, position + 1)
                        ' When Asc of the family name is negative, the family name goes first with
                        ' no space between it and the joined given parts.
                        If Asc(key) < 0 Then
                            fields(39) = key & JoinNonEmpty(value)
                        Else
                            If JoinNonEmpty(value) = "" Then
                                If fields(39) = "" Then
                                    fields(39) = key
                                End If
                            Else
                                fields(39) = JoinNonEmpty(value) & " " & key
                            End If
                        End If
                    Else
                        If fields(39) = "" Then
                            fields(39) = JoinNonEmpty(value)
                        End If
                    End If
                    Continue For
                Case "X-WAB-GENDER"
                    ' Val turns "2" into 2 and text without a leading number into 0.
                    fields(40) = Val(value)
                Case "BDAY"
                    ' Values IsDate accepts go through ParseDate. Others are read as yyyyMMdd; for
                    ' example, "19800215" gives DateSerial(1980, 2, 15).
                    If IsDate(value) Then
                        fields(51) = WinPIM.Class5.ParseDate(value)
                    Else
                        fields(51) = DateSerial(CInt(Val(Left(value, 4))), CInt(Val(Mid(value, 5, 2))), CInt(Val(Right(value, 2))))
                    End If
                Case "NICKNAME"
                    fields(3) = value
                Case "ORG"
                    ' The first ORG component goes to slot 22 and the second, if present, to slot
                    ' 31.
                    parts = Split(value, ";")
                    fields(22) = parts(0)
                    If UBound(parts) >= 1 Then fields(31) = parts(1)

                Case "TITLE"
                    fields(34) = value
                Case "TEL"
                    ' FieldIndexFor picks the slot from the TYPE parameters and from slots already
                    ' filled, so repeated TEL lines spread over several slots.
                    fields(FieldIndexFor(keyParts, fields)) = value
                Case "ADR"
                    ' Components follow the usual ADR order, with index 0 unused. A WORK address,
                    ' or one with no parameters, fills slots 32, 27, 25, 24, 26 and 23. Example:
                    ' "ADR;TYPE=HOME:;;1 Main St;Springfield;IL;62701;USA" skips the work block
                    ' and sets slot 15 "1 Main St", 13 "Springfield", 12 "IL", 14 "62701" and 11
                    ' "USA".
                    key = UCase(key)
                    parts = Split(value, ";")
                    If InStr(key, "WORK") = 0 And InStr(key, ";") <> 0 Then
                    Else
                        If UBound(parts) >= 1 Then fields(32) = parts(1)
                        If UBound(parts) >= 2 Then fields(27) = parts(2)
                        If UBound(parts) >= 3 Then fields(25) = parts(3)
                        If UBound(parts) >= 4 Then fields(24) = parts(4)
                        If UBound(parts) >= 5 Then fields(26) = parts(5)
                        If UBound(parts) >= 6 Then fields(23) = parts(6)
                        ' addressPref records which address block carried PREF: 1 for work, 2 for
                        ' home and 3 for postal. The last one seen wins, and it is written to slot
                        ' 50 when set.
                        If InStr(key, "PREF") <> 0 Then addressPref = 1
                    End If
                    If InStr(key, "HOME") <> 0 Then
                        If UBound(parts) >= 2 Then fields(15) = parts(2)
                        If UBound(parts) >= 3 Then fields(13) = parts(3)
                        If UBound(parts) >= 4 Then fields(12) = parts(4)
                        If UBound(parts) >= 5 Then fields(14) = parts(5)
                        If UBound(parts) >= 6 Then fields(11) = parts(6)
                        If InStr(key, "PREF") <> 0 Then addressPref = 2
                    End If
                    If InStr(key, "POSTAL") <> 0 Then
                        If UBound(parts) >= 2 Then fields(59) = parts(2)
                        If UBound(parts) >= 3 Then fields(57) = parts(3)
                        If UBound(parts) >= 4 Then fields(56) = parts(4)
                        If UBound(parts) >= 5 Then fields(58) = parts(5)
                        If UBound(parts) >= 6 Then fields(55) = parts(6)
                        If InStr(key, "PREF") <> 0 Then addressPref = 3
                    End If
                    If addressPref <> 0 Then
                        fields(50) = addressPref
                    End If
                Case "URL", "X-LOTUS-URI"
                    fields(FieldIndexFor(keyParts, fields)) = value
                ' Instant-messaging properties go to fixed slots. X-MSN and X-MS-IMADDRESS share
                ' slot 44, so whichever comes later in the card wins.
                Case "ICQ", "X-ICQ"
                    fields(6) = value
                Case "X-QQ"
                    fields(45) = value
                Case "X-MSN"
                    fields(44) = value
                Case "EMAIL"
                    fields(FieldIndexFor(keyParts, fields)) = value
                Case "X-MS-SPOUSE", "X-SPOUSE"
                    fields(19) = value
                Case "X-MS-IMADDRESS"
                    fields(44) = value
                Case "X-MS-TEXT"
                    fields(FieldIndexFor(keyParts, fields)) = value
                Case "NOTE"
                    fields(37) = value
                Case "X-ID", "UID"
                    ' The card's own UID is kept in slot 86 only until CardComplete, which moves
                    ' it to the CardRecord.
                    fields(86) = value
                Case "PHOTO"
                    ' The PHOTO line is always copied to extraLines, so an upload sends the photo
                    ' back unchanged. Its parameters are read here only to fill the local picture.
                    WinPIM.Class5.AppendDelimited(extraLines, lineText, vbCrLf, False)
                    For paramIndex As Integer = 1 To keyParts.Length - 1
                        parts = Split(keyParts(paramIndex), "=")
                        Select Case parts(0).ToUpper
                            Case "TYPE"
                                photoType = parts(1)
                            Case "ENCODING"
                                photoEncoding = parts(1)
                            Case "VALUE"
                                valueType = parts(1)
                        End Select
                    Next
                    ' Without both ENCODING and TYPE, the photo is taken as a link only when
                    ' VALUE=URI; SaveRemoteRow downloads it later.
                    If photoEncoding = "" Or photoType = "" Then
                        If valueType IsNot Nothing AndAlso valueType.ToUpper = "URI" Then
                            photoUrl = value
                        End If
                        Continue For
                    End If
                    Select Case photoEncoding.ToUpper
                        Case "BASE64", "B"
                            photoData = WinPIM.Class5.common_0.DecodeBase64(value)
                    End Select
                ' These properties are dropped and are neither stored nor kept in extraLines.
                Case "PRODID"
                Case "REV", "BEGIN", "VERSION"
                Case Else
                    ' Every other property is kept as its full unfolded line, to be re-inserted
                    ' before END:VCARD when the card is uploaded.
                    WinPIM.Class5.AppendDelimited(extraLines, lineText, vbCrLf, False)
            End Select
        Next
        ' A card that never reaches END:VCARD yields Nothing.
        Return Nothing
CardComplete:
        Dim remoteUid As String = fields(86)
        fields(86) = HostPart(addressBookUrl) & cardUrl
        Dim record As New CardRecord
        record.ETag = etag
        record.Data = photoData
        record.Extension = photoType
        record.Url = photoUrl
        record.ExtraLines = extraLines
        record.Uid = remoteUid

        cardRecords.Add(record, fields(86))
        ' Slots 40 and 51 are normalised to the same forms LoadLocalRows produces (number,
        ' yyyy-MM-dd), so content keys and hashes of unchanged cards match the local rows.
        fields(40) = Val(fields(40))
        If fields(51) <> "" Then
            fields(51) = CDate(fields(51)).ToString("yyyy-MM-dd")
        End If
        ' Slots 75 and 76 are fixed to 0 and 1 on every card, so they never cause a content
        ' mismatch.
        fields(75) = 0
        fields(76) = 1
        Return fields
    End Function
    ''' <summary>
    ''' Joins the non-empty ";"-separated parts. For example, "John;;Q;" gives "John;Q", and "" or
    ''' ";;" gives Nothing.
    ''' </summary>
    Private Function JoinNonEmpty(ByVal source As String) As String
        Dim items
        items = Split(source, ";")
        Dim index As Short, result As String
        For index = 0 To UBound(items)
            If items(index) <> "" Then
                If result <> "" Then result &= ";"
                result &= items(index)
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Returns the slot for a TEL, URL, EMAIL or X-MS-TEXT line. It tests keyText, all parameters
    ''' upper-cased and rejoined, for substrings such as "HOME" and "WORK", and it checks which
    ''' slots are already filled.
    ''' </summary>
    Private Function FieldIndexFor(ByVal keyParts() As String, ByVal fields() As String) As Short
        Dim keyText As String, customIndex As Integer
        keyText = UCase(Join(keyParts, ";"))
        Select Case UCase(Mid(keyParts(0), InStrRev(keyParts(0), ".") + 1))
            Case "TEL"
                ' TEL rules: HOME+FAX gives 18; HOME gives 16, or 17 once 16 is filled; WORK+FAX
                ' gives 30; WORK gives 28, or 29 once 28 is filled; CELL gives 5, or 43 once 5 is
                ' filled; PAGER gives 4; anything else gives 28, even if it is already filled.
                If InStr(keyText, "HOME") = 0 Then
                    If InStr(keyText, "WORK") <> 0 Then
                        If InStr(keyText, "FAX") <> 0 Then
                            Return 30
                        ElseIf fields(28) <> "" Then
                            Return 29
                        Else
                            Return 28
                        End If
                    ElseIf InStr(keyText, "CELL") <> 0 Then
                        If fields(5) <> "" Then
                            Return 43
                        Else
                            Return 5
                        End If
                    ElseIf InStr(keyText, "PAGER") = 0 Then
                        Return 28
                    Else
                        Return 4
                    End If
                ElseIf InStr(keyText, "FAX") <> 0 Then
                    Return 18
                ElseIf fields(16) <> "" Then
                    Return 17
                Else
                    Return 16
                End If
            ' A HOME URL, or the first untyped URL, goes to slot 10. WORK URLs and later untyped
            ' ones go to slot 35.
            Case "URL", "X-LOTUS-URI"
                If InStr(keyText, "HOME") <> 0 Then
                    Return 10
                ElseIf InStr(keyText, "WORK") = 0 Then
                    If fields(10) = "" Then
                        Return 10
                    Else
                        Return 35
                    End If
                Else
                    Return 35
                End If
            ' A PREF address takes slot 7 and pushes an earlier slot-7 address into an empty slot
            ' 8. For example, "EMAIL:a" then "EMAIL;PREF:b" leaves 7 = "b" and 8 = "a". Non-PREF
            ' addresses fill 7, then 8.
            Case "EMAIL"
                If InStr(keyText, "PREF") = 0 Then
                    If fields(7) = "" Then
                        Return 7
                    Else
                        Return 8
                    End If
                Else
                    If fields(7) <> "" And fields(8) = "" Then fields(8) = fields(7)
                    Return 7
                End If
            Case "X-MS-TEXT"
                ' Counting down from 20 matters because "CUSTOM1" is a substring of "CUSTOM12".
                ' Testing 12 first maps that key correctly.
                For customIndex = 20 To 1 Step -1
                    If InStr(keyText, "CUSTOM" & customIndex) <> 0 Then
                        Select Case customIndex
                            Case 1
                                Return 46
                            Case 2
                                Return 33
                            Case 3
                                Return 9
                            Case 4
                                Return 20
                            Case 5, 6, 7
                                Return 47 + customIndex - 5
                            Case 8 To 20
                                ' CUSTOM8 to CUSTOM20 map to slots 60 to 72. For example, CUSTOM10
                                ' gives 60 + 10 - 8 = 62.
                                Return 60 + customIndex - 8
                        End Select
                    End If
                Next
        End Select
        ' Slot 0 is never hashed or written to the database, since both start at index 1. Lines
        ' with no match are therefore dropped.
        Return 0
    End Function
    ''' <summary>
    ''' Takes vbNullChar-separated pairs of remote URL and ROWID and links each row to its URL with
    ''' a fresh hash. The list must have an even number of items, and every ROWID must already be in
    ''' localRows.
    ''' </summary>
    Public Sub LoadCardHashes(ByVal hashList As String)
        Dim items() As String
        items = Split(hashList, vbNullChar)
        Dim index As Integer
        For index = 0 To items.Length - 1 Step 2
            UpdateSyncTag(items(index), "C_" & items(index + 1))
        Next
    End Sub
    ''' <summary>
    ''' Uploads the rows MergeRemoteRows left unmatched. The field count per row comes from the
    ''' first entry in localRows. This works because the rows passed in are localRows entries with
    ''' Chr(1) turned into vbNullChar.
    ''' </summary>
    Private Sub UploadRows(ByVal rowData As String)
        Dim sampleFields() As String
        sampleFields = Split(ValueAt(localRows, 0), Chr(1))
        Dim fieldCount As Integer
        fieldCount = sampleFields.Length
        Dim values() As String, lastIndex As Integer
        values = Split(rowData, vbNullChar)
        lastIndex = values.Length - 1
        ' If the item count is not an exact multiple of the row width, the batch is ignored and
        ' nothing is uploaded.
        If (lastIndex + 1) Mod fieldCount = 0 Then
            Dim remoteId As String
            For rowStart As Integer = 0 To lastIndex Step fieldCount
                If values(rowStart + syncFieldIndex) <> "" Then
                    remoteId = values(rowStart + syncFieldIndex)
                Else
                    remoteId = ""
                End If
                Try
                    ' A failed card is skipped so the remaining cards still go out.
                    UploadCard(remoteId, values, rowStart)
                Catch
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Creates or replaces one card on the server and, on success, records the card URL and content
    ''' hash on the row. The row's first field is its ROWID, which ExportCard uses to build the
    ''' vCard text.
    ''' </summary>
    Private Sub UploadCard(ByVal remoteId As String, ByVal rows() As String, ByVal rowStart As Integer)
        Try
            Dim record As CardRecord
            Dim cardUrl As String = ""
            Dim isNew As Boolean = (remoteId = "")
            If remoteId <> "" Then
                ' A linked row is uploaded only while its card still exists in this fetch. A row
                ' whose card has vanished is left alone.
                If remoteCards.Contains(remoteId) Then
                    cardUrl = remoteId
                End If
            Else
                ' A new card gets addressBookUrl & GUID & ".vcf" as its URL, for example
                ' "…/contacts/" & "1b4e…" & ".vcf". The same string becomes the row's link.
                remoteId = System.Guid.NewGuid.ToString
                remoteId = addressBookUrl & remoteId & ".vcf"
                cardUrl = remoteId
            End If
            If cardUrl = "" Then Exit Sub
            Dim cardText As String
            cardText = ExportCard(rows(rowStart), rows, rowStart)
            Dim endPosition As Integer
            Dim etag As String
            If cardRecords.Contains(cardUrl) Then
                record = CType(cardRecords(cardUrl), CardRecord)
                If record.ExtraLines <> "" Then
                    endPosition = InStr(cardText, "END:VCARD", CompareMethod.Text)
                    ' Kept extra lines, such as PHOTO and unmapped properties, go back in just
                    ' before END:VCARD, so the server does not lose them on replacement.
                    cardText = Left(cardText, endPosition - 1) & record.ExtraLines & vbCrLf & "END:VCARD"
                End If
                etag = record.ETag
                ' The card is replaced in place (If-Match), so it keeps the UID the server knows it by.
                If record.Uid <> "" Then cardText = Replace(cardText, vbCrLf & "UID:" & ExtractUid(cardText) & vbCrLf, vbCrLf & "UID:" & record.Uid & vbCrLf)
            End If
            Dim uploaded As Boolean
            ' The stored etag goes out as If-Match. For a new card it is Nothing, so no If-Match
            ' header is sent.
            uploaded = SendRequest(cardUrl, "PUT", cardText, "text/vcard", "text/vcard; charset=utf-8", etag)
            If uploaded Then
                If Not (isNew) Then
                    updatedRemote = updatedRemote + 1
                Else
                    addedRemote = addedRemote + 1
                End If
                ' The link and hash are written only after a successful PUT, so a failed card
                ' keeps its old link and is tried again on the next run.
                UpdateSyncTag(remoteId, "C_" & rows(rowStart))
            End If
            UpdateSummary()
        Catch ex As WebException

        End Try

    End Sub
    ''' <summary>
    ''' Builds the vCard from the database row with the given ROWID; the other arguments are not
    ''' used.
    ''' </summary>
    Private Function ExportCard(ByVal rowId As String, ByVal rows() As String, ByVal rowStart As Integer) As String
        Return WinPIM.Class5.dbcontact_0.ExportvCard(CInt(rowId), "", "")
    End Function
    ''' <summary>
    ''' Merges the 87-slot remote rows into the database and returns the local rows still to upload.
    ''' A remote row whose content equals a local row's only links them. A card changed remotely
    ''' while the local row is unchanged since the last sync overwrites the row. When both sides
    ''' changed, the local row is unlinked and the card inserted as a new row. A card not linked to
    ''' any row is inserted as new.
    ''' </summary>
    Public Function MergeRemoteRows(ByVal remoteData As String) As String
        ' Each flag corresponds to one localByContent entry, in ValueAt order. An entry left
        ' unflagged is returned for upload.
        Dim matched(localByContent.Count - 1) As Boolean
        Dim fieldCount As Integer = 87, content As String = ""
        If remoteData <> "" Then
            Dim remoteFields() As String
            remoteFields = Split(remoteData, "" & vbNullChar & "")
            ' A row count that does not divide by 87 returns "" at once, so nothing is uploaded
            ' either.
            If remoteFields.Length Mod fieldCount = 0 Then
                For rowStart As Integer = 0 To remoteFields.Length - 1 Step fieldCount
                    Dim remoteContent As String, remoteHash As String, localHash As String, _
                         localFields() As String, storedHash As String, localContent As String
                    remoteContent = ""
                    Dim localRow As String
                    ' The content key is slots 1 to 59, the same range LoadLocalRows uses, so
                    ' identical data produces identical keys on both sides.
                    remoteContent = String.Join(vbNullChar, remoteFields, rowStart + 1, 59)
                    If Not (localByContent.Contains(remoteContent)) Then
                        If localById.Contains(remoteFields(rowStart + fieldCount - 1)) Then
                            If InStr(remoteIdList, remoteFields(rowStart + fieldCount - 1)) <> 0 Then
                                localRow = localRows.Item(localById.Item(remoteFields(rowStart + fieldCount - 1)))
                                localFields = Split(localRow, Chr(1))
                                localContent = String.Join(vbNullChar, localFields, 1, 59)
                                remoteHash = ComputeHash(remoteContent)
                                localHash = ComputeHash(localContent)
                                storedHash = localFields(syncFieldIndex + 1)
                                ' storedHash is the tag from the last sync. If the local row still
                                ' matches it and the remote card does not, only the server
                                ' changed, so the remote version is written over the row.
                                If storedHash = localHash And storedHash <> remoteHash Then
                                    matched(IndexOfKey(localByContent, localContent)) = True
                                    SaveRemoteRow(remoteFields, rowStart, localFields(0))
                                ElseIf storedHash <> localHash And storedHash <> remoteHash Then
                                    UpdateSyncTag("", localFields(0), localFields(1), localFields(2), localContent)
                                    localFields(syncFieldIndex) = ""
                                    localRow = String.Join(Chr(1), localFields)
                                    localRows.Item(localById.Item(remoteFields(rowStart + fieldCount - 1))) = localRow
                                    SaveRemoteRow(remoteFields, rowStart, "")
                                End If
                            End If
                        Else
                            ' A card that no local row links to is inserted as a new row.
                            SaveRemoteRow(remoteFields, rowStart, "")
                        End If
                    Else
                        ' Equal content needs no data change; the local row is flagged so it is
                        ' not uploaded.
                        matched(IndexOfKey(localByContent, remoteContent)) = True
                        ' If no row carries this card's URL yet, the content-equal row is linked
                        ' to it by storing the URL and hash.
                        If Not (localById.Contains(remoteFields(rowStart + fieldCount - 1))) Then
                            localRow = localRows.Item(localByContent.Item(remoteContent))
                            localFields = Split(localRow, Chr(1))
                            content = String.Join(vbNullChar, localFields, 1, 59)
                            If localById.Contains(remoteFields(rowStart + fieldCount - 1)) Then
                                If localFields(1) <> "" Then
                                    SaveRemoteRow(remoteFields, rowStart, "")
                                Else
                                    UpdateSyncTag(remoteFields(rowStart + fieldCount - 1), localFields(0), localFields(1), localFields(2), content)
                                End If
                            Else
                                UpdateSyncTag(remoteFields(rowStart + fieldCount - 1), localFields(0), localFields(1), localFields(2), content)
                            End If
                        End If
                    End If
                Next
            Else
                Return ""
            End If
        End If
        ' Unmatched rows are returned with Chr(0) separators and joined by vbNullChar, giving the
        ' flat list UploadRows expects.
        Dim result As String = ""
        For index As Integer = 0 To localByContent.Count - 1
            If Not (matched(index)) Then
                Dim localRow As String
                localRow = localRows.Item(ValueAt(localByContent, index))
                If result <> "" Then result &= vbNullChar
                result &= Replace(localRow, Chr(1), Chr(0))
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Writes one remote row: an UPDATE when rowId is given, otherwise an INSERT. The values are
    ''' slots 1 to 86, then the card URL and the content hash in the two sync columns (87 and 88). A
    ''' photo, if any, is saved first and referenced from slot 38.
    ''' </summary>
    Private Sub SaveRemoteRow(ByVal rows() As String, ByVal rowStart As Integer, ByVal rowId As String)
        Dim columnCount As Integer
        If rowId = "" Then
            columnCount = 88
        Else
            columnCount = 88
        End If
        Dim photoReference As String
        Dim record As CardRecord
        Dim sql As String
        ' A photo known only by URL is downloaded with the account credentials. A failed download
        ' just leaves the row without a picture.
        If cardRecords.Contains(rows(rowStart + 86)) Then
            record = CType(cardRecords(rows(rowStart + 86)), CardRecord)
            If Not (record.Url = "") And record.Data Is Nothing Then
                Dim client As New WebClient
                client.Headers.Add("Authorization", "Basic " & authToken)
                Try
                    record.Data = client.DownloadData(record.Url)
                Catch
                End Try
            End If
            If record.Data IsNot Nothing Then
                Dim savedPath As String
                ' The file name is the contact name plus the photo TYPE, with invalid characters
                ' replaced. For example, "A/B" and "JPEG" give "A_B.JPEG". The stored reference is
                ' the saved path, then "?", then the name.
                savedPath = WinPIM.Class5.common_0.SaveDocument(record.Data, ToFileName(rows(rowStart + 39)) & "." & ToFileName(record.Extension))
                photoReference = savedPath & "?" & rows(rowStart + 39)
            End If
        End If
        Dim values() As String
        ReDim values(columnCount)
        ' Each value is single-quoted with embedded quotes doubled. For example, O'Neil becomes
        ' 'O''Neil'.
        For index As Integer = 1 To columnCount - 2
            values(index) = "'" & Replace(rows(rowStart + index), "'", "''") & "'"
        Next
        values(75) = "0"
        values(76) = "1"
        values(columnCount - 1) = "'" & Replace(rows(rowStart + 86), "'", "''") & "'"
        ' The hash covers slots 1 to 59, the same range later compared in MergeRemoteRows and
        ' PruneRows, so a row stays "unchanged" until its data differs.
        values(columnCount) = "'" & ComputeHash(String.Join(vbNullChar, rows, rowStart + 1, 59)) & "'"
        values(80) = "'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        values(38) = "'" & Replace(photoReference, "'", "''") & "'"
        Dim names() As String
        ReDim names(columnCount)
        ' Column names come from FieldName, so values(n) lines up with column n only while the
        ' table keeps that column order.
        For index As Integer = 1 To columnCount - 2
            names(index) = WinPIM.Class5.dbcontact_0.FieldName(index)
        Next
        names(columnCount - 1) = syncField
        names(columnCount) = syncTagField
        If rowId <> "" Then
            sql = "update main set "
            For index As Integer = 1 To names.Length - 1
                ' The UPDATE leaves the listed columns and columns 60 to 79 untouched. It writes
                ' the other columns below 81 plus the two sync columns; LoadLocalRows blanks the
                ' same skipped columns.
                Select Case index
                    Case 1
                    Case 2
                    Case 9
                    Case 19
                    Case 20
                    Case 21
                    Case 33
                    Case 36
                    Case 38
                    Case 41
                    Case 42
                    Case 46 To 50
                    Case 52
                    Case 53, 54
                    Case 60 To 79
                    Case Is < 81
                        sql &= names(index) & "=" & values(index) & ","
                    Case Else
                        If index = columnCount - 1 Or index = columnCount Then _
                            sql &= names(index) & "=" & values(index) & ","
                End Select
            Next
            If Right(sql, 1) = "," Then sql = sql.Substring(0, sql.Length - 1)
            sql &= " where ROWID='" & rowId & "'"
            updatedLocal += 1
        Else
            ' Only new rows get a creation time, a fresh slot-86 value from the current ticks in
            ' hex, the user from user_0.UserID, and groupId in column 76.
            values(81) = "'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "'"
            values(86) = "'" & Date.Now.Ticks.ToString("x") & "'"
            values(82) = "'" & WinPIM.Class5.user_0.UserID(WinPIM.Class5.string_4) & "'"
            values(83) = "'" & WinPIM.Class5.user_0.UserID(WinPIM.Class5.string_4) & "'"
            values(76) = "'" & groupId & "'"
            ' When the Private setting is nonzero, columns 84 and 85 are set to the user id
            ' wrapped in commas, for example ",7,".
            If WinPIM.Class5.smethod_86("Setting", "Private", 0) <> 0 Then
                values(84) = "'," & WinPIM.Class5.user_0.UserID(WinPIM.Class5.string_4) & ",'"
                values(85) = "'," & WinPIM.Class5.user_0.UserID(WinPIM.Class5.string_4) & ",'"
            End If
            sql = "insert into main (" & String.Join(",", names, 1, columnCount) & ") " & _
                    "VALUES (" & String.Join(",", values, 1, columnCount) & ")"
            addedLocal += 1
        End If
        UpdateSummary()
        ' The counters and summary are updated before the statement runs, so a failing statement
        ' still counts.
        WinPIM.Class5.dbcontact_0.Execute(sql, True)
        ' The surrounding quotes are stripped from value 86 before it is appended to newRowIds.
        If values(86).Substring(0, 1) = "'" Then
            WinPIM.Class5.AppendDelimited(newRowIds, values(86).Substring(1, values(86).Length - 2), ",", False)
        End If
    End Sub
    ''' <summary>
    ''' Replaces each character Path.GetInvalidFileNameChars lists with "_"; Nothing gives "".
    ''' </summary>
    Private Function ToFileName(ByVal name As String) As String
        If name Is Nothing Then Return ""
        For Each invalidChar As Char In Path.GetInvalidFileNameChars()
            name = name.Replace(invalidChar, "_"c)
        Next
        Return name
    End Function
    ''' <summary>
    ''' Rebuilds the flat remote row list from the URLs still in remoteIdList. Each card contributes
    ''' all 87 slots, and cards no longer in remoteCards are skipped. Because DeleteRemoteCards runs
    ''' first, cards deleted on the server in this run are not merged back in.
    ''' </summary>
    Private Function BuildRemoteRows() As String
        If remoteIdList = "" Then Return ""
        Dim ids() As String
        ids = Split(remoteIdList, vbNullChar)
        Dim builder As New System.Text.StringBuilder, rowText As String, index As Integer
        For index = 0 To ids.Length - 1
            rowText = ""
            rowText = GetRemoteRow(ids(index), True)
            If rowText = "" Then Continue For
            If builder.Length <> 0 Then builder.Append(vbNullChar)
            builder.Append(rowText)
        Next
        Return (builder.ToString)
    End Function
    ''' <summary>
    ''' Deletes the given cards on the server after removing them from remoteIdList. The removal
    ''' from remoteIdList happens even when the card is not in remoteCards, so such a card is
    ''' neither deleted nor re-imported.
    ''' </summary>
    Private Sub DeleteRemoteCards(ByVal remoteIds As String)
        If remoteIds = "" Then Exit Sub
        Dim ids() As String
        ids = Split(remoteIds, vbNullChar)
        Dim toDelete As String, index As Integer
        toDelete = ""
        For index = 0 To ids.Length - 1
            If InStr(remoteIdList, ids(index)) <> 0 Then
                WinPIM.Class5.RemoveItem(remoteIdList, ids(index), vbNullChar)
                If remoteCards.ContainsKey(ids(index)) Then
                    ' Each queued deletion adds one to expectedCount, and DeleteRemoteCard adds
                    ' one to processedCount when the card was found, so the two stay paired.
                    expectedCount += 1
                    WinPIM.Class5.AppendDelimited(toDelete, ids(index), ",", False)
                End If
            End If
        Next
        If toDelete = "" Then Exit Sub
        ids = Split(toDelete, ",")
        Try
            For index = 0 To ids.Length - 1
                DeleteRemoteCard(ids(index), False)
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Without forceDelete, only cards from this fetch are deleted, and a success updates
    ''' deletedRemote and drops the card from remoteCards. With forceDelete, DELETE goes to the
    ''' given URL and nothing is counted.
    ''' </summary>
    Private Sub DeleteRemoteCard(ByVal remoteId As String, Optional ByVal forceDelete As Boolean = False)
        Dim cardUrl As String = ""
        If Not (forceDelete) Then
            If remoteCards.Contains(remoteId) Then
                cardUrl = remoteId
            End If
        Else
            cardUrl = remoteId
        End If
        If cardUrl = "" Then
            processedCount = processedCount + 1
            Exit Sub
        End If
        Try
            Dim deleted As Boolean
            deleted = SendRequest(cardUrl, "DELETE")
            If Not (forceDelete) And deleted Then
                processedCount += 1
                deletedRemote += 1
                UpdateSummary()
                remoteCards.Remove(remoteId)
            End If
        Catch ex As WebException
        End Try
    End Sub
    ''' <summary>
    ''' Returns the body of a GET when the status is 200, read as text with StreamReader's default
    ''' UTF-8 decoding. Any other outcome returns Nothing, which VB compares equal to "".
    ''' </summary>
    Private Function DownloadText(ByVal url As String) As String
        Try
            Dim request As HttpWebRequest, response As HttpWebResponse = Nothing
            Try
                request = CType(WebRequest.Create(url), HttpWebRequest)
                request.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10.7; rv:13.0) Gecko/20100101 Firefox/13.0.1"
                request.Headers.Add("Authorization", "Basic " & authToken)
                request.Headers.Add("Depth", "1")
                request.Method = "GET"
                response = CType(request.GetResponse(), HttpWebResponse)
                Using response
                If response.StatusCode = HttpStatusCode.OK Then
                    Dim reader As New StreamReader(response.GetResponseStream())
                    Return reader.ReadToEnd
                End If
                End Using
            Catch
            End Try
        Catch ex As WebException
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Looks at locally deleted rows that are linked to a card. If the card changed on the server
    ''' since the last sync, the row is restored. Otherwise the card is queued in deletedLocal for
    ''' removal on the server. It always ends by loading the live rows through LoadLocalRows, which
    ''' PruneRows and MergeRemoteRows depend on.
    ''' </summary>
    Public Sub CollectDeletions()
        Dim condition As String, queryResult As String
        Dim rows() As String, rowIndex As Integer, unchanged As Boolean, remoteFields() As String
        Dim rowFields() As String
        Dim remoteContent As String
        Dim categoryIds As String
        Dim restoreIds As String

        condition = "DeletedTime<>''"
        If Not (includeSubGroups) Then
            condition &= " and (Parent='" & groupId & "' or Instr(MapList,'," & groupId & ",')) and Type<>9"
        Else
            WinPIM.Class5.GetCategoryIds(WinPIM.Class5.dbcontact_0, groupId, categoryIds)
            condition &= " and Parent in (" & categoryIds & ") and Type<>9"
        End If
        queryResult = WinPIM.Class5.dbcontact_0.Query("select * from main where " & condition)
        If queryResult = "" Then GoTo LoadRows
        rows = Split(queryResult, vbNullChar)
        restoreIds = ""
        For rowIndex = 0 To rows.Length - 1
            rowFields = Split(rows(rowIndex), Chr(1))
            ' Rows without both a link and a hash were never synced, so their deletion has nothing
            ' to send.
            If rowFields(syncFieldIndex) = "" Or _
                    rowFields(syncFieldIndex + 1) = "" Then Continue For
            If deletedLocal.Contains(rowFields(syncFieldIndex)) Then Continue For
            unchanged = False
            remoteContent = ""
            If remoteCards.Contains(rowFields(syncFieldIndex)) Then
                remoteFields = CType(remoteCards.Item(rowFields(syncFieldIndex)), String())
                remoteContent = String.Join(vbNullChar, remoteFields, 1, 59)
            End If
            ' The card counts as changed only when its current content hash differs from the
            ' stored tag. A card missing from the fetch counts as unchanged and is still queued,
            ' then filtered out by DeleteRemoteCards.
            If remoteContent <> "" Then
                If rowFields(syncFieldIndex + 1) = ComputeHash(remoteContent) Then _
                    unchanged = True
            Else
                unchanged = True
            End If
            If Not (unchanged) Then
                WinPIM.Class5.AppendDelimited(restoreIds, rowFields(0), ",", False)
            Else
                deletedLocal.Add(rowFields(syncFieldIndex), rowFields(0))
            End If
        Next
        If restoreIds = "" Then GoTo LoadRows
        rows = Split(restoreIds, ",")
        restoreIds = Replace(restoreIds, ",", "','")
        ' Restored rows get an empty DeletedTime and count as local additions. Since LoadLocalRows
        ' runs after this, they take part in the merge like any live row.
        WinPIM.Class5.dbcontact_0.Execute("update main set DeletedTime='' where ROWID in ('" & restoreIds & "')", True)
        addedLocal += rows.Length
        UpdateSummary()
LoadRows:
        LoadLocalRows()
    End Sub
    ''' <summary>
    ''' Finds the position of a key in the Keys order. It returns 0 when the key is absent, the same
    ''' as for the first key, so a caller needs Contains to tell the two apart.
    ''' </summary>
    Private Function IndexOfKey(ByRef table As Hashtable, ByVal key As String) As Integer
        Dim keys As New ArrayList(table.Keys)
        Dim index As Integer
        For index = 0 To keys.Count - 1
            If keys.Item(index) = key Then
                Return index
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Takes the URLs present on the server and finds linked local rows whose card has disappeared.
    ''' Those unchanged since the last sync are marked deleted and unlinked, while changed ones are
    ''' kept. It then returns the URLs queued by CollectDeletions, joined by vbNullChar, and empties
    ''' deletedLocal.
    ''' </summary>
    Public Function PruneRows(ByVal remoteIds As String) As String
        Dim seen() As Boolean
        ' seen is only allocated when rows are linked. With none, the loops below do not run and
        ' it is never indexed.
        If localById.Count Then
            ReDim seen(localById.Count - 1)
        End If
        Dim index As Integer, currentHash As String, prunedIds As String
        Dim idList() As String
        Dim indexList() As String
        Dim content As String, unchanged As Boolean
        Dim localFields() As String
        Dim prunedList() As String
        ' With no remote cards at all, every linked row counts as unseen, so each unchanged linked
        ' row gets deleted.
        If remoteIds = "" Then GoTo CollectUnseen
        idList = Split(remoteIds, vbNullChar)
        For index = 0 To idList.Length - 1
            If localById.Contains(idList(index)) Then
                seen(IndexOfKey(localById, idList(index))) = True
            End If
        Next
CollectUnseen:
        Dim localCount As Integer = localById.Count
        Dim unseenIndexes As String = ""
        ' Unseen positions are collected from the highest index down. Each removal below then uses
        ' KeyAt on the table as it stands at that moment.
        For index = localCount - 1 To 0 Step -1

            If Not (seen(index)) Then
                WinPIM.Class5.AppendDelimited(unseenIndexes, CStr(index), ",", False)
            End If
        Next
        prunedIds = ""
        If unseenIndexes = "" Then GoTo MarkDeleted
        indexList = Split(unseenIndexes, ",")
        For index = 0 To indexList.Length - 1
            unchanged = False
            localFields = Split(localRows.Item(ValueAt(localById, CInt(indexList(index)))), Chr(1))
            content = String.Join(vbNullChar, localFields, 1, 59)
            currentHash = ComputeHash(content)
            ' A row edited locally since the last sync, whose hash no longer matches the tag,
            ' survives even though its card is gone.
            If currentHash <> localFields(syncFieldIndex + 1) Then
            Else
                unchanged = True
            End If
            If unchanged Then
                localByContent.Remove(content)
                WinPIM.Class5.AppendDelimited(prunedIds, localFields(0), ",", False)
                localById.Remove(KeyAt(localById, CInt(indexList(index))))
                localRows.Remove("C_" & localFields(0))
            End If
        Next
MarkDeleted:
        If prunedIds = "" Then GoTo CollectDeleted
        prunedIds = Replace(prunedIds, ",", "','")
        ' The pruned rows get a DeletedTime of now and an empty sync link, so a later
        ' CollectDeletions skips them.
        WinPIM.Class5.dbcontact_0.Execute("update main set " & syncField & "='',DeletedTime='" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "' where ROWID in ('" & prunedIds & "')", True)
        prunedList = Split(prunedIds, ",")
        deletedLocalCount += prunedList.Length
        UpdateSummary()
' Rows still in localRows have their link cleared, so the merge does not treat them as linked to a
' card that is about to be deleted.
CollectDeleted:
        remoteIds = ""
        For index = deletedLocal.Count - 1 To 0 Step -1
            If remoteIds <> "" Then remoteIds &= vbNullChar
            remoteIds &= KeyAt(deletedLocal, index)
            If localRows.Contains("C_" & ValueAt(deletedLocal, index)) Then
                UpdateSyncTag("", "C_" & ValueAt(deletedLocal, index))
            End If
            deletedLocal.Remove(KeyAt(deletedLocal, index))
        Next
        Return remoteIds
    End Function
    ''' <summary>
    ''' Loads the live rows of the selected group into localRows, localByContent and localById. Each
    ''' row is first normalised so its slots 1 to 59 can be compared and hashed against ParseVCard
    ''' output.
    ''' </summary>
    Private Sub LoadLocalRows()
        ' Create list for cards to be registered to card server
        Dim condition As String, queryResult As String
        Dim rows() As String, rowIndex As Integer, fieldIndex As Integer, _
            content As String, rowFields() As String
        Dim categoryIds As String

        ' Rows with ROWID 1 or lower and rows of Type 9 are always excluded.
        condition = "(DeletedTime='' or DeletedTime is null) and ROWID>1"
        If Not (includeSubGroups) Then
            condition &= " and (Parent='" & groupId & "' or Instr(MapList,'," & groupId & ",')) and Type<>9"
        Else
            WinPIM.Class5.GetCategoryIds(WinPIM.Class5.dbcontact_0, groupId, categoryIds)
            condition &= " and Parent in (" & categoryIds & ") and Type<>9"
        End If
        queryResult = WinPIM.Class5.dbcontact_0.Query("select * from [main] where " & condition)
        If queryResult = "" Then Exit Sub
        rows = Split(queryResult, vbNullChar)
        For rowIndex = 0 To rows.Length - 1
            rowFields = Split(rows(rowIndex), Chr(1))
            ' Dates are reformatted to yyyy-MM-dd, the form ParseVCard produces. For example, a
            ' stored 15.02.1980 becomes "1980-02-15".
            If rowFields(51) = "" Then
            Else
                rowFields(51) = CDate(rowFields(51)).ToString("yyyy-MM-dd")
            End If

            ' The listed columns, and every column from 60 on except the sync pair, are blanked so
            ' that data the vCard exchange does not carry never makes two rows differ.
            For fieldIndex = 1 To rowFields.Length - 1
                Select Case fieldIndex
                    Case 1, 2, 9, 19, 20, 21, 33, 36, 38, 41, 42, 46 To 50, 52, 53, 54
                        rowFields(fieldIndex) = ""
                    Case Is < 60
                    Case Else
                        If Not (fieldIndex = syncFieldIndex + 1) And _
                                Not (fieldIndex = syncFieldIndex) Then
                            rowFields(fieldIndex) = ""
                        End If
                End Select
            Next
            rows(rowIndex) = String.Join(Chr(1), rowFields)
            localRows.Add("C_" & rowFields(0), rows(rowIndex))
            content = String.Join(vbNullChar, rowFields, 1, 59)
            ' Only the first row with a given content key is registered, so a second identical row
            ' is never matched and is always returned for upload.
            If Not (localByContent.Contains(content)) Then _
                   localByContent.Add(content, "C_" & rowFields(0))
            ' A second row linked to an already claimed URL is unlinked in the database by
            ' UpdateSyncTag with an empty id, leaving only the first row tied to that card.
            If rowFields(syncFieldIndex) <> "" Then
                If localById.Contains(rowFields(syncFieldIndex)) Then
                    UpdateSyncTag("", rowFields(0), rowFields(syncFieldIndex), rowFields(syncFieldIndex + 1), content)

                Else
                    localById.Add(rowFields(syncFieldIndex), "C_" & rowFields(0))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Looks up the row by its "C_" key and passes its current link, tag and content key to the
    ''' full overload. The row must already be in localRows.
    ''' </summary>
    Private Sub UpdateSyncTag(ByVal remoteId As String, ByVal rowKey As String)
        Dim content As String
        Dim rowFields() As String = Split(localRows.Item(rowKey), Chr(1))
        content = String.Join(vbNullChar, rowFields, 1, 59)
        UpdateSyncTag(remoteId, rowFields(0), rowFields(syncFieldIndex), rowFields(syncFieldIndex + 1), content)
    End Sub
    ''' <summary>
    ''' Writes the link and the content hash only when something differs. A new or changed link
    ''' writes both columns, an unchanged link with a new hash writes the tag only, and a match on
    ''' both writes nothing. For example, an empty link plus a new URL updates both columns.
    ''' </summary>
    Private Sub UpdateSyncTag(ByVal remoteId As String, ByVal rowId As String, ByVal currentSync As String, ByVal currentTag As String, ByVal content As String)
        Dim contentHash As String = ComputeHash(content)
        If Not (currentSync = remoteId) Then
            WinPIM.Class5.dbcontact_0.Execute("update main set " & syncField & "='" & Replace(remoteId, "'", "''") & "'," & syncTagField & "='" & contentHash & "' where ROWID='" & rowId & "'", True)
        Else
            If currentTag <> contentHash Then _
                WinPIM.Class5.dbcontact_0.Execute("update main set " & syncTagField & "='" & contentHash & "' where ROWID='" & rowId & "'", True)
        End If

    End Sub
    ''' <summary>
    ''' Hashes the UTF-16 bytes of the text with WinPIM15.CRC and returns Hex of its Value,
    ''' upper-case with no leading zeros. All stored tags and comparisons go through here, so they
    ''' stay consistent with each other.
    ''' </summary>
    Private Function ComputeHash(ByVal source As String) As String
        Dim checksum As New WinPIM15.CRC, sourceBytes() As Byte
        sourceBytes = Encoding.Unicode.GetBytes(source)
        checksum.CalculateBytes(sourceBytes)
        Return (Hex(checksum.Value))
    End Function
    ''' <summary>
    ''' With includeAll, all 87 slots, 0 to 86, are joined with Chr(0); otherwise slots 1 to 85. An
    ''' unknown URL gives "".
    ''' </summary>
    Private Function GetRemoteRow(ByVal remoteId As String, Optional ByVal includeAll As Boolean = True) As String
        Dim fields() As String, rowText As String, separator As String
        separator = Chr(0)
        If Not (remoteCards.Contains(remoteId)) Then Return ""
        fields = CType(remoteCards(remoteId), String())
        If Not (includeAll) Then
            rowText = String.Join(separator, fields, 1, 85)
        Else
            rowText = String.Join(separator, fields, 0, 87)
        End If
        Return rowText
    End Function
    ''' <summary>
    ''' Runs the merge once every counted card has been parsed. The order is: collect local
    ''' deletions and load local rows, prune rows whose cards vanished, delete cards removed
    ''' locally, build the remote rows, merge them inside the "cloud" transaction, then upload what
    ''' is left outside it.
    ''' </summary>
    Private Sub CompleteSync()
        ' If the counts differ, CompleteSync returns before touching the database, and the
        ' account's sync stops without a merge.
        If processedCount <> expectedCount Then Exit Sub
        processedCount = 0
        expectedCount = 0
        Try
            Dim rowData As String
            ' This must come first: it fills localRows, localByContent and localById, which every
            ' later step reads.
            CollectDeletions()
            Dim deletedIds As String = PruneRows(remoteIdList)
            ' Deleting before BuildRemoteRows takes those cards out of remoteIdList, so they are
            ' not inserted again as new rows.
            DeleteRemoteCards(deletedIds)
            rowData = BuildRemoteRows()
            WinPIM.Class5.dbcontact_0.BeginTransaction("cloud")
            rowData = MergeRemoteRows(rowData)
            WinPIM.Class5.dbcontact_0.Commit("cloud")
            ReportProgress(WinPIM.ResourceStrings.FormatString(45003, providerName & WinPIM.ResourceStrings.GetString(30110), "", ""), 5)
            If rowData <> "" Then
                UploadRows(rowData)
            End If
            ReportProgress(WinPIM.ResourceStrings.FormatString(45003, providerName & WinPIM.ResourceStrings.GetString(30110), "", ""), 6)
            UpdateSummary()
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
        End Try
    End Sub

    Public Delegate Sub CompletedHandler(ByVal sPara As String)

    ''' <summary>
    ''' CardRecord holds per-card data from ParseVCard, keyed by card URL in cardRecords. Data and
    ''' Extension hold decoded photo bytes and their TYPE, and Url a photo link. ETag is sent as
    ''' If-Match on upload, ExtraLines are re-inserted before END:VCARD, and Uid restores the
    ''' server's UID.
    ''' </summary>
    Private Structure CardRecord
        Dim Data() As Byte
        Dim Extension As String
        Dim Url As String
        Dim ETag As String
        Dim ExtraLines As String
        Dim Uid As String
    End Structure

    Public Delegate Sub ProgressHandler(ByVal sInfo As String, ByVal iProgress As Integer)
End Class

End Namespace

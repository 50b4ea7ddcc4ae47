' Synchronises the local appointment table main in both directions with CalDAV calendars of
' Google, iCloud, Yahoo and other CalDAV servers. StartSync walks the stored accounts. For each
' one, UpdateCloudCalendar resets the shared per-account state and lists the calendars into
' ServerData, and SyncEventChanges collects every server event into ServerEvent, counting items so
' that CompleteSync runs only once all of them are handled. CompleteSync then confirms or undoes
' local deletions, applies server deletions locally, deletes locally removed events on the server,
' writes new and changed server events into main, and uploads unmatched local rows as iCalendar
' text with PUT. Changes are detected by comparing three hashes of the same eleven normalised
' fields: the one stored in each row at its last sync, the one of its current values and the one
' of the server's values.
Imports System.Xml.Serialization
Imports System.Net
Imports System.Text

Namespace WinPIM
''' <summary>
''' All sync state lives in instance fields that each account run clears and refills, so calls on
''' one instance must not overlap.
''' </summary>
Public Class CloudCalendarSync


#Region ";Variables and properties"

    ''' <summary>
    ''' Key is the scheme-and-host part of sServerPrefix plus the calendar's href, as built by
    ''' CreateCalendarDetail; value is a CalendarInfo. A repeated href makes Hashtable.Add throw,
    ''' and UpdateCloudCalendar's handler reports it.
    ''' </summary>
    Private ServerData As New Hashtable 'calendars found on the server
    Private sServerName As String
    ''' <summary>
    ''' Base URL of the current account's server; AddiCloudServer reduces it to scheme and host
    ''' whenever a server href, which is an absolute path, is appended.
    ''' </summary>
    Private sServerPrefix As String
    ''' <summary>
    ''' URL of the first calendar found for the account; new events whose Style matches no server
    ''' calendar are uploaded there.
    ''' </summary>
    Private sCalHomePath As String
    ''' <summary>
    ''' Base64 of "user:password", sent as HTTP Basic authorization by every request helper.
    ''' </summary>
    Private sAuthroization As String
    ''' <summary>
    ''' UIDs of server events found in this run, Chr(0)-separated in discovery order; membership is
    ''' tested with InStr, that is as a substring.
    ''' </summary>
    Private sServerUIDList As String
    ''' <summary>
    ''' Server events of the current account keyed by UID (cut at '@'), with CalendarEventData
    ''' values.
    ''' </summary>
    Private ServerEvent As New Hashtable
    Private ServerDetailData As New Hashtable
    ''' <summary>
    ''' Comma-separated UIDs written to table main by CreateLocalRow; read by ApplyCalendarStyles.
    ''' </summary>
    Private sNewUIDList As String
    ''' <summary>
    ''' Locally deleted rows whose deletion stands, UID → ROWID; filled by ReconcileLocalRows and
    ''' emptied by PruneDeletedRows.
    ''' </summary>
    Private hashLocalDeleted As New Hashtable
    ''' <summary>
    ''' Live linked rows, UID → "C_" &amp; ROWID; a second row with the same UID is unlinked instead
    ''' of added.
    ''' </summary>
    Private hashLocalEvent As New Hashtable
    ''' <summary>
    ''' Comparison key (Subject through Location joined with Chr(0)) → "C_" &amp; ROWID; the first
    ''' row with given values wins.
    ''' </summary>
    Private hashLocalData As New Hashtable
    ''' <summary>
    ''' "C_" &amp; ROWID → the whole normalised row with fields joined by Chr(1): ROWID, UID, stored
    ''' hash, Subject through Location, Style.
    ''' </summary>
    Private hashUID As New Hashtable

    ''' <summary>
    ''' Name of the column holding a row's server UID for the current account, e.g. GoogleSync or
    ''' CalDavSync4; set by GetCurrentSyncField.
    ''' </summary>
    Private sAPPTAG As String
    ''' <summary>
    ''' Name of the column holding the hash of a row's values at its last sync, e.g. GoogleSyncTag.
    ''' </summary>
    Private sAPPURL As String
    Private sAPPSELECT As String

    ''' <summary>
    ''' Per-account change counters, reset by UpdateCloudCalendar: the server ones count uploads and
    ''' server deletions, the local ones count rows written, restored or deleted in table main.
    ''' </summary>
    Private iServer_Created As Integer
    Private iServer_Modified As Integer
    Private iServer_Deleted As Integer
    Private iLocal_Created As Integer
    Private iLocal_Modified As Integer
    Private iLocal_Deleted As Integer

    Public StatusBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Server family of the current account: 1 Yahoo, 2 iCloud, 3 Google, 4 the remote.php/caldav
    ''' kind, 5 plain CalDAV. It selects URLs and filters throughout, and its numbers differ from
    ''' the stored account Type numbers.
    ''' </summary>
    Public ProviderKind As Integer
    ''' <summary>
    ''' Holds the last iCalendar text built for an upload.
    ''' </summary>
    Public PendingIcsBody As String
    ''' <summary>
    ''' Server items handled so far, compared with iExpectedCount (items found); CompleteSync works
    ''' only when the two are equal.
    ''' </summary>
    Private iProcessedCount As Integer
    Private iExpectedCount As Integer

    Public Event SyncCompleted As SyncCompletedHandler
    Public Event SyncProgress As SyncProgressHandler

    Private sCurrentServer As String
    ''' <summary>
    ''' True from the start of StartSync until after SyncCompleted is raised at its end; StopSync
    ''' also clears it.
    ''' </summary>
    Public SyncRunning As Boolean
    Private sCurrentSyncService As String

    Public Delegate Sub SyncCompletedHandler(ByVal sPara As String)

    ''' <summary>
    ''' One server event as parsed by ParseCalavStructure, plus the resource and calendar it came
    ''' from.
    ''' </summary>
    Public Structure CalendarEventData
        Public Subject As String
        Public Start As Date
        Public [End] As Date
        Public Location As String
        ''' <summary>
        ''' ParseCalavStructure always sets -1 here.
        ''' </summary>
        Public ReminderMinutes As Integer
        Public RecurrenceType As Integer
        Public RecurrenceEndDate As Date
        Public RecurrenceInterval As Integer
        Public DayOfWeekMask As Integer
        Public ExceptionDates As String
        Public Body As String
        ''' <summary>
        ''' UID cut at its first '@' (unless '@' is its first character), the same form kept in the
        ''' sAPPTAG column.
        ''' </summary>
        Public EventUid As String
        ''' <summary>
        ''' href as returned by the server, an absolute path; the scheme and host of sServerPrefix
        ''' are put in front when it is requested.
        ''' </summary>
        Public ResourceHref As String
        ''' <summary>
        ''' ServerData key of the calendar holding the event; ApplyCalendarStyles uses it to pick
        ''' the Style.
        ''' </summary>
        Public CalendarKey As String
    End Structure

    Public Delegate Sub SyncProgressHandler(ByVal sInfo As String, ByVal iProgress As Integer)

    ''' <summary>
    ''' A server calendar: name, colour and the local calendar slot chosen by GetCalendarNewTaskID
    ''' (ColorIndex 1 to 11, or -1 when no slot is free).
    ''' </summary>
    Public Structure CalendarInfo
        Public DisplayName As String
        Public ColorIndex As Integer
        Public Color As System.Drawing.Color
    End Structure

#End Region


#Region ";Functions for IsRunning"

    ''' <summary>
    ''' True when the last account synchronised created, modified or deleted any local row.
    ''' UpdateCloudCalendar resets the counters for each account, so earlier accounts of the same
    ''' StartSync run do not count.
    ''' </summary>
    Public Function HasPendingChanges() As Boolean
        If iLocal_Created > 0 Or iLocal_Modified > 0 Or iLocal_Deleted > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' SyncCompleted is raised with the service name recorded by the last StartSync call.
    ''' </summary>
    Public Sub StopSync()
        sServerPrefix = ""
        SyncRunning = False
        RaiseEvent SyncCompleted(sCurrentSyncService)
    End Sub

    ''' <summary>
    ''' Synchronises every enabled account in turn, one UpdateCloudCalendar call each, and raises
    ''' SyncCompleted once at the end.
    ''' </summary>
    Public Sub StartSync(ByVal sServiceName As String)
        Dim i As Integer
        Dim sUserAccount As String
        Dim sPassword As String
        Dim iAction As Integer

        Dim sAccountType As String

        sCurrentSyncService = sServiceName
        ' A non-empty service name is treated as an automatic run. When the Sync_Auto value is 0
        ' the run ends at once, but SyncCompleted is still raised; an empty name always proceeds.
        If sCurrentSyncService <> "" And Class5.smethod_86("SyncCloud", "Sync_Auto", 0) = 0 Then
            RaiseEvent SyncCompleted(sCurrentSyncService)
            Return
        End If
        SyncRunning = True

        ' Account numbers start at 1 because i starts at 0 and is incremented first. The loop ends
        ' at the first number whose User value is empty, so accounts after a gap are never
        ' reached. An account whose Deleted value is "1" is skipped without ending the loop.
        Do
            i = i + 1
            If Class5.smethod_86("SyncCloud", "MailAccount" & i & "User", "") = "" Then Exit Do
            If Class5.smethod_86("SyncCloud", "MailAccount" & i & "Deleted", "") = "1" Then Continue Do
            sUserAccount = Class5.smethod_86("SyncCloud", "MailAccount" & i & "User", "")
            ' The stored PWD value goes through Class5.StringDecode, and the result is put into
            ' the Basic authorization header built in UpdateCloudCalendar.
            sPassword = Class5.StringDecode(Class5.smethod_86("SyncCloud", "MailAccount" & i & "PWD", ""))
            iAction = Class5.smethod_86("SyncCloud", "MailAccount" & i & "Action", "")
            If Class5.smethod_40(iAction, 0) Then
                sAccountType = Class5.smethod_86("SyncCloud", "MailAccount" & i & "Type", 0)
                ' The stored Type and ProviderKind are numbered differently: Type 0→3, 1→2, 2→1,
                ' 3→4, 5→5. A Type with no Case here, such as 4, is skipped. GetCurrentSyncField
                ' must fill sAPPTAG and sAPPURL first, because UpdateCloudCalendar builds SQL from
                ' them.
                Select Case sAccountType
                    Case 0 'Gmail
                        GetCurrentSyncField(i, sAPPTAG, sAPPURL)
                        ProviderKind = 3
                        Me.UpdateCloudCalendar(sUserAccount, sPassword)
                    Case 1 'iCloud
                        GetCurrentSyncField(i, sAPPTAG, sAPPURL)
                        ProviderKind = 2
                        Me.UpdateCloudCalendar(sUserAccount, sPassword)
                    Case 2 'Yahoo
                        GetCurrentSyncField(i, sAPPTAG, sAPPURL)
                        ProviderKind = 1
                        Me.UpdateCloudCalendar(sUserAccount, sPassword)
                    Case 3 'ownCloud
                        GetCurrentSyncField(i, sAPPTAG, sAPPURL)
                        ProviderKind = 4
                        ' The remote.php kind and plain CalDAV also pass the account's URL value;
                        ' the other kinds derive their server from ProviderKind.
                        Me.UpdateCloudCalendar(sUserAccount, sPassword, Class5.smethod_86("SyncCloud", "MailAccount" & i & "URL", ""))
                    Case 5 'CalDAV
                        GetCurrentSyncField(i, sAPPTAG, sAPPURL)
                        ProviderKind = 5
                        Me.UpdateCloudCalendar(sUserAccount, sPassword, Class5.smethod_86("SyncCloud", "MailAccount" & i & "URL", ""))
                End Select
            End If
        Loop
        ' SyncCompleted is raised while SyncRunning is still True, so handlers run before the flag
        ' is cleared.
        RaiseEvent SyncCompleted(sCurrentSyncService)
        SyncRunning = False
    End Sub


    ''' <summary>
    ''' The caller's sAPPTAG receives the column that holds each row's server UID (e.g. GoogleSync),
    ''' and its sAPPURL receives the column that holds the hash of the row's values at last sync
    ''' (GoogleSyncTag). CalDAV accounts get per-account columns, so account 4 uses CalDavSync4 and
    ''' CalDavSyncTag4, and two CalDAV accounts never share link columns.
    ''' </summary>
    Private Sub GetCurrentSyncField(ByVal iAccountID As Integer, ByRef sFieldName As String, ByRef sTagName As String)
        Dim i As Short
        Dim sTemp As String

        Select Case Class5.smethod_86("SyncCloud", "MailAccount" & iAccountID & "Type", 0)
            Case 0
                sFieldName = "GoogleSync"
                sTagName = "GoogleSyncTag"
            Case 1
                sFieldName = "iCloudSync"
                sTagName = "iCloudSyncTag"
            Case 2
                sFieldName = "YahooSync"
                sTagName = "YahooSyncTag"
            Case 3
                sFieldName = "ownCloudSync"
                sTagName = "ownCloudSyncTag"
            Case 5
                sFieldName = "CalDavSync" & iAccountID
                sTagName = "CalDavSyncTag" & iAccountID
        End Select

        ' FieldName is read from index 1 upward until it returns the wanted name (the columns
        ' exist, nothing to do) or an empty string (end of the list). Only the UID column is
        ' looked for; when it is absent, both columns are added together.
        Do
            i = i + 1
            sTemp = Class5.dbappointment_0.FieldName(i)
            If sTemp = sFieldName Then Exit Sub
            If sTemp = "" Then Exit Do
        Loop
        Class5.dbappointment_0.Execute("ALTER TABLE main ADD " & sFieldName & " TEXT", True)
        Class5.dbappointment_0.Execute("ALTER TABLE main ADD " & sTagName & " TEXT", True)
    End Sub


    ''' <summary>
    ''' Synchronises one account: resets counters, builds credentials, resolves the server base URL,
    ''' lists calendars into ServerData and, if any were found, hands over to SyncEventChanges. Any
    ''' exception abandons this account with a ReportProgress message, and StartSync moves on to the
    ''' next account.
    ''' </summary>
    Private Sub UpdateCloudCalendar(ByVal s_User As String, ByVal s_Pwd As String, Optional ByVal sURL As String = "")
        Dim sAccountPath As String = Nothing

        Try
            Me.iServer_Created = 0
            Me.iServer_Modified = 0
            Me.iServer_Deleted = 0
            Me.iLocal_Created = 0
            Me.iLocal_Modified = 0
            Me.iLocal_Deleted = 0

            Dim arrA(1) As String
            arrA(0) = s_User
            arrA(1) = s_Pwd
            ' HTTP Basic credentials are "user:password" as ASCII bytes, Base64-encoded: user "a"
            ' with password "b" gives "a:b" → "YTpi". Under the ASCII encoding, non-ASCII
            ' characters become '?'.
            sAuthroization = arrA(0) & ":" & arrA(1)
            sAuthroization = Convert.ToBase64String(System.Text.Encoding.GetEncoding("ASCII").GetBytes(sAuthroization))

            Select Case ProviderKind
                Case 1 'Yahoo
                    sCurrentServer = " Yahoo "
                    sServerPrefix = "https://caldav.calendar.yahoo.com"
                Case 2 'iCloud
                    sCurrentServer = " iCloud "
                    ' iCloud hosts are numbered. The stored number (default 3) is formatted with
                    ' two digits, so 3 gives the host prefix p03. GetiCloudInfo returns a
                    ' principal id only if that host answers the PROPFIND.
                    Dim iCloudServer As Short = Class5.smethod_86("SyncCloud", "iCloudServer", 3)
                    sServerPrefix = "https://p" & iCloudServer.ToString("00") & "-caldav.icloud.com"
                    sAccountPath = GetiCloudInfo()
                    ' GetiCloudInfo returns Nothing when it finds nothing, and VB's = treats
                    ' Nothing and "" as equal, so this test catches it. Hosts 1 to 25 are then
                    ' tried in order, and the first that returns a principal is saved for later
                    ' runs.
                    If sAccountPath = "" Then
                        For iCloudServer = 1 To 25
                            sServerPrefix = "https://p" & iCloudServer.ToString("00") & "-caldav.icloud.com"
                            sAccountPath = GetiCloudInfo()
                            If sAccountPath <> "" Then
                                Class5.smethod_87("SyncCloud", "iCloudServer", iCloudServer)
                                Exit For
                            End If
                        Next
                    End If
                Case 3 'Google
                    sCurrentServer = " Google "
                    sServerPrefix = "https://apidata.googleusercontent.com"
                Case 4 'ownCloud
                    sServerPrefix = sURL
                    ' A trailing slash is removed, and /remote.php/caldav is appended only if it
                    ' is absent (compared case-insensitively). So a base ending in /oc/ and one
                    ' already ending in /oc/remote.php/caldav both end up as
                    ' …/oc/remote.php/caldav.
                    If Right(sServerPrefix, 1) = "/" Then sServerPrefix = sServerPrefix.Substring(0, sServerPrefix.Length - 1)
                    If InStr(sServerPrefix, "/remote.php/caldav", CompareMethod.Text) = 0 Then
                        sServerPrefix = sServerPrefix & "/remote.php/caldav"
                    End If
                Case 5 'CalDAV
                    sServerPrefix = sURL
            End Select
            ReportProgress(ResourceStrings.FormatString(45003, sCurrentServer & ResourceStrings.GetString(30111), "", ""), 1)

            ' Fourteen columns in a fixed order: ROWID, the UID column, the hash column, then
            ' Subject through Location. PrepareLocalData, CollectOrphanedRows, CreateLocalRow and
            ' GetMyContactData address fields by these positions, with 3 to 13 being the compared
            ' values, so this order must match the field order of GetServerValueString.
            sAPPSELECT = "ROWID," & sAPPTAG & "," & sAPPURL & ",Subject,Start,End,Body,ReminderTimeBeforeStart,RecurrenceType,PatternEndDate,DayOfWeekMask,Interval,ExceptList,Location"

            ' Sets the account path that GetiCloudFolderList puts into the calendar-home URL: the
            ' principal id found above for iCloud, the full URL for plain CalDAV, and the user
            ' name for the others.
            If ProviderKind = 2 Then
                ReportProgress(ResourceStrings.FormatString(45003, sCurrentServer & ResourceStrings.GetString(30111), "", ""), 2)
            ElseIf ProviderKind = 5 Then
                sAccountPath = sURL
            Else
                sAccountPath = arrA(0)
            End If
            sServerUIDList = ""

            ' All per-account tables are cleared before anything is fetched, so nothing from the
            ' previous account takes part in matching. GetiCloudFolderList, SyncEventChanges and
            ' PrepareLocalData then refill them.
            ServerData.Clear()
            ServerEvent.Clear()
            ServerDetailData.Clear()
            hashLocalDeleted.Clear()
            hashLocalEvent.Clear()
            hashLocalData.Clear()
            hashUID.Clear()

            ' An account with no calendar collections ends here without touching local rows.
            GetiCloudFolderList(sAccountPath)
            If ServerData.Count <> 0 Then
                ReportProgress(ResourceStrings.FormatString(45003, sCurrentServer & ResourceStrings.GetString(30111), "", ""), 3)
                If ServerData.Count = 0 Then Return
                SyncEventChanges()
                Return
            End If

        Catch ex As Exception
            ReportProgress(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Positional access to a Hashtable: Keys is copied into a list and the i-th entry returned.
    ''' Keys and Values enumerate in the same order while the table is unchanged, so this and
    ''' GetHashTalbeValue with the same index name the same entry. Each call copies the whole
    ''' collection, so loops over i take quadratic time, and an index outside 0 to Count − 1 throws.
    ''' </summary>
    Private Function GetHashTalbeItem(ByVal hashTable As Hashtable, ByVal iIndex As Integer) As String
        Dim listArray As New ArrayList(hashTable.Keys)
        Return listArray(iIndex)
    End Function

    ''' <summary>
    ''' Value counterpart of GetHashTalbeItem, with the same ordering rule.
    ''' </summary>
    Private Function GetHashTalbeValue(ByVal hashTable As Hashtable, ByVal iIndex As Integer) As Object
        Dim listArray As New ArrayList(hashTable.Values)
        Return listArray(iIndex)
    End Function

    ''' <summary>
    ''' Works in two passes over the REPORT results. The first pass counts into iExpectedCount every
    ''' distinct href that has a propstat/prop. The second pass visits the same hrefs, and each
    ''' finished item calls ItemProcessed, so CompleteSync, which needs both counts equal, goes
    ''' ahead only after every event has been accounted for.
    ''' </summary>
    Public Sub SyncEventChanges()
        Try
            iExpectedCount = 0
            iProcessedCount = 0
            Dim doc As Xml.XmlElement
            Dim hashNewResult As Hashtable = New Hashtable
            ' Hrefs seen so far across all calendars. An event listed under two calendars is
            ' counted and stored only once.
            Dim arrProcessedLines As Hashtable = New Hashtable
            For i As Integer = 0 To ServerData.Count - 1
                ' A CalDAV calendar-query asking for etag, last-modified and calendar data limited
                ' to each VEVENT's UID, LAST-MODIFIED and SEQUENCE, within the time-range filter.
                ' The '@' is percent-encoded only in the request URL; hashNewResult keeps the
                ' unencoded ServerData key, so CalendarKey still matches ServerData later.
                doc = DoCalendarWebRequest(Replace(GetHashTalbeItem(ServerData, i), "@", "%40"), "REPORT", "<calendar-query xmlns=""urn:ietf:params:xml:ns:caldav"" xmlns:D=""DAV:"" xmlns:CS=""http://calendarserver.org/ns/""><D:prop><D:getetag /><D:getlastmodified /><calendar-data><comp name=""VCALENDAR""><comp name=""VEVENT""><prop name=""UID"" /><prop name=""LAST-MODIFIED"" /><prop name=""SEQUENCE"" /></comp></comp></calendar-data></D:prop><filter><comp-filter name=""VCALENDAR""><comp-filter name=""VEVENT""><time-range start=""18991231T160000Z"" end=""20991231T160000Z"" /></comp-filter></comp-filter></filter></calendar-query>", "text/xml", "text/xml; charset=utf-8")
                If doc.HasChildNodes Then
                    hashNewResult.Add(GetHashTalbeItem(ServerData, i), doc)
                    For Each xChild As Xml.XmlElement In doc.ChildNodes
                        Dim xResponse As Xml.XmlElement = GetXmlElementByXPath(xChild, "href")
                        If Not xResponse Is Nothing Then
                            If Not arrProcessedLines.Contains(xResponse.InnerText) Then
                                arrProcessedLines.Add(xResponse.InnerText, xResponse.InnerText)
                                Dim eProStat As Xml.XmlElement = GetXmlElementByXPath(xChild, "propstat")
                                If Not eProStat Is Nothing Then
                                    Dim eProp As Xml.XmlElement = GetXmlElementByXPath(eProStat, "prop")
                                    If Not eProp Is Nothing Then
                                        iExpectedCount = iExpectedCount + 1
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' Cleared so that the second pass meets each href once again and its count lines up
            ' with the first.
            arrProcessedLines.Clear()

            If iExpectedCount > 0 Then
                Dim xElem As Xml.XmlElement
                For i As Integer = 0 To hashNewResult.Count - 1
                    xElem = GetHashTalbeValue(hashNewResult, i)
                    For Each xChild As Xml.XmlElement In xElem.ChildNodes
                        Dim xResponse As Xml.XmlElement = GetXmlElementByXPath(xChild, "href")
                        If Not xResponse Is Nothing Then
                            If Not arrProcessedLines.Contains(xResponse.InnerText) Then
                                arrProcessedLines.Add(xResponse.InnerText, xResponse.InnerText)
                                Dim eProStat As Xml.XmlElement = GetXmlElementByXPath(xChild, "propstat")
                                If Not eProStat Is Nothing Then
                                    Dim eProp As Xml.XmlElement = GetXmlElementByXPath(eProStat, "prop")
                                    If Not eProp Is Nothing Then
                                        Dim eEventData As Xml.XmlElement = GetXmlElementByXPath(eProp, "calendar-data")
                                        If Not eEventData Is Nothing Then
                                            Dim sEventData As String = eEventData.InnerText
                                            ' CalendarStatus returns True when the data held
                                            ' RECURRENCE-ID overrides and it has already imported
                                            ' them and adjusted the master, so such an item is
                                            ' only counted.
                                            If CalendarStatus(sEventData, xResponse.InnerText) = False Then
                                                Dim oServerItem As CalendarEventData = ParseCalavStructure(sEventData, xResponse.InnerText)
                                                Dim strUID As String = oServerItem.EventUid
                                                ' An item with no UID, including one for which
                                                ' ImportICS gave nothing, cannot be matched, so it
                                                ' is only counted.
                                                If strUID = "" Then
                                                    ItemProcessed()
                                                ElseIf oServerItem.Start = Nothing And oServerItem.End = Nothing Then
                                                    FetchSingleEvent(xResponse.InnerText, GetHashTalbeItem(hashNewResult, i))
                                                Else
                                                    ' The first occurrence of a UID wins; a later
                                                    ' resource with the same UID is counted but not
                                                    ' stored. sServerUIDList keeps the discovery order
                                                    ' that BuildServerData and PruneDeletedRows work
                                                    ' from.
                                                    If Not ServerEvent.Contains(strUID) Then
                                                        oServerItem.CalendarKey = GetHashTalbeItem(hashNewResult, i)
                                                        ServerEvent.Add(strUID, oServerItem)
                                                        Class5.AppendDelimited(sServerUIDList, strUID, Chr(0), False)
                                                    End If
                                                    ItemProcessed()
                                                End If
                                            Else
                                                ItemProcessed()
                                            End If
                                        Else
                                            ' A response without any calendar-data is also fetched
                                            ' separately.
                                            FetchSingleEvent(xResponse.InnerText, GetHashTalbeItem(hashNewResult, i))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If
            ReportProgress(ResourceStrings.FormatString(45003, sCurrentServer & ResourceStrings.GetString(30111), "", ""), 4)
            ' CompleteSync returns at once unless every expected item has been counted.
            CompleteSync()
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Every path that finishes with a server item must call this exactly once, or the counts
    ''' compared in CompleteSync no longer match.
    ''' </summary>
    Private Sub ItemProcessed()
        Me.iProcessedCount = Me.iProcessedCount + 1
    End Sub

    ''' <summary>
    ''' Handles events that carry per-occurrence overrides. Each component with RECURRENCE-ID is
    ''' wrapped with the calendar header and footer and imported on its own (cancelled ones are
    ''' not), and its date becomes an exception date. The first component without RECURRENCE-ID is
    ''' the master: its linked local row receives the exception dates and end date, or, if no row is
    ''' linked, the master is imported with EXDATE and UNTIL added. The server resource is then
    ''' deleted by href.
    ''' </summary>
    Private Function CalendarStatus(ByVal strCalendarData As String, ByVal sHref As String) As Boolean
        Dim dtCalDate As Date
        Dim sLineBreak As String
        ' The line break is taken from the data itself (CRLF if present anywhere, else LF). Every
        ' marker below is searched with it in front, so only property names at the start of a line
        ' match.
        If InStr(strCalendarData, vbCrLf) <> 0 Then
            sLineBreak = vbCrLf
        Else
            sLineBreak = vbLf
        End If
        Dim sExceptDates As String = ""
        ' The test is > 0 rather than >= 0 because the marker always follows a line break and so
        ' can never be at position 0.
        If strCalendarData.IndexOf(sLineBreak & "RECURRENCE-ID", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            Dim arrElements() As String
            arrElements = Split(strCalendarData, sLineBreak & "END:VEVENT" & sLineBreak)
            ' The footer is whatever follows the last END:VEVENT line and the header whatever
            ' precedes the first BEGIN:VEVENT line; both are reused to make each component a
            ' complete calendar.
            Dim sFooter As String = arrElements(arrElements.Length - 1)
            arrElements = Split(strCalendarData, sLineBreak & "BEGIN:VEVENT" & sLineBreak)
            Dim sHeader As String = arrElements(0)
            For iLoop As Integer = 1 To arrElements.Length - 1
                If arrElements(iLoop).IndexOf(sLineBreak & "RECURRENCE-ID", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                    Dim sOneItemContent As String = sHeader & sLineBreak & "BEGIN:VEVENT" & sLineBreak & arrElements(iLoop) & sLineBreak & sFooter
                    Dim sExcept As String = GetEventStartDate(arrElements(iLoop), "RECURRENCE-ID", dtCalDate, sLineBreak)
                    ' Dates are kept unique in a comma list. A THISANDFUTURE override returns ""
                    ' and sets dtCalDate instead, which later becomes the master's end date.
                    If sExcept <> "" And InStr(sExceptDates, sExcept) = 0 Then Class5.AppendDelimited(sExceptDates, sExcept, ",", False)
                    ' A cancelled override has already added its date above, so that occurrence is
                    ' excluded from the master, but it is not imported as an event of its own.
                    If sOneItemContent.IndexOf(sLineBreak & "STATUS:CANCELLED" & sLineBreak, StringComparison.CurrentCultureIgnoreCase) > -1 Then Continue For
                    Class5.dbappointment_0.ImportICS(sOneItemContent, True, False, "", Nothing)
                End If
            Next
            For iLoop As Integer = 1 To arrElements.Length - 1
                If arrElements(iLoop).IndexOf(sLineBreak & "RECURRENCE-ID", StringComparison.CurrentCultureIgnoreCase) < 0 Then
                    Dim sOneItemContent As String = sHeader & sLineBreak & "BEGIN:VEVENT" & sLineBreak & arrElements(iLoop) & sLineBreak & sFooter
                    ' The UID is read from the whole text (its first UID line) and cut at '@', the
                    ' same rule ParseCalavStructure applies, so it matches the value kept in the
                    ' sAPPTAG column.
                    Dim sUID As String = GetEventStartDate(strCalendarData, "UID", dtCalDate, sLineBreak)
                    If sUID.IndexOf("@") > 0 Then
                        sUID = sUID.Substring(0, sUID.IndexOf("@"))
                    End If
                    ' Finds the local row linked to this UID; doubling the quotes keeps a UID that
                    ' contains ' inside the SQL literal. The result is split on Chr(1) into ROWID
                    ' and ExceptList.
                    Dim sTmpQuery As String = Class5.dbappointment_0.Query("select rowid,ExceptList from main where " & sAPPTAG & "='" & Replace(sUID, "'", "''") & "'")
                    If sTmpQuery = "" Then
                        ' With no linked row, UNTIL and EXDATE are written into the master text
                        ' itself before import, so the new local row already leaves out the
                        ' overridden dates.
                        UpdateOriginalItem(sOneItemContent, dtCalDate, sExceptDates, sLineBreak)
                        Class5.dbappointment_0.ImportICS(sOneItemContent, True, False, "", Nothing)
                    Else
                        Dim arrEx() As String = Split(sTmpQuery, Chr(1))
                        UpdateOriginalExceptDate(arrEx(0), dtCalDate, sExceptDates, arrEx(1))
                    End If
                    ' Deleting by href counts nothing; the caller counts the item when this
                    ' function returns True.
                    DeleteServerEvent(sHref, True)
                    Exit For
                End If
            Next
        End If
        ' dtCalDate is set only by a THISANDFUTURE override, so an event without overrides returns
        ' False and goes through normal parsing.
        If sExceptDates <> "" Or dtCalDate <> Nothing Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Updates an already linked master row: it clears the row's UID column, sets PatternEndDate
    ''' when an end date was found, and merges the new exception dates into the existing list. For
    ''' example, an existing list "A" and a new list "A,B" store "A,B". Merging uses InStr, so a
    ''' date already contained anywhere in the list is not added again. With neither a date nor a
    ''' list, TrimEnd removes the comma after the cleared UID column.
    ''' </summary>
    Private Sub UpdateOriginalExceptDate(ByVal sROWID As String, ByVal dUntillDate As Date, ByVal sExceptList As String, ByVal sOriginalExceptList As String)
        Dim sSQL As String

        'update table
        sSQL = "update main set " & sAPPTAG & "='',"
        If dUntillDate <> Nothing Then
            sSQL = sSQL & "PatternEndDate='" & dUntillDate.ToString("yyyy-MM-dd") & "'"
        End If

        If sExceptList <> "" Then
            If dUntillDate <> Nothing Then sSQL = sSQL & ","

            Dim arrExceptList() As String = Split(sExceptList, ",")
            For ii As Integer = 0 To arrExceptList.Length - 1
                If InStr(sOriginalExceptList, arrExceptList(ii)) = 0 Then Class5.AppendDelimited(sOriginalExceptList, arrExceptList(ii), ",", False)
            Next

            sSQL = sSQL & "ExceptList='" & sOriginalExceptList & "'"
        End If

        sSQL = sSQL.TrimEnd(","c) & " where ROWID=" & sROWID
        Class5.dbappointment_0.Execute(sSQL, True)
    End Sub

    ''' <summary>
    ''' Reads one property line, from the line break plus tag (case-insensitive) up to the next line
    ''' break, split on ':'. The tag must be present, otherwise Substring throws. A THISANDFUTURE
    ''' range sets dUntillDate and returns "". UID returns the text after the first colon. Otherwise
    ''' the result is a yyyy-MM-dd date from an eight-digit value (12345678 → 1234-56-78) or from a
    ''' UTC value ending in Z; any other form, such as a TZID value without Z, returns "".
    ''' </summary>
    Private Function GetEventStartDate(ByVal strCalendarData As String, ByVal sTagName As String, ByRef dUntillDate As Date, ByVal sPrefix As String) As String
        Dim iStartPos As Integer, iEndPos As Integer
        iStartPos = strCalendarData.IndexOf(sPrefix & sTagName, StringComparison.CurrentCultureIgnoreCase)
        iEndPos = strCalendarData.IndexOf(sPrefix, iStartPos + 1)
        Dim matchInfo As String = strCalendarData.Substring(iStartPos, iEndPos - iStartPos)
        Dim arrField() As String = Split(matchInfo, ":")
        If matchInfo.IndexOf("THISANDFUTURE") > 0 Then
            Date.TryParse(arrField(1), dUntillDate)
            Return ""
        ElseIf sTagName = "UID" Then
            Return arrField(1)
        Else
            Dim dtDate As Date
            If (arrField(1).Length = 8) And IsNumeric(arrField(1)) Then
                Return arrField(1).Substring(0, 4) & "-" & arrField(1).Substring(4, 2) & "-" & arrField(1).Substring(6, 2)
            ElseIf InStr(arrField(1), "T") > 0 And InStr(arrField(1), "Z") > 0 Then
                ' Mid's 1-based offsets read the date from positions 1 to 8 and the time from 10
                ' to 15, with position 9 being the T. The DateTime has unspecified kind, so
                ' ToLocalTime treats it as UTC, and a late UTC time can fall on the next local
                ' date.
                dtDate = New DateTime(CInt(Mid(arrField(1), 1, 4)), CInt(Mid(arrField(1), 5, 2)), CInt(Mid(arrField(1), 7, 2)), CInt(Mid(arrField(1), 10, 2)), CInt(Mid(arrField(1), 12, 2)), CInt(Mid(arrField(1), 14, 2)))
                Dim dtNew As DateTime = dtDate.ToLocalTime()
                Return dtNew.ToString("yyyy-MM-dd")
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Rewrites the master event text in place through ByRef. With an end date, ";UNTIL=yyyyMMdd"
    ''' is appended to the RRULE line, which must exist. With exception dates, each one that
    ''' Date.TryParse accepts becomes yyyyMMdd and all of them go into one comma-separated EXDATE
    ''' line before END:VEVENT; unparsable entries are dropped.
    ''' </summary>
    Private Sub UpdateOriginalItem(ByRef strCalendarData As String, ByVal dUntillDate As Date, ByVal sExceptList As String, ByVal sPrefix As String)
        Dim iStartPos As Integer, iEndPos As Integer
        Dim oPreviousContent As String
        'update rule
        If dUntillDate <> Nothing Then
            iStartPos = strCalendarData.IndexOf(sPrefix & "RRULE", StringComparison.CurrentCultureIgnoreCase)
            iEndPos = strCalendarData.IndexOf(sPrefix, iStartPos + 1)
            oPreviousContent = strCalendarData.Substring(iStartPos, iEndPos - iStartPos)
            Dim sNewContent As String = oPreviousContent & ";UNTIL=" & dUntillDate.ToString("yyyyMMdd")
            ' The RRULE text replaced is the whole line from its leading line break up to the next
            ' one, and Replace swaps every occurrence of it.
            strCalendarData = Replace(strCalendarData, oPreviousContent, sNewContent)
        End If
        If sExceptList <> "" Then
            Dim ExDate As String = ""
            Dim Exarray() As String = Split(sExceptList, ",")
            For i As Integer = 0 To Exarray.Length - 1
                Dim tmp As Date
                If Date.TryParse(Exarray(i), tmp) Then
                    Class5.AppendDelimited(ExDate, tmp.ToString("yyyyMMdd"), ",", False)
                End If
            Next
            iStartPos = strCalendarData.IndexOf(sPrefix & "END:VEVENT", StringComparison.CurrentCultureIgnoreCase)
            strCalendarData = strCalendarData.Substring(0, iStartPos) & sPrefix & "EXDATE:" & ExDate & strCalendarData.Substring(iStartPos)
        End If
    End Sub

    ''' <summary>
    ''' The number handed to SyncProgress is 10 + ProviderKind, e.g. 13 during a Google account.
    ''' </summary>
    Private Sub ReportProgress(ByVal sInfo As String, ByVal iProgress As Integer)
        RaiseEvent SyncProgress(sInfo, 10 + ProviderKind)
    End Sub

    ''' <summary>
    ''' The href is server-relative, so the origin is prefixed. An error ends without counting the
    ''' item, and is reported unless it is a 404, so CompleteSync will not run for this account.
    ''' </summary>
    Public Sub FetchSingleEvent(ByVal sHREF As String, ByVal sCalendarKey As String)
        Try
            ' Only the scheme and host of sServerPrefix go before the href, because the href
            ' already carries the full path.
            Dim sTempData As String = GetEventData(AddiCloudServer(sServerPrefix) & sHREF)
            ' CalendarStatus has already imported the overrides and deleted the resource, so the
            ' item is only counted.
            If CalendarStatus(sTempData, sHREF) = True Then
                ItemProcessed()
                Exit Sub
            End If
            Dim displayname1 As String
            Dim oCalendatItem As CalendarEventData = ParseCalavStructure(sTempData, sHREF)
            displayname1 = oCalendatItem.EventUid
            ' An event without a UID is counted but not stored; a UID already in ServerEvent keeps
            ' its first entry.
            If displayname1 = "" Then
            ElseIf Not ServerEvent.Contains(displayname1) Then
                oCalendatItem.CalendarKey = sCalendarKey
                ServerEvent.Add(displayname1, oCalendatItem)
                Class5.AppendDelimited(sServerUIDList, displayname1, Chr(0), False)
            End If
            ItemProcessed()
        Catch ex As System.Exception
            If ex.Message.IndexOf("404") < 0 Then
                ReportProgress(ex.Message, -1)
            End If
        End Try
    End Sub

    Private Sub UpdateStatusText()
        Dim sStatus As String = Nothing

        Select Case ProviderKind
            Case 1
                sStatus = Replace(sStatus, "|0", "Yahoo")
            Case 2
                sStatus = Replace(sStatus, "|0", "iCloud")
            Case 3
                sStatus = Replace(sStatus, "|0", "Google")
            Case 4
                sStatus = Replace(sStatus, "|0", "WinPIM.net")
        End Select
        sStatus = Replace(sStatus, "|1", iServer_Created)
        sStatus = Replace(sStatus, "|2", iServer_Modified)
        sStatus = Replace(sStatus, "|3", iServer_Deleted)
        sStatus = Replace(sStatus, "|4", iLocal_Created)
        sStatus = Replace(sStatus, "|5", iLocal_Modified)
        sStatus = Replace(sStatus, "|6", iLocal_Deleted)
    End Sub

    ''' <summary>
    ''' Sends a WebDAV request with a body (PROPFIND or REPORT) and returns the root element of the
    ''' XML answer. Every request carries Basic authorization from sAuthroization and Depth: 1,
    ''' meaning the collection and its direct members. Only 200 and 207 Multi-Status are accepted.
    ''' Any other status, and any exception (including the WebException GetResponse throws for 4xx
    ''' and 5xx answers), is reported and gives Nothing.
    ''' </summary>
    Private Function DoCalendarWebRequest(ByVal ServerURL As String, ByVal WebMethod As String, ByVal post As String, Optional ByVal accept As String = "", Optional ByVal contenttype As String = "") As Xml.XmlElement
        Dim serializer As Xml.Serialization.XmlSerializer

        Try
            Dim objRequest As Net.HttpWebRequest = WebRequest.Create(ServerURL)
            objRequest.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10.7; rv:13.0) Gecko/20100101 Firefox/13.0.1"
            objRequest.Headers.Add("Authorization", "Basic " & sAuthroization)

            objRequest.Headers.Add("Depth", "1")

            objRequest.Method = WebMethod

            If accept <> "" Then
                objRequest.Accept = accept
            End If

            If contenttype <> "" Then
                objRequest.ContentType = contenttype
            End If
            '你要发送到服务器的数据.

            Dim encoding As New UTF8Encoding '实例化一个编码.

            Dim postdata As Byte() = encoding.GetBytes(post) '把你的数据转换成二进制.

            objRequest.ContentLength = postdata.Length '设定Header 的Content-Length:为刚才我们获得的值.

            Dim newStream As IO.Stream = objRequest.GetRequestStream '这一们非常重要,不是Request,而是RequestStream .

            newStream.Write(postdata, 0, postdata.Length) '把我们的数据发到服务器.

            newStream.Close() '关闭连接.

            ' The response is closed on every path: an open one keeps its connection.
            Using objResponse As Net.HttpWebResponse = objRequest.GetResponse
            If objResponse.StatusCode <> Net.HttpStatusCode.OK And objResponse.StatusCode <> 207 Then
                ReportProgress(objResponse.StatusDescription, -1)
                Return Nothing
            End If
            serializer = New XmlSerializer(GetType(Xml.XmlElement))
            serializer = New XmlSerializer(GetType(Xml.XmlElement))
            ' Deserialising as XmlElement yields the document's root element with its children
            ' intact, which GetXmlElementByXPath then walks.
            Dim xmlresult As Xml.XmlElement = serializer.Deserialize(objResponse.GetResponseStream)

            Return xmlresult
            End Using
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' A body is sent only for POST and PUT. Returns the response text for 200 or 201, "" for
    ''' any other success status and Nothing on an exception (a refused status or a network error).
    ''' </summary>
    Private Function GetWebRequestContent(ByVal ServerURL As String, ByVal WebMethod As String, Optional ByVal post As String = "", Optional ByVal accept As String = "", Optional ByVal contenttype As String = "") As String
        Try
            Dim objRequest As Net.HttpWebRequest = WebRequest.Create(ServerURL)
            objRequest.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10.7; rv:13.0) Gecko/20100101 Firefox/13.0.1"
            objRequest.Headers.Add("Authorization", "Basic " & sAuthroization)

            objRequest.Headers.Add("Depth", "1")

            objRequest.Method = WebMethod

            If accept <> "" Then
                objRequest.Accept = accept
            End If

            If contenttype <> "" Then
                objRequest.ContentType = contenttype
            End If

            If WebMethod.ToLower() = "post" Or WebMethod.ToLower() = "put" Then
                Dim encoding As New UTF8Encoding
                Dim postData As Byte() = encoding.GetBytes(post)
                objRequest.ContentLength = postData.Length
                Dim requestStream As IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Close()
            End If

            ' CreateContactDetail only tests the result for Nothing, so any status that does not
            ' throw counts there as a successful upload.
            Using objResponse As Net.HttpWebResponse = objRequest.GetResponse
            If objResponse.StatusCode = Net.HttpStatusCode.OK Or objResponse.StatusCode = Net.HttpStatusCode.Created Then
                Dim reader As New IO.StreamReader(objResponse.GetResponseStream)
                Dim strdata As String = reader.ReadToEnd
                Return strdata
            Else
                Return ""
            End If
            End Using

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Asks the server root for current-user-principal and returns the second '/'-separated segment
    ''' of the first non-empty answer; a principal of "/123456/principal/" gives "123456". Returns
    ''' Nothing when the request fails or no response holds a principal, which UpdateCloudCalendar
    ''' treats as a failed host.
    ''' </summary>
    Private Function GetiCloudInfo() As String
        Dim doc As Xml.XmlElement
        Dim ioStream1 As Xml.XmlElement
        Dim ioStream As Xml.XmlElement
        Dim URL1 As String = Nothing
        doc = DoCalendarWebRequest(sServerPrefix, "PROPFIND", "<propfind xmlns=""DAV:""><prop><current-user-principal /></prop></propfind>")
        If doc Is Nothing Then
        ElseIf doc.HasChildNodes Then
            For Each xChild As Xml.XmlElement In doc.ChildNodes
                ioStream = GetXmlElementByXPath(xChild, "propstat")
                If Not ioStream Is Nothing Then
                    ioStream1 = GetXmlElementByXPath(ioStream, "prop")
                    If Not ioStream1 Is Nothing AndAlso ioStream1.InnerText <> "" Then
                        Dim arrA() As String = Split(ioStream1.InnerText, "/")
                        URL1 = arrA(1)
                        Exit For
                    End If
                End If
            Next
        End If
        Return URL1
    End Function

    ''' <summary>
    ''' Despite the name, no XPath is evaluated. It returns the first direct child element whose
    ''' local name equals the given name, ignoring case and namespace prefix, so "href" matches
    ''' D:href. Nested paths are not supported, so callers chain calls (propstat, then prop).
    ''' Returns Nothing when there is no such child.
    ''' </summary>
    Private Function GetXmlElementByXPath(ByVal xmlElement As Xml.XmlElement, ByVal xpath As String) As Xml.XmlElement
        If xmlElement.HasChildNodes Then
            For Each xChild As Xml.XmlElement In xmlElement.ChildNodes
                If xChild.LocalName.ToLower() = xpath.ToLower Then Return xChild
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the account's calendar collections with a PROPFIND allprop on the provider's
    ''' calendar-home URL and adds each qualifying response through CreateCalendarDetail. The
    ''' calendar-home URLs are: Yahoo prefix/dav/&lt;user&gt;/Calendar/, iCloud
    ''' prefix/&lt;principal&gt;/calendars/, Google prefix/caldav/v2/&lt;user&gt;/events/, the
    ''' remote.php kind prefix/calendars/&lt;user&gt;/, and plain CalDAV the account URL unchanged.
    ''' </summary>
    Private Sub GetiCloudFolderList(ByVal sAccountPath As String)

        Dim ServerFolderURL As String = ""
        Select Case ProviderKind
            Case 1 'Yahoo
                ServerFolderURL = sServerPrefix & "/dav/" & sAccountPath & "/Calendar/"
            Case 2 'iCloud
                ServerFolderURL = sServerPrefix & "/" & sAccountPath & "/calendars/"
            Case 3 'Google
                ServerFolderURL = sServerPrefix & "/caldav/v2/" & sAccountPath & "/events/"
            Case 4 'ownCloud
                ServerFolderURL = sServerPrefix & "/calendars/" & sAccountPath & "/"
            Case 5 'CalDAV
                ServerFolderURL = sAccountPath
        End Select

        Dim doc As Xml.XmlElement = DoCalendarWebRequest(ServerFolderURL, "PROPFIND", "<D:propfind xmlns=""urn:ietf:params:xml:ns:caldav"" xmlns:D=""DAV:"" xmlns:CS=""http://calendarserver.org/ns/""><D:allprop /></D:propfind>", "text/xml", "text/xml; charset=utf-8")

        Dim str_oldict_ctag_name As String
        Dim propElement As Xml.XmlElement
        Dim statusElement As Xml.XmlElement
        Dim hrefElement As Xml.XmlElement = Nothing
        str_oldict_ctag_name = Class5.dbappointment_0.Query("select DISTINCT Style from main")
        str_oldict_ctag_name = Chr(0) & str_oldict_ctag_name & Chr(0)
        If Not doc.HasChildNodes Then
            Return
        End If

        For Each xChild As Xml.XmlElement In doc.ChildNodes()
            Dim xProStat As Xml.XmlElement = GetXmlElementByXPath(xChild, "propstat")
            If Not xProStat Is Nothing Then
                statusElement = GetXmlElementByXPath(xProStat, "status")
                If Not statusElement Is Nothing Then
                    ' Only a propstat whose status text contains 200 after its first character,
                    ' such as "HTTP/1.1 200 OK", is used. Only the first propstat child of each
                    ' response is read.
                    If statusElement.InnerText.IndexOf("200") > 0 Then

                        propElement = GetXmlElementByXPath(xProStat, "prop")
                        ' Responses without getctag are accepted per provider. Yahoo needs an href
                        ' and a non-empty getetag, the remote.php kind needs an href and
                        ' ":calendar" in the prop XML, and plain CalDAV needs only an href. iCloud
                        ' and Google responses without getctag are skipped.
                        If GetXmlElementByXPath(propElement, "getctag") Is Nothing Then
                            If ProviderKind = 1 Then
                                hrefElement = GetXmlElementByXPath(xChild, "href")
                                If Not hrefElement Is Nothing AndAlso Not GetXmlElementByXPath(propElement, "getetag") Is Nothing AndAlso GetXmlElementByXPath(propElement, "getetag").InnerText <> "" Then
                                    CreateCalendarDetail(propElement, hrefElement, str_oldict_ctag_name)
                                End If
                            End If
                            If ProviderKind = 4 Then
                                hrefElement = GetXmlElementByXPath(xChild, "href")
                                If Not hrefElement Is Nothing And InStr(propElement.InnerXml, ":calendar", CompareMethod.Text) > 0 Then
                                    CreateCalendarDetail(propElement, hrefElement, str_oldict_ctag_name)
                                End If
                            End If
                            If ProviderKind = 5 Then
                                hrefElement = GetXmlElementByXPath(xChild, "href")
                                If Not hrefElement Is Nothing Then
                                    CreateCalendarDetail(propElement, hrefElement, str_oldict_ctag_name)
                                End If
                            End If

                        Else
                            ' With a getctag, every response counts for non-iCloud servers. On
                            ' iCloud the prop must also have calendar-enabled or calendar-color,
                            ' and the href must not contain /tasks/.
                            Dim bProcess As Boolean = False
                            If ProviderKind <> 2 Then
                                hrefElement = GetXmlElementByXPath(xChild, "href")
                                bProcess = True
                            ElseIf Not GetXmlElementByXPath(propElement, "calendar-enabled") Is Nothing Or Not GetXmlElementByXPath(propElement, "calendar-color") Is Nothing Then
                                hrefElement = GetXmlElementByXPath(xChild, "href")
                                If Not hrefElement Is Nothing Then
                                    If hrefElement.InnerText.ToLower.IndexOf("/tasks/") < 0 Then
                                        bProcess = True
                                    End If
                                End If
                            End If
                            If bProcess Then
                                CreateCalendarDetail(propElement, hrefElement, str_oldict_ctag_name)
                            End If

                        End If

                    End If
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds and registers the CalendarInfo for one collection. The name is displayname, or else
    ''' the last non-empty segment of the URL-decoded href. calendar-color is read as #RRGGBB, so
    ''' "#FF8000" gives 255,128,0, and a longer value uses only its first six hex digits; without a
    ''' colour, 212,223,247 is used. The first collection added becomes sCalHomePath, the fallback
    ''' upload target.
    ''' </summary>
    Private Sub CreateCalendarDetail(ByVal XMLpropElement As Xml.XmlElement, ByVal XMLhrefElement As Xml.XmlElement, ByVal strSyncName As String)
        Dim CalendarData As CalendarInfo = Nothing
        Dim sColor As String = Nothing
        Dim displaynameElement As Xml.XmlElement = GetXmlElementByXPath(XMLpropElement, "displayname")
        If displaynameElement Is Nothing Then
            CalendarData.DisplayName = GetShortName(System.Web.HttpUtility.UrlDecode(XMLhrefElement.InnerText))
        Else
            CalendarData.DisplayName = displaynameElement.InnerText
        End If
        Dim colorElement As Xml.XmlElement = GetXmlElementByXPath(XMLpropElement, "calendar-color")
        If Not colorElement Is Nothing Then
            sColor = colorElement.InnerText
        End If
        If sColor <> "" Then
            CalendarData.Color = System.Drawing.Color.FromArgb(255, CInt("&H" & sColor.Substring(1, 2)), CInt("&H" & sColor.Substring(3, 2)), CInt("&H" & sColor.Substring(5, 2)))
        Else
            CalendarData.Color = System.Drawing.Color.FromArgb(255, 212, 223, 247)
        End If
        GetCalendarNewTaskID(CalendarData, strSyncName)
        ServerData.Add(AddiCloudServer(sServerPrefix) & XMLhrefElement.InnerText, CalendarData)
        If ServerData.Count = 1 Then
            sCalHomePath = AddiCloudServer(sServerPrefix) & XMLhrefElement.InnerText
        End If
    End Sub

    ''' <summary>
    ''' Returns the last non-empty '/' segment, so "/cal/user/work/" gives "work", or Nothing if
    ''' every segment is empty.
    ''' </summary>
    Private Function GetShortName(ByVal HREF As String) As String
        Dim arrPaths() As String = Split(HREF, "/")
        For ii As Integer = arrPaths.Length - 1 To 0 Step -1
            If arrPaths(ii) <> "" Then Return arrPaths(ii)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps only the scheme and authority by cutting at the first '/' after "://", so a prefix
    ''' ending in /remote.php/caldav is reduced to scheme and host. A URL without a path comes back
    ''' unchanged.
    ''' </summary>
    Private Function AddiCloudServer(ByVal onlineServerUrl As String) As String
        Dim firstIndex As Integer = onlineServerUrl.IndexOf("://")
        Dim startIndex As Integer = onlineServerUrl.IndexOf("/", firstIndex + 3)
        If startIndex > 0 Then
            Return onlineServerUrl.Substring(0, startIndex)
        End If
        Return onlineServerUrl
    End Function

    ''' <summary>
    ''' Chooses the local calendar slot (ColorIndex) for a server calendar by name. Names equal to
    ''' resource strings 21252 and 21253 take slots 1 and 2. Otherwise, slots 3 to 11 are searched
    ''' for the same name, ignoring case. Failing that, the first slot that is empty or named
    ''' resource 21254 plus a space and i − 2 (slot 5 matches number 3) is claimed, and the name and
    ''' OLE colour value are stored for it. With all nine slots taken, the result is -1.
    ''' </summary>
    Private Sub GetCalendarNewTaskID(ByRef CalendarTemp As CalendarInfo, ByVal sCalendarString As String)
        Dim i As Integer
        Dim Added As Boolean
        Select Case CalendarTemp.DisplayName
            Case ResourceStrings.GetString(21252)
                CalendarTemp.ColorIndex = 1
            Case ResourceStrings.GetString(21253)
                CalendarTemp.ColorIndex = 2
            Case Else
                For i = 3 To 11
                    If Class5.smethod_86("Calendar", "NT_" & i, "").ToLower = CalendarTemp.DisplayName.ToLower Then
                        CalendarTemp.ColorIndex = i
                        Return
                    End If
                Next i
                If Not Added Then
                    'add a new calendar
                    For i = 3 To 11
                        If Class5.smethod_86("Calendar", "NT_" & i, "") = "" Or Class5.smethod_86("Calendar", "NT_" & i, "") = ResourceStrings.GetString(21254) & " " & i - 2 Then
                            CalendarTemp.ColorIndex = i
                            Class5.smethod_87("Calendar", "NT_" & i, CalendarTemp.DisplayName)
                            Class5.smethod_87("Calendar", "T_" & i, System.Drawing.ColorTranslator.ToOle(CalendarTemp.Color).ToString)
                            Return
                        End If
                    Next
                    CalendarTemp.ColorIndex = -1
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Turns iCalendar text into CalendarEventData using the field array ImportICS returns when its
    ''' second argument is False. Fields used: 0 start, 1 end, 2 body, 5 recurrence type, 6 day
    ''' mask, 7 interval, 8 recurrence end, 9 subject, 10 location, 13 UID, 15 exception dates. When
    ''' ImportICS returns Nothing, every member keeps its default, including an empty EventUid.
    ''' </summary>
    Private Function ParseCalavStructure(ByVal strCalendarString As String, ByVal sServerHref As String) As CalendarEventData
        Dim xidCalendartem As CalendarEventData = Nothing
        Dim tmpArray As String()

        tmpArray = Class5.dbappointment_0.ImportICS(strCalendarString, False, False, "", Nothing)

        If Not tmpArray Is Nothing Then
            Dim i As Integer

            For i = 0 To tmpArray.Length - 1
                ' Values wrapped in single quotes lose them, so "'abc'" becomes abc.
                If Left(tmpArray(i), 1) = "'" And Right(tmpArray(i), 1) = "'" Then
                    tmpArray(i) = tmpArray(i).Substring(1, tmpArray(i).Length - 2)
                End If
            Next

            xidCalendartem.Start = CDate(tmpArray(0))
            xidCalendartem.End = CDate(tmpArray(1))

            xidCalendartem.Body = tmpArray(2)
            ' Reminders take no part in comparison: the server side is fixed at -1 and
            ' PrepareLocalData sets the local copy to -1 as well, so a reminder change alone never
            ' marks an event as changed.
            xidCalendartem.ReminderMinutes = -1
            xidCalendartem.RecurrenceType = CInt(tmpArray(5))

            If xidCalendartem.RecurrenceType > 0 Then
                xidCalendartem.RecurrenceInterval = CInt(tmpArray(7))
                xidCalendartem.DayOfWeekMask = CInt(tmpArray(6))
                If tmpArray(8) = "" Then
                Else
                    xidCalendartem.RecurrenceEndDate = CDate(tmpArray(8))
                End If
            End If
            xidCalendartem.Subject = tmpArray(9)
            xidCalendartem.Location = tmpArray(10)
            ' The UID is cut at its first '@' when that is not its first character, so "abc@host"
            ' becomes "abc". CalendarStatus applies the same cut.
            i = tmpArray(13).IndexOf("@")
            If i > 0 Then
                tmpArray(13) = tmpArray(13).Substring(0, i)
            End If
            xidCalendartem.EventUid = tmpArray(13)
            If tmpArray(15) = "" Then
            Else
                ' Sorted so that the same dates in a different order give the same string;
                ' PrepareLocalData sorts the local list the same way before hashing.
                Dim arrExceptList() As String = Split(tmpArray(15), ",")
                Array.Sort(arrExceptList)
                xidCalendartem.ExceptionDates = String.Join(",", arrExceptList)
            End If
            xidCalendartem.ResourceHref = sServerHref
        End If
        Return xidCalendartem
    End Function

    ''' <summary>
    ''' Links local rows to server UIDs from a Chr(0)-separated list of UID and ROWID pairs, storing
    ''' the current value hash at the same time: "u1,5,u2,9" (with Chr(0) in place of the commas)
    ''' links row 5 to u1 and row 9 to u2. Each row must already be in hashUID, and the list needs
    ''' an even number of items, because i + 1 is read for every pair.
    ''' </summary>
    Public Sub RestoreRowKeys(ByVal sRowKeys As String)
        Dim tmpArray() As String
        tmpArray = Split(sRowKeys, Chr(0))

        For i As Integer = 0 To tmpArray.Length - 1 Step 2
            UpdateNewSystemCloudID(tmpArray(i), "C_" & tmpArray(i + 1))
        Next
    End Sub


    ''' <summary>
    ''' Uploads the local rows that found no match on the server. Input is the result of
    ''' CollectOrphanedRows: rows of 15 Chr(0)-separated fields (ROWID, UID, stored hash, Subject
    ''' through Location, Style); a total that is not a multiple of 15 skips everything. Field 1 is
    ''' the UID: empty means the row was never linked and CreateContactDetail creates a new event,
    ''' otherwise it updates the linked one. An exception from one row is swallowed, so the
    ''' remaining rows are still sent.
    ''' </summary>
    Private Sub RareContacts(ByVal xidContacttem As String)
        Dim i As Integer

        i = 15
        Dim DataArray() As String

        DataArray = Split(xidContacttem, Chr(0))
        Dim iUpper As Integer = DataArray.Length - 1
        If (iUpper + 1) Mod 15 <> 0 Then Return
        Dim j As Integer
        For j = 0 To iUpper Step i
            Dim sTemp As String
            If DataArray(j + 1) = "" Then
                sTemp = ""
            Else
                sTemp = DataArray(j + 1)
            End If
            Try
                CreateContactDetail(sTemp, DataArray, j)
            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' New event: UID from current ticks in hex, stored in the calendar whose ColorIndex equals the
    ''' row's Style (field 14). With no match it goes to sCalHomePath. Existing event: uploaded only
    ''' if its UID was seen on the server in this run, to its stored href. A failed PUT is neither
    ''' counted nor linked, so the row is sent again by the next sync.
    ''' </summary>
    Private Sub CreateContactDetail(ByVal strCalDavTemp As String, ByVal StrArray() As String, ByVal iStartPos As Integer)
        Try
            Dim hrefStr As String = ""
            Dim isADD As Boolean
            ' This is decided before strCalDavTemp is replaced by a generated UID, so the counters
            ' below still know the row was new.
            isADD = strCalDavTemp = ""

            If strCalDavTemp = "" Then
                ' A new UID is the current tick count in hex (ticks 255 would give "ff"); it is
                ' also the file name of the new resource.
                strCalDavTemp = Date.Now.Ticks.ToString("x")
                Dim sHomeHref As String = sCalHomePath
                For i As Integer = 0 To ServerData.Count - 1
                    Dim oCalendar As CalendarInfo = GetHashTalbeValue(ServerData, i)
                    ' Field 14 is the row's Style, and the first server calendar whose ColorIndex
                    ' equals it receives the event. Val gives 0 for a non-numeric Style.
                    If oCalendar.ColorIndex = Val(StrArray(iStartPos + 14)) Then
                        sHomeHref = GetHashTalbeItem(ServerData, i)
                        Exit For
                    End If
                Next

                ' The resource URL is the calendar key followed directly by <uid>.ics, so the
                ' calendar key must end with '/'.
                hrefStr = sHomeHref & strCalDavTemp & ".ics"
                Dim strxidTemp As CalendarEventData = Nothing
                strxidTemp.CalendarKey = sHomeHref
                strxidTemp.EventUid = strCalDavTemp
                ' A UID already in ServerEvent makes Add throw. That exception is not a
                ' WebException, so it reaches the handler in RareContacts.
                ServerEvent.Add(strCalDavTemp, strxidTemp)
            ElseIf ServerEvent.Contains(strCalDavTemp) Then
                ' An existing event is written back to its own href. A linked UID that was not
                ' found on the server in this run leaves hrefStr empty, and the row is skipped.
                Dim sServer As String = AddiCloudServer(sServerPrefix)
                Dim strxidTemp1 As CalendarEventData = ServerEvent(strCalDavTemp)
                hrefStr = sServer & strxidTemp1.ResourceHref
            End If
            If hrefStr = "" Then Return
            PendingIcsBody = GetMyContactData(strCalDavTemp, StrArray, iStartPos)

            If GetWebRequestContent(hrefStr, "PUT", PendingIcsBody, "text/calendar", "text/calendar; charset=utf-8") Is Nothing Then Return
            If Not isADD Then
                iServer_Modified = iServer_Modified + 1
            Else
                iServer_Created = iServer_Created + 1
            End If
            UpdateStatusText()
            ' Links the row to the UID and stores the hash of its current values, so the next sync
            ' sees the row as unchanged locally.
            UpdateNewSystemCloudID(strCalDavTemp, "C_" & StrArray(iStartPos))
        Catch ex As WebException

        End Try
    End Sub

    ''' <summary>
    ''' Builds the iCalendar text for one local row. iStartPos arrives at the row's ROWID and moves
    ''' by 3 to Subject. The offsets are +0 Subject, +1 Start, +2 End, +3 Body, +4 reminder minutes,
    ''' +5 recurrence type, +6 pattern end date, +7 day-of-week mask, +8 interval, +9 exception
    ''' list, +10 Location. Lines are joined with CRLF, as iCalendar requires.
    ''' </summary>
    Private Function GetMyContactData(ByVal mobilKey As String, ByVal StrArray() As String, ByVal iStartPos As Integer) As String
        Dim dtStartDate As Date
        iStartPos = iStartPos + 3
        Dim sOneCandidate As String = "BEGIN:VCALENDAR"
        sOneCandidate = sOneCandidate & vbCrLf & "PRODID:-//LormeZa//WinPIM//CN"
        sOneCandidate = sOneCandidate & vbCrLf & "VERSION:2.0"
        sOneCandidate = sOneCandidate & vbCrLf & "BEGIN:VEVENT"

        Dim FullDayEvent As Boolean = False
        Dim doTimeStart As Date
        Dim doTimeEnd As Date
        doTimeStart = CDate(StrArray(iStartPos + 1))
        doTimeEnd = CDate(StrArray(iStartPos + 2))
        ' An event counts as all-day when TimeValueEx gives Nothing for both start and end. It is
        ' written with DATE values, and DTEND moves one day on because an iCalendar DATE end is
        ' exclusive, so a one-day event stored with equal dates goes out with DTEND on the next
        ' day. Timed events are sent in UTC with the Z suffix.
        If Class5.common_0.TimeValueEx(doTimeStart) = Nothing And Class5.common_0.TimeValueEx(doTimeEnd) = Nothing Then
            FullDayEvent = True
            doTimeEnd = doTimeEnd.AddDays(1)
            sOneCandidate = sOneCandidate & vbCrLf & "DTSTART;VALUE=DATE:" & doTimeStart.ToString("yyyyMMdd")
            sOneCandidate = sOneCandidate & vbCrLf & "DTEND;VALUE=DATE:" & doTimeEnd.ToString("yyyyMMdd")
        Else
            sOneCandidate = sOneCandidate & vbCrLf & "DTSTART:" & doTimeStart.ToUniversalTime.ToString("yyyyMMddTHHmmssZ")
            sOneCandidate = sOneCandidate & vbCrLf & "DTEND:" & doTimeEnd.ToUniversalTime.ToString("yyyyMMddTHHmmssZ")
        End If

        'RRULE:FREQ=WEEKLY;COUNT=495;INTERVAL=1;BYDAY=SU;WKST=MO
        Dim strType As String = ""
        If CInt(StrArray(iStartPos + 5)) > 0 Then
            Dim strByX As String = ""
            Dim dtmEnddate As String = ""
            Dim iLoop As Integer
            ' Local recurrence types 1 to 4 become iType 0 to 3: DAILY, WEEKLY, MONTHLY, YEARLY.
            Dim iType As Integer = CInt(StrArray(iStartPos + 5)) - 1
            Dim iDayOfWeekMask As Integer = CInt(StrArray(iStartPos + 7))
            Dim iInterval As Integer = CInt(StrArray(iStartPos + 8))
            Dim dtUntil As Date
            ' For timed events the rule is anchored on the UTC date of the start, because DTSTART
            ' is sent in UTC; all-day events keep the local date.
            If Not FullDayEvent Then
                dtStartDate = doTimeStart.ToUniversalTime().Date
            Else
                dtStartDate = doTimeStart.Date
            End If
            If iType = 1 Then
                Dim bBitSet As Boolean
                ' When the UTC date differs from the local date, weekly day positions (0 to 6 for
                ' MO to SU, see GetWeekDays) rotate by one. If the local date is one day later,
                ' the mask shifts right and MO wraps to SU, so mask 2 (TU) becomes 1 (MO). If it
                ' is one day earlier, the mask shifts left and SU wraps to MO.
                Select Case DateDiff(DateInterval.Day, dtStartDate, doTimeStart.Date)
                    Case 1
                        bBitSet = Class5.smethod_40(iDayOfWeekMask, 0)
                        iDayOfWeekMask = iDayOfWeekMask >> 1
                        If bBitSet Then Class5.SetBit(iDayOfWeekMask, 6)
                    Case -1
                        bBitSet = Class5.smethod_40(iDayOfWeekMask, 6)
                        iDayOfWeekMask = iDayOfWeekMask << 1
                        If bBitSet Then Class5.SetBit(iDayOfWeekMask, 0)
                End Select
            End If
            ' PatternEndDate becomes a date-only UNTIL. An empty or unparsable value leaves
            ' dtUntil at its default, so no UNTIL is written and the rule has no end.
            Date.TryParse(StrArray(iStartPos + 6), dtUntil)
            If dtUntil <> Nothing Then
                dtmEnddate = ";UNTIL=" & dtUntil.ToString("yyyyMMdd")
            End If
            Select Case iType
                Case 0
                    strType = "DAILY"
                Case 1
                    strType = "WEEKLY"
                    Dim strDAY As String = ""
                    For iLoop = 0 To 6
                        If Class5.smethod_40(iDayOfWeekMask, CShort(iLoop)) Then strDAY = strDAY & "," & GetWeekDays(iLoop)
                    Next
                    strByX = "BYDAY=" & Mid(strDAY, 2)
                Case 2
                    strType = "MONTHLY"
                    ' Monthly rules depend on the mask. Mask 1 repeats on the same weekday of the
                    ' same week number, so a start on its month's third Tuesday gives
                    ' BYDAY=TU;BYSETPOS=3. Mask 3 uses the last such weekday (BYSETPOS=-1). Any
                    ' other mask uses the start's day of the month.
                    Select Case iDayOfWeekMask
                        Case 1
                            strByX = "BYDAY=" & GetWeekDays(Weekday(dtStartDate, FirstDayOfWeek.Monday) - 1) & ";BYSETPOS=" & FindWeek(dtStartDate)
                        Case 3
                            strByX = "BYDAY=" & GetWeekDays(Weekday(dtStartDate, FirstDayOfWeek.Monday) - 1) & ";BYSETPOS=-1"
                        Case Else
                            strByX = "BYMONTHDAY=" & dtStartDate.Day
                    End Select
                Case 3
                    strType = "YEARLY"
                    ' Yearly rules use the nth weekday of the start's month for mask 1, and the
                    ' start's day and month for anything else.
                    If iDayOfWeekMask <> 1 Then
                        strByX = "BYMONTHDAY=" & dtStartDate.Day & ";BYMONTH=" & Month(dtStartDate)
                    Else
                        strByX = "BYDAY=" & GetWeekDays(Weekday(dtStartDate, FirstDayOfWeek.Monday) - 1) & ";BYMONTH=" & Month(dtStartDate) & ";BYSETPOS=" & FindWeek(dtStartDate)
                    End If
            End Select
            ' Daily rules carry no BY part and send the interval as stored; the other types use
            ' interval 1 when the stored value is 0.
            If iType = 0 Then
                sOneCandidate = sOneCandidate & vbCrLf & "RRULE:FREQ=" & strType & dtmEnddate & ";INTERVAL=" & iInterval & ";WKST=MO"
            Else
                If iInterval = 0 Then iInterval = 1
                sOneCandidate = sOneCandidate & vbCrLf & "RRULE:FREQ=" & strType & dtmEnddate & ";INTERVAL=" & iInterval & ";" & strByX & ";WKST=MO"
            End If
            If StrArray(iStartPos + 9) <> "" Then
                Dim tmpArray() As String
                tmpArray = Split(StrArray(iStartPos + 9), ",")
                For ii As Integer = 0 To tmpArray.Length - 1
                    ' For timed events, each exception date gets the event's start time of day and
                    ' is sent in UTC, so it lines up with an occurrence's DTSTART; all-day events
                    ' use DATE values.
                    If Not FullDayEvent Then
                        sOneCandidate = sOneCandidate & vbCrLf & "EXDATE:" & (CDate(tmpArray(ii)) + doTimeStart.TimeOfDay).ToUniversalTime().ToString("yyyyMMddTHHmmssZ")
                    Else
                        sOneCandidate = sOneCandidate & vbCrLf & "EXDATE;VALUE=DATE:" & (CDate(tmpArray(ii))).ToString("yyyyMMdd")
                    End If
                Next
            End If
        End If
        sOneCandidate = sOneCandidate & vbCrLf & "DTSTAMP:" & Date.Now.ToUniversalTime.ToString("yyyyMMddTHHmmssZ")

        If StrArray(iStartPos + 10) = "" Then
        Else
            sOneCandidate = sOneCandidate & vbCrLf & "LOCATION:" & ToText(StrArray(iStartPos + 10))
        End If
        If StrArray(iStartPos) = "" Then
        Else
            sOneCandidate = sOneCandidate & vbCrLf & "SUMMARY:" & ToText(StrArray(iStartPos))
        End If
        If StrArray(iStartPos + 3) = "" Then
        Else
            sOneCandidate = sOneCandidate & vbCrLf & "DESCRIPTION:" & ToText(StrArray(iStartPos + 3))
        End If
        ' A value of 0 or more adds a display alarm that many minutes before the start
        ' (TRIGGER:-PT15M for 15). Rows prepared by PrepareLocalData carry -1 here, so they are
        ' uploaded without an alarm.
        If CInt(StrArray(iStartPos + 4)) >= 0 Then
            sOneCandidate = sOneCandidate & vbCrLf & "BEGIN:VALARM"
            Dim iReminder As Integer
            iReminder = CInt(StrArray(iStartPos + 4))
            sOneCandidate = sOneCandidate & vbCrLf & "TRIGGER:-PT" & iReminder & "M"
            sOneCandidate = sOneCandidate & vbCrLf & "ACTION:DISPLAY"
            sOneCandidate = sOneCandidate & vbCrLf & "DESCRIPTION:Reminder"
            sOneCandidate = sOneCandidate & vbCrLf & "END:VALARM"
        End If
        sOneCandidate = sOneCandidate & vbCrLf & "TRANSP:OPAQUE"
        ' mobilKey is the UID in the same form stored locally, so the server copy matches the row
        ' on the next run.
        sOneCandidate = sOneCandidate & vbCrLf & "UID:" & mobilKey
        sOneCandidate = sOneCandidate & vbCrLf & "END:VEVENT"
        sOneCandidate = sOneCandidate & vbCrLf & "END:VCALENDAR"
        Return sOneCandidate

    End Function

    ''' <summary>
    ''' Gives the occurrence of a date's weekday within its month: days 1–7 give 1, 8–14 give 2, and
    ''' so on up to 5 for days 29–31. For day 14, 14 \ 7 + 1 = 3, minus 1 because 14 is a multiple
    ''' of 7, gives 2. For day 15, 15 \ 7 + 1 = 3.
    ''' </summary>
    Private Function FindWeek(ByVal dtCurrentTime As Date) As Integer
        Dim iNumber As Integer
        iNumber = dtCurrentTime.Day \ 7 + 1
        iNumber = CInt(iNumber - IIf(dtCurrentTime.Day Mod 7 <> 0, 0, 1))
        Return iNumber
    End Function

    ''' <summary>
    ''' Escapes text for an iCalendar TEXT value. The backslash is doubled first, so the backslashes
    ''' added afterwards are not doubled again. Line breaks become \n: CRLF if the text contains
    ''' one, otherwise bare CR; a bare LF is left as it is. For example, "a;b,c" becomes "a\;b\,c".
    ''' </summary>
    Private Function ToText(ByVal sTemp As String) As String
        Dim sLineBreak As String
        If sTemp.IndexOf(vbCrLf) >= 0 Then
            sLineBreak = vbCrLf
        Else
            sLineBreak = vbCr
        End If
        sTemp = Replace(sTemp, "\", "\\")
        sTemp = Replace(sTemp, sLineBreak, "\n")
        sTemp = Replace(sTemp, ",", "\,")
        sTemp = Replace(sTemp, ";", "\;")
        Return sTemp
    End Function


    ''' <summary>
    ''' Maps 0–6 to the iCalendar day codes MO–SU, matching Weekday(…, FirstDayOfWeek.Monday) − 1
    ''' and the mask positions. -1 also gives SU, and any other value returns Nothing.
    ''' </summary>
    Private Function GetWeekDays(ByVal iDayOfWeek As Integer) As String
        Select Case iDayOfWeek
            Case 0
                GetWeekDays = "MO"
            Case 1
                GetWeekDays = "TU"
            Case 2
                GetWeekDays = "WE"
            Case 3
                GetWeekDays = "TH"
            Case 4
                GetWeekDays = "FR"
            Case 5
                GetWeekDays = "SA"
            Case 6, -1
                GetWeekDays = "SU"
        End Select
    End Function

    ''' <summary>
    ''' Merges server events into table main and returns the local rows the server lacks. The input
    ''' rows from BuildServerData have 12 fields (eleven compared values plus the UID). The first
    ''' eleven joined with Chr(0) form the same key as hashLocalData, so an identical local row is
    ''' found by one lookup. An input whose field count is not a multiple of 12 returns "", so
    ''' nothing is uploaded.
    ''' </summary>
    Public Function CollectOrphanedRows(ByVal sServerRows As String) As String
        Dim bMatched(hashLocalData.Count - 1) As Boolean
        Dim iFields As Integer = 12
        Dim sValues As String = ""
        Dim i As Integer
        Dim sResult As String, sRow As String
        If sServerRows <> "" Then
            Dim arrItems() As String = Split(sServerRows, Chr(0))
            If arrItems.Length Mod iFields = 0 Then
                For i = 0 To arrItems.Length - 1 Step iFields
                    Dim arrRow() As String
                    Dim sLocalValues As String, sStoredHash As String, sLocalHash As String, sServerHash As String
                    Dim sKey As String = ""
                    sKey = String.Join(Chr(0), arrItems, i, iFields - 1)
                    ' Identical values exist locally, so that row is matched. If no local row is
                    ' linked to this UID yet, the identical row is linked to it and given the
                    ' current hash, so an identical event present on both sides is linked rather
                    ' than duplicated.
                    If hashLocalData.Contains(sKey) Then
                        bMatched(GetKeyIndex(hashLocalData, sKey)) = True
                        If Not hashLocalEvent.Contains(arrItems(i + iFields - 1)) Then
                            sRow = CStr(hashUID(hashLocalData(sKey)))
                            arrRow = Split(sRow, Chr(1))
                            sValues = String.Join(Chr(0), arrRow, 3, arrRow.Length - 3 - 1)
                            If Not hashLocalEvent.Contains(arrItems(i + iFields - 1)) Then
                                UpdateNewSystemCloudID(arrItems(i + iFields - 1), arrRow(0), arrRow(1), arrRow(2), sValues)
                            ElseIf arrRow(1) <> "" Then
                                CreateLocalRow(arrItems, i, "")
                            Else
                                UpdateNewSystemCloudID(arrItems(i + iFields - 1), arrRow(0), arrRow(1), arrRow(2), sValues)
                            End If
                        End If
                    ElseIf hashLocalEvent.Contains(arrItems(i + iFields - 1)) Then
                        ' The UID is linked to a local row with different values, and three hashes
                        ' decide what happens: stored (at last sync), local (now) and server. If
                        ' only the server changed (stored equals local), the row is overwritten
                        ' and marked matched. If both changed (stored equals neither), the local
                        ' row is unlinked and the server copy is inserted as a new row, so both
                        ' versions are kept. If only the local side changed, nothing happens here
                        ' and RareContacts uploads the row.
                        If InStr(sServerUIDList, arrItems(i + iFields - 1)) <> 0 Then
                            sRow = CStr(hashUID(hashLocalEvent(arrItems(i + iFields - 1))))
                            arrRow = Split(sRow, Chr(1))
                            sLocalValues = String.Join(Chr(0), arrRow, 3, arrRow.Length - 3 - 1)
                            sServerHash = GetCrcHash(sKey)
                            sLocalHash = GetCrcHash(sLocalValues)
                            sStoredHash = arrRow(2)
                            If sStoredHash = sLocalHash And sStoredHash <> sServerHash Then
                                bMatched(GetKeyIndex(hashLocalData, sLocalValues)) = True
                                CreateLocalRow(arrItems, i, arrRow(0))
                            ElseIf sStoredHash <> sLocalHash And sStoredHash <> sServerHash Then
                                UpdateNewSystemCloudID("", arrRow(0), arrRow(1), arrRow(2), sLocalValues)
                                ' The unlinked row's UID field is also cleared in hashUID, so when
                                ' the row is returned below, RareContacts creates a new server
                                ' event for it instead of overwriting the server copy.
                                arrRow(1) = ""
                                sRow = String.Join(Chr(1), arrRow)
                                hashUID(hashLocalEvent(arrItems(i + iFields - 1))) = sRow
                                CreateLocalRow(arrItems, i, "")
                            End If
                        End If
                    Else
                        ' A UID unknown locally is a new server event, so it is inserted.
                        CreateLocalRow(arrItems, i, "")
                    End If
                Next
            Else
                Return ""
            End If
        End If
        ' Unmatched rows are returned in hashLocalData's enumeration order, with each row's Chr(1)
        ' separators turned into Chr(0), giving the flat 15-field layout that RareContacts splits.
        sResult = ""
        For i = 0 To hashLocalData.Count - 1
            If Not bMatched(i) Then
                sRow = CStr(hashUID(GetHashTalbeValue(hashLocalData, i)))
                If sResult <> "" Then sResult = sResult & Chr(0)
                sResult = sResult & Replace(sRow, Chr(1), Chr(0))
            End If
        Next
        Return sResult
    End Function

    ''' <summary>
    ''' Writes one server row into table main. Values 0–10 are the compared fields, in the column
    ''' order of sAPPSELECT positions 3–13. Value 11 is the UID for the sAPPTAG column, 12 the hash
    ''' for sAPPURL and 13 the modify time. With a ROWID the row is updated; without one, a new row
    ''' is inserted with 18 columns, or 20 when access columns are added.
    ''' </summary>
    Private Sub CreateLocalRow(ByVal arrItems() As String, ByVal iStart As Integer, ByVal sROWID As String)
        Dim iCount As Integer
        If sROWID = "" Then
            iCount = 18
        Else
            iCount = 14
        End If
        Dim arrValues(iCount - 1) As String
        Dim i As Integer
        For i = 0 To 11
            arrValues(i) = "'" & Replace(arrItems(iStart + i), "'", "''") & "'"
        Next
        ' Joining the eleven fields from iStart gives the same text as the sKey of
        ' CollectOrphanedRows, so the stored hash equals the server hash, and the next sync sees
        ' the server copy as unchanged.
        arrValues(12) = "'" & GetCrcHash(String.Join(Chr(0), arrItems, iStart, 11)) & "'"
        arrValues(13) = "'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        Dim sSQL As String
        Dim arrSelect() As String = Split(sAPPSELECT, ",")
        Dim arrFields(iCount - 1) As String
        For i = 0 To 10
            arrFields(i) = arrSelect(i + 3)
        Next
        arrFields(11) = sAPPTAG
        arrFields(12) = sAPPURL
        arrFields(13) = "MODIFYTIME"
        If sROWID <> "" Then
            sSQL = "update main set "
            For i = 0 To arrFields.Length - 1
                ' Index 4 is ReminderTimeBeforeStart. An update keeps the local reminder, since
                ' server copies always carry -1.
                If i <> 4 Then
                    sSQL = sSQL & arrFields(i) & "=" & arrValues(i)
                    If i <> arrFields.Length - 1 Then sSQL = sSQL & ","
                End If
            Next
            sSQL = sSQL & " where ROWID='" & sROWID & "'"
            iLocal_Modified = iLocal_Modified + 1
        Else
            arrFields(14) = "CREATETIME"
            arrFields(15) = "UID"
            arrFields(16) = "Creator"
            arrFields(17) = "Modifier"
            arrValues(14) = "'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "'"
            ' A new row also gets its own UID column value (current ticks in hex), separate from
            ' the server UID kept in the sAPPTAG column.
            arrValues(15) = "'" & Date.Now.Ticks.ToString("x") & "'"
            arrValues(16) = "'" & CStr(Class5.user_0.UserID(Class5.string_4)) & "'"
            arrValues(17) = "'" & CStr(Class5.user_0.UserID(Class5.string_4)) & "'"
            ' When the Setting/Private value is non-zero, the current user's id, wrapped in
            ' commas, is also written to ReadAccess and ModifyAccess.
            If Class5.smethod_86("Setting", "Private", 0) <> 0 Then
                ReDim Preserve arrFields(19)
                ReDim Preserve arrValues(19)
                arrFields(18) = "ReadAccess"
                arrFields(19) = "ModifyAccess"
                arrValues(18) = "'," & CStr(Class5.user_0.UserID(Class5.string_4)) & ",'"
                arrValues(19) = "'," & CStr(Class5.user_0.UserID(Class5.string_4)) & ",'"
            End If
            sSQL = "insert into main (" & String.Join(",", arrFields) & ") VALUES (" & String.Join(",", arrValues) & ")"
            iLocal_Created = iLocal_Created + 1
        End If
        UpdateStatusText()
        Class5.dbappointment_0.Execute(sSQL, True)
        ' Each written UID is recorded in sNewUIDList so ApplyCalendarStyles can set the Style of
        ' the rows written in this run. The value is read back from the quoted SQL literal, so its
        ' quotes are stripped.
        If arrValues(11).Substring(0, 1) = "'" Then
            Class5.AppendDelimited(sNewUIDList, arrValues(11).Substring(1, arrValues(11).Length - 2), ",", False)
        End If
    End Sub

    ''' <summary>
    ''' Serialises every server event found in this run, in discovery order, as 12 Chr(0)-separated
    ''' fields. Rows are joined with the same separator into one flat list that CollectOrphanedRows
    ''' splits into groups of 12. A UID whose entry has left ServerEvent gives "" and is skipped.
    ''' </summary>
    Private Function BuildServerData() As String
        If sServerUIDList = "" Then Return ""
        Dim sItem As String
        Dim arrUIDs() As String = Split(sServerUIDList, Chr(0))
        Dim sbData As New System.Text.StringBuilder
        For i As Integer = 0 To arrUIDs.Length - 1
            sItem = ""
            sItem = GetServerValueString(arrUIDs(i), True)
            If sItem = "" Then Continue For
            If sbData.Length <> 0 Then sbData.Append(Chr(0))
            sbData.Append(sItem)
        Next
        Return sbData.ToString
    End Function

    ''' <summary>
    ''' Deletes on the server the events whose local deletion ReconcileLocalRows confirmed. Each UID
    ''' still found in sServerUIDList is passed to Class5.RemoveItem for that list before
    ''' BuildServerData reads it. A UID with a ServerEvent entry raises iExpectedCount, which pairs
    ''' with the iProcessedCount increment in DeleteServerEvent, and is queued. The queued DELETEs
    ''' run inside one Try, so an exception stops the remaining ones.
    ''' </summary>
    Private Sub DeleteRemovedServerEvents(ByVal sUIDs As String)
        If sUIDs = "" Then Return
        Dim sDelete As String
        Dim arrUIDs() As String = Split(sUIDs, Chr(0))
        sDelete = ""
        For i As Integer = 0 To arrUIDs.Length - 1
            If InStr(sServerUIDList, arrUIDs(i)) <> 0 Then
                Class5.RemoveItem(sServerUIDList, arrUIDs(i), Chr(0))
                For j As Integer = 0 To ServerEvent.Count - 1
                    Dim oEvent As CalendarEventData = GetHashTalbeValue(ServerEvent, j)
                    If oEvent.EventUid = arrUIDs(i) Then
                        iExpectedCount = iExpectedCount + 1
                        Class5.AppendDelimited(sDelete, arrUIDs(i), ",", False)
                        Exit For
                    End If
                Next
            End If
        Next
        If sDelete <> "" Then
            arrUIDs = Split(sDelete, ",")
            Try
                For i As Integer = 0 To arrUIDs.Length - 1
                    DeleteServerEvent(arrUIDs(i), False)
                Next
            Catch ex As Exception
            End Try
            Return
        End If
    End Sub

    ''' <summary>
    ''' Sends DELETE for an event given either by href (bIsHref, as CalendarStatus calls it) or by a
    ''' UID looked up in ServerEvent. A UID with no entry is only counted. The UID form also counts
    ''' the item, raises iServer_Deleted and drops the ServerEvent entry. The href form counts
    ''' nothing, because its caller does.
    ''' </summary>
    Private Sub DeleteServerEvent(ByVal sKey As String, Optional ByVal bIsHref As Boolean = False)
        Dim sURL As String = ""
        If bIsHref Then
            sURL = AddiCloudServer(sServerPrefix) & sKey
        ElseIf ServerEvent.Contains(sKey) Then
            Dim sServer As String = AddiCloudServer(sServerPrefix)
            Dim oEvent As CalendarEventData = ServerEvent(sKey)
            sURL = sServer & oEvent.ResourceHref
        End If
        If sURL = "" Then
            iProcessedCount = iProcessedCount + 1
            Return
        End If
        Try
            ' GetWebRequestContent returns Nothing on failure instead of throwing, so the code below
            ' runs whatever the server answered.
            GetWebRequestContent(sURL, "DELETE", "", "", "")
            If Not bIsHref Then
                iProcessedCount = iProcessedCount + 1
                iServer_Deleted = iServer_Deleted + 1
                UpdateStatusText()
                ServerEvent.Remove(sKey)
            End If
        Catch ex As WebException
        End Try
    End Sub

    ''' <summary>
    ''' GET of one resource with the shared Basic header. Returns the body for 200, "" when an
    ''' exception is thrown (including the WebException for 4xx and 5xx answers), and Nothing for
    ''' any other success status.
    ''' </summary>
    Private Function GetEventData(ByVal sServerURL As String) As String
        Try
            Dim objRequest As Net.HttpWebRequest = WebRequest.Create(sServerURL)
            objRequest.UserAgent = "Mozilla/5.0 (Macintosh; Intel Mac OS X 10.7; rv:13.0) Gecko/20100101 Firefox/13.0.1"
            objRequest.Headers.Add("Authorization", "Basic " & sAuthroization)
            objRequest.Headers.Add("Depth", "1")
            objRequest.Method = "GET"
            Using objResponse As Net.HttpWebResponse = objRequest.GetResponse
            If objResponse.StatusCode = Net.HttpStatusCode.OK Then
                Dim reader As New IO.StreamReader(objResponse.GetResponseStream)
                Dim strdata As String = reader.ReadToEnd
                Return strdata

            End If
            End Using

        Catch ex As Exception
            Return ""
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Decides, for each locally deleted and linked row, whether the deletion stands, by comparing
    ''' the hash of the server's current values (without UID) with the row's stored hash. If they
    ''' are equal, or the event is gone from the server, the deletion stands and the UID goes into
    ''' hashLocalDeleted. A different hash means the server changed the event after the last sync,
    ''' so the row is undeleted, counted as created, and later updated from the server through
    ''' CollectOrphanedRows. Ends by calling PrepareLocalData.
    ''' </summary>
    Public Sub ReconcileLocalRows()
        Dim sRows As String = Class5.dbappointment_0.Query("select ROWID," & sAPPTAG & "," & sAPPURL & " from main where DeletedTime<>'' and (URL='' or URL is null)")
        If sRows <> "" Then
            Dim sRestore As String
            Dim arrRows() As String = Split(sRows, Chr(0))
            sRestore = ""
            For i As Integer = 0 To arrRows.Length - 1
                Dim arrRow() As String = Split(arrRows(i), Chr(1))
                ' A row needs both a UID and a stored hash; a UID already in hashLocalDeleted (a
                ' second deleted row for it) is ignored.
                If arrRow(1) <> "" And arrRow(2) <> "" AndAlso Not hashLocalDeleted.Contains(arrRow(1)) Then
                    Dim bDeleted As Boolean = False
                    Dim sServerValues As String = GetServerValueString(arrRow(1), False)
                    If sServerValues <> "" Then
                        If arrRow(2) = GetCrcHash(sServerValues) Then bDeleted = True
                    Else
                        bDeleted = True
                    End If
                    If Not bDeleted Then
                        Class5.AppendDelimited(sRestore, arrRow(0), ",", False)
                    Else
                        hashLocalDeleted.Add(arrRow(1), arrRow(0))
                    End If
                End If
            Next
            If sRestore <> "" Then
                arrRows = Split(sRestore, ",")
                ' The ROWIDs become a quoted IN list, so "4,7" turns into ('4','7').
                sRestore = Replace(sRestore, ",", "','")
                Class5.dbappointment_0.Execute("update main set DeletedTime='' where ROWID in ('" & sRestore & "')", True)
                iLocal_Created = iLocal_Created + arrRows.Length
                UpdateStatusText()
            End If
        End If
        PrepareLocalData()
    End Sub

    ''' <summary>
    ''' Applies server-side deletions to local rows, then hands back the local ones. A linked row
    ''' whose UID is missing from sUIDs is deleted locally only if its values still hash to the
    ''' stored hash, that is, it was not edited since the last sync; an edited row is kept. Deleted
    ''' rows leave hashLocalData, hashLocalEvent and hashUID, so CollectOrphanedRows neither matches
    ''' nor uploads them. Returns the UIDs in hashLocalDeleted, Chr(0)-separated, and empties that
    ''' table.
    ''' </summary>
    Public Function PruneDeletedRows(ByVal sUIDs As String) As String
        Dim bFound() As Boolean = Nothing
        ' With no linked rows, bFound stays Nothing. The loops below then run zero times, so it is
        ' never indexed.
        If hashLocalEvent.Count <> 0 Then
            ReDim bFound(hashLocalEvent.Count - 1)
        End If
        Dim i As Integer
        Dim iCount As Integer
        Dim sRowIDs As String
        Dim sIndexes As String
        Dim sResult As String
        Dim arrUIDs() As String
        If sUIDs <> "" Then
            arrUIDs = Split(sUIDs, Chr(0))
            For i = 0 To arrUIDs.Length - 1
                If hashLocalEvent.Contains(arrUIDs(i)) Then
                    bFound(GetKeyIndex(hashLocalEvent, arrUIDs(i))) = True
                End If
            Next
        End If
        iCount = hashLocalEvent.Count
        sIndexes = ""
        ' Indexes are taken from highest to lowest, so removing an entry never shifts a position
        ' still to be visited.
        For i = iCount - 1 To 0 Step -1
            If Not bFound(i) Then Class5.AppendDelimited(sIndexes, CStr(i), ",", False)
        Next
        sRowIDs = ""
        If sIndexes <> "" Then
            Dim arrIndexes() As String = Split(sIndexes, ",")
            For i = 0 To arrIndexes.Length - 1
                Dim bMatch As Boolean = False
                Dim arrRow() As String = Split(CStr(hashUID(GetHashTalbeValue(hashLocalEvent, CInt(arrIndexes(i))))), Chr(1))
                Dim sValues As String = String.Join(Chr(0), arrRow, 3, arrRow.Length - 3 - 1)
                Dim sHash As String = GetCrcHash(sValues)
                If sHash = arrRow(2) Then bMatch = True
                If bMatch Then
                    hashLocalData.Remove(sValues)
                    Class5.AppendDelimited(sRowIDs, arrRow(0), ",", False)
                    hashLocalEvent.Remove(GetHashTalbeItem(hashLocalEvent, CInt(arrIndexes(i))))
                    hashUID.Remove("C_" & arrRow(0))
                End If
            Next
        End If
        If sRowIDs <> "" Then
            sRowIDs = Replace(sRowIDs, ",", "','")
            ' Deleted rows get their UID column cleared and DeletedTime set, so ReconcileLocalRows
            ' ignores them on later runs.
            Class5.dbappointment_0.Execute("update main set " & sAPPTAG & "='',DeletedTime='" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "' where ROWID in ('" & sRowIDs & "')", True)
            arrUIDs = Split(sRowIDs, ",")
            iLocal_Deleted = iLocal_Deleted + arrUIDs.Length
            UpdateStatusText()
        End If
        sResult = ""
        iCount = hashLocalDeleted.Count
        For i = iCount - 1 To 0 Step -1
            If sResult <> "" Then sResult = sResult & Chr(0)
            sResult = sResult & GetHashTalbeItem(hashLocalDeleted, i)
            If hashUID.Contains("C_" & GetHashTalbeValue(hashLocalDeleted, i)) Then
                UpdateNewSystemCloudID("", "C_" & GetHashTalbeValue(hashLocalDeleted, i))
            End If
            hashLocalDeleted.Remove(GetHashTalbeItem(hashLocalDeleted, i))
        Next
        Return sResult
    End Function

    ''' <summary>
    ''' Returns the position of sKey in the table's key enumeration, the same position used by
    ''' GetHashTalbeItem, GetHashTalbeValue, bMatched and bFound. Returns 0 when the key is absent,
    ''' which is also the first entry's position.
    ''' </summary>
    Private Function GetKeyIndex(ByRef hashTable As Hashtable, ByVal sKey As String) As Integer
        Dim listArray As New ArrayList(hashTable.Keys)
        For i As Integer = 0 To listArray.Count - 1
            If listArray(i) = sKey Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Loads every live row (not deleted, empty URL column) into the comparison tables. Each row is
    ''' normalised to the form GetServerValueString produces, so equal events give equal strings:
    ''' all-day start and end become yyyy-MM-dd, the reminder is set to -1, exception dates are
    ''' sorted, and recurrence fields 9–12 are blanked for non-recurring rows.
    ''' </summary>
    Private Sub PrepareLocalData()
        Dim sContactString As String
        sContactString = Class5.dbappointment_0.Query("select " & sAPPSELECT & ",Style from [main] where (DeletedTime='' or DeletedTime is null) and (URL='' or URL is null)")
        If sContactString <> "" Then
            Dim arrContacts() As String
            arrContacts = Split(sContactString, Chr(0))
            For ii As Integer = 0 To arrContacts.Length - 1
                Dim arrContactItem() As String
                arrContactItem = Split(arrContacts(ii), Chr(1))
                ' Uses the same all-day test as GetMyContactData and GetServerValueString: both
                ' TimeValueEx results equal Nothing.
                If Class5.common_0.TimeValueEx(CDate(arrContactItem(4))) = Nothing And Class5.common_0.TimeValueEx(CDate(arrContactItem(5))) = Nothing Then
                    arrContactItem(4) = CDate(arrContactItem(4)).ToString("yyyy-MM-dd")
                    arrContactItem(5) = CDate(arrContactItem(5)).ToString("yyyy-MM-dd")
                End If
                arrContactItem(7) = -1 'reminder disabled
                If arrContactItem(12) = "" Then
                Else
                    Dim arrList() As String
                    arrList = Split(arrContactItem(12), ",")
                    Array.Sort(arrList)
                    arrContactItem(12) = String.Join(",", arrList)
                End If
                Dim recurrenceType As String = arrContactItem(8)
                ' Some recurring rows are compared as non-recurring, with the type set to 0 and
                ' fields 9–12 blanked: type 3 rows whose field 10 (DayOfWeekMask) exceeds 1, and
                ' type 4 rows whose field 10 exceeds 0 for Yahoo and Google or 1 for other
                ' servers. The table row is not written here, but this copy is also what
                ' RareContacts uploads.
                If Not recurrenceType = "0" Then
                    If Not recurrenceType = "3" Then
                        If recurrenceType = "4" Then 'occurrences
                            If ProviderKind = 1 Or ProviderKind = 3 Then
                                If CDbl(arrContactItem(10)) > 0 Then
                                    arrContactItem(8) = "0"
                                    For iK As Integer = 9 To 12
                                        arrContactItem(iK) = ""
                                    Next
                                End If
                            Else
                                If CDbl(arrContactItem(10)) > 1 Then
                                    arrContactItem(8) = "0"
                                    For iK As Integer = 9 To 12
                                        arrContactItem(iK) = ""
                                    Next
                                End If
                            End If
                        End If
                    Else 'until
                        If CDbl(arrContactItem(10)) > 1 Then
                            arrContactItem(8) = "0"
                            For iK As Integer = 9 To 12
                                arrContactItem(iK) = ""
                            Next
                        End If
                    End If
                Else
                    For iK As Integer = 9 To 12
                        arrContactItem(iK) = ""
                    Next
                End If
                arrContacts(ii) = String.Join(Chr(1), arrContactItem)

                ' Rows are keyed "C_" & ROWID, and the other tables refer to rows through this
                ' key; the stored string keeps Chr(1) between fields.
                hashUID.Add("C_" & arrContactItem(0), arrContacts(ii))
                Dim sOnlyValueStr As String
                ' With the 15 columns of the query (sAPPSELECT plus Style), Length − 4 = 11 fields
                ' from index 3 are joined: Subject through Location, leaving out ROWID, UID,
                ' stored hash and Style.
                sOnlyValueStr = String.Join(Chr(0), arrContactItem, 3, arrContactItem.Length - 3 - 1)
                ' Rows with identical values share one key. Only the first is kept, so later
                ' duplicates take no part in matching or upload.
                If Not hashLocalData.Contains(sOnlyValueStr) Then
                    hashLocalData.Add(sOnlyValueStr, "C_" & arrContactItem(0))
                End If
                If arrContactItem(1) <> "" Then
                    If Not hashLocalEvent.Contains(arrContactItem(1)) Then
                        hashLocalEvent.Add(arrContactItem(1), "C_" & arrContactItem(0))
                    Else
                        ' A second row linked to a UID that is already taken has its UID column
                        ' set to empty in the table and keeps only its hash.
                        Me.UpdateNewSystemCloudID("", arrContactItem(0), arrContactItem(1), arrContactItem(2), sOnlyValueStr)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resolves a "C_"-prefixed row key through hashUID and links that row. The key must be
    ''' present; otherwise the split leaves too few fields and String.Join throws.
    ''' </summary>
    Private Sub UpdateNewSystemCloudID(ByVal strUID As String, ByVal sRowKey As String)
        Dim arrRow() As String = Split(CStr(hashUID(sRowKey)), Chr(1))
        Dim sValues As String
        sValues = String.Join(Chr(0), arrRow, 3, arrRow.Length - 3 - 1)
        UpdateNewSystemCloudID(strUID, arrRow(0), arrRow(1), arrRow(2), sValues)
    End Sub

    ''' <summary>
    ''' Writes the link state of one row, with the hash of the given values going into the sAPPURL
    ''' column. When the new UID differs from the stored one, both columns are written, and an empty
    ''' UID unlinks the row. With the same UID, only a changed hash is written, and nothing is
    ''' written when both already match.
    ''' </summary>
    Private Sub UpdateNewSystemCloudID(ByVal strUID As String, ByVal ROWID As String, ByVal CloudID As String, ByVal CloudModifytime As String, ByVal strCalendarData As String)

        Dim sHash As String = GetCrcHash(strCalendarData)
        If CloudID <> strUID Then
            Class5.dbappointment_0.Execute("update main set " & sAPPTAG & "='" & Replace(strUID, "'", "''") & "'," & sAPPURL & "='" & sHash & "'" & " where ROWID='" & ROWID & "'", True)
        ElseIf CloudModifytime <> sHash Then
            Class5.dbappointment_0.Execute("update main set " & sAPPURL & "='" & sHash & "'" & " where ROWID='" & ROWID & "'", True)
        End If
    End Sub

    ''' <summary>
    ''' Produces the change fingerprint: the text's UTF-16 bytes go through WinPIM15.CRC, and its
    ''' Value is printed with VB Hex (upper case, no leading zeros). Stored, local and server values
    ''' are all hashed here from the same Chr(0)-joined eleven-field layout, so equal fields give
    ''' equal hashes.
    ''' </summary>
    Private Function GetCrcHash(ByVal sText As String) As String
        Dim oCrc As New WinPIM15.CRC
        Dim arrBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(sText)
        oCrc.CalculateBytes(arrBytes)
        Return Hex(oCrc.Value)
    End Function

    ''' <summary>
    ''' Fields: Subject, Start, End, Body, ReminderMinutes, five recurrence fields, Location, and
    ''' the UID when bWithUID. Timed events use "yyyy-MM-dd HH:mm"; all-day events use the date
    ''' only. Returns "" for an unknown UID.
    ''' </summary>
    Private Function GetServerValueString(ByVal sUID As String, Optional ByVal bWithUID As Boolean = True) As String
        Dim sSep As String = Chr(0)
        Dim sValues As String
        If ServerEvent.Contains(sUID) Then
            Dim oEvent As CalendarEventData = ServerEvent(sUID)
            sValues = oEvent.Subject
            If Not (Class5.common_0.TimeValueEx(oEvent.Start) = Nothing And Class5.common_0.TimeValueEx(oEvent.End) = Nothing) Then
                sValues = sValues & sSep & oEvent.Start.ToString("yyyy-MM-dd HH:mm")
                sValues = sValues & sSep & oEvent.End.ToString("yyyy-MM-dd HH:mm")
            Else
                sValues = sValues & sSep & oEvent.Start.ToString("yyyy-MM-dd")
                sValues = sValues & sSep & oEvent.End.ToString("yyyy-MM-dd")
            End If
            sValues = sValues & sSep & oEvent.Body
            sValues = sValues & sSep & oEvent.ReminderMinutes
            ' A recurring event gives its type, end date (empty when unset), day mask, interval
            ' and sorted exception list. A non-recurring event gives "0" and four empty fields,
            ' the same shape PrepareLocalData gives non-recurring local rows.
            If oEvent.RecurrenceType > 0 Then
                Class5.AppendDelimited(sValues, CStr(oEvent.RecurrenceType), sSep, False)
                If oEvent.RecurrenceEndDate = Nothing Then
                    sValues = sValues & sSep
                Else
                    Class5.AppendDelimited(sValues, oEvent.RecurrenceEndDate.ToString("yyyy-MM-dd"), sSep, False)
                End If
                Class5.AppendDelimited(sValues, CStr(oEvent.DayOfWeekMask), sSep, False)
                Class5.AppendDelimited(sValues, CStr(oEvent.RecurrenceInterval), sSep, False)
                sValues = sValues & sSep & oEvent.ExceptionDates
            Else
                sValues = sValues & sSep & "0" & New String(CChar(sSep), 4)
            End If
            sValues = sValues & sSep & oEvent.Location
            If bWithUID Then
                sValues = sValues & sSep & oEvent.EventUid
            End If
            Return sValues
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Runs the reconciliation once all server items are counted, and the order matters.
    ''' ReconcileLocalRows settles local deletions and loads the local tables everything after it
    ''' reads. PruneDeletedRows applies server deletions and returns the confirmed local ones, which
    ''' DeleteRemovedServerEvents deletes on the server before BuildServerData lists what remains.
    ''' CollectOrphanedRows then writes server changes and returns the unmatched local rows for
    ''' RareContacts, and ApplyCalendarStyles runs last.
    ''' </summary>
    Private Sub CompleteSync()
        ' Returns early while any expected item is still uncounted; the counters are reset only on
        ' the path that goes ahead.
        If iProcessedCount <> iExpectedCount Then Return
        iProcessedCount = 0
        iExpectedCount = 0
        Try
            ReconcileLocalRows()
            Dim sServerRows As String
            Dim sRemoved As String = PruneDeletedRows(sServerUIDList)
            DeleteRemovedServerEvents(sRemoved)
            sServerRows = BuildServerData()
            ' The transaction covers only the database writes of CollectOrphanedRows; the steps
            ' before it write outside it.
            Class5.dbappointment_0.BeginTransaction("cloud")
            sServerRows = CollectOrphanedRows(sServerRows)
            Class5.dbappointment_0.Commit("cloud")
            ReportProgress(ResourceStrings.FormatString(45003, sCurrentServer & ResourceStrings.GetString(30111), "", ""), 5)
            If sServerRows <> "" Then
                RareContacts(sServerRows)
            End If
            ReportProgress(ResourceStrings.FormatString(45003, sCurrentServer & ResourceStrings.GetString(30111), "", ""), 6)
            ApplyCalendarStyles()
            UpdateStatusText()
        Catch ex As Exception
            ReportProgress(ex.Message, -1)
        End Try
    End Sub

    ''' <summary>
    ''' Gives rows written by CreateLocalRow the local calendar slot of the server calendar they
    ''' came from. For each server calendar with ColorIndex above 0, the UIDs in sNewUIDList whose
    ''' ServerEvent entry has that calendar as CalendarKey are gathered into a quoted IN list, and
    ''' Style is set to the slot for those rows. Calendars with ColorIndex -1 are skipped, so their
    ''' events keep their current Style.
    ''' </summary>
    Private Sub ApplyCalendarStyles()
        Dim arrUIDs() As String
        Dim iStyle As Integer
        Dim sList As String
        If sNewUIDList <> "" Then
            arrUIDs = Split(sNewUIDList, ",")
            For i As Integer = 0 To ServerData.Count - 1
                Dim oCalendar As CalendarInfo = GetHashTalbeValue(ServerData, i)
                iStyle = oCalendar.ColorIndex
                If iStyle > 0 Then
                    sList = ""
                    For j As Integer = 0 To arrUIDs.Length - 1
                        If ServerEvent.ContainsKey(arrUIDs(j)) Then
                            Dim oEvent As CalendarEventData = ServerEvent(arrUIDs(j))
                            If oEvent.CalendarKey = GetHashTalbeItem(ServerData, i) Then
                                Class5.AppendDelimited(sList, "'" & arrUIDs(j) & "'", ",", False)
                            End If
                        End If
                    Next
                    If sList = "" Then Continue For
                    Class5.dbappointment_0.Execute("update main set Style=" & iStyle & " where " & sAPPTAG & " in (" & sList & ")", True)
                End If
            Next
        End If
    End Sub

#End Region

End Class
End Namespace

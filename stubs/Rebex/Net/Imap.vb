' Stands in for Rebex.Net.Imap and its types: an IMAP client that selects, creates and deletes
' folders, lists the messages of the selected folder, sets their flags and downloads them as raw
' MIME. Messages are named by their UID as a string. MailKit's ImapClient does the work.
Imports System.Collections.ObjectModel
Imports System.IO
Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Security
Imports Rebex.Mime.Headers

Namespace Rebex.Net

    Public Enum ImapState
        Disconnected = 0
        Connected = 1
        Authenticated = 2
    End Enum

    Public Enum ImapSecurity
        Unsecure = 0
        Secure = 1
    End Enum

    ''' <summary>The ways to log in, for all three clients: the protocol's own command, or a SASL
    ''' mechanism the server offers.</summary>
    Public Enum ImapAuthentication
        ClearText = 0
        Plain = 1
        Login = 2
        CramMD5 = 3
        DigestMD5 = 4
        Ntlm = 5
    End Enum

    ''' <summary>What GetMessageList fetches. The callers pass raw values: 14 (UniqueId, Length,
    ''' Flags) and 10 (UniqueId, Flags).</summary>
    <Flags()> Public Enum ImapListFields
        UniqueId = 2
        Length = 4
        Flags = 8
        Envelope = 16
    End Enum

    ''' <summary>The names are stored with the mail (Flags.ToString()).</summary>
    <Flags()> Public Enum ImapMessageFlags
        None = 0
        Seen = 1
        Answered = 2
        Flagged = 4
        Deleted = 8
        Draft = 16
        Recent = 32
    End Enum

    ''' <summary>The program passes 0 for adding a flag (the mark-read timer).</summary>
    Public Enum ImapFlagAction
        Add = 0
        Remove = 1
    End Enum

    Public Enum ImapTransferState
        None = 0
        Downloading = 1
    End Enum

    Public Class ImapFolder
        ''' <summary>The full path, as given to SelectFolder.</summary>
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class ImapFolderCollection
        Inherits Collection(Of ImapFolder)
    End Class

    Public Class ImapMessageInfo
        Public ReadOnly Property UniqueId As String
        Public ReadOnly Property Length As Long
        Public ReadOnly Property Flags As ImapMessageFlags
        Public ReadOnly Property From As New MailAddressCollection
        Public ReadOnly Property [To] As New MailAddressCollection
        Public ReadOnly Property CC As New MailAddressCollection
        Public ReadOnly Property Subject As String = ""
        ''' <summary>When the server received the message (its internal date), local time.</summary>
        Public ReadOnly Property ReceivedDate As Date

        Friend Sub New(ByVal summary As IMessageSummary)
            If summary.UniqueId.IsValid Then UniqueId = summary.UniqueId.Id.ToString() Else UniqueId = ""
            Length = If(summary.Size, 0UI)
            Flags = CType(CInt(If(summary.Flags, MessageFlags.None) And CType(63, MessageFlags)), ImapMessageFlags)
            If summary.InternalDate.HasValue Then ReceivedDate = summary.InternalDate.Value.LocalDateTime
            If summary.Envelope IsNot Nothing Then
                From.AddRange(summary.Envelope.From)
                [To].AddRange(summary.Envelope.To)
                CC.AddRange(summary.Envelope.Cc)
                Subject = If(summary.Envelope.Subject, "")
            End If
        End Sub

        Public ReadOnly Property IsSeen As Boolean
            Get
                Return (Flags And ImapMessageFlags.Seen) <> 0
            End Get
        End Property

        Public ReadOnly Property IsAnswered As Boolean
            Get
                Return (Flags And ImapMessageFlags.Answered) <> 0
            End Get
        End Property
    End Class

    Public Class ImapMessageCollection
        Inherits Collection(Of ImapMessageInfo)
    End Class

    ''' <summary>Messages named by their UIDs.</summary>
    Public Class ImapMessageSet
        Friend ReadOnly Uids As New List(Of UniqueId)

        Public Sub Add(ByVal uniqueId As String)
            Uids.Add(MailKit.UniqueId.Parse(uniqueId))
        End Sub
    End Class

    Public Class ImapTransferProgressEventArgs
        Inherits EventArgs
        Public ReadOnly Property State As ImapTransferState
        Public ReadOnly Property BytesSinceLastEvent As Long

        Friend Sub New(ByVal state As ImapTransferState, ByVal bytesSinceLastEvent As Long)
            Me.State = state
            Me.BytesSinceLastEvent = bytesSinceLastEvent
        End Sub
    End Class

    Public Class Imap
        Private ReadOnly session As New MailSession
        Private ReadOnly client As ImapClient
        Private folder As IMailFolder

        ''' <summary>Raised while a message comes in.</summary>
        Public Event TransferProgress As EventHandler(Of ImapTransferProgressEventArgs)

        Public Sub New()
            client = New ImapClient(session)
            session.Client = client
            session.Progress = Sub(bytes) RaiseEvent TransferProgress(Me, New ImapTransferProgressEventArgs(ImapTransferState.Downloading, bytes))
        End Sub

        Public Property Proxy As Proxy
            Get
                Return session.Proxy
            End Get
            Set(ByVal value As Proxy)
                session.Proxy = value
            End Set
        End Property

        ''' <summary>Authenticated also while a folder is selected.</summary>
        Public ReadOnly Property State As ImapState
            Get
                If session.Authenticated Then Return ImapState.Authenticated
                Return If(session.Connected, ImapState.Connected, ImapState.Disconnected)
            End Get
        End Property

        Public Sub Connect(ByVal serverName As String, ByVal serverPort As Integer)
            session.Connect(serverName, serverPort, Nothing, SecureSocketOptions.None)
        End Sub

        ''' <summary>Secure: TLS from the start of the connection.</summary>
        Public Sub Connect(ByVal serverName As String, ByVal serverPort As Integer, ByVal parameters As TlsParameters, ByVal security As ImapSecurity)
            session.Connect(serverName, serverPort, parameters, If(security = ImapSecurity.Secure, SecureSocketOptions.SslOnConnect, SecureSocketOptions.None))
        End Sub

        Public Sub Login(ByVal userName As String, ByVal password As String)
            session.Login(userName, password, Nothing)
        End Sub

        Public Sub Login(ByVal userName As String, ByVal password As String, ByVal method As ImapAuthentication)
            session.Login(userName, password, method)
        End Sub

        Public Function GetSupportedAuthenticationMethods() As ImapAuthentication()
            Return session.SupportedMethods()
        End Function

        Public Sub Disconnect()
            folder = Nothing
            session.Disconnect()
        End Sub

        ''' <summary>Stops what runs, from any thread, and drops the connection.</summary>
        Public Sub Abort()
            folder = Nothing
            session.Abort()
        End Sub

        Public ReadOnly Property CurrentFolder As ImapFolder
            Get
                If folder Is Nothing OrElse Not folder.IsOpen Then Return Nothing
                Return New ImapFolder(folder.FullName)
            End Get
        End Property

        Public Sub SelectFolder(ByVal folderName As String)
            Dim opened As IMailFolder = client.GetFolder(folderName, session.Token)
            opened.Open(FolderAccess.ReadWrite, session.Token)
            folder = opened
        End Sub

        Public Sub UnselectFolder()
            If folder IsNot Nothing AndAlso folder.IsOpen Then folder.Close(False, session.Token)
            folder = Nothing
        End Sub

        ''' <summary>folderName is the full path; its parent must exist.</summary>
        Public Sub CreateFolder(ByVal folderName As String)
            Dim space As FolderNamespace = client.PersonalNamespaces(0)
            Dim cut As Integer = folderName.LastIndexOf(space.DirectorySeparator)
            Dim parent As IMailFolder = If(cut < 0, client.GetFolder(space), client.GetFolder(folderName.Substring(0, cut), session.Token))
            parent.Create(folderName.Substring(cut + 1), True, session.Token)
        End Sub

        Public Sub DeleteFolder(ByVal folderName As String)
            client.GetFolder(folderName, session.Token).Delete(session.Token)
        End Sub

        ''' <summary>Every folder of the account, by full path.</summary>
        Public Function GetFolderList() As ImapFolderCollection
            Dim list As New ImapFolderCollection
            For Each found As IMailFolder In client.GetFolders(client.PersonalNamespaces(0), False, session.Token)
                list.Add(New ImapFolder(found.FullName))
            Next
            Return list
        End Function

        ''' <summary>All messages of the selected folder, with the fields asked for.</summary>
        Public Function GetMessageList(ByVal fields As ImapListFields) As ImapMessageCollection
            Dim items As MessageSummaryItems = MessageSummaryItems.None
            If (fields And ImapListFields.UniqueId) <> 0 Then items = items Or MessageSummaryItems.UniqueId
            If (fields And ImapListFields.Length) <> 0 Then items = items Or MessageSummaryItems.Size
            If (fields And ImapListFields.Flags) <> 0 Then items = items Or MessageSummaryItems.Flags
            If (fields And ImapListFields.Envelope) <> 0 Then items = items Or MessageSummaryItems.Envelope Or MessageSummaryItems.InternalDate
            If Selected().Count = 0 Then Return New ImapMessageCollection
            Return Collect(folder.Fetch(0, -1, New FetchRequest(items), session.Token))
        End Function

        ''' <summary>The messages of the set, with all fields.</summary>
        Public Function GetMessageList(ByVal messages As ImapMessageSet) As ImapMessageCollection
            Dim items As MessageSummaryItems = MessageSummaryItems.UniqueId Or MessageSummaryItems.Size Or MessageSummaryItems.Flags Or MessageSummaryItems.Envelope Or MessageSummaryItems.InternalDate
            Return Collect(Selected().Fetch(messages.Uids, New FetchRequest(items), session.Token))
        End Function

        Public Sub SetMessageFlags(ByVal messages As ImapMessageSet, ByVal action As ImapFlagAction, ByVal flags As ImapMessageFlags)
            Dim request As New StoreFlagsRequest(If(action = ImapFlagAction.Add, StoreAction.Add, StoreAction.Remove), CType(CInt(flags), MessageFlags)) With {.Silent = True}
            Selected().Store(messages.Uids, request, session.Token)
        End Sub

        ''' <summary>Copies the messages of the set from the selected folder into another folder.</summary>
        Public Sub CopyMessage(ByVal messages As ImapMessageSet, ByVal targetFolder As String)
            Selected().CopyTo(messages.Uids, client.GetFolder(targetFolder, session.Token), session.Token)
        End Sub

        ''' <summary>Removes the messages flagged Deleted from the selected folder.</summary>
        Public Sub Purge()
            Selected().Expunge(session.Token)
        End Sub

        ''' <summary>Downloads the message with this UID from the selected folder.</summary>
        Public Sub GetMessage(ByVal uniqueId As String, ByVal output As Stream)
            session.BeginTransfer()
            Using data As Stream = Selected().GetStream(MailKit.UniqueId.Parse(uniqueId), session.Token, session)
                data.CopyTo(output)
            End Using
        End Sub

        Private Function Selected() As IMailFolder
            If folder Is Nothing Then Throw New InvalidOperationException("No folder is selected.")
            Return folder
        End Function

        Private Shared Function Collect(ByVal summaries As IList(Of IMessageSummary)) As ImapMessageCollection
            Dim list As New ImapMessageCollection
            For Each summary As IMessageSummary In summaries
                list.Add(New ImapMessageInfo(summary))
            Next
            Return list
        End Function
    End Class

End Namespace

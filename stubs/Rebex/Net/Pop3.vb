' Stands in for Rebex.Net.Pop3 and its types: a POP3 client that receives messages as raw MIME
' into the caller's stream, with Rebex's 1-based sequence numbers. MailKit's Pop3Client does the work.
Imports System.Collections.ObjectModel
Imports System.IO
Imports MailKit.Net.Pop3
Imports MailKit.Security

Namespace Rebex.Net

    Public Enum Pop3State
        Disconnected = 0
        Connected = 1
        Authenticated = 2
    End Enum

    Public Enum Pop3Security
        Unsecure = 0
        Secure = 1
    End Enum

    <Flags()> Public Enum Pop3ListFields
        UniqueId = 1
        Length = 2
    End Enum

    Public Enum Pop3TransferState
        None = 0
        Request = 1
        Response = 2
    End Enum

    Public Class Pop3MessageInfo
        Public ReadOnly Property UniqueId As String
        Public ReadOnly Property Length As Long

        Friend Sub New(ByVal uniqueId As String, ByVal length As Long)
            Me.UniqueId = uniqueId
            Me.Length = length
        End Sub
    End Class

    ''' <summary>The messages on the server; item i is message number i + 1.</summary>
    Public Class Pop3MessageCollection
        Inherits Collection(Of Pop3MessageInfo)
    End Class

    Public Class Pop3ResponseReadEventArgs
        Inherits EventArgs
        Public ReadOnly Property Response As String

        Friend Sub New(ByVal response As String)
            Me.Response = response
        End Sub
    End Class

    Public Class Pop3TransferProgressEventArgs
        Inherits EventArgs
        Public ReadOnly Property State As Pop3TransferState
        Public ReadOnly Property BytesSinceLastEvent As Long

        Friend Sub New(ByVal state As Pop3TransferState, ByVal bytesSinceLastEvent As Long)
            Me.State = state
            Me.BytesSinceLastEvent = bytesSinceLastEvent
        End Sub
    End Class

    Public Class Pop3
        Private ReadOnly session As New MailSession
        Private ReadOnly client As Pop3Client

        ''' <summary>Raised with the status line the server answers each command with.</summary>
        Public Event ResponseRead As EventHandler(Of Pop3ResponseReadEventArgs)
        ''' <summary>Raised while a message or its headers come in.</summary>
        Public Event TransferProgress As EventHandler(Of Pop3TransferProgressEventArgs)

        Public Sub New()
            client = New Pop3Client(session)
            session.Client = client
            session.FirstLineOnly = True
            session.ResponseRead = Sub(text) RaiseEvent ResponseRead(Me, New Pop3ResponseReadEventArgs(text))
            session.Progress = Sub(bytes) RaiseEvent TransferProgress(Me, New Pop3TransferProgressEventArgs(Pop3TransferState.Response, bytes))
        End Sub

        Public Property Proxy As Proxy
            Get
                Return session.Proxy
            End Get
            Set(ByVal value As Proxy)
                session.Proxy = value
            End Set
        End Property

        Public ReadOnly Property State As Pop3State
            Get
                If session.Authenticated Then Return Pop3State.Authenticated
                Return If(session.Connected, Pop3State.Connected, Pop3State.Disconnected)
            End Get
        End Property

        Public Sub Connect(ByVal serverName As String, ByVal serverPort As Integer)
            session.Connect(serverName, serverPort, Nothing, SecureSocketOptions.None)
        End Sub

        ''' <summary>Secure: TLS from the start of the connection.</summary>
        Public Sub Connect(ByVal serverName As String, ByVal serverPort As Integer, ByVal parameters As TlsParameters, ByVal security As Pop3Security)
            session.Connect(serverName, serverPort, parameters, If(security = Pop3Security.Secure, SecureSocketOptions.SslOnConnect, SecureSocketOptions.None))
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
            session.Disconnect()
        End Sub

        Public Function GetMessageList(ByVal fields As Pop3ListFields) As Pop3MessageCollection
            Dim uids As IList(Of String) = Nothing
            Dim sizes As IList(Of Integer) = Nothing
            If (fields And Pop3ListFields.UniqueId) <> 0 Then uids = client.GetMessageUids(session.Token)
            If (fields And Pop3ListFields.Length) <> 0 Then sizes = client.GetMessageSizes(session.Token)
            Dim list As New Pop3MessageCollection
            For i As Integer = 0 To client.Count - 1
                list.Add(New Pop3MessageInfo(If(uids Is Nothing, "", uids(i)), If(sizes Is Nothing, 0, sizes(i))))
            Next
            Return list
        End Function

        Public Sub GetMessage(ByVal sequenceNumber As Integer, ByVal output As Stream)
            Download(sequenceNumber, False, output)
        End Sub

        Public Sub GetMessageHeaders(ByVal sequenceNumber As Integer, ByVal output As Stream)
            Download(sequenceNumber, True, output)
        End Sub

        ''' <summary>Marks the message; the server deletes it when the session ends with Disconnect.</summary>
        Public Sub Delete(ByVal sequenceNumber As Integer)
            client.DeleteMessage(sequenceNumber - 1, session.Token)
        End Sub

        Private Sub Download(ByVal sequenceNumber As Integer, ByVal headersOnly As Boolean, ByVal output As Stream)
            session.BeginTransfer()
            Using data As Stream = client.GetStream(sequenceNumber - 1, headersOnly, session.Token, session)
                data.CopyTo(output)
            End Using
        End Sub
    End Class

End Namespace

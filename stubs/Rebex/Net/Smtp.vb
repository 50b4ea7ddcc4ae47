' Stands in for Rebex.Net.Smtp and its types: an SMTP client that sends a message given as a raw
' MIME stream, to the recipients its headers name. MailKit's SmtpClient does the work.
Imports System.IO
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports MimeKit

Namespace Rebex.Net

    ''' <summary>Secure: TLS from the start of the connection; Explicit: STARTTLS.</summary>
    Public Enum SmtpSecurity
        Unsecure = 0
        Secure = 1
        Explicit = 2
    End Enum

    Public Class SmtpResponseReadEventArgs
        Inherits EventArgs
        Public ReadOnly Property Response As String

        Friend Sub New(ByVal response As String)
            Me.Response = response
        End Sub
    End Class

    Public Class SmtpTransferProgressEventArgs
        Inherits EventArgs
        Public ReadOnly Property BytesSinceLastEvent As Long

        Friend Sub New(ByVal bytesSinceLastEvent As Long)
            Me.BytesSinceLastEvent = bytesSinceLastEvent
        End Sub
    End Class

    Public Class Smtp
        Private ReadOnly session As New MailSession
        Private ReadOnly client As SmtpClient

        ''' <summary>Raised with each line the server answers with.</summary>
        Public Event ResponseRead As EventHandler(Of SmtpResponseReadEventArgs)
        ''' <summary>Raised while a message goes out.</summary>
        Public Event TransferProgress As EventHandler(Of SmtpTransferProgressEventArgs)

        Public Sub New()
            client = New SmtpClient(session)
            session.Client = client
            session.ResponseRead = Sub(text) RaiseEvent ResponseRead(Me, New SmtpResponseReadEventArgs(text))
            session.Progress = Sub(bytes) RaiseEvent TransferProgress(Me, New SmtpTransferProgressEventArgs(bytes))
        End Sub

        Public Property Proxy As Proxy
            Get
                Return session.Proxy
            End Get
            Set(ByVal value As Proxy)
                session.Proxy = value
            End Set
        End Property

        Public Sub Connect(ByVal serverName As String, ByVal serverPort As Integer)
            session.Connect(serverName, serverPort, Nothing, SecureSocketOptions.None)
        End Sub

        Public Sub Connect(ByVal serverName As String, ByVal serverPort As Integer, ByVal parameters As TlsParameters, ByVal security As SmtpSecurity)
            Dim options As SecureSocketOptions = SecureSocketOptions.None
            If security = SmtpSecurity.Secure Then options = SecureSocketOptions.SslOnConnect
            If security = SmtpSecurity.Explicit Then options = SecureSocketOptions.StartTls
            session.Connect(serverName, serverPort, parameters, options)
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

        ''' <summary>Sends the message in the stream; the sender and the recipients (To, Cc, Bcc)
        ''' come from its headers, and Bcc is not sent on.</summary>
        Public Sub Send(ByVal message As Stream)
            Dim mail As MimeMessage = MimeMessage.Load(message, session.Token)
            session.BeginTransfer()
            client.Send(mail, session.Token, session)
        End Sub
    End Class

End Namespace

' Stands in for the connection handling that Rebex's Pop3, Imap and Smtp clients share: connect
' (plain or TLS, through a proxy, with the caller's certificate verifier), log in, abort,
' disconnect, the server's response lines and the transfer progress. A MailKit client does the work.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports MailKit
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports Rebex.Security.Certificates

Namespace Rebex.Net

    Friend NotInheritable Class MailSession
        Implements IProtocolLogger, ITransferProgress

        Friend Client As MailService
        Friend Proxy As Proxy
        ' Called with each response line of the server; with FirstLineOnly only with the first line
        ' after each command, so POP3 message data is not taken for responses.
        Friend ResponseRead As Action(Of String)
        Friend FirstLineOnly As Boolean
        ' Called with the bytes moved since the last call, while a message is transferred.
        Friend Progress As Action(Of Long)

        Private cancel As New CancellationTokenSource
        Private mechanisms As New List(Of String)
        Private ReadOnly pending As New MemoryStream
        Private awaiting As Boolean
        Private reported As Long

        Friend ReadOnly Property Token As CancellationToken
            Get
                Return cancel.Token
            End Get
        End Property

        Friend ReadOnly Property Connected As Boolean
            Get
                Return Client.IsConnected
            End Get
        End Property

        Friend ReadOnly Property Authenticated As Boolean
            Get
                Return Client.IsConnected AndAlso Client.IsAuthenticated
            End Get
        End Property

        ''' <summary>The server's certificate goes to the verifier of the TLS parameters, which
        ''' gets the host name as the name the certificate must carry.</summary>
        Friend Sub Connect(ByVal host As String, ByVal port As Integer, ByVal parameters As TlsParameters, ByVal options As SecureSocketOptions)
            Client.ProxyClient = If(Proxy Is Nothing, Nothing, Proxy.ToProxyClient())
            If parameters Is Nothing OrElse parameters.CertificateVerifier Is Nothing Then
                Client.ServerCertificateValidationCallback = Nothing
            Else
                Dim verifier As ICertificateVerifier = parameters.CertificateVerifier
                Client.ServerCertificateValidationCallback = _
                    Function(sender, certificate, chain, errors) verifier.Verify(New TlsSocket, host, New CertificateChain(certificate, chain)) = TlsCertificateAcceptance.Accept
            End If
            Client.Connect(host, port, options, Token)
            mechanisms = New List(Of String)(Client.AuthenticationMechanisms)
        End Sub

        ''' <summary>Without a method every method the server offers may be used; with one, only
        ''' that one (ClearText: the protocol's own USER/PASS or LOGIN command).</summary>
        Friend Sub Login(ByVal userName As String, ByVal password As String, ByVal method As ImapAuthentication?)
            Client.AuthenticationMechanisms.Clear()
            For Each name As String In mechanisms
                If Not method.HasValue OrElse name = MechanismName(method.Value) Then Client.AuthenticationMechanisms.Add(name)
            Next
            Client.Authenticate(userName, password, Token)
        End Sub

        Friend Function SupportedMethods() As ImapAuthentication()
            Dim methods As New List(Of ImapAuthentication)
            If Not TypeOf Client Is SmtpClient Then methods.Add(ImapAuthentication.ClearText)
            For Each method As ImapAuthentication In [Enum].GetValues(GetType(ImapAuthentication))
                If mechanisms.Contains(MechanismName(method)) Then methods.Add(method)
            Next
            Return methods.ToArray()
        End Function

        Private Shared Function MechanismName(ByVal method As ImapAuthentication) As String
            Select Case method
                Case ImapAuthentication.Plain : Return "PLAIN"
                Case ImapAuthentication.Login : Return "LOGIN"
                Case ImapAuthentication.CramMD5 : Return "CRAM-MD5"
                Case ImapAuthentication.DigestMD5 : Return "DIGEST-MD5"
                Case ImapAuthentication.Ntlm : Return "NTLM"
            End Select
            Return ""
        End Function

        ''' <summary>Says goodbye to the server (a POP3 server then deletes the messages marked for
        ''' deletion); nothing to do when not connected.</summary>
        Friend Sub Disconnect()
            If Client.IsConnected Then Client.Disconnect(True, Token)
        End Sub

        ''' <summary>Cancels what runs and drops the connection at once.</summary>
        Friend Sub Abort()
            Dim running As CancellationTokenSource = cancel
            cancel = New CancellationTokenSource
            running.Cancel()
            Try
                If Client.IsConnected Then Client.Disconnect(False)
            Catch ex As Exception
            End Try
        End Sub

        Friend Sub BeginTransfer()
            reported = 0
        End Sub

        Private Sub Report(ByVal bytesTransferred As Long, ByVal totalSize As Long) Implements ITransferProgress.Report
            Report(bytesTransferred)
        End Sub

        Private Sub Report(ByVal bytesTransferred As Long) Implements ITransferProgress.Report
            Dim since As Long = bytesTransferred - reported
            reported = bytesTransferred
            If Progress IsNot Nothing AndAlso since <> 0 Then Progress(since)
        End Sub

        Private Property AuthenticationSecretDetector As IAuthenticationSecretDetector Implements IProtocolLogger.AuthenticationSecretDetector

        Private Sub LogConnect(ByVal uri As Uri) Implements IProtocolLogger.LogConnect
            pending.SetLength(0)
            awaiting = True
        End Sub

        Private Sub LogClient(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) Implements IProtocolLogger.LogClient
            awaiting = True
        End Sub

        Private Sub LogServer(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) Implements IProtocolLogger.LogServer
            If ResponseRead Is Nothing Then Return
            For i As Integer = offset To offset + count - 1
                If buffer(i) = 10 Then
                    If awaiting OrElse Not FirstLineOnly Then
                        ResponseRead(Encoding.UTF8.GetString(pending.ToArray()).TrimEnd(ChrW(13)))
                    End If
                    pending.SetLength(0)
                    awaiting = False
                ElseIf awaiting OrElse Not FirstLineOnly Then
                    pending.WriteByte(buffer(i))
                End If
            Next
        End Sub

        Private Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace

' Stands in for Rebex.Net's TLS settings and the certificate verifier hook: the verifier that the
' caller sets is asked about each server certificate during the handshake (see MailSession).
Imports Rebex.Security.Certificates

Namespace Rebex.Net

    ''' <summary>Any lets the runtime offer every TLS version it has (Mono: up to TLS 1.2).</summary>
    Public Enum TlsVersion
        Any = 0
    End Enum

    ''' <summary>All lets the runtime offer every cipher suite it has.</summary>
    Public Enum TlsCipherSuite
        All = 0
    End Enum

    Public Enum TlsCertificateAcceptance
        Accept = 0
        Expired = 1
        Revoked = 2
        UnknownAuthority = 3
        Other = 4
        Bad = 5
    End Enum

    Public Class TlsParameters
        Public Property Version As TlsVersion
        Public Property AllowedSuites As TlsCipherSuite
        Public Property CertificateVerifier As ICertificateVerifier
    End Class

    ''' <summary>The connection whose certificate is verified.</summary>
    Public Class TlsSocket
    End Class

    Public Interface ICertificateVerifier
        Function Verify(ByVal socket As TlsSocket, ByVal commonName As String, ByVal certificateChain As CertificateChain) As TlsCertificateAcceptance
    End Interface

End Namespace

' Stands in for Rebex.Security.Certificates: the certificate chain a mail server shows during the
' TLS handshake, its validation against the trusted roots and the host name, and the store of
' trusted roots. The runtime's X509 classes do the work (BouncyCastle reads the host names).
Imports System.Net
Imports System.Security.Cryptography.X509Certificates

Namespace Rebex.Security.Certificates

    Public Enum ValidationOptions
        None = 0
    End Enum

    <Flags()> Public Enum ValidationStatus
        TimeNotValid = 1
        Revoked = 2
        UnknownCA = 4
        RootNotTrusted = 8
        IncompleteChain = 16
        Malformed = 32
        CnNotMatch = 64
        UnknownError = 128
    End Enum

    Public Enum CertificateStoreName
        Root = 0
    End Enum

    Public Class ValidationResult
        Public ReadOnly Property Status As ValidationStatus
        ''' <summary>The chain problems (X509ChainStatusFlags) that no status names.</summary>
        Public ReadOnly Property ErrorCode As Integer

        Friend Sub New(ByVal status As ValidationStatus, ByVal errorCode As Integer)
            Me.Status = status
            Me.ErrorCode = errorCode
        End Sub

        Public ReadOnly Property Valid As Boolean
            Get
                Return Status = 0
            End Get
        End Property
    End Class

    Public Class Certificate
        Friend ReadOnly X509 As X509Certificate2

        Friend Sub New(ByVal x509 As X509Certificate2)
            Me.X509 = x509
        End Sub

        Public Function GetCertHash() As Byte()
            Return X509.GetCertHash()
        End Function

        Public Function GetCommonName() As String
            Return X509.GetNameInfo(X509NameType.SimpleName, False)
        End Function

        Public Function GetSubjectName() As String
            Return X509.Subject
        End Function

        Public Function GetIssuerName() As String
            Return X509.Issuer
        End Function

        Public Function GetEffectiveDate() As Date
            Return X509.NotBefore
        End Function

        Public Function GetExpirationDate() As Date
            Return X509.NotAfter
        End Function
    End Class

    ''' <summary>The server's certificate and the issuers it sent, built into a chain up to a
    ''' root where one is found. Revocation lists are not fetched.</summary>
    Public Class CertificateChain
        Private ReadOnly chain As New X509Chain

        Friend Sub New(ByVal certificate As X509Certificate, ByVal presented As X509Chain)
            LeafCertificate = New Certificate(New X509Certificate2(certificate))
            chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck
            If presented IsNot Nothing Then
                For Each element As X509ChainElement In presented.ChainElements
                    chain.ChainPolicy.ExtraStore.Add(element.Certificate)
                Next
            End If
            chain.Build(LeafCertificate.X509)
            Dim last As X509Certificate2 = chain.ChainElements(chain.ChainElements.Count - 1).Certificate
            If last.SubjectName.RawData.SequenceEqual(last.IssuerName.RawData) Then RootCertificate = New Certificate(last)
        End Sub

        Public ReadOnly Property LeafCertificate As Certificate
        ''' <summary>The self-signed end of the chain, or Nothing when the chain stops short of one.</summary>
        Public ReadOnly Property RootCertificate As Certificate

        Public Function Validate(ByVal commonName As String, ByVal options As ValidationOptions) As ValidationResult
            Dim status As ValidationStatus = 0
            Dim other As X509ChainStatusFlags = X509ChainStatusFlags.NoError
            For Each found As X509ChainStatus In chain.ChainStatus
                Select Case found.Status
                    Case X509ChainStatusFlags.NotTimeValid, X509ChainStatusFlags.NotTimeNested
                        status = status Or ValidationStatus.TimeNotValid
                    Case X509ChainStatusFlags.Revoked
                        status = status Or ValidationStatus.Revoked
                    Case X509ChainStatusFlags.UntrustedRoot
                        status = status Or ValidationStatus.RootNotTrusted
                    Case X509ChainStatusFlags.PartialChain
                        ' Not even the issuer of the server's certificate is known.
                        status = status Or If(chain.ChainElements.Count = 1, ValidationStatus.UnknownCA, ValidationStatus.IncompleteChain)
                    Case X509ChainStatusFlags.NotSignatureValid, X509ChainStatusFlags.Cyclic, X509ChainStatusFlags.InvalidExtension,
                         X509ChainStatusFlags.InvalidBasicConstraints, X509ChainStatusFlags.InvalidNameConstraints,
                         X509ChainStatusFlags.InvalidPolicyConstraints, X509ChainStatusFlags.NotValidForUsage
                        status = status Or ValidationStatus.Malformed
                    Case Else
                        other = other Or found.Status
                End Select
            Next
            If other <> X509ChainStatusFlags.NoError Then status = status Or ValidationStatus.UnknownError
            If Not NameMatches(commonName) Then status = status Or ValidationStatus.CnNotMatch
            Return New ValidationResult(status, CInt(other))
        End Function

        ''' <summary>The host name against the certificate's DNS and IP names, or its common name
        ''' when it has none; a "*." name stands for one label.</summary>
        Private Function NameMatches(ByVal host As String) As Boolean
            Dim names As New List(Of String)
            Dim parsed = New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(LeafCertificate.X509.RawData)
            Dim alternatives = parsed.GetSubjectAlternativeNames()
            If alternatives IsNot Nothing Then
                For Each entry As IList(Of Object) In alternatives
                    If CInt(entry(0)) = 2 OrElse CInt(entry(0)) = 7 Then names.Add(CStr(entry(1)))
                Next
            End If
            If names.Count = 0 Then names.Add(LeafCertificate.GetCommonName())
            For Each name As String In names
                Dim address As IPAddress = Nothing
                If IPAddress.TryParse(host, address) Then
                    If IPAddress.TryParse(name, Nothing) AndAlso IPAddress.Parse(name).Equals(address) Then Return True
                ElseIf String.Equals(name, host, StringComparison.OrdinalIgnoreCase) Then
                    Return True
                ElseIf name.StartsWith("*.") AndAlso host.IndexOf("."c) > 0 AndAlso
                       String.Equals(name.Substring(1), host.Substring(host.IndexOf("."c)), StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    ''' <summary>A store of the current user's certificates.</summary>
    Public Class CertificateStore
        Public Sub New(ByVal name As CertificateStoreName)
        End Sub

        ''' <summary>Root: the trusted roots.</summary>
        Public Sub AddCertificate(ByVal certificate As Certificate)
            Dim store As New X509Store(StoreName.Root, StoreLocation.CurrentUser)
            store.Open(OpenFlags.ReadWrite)
            store.Add(certificate.X509)
            store.Close()
        End Sub
    End Class

End Namespace

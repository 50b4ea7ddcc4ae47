' Decides whether a TLS connection may go on with the server's certificate chain. Verify first
' re-runs itself on the Owner window's thread, then validates the chain against the expected
' common name and accepts a valid chain at once. For an invalid chain it builds one message line
' per failed check and accepts a leaf hash already stored or already marked "always". Otherwise it
' asks through CertificateDialog, whose answers may store the hash, install the root or accept. A
' chain not accepted maps its failures to a rejection code.
Imports System.Text
Imports Rebex.Security.Certificates
Imports Rebex.Net

Namespace WinPIM
Friend Class CertificateVerifier
    Implements ICertificateVerifier

    ''' <summary>
    ''' Shared by every instance for the life of the process, keyed by the hash string; hashes put
    ''' here skip the dialog on later calls.
    ''' </summary>
    Private Shared ReadOnly SeenCertificatesh As New Hashtable()

    ''' <summary>The window whose thread asks the question: Rebex calls Verify on the thread that
    ''' connects, where no window can be answered.</summary>
    Friend Owner As Control

    Public Function Verify(ByVal socket As TlsSocket, ByVal commonName As String, _
    ByVal certificateChain As CertificateChain) As TlsCertificateAcceptance _
    Implements ICertificateVerifier.Verify

        ' Invoke blocks the connecting thread until the re-entered call returns on the window
        ' thread; with no Owner the dialog runs on the calling thread.
        If Owner IsNot Nothing AndAlso Owner.InvokeRequired Then
            Return CType(Owner.Invoke(New Func(Of TlsSocket, String, CertificateChain, TlsCertificateAcceptance)(AddressOf Verify), socket, commonName, certificateChain), TlsCertificateAcceptance)
        End If

        Dim result As ValidationResult = certificateChain.Validate(commonName, ValidationOptions.None)

        If Not result.Valid Then
            Dim sb As StringBuilder
            Dim status As ValidationStatus = result.Status
            ' Each enum value is tested as a flag, and every set flag adds one line in enum order;
            ' for example, TimeNotValid plus CnNotMatch gives two lines.
            Dim statuses As ValidationStatus() = DirectCast(System.Enum.GetValues(GetType(ValidationStatus)), ValidationStatus())
            ' Passed to the dialog; the same root test below picks between storing the hash and
            ' installing the root.
            Dim no_root As Boolean = (certificateChain.RootCertificate Is Nothing)
            sb = New StringBuilder()
            For i As Integer = 0 To statuses.Length - 1
                If (status And statuses(i)) <> 0 Then
                    status = status Xor statuses(i)
                    Dim message As String

                    Select Case (statuses(i))
                        Case ValidationStatus.TimeNotValid
                            message = "Server certificate has expired or is not valid yet."
                            Exit Select

                        Case ValidationStatus.Revoked
                            message = "Server certificate has been revoked."
                            Exit Select

                        Case ValidationStatus.UnknownCA
                            message = "Server certificate was issued by an unknown authority."
                            Exit Select

                        Case ValidationStatus.RootNotTrusted
                            message = "Server certificate was issued by an untrusted authority."
                            If (certificateChain.RootCertificate IsNot Nothing) Then
                                no_root = False
                            End If
                            Exit Select
                        Case ValidationStatus.IncompleteChain
                            message = "Server certificate does not chain up to a trusted root authority."
                            Exit Select

                        Case ValidationStatus.Malformed
                            message = "Server certificate is malformed."
                            Exit Select

                        Case ValidationStatus.CnNotMatch
                            message = "Server hostname does not match the certificate."
                            Exit Select

                        Case ValidationStatus.UnknownError
                            ' UnknownError has no text of its own, so the library's error code is
                            ' shown in hexadecimal.
                            message = String.Format("Error {0:x} encountered while validating server's certificate.", result.ErrorCode)
                            Exit Select

                        Case Else
                            message = statuses(i).ToString()
                            Exit Select
                    End Select

                    sb.AppendFormat("{0}" & vbCrLf, message)
                End If
            Next

            Dim user_certificate As Certificate = certificateChain.LeafCertificate
            ' BitConverter gives hyphen-separated hex pairs; this string is the key for both the
            ' stored list and the shared table.
            Dim certHash As String = BitConverter.ToString(user_certificate.GetCertHash())

            Dim sValidCert As String = Class5.smethod_86("Setting", "Trusted", "")
            ' A case-insensitive substring search over the whole stored string.
            If (InStr(sValidCert, certHash, CompareMethod.Text) > 0) Then
                'certificate is valid
                Return TlsCertificateAcceptance.Accept
            End If

            If Not SeenCertificatesh.Contains(certHash) Then
                Using certDialog As CertificateDialog = New CertificateDialog()
                ' The dialog reads the fields below when it is shown (a form shown and hidden
                ' before ShowDialog stays disabled under Mono).
                certDialog.sMessageText = sb.ToString()
                certDialog.sCommon = user_certificate.GetCommonName()
                certDialog.sSubject = user_certificate.GetSubjectName()
                certDialog.sSigner = user_certificate.GetIssuerName()
                certDialog.bNoRoot = no_root
                certDialog.sFrom = user_certificate.GetEffectiveDate().ToString()
                certDialog.sUntil = user_certificate.GetExpirationDate().ToString()
                certDialog.ShowDialog()
                If certDialog.bOKClick Then
                    ' Without a root, accepting appends the leaf hash to the comma-separated
                    ' string and writes it back, so the check above passes next time; with a root,
                    ' the root goes into the Root store instead. Neither branch returns Accept
                    ' here.
                    If certificateChain.RootCertificate Is Nothing Then
                        'если сервер шлет сертификат без корневого сертификата(главный), то добавляем его в список доверянных
                        If InStr(sValidCert, certHash, CompareMethod.Text) = 0 Then
                            Dim sSubValue As String = certHash
                            Dim sDelim As String = ","
                            Class5.AppendDelimited(sValidCert, sSubValue, sDelim, False)
                            Class5.smethod_87("Setting", "Trusted", sValidCert)
                        End If
                    Else
                        Dim ttt As New CertificateStore(CertificateStoreName.Root)
                        ttt.AddCertificate(certificateChain.RootCertificate)
                    End If
                End If
                ' Only "always" accepts this connection; otherwise, even after OK, a rejection
                ' code below is returned.
                If certDialog.bAlways Then
                    'add always
                    SeenCertificatesh.Add(certHash, user_certificate)
                    Return TlsCertificateAcceptance.Accept
                End If
                End Using
            Else
                Return TlsCertificateAcceptance.Accept
            End If

            ' First match wins: expiry, revocation, any authority or chain problem, malformed or
            ' unknown error; anything else, such as a hostname mismatch alone, gives Bad.
            If (result.Status And ValidationStatus.TimeNotValid) <> 0 Then
                Return TlsCertificateAcceptance.Expired
            End If
            If (result.Status And ValidationStatus.Revoked) <> 0 Then
                Return TlsCertificateAcceptance.Revoked
            End If
            If (result.Status And (ValidationStatus.UnknownCA Or ValidationStatus.RootNotTrusted Or ValidationStatus.IncompleteChain)) <> 0 Then
                Return TlsCertificateAcceptance.UnknownAuthority
            End If
            If (result.Status And (ValidationStatus.Malformed Or ValidationStatus.UnknownError)) <> 0 Then
                Return TlsCertificateAcceptance.Other
            End If
            Return TlsCertificateAcceptance.Bad

        End If

        Return TlsCertificateAcceptance.Accept
    End Function

End Class
End Namespace

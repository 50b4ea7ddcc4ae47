' Stands in for Rebex.Mime.Headers.MailAddressCollection: the From, To and CC addresses of a
' message listed by the IMAP stand-in, taken from MimeKit's address lists.
Imports System.Collections.ObjectModel
Imports MimeKit

Namespace Rebex.Mime.Headers

    Public Class MailAddress
        Private ReadOnly address As InternetAddress

        Friend Sub New(ByVal address As InternetAddress)
            Me.address = address
        End Sub

        ''' <summary>The address as written in a header, such as John Smith &lt;john@example.com&gt;;
        ''' the name is quoted only when it holds a character that would split an address list.</summary>
        Public Overrides Function ToString() As String
            Dim mailbox As MailboxAddress = TryCast(address, MailboxAddress)
            If mailbox Is Nothing OrElse String.IsNullOrEmpty(mailbox.Name) OrElse mailbox.Name.IndexOfAny(",;<>""".ToCharArray()) >= 0 Then
                Return address.ToString()
            End If
            Return mailbox.Name & " <" & mailbox.Address & ">"
        End Function
    End Class

    Public Class MailAddressCollection
        Inherits Collection(Of MailAddress)

        Friend Sub AddRange(ByVal addresses As InternetAddressList)
            For Each address As InternetAddress In addresses
                Add(New MailAddress(address))
            Next
        End Sub
    End Class

End Namespace

' Stand-ins for the fax programs reached by CreateObject: the Windows fax service's
' "FaxComEx.FaxDocument" and WinFax's "WinFax.SDKSend" (the main window probes both for the fax
' job; the fax window sends a document, a cover page, a subject and a note to a number). There is
' no fax line here: each records the fax it was asked to send in its Sent list.
Imports System.Runtime.InteropServices

Namespace FaxComEx

    <ProgId("FaxComEx.FaxDocument")>
    Public Class FaxDocument

        Public Shared ReadOnly Sent As New List(Of FaxDocument)

        ' The file to fax.
        Public Property Body As String
        Public Property DocumentName As String
        Public Property CoverPage As String
        Public Property Subject As String
        Public Property Note As String
        Public ReadOnly Property Recipients As New FaxRecipients

        ' Returns the job ids, one a recipient.
        Public Function Submit(ByVal bstrFaxServerName As String) As Object
            Sent.Add(Me)
            Dim jobs(Recipients.Count - 1) As String
            For i = 0 To jobs.Length - 1
                jobs(i) = CStr(Sent.Count) & "." & CStr(i + 1)
            Next
            Return jobs
        End Function

    End Class

    Public Class FaxRecipients

        Friend ReadOnly List As New List(Of FaxRecipient)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal lIndex As Integer) As FaxRecipient
            Get
                Return List(lIndex - 1)
            End Get
        End Property

        Public Function Add(ByVal bstrFaxNumber As String, Optional ByVal bstrRecipientName As String = "") As FaxRecipient
            Dim recipient As New FaxRecipient With {.FaxNumber = bstrFaxNumber, .Name = bstrRecipientName}
            List.Add(recipient)
            Return recipient
        End Function

    End Class

    Public Class FaxRecipient

        Public Property FaxNumber As String
        Public Property Name As String

    End Class

End Namespace

Namespace WinFax

    <ProgId("WinFax.SDKSend")>
    Public Class SDKSend

        Public Shared ReadOnly Sent As New List(Of SDKSend)

        Public Property Number As String
        Public Property [To] As String
        Public Property Subject As String
        Public ReadOnly Property Attachments As New List(Of String)

        Public Sub SetNumber(ByVal number As String)
            Me.Number = number
        End Sub

        Public Sub SetTo(ByVal name As String)
            [To] = name
        End Sub

        Public Sub SetSubject(ByVal subject As String)
            Me.Subject = subject
        End Sub

        Public Sub AddAttachmentFile(ByVal file As String)
            Attachments.Add(file)
        End Sub

        Public Sub Send(Optional ByVal showSendScreen As Integer = 0)
            Sent.Add(Me)
        End Sub

    End Class

End Namespace

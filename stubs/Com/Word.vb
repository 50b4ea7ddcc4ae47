' Stand-in for Microsoft Word, reached by CreateObject("Word.Application") (the probe for Word in
' the main window's background check, and the mail-merge templates, *.dot, that are made or opened
' in Word). There is no Word here: a plain host that keeps the list of documents it was asked to
' make or open (one list, as the one Word left open on the desktop), so the code can run.
Imports System.Runtime.InteropServices

Namespace Word

    <ProgId("Word.Application")>
    Public Class Application

        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents

        Public Sub Quit()
            Documents.List.Clear()
        End Sub

    End Class

    Public Class Documents

        Friend Shared ReadOnly List As New List(Of Document)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ' A new document, made from a template when one is named.
        Public Function Add(Optional ByVal Template As Object = Nothing) As Document
            Dim made As New Document With {.FullName = "Document" & (List.Count + 1), .Template = CStr(Template)}
            List.Add(made)
            Return made
        End Function

        Public Function Open(ByVal FileName As Object) As Document
            Dim opened As New Document With {.FullName = CStr(FileName)}
            List.Add(opened)
            Return opened
        End Function

    End Class

    Public Class Document

        Public Property FullName As String
        Public Property Template As String

    End Class

End Namespace

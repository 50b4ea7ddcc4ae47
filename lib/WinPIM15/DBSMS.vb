Namespace WinPIM15
    ''' <summary>sms.wpx: short messages in the folders of MailFolder (rows with Type=9).</summary>
    Partial Public Class DBSMS
        Inherits DBDirect

        Public Enum MailFolder
            Inbox = 0
            Outbox = 1
            Sent = 2
            Inner = 3
            Templet = 4
        End Enum

        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "Number Message MessageTime:D Status:I UnRead:I Parent:I Type:I UID CREATETIME:D MODIFYTIME:D DeletedTime:D"
            End Get
        End Property

        Protected Friend Overrides ReadOnly Property DataFile As String
            Get
                Return "sms.wpx"
            End Get
        End Property

        Protected Overrides Sub CreateDefaults()
            For Each folder As MailFolder In [Enum].GetValues(GetType(MailFolder))
                GetMailFolderPointer(folder)
            Next
        End Sub

        ''' <summary>The ROWID of a standard folder (a row with Type 9 and UID "folder:name"), made when missing.</summary>
        Public Function GetMailFolderPointer(ByVal folder As MailFolder) As Integer
            Return StandardFolder(folder, folder.ToString(), "Number")
        End Function
    End Class
End Namespace

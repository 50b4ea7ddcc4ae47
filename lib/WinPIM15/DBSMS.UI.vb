Namespace WinPIM15
    ''' <summary>The window of a short message: drafts and templates are saved, a sent message goes to the web SMS service, and waits in the outbox when it does not answer.</summary>
    Partial Public Class DBSMS
        Private Function MessageWindow(ByVal id As Integer) As ItemWindow
            Dim w As New ItemWindow(Me, id, 10452)
            Dim page As TableLayoutPanel = w.Page(30100)
            w.AddField(page, 1)
            w.AddField(page, 2, "M"c)
            AddHandler w.Saving, Sub() w.Value(3) = Now
            w.AddButton(30421, Sub()
                                   w.Value(6) = GetMailFolderPointer(MailFolder.Outbox)
                                   w.Value(4) = 0
                                   w.Save()
                                   ' The web SMS service sends it; a message it answers for goes to Sent with its status (1 sent, 2 failed).
                                   Dim status As String = Split(DoMethod("send", "uid" & ChrW(1) & w.Value(8) & ChrW(0) & "numbers" & ChrW(1) & w.Value(1) & ChrW(0) & "text" & ChrW(1) & w.Value(2)) & ",", ",")(1)
                                   If status <> "" Then
                                       w.Value(6) = GetMailFolderPointer(MailFolder.Sent)
                                       w.Value(4) = CInt(Val(status))
                                       w.Save()
                                   End If
                                   w.Close()
                               End Sub)
            Return w
        End Function

        ''' <summary>Opens the window of a new message to the numbers (a comma list): a template when asked, else a draft until it is sent.</summary>
        Public Function NewSMS(ByVal numbers As String, ByVal template As Boolean) As ItemWindow
            Dim w As ItemWindow = MessageWindow(0)
            w.Value(6) = GetMailFolderPointer(If(template, MailFolder.Templet, MailFolder.Inner))
            w.Value(1) = numbers & ""
            w.Show()
            Return w
        End Function

        Public Function Show(ByVal id As Integer) As ItemWindow
            Dim w As ItemWindow = OpenWindow(id)
            If w IsNot Nothing Then Return w
            w = MessageWindow(id)
            w.Show()
            Return w
        End Function
    End Class
End Namespace

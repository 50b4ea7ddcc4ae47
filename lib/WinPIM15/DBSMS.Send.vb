Imports System.Net

Namespace WinPIM15
    Partial Public Class DBSMS

        ''' <summary>
        ''' Asks the web SMS service (its address in the user's setting Setting\Sms_Net_Server, the
        ''' web account Sync_Net_User and Sync_Net_PWD) to do a method with data; returns its
        ''' answer, "" when there is none (no address or account, no service, an error). Data and
        ''' answer are sections joined by Chr(0), each a name and entries joined by Chr(1):
        ''' "query" asks for "data=balance", "newmsg", "send_status" (of the UIDs given) and
        ''' "templet_status" and is answered with "balance" (messages left), "newmsg" (entries
        ''' "number#@#text#@#time"), "send_status" and "templet_status" (entries "uid,status": 1
        ''' sent or kept, 2 failed); "send" gives "uid", "numbers" (comma list) and "text" of a
        ''' message and is answered with its "send_status"; "templet" keeps a template ("uid",
        ''' "text") and is answered with its "templet_status".
        ''' </summary>
        Public Function DoMethod(ByVal method As String, ByVal data As String) As String
            Dim server As String = Common.UserSetting("Setting", "Sms_Net_Server", "")
            Dim user As String = Common.UserSetting("Setting", "Sync_Net_User", "")
            If server = "" Or user = "" Then Return ""
            Dim password As String = cSyncNet.DecodePassword(Common.UserSetting("Setting", "Sync_Net_PWD", ""))
            Try
                Using client As New WebClient
                    client.Encoding = Text.Encoding.UTF8
                    client.QueryString("user") = user
                    client.QueryString("password") = password
                    Return client.UploadString(server.TrimEnd("/"c) & "/" & Uri.EscapeDataString(method), If(data, ""))
                End Using
            Catch
                Return ""
            End Try
        End Function
    End Class
End Namespace

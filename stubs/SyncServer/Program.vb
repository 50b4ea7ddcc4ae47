' Stand-in for the vendor's web sync service, which cannot be had. The web sync of the program
' (cSyncNet in lib/WinPIM15) posts to <address>/sync:
'   <sync user password kind since><item uid changed folder><f n="column">value</f>...</item></sync>
' This program keeps every account (made by its first request), and per account the items of
' each kind with the revision at which it got them, in one XML file. A posted item is kept when it
' is new or changed later than the kept one. The answer is <sync rev> with the items of that kind
' that came in after revision "since" from other requests; a wrong password gets HTTP 403 and
' <error>.
' Start: SyncServer <address> <store file>, for example
'   mono SyncServer.exe http://127.0.0.1:8786/ /var/tmp/winpim-sync.xml
' and set the program's web sync options to the same address.
Imports System.Net
Imports System.Xml.Linq

Module Program
    Private store As XElement
    Private storeFile As String
    Private ReadOnly storeLock As New Object

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SyncServer <address such as http://127.0.0.1:8786/> <store file>")
            Return 1
        End If
        storeFile = args(1)
        store = If(IO.File.Exists(storeFile), XElement.Load(storeFile), New XElement("store"))
        Dim listener As New HttpListener
        listener.Prefixes.Add(If(args(0).EndsWith("/"), args(0), args(0) & "/"))
        listener.Start()
        Console.WriteLine("SyncServer listening on " & args(0))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Dim request As String
                Using reader As New IO.StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                    request = reader.ReadToEnd()
                End Using
                Dim status As Integer = 200
                Dim answer As XElement
                If context.Request.HttpMethod <> "POST" OrElse Not context.Request.Url.AbsolutePath.EndsWith("/sync") Then
                    status = 404
                    answer = New XElement("error", "POST /sync")
                Else
                    SyncLock storeLock
                        answer = Exchange(XElement.Parse(request), status)
                        store.Save(storeFile)
                    End SyncLock
                End If
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(answer.ToString())
                context.Response.StatusCode = status
                context.Response.ContentType = "text/xml; charset=utf-8"
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Catch ex As Exception
                context.Response.StatusCode = 400
            End Try
            context.Response.Close()
        Loop
    End Function

    ' Keeps the posted items and answers with those that came from elsewhere since the client's
    ' revision.
    Private Function Exchange(ByVal request As XElement, ByRef status As Integer) As XElement
        Dim account As XElement = store.Elements("account").FirstOrDefault(Function(a) a.@user = request.@user)
        If account Is Nothing Then
            account = New XElement("account", New XAttribute("user", request.@user), New XAttribute("password", request.@password), New XAttribute("rev", 0))
            store.Add(account)
        ElseIf account.@password <> request.@password Then
            status = 403
            Return New XElement("error", "wrong user or password")
        End If
        Dim kind As String = request.@kind
        Dim since As Long = CLng(Val(request.@since))
        Dim posted As New HashSet(Of String)
        For Each item As XElement In request.Elements("item")
            Dim kept As XElement = account.Elements("item").FirstOrDefault(Function(i) i.@kind = kind AndAlso i.@uid = item.@uid)
            If kept IsNot Nothing AndAlso String.CompareOrdinal(kept.@changed, item.@changed) >= 0 Then Continue For
            If kept IsNot Nothing Then kept.Remove()
            Dim revision As Long = CLng(account.@rev) + 1
            account.SetAttributeValue("rev", revision)
            item.SetAttributeValue("kind", kind)
            item.SetAttributeValue("rev", revision)
            account.Add(item)
            posted.Add(item.@uid)
        Next
        Dim answer As New XElement("sync", New XAttribute("rev", account.@rev))
        For Each item As XElement In account.Elements("item")
            If item.@kind = kind AndAlso CLng(item.@rev) > since AndAlso Not posted.Contains(item.@uid) Then answer.Add(item)
        Next
        Return answer
    End Function
End Module

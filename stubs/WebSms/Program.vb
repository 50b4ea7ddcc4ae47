' Stand-in for the vendor's web SMS service (the SMS broadcast of its web edition), which cannot
' be had. The program (DBSMS.DoMethod in lib/WinPIM15) posts to <address>/<method>?user=&password=
' a body of sections joined by Chr(0), each a name and entries joined by Chr(1):
'   query   "data=balance", "newmsg", "send_status" uids, "templet_status" uids
'           -> "balance" n, "newmsg" "number#@#text#@#time"..., "send_status"/"templet_status" "uid,status"...
'   send    "uid" u, "numbers" a,b, "text" t     -> "send_status" "u,1" (sent) or "u,2" (too few messages left)
'   templet "uid" u, "text" t                    -> "templet_status" "u,1"
' The service is paid for: an account has no service (every answer is empty) until a test's own
' call "credit" (body: the number of messages) buys it; a sent message uses one per number.
' "deliver" (body: number Chr(1) text) stands in for a message that comes in for the account; the
' next query hands it out once. Accounts are made by their first request; a wrong password gets
' HTTP 403. Everything is kept in one XML file.
' Start: WebSms <address> <store file>, for example
'   mono WebSms.exe http://127.0.0.1:8787/ /var/tmp/winpim-sms.xml
' and set Sms_Net_Server in section Setting of the user's settings file to the same address.
Imports System.Net
Imports System.Xml.Linq

Module Program
    Private store As XElement
    Private storeFile As String

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: WebSms <address such as http://127.0.0.1:8787/> <store file>")
            Return 1
        End If
        storeFile = args(1)
        store = If(IO.File.Exists(storeFile), XElement.Load(storeFile), New XElement("store"))
        Dim listener As New HttpListener
        listener.Prefixes.Add(If(args(0).EndsWith("/"), args(0), args(0) & "/"))
        listener.Start()
        Console.WriteLine("WebSms listening on " & args(0))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Dim request As String
                Using reader As New IO.StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
                    request = reader.ReadToEnd()
                End Using
                Dim status As Integer = 200
                Dim reply As String = Answer(context.Request.Url.AbsolutePath.Trim("/"c).Split("/"c).Last(), context.Request.QueryString, request, status)
                store.Save(storeFile)
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(reply)
                context.Response.StatusCode = status
                context.Response.ContentType = "text/plain; charset=utf-8"
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Catch ex As Exception
                context.Response.StatusCode = 400
            End Try
            context.Response.Close()
        Loop
    End Function

    Private Function Answer(ByVal method As String, ByVal query As Specialized.NameValueCollection, ByVal request As String, ByRef status As Integer) As String
        Dim account As XElement = store.Elements("account").FirstOrDefault(Function(a) a.@user = query("user"))
        If account Is Nothing Then
            account = New XElement("account", New XAttribute("user", query("user")), New XAttribute("password", query("password")))
            store.Add(account)
        ElseIf account.@password <> query("password") Then
            status = 403
            Return ""
        End If
        Dim sections As New Dictionary(Of String, String())
        For Each section As String In request.Split(ChrW(0))
            Dim parts() As String = section.Split(ChrW(1))
            sections(parts(0)) = parts.Skip(1).ToArray()
        Next
        Dim entry = Function(name As String) If(sections.ContainsKey(name) AndAlso sections(name).Length > 0, sections(name)(0), "")
        Select Case method
            Case "credit"
                account.SetAttributeValue("credit", CInt(Val(request)))
                Return ""
            Case "deliver"
                account.Add(New XElement("inbox", New XAttribute("number", request.Split(ChrW(1))(0)), New XAttribute("time", Date.Now.ToString("yyyy-MM-dd HH:mm:ss")), request.Split(ChrW(1)).Last()))
                Return ""
        End Select
        If account.@credit Is Nothing Then Return ""
        Select Case method
            Case "send"
                Dim numbers() As String = entry("numbers").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim sent As Boolean = numbers.Length > 0 AndAlso CInt(account.@credit) >= numbers.Length
                If sent Then account.SetAttributeValue("credit", CInt(account.@credit) - numbers.Length)
                account.Add(New XElement("sent", New XAttribute("uid", entry("uid")), New XAttribute("numbers", entry("numbers")), New XAttribute("status", If(sent, 1, 2)), entry("text")))
                Return "send_status" & ChrW(1) & entry("uid") & "," & If(sent, 1, 2)
            Case "templet"
                account.Add(New XElement("templet", New XAttribute("uid", entry("uid")), entry("text")))
                Return "templet_status" & ChrW(1) & entry("uid") & ",1"
            Case "query"
                Dim result As New List(Of String)
                result.Add("balance" & ChrW(1) & account.@credit)
                If sections.ContainsKey("newmsg") Then
                    Dim incoming As List(Of XElement) = account.Elements("inbox").ToList()
                    result.Add(String.Join(ChrW(1), {"newmsg"}.Concat(incoming.Select(Function(m) m.@number & "#@#" & m.Value & "#@#" & m.@time))))
                    incoming.ForEach(Sub(m) m.Remove())
                End If
                For Each kind As String In {"send_status", "templet_status"}
                    If Not sections.ContainsKey(kind) Then Continue For
                    Dim known As New List(Of String)({kind})
                    For Each uid As String In entry(kind).Split(","c)
                        Dim kept As XElement = account.Elements(If(kind = "send_status", "sent", "templet")).LastOrDefault(Function(m) m.@uid = uid.Trim())
                        If kept IsNot Nothing Then known.Add(uid.Trim() & "," & If(kept.@status, "1"))
                    Next
                    result.Add(String.Join(ChrW(1), known))
                Next
                Return String.Join(ChrW(0), result)
        End Select
        status = 404
        Return ""
    End Function
End Module

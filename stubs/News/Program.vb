' Stand-in for the vendor's news service (http://news.example/news.xml), which cannot be had.
' The main window downloads the news once a run (frmMain.method_377) from the address in the
' app-wide setting Setting\NewsUrl and keeps it in the user's setting Setting\News; the start page
' shows the inner text of its <Document lang="eng|chs|cht" [winver="6.1"]> elements.
' This program answers every request on its address with the news file it is given, as it is
' (read anew each time, so it can be edited while the program runs).
' Start: News <address> <news file>, for example
'   mono News.exe http://127.0.0.1:8787/ stubs/News/news.xml
' and set Setting\NewsUrl to http://127.0.0.1:8787/news.xml.
Imports System.Net

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: News <address such as http://127.0.0.1:8787/> <news file>")
            Return 1
        End If
        Dim listener As New HttpListener
        listener.Prefixes.Add(If(args(0).EndsWith("/"), args(0), args(0) & "/"))
        listener.Start()
        Console.WriteLine("News listening on " & args(0))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Dim bytes() As Byte = IO.File.ReadAllBytes(args(1))
                context.Response.ContentType = "text/xml; charset=utf-8"
                context.Response.ContentLength64 = bytes.Length
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Catch ex As Exception
                context.Response.StatusCode = 404
            End Try
            context.Response.Close()
        Loop
    End Function
End Module

' Stands in for Rebex.Net.Proxy: the proxy that the mail clients connect through, handed to
' MailKit as its proxy client.
Imports System.Net
Imports MailKit.Net.Proxy

Namespace Rebex.Net

    Public Enum ProxyType
        None = 0
        Socks4 = 1
        Socks4a = 2
        Socks5 = 3
        HttpConnect = 4
    End Enum

    Public Class Proxy
        Public Property ProxyType As ProxyType
        Public Property Host As String
        Public Property Port As Integer
        Public Property UserName As String
        Public Property Password As String

        Friend Function ToProxyClient() As IProxyClient
            Dim credentials As NetworkCredential = If(String.IsNullOrEmpty(UserName), Nothing, New NetworkCredential(UserName, Password))
            Select Case ProxyType
                Case ProxyType.Socks4 : Return New Socks4Client(Host, Port, credentials)
                Case ProxyType.Socks4a : Return New Socks4aClient(Host, Port, credentials)
                Case ProxyType.Socks5 : Return New Socks5Client(Host, Port, credentials)
                Case ProxyType.HttpConnect : Return New HttpProxyClient(Host, Port, credentials)
            End Select
            Return Nothing
        End Function
    End Class

End Namespace
